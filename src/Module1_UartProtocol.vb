''' <summary>
''' Drives a serial-port exchange with a device at 9600 baud, 8 data bits and no parity: a
''' handshake, a start and password step, block reads, and block writes checked by read-back.
''' CommandLoad must run first, because it fills the WriteBuf rows that Connect, SendStart and
''' ReadFQData send, and it sets TIMEREAD, which bounds their polling loops. Most exchanges clear
''' both port buffers, write a request, then poll BytesToRead with Sleep pauses until enough bytes
''' arrive or a count runs out, and load the reply into the shared RRW array. Each acknowledgement
''' check compares a reply byte at a fixed position with 102. Read blocks land in CopyReadData,
''' while written blocks come from ReadData.
''' </summary>
Module Module1_UartProtocol

    ''' <summary>
    ''' Upper bound on poll passes in SendStart and ReadFQData; it stays 0 until CommandLoad sets it
    ''' to 50, and at 0 every such wait ends after one pass as a timeout.
    ''' </summary>
    Public TIMEREAD As Long
    ''' <summary>
    ''' Cleared before each request in Connect and ReadFQData; ReadFQData treats a block reply as
    ''' arrived only once this turns True.
    ''' </summary>
    Public MSCOMMFlag As Boolean
    Public PortButton As RadioButton
    Public ReceivedType As Integer

#Region "COMMUART_Init===UART初始化"
    ''' <summary>
    ''' Sets fixed framing on Form1.SerialPort1 without opening it; the Integer 1 given to StopBits
    ''' converts to StopBits.One.
    ''' </summary>
    Public Sub UART_Init()
        With Form1.SerialPort1
            .BaudRate = 9600
            .Parity = IO.Ports.Parity.None  '校验位
            .DataBits = 8   '数据位
            .StopBits = 1   '停止位
            ' Handshake is left at its default here, so DTR and RTS simply stay asserted while the
            ' port is open.
            .DtrEnable = True
            .RtsEnable = True

            '如果使用协议上传下载自动控制RTS,此容必须效验,( 软件里有设置)
        End With
    End Sub

#End Region

#Region "[Get_PortName()]-枚举所有串口名称"
    ''' <summary>
    ''' Enables only those radio buttons in Form3.GroupBox1 whose text matches a port name the
    ''' system reports and that can actually be opened. Every control in that group box must be a
    ''' RadioButton, or the typed For Each throws InvalidCastException.
    ''' </summary>
    Public Sub Get_PortName()
        Dim ports() As String

        For Each R As RadioButton In Form3.GroupBox1.Controls
            R.Enabled = False
        Next
        '获取所有可用串口
        ports = System.IO.Ports.SerialPort.GetPortNames()
        For Each portname As String In ports
            For Each R As RadioButton In Form3.GroupBox1.Controls
                If R.Text = portname Then
                    Try

                        ' Probing reuses Form1.SerialPort1, so an open connection is closed here
                        ' and PortName is left at the last matching port probed.
                        If Form1.SerialPort1.IsOpen Then
                            Form1.SerialPort1.Close()
                        End If
                        Form1.SerialPort1.PortName = portname
                        ' Enabled before the trial open; the Catch turns it back off if Open
                        ' fails, for example when another program holds the port.
                        R.Enabled = True
                        Form1.SerialPort1.Open()
                        Form1.SerialPort1.Close()
                    Catch ex As Exception
                        R.Enabled = False
                    End Try

                End If

            Next
        Next

    End Sub
#End Region
#Region "[Set_comport()]-设置串口"
    '设置串口
    Sub Set_comport()
        ' Copies the checked button's text into Form1.COMStatus; nothing changes if no button is
        ' checked, and PortName itself is not set here.
        For Each R As RadioButton In Form3.GroupBox1.Controls
            If R.Checked Then
                Form1.COMStatus.Text = R.Text
            End If
        Next
    End Sub
#End Region

#Region "COMMUART_CommandLoad"
    '装载命令字符 
    Public Sub CommandLoad()
        ' With Sleep(20) per pass in SendStart, 50 passes bound each of its waits; ReadFQData uses
        ' the same count with Sleep(10).
        TIMEREAD = 50
        Dim A(0 To 6) As String
        Dim i As Integer

        Dim Mi As String

        Mi = "D22GRA5"
        ' Turns each of the seven characters of Mi into its character code in hex, so row 1
        ' becomes 02 followed by those seven codes, eight bytes in all, which Connect sends.
        For i = 0 To 6
            A(i) = Hex(Asc(Mid(Mi, (i + 1), 1)))
        Next

        Dim m As String
        Dim p As Integer
        Dim CC As String
        m = Trim("02" & Space(1) & A(0) & Space(1) & A(1) & Space(1) & A(2) & Space(1) & A(3) & Space(1) & A(4) & Space(1) & A(5) & Space(1) & A(6))
        StrData(1, m)
        ' Rows 2, 3 and 4 hold one byte each, which SendStart sends one at a time.
        StrData(2, "02")
        StrData(3, "06")
        StrData(4, "05")
        ' Builds rows 5 to 130: i runs 0, 8, ... 1000, which is 126 values. Each row is 52, the
        ' high and low byte of i, then 08; for i = 264 that is "52 01 08 08" in row 5 + 33 = 38.
        ' ReadFQData sends the first four bytes of the rows it is given.
        For i = 0 To 1000 Step 8
            CC = "52 " & ToHexPadded(i \ 256) & Space(1) & ToHexPadded(i Mod 256) & Space(1) & "08"
            p = 5 + i \ 8
            StrData(p, CC)
        Next i
    End Sub



    '将字符串类型数据转化成2进制存入WriteBuf中
    Public Sub StrData(ByVal P As Integer, ByVal S As String)
        Dim Str2 As String
        Dim N As Integer
        Dim L As Integer

        ' Parses space-separated two-character hex tokens into WriteBuf(P, 0), (P, 1) and so on,
        ' then stores the last index used in ComD(P); "52 01 08 08" gives four bytes and ComD(P) =
        ' 3.
        Str2 = Trim(S)
        N = -1
        Do
            ' A space at position 3 means a two-character token comes first; no space means Str2
            ' is the last token.
            L = InStr(Str2, " ")
            Select Case L
                Case 0
                    ' A final token that is not exactly two characters, or an empty input, ends
                    ' the parse without updating ComD(P).
                    If Len(Str2) = 2 Then
                        Dim DataHex As Integer
                        DataHex = Val("&H" & Str2)
                        N = N + 1
                        WriteBuf(P, N) = DataHex
                    Else
                        Exit Sub
                    End If
                Case 3
                    Dim DataHex As Integer
                    '将str2两位2进制数存入DATAHEX中
                    DataHex = Val("&H" & Mid(Str2, 1, 2))
                    N = N + 1
                    '将2进制数存入WRITEBUFF
                    WriteBuf(P, N) = DataHex
                    '将str2剩余的赋值
                    Str2 = Trim(Mid(Str2, L + 1, Len(Str2) - L))
            End Select
        Loop Until L = 0
        ComD(P) = N
    End Sub
#End Region
#Region "Connect函数"
    '握手函数
    Public Function Connect() As Boolean
        Dim I As Integer
        Dim SenTime As Long
        Dim DataSize As Long
        Dim SEBUF(0 To 7) As Byte
        Dim KK As Integer


        ' Tries twice: each pass sends the eight bytes of WriteBuf row 1 and accepts when reply
        ' byte 8 is 102. A timeout or any other value on the first pass jumps to label 10 and
        ' retries; on the second pass it returns False.
        Connect = True
        For KK = 0 To 1
            For I = 0 To 7
                SEBUF(I) = WriteBuf(1, I)
            Next I
            ReceivedType = 0
            MSCOMMFlag = False
            Form1.SerialPort1.DiscardOutBuffer()
            Form1.SerialPort1.DiscardInBuffer()

            Form1.SerialPort1.ReceivedBytesThreshold = 100

            Form1.SerialPort1.Write(SEBUF, 0, 8) '发送8个字节

            Sleep(10)

            SenTime = 0
            ' Polls up to 101 times with Sleep(20) between checks; nine bytes are needed because
            ' index 8 is tested.
            Do
                SenTime = SenTime + 1
                DataSize = Form1.SerialPort1.BytesToRead '读取缓冲区中的字节长度，并将长度赋给变量DataSize
                Sleep(20)
            Loop Until SenTime > 100 Or DataSize >= 9

            If SenTime > 100 Then
                If KK > 0 Then
                    Connect = False
                    Exit Function
                End If
                GoTo 10
            Else
                '====读取数据串
                ReDim RRW(0 To Form1.SerialPort1.BytesToRead - 1)
                Form1.SerialPort1.Read(RRW, 0, Form1.SerialPort1.BytesToRead) '将字节导入到RRW字节数组

                If RRW(8) = 102 Then
                    Connect = True
                    Exit Function
                Else
                    If KK > 0 Then
                        Connect = False
                        Exit Function
                    End If
                    GoTo 10
                End If

            End If
10:
        Next
    End Function
#End Region
#Region "COMMUART_SendStart"
    '发送串口通讯前的准备(开始字,密码发送)
    Public Function SendStart() As Boolean
        Dim I As Integer

        Dim SenTime As Long
        Dim StryU As String
        Dim DN(0 To 0) As Byte
        Dim DA(0 To 0) As Byte
        Dim DB(0 To 0) As Byte
        MiMa = True
        ' Returns False only on a timeout or a bad second-step reply; a code mismatch still
        ' returns True and is reported only through PassWordFlag.
        SendStart = True

        StryU = ""

        ' Three single-byte steps: WriteBuf(2,0) must draw at least 8 bytes, which are read but
        ' not examined; WriteBuf(3,0) must draw a reply whose byte 1 is 102; WriteBuf(4,0) must
        ' draw at least 7 bytes carrying the code.
        DN(0) = WriteBuf(2, 0) '取开始字以后的数
        DA(0) = WriteBuf(3, 0)
        DB(0) = WriteBuf(4, 0)
        Form1.SerialPort1.DiscardOutBuffer()
        Form1.SerialPort1.DiscardInBuffer()
        Form1.SerialPort1.Write(DN, 0, 1)


        SenTime = 0
        Do
            SenTime = SenTime + 1

            Sleep(20)
        Loop Until SenTime > TIMEREAD Or Form1.SerialPort1.BytesToRead >= 8
        If SenTime > TIMEREAD Then
            SendStart = False
        Else

            '=====读取数据2，3
            ReDim RRW(0 To Form1.SerialPort1.BytesToRead - 1)
            Form1.SerialPort1.Read(RRW, 0, Form1.SerialPort1.BytesToRead) '将字节导入到RRW字节数组

            '发送第二个字节++++++++++++++++++++++++++++++++++++++++++++
            Form1.SerialPort1.DiscardOutBuffer()
            Form1.SerialPort1.DiscardInBuffer()
            Form1.SerialPort1.Write(DA, 0, 1)
            SenTime = 0
            Do
                SenTime = SenTime + 1
                Sleep(20)
            Loop Until SenTime > TIMEREAD Or Form1.SerialPort1.BytesToRead >= 2
            If SenTime > TIMEREAD Then
                SendStart = False
                Exit Function
            End If
            '接受信息
            ReDim RRW(0 To Form1.SerialPort1.BytesToRead - 1)
            Form1.SerialPort1.Read(RRW, 0, Form1.SerialPort1.BytesToRead) '将字节导入到RRW字节数组
            If RRW(1) = 102 Then
                SendStart = True
            Else
                SendStart = False
                Exit Function
            End If
            '再发送第三个字符++++++++++++++++++++++++++++++++++++++++++++++++
            Form1.SerialPort1.DiscardOutBuffer()
            Form1.SerialPort1.DiscardInBuffer()
            Form1.SerialPort1.Write(DB, 0, 1)

            '=====接收命令行
            SenTime = 0
            Sleep(10)
            Do
                Sleep(20)
                SenTime = SenTime + 1
            Loop Until SenTime > TIMEREAD Or Form1.SerialPort1.BytesToRead >= 7
            If SenTime > TIMEREAD Then
                SendStart = False
                Exit Function
            End If

            '=====读取密码
            ReDim RRW(0 To Form1.SerialPort1.BytesToRead - 1)
            Form1.SerialPort1.Read(RRW, 0, Form1.SerialPort1.BytesToRead) '将字节导入到RRW字节数组

            StryU = ""

            ' Skips RRW(0) and joins MCodeREAD of every later byte with spaces removed; only the
            ' first three characters are compared, so codes match on that prefix alone.
            For I = 1 To UBound(RRW)
                StryU = Replace(StryU & MCodeREAD(RRW(I)), " ", "")
            Next I

            If Mid(StryU, 1, 3) = Mid(Form1.TextBox1.Text, 1, 3) Then
                PassWordFlag = True
            Else
                PassWordFlag = False
            End If
        End If

    End Function

    ''' <summary>
    ''' Two-digit uppercase hex of a byte; 10 gives "0A" and 200 gives "C8". CommandLoad passes
    ''' Integers, which narrow to Byte, so a value above 255 would throw OverflowException.
    ''' </summary>
    Public Function ToHexPadded(ByVal n As Byte) As String
        Dim S2 As String
        S2 = Hex(n)
        If n < 16 Then
            S2 = "0" & S2
        End If
        ToHexPadded = S2
    End Function
#End Region
#Region "Route_textbox串口通讯控件应用--读FQ数据---->>"
    ''' <summary>
    ''' Sends byte 6 and needs 102 at reply index 1, then for each row A to B sends the first four
    ''' WriteBuf bytes and copies bytes 4 to 15 of RRW into CopyReadData(I, 0..11). Any timeout
    ''' returns the default False; success ends by sending byte 98 and returns True.
    ''' </summary>
    Function ReadFQData(ByVal A As Integer, ByVal B As Integer) As Boolean
        Dim G(0 To 3) As Byte
        Dim LX As Long
        Dim Lx3(0 To 0) As Byte

        ' One progress step per block, so Maximum is the block count B - A + 1.
        Form2.ProgressBar1.Maximum = B - A + 1
        Form1.SerialPort1.DiscardOutBuffer()
        Form1.SerialPort1.DiscardInBuffer()

        Lx3(0) = 6 '读取命令
        Form1.SerialPort1.Write(Lx3, 0, 1)
        LX = 0
        Do
            '=====读取数据1
            LX = LX + 1
            ' Sleep(10) per pass here is half the pause SendStart uses, so the same TIMEREAD gives
            ' a shorter wait.
            Sleep(10)
        Loop Until LX > TIMEREAD Or Form1.SerialPort1.BytesToRead >= 2
        If LX > TIMEREAD Then
            Exit Function
        End If
        '====读取数据串RRW
        ReDim RRW(0 To Form1.SerialPort1.BytesToRead - 1)
        Form1.SerialPort1.Read(RRW, 0, Form1.SerialPort1.BytesToRead) '将字节导入到RRW字节数组
        If RRW(1) = 102 Then
        Else
            Exit Function
        End If
        For I = A To B
            For J = 0 To 3
                G(J) = WriteBuf(I, J) '装入各个数据
            Next J
            Form1.SerialPort1.DiscardOutBuffer()
            Form1.SerialPort1.DiscardInBuffer()
            MSCOMMFlag = False
            ReceivedType = 0 '标志没有接收
            ' Sixteen buffered bytes raise DataReceived, matching the 16-byte block reply whose
            ' bytes 4 to 15 are copied below.
            Form1.SerialPort1.ReceivedBytesThreshold = 16
            Form1.SerialPort1.Write(G, 0, 4) '发送4个字节G
            Sleep(10)
            ' Checks MSCOMMFlag up to ten times; if the tenth check still finds it False, the
            ' function returns False, keeping rows already copied into CopyReadData.
            For K = 0 To 9
                If MSCOMMFlag = True Then
                    Exit For
                End If
                Sleep(10)
                If K = 9 Then
                    Exit Function
                End If
            Next K
            For J = 0 To 11
                CopyReadData(I, J) = RRW(J + 4) '将读出的数据字节循序放入此数组
            Next J
            Form2.ProgressBar1.Value += 1
        Next I
        Dim LY(0 To 0) As Byte
        LY(0) = 98 '发送B跳出读模式
        Form1.SerialPort1.DiscardOutBuffer()
        Form1.SerialPort1.DiscardInBuffer()
        Form1.SerialPort1.Write(LY, 0, 1)
        ' Drains whatever has arrived right after byte 98, without waiting for a reply.
        Form1.SerialPort1.Read(RRW, 0, Form1.SerialPort1.BytesToRead)
        ReadFQData = True
    End Function
#End Region

#Region "WRITEDATA---->>Sendstart--->"
    '写数据
    Function WriteData(ByVal A As Integer, ByVal B As Integer) As Boolean
        ' A runtime error in any statement below, such as a failed port call, ends the write with False.
        On Error GoTo 9000
        WritePassword()
        Dim i, J As Integer
        Dim SenTime As Long
        Dim SendData(0 To 11) As Byte
        Dim N As String
        Dim CodeByte1(0 To 3) As Byte
        Dim CodeByteC(0 To 0) As Byte
        Dim DataSize As Long
        Dim CodeCLS As Integer
        Dim Sends As Byte
        Dim Replies As Integer


        ' Opens write mode with byte 6 and waits up to 501 passes of Sleep(10) for a reply whose
        ' byte 1 is 102.
        CodeByteC(0) = 6
        Form2.ProgressBar1.Maximum = B - A + 1
        Form1.SerialPort1.ReceivedBytesThreshold = 100
        Form1.SerialPort1.DiscardOutBuffer()
        Form1.SerialPort1.DiscardInBuffer()
        Form1.SerialPort1.Write(CodeByteC, 0, 1)
        SenTime = 0
        Do
            SenTime = SenTime + 1
            Sleep(10)
        Loop Until SenTime > 500 Or Form1.SerialPort1.BytesToRead >= 2
        If SenTime > 500 Then
            WriteData = False
            Exit Function
        End If
        '====读取数据
        ReDim RRW(0 To Form1.SerialPort1.BytesToRead - 1) '清空
        Form1.SerialPort1.Read(RRW, 0, Form1.SerialPort1.BytesToRead)
        If RRW(1) = 102 Then
        Else
            WriteData = False
            Exit Function
        End If
        Sleep(20)
1000:   Form2.ProgressBar1.Value = 0
        ' Label 1000 sits just above this loop, so every GoTo 1000 below restarts from block A
        ' with the progress bar at 0.
        For i = A To B

            ' Each frame is 87 followed by ReadData(i, 1..11), twelve bytes in all; ReadData(i,
            ' 1..3) also becomes the address in the read-back request.
            SendData(0) = 87
            For J = 1 To 11 ' 获取数据
                SendData(J) = ReadData(i, J)
            Next J
            N = Array_string(SendData, 0, 12)
            For J = 1 To 3
                CodeByte1(J) = ReadData(i, J) ' 获取地址
            Next J

            ' Sends counts the attempts for this block; label 5001 increments it before each send.
            Sends = 0 ' 重复发送次数

5001:       Sends = Sends + 1



5000:       Form1.SerialPort1.DiscardOutBuffer()
            Form1.SerialPort1.DiscardInBuffer() ' 清空所有


            Form1.SerialPort1.Write(SendData, 0, 12) ' 发送

            SenTime = 0
            Do
                SenTime = SenTime + 1
                Sleep(10)

                DataSize = Form1.SerialPort1.BytesToRead

            Loop Until SenTime > 50 Or DataSize >= 13


            ' With no 13-byte reply after 51 passes, the block is resent, up to three sends in
            ' all, before the function returns False.
            If SenTime > 50 Then
                If Sends > 2 Then
                    WriteData = False
                    Exit Function
                Else
                    GoTo 5001
                End If

            End If


5004:       ReDim RRW(0 To Form1.SerialPort1.BytesToRead - 1)
            Form1.SerialPort1.Read(RRW, 0, Form1.SerialPort1.BytesToRead) '将字节导入到RRW字节数组

            Replies = Replies + 1


            ' Replies counts replies over the whole call and is never reset, so the acknowledgement and
            ' read-back checks run only for the first 22 replies.
            If Replies < 23 Then ' 响应接收

                ' Byte 12 of the 13-byte reply must be 102; any other value restarts the whole
                ' range at label 1000.
                Select Case RRW(12)
                    Case 102
                        For kk = 1 To 1

                            ReceivedType = 0
                            ' The read-back request is 82 plus the three address bytes of this
                            ' block.
                            CodeByte1(0) = 82 ' 回读数据

                            ' 读取命令字节--->>>
                            Form1.SerialPort1.DiscardOutBuffer()
                            Form1.SerialPort1.DiscardInBuffer()
                            Form1.SerialPort1.Write(CodeByte1, 0, 4)


                            SenTime = 0
                            '以下循环是等待有完整的数据才跳出
                            Do
                                SenTime = SenTime + 1

                                Sleep(10)


                                CodeCLS = Form1.SerialPort1.BytesToRead
                            Loop Until (SenTime > 50 Or CodeCLS >= 16)


                            If CodeCLS > 0 Then
                                ReDim RRW(0 To CodeCLS - 1)
                                Form1.SerialPort1.Read(RRW, 0, Form1.SerialPort1.BytesToRead)
                            Else
                                N = "error"
                            End If

                            If CodeCLS >= 16 Then
                                ' Compares reply bytes 5 to 15 with SendData(1..11); a single
                                ' mismatch restarts from block A, while a full match skips to
                                ' label 7101.
                                For CodeCLSA = 1 To 11 Step 1
                                    If RRW(CodeCLSA + 4) <> SendData(CodeCLSA) Then
                                        Sleep(10)
                                        GoTo 1000
                                    End If
                                Next
                                GoTo 7101
                            End If
                            ' A read-back shorter than 16 bytes leaves the block unverified.
                            WriteData = False
                            Exit Function
                        Next
                    Case Else
                        GoTo 1000
                End Select
            End If
7101:       If Sends > 3 Then
                WriteData = False
                Exit Function
            End If
            Form2.ProgressBar1.Value += 1
        Next i

        Dim Ss(0 To 0) As Byte
        ' Byte 98 ends write mode, and Sleep(50) gives the reply time to arrive before the buffer
        ' is read.
        Ss(0) = 98
        Form1.SerialPort1.DiscardOutBuffer()
        Form1.SerialPort1.DiscardInBuffer()
        Form1.SerialPort1.Write(Ss, 0, 1)
        Sleep(50) ' 延时
        Form1.SerialPort1.Read(RRW, 0, Form1.SerialPort1.BytesToRead)
        N = Array_string(RRW, 0, Form1.SerialPort1.BytesToRead)
        WriteData = True
9000:
    End Function

    ''' <summary>
    ''' Joins A(p1) to A(p2 - 1) as two-digit hex separated by single spaces; bytes 5 and 255 give
    ''' "05 FF", and p2 &lt;= p1 gives an empty string.
    ''' </summary>
    Function Array_string(ByVal A() As Byte, ByVal p1 As Integer, ByVal p2 As Integer) As String
        Dim l As Integer
        Array_string = ""
        For l = p1 To p2 - 1
            Array_string = Array_string & " " & ToHexPadded(A(l))
        Next l
        Array_string = Trim(Array_string)
    End Function

#End Region
End Module

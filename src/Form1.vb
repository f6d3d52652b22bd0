''' <summary>
''' Main window that reads a radio's memory over the serial port and writes it back. Load configures
''' SerialPort1, builds the command table, numbers 16 channel rows and picks the first band.
''' ReadRadio and WriteRadio both go through StartRadio, which opens the port named in COMStatus and
''' runs the handshake. They then move blocks while Form2 shows progress, and on every outcome they
''' hide Form2 and close the port.
''' </summary>
Public Class Form1

    Private Sub Form1_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        UART_Init()
        CommandLoad()
        DGV.Rows.Add(16)
        For Each R As DataGridViewRow In DGV.Rows
            R.Cells(0).Value = R.Index + 1
        Next
        Com1Max = ComboBox1.Items.Count
        ' Changing the index raises SelectedIndexChanged, which sets RXFQMin and RXFQMax from the
        ' first band.
        ComboBox1.SelectedIndex = 0
    End Sub

    ' The band's limits in MHz are the two numbers of its item, e.g. "400-470".
    Private Sub ComboBox1_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ComboBox1.SelectedIndexChanged
        Dim Band() As String = Split(ComboBox1.Text, "-")
        RXFQMin = Val(Band(0))
        RXFQMax = Val(Band(1))
    End Sub

    ' Raised on the port's own thread, so it names this window as Me.
    Private Sub SerialPort1_DataReceived(sender As Object, e As IO.Ports.SerialDataReceivedEventArgs) Handles SerialPort1.DataReceived
        ' RRW is sized to what waits now; ReadFQData sets a threshold of 16, so one call takes a
        ' whole block reply.
        ReDim RRW(0 To Me.SerialPort1.BytesToRead - 1)
        Me.SerialPort1.Read(RRW, 0, RRW.Length)
        ReceivedType = 1
        ' ReadFQData polls this flag to learn that a block reply has arrived.
        MSCOMMFlag = True
    End Sub

    Private Sub ButtonPort_Click(sender As Object, e As EventArgs) Handles ButtonPort.Click
        Form3.ShowDialog()
    End Sub

    ''' <summary>
    ''' Opens the port named in COMStatus and runs the handshake and the password check. Gives ""
    ''' when the radio may be read or written, else what went wrong.
    ''' </summary>
    Function StartRadio() As String
        Try
            SerialPort1.PortName = COMStatus.Text
            SerialPort1.Open()
        Catch ex As Exception
            Return ex.Message
        End Try
        ' OrElse means SendStart runs only after Connect succeeds.
        If Not Connect() OrElse Not SendStart() Then Return "The radio does not answer."
        ' SendStart sets PassWordFlag just before it returns True.
        If Not PassWordFlag Then Return "The password is wrong."
        Form2.ProgressBar1.Value = 0
        Form2.Show()
        ' Refresh paints the progress bar before the serial loops block the UI thread.
        Form2.Refresh()
        Return ""
    End Function

    Function ReadRadio() As String
        ReadRadio = StartRadio()
        If ReadRadio = "" Then
            If ReadFQData(5, 130) Then
                ' ReadData changes only when every block was read, so a failed read leaves it as
                ' it was.
                Array.Copy(CopyReadData, ReadData, ReadData.Length)
                ReadToLoad()
            Else
                ReadRadio = "The read failed."
            End If
        End If
        Form2.Hide()
        SerialPort1.Close()
    End Function

    Function WriteRadio() As String
        WriteRadio = StartRadio()
        If WriteRadio = "" Then
            If WriteData(5, 32) Then
                WriteRadio = "The write succeeded."
            Else
                WriteRadio = "The write failed."
            End If
        End If
        Form2.Hide()
        SerialPort1.Close()
    End Function

    Private Sub ButtonRead_Click(sender As Object, e As EventArgs) Handles ButtonRead.Click
        Dim Message As String = ReadRadio()
        ' An empty message means success, so no box appears.
        If Message <> "" Then MsgBox(Message)
    End Sub

    Private Sub ButtonWrite_Click(sender As Object, e As EventArgs) Handles ButtonWrite.Click
        MsgBox(WriteRadio())
    End Sub

    Private Sub ButtonSave_Click(sender As Object, e As EventArgs) Handles ButtonSave.Click
        If SaveFileDialog1.ShowDialog() = DialogResult.OK Then File_Save(SaveFileDialog1.FileName)
    End Sub
End Class

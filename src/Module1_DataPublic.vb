Module Module1_DataPublic
    ' Row n of ReadData, CopyReadData and WriteBuf is block n: rows 1 to 4 hold the handshake
    ' commands, and rows 5 to 130 the radio's memory, 8 bytes an address step from address 0.
    Public ReadData(0 To 130, 0 To 16) As Byte
    Public CopyReadData(0 To 130, 0 To 16) As Byte
    Public WriteBuf(0 To 130, 0 To 7) As Byte
    Public ComD(0 To 130) As Integer
    Public StrWrite(0 To 130) As String
    Public RRW() As Byte

    ' The receive band in MHz, set from ComboBox1, and its number of bands.
    Public RXFQMin As Single
    Public RXFQMax As Single
    Public Com1Max As Integer
    Public LangFlag As Boolean = False
    Public MiMa As Boolean
    Public PassWordFlag As Boolean
    ' The first line of a saved file.
    Public DatFirstName As String = "Analog1"

    ''' <summary>
    ''' n in octal, three digits at least, e.g. 19 gives "023".
    ''' </summary>
    Function TenToEight(ByVal n As Integer) As String
        TenToEight = Oct(n).PadLeft(3, "0"c)
    End Function

    ''' <summary>
    ''' A password character as the byte the radio stores: its character code.
    ''' </summary>
    Function MCodeWRITE(ByVal C As String) As Byte
        MCodeWRITE = Asc(C)
    End Function

    ''' <summary>
    ''' A stored password byte as its character; 255, an unused byte, gives a space.
    ''' </summary>
    Function MCodeREAD(ByVal B As Byte) As String
        If B = 255 Then
            MCodeREAD = " "
        Else
            MCodeREAD = Chr(B)
        End If
    End Function

    Sub Sleep(ByVal Milliseconds As Integer)
        Threading.Thread.Sleep(Milliseconds)
    End Sub
End Module

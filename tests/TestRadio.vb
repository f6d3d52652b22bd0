Imports Xunit

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

' Runs the radio's stand-in (stubs/Radio) on /dev/ttyUSB0, as stubs/start.sh does, with a memory
' image that the test makes, and the delay of its answers and the command that it leaves unanswered.
Public Class TestRadio
    Implements IDisposable

    Public Shared ReadOnly ImageFile As String = IO.Path.Combine(IO.Path.GetTempPath(), "analog1-test.img")
    Private ReadOnly Socat As Process

    Public Sub New(ByVal Memory() As Byte, Optional ByVal Delay As Integer = 0, Optional ByVal Silent As Integer = -1)
        IO.File.WriteAllBytes(ImageFile, Memory)
        IO.File.Delete("/dev/ttyUSB0")
        Dim Radio As String = IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "Radio.exe")
        Socat = Process.Start("socat", "pty,raw,echo=0,link=/dev/ttyUSB0 EXEC:""mono " & Radio & " " & ImageFile & " " & Delay & " " & Silent & """")
        Do Until IO.File.Exists("/dev/ttyUSB0")
            Threading.Thread.Sleep(50)
        Loop
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Socat.Kill()
        Socat.WaitForExit()
    End Sub

    ''' <summary>
    ''' A memory image with two channels, settings in blocks D0 and D8, and the password "123".
    ''' </summary>
    Public Shared Function Image() As Byte()
        Dim Memory(0 To 1023) As Byte
        For I = 0 To 1023
            Memory(I) = 255
        Next
        ' Channel 1: 446.00625 MHz, tone 88.5, on the path that lists it in ComboBox14.
        Channel(Memory, 0, 44600625, &H85, &H8, &H13)
        ' Channel 2: 360.5 MHz, DCS 023 N, on the path that steps the band.
        Channel(Memory, 8, 36050000, &H13, &H80, &HF3)
        Call (New Byte() {&H46, 3, 4, 5, 6}).CopyTo(Memory, &HD0)
        Call (New Byte() {0, 7, 8, 0, 0, Asc("1"), Asc("2"), Asc("3")}).CopyTo(Memory, &HD8)
        Return Memory
    End Function

    ' The frequency in units of 10 Hz, less the 2 that ReadToLoad puts in front of its six hex digits.
    Private Shared Sub Channel(ByVal Memory() As Byte, ByVal Address As Integer, ByVal Frequency As Integer, ByVal B9 As Byte, ByVal B10 As Byte, ByVal B11 As Byte)
        Dim Digits As Integer = Frequency - &H2000000
        Call (New Byte() {Digits And 255, (Digits \ 256) And 255, Digits \ 65536, 0, 0, B9, B10, B11}).CopyTo(Memory, Address)
    End Sub

    ''' <summary>
    ''' The main window as the program starts it, made anew, on the radio's port with a password.
    ''' </summary>
    Public Shared Function NewForm1(Optional ByVal Password As String = "123") As Form1
        My.MyProject.Forms.Form1 = Nothing
        NewForm1 = My.MyProject.Forms.Form1
        NewForm1.Show()
        NewForm1.COMStatus.Text = "/dev/ttyUSB0"
        NewForm1.TextBox1.Text = Password
    End Function
End Class

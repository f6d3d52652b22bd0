' Stand-in for the radio and its programming cable, which these machines lack. It reads the serial
' line on standard input and answers on standard output; socat joins it to a pseudo-terminal. The
' cable echoes every byte it is sent, and the radio's answer follows the echo. Its 1024 bytes of
' memory are loaded from the file named as the argument (all 255 when it is missing) and saved back
' to it after each write. One write of the program arrives as one command. Two more arguments
' serve tests: the milliseconds that the radio takes to answer after the echo, and a command byte
' (&H57 a write, &H52 a read) whose first command it leaves unanswered, as if it had not heard it.
Module Radio
    Sub Main(ByVal Args() As String)
        Dim Memory(0 To 1023) As Byte
        If IO.File.Exists(Args(0)) Then
            IO.File.ReadAllBytes(Args(0)).CopyTo(Memory, 0)
        Else
            For I = 0 To 1023
                Memory(I) = 255
            Next
        End If
        Dim Delay As Integer = If(Args.Length > 1, CInt(Args(1)), 0)
        Dim Silent As Integer = If(Args.Length > 2, CInt(Args(2)), -1)
        Dim Line As IO.Stream = Console.OpenStandardInput()
        Dim Answer As IO.Stream = Console.OpenStandardOutput()
        Dim Command(0 To 63) As Byte
        Dim N As Integer = Line.Read(Command, 0, 64)
        Do While N > 0
            Answer.Write(Command, 0, N)
            Answer.Flush()
            Threading.Thread.Sleep(Delay)
            Dim Reply As New List(Of Byte)
            Dim Address As Integer = Command(1) * 256 + Command(2)
            Select Case CInt(Command(0))
                Case Silent
                    Silent = -1
                Case 2
                    ' 02 alone asks for the radio's name; 02 and seven more bytes are the handshake.
                    If N = 1 Then
                        Reply.AddRange(Text.Encoding.ASCII.GetBytes("UHF1   "))
                    Else
                        Reply.Add(102)
                    End If
                Case 6
                    Reply.Add(102)
                Case 5
                    ' The stored password.
                    Reply.AddRange(Memory.Skip(&HDD).Take(6))
                Case &H52
                    ' 52 AH AL 08 reads the 8 bytes at address AH * 256 + AL.
                    Reply.AddRange(New Byte() {&H57, Command(1), Command(2), 8})
                    Reply.AddRange(Memory.Skip(Address).Take(8))
                Case &H57
                    ' 57 AH AL 08 and 8 bytes write them there.
                    Array.Copy(Command, 4, Memory, Address, 8)
                    IO.File.WriteAllBytes(Args(0), Memory)
                    Reply.Add(102)
            End Select
            Answer.Write(Reply.ToArray(), 0, Reply.Count)
            Answer.Flush()
            N = Line.Read(Command, 0, 64)
        Loop
    End Sub
End Module

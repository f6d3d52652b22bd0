' Stand-in for what Mono's serial port lacks: its ReceivedBytesThreshold setter throws, and it never
' raises DataReceived. This class keeps the threshold and raises the event from a thread of its own
' when the port is open and at least that many bytes wait. Built only off Windows.
Public Class SerialPort
    Inherits System.IO.Ports.SerialPort

    Public Shadows Property ReceivedBytesThreshold As Integer = 1
    Public Shadows Event DataReceived As IO.Ports.SerialDataReceivedEventHandler

    Public Sub New()
        Dim Watch As New Threading.Thread(AddressOf WatchPort)
        Watch.IsBackground = True
        Watch.Start()
    End Sub

    Private Sub WatchPort()
        Do
            Threading.Thread.Sleep(2)
            Try
                If IsOpen AndAlso BytesToRead >= ReceivedBytesThreshold Then RaiseEvent DataReceived(Me, Nothing)
            Catch ex As Exception
            End Try
        Loop
    End Sub
End Class

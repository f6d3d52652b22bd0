Imports Xunit

Public Class StartTests
    <Fact>
    Public Sub LoadPreparesThePortCommandsAndBand()
        ' The form is made without a TestRadio, so only what its startup sets up is checked, not
        ' anything read from the port.
        Dim Form1 = TestRadio.NewForm1()
        Assert.Equal(9600, Form1.SerialPort1.BaudRate)
        Assert.Equal(New Byte() {2, &H44, &H32, &H32, &H47, &H52, &H41, &H35}, Enumerable.Range(0, 8).Select(Function(I) WriteBuf(1, I)).ToArray())
        Assert.Equal(New Byte() {&H52, 3, &HE8, 8}, Enumerable.Range(0, 4).Select(Function(I) WriteBuf(130, I)).ToArray())
        Assert.Equal(16, Form1.DGV.Rows.Count)
        ' Choosing the second band entry is what moves the receive limits; RXFQMin and RXFQMax are
        ' read unqualified, outside the form instance.
        Form1.ComboBox1.SelectedIndex = 1
        Assert.Equal(350.0F, RXFQMin)
        Assert.Equal(400.0F, RXFQMax)
    End Sub
End Class

Imports Xunit

Public Class ReadTests
    <Fact>
    Public Sub PortDialogFindsTheRadioAndOKChoosesIt()
        Using New TestRadio(TestRadio.Image())
            Dim Form1 = TestRadio.NewForm1()
            ' Cleared, so only the OK click can set the expected name.
            Form1.COMStatus.Text = ""
            Dim Form3 = My.MyProject.Forms.Form3
            Form3.Show()
            ' Single fails if the port is missing or listed twice. Enabled means Get_PortName
            ' could open and close it.
            Dim Port = Form3.GroupBox1.Controls.OfType(Of System.Windows.Forms.RadioButton)().Single(Function(R) R.Text = "/dev/ttyUSB0")
            Assert.True(Port.Enabled)
            Port.Checked = True
            Form3.ButtonOK.PerformClick()
            Assert.Equal("/dev/ttyUSB0", Form1.COMStatus.Text)
        End Using
    End Sub

    <Fact>
    Public Sub ReadFillsTheChannelsAndSettings()
        Using New TestRadio(TestRadio.Image())
            Dim Form1 = TestRadio.NewForm1()
            ' An empty string is the success value of ReadRadio.
            Assert.Equal("", Form1.ReadRadio())
            Assert.Equal("446.00625", Form1.DGV.Item(1, 0).Value)
            Assert.Equal("88.5", Form1.DGV.Item(2, 0).Value)
            Assert.Equal("360.50000", Form1.DGV.Item(1, 1).Value)
            Assert.Equal("D023N", Form1.DGV.Item(2, 1).Value)
            Assert.Null(Form1.DGV.Item(1, 2).Value)
            ' Byte 11 of channel 1 is &H13: bits 4, 1 and 0 are set.
            Assert.Equal({"ON", "OFF", "OFF", "ON", "OFF", "OFF", "OFF", "ON"}, Enumerable.Range(5, 8).Select(Function(C) Form1.DGV.Item(C, 0).Value).ToArray())
            Assert.True(Form1.DGV.Item(1, 0).ReadOnly)
            ' Channel 2 lies outside the first band, so the band that holds it is chosen.
            Assert.Equal("350-400", Form1.ComboBox1.Text)
            Assert.Equal({"OFF", "1"}, Form1.ComboBox14.Items.Cast(Of Object)().Select(Function(I) I.ToString()).ToArray())
            Assert.True(Form1.CheckBox1.Checked)
            Assert.False(Form1.CheckBox2.Checked)
            ' Each listed combo box is checked for the index that the read should select, in the
            ' order given.
            Assert.Equal({1, 1, 3, 4, 5, 6, 6, 7, 8}, {Form1.ComboBox8, Form1.ComboBox7, Form1.ComboBox2, Form1.ComboBox3, Form1.ComboBox4, Form1.ComboBox5, Form1.ComboBox15, Form1.ComboBox12, Form1.ComboBox11}.Select(Function(C) C.SelectedIndex).ToArray())
        End Using
    End Sub

    <Fact>
    Public Sub ReadAndWriteWaitForASlowRadio()
        ' The radio answers 40 ms after the cable's echo, which comes first alone.
        Using New TestRadio(TestRadio.Image(), Delay:=40)
            Dim Form1 = TestRadio.NewForm1()
            Assert.Equal("", Form1.ReadRadio())
            Assert.Equal("446.00625", Form1.DGV.Item(1, 0).Value)
            ' The write sends back the ReadData that was just read, so it needs the same slow
            ' replies to pass its read-back checks.
            Assert.Equal("The write succeeded.", Form1.WriteRadio())
        End Using
    End Sub

    <Fact>
    Public Sub WrongPasswordReadsNothing()
        Using New TestRadio(TestRadio.Image())
            Dim Form1 = TestRadio.NewForm1("124")
            ' With this password, SendStart's three-character comparison fails, so ReadRadio
            ' returns before ReadFQData runs.
            Assert.Equal("The password is wrong.", Form1.ReadRadio())
            ' PassWordFlag is module state left by the last SendStart.
            Assert.False(PassWordFlag)
            ' No block was read, so the grid keeps its empty cells.
            Assert.Null(Form1.DGV.Item(1, 0).Value)
        End Using
    End Sub
End Class

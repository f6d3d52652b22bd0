Imports Xunit

Public Class WriteTests
    <Fact>
    Public Sub WriteSetsThenClearsThePassword()
        Dim Image = TestRadio.Image()
        Using New TestRadio(Image)
            Dim Form1 = TestRadio.NewForm1()
            ' An empty result means the read succeeded, and each write here follows a read.
            Assert.Equal("", Form1.ReadRadio())
            Form1.TextBox2.Text = "456"
            Assert.Equal("The write succeeded.", Form1.WriteRadio())
            Dim Written = IO.File.ReadAllBytes(TestRadio.ImageFile)
            ' The password "123" sits at D8 plus 5, so the new one fills DD to DF, and every other
            ' byte must match the image.
            Assert.Equal(New Byte() {Asc("4"), Asc("5"), Asc("6")}, Written.Skip(&HDD).Take(3).ToArray())
            Assert.Equal(Image.Take(&HDD), Written.Take(&HDD))
            Assert.Equal(Image.Skip(&HE0), Written.Skip(&HE0))

            ' The radio now takes the new password and refuses the old.
            Form1.TextBox2.Text = ""
            ' TextBox1 still holds "123", so the radio now refuses it.
            Assert.Equal("The password is wrong.", Form1.ReadRadio())
            Form1.TextBox1.Text = "456"
            Assert.Equal("", Form1.ReadRadio())

            ' The same text in both boxes clears the password.
            Form1.TextBox2.Text = "456"
            Assert.Equal("The write succeeded.", Form1.WriteRadio())
            ' Clearing puts back 255, the value Image fills unused memory with.
            Assert.Equal(New Byte() {255, 255, 255}, IO.File.ReadAllBytes(TestRadio.ImageFile).Skip(&HDD).Take(3).ToArray())
        End Using
    End Sub

    <Fact>
    Public Sub WriteSendsAnUnheardFrameAgainAndFailsABlockNotReadBack()
        ' The write must still succeed while the radio leaves frames that start with 57
        ' unanswered.
        Using New TestRadio(TestRadio.Image(), Silent:=&H57)
            Dim Form1 = TestRadio.NewForm1()
            Assert.Equal("", Form1.ReadRadio())
            Assert.Equal("The write succeeded.", Form1.WriteRadio())
        End Using
        ' With frames that start with 52 unanswered, the write reports failure, and no read comes
        ' before it here.
        Using New TestRadio(TestRadio.Image(), Silent:=&H52)
            Assert.Equal("The write failed.", TestRadio.NewForm1().WriteRadio())
        End Using
    End Sub

    <Fact>
    Public Sub SaveWritesTheBlocksRead()
        Dim Image = TestRadio.Image()
        Using New TestRadio(Image)
            Dim Form1 = TestRadio.NewForm1()
            Assert.Equal("", Form1.ReadRadio())
        End Using
        Dim FileName = IO.Path.GetTempFileName()
        ' The save happens after the radio is gone, so it writes only what the read stored.
        File_Save(FileName)
        Dim Lines = IO.File.ReadAllLines(FileName)
        ' There is one header line, then one line for each of blocks 0 to 27.
        Assert.Equal(29, Lines.Length)
        Assert.Equal(DatFirstName, Lines(0))
        ' Block n of the file is the read reply 57 AH AL 08 and the 8 bytes at address 8 * n.
        For Block = 0 To 27
            ' For example, block 2 is 57 00 10 08 followed by the image bytes at 10 to 17 hex,
            ' with each hex pair followed by a space.
            Dim Expected = {&H57, 0, Block * 8, 8}.Concat(Image.Skip(Block * 8).Take(8).Select(Function(B) CInt(B)))
            Assert.Equal(String.Join(" ", Expected.Select(Function(B) B.ToString("X2"))) & " ", Lines(Block + 1))
        Next
    End Sub
End Class

''' <summary>
''' Decodes the in-memory byte table ReadData into the channel grid and option controls on Form1,
''' and writes password characters back into that table. ReadToLoad reads one record per grid row,
''' starting at record 5 for row 0. It builds a frequency from three bytes and a tone from two
''' bytes, sets the flag columns from bit tests on byte 11, then fills the option controls from
''' records 31 and 32. ReadBeginL is True only while the row loop runs. WritePassword fills bytes 9
''' to 16 of record 32, padding with 255.
''' </summary>
Module Module1_Read_Write
    Public PasswordCleared As Boolean = False
    Public ReadBeginL As Boolean = False
    ''' <summary>
    ''' Pads values below 16 to two hex digits, so 10 gives "0A" and 255 gives "FF". This keeps each
    ''' byte at two characters when bytes are joined.
    ''' </summary>
    Public Function NUMtoHEX(num As Integer) As String
        If num < 16 Then
            NUMtoHEX = Replace("0" & Hex(num), " ", "")
        Else
            NUMtoHEX = Replace(Hex(num), " ", "")
        End If
    End Function

    Sub ReadToLoad()
        Dim LL As Integer
        Dim LL1 As String
        Dim LL2 As String
        Form1.ComboBox14.Items.Clear()
        Form1.ComboBox14.Items.Add("OFF")
        ReadBeginL = True
        For LL = 0 To Form1.DGV.Rows.Count - 1
            ' Bytes 6, 5 and 4 are joined high to low as hex, then prefixed with "2". For example,
            ' bytes 45, 00 and 00 give "2450000", which is 38076416, shown as 380.76416 after
            ' dividing by 100000.
            LL1 = NUMtoHEX(ReadData(LL + 1 + 4, 6)) & NUMtoHEX(ReadData(LL + 1 + 4, 5)) & NUMtoHEX(ReadData(LL + 1 + 4, 4))
            LL1 = 2 & LL1
            ' Bit value 2 of byte 9 chooses the path: band matching when it is set, and listing in
            ' ComboBox14 when it is clear.
            If ((ReadData(LL + 1 + 4, 9) And 2) \ 2) <> 0 Then
                ' All-FF or all-00 frequency bytes mark an empty channel, so the cell is cleared
                ' and the rest of the row is skipped by the check below.
                If LL1 = "2FFFFFF" Or LL1 = "2000000" Then
                    Form1.DGV.Item(1, LL).Value = Nothing
                Else
                    Dim RXFQ As Single = CDbl("&H" & LL1) / 100000
                    If RXFQMin < RXFQ And RXFQ < RXFQMax Then
                    Else
                        ' Steps ComboBox1 through the bands and re-reads RXFQMin and RXFQMax each
                        ' time. The loop stops at the first band whose range holds the value; if
                        ' none does, the last index stays selected.
                        For Band = 0 To Com1Max - 1
                            Form1.ComboBox1.SelectedIndex = Band
                            If RXFQMin < (CDbl("&H" & LL1) / 100000) And (CDbl("&H" & LL1) / 100000) < RXFQMax Then
                                Exit For
                            End If
                        Next
                    End If
                    Form1.DGV.Item(1, LL).Value = Format(CDbl("&H" & LL1) / 100000, "000.00000")
                End If
            Else
                If LL1 = "2FFFFFF" Or LL1 = "2000000" Then
                    Form1.DGV.Item(1, LL).Value = Nothing
                Else
                    ' Only rows taking this path are listed in ComboBox14, by their 1-based
                    ' number, after the "OFF" entry.
                    Form1.ComboBox14.Items.Add(LL + 1)
                    LL1 = "&H" & LL1
                    Try
                        Form1.DGV.Item(1, LL).Value = Format(CInt(LL1) / 100000, "000.00000")
                    Catch ex As Exception
                        Form1.DGV.Item(1, LL).Value = ""
                        ReadData(LL + 1 + 4, 4) = 255
                        ReadData(LL + 1 + 4, 5) = 255
                        ReadData(LL + 1 + 4, 6) = 255
                        Continue For
                    End Try
                End If
            End If

            ' A blank string also compares equal to Nothing here, so both cleared and blanked
            ' frequency cells skip the columns below.
            If Form1.DGV.Item(1, LL).Value <> Nothing Then
                ' Bit value 2 of byte 11 decides whether bytes 10 and 9 are decoded as a tone or
                ' the cell is shown as encrypted.
                If ((ReadData(LL + 1 + 4, 11) And 2) \ 2) <> 0 Then
                    LL2 = NUMtoHEX(ReadData(LL + 1 + 4, 10)) & NUMtoHEX(ReadData(LL + 1 + 4, 9))
                    If LL2 = "FFFF" Then
                        Form1.DGV.Item(2, LL).Value = "OFF"
                    Else
                        ' The first hex digit picks the form. With 0 or any other digit not
                        ' handled below, the four digits are read as decimal tenths, so "0885"
                        ' shows 88.5. With 8 or C, the last three digits are read as hex and
                        ' passed to TenToEight, then wrapped with D and N or D and I.
                        If Left(LL2, 1) = "0" Then
                            LL2 = Format(Val(LL2) / 10, "0.0")
                        ElseIf Left(LL2, 1) = "8" Then
                            LL2 = Replace("D" & Module1_DataPublic.TenToEight(CInt(Val("&H" & Mid(LL2, 2, 3)))) & "N", " ", "")
                        ElseIf Left(LL2, 1) = "C" Then
                            LL2 = Replace("D" & Module1_DataPublic.TenToEight(CInt(Val("&H" & Mid(LL2, 2, 3)))) & "I", " ", "")
                        Else
                            LL2 = Format(Val(LL2) / 10, "0.0")
                        End If
                        Form1.DGV.Item(2, LL).Value = LL2
                    End If
                Else
                    If LangFlag = True Then
                        Form1.DGV.Item(2, LL).Value = "加密"
                    Else
                        Form1.DGV.Item(2, LL).Value = "Encrypted"
                    End If
                End If

                ' Each flag bit of byte 11 selects item 0 or 1 from its column's item list. Bit
                ' value 2 is reused for column 12.
                Form1.DGV.Item(5, LL).Value = Form1.Column6.Items.Item((ReadData(LL + 1 + 4, 11) And 16) \ 16)
                Form1.DGV.Item(6, LL).Value = Form1.Column7.Items.Item((ReadData(LL + 1 + 4, 11) And 8) \ 8)
                Form1.DGV.Item(7, LL).Value = Form1.Column8.Items.Item((ReadData(LL + 1 + 4, 11) And 4) \ 4)
                Form1.DGV.Item(8, LL).Value = Form1.Column9.Items.Item((ReadData(LL + 1 + 4, 11) And 1) \ 1)
                Form1.DGV.Item(9, LL).Value = Form1.Column10.Items.Item((ReadData(LL + 1 + 4, 11) And 32) \ 32)
                Form1.DGV.Item(10, LL).Value = Form1.Column11.Items.Item((ReadData(LL + 1 + 4, 11) And 64) \ 64)
                Form1.DGV.Item(11, LL).Value = Form1.Column12.Items.Item((ReadData(LL + 1 + 4, 11) And 128) \ 128)
                Form1.DGV.Item(12, LL).Value = Form1.Column13.Items.Item((ReadData(LL + 1 + 4, 11) And 2) \ 2)

                ' Filled rows are shaded in columns 0, 1, 6 and 7, and cells 0, 1 and 6 are locked
                ' against editing.
                Form1.DGV.Rows.Item(LL).Cells(0).Style.BackColor = System.Drawing.Color.Gray
                Form1.DGV.Rows.Item(LL).Cells(1).Style.BackColor = System.Drawing.Color.Gray
                Form1.DGV.Rows.Item(LL).Cells(6).Style.BackColor = System.Drawing.Color.Gray
                Form1.DGV.Rows.Item(LL).Cells(7).Style.BackColor = System.Drawing.Color.Gray

                Form1.DGV.Item(0, LL).ReadOnly = True
                Form1.DGV.Item(1, LL).ReadOnly = True
                Form1.DGV.Item(6, LL).ReadOnly = True
            End If
        Next
        ReadBeginL = False
        With Form1
            ' A nonzero bit test converts to True. Bits with value 12 give ComboBox8 an index from
            ' 0 to 3.
            .CheckBox1.Checked = ReadData(31, 4) And 2
            .CheckBox2.Checked = ReadData(31, 4) And 1
            ' Each Try falls back to index 0 when the byte is outside the combo box's item range.
            Try
                .ComboBox8.SelectedIndex = (ReadData(31, 4) And 12) \ 4
            Catch ex As Exception
                .ComboBox8.SelectedIndex = 0
            End Try

            Try
                .ComboBox7.SelectedIndex = (ReadData(31, 4) And 64) \ 64
            Catch ex As Exception
                .ComboBox7.SelectedIndex = 0
            End Try

            Try
                .ComboBox2.SelectedIndex = ReadData(31, 5)
            Catch ex As Exception
                .ComboBox2.SelectedIndex = 0
            End Try
            Try
                .ComboBox3.SelectedIndex = ReadData(31, 6)
            Catch ex As Exception
                .ComboBox3.SelectedIndex = 0
            End Try
            Try
                .ComboBox4.SelectedIndex = ReadData(31, 7)
            Catch ex As Exception
                .ComboBox4.SelectedIndex = 0
            End Try
            Try
                .ComboBox5.SelectedIndex = ReadData(31, 8)
            Catch ex As Exception
                .ComboBox5.SelectedIndex = 0
            End Try
            Try
                ' Masking with 191 drops only the bit with value 64, so higher bits can produce an
                ' index that is out of range and caught.
                .ComboBox15.SelectedIndex = ReadData(31, 4) And 191
            Catch ex As Exception
                .ComboBox15.SelectedIndex = 0
            End Try
            Try
                .ComboBox12.SelectedIndex = ReadData(32, 5)
            Catch ex As Exception
                .ComboBox12.SelectedIndex = 0
            End Try
            Try
                .ComboBox11.SelectedIndex = ReadData(32, 6)
            Catch ex As Exception
                ReadData(126, 5) = 0
                .ComboBox11.SelectedIndex = 0
            End Try
        End With
    End Sub

    Sub WritePassword()
        Dim KK As Integer
        ' An empty TextBox2 stores TextBox1 directly. Each character is encoded by MCodeWRITE into
        ' bytes 9 onward, and the unused slots up to byte 16 are filled with 255.
        If Form1.TextBox2.Text = "" Then '判定重置密码
            For KK = 1 To Len(Form1.TextBox1.Text)
                ReadData(32, 8 + KK) = MCodeWRITE(Mid(Form1.TextBox1.Text, KK, 1))
            Next
            For KK = Len(Form1.TextBox1.Text) + 1 To 8
                ReadData(32, 8 + KK) = 255
            Next
        Else
            ' Equal entries clear all eight bytes and set PasswordCleared.
            If Form1.TextBox1.Text = Form1.TextBox2.Text Then
                For KK = 1 To 8
                    ReadData(32, 8 + KK) = 255
                Next
                PasswordCleared = True
            Else
                ' Different entries store TextBox2 with the same 255 padding. The padding loop
                ' does not run when the text already fills all eight slots.
                PasswordCleared = False
                For KK = 1 To Len(Form1.TextBox2.Text)
                    ReadData(32, 8 + KK) = MCodeWRITE(Mid(Form1.TextBox2.Text, KK, 1))
                Next
                For KK = Len(Form1.TextBox2.Text) + 1 To 8
                    ReadData(32, 8 + KK) = 255
                Next
            End If
        End If
    End Sub

End Module

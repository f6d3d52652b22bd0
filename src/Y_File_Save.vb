' SaveDataChange turns rows 5 to 130 of ReadData into lines of twelve space-separated hex bytes in
' StrWrite; File_Save then overwrites FileName with DatFirstName followed by StrWrite rows 5 to
' 32.
Imports System.IO
Module Y_File_Save
    Sub File_Save(ByVal FileName As String)
        SaveDataChange(5, 130)
        Dim Stream As New StreamWriter(FileName)
        Stream.WriteLine(DatFirstName)
        Stream.Flush()
        For K = 5 To 32
            Stream.WriteLine(StrWrite(K))
            Stream.Flush()
        Next K
        Stream.Close()
    End Sub

    Sub SaveDataChange(ByVal A As Integer, ByVal B As Integer)
        Dim Strs As String
        For i = A To B
            Strs = ""

            For w = 0 To 11
                Strs = Strs & ToHexPadded(ReadData(i, w)) & Space(1)
            Next w

            StrWrite(i) = Strs
        Next i
    End Sub

End Module

''' <summary>
''' Checks that Get_DNLangtext turns a coded Dimtext into long text, one output line per code line,
''' and looks up numbered blocks in the langtexte table it is passed.
''' </summary>
Public Class DatanormLangtextTests
    <Fact>
    Public Sub Get_DNLangtext_expands_a_coded_Dimtext_line_by_line()
        Dim articles As New DataTable
        For Each column In {"LfKennz", "ArtikelNr", "TextKennz", "Kurztext1", "Kurztext2", "Dimtext", "LangtextNr"}
            articles.Columns.Add(column)
        Next
        Dim row As DataRow = articles.Rows.Add("LF1", "1001", "", "Schraube", "", "T|1" & vbCrLf & "T|2" & vbCrLf & "E|3|12$" & vbCrLf & "F|frei", "")
        Dim langtexte As New DataTable
        For Each column In {"LfKennz", "LangtextNr", "Langtext"}
            langtexte.Columns.Add(column)
        Next
        langtexte.Rows.Add("LF1", "1", "Block eins")
        ' The test expects "12$" to fill the three $ in "L=$$$mm" as "L=12 mm", and "T|2", which
        ' has no block 2, to add no line.
        langtexte.Rows.Add("LF1", "3", "L=$$$mm")

        Assert.Equal("Block eins" & vbCrLf & "L=12 mm" & vbCrLf & "frei",
                     Get_DNLangtext(row, "", "", "", "", "", 0, "", langtexte))
    End Sub
End Class

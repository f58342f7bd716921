''' <summary>
''' Runs the whole program against seeded MySQL material tables and checks both the SQLite file it
''' builds and the zip it uploads to the fixture. Each instance has its own export folder and
''' database name, so WaitFor matches only its own upload. Before every test, the constructor
''' reseeds three articles, two tree nodes and two node links.
''' </summary>
<Collection("StandIn")>
Public Class MaterialExportTests
    Private ReadOnly StandIn As StandInFixture
    Private ReadOnly ExportFolder As String = NewTempFile("materialexport", "")
    Private ReadOnly DbName As String = "mat_" & Guid.NewGuid.ToString("N")

    Public Sub New(fixture As StandInFixture)
        StandIn = fixture
        IO.Directory.CreateDirectory(ExportFolder)
        Assert.True(cEinst.Read_All())
        Dim db As String = cEinst.MySQL_DB_Material
        For Each table In {"Artikel", "Langtexte", "ArtikelTree", "ArtikelTreeArtikel"}
            MySqlExec(db, "DELETE FROM " & table)
        Next
        Dim sql As String = "INSERT INTO Artikel (IdentNr, LfKennz, ArtikelNr, Matchcode, Kurztext1, Kurztext2, Langtext, ME, EK, VK2) VALUES (@p0, @p1, @p2, @p3, @p4, @p5, @p6, @p7, @p8, @p9)"
        ' A1's Langtext is RTF, and the export is expected to hold it as the plain
        ' "Sechskantschraube aus Edelstahl", with Kurztext as Kurztext1 and Kurztext2 joined by a
        ' line break.
        MySqlExec(db, sql, "A1", "LF1", "1001", "SCHRAUBE", "Schraube M6", "verzinkt", "{\rtf1\ansi Sechskantschraube aus {\b Edelstahl}\par}", "St", 0.05, 0.07)
        MySqlExec(db, sql, "A2", "LF1", "1002", "MUTTER", "Mutter M6", Nothing, "Mutter mit Flansch", "St", 0.02, 0.03)
        MySqlExec(db, sql, "A3", "LF2", "2001", "DUEBEL", "Dübel 8 mm", Nothing, Nothing, "St", 0.01, 0.02)
        MySqlExec(db, "INSERT INTO ArtikelTree (ID, ParentID, Text) VALUES (@p0, @p1, @p2)", 1, 0, "Befestigung")
        MySqlExec(db, "INSERT INTO ArtikelTree (ID, ParentID, Text) VALUES (@p0, @p1, @p2)", 2, 1, "Schrauben")
        MySqlExec(db, "INSERT INTO ArtikelTreeArtikel (NodeID, IdentNr) VALUES (@p0, @p1)", 2, "A1")
        MySqlExec(db, "INSERT INTO ArtikelTreeArtikel (NodeID, IdentNr) VALUES (@p0, @p1)", 1, "A2")
    End Sub

    Private Function RunMaterialExport(filter As String) As String
        ' RunProgram takes these settings and returns the program folder, which is used below to
        ' find the exe and info.ini.
        Return RunProgram(New Dictionary(Of String, String) From {
            {"ExpSQLiteDB", IO.Path.Combine(ExportFolder, DbName & ".db")}, {"ExpFilter", filter},
            {"ExpArtikelAbw", "Abw1"}, {"WS_URL", StandInFixture.Url}})
    End Function

    <Fact>
    Public Sub The_program_exports_articles_tree_and_links_with_a_full_text_index_and_uploads_the_zip()
        Dim programFolder As String = RunMaterialExport("")

        Dim line As String = StandIn.WaitFor("FileName=" & DbName & ".zip")
        ' Info reports the article count, here all 3 seeded articles, and ArtikelAbw is passed
        ' through from the settings.
        Assert.Contains("Info=3 Artikel", line)
        Assert.Contains("ArtikelAbw=Abw1", line)
        Dim unzipped As String = NewTempFile("unzipped", "")
        IO.Compression.ZipFile.ExtractToDirectory(IO.Path.Combine(StandIn.Folder, DbName & ".zip"), unzipped)
        Dim file As String = IO.Path.Combine(unzipped, DbName & ".db")

        ' The query trims CR and LF from Langtext. A3 has no Langtext, so its last column is
        ' empty.
        Assert.Equal({"A1|Schraube M6" & vbCrLf & "verzinkt|Sechskantschraube aus Edelstahl", "A2|Mutter M6|Mutter mit Flansch", "A3|Dübel 8 mm|"},
                     SQLiteRows(file, "SELECT IdentNr, Kurztext, trim(Langtext, char(10, 13)) FROM artikel ORDER BY IdentNr"))
        Assert.Equal({"1|0|Befestigung", "2|1|Schrauben"}, SQLiteRows(file, "SELECT ID, ParentID, Text FROM artikeltree ORDER BY ID"))
        Assert.Equal({"1|A2", "2|A1"}, SQLiteRows(file, "SELECT ArtikelTreeID, IdentNr FROM artikeltreeartikel ORDER BY ArtikelTreeID"))
        ' fts_artikel is a full-text index, and matching a word from inside A1's RTF text finds
        ' A1.
        Assert.Equal({"A1"}, SQLiteRows(file, "SELECT IdentNr FROM fts_artikel WHERE fts_artikel MATCH 'Edelstahl'"))

        Dim version As String = Reflection.AssemblyName.GetAssemblyName(IO.Path.Combine(programFolder, "MaterialSQLiteExport.exe")).Version.ToString
        ' The info.ini next to the program must record the exe's assembly version.
        Assert.Equal(version, New ConfigFile(IO.Path.Combine(programFolder, "info.ini")).ReadValue("info", "Version"))
    End Sub

    <Fact>
    Public Sub The_filter_narrows_the_articles()
        ' The filter is MySQL syntax. Only A3 has LfKennz 'LF2', so Info says 1 Artikel.
        RunMaterialExport("LfKennz = 'LF2'")

        Assert.Contains("Info=1 Artikel", StandIn.WaitFor("FileName=" & DbName & ".zip"))
        Assert.Equal({"A3"}, SQLiteRows(IO.Path.Combine(ExportFolder, DbName & ".db"), "SELECT IdentNr FROM artikel"))
    End Sub

    <Fact>
    Public Sub A_last_batch_smaller_than_50000_rows_is_written()
        ' 50000 more rows plus the 3 seeded rows make 50003. That is one full batch of 50000 and a
        ' last batch of 3, which must also be written.
        MySqlExec(cEinst.MySQL_DB_Material, "INSERT INTO Artikel (IdentNr, Kurztext1) SELECT CONCAT('S', seq), 'Serie' FROM seq_1_to_50000")

        RunMaterialExport("")

        Assert.Equal({"50003"}, SQLiteRows(IO.Path.Combine(ExportFolder, DbName & ".db"), "SELECT COUNT(*) FROM artikel"))
    End Sub

    <Fact>
    Public Sub A_link_row_that_the_count_misses_is_written()
        ' A link with a NULL NodeID is still exported, with ArtikelTreeID 0.
        MySqlExec(cEinst.MySQL_DB_Material, "INSERT INTO ArtikelTreeArtikel (NodeID, IdentNr) VALUES (@p0, @p1)", DBNull.Value, "A3")

        RunMaterialExport("")

        Assert.Equal({"0|A3", "1|A2", "2|A1"}, SQLiteRows(IO.Path.Combine(ExportFolder, DbName & ".db"), "SELECT ArtikelTreeID, IdentNr FROM artikeltreeartikel ORDER BY ArtikelTreeID"))
    End Sub
End Class

Imports System.Data.SQLite

Public Class ExpKundenTests
    ''' <summary>
    ''' xUnit builds a new instance for each test, so every test starts from the same seed. The five
    ''' MySQL tables are emptied, then two customers are added, each with one site, one installation
    ''' and one measurement, and a fresh SQLite file is set as the export target.
    ''' </summary>
    Public Sub New()
        Assert.True(cEinst.Read_All())
        cEinst.ExpSQLiteDB = NewTempFile("kunden", ".db")
        For Each table In {"Kdn", "KdnObj", "Anlagen", "AnlagenMesswerte", "AnlagenTypen"}
            MySqlExec(cEinst.MySQL_DB_Adressen, "DELETE FROM " & table)
        Next
        Dim db As String = cEinst.MySQL_DB_Adressen
        MySqlExec(db, "INSERT INTO AnlagenTypen (AnlTypeID, AnlTypeBez, AnlFld01, MesswFld01) VALUES (@p0, @p1, @p2, @p3)", 1, "Heizung", "Kessel", "Abgas")
        MySqlExec(db, "INSERT INTO AnlagenTypen (AnlTypeID, AnlTypeBez, AnlFld01, MesswFld01) VALUES (@p0, @p1, @p2, @p3)", 2, "Lüftung", "Gerät", "Luftmenge")
        MySqlExec(db, "INSERT INTO Kdn (Nr, Matchcode, Name1, `Straße`, `S-PLZ`, `S-Ort`, Tel4) VALUES (@p0, @p1, @p2, @p3, @p4, @p5, @p6)", 1, "MUELLER", "Müller GmbH", "Hauptstraße 1", "12345", "Berlin", "info@mueller.de")
        MySqlExec(db, "INSERT INTO Kdn (Nr, Matchcode, Name1) VALUES (@p0, @p1, @p2)", 2, "SCHMIDT", "Schmidt KG")
        MySqlExec(db, "INSERT INTO KdnObj (ObjID, KundenNr, Objekt, ObjName1, `ObjS-PLZ`) VALUES (@p0, @p1, @p2, @p3, @p4)", 10, 1, "Haus A", "Wohnhaus", "12345")
        MySqlExec(db, "INSERT INTO KdnObj (ObjID, KundenNr, Objekt, ObjName1) VALUES (@p0, @p1, @p2, @p3)", 20, 2, "Halle", "Lagerhalle")
        ' Installation 100 sits on site 10 of customer 1 and uses type 2, so the first linked row
        ' expects "Lüftung". Installation 200 on site 20 uses type 1, which gives "Heizung".
        MySqlExec(db, "INSERT INTO Anlagen (AnlID, ObjID, GUID, AnlTypeID, Anl01, LetzteWartung) VALUES (@p0, @p1, @p2, @p3, @p4, @p5)", 100, 10, "guid-anl-1", 2, "Typ X", New Date(2026, 3, 1))
        MySqlExec(db, "INSERT INTO Anlagen (AnlID, ObjID, GUID, AnlTypeID, Anl01) VALUES (@p0, @p1, @p2, @p3, @p4)", 200, 20, "guid-anl-2", 1, "Typ Y")
        MySqlExec(db, "INSERT INTO AnlagenMesswerte (MessID, AnlID, GUID, Datum, Messw01) VALUES (@p0, @p1, @p2, @p3, @p4)", 1000, 100, "guid-mess-1", New Date(2026, 3, 2), "42")
        MySqlExec(db, "INSERT INTO AnlagenMesswerte (MessID, AnlID, GUID, Messw01) VALUES (@p0, @p1, @p2, @p3)", 2000, 200, "guid-mess-2", "7")
    End Sub

    ''' <summary>
    ''' The joins use the export's column names (KdnNr, ObjKdnNr, AnlKdnNr with AnlObjekt,
    ''' MesswAnlGUID), not the MySQL ones, so a row appears only if every link was carried into the
    ''' export. SQLiteRows returns each row as its columns joined by "|".
    ''' </summary>
    Private Const LinkedRows As String = "SELECT k.KdnNr, k.KdnName1, o.Objekt, a.AnlTypeBez, a.Anl01, m.Messw01 FROM Kdn k " &
        "JOIN KdnObj o ON o.ObjKdnNr = k.KdnNr JOIN Anlagen a ON a.AnlKdnNr = o.ObjKdnNr AND a.AnlObjekt = o.Objekt " &
        "JOIN AnlagenMesswerte m ON m.MesswAnlGUID = a.AnlGUID ORDER BY k.KdnNr"

    <Fact>
    Public Sub Exp_Kdn_CreateDB_builds_the_five_tables()
        Using conn As SQLiteConnection = GetSQLiteConn()
            modExpKunden.Exp_Kdn_CreateDB(conn)
        End Using
        ' sqlite_master lists the tables that were created, and ORDER BY name fixes the expected
        ' order.
        Assert.Equal({"Anlagen", "AnlagenMesswerte", "AnlagenTypen", "Kdn", "KdnObj"},
                     SQLiteRows(cEinst.ExpSQLiteDB, "SELECT name FROM sqlite_master WHERE type = 'table' ORDER BY name"))
    End Sub

    <Fact>
    Public Sub Exp_Kdn_writes_customers_sites_installations_and_measurements_linked()
        ' An empty filter exports every customer.
        Assert.True(modExpKunden.Exp_Kdn(""))

        Assert.Equal({"1|Müller GmbH|Haus A|Lüftung|Typ X|42", "2|Schmidt KG|Halle|Heizung|Typ Y|7"}, SQLiteRows(cEinst.ExpSQLiteDB, LinkedRows))
        ' The source columns Straße, S-PLZ, S-Ort and Tel4 come out as KdnStrasse, KdnPLZ, KdnOrt
        ' and KdnMail.
        Assert.Equal({"1|Hauptstraße 1|12345|Berlin|info@mueller.de"}, SQLiteRows(cEinst.ExpSQLiteDB, "SELECT KdnNr, KdnStrasse, KdnPLZ, KdnOrt, KdnMail FROM Kdn WHERE KdnNr = '1'"))
        Assert.Equal({"Heizung|Kessel|Abgas", "Lüftung|Gerät|Luftmenge"}, SQLiteRows(cEinst.ExpSQLiteDB, "SELECT AnlTypeBez, AnlFld01, MesswFld01 FROM AnlagenTypen ORDER BY AnlTypeBez"))
    End Sub

    <Fact>
    Public Sub Exp_Kdn_with_a_filter_exports_only_the_matching_customers()
        ' The filter uses MySQL column names and also narrows the dependent tables, so only
        ' customer 2's site, installation and measurement are written.
        Assert.True(modExpKunden.Exp_Kdn("Nr = 2"))

        Assert.Equal({"2|Schmidt KG|Halle|Heizung|Typ Y|7"}, SQLiteRows(cEinst.ExpSQLiteDB, LinkedRows))
        Assert.Equal({"2"}, SQLiteRows(cEinst.ExpSQLiteDB, "SELECT KdnNr FROM Kdn"))
    End Sub

    <Fact>
    Public Sub Exp_Kdn_logs_a_row_that_fails_its_insert_and_goes_on()
        ' Installation 101 reuses the GUID of installation 100, so one of the two SQLite inserts
        ' breaks the UNIQUE constraint on Anlagen.AnlGUID. The export logs this, goes on and still
        ' returns True, and the kept row is installation 100's, with "Typ X" and "Lüftung".
        MySqlExec(cEinst.MySQL_DB_Adressen, "INSERT INTO Anlagen (AnlID, ObjID, GUID, AnlTypeID) VALUES (@p0, @p1, @p2, @p3)", 101, 10, "guid-anl-1", 1)
        Dim errorTxt As String = IO.Path.Combine(ApplicationPath(), "Error.txt")
        ' Deleting Error.txt first means the Contains check sees only what this run logged.
        IO.File.Delete(errorTxt)

        Assert.True(modExpKunden.Exp_Kdn(""))

        Assert.Contains("UNIQUE constraint failed: Anlagen.AnlGUID", IO.File.ReadAllText(errorTxt))
        Assert.Equal({"1|Müller GmbH|Haus A|Lüftung|Typ X|42", "2|Schmidt KG|Halle|Heizung|Typ Y|7"}, SQLiteRows(cEinst.ExpSQLiteDB, LinkedRows))
    End Sub

    <Fact>
    Public Sub The_lists_report_a_successful_Fill()
        ' A constructor given a filter fills the list at once and reports the result in OK.
        Dim kdn As New Tab_KdnList("Nr = 1")
        Dim kdnObj As New Tab_KdnObjList("KundenNr = 1")
        Dim anlagen As New Tab_AnlagenList("ObjID = 10")
        Dim messwerte As New Tab_AnlagenMesswerteList("AnlID = 100")
        Dim typen As New Tab_AnlagenTypenList("")

        Assert.True(kdn.OK And kdnObj.OK And anlagen.OK And messwerte.OK And typen.OK)
        ' VB's And evaluates both sides, so every Fill runs even after one of them returns False.
        Assert.True(kdn.Fill("Nr = 2") And kdnObj.Fill("KundenNr = 2") And anlagen.Fill("ObjID = 20") And messwerte.Fill("AnlID = 200") And typen.Fill("AnlTypeID = 2"))
    End Sub

    <Fact>
    Public Sub Tab_Kdn_insert_and_update_write_every_field_and_report_it()
        Dim kdn As New Tab_Kdn
        ' Read returns the text "True" or "False". Customer 3 is not seeded, and the later Read(3)
        ' shows that insert stores the record under that number.
        Assert.Equal("False", kdn.Read(3))
        kdn.Name1 = "Neu GmbH"
        kdn.Fax = "030 1"
        Assert.True(kdn.insert())

        kdn.Fax = "030 2"
        kdn.MwSt = 7
        kdn.KzMwStAnwenden = True
        kdn.ArtikelTreeID = 5
        Assert.True(kdn.update())

        Dim stored As New Tab_Kdn
        Assert.Equal("True", stored.Read(3))
        Assert.Equal({"030 2", "7", "True", "5"}, {stored.Fax, CStr(stored.MwSt), CStr(stored.KzMwStAnwenden), CStr(stored.ArtikelTreeID)})
        ' update on customer number 99, which does not exist, returns False.
        Assert.False((New Tab_Kdn With {.Nr = 99}).update())
    End Sub

    <Fact>
    Public Sub Tab_KdnObj_insert_and_update_write_every_field_and_report_it()
        ' The keyed constructor reads at once. Customer 1 has no site "Lager", so NoMatch is True.
        Dim obj As New Tab_KdnObj("1", "Lager")
        Assert.True(obj.NoMatch)
        obj.ObjFax = "030 1"
        Assert.True(obj.insert())

        Assert.Equal("True", obj.Read("1", "Lager"))
        obj.ObjFax = "030 2"
        obj.Objwww = "www.mueller.de"
        Assert.True(obj.update())

        Dim stored As New Tab_KdnObj("1", "Lager")
        Assert.Equal({"030 2", "www.mueller.de"}, {stored.ObjFax, stored.Objwww})
    End Sub

    <Fact>
    Public Sub Insert_after_a_Read_that_found_nothing_reports_success()
        ' Type 99 and the measurement GUID are not seeded, so both start with NoMatch, and insert
        ' must still report True.
        Dim typ As New Tab_AnlagenTypen(99)
        Assert.True(typ.NoMatch)
        typ.AnlTypeBez = "Klima"
        Assert.True(typ.insert())

        Dim messwert As New Tab_AnlagenMesswerte("guid-mess-neu")
        Assert.True(messwert.NoMatch)
        messwert.AnlID = 100
        messwert.Datum = New Date(2026, 4, 1)
        Assert.True(messwert.insert())
        ' A fresh instance reads the GUID back, which proves the row was stored.
        Assert.Equal("True", New Tab_AnlagenMesswerte().Read("guid-mess-neu"))
    End Sub
End Class

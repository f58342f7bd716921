''' <summary>
''' Exports customer data from a MySQL source into a new SQLite database, packs that database into a
''' zip archive and uploads the archive to a transfer web service. Exp runs four stages in order:
''' delete the old database file, export, compress and send. Each later stage runs only if the one
''' before it returned True, and the first failure is shown in a message. The export is nested: each
''' customer row is written, then its objects, then each object's installations, then each
''' installation's measurements, all over the one SQLite connection passed down. Progress goes into
''' the shared ProBar1 and ProBar2 properties, and errors are logged inside each function, so
''' callers see failure only in the Boolean result.
''' </summary>
Module modExpKunden

#Region "Exp"
    ''' <summary>
    ''' Returns True only when delete, export, zip and upload all succeed. An exception caught here
    ''' is logged, and the function returns whatever value Exp last held.
    ''' </summary>
    Function Exp() As Boolean
        Dim fName As String = "Function modExpKunden.Exp "
        Exp = False

        Try

            ' The first bar counts the five stages, using values 1 to 5.
            ProBar1_Max = 5

            ProBar1_Value = 1
            ProBar1_Text = "Daten aufbereiten ..."
            ' The SQLite file is removed first so that the export builds its tables in a fresh
            ' database. If the delete fails, the export, compression and upload steps are skipped.
            Exp = File_Delete(cEinst.ExpSQLiteDB)
            If Exp = False Then
                hwMsg_OK("Die Datei " & cEinst.ExpSQLiteDB & " konnte nicht neu angelegt werden!")
            End If

            ' The export runs only after the old database file was removed. The filter from the
            ' settings is passed on and becomes a raw WHERE clause.
            If Exp = True Then
                ProBar1_Value = 2
                Exp = Exp_Kdn(cEinst.ExpFilter)
                If Exp = False Then
                    hwMsg_OK("Daten konnten nicht exportiert werden!")
                End If

            End If

            ' Exp_Kdn sets ProBar1_Max to the customer count, so the maximum is set back to 5 here
            ' before the remaining stages.
            ProBar1_Max = 5

            ProBar1_Text = "Daten komprimieren ..."
            If Exp = True Then
                ProBar1_Value = 3
                Exp = Exp_CreateZip()
                If Exp = False Then
                    hwMsg_OK("Die Datei konnte nicht komprimiert werden!")
                End If

            End If

            If Exp = True Then
                ProBar1_Value = 4
                ProBar1_Text = "Daten senden ..."
                Exp = Exp_Senden()
                If Exp = False Then
                    hwMsg_OK("Die Datei wurde nicht versendet!")

                End If

            Else

            End If

            ' Reached whether or not the stages succeeded, so the bar ends at "Fertig" even after
            ' a failure.
            ProBar1_Value = 5
            ProBar1_Text = "Fertig ..."

        Catch ex As Exception
            WriteErrorLog(ex.Message & " " & ex.StackTrace)
            cWSLog.WriteLog("", fName, "", 1, ex.Message, ex.StackTrace)
        End Try
        Return Exp
    End Function

    ''' <summary>
    '''  Exp_Kdn
    ''' </summary>
    ''' <param name="filter"></param>
    ''' <returns></returns>
    Function Exp_Kdn(filter As String) As Boolean
        ' The filter is added to the log name so a logged error shows which selection was being
        ' exported.
        Dim fName As String = "Function modExp_Kdn.Exp_Kdn " & filter
        Exp_Kdn = False
        Dim Success As Boolean = False

        Try
            Dim connSql As MySql.Data.MySqlClient.MySqlConnection = GetNewConnByTable("Kdn")
            Dim connSQLite As System.Data.SQLite.SQLiteConnection = GetSQLiteConn()
            If Not IsNothing(connSql) And Not IsNothing(connSQLite) Then
                Using connSql
                    Using connSQLite
                        ' The tables are created and the installation types filled before any
                        ' customer row is inserted. Their Boolean results are not checked, so
                        ' problems there show only in the logs.
                        Exp_Kdn_CreateDB(connSQLite)
                        Exp_Kdn_AnlagenTypen(connSQLite)

                        ProBar1_Text = "Export Kunden ..."
                        Dim sqlSelect = "SELECT * FROM Kdn"
                        ' With an empty filter every customer is read. Otherwise the text is
                        ' appended unchanged: for example, "Nr > 100" gives "SELECT * FROM Kdn
                        ' WHERE Nr > 100". The same filter goes to Get_Count, so the bar maximum
                        ' is taken from the same selection.
                        If Len(filter) <> 0 Then
                            sqlSelect = sqlSelect & " WHERE " & filter
                        End If

                        Dim tab As New Tab_Kdn
                        ProBar1_Max = tab.Get_Count(connSql, filter)
                        Dim dtTab As New Mob_KdnDT

                        Using command As New MySql.Data.MySqlClient.MySqlCommand(sqlSelect, connSql)
                            Try
                                connSql.Open()
                                Dim reader As MySql.Data.MySqlClient.MySqlDataReader = command.ExecuteReader()
                                Dim i As Long = 0
                                Do While reader.Read()
                                    ' The value is set before the increment, so the first customer
                                    ' shows 0 and the last shows count minus 1.
                                    ProBar1_Value = i
                                    ProBar1_Text = "Kunde " & i
                                    tab.FillFromDataReader(reader)
                                    Dim mob As New Mob_Kdn
                                    mob.KdnNr = tab.Nr
                                    mob.KdnSuchbegriff = tab.Matchcode
                                    mob.KdnAnrede = tab.Anrede
                                    mob.KdnName1 = tab.Name1
                                    mob.KdnName2 = tab.Name2
                                    mob.KdnName3 = tab.Name3
                                    mob.KdnStrasse = tab.Strasse
                                    mob.KdnPLZ = tab.SPLZ
                                    mob.KdnOrt = tab.SOrt
                                    mob.KdnTel1 = tab.Tel1
                                    mob.KdnTel2 = tab.Tel2
                                    mob.KdnTel3 = tab.Tel3
                                    ' The mail field is filled from the fourth phone field of the
                                    ' source row.
                                    mob.KdnMail = tab.Tel4
                                    mob.KdnAnsprechpartner = tab.Ansprechpartner
                                    mob.KdnBemerkungen = tab.Bemerkungen
                                    mob.KdnHinweis = tab.Hinweis

                                    mob.insertSQLite(connSQLite)

                                    ' This customer's objects are exported right after the
                                    ' customer row, using the same number that was written to
                                    ' KdnNr.
                                    Exp_Kdn_KdnObj(connSQLite, tab.Nr)

                                    ' Clears the second bar, which the nested object export drove,
                                    ' before the next customer.
                                    ProBar2_Value = 0
                                    ProBar2_Text = ""

                                    i = i + 1

                                Loop
                                connSql.Close()
                                ' Set only when the reader loop finishes. An exception from any
                                ' insert inside the loop is caught just below and returns False,
                                ' but rows already written stay in the SQLite file.
                                Exp_Kdn = True

                            Catch ex As Exception
                                WriteErrorLog(ex.Message & " " & ex.StackTrace)
                                cWSLog.WriteLog("", fName, "", 1, ex.Message, ex.StackTrace)
                            End Try
                        End Using
                    End Using
                End Using
            End If

        Catch ex As Exception
            WriteErrorLog(ex.Message & " " & ex.StackTrace)
            cWSLog.WriteLog("", fName, "", 1, ex.Message, ex.StackTrace)
        End Try
        Return Exp_Kdn
    End Function

    ''' <summary>
    ''' Creates the five SQLite tables through their Mob classes, moving the second bar one step per
    ''' table.
    ''' </summary>
    Function Exp_Kdn_CreateDB(connSQLite As System.Data.SQLite.SQLiteConnection) As Boolean
        Dim fName As String = "Function modExpKunden.Exp_Kdn_CreateDB "
        Exp_Kdn_CreateDB = False

        Try
            ProBar1_Text = "Export Datenbank anlegen ..."
            ProBar2_Text = "Tabellen anlegen ..."
            ProBar2_Max = 7
            ProBar2_Value = 0

            ProBar2_Value = 1
            Dim mobKdn As New Mob_Kdn
            mobKdn.createSQLite(connSQLite)

            ProBar2_Value = 2
            Dim mobAnlTyp As New Mob_AnlagenTypen
            mobAnlTyp.createSQLite(connSQLite)

            ProBar2_Value = 3
            Dim mobKdnObj As New Mob_KdnObj
            mobKdnObj.createSQLite(connSQLite)

            ProBar2_Value = 4
            Dim mobAnl As New Mob_Anlagen
            mobAnl.createSQLite(connSQLite)

            ProBar2_Value = 5
            Dim mobAnlMess As New Mob_AnlagenMesswerte
            mobAnlMess.createSQLite(connSQLite)

            ProBar2_Value = 6


        Catch ex As Exception
            WriteErrorLog(ex.Message & " " & ex.StackTrace)
            cWSLog.WriteLog("", fName, "", 1, ex.Message, ex.StackTrace)
        End Try

        Return Exp_Kdn_CreateDB
    End Function

    Function Exp_Kdn_AnlagenTypen(connSQLite As System.Data.SQLite.SQLiteConnection) As Boolean
        Dim fName As String = "Function modExpKunden.Exp_Kdn_AnlagenTypen "

        Exp_Kdn_AnlagenTypen = False
        Try

            ' Every source type is copied. The SQLite type table is filled once per export, before
            ' any installation refers to a type name.
            Dim tabList As New Tab_AnlagenTypenList("")
            For Each tObj In tabList.items
                ProBar1_Text = "Export AnlageTypen ..."
                Dim mobObj As New Mob_AnlagenTypen

                mobObj.AnlTypeBez = tObj.AnlTypeBez

                ' The number of copied fields comes from the target class, so the source object
                ' must offer indexes 1 to AnlFldCount. The same holds for MesswFldCount below.
                For z = 1 To mobObj.AnlFldCount
                    mobObj.AnlFld(z) = tObj.AnlFld(z)
                Next

                For z = 1 To mobObj.MesswFldCount
                    mobObj.MesswFld(z) = tObj.MesswFld(z)
                Next

                mobObj.insertSQLite(connSQLite)

            Next


        Catch ex As Exception
            WriteErrorLog(ex.Message & " " & ex.StackTrace)
            cWSLog.WriteLog("", fName, "", 1, ex.Message, ex.StackTrace)
        End Try

        Return Exp_Kdn_AnlagenTypen
    End Function

    Function Exp_Kdn_KdnObj(connSQLite As System.Data.SQLite.SQLiteConnection, lKundenNr As Integer) As Boolean
        Dim fName As String = "Function modExpKunden.Exp_Kdn_KdnObj "

        Exp_Kdn_KdnObj = False
        Try
            ' The customer number is concatenated into the filter: customer 42 gives "KundenNr =
            ' 42".
            Dim tabList As New Tab_KdnObjList("KundenNr = " & lKundenNr)
            ProBar2_Text = "Export KundenObjekte ..."
            ' The second bar is sized per customer to that customer's object count.
            ProBar2_Max = tabList.count
            ProBar2_Value = 0
            Dim i As Integer = 0
            For Each tObj In tabList.items
                ProBar2_Value = i
                i = i + 1
                Dim mobObj As New Mob_KdnObj

                mobObj.ObjKdnNr = tObj.KundenNr
                mobObj.Objekt = tObj.Objekt
                mobObj.ObjSuchbegriff = tObj.ObjMatchcode
                mobObj.ObjAnrede = tObj.ObjAnrede
                mobObj.ObjName1 = tObj.ObjName1
                mobObj.ObjName2 = tObj.ObjName2
                mobObj.ObjName3 = tObj.ObjName3
                mobObj.ObjStrasse = tObj.ObjStrasse
                mobObj.ObjPLZ = tObj.ObjSPLZ
                mobObj.ObjOrt = tObj.ObjSOrt
                mobObj.ObjAnsprechpartner = tObj.ObjAnsprechpartner
                mobObj.ObjTel1 = tObj.ObjTel1
                mobObj.ObjTel2 = tObj.ObjTel2
                mobObj.ObjTel3 = tObj.ObjTel3
                mobObj.ObjMail = tObj.ObjTel4
                mobObj.ObjBemerkungen = tObj.ObjBemerkungen
                mobObj.ObjHinweis = tObj.ObjHinweis
                mobObj.ObjBreitengrad = tObj.ObjBreitengrad
                mobObj.ObjLaengengrad = tObj.ObjLaengengrad
                mobObj.insertSQLite(connSQLite)

                ' Installations are looked up in the source by the numeric ObjID, but in SQLite
                ' they are linked to their object by customer number and object.
                Exp_Kdn_Anlagen(connSQLite, tObj.ObjID, mobObj.ObjKdnNr, mobObj.Objekt)


            Next


        Catch ex As Exception
            WriteErrorLog(ex.Message & " " & ex.StackTrace)
            cWSLog.WriteLog("", fName, "", 1, ex.Message, ex.StackTrace)
        End Try

        Return Exp_Kdn_KdnObj
    End Function

    Function Exp_Kdn_Anlagen(connSQLite As System.Data.SQLite.SQLiteConnection, lObjID As Integer, KundenNr As String, Objekt As String) As Boolean
        Dim fName As String = "Function modExpKunden.Exp_Kdn_Anlagen "
        Exp_Kdn_Anlagen = False

        Try
            ' One type reader is reused for every installation to turn type IDs into names.
            Dim tabAnlTypen As New Tab_AnlagenTypen

            Dim tabList As New Tab_AnlagenList("ObjID = " & lObjID)
            Dim i As Integer = 0
            For Each tObj In tabList.items
                i = i + 1
                Dim mobObj As New Mob_Anlagen

                mobObj.AnlGUID = tObj.GUID
                mobObj.AnlKdnNr = KundenNr
                mobObj.AnlObjekt = Objekt
                mobObj.AnlHinweis = tObj.Hinweis
                mobObj.AnlSpezielles = tObj.Spezielles
                mobObj.AnlLetzteWartung = tObj.LetzteWartung

                ' Copies installation fields 1 to AnlCount. The index variable is the same i that
                ' counts the loop above.
                For i = 1 To mobObj.AnlCount
                    mobObj.Anl(i) = tObj.Anl(i)
                Next

                ' SQLite stores the type description text instead of the source's numeric type ID.
                mobObj.AnlTypeBez = tabAnlTypen.Read_AnlTypeBez(tObj.AnlTypeID)

                mobObj.insertSQLite(connSQLite)
                ' Measurements are selected by the numeric AnlID but linked in SQLite through the
                ' installation GUID.
                Exp_Kdn_AnlagenMesswerte(connSQLite, tObj.AnlID, tObj.GUID)


            Next
        Catch ex As Exception
            WriteErrorLog(ex.Message & " " & ex.StackTrace)
            cWSLog.WriteLog("", fName, "", 1, ex.Message, ex.StackTrace)
        End Try
        Return Exp_Kdn_Anlagen
    End Function

    Function Exp_Kdn_AnlagenMesswerte(connSQLite As System.Data.SQLite.SQLiteConnection, AnlID As Integer, AnlGUID As String) As Boolean
        Dim fName As String = "Function modExpKunden.Exp_Kdn_AnlagenMesswerte "
        Exp_Kdn_AnlagenMesswerte = False

        Try
            Dim tabList As New Tab_AnlagenMesswerteList("AnlID = " & AnlID)
            Dim i As Integer = 0
            For Each tObj In tabList.items
                i = i + 1
                Dim mobObj As New Mob_AnlagenMesswerte

                mobObj.MesswGUID = tObj.GUID
                ' Each measurement carries its parent's GUID, which is the link to the
                ' installation row written just before.
                mobObj.MesswAnlGUID = AnlGUID
                mobObj.MesswDatum = tObj.Datum
                mobObj.MesswBemerkung = tObj.Bemerkung
                mobObj.MesswKurzBemerkung = tObj.KurzBemerkung
                mobObj.MesswMitarbeiterNr = tObj.MitarbeiterNr

                ' Copies measurement values 1 to MesswCount, with the bounds taken from the target
                ' class.
                For i = 1 To mobObj.MesswCount
                    mobObj.Messw(i) = tObj.Messw(i)
                Next

                mobObj.insertSQLite(connSQLite)

            Next
        Catch ex As Exception
            WriteErrorLog(ex.Message & " " & ex.StackTrace)
            cWSLog.WriteLog("", fName, "", 1, ex.Message, ex.StackTrace)
        End Try
        Return Exp_Kdn_AnlagenMesswerte
    End Function

    Function Exp_CreateZip() As Boolean
        Dim fName As String = "Function modExpKunden.Exp_Kdn_CreateZip "
        Exp_CreateZip = False

        Try

            Dim fList As New List(Of String)
            fList.Add(cEinst.ExpSQLiteDB)

            ' The old archive is removed first. If that delete fails, the function returns False
            ' without writing to the error log.
            If File_Delete(cEinst.ExpSQLiteZip) = True Then
                ' The archive contains only the SQLite database file.
                If zipCreate(cEinst.ExpSQLiteZip, fList) = True Then
                    Exp_CreateZip = True
                Else
                    WriteErrorLog("Die Datei " & cEinst.ExpSQLiteDB & " konnte nicht in das Archiv " & cEinst.ExpSQLiteZip & " gepackt werden.")
                End If
            End If

        Catch ex As Exception
            WriteErrorLog(ex.Message & " " & ex.StackTrace)
            cWSLog.WriteLog("", fName, "", 1, ex.Message, ex.StackTrace)
        End Try
        Return Exp_CreateZip
    End Function

    Function Exp_Senden() As Boolean
        Exp_Senden = False

        Try

            Dim file As New System.IO.FileInfo(cEinst.ExpSQLiteZip)
            ' The second bar is measured in bytes, matching the BytesRead values that the progress
            ' handler writes.
            ProBar2_Max = file.Length

            Using Str As New System.IO.FileStream(cEinst.ExpSQLiteZip, System.IO.FileMode.Open, IO.FileAccess.Read)
                Using uploadStream = New StreamWithProgress(Str)

                    AddHandler uploadStream.ProgressChanged, AddressOf uploadStreamWithProgress_ProgressChanged

                    ' The client is built from the named endpoint configuration, with the address
                    ' taken from the settings.
                    Dim proxy As TransferService.ITransferService = New TransferService.TransferServiceClient("BasicHttpBinding_ITransferService", cEinst.WS_URL)
                    Dim rInfo As New TransferService.RemoteFileInfo()

                    rInfo.FileName = file_GetFilename(cEinst.ExpSQLiteZip)
                    rInfo.Length = file.Length
                    rInfo.Name = "material"
                    rInfo.PW = cEinst.WS_PW
                    rInfo.User = cEinst.WS_User
                    rInfo.Info = "Adressen"
                    rInfo.ArtikelAbw = ""

                    ' The file stream is wrapped, so each read during the upload raises
                    ' ProgressChanged and moves the second bar.
                    rInfo.FileByteStream = uploadStream

                    ' UploadFile consumes the stream. True is set only when this call returns
                    ' without an exception; errors here go only to the error log.
                    proxy.UploadFile(rInfo)

                    Exp_Senden = True
                End Using
            End Using

        Catch ex As Exception
            WriteErrorLog(ex.Message & " " & ex.StackTrace)
        End Try
        Return Exp_Senden
    End Function

#End Region

#Region "Funktionen"
    ''' <summary>
    ''' Shows upload progress. For a 1,000,000 byte archive, a BytesRead of 250,000 fills a quarter
    ''' of the bar, whose maximum was set to the file length. Events with a length of 0 are ignored.
    ''' </summary>
    Private Sub uploadStreamWithProgress_ProgressChanged(sender As Object, e As StreamWithProgress.ProgressChangedEventArgs)

        If e.Length <> 0 Then
            ProBar2_Value = c_int(e.BytesRead)
            ProBar2_Text = "Daten senden ..."
        End If

    End Sub

#End Region

End Module

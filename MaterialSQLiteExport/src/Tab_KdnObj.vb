''' <summary>
''' Maps one row of the KdnObj table onto public properties and moves it between those properties
''' and a MySQL database. Read looks a row up by customer number plus object name and sets NoMatch.
''' insert and update write the properties back through parameterised statements, passing most
''' strings through c_left with a limit chosen per column. Each method gets its own connection from
''' GetNewConnByTable for TableName, runs one statement and leaves disposal to Using. Errors are
''' logged to both WriteErrorLog and cWSLog.WriteLog and end as a False result rather than
''' propagating, and update finds its row by ObjID, which of these methods only Read fills.
''' </summary>
Public Class Tab_KdnObj

    ''' <summary>
    ''' True after a Read that found no row or failed.
    ''' </summary>
    Public Property NoMatch As Boolean = False

    ''' <summary>
    ''' Used both to pick the connection and, concatenated rather than parameterised, as the table
    ''' name in all three SQL statements, so changing it redirects every method at once.
    ''' </summary>
    Public Property TableName As String = "KdnObj"

    ''' <summary>
    ''' Key for the WHERE clause in update; it stays 0 until Read finds a row or a caller sets it,
    ''' and insert neither writes nor reads it back.
    ''' </summary>
    Public Property ObjID As Integer = 0

    ''' <summary>
    ''' Declared Integer while the constructor and Read take the customer number as a String, so
    ''' assignment converts implicitly and a non-numeric value throws.
    ''' </summary>
    Public Property KundenNr As Integer = 0

    Public Property GUID As String = ""

    Public Property Objekt As String = ""

    Public Property ObjAnrede As String = ""

    Public Property ObjBriefanrede As String = ""

    Public Property ObjMatchcode As String = ""

    Public Property ObjAnsprechpartner As String = ""

    Public Property ObjName1 As String = ""

    Public Property ObjName2 As String = ""

    Public Property ObjName3 As String = ""

    ''' <summary>
    ''' Maps to the column ObjStraße; the property name spells it with ss.
    ''' </summary>
    Public Property ObjStrasse As String = ""

    ''' <summary>
    ''' Maps to the column `ObjS-PLZ`, whose hyphen cannot appear in a property name.
    ''' </summary>
    Public Property ObjSPLZ As String = ""

    Public Property ObjSOrt As String = ""

    Public Property ObjTel1 As String = ""

    Public Property ObjTel2 As String = ""

    Public Property ObjTel3 As String = ""

    Public Property ObjTel4 As String = ""

    Public Property ObjFax As String = ""

    Public Property Objwww As String = ""

    Public Property ObjBemerkungen As String = ""

    Public Property ObjHinweis As String = ""

    ''' <summary>
    ''' Coordinates are held as text and limited to 32 by c_left on every write.
    ''' </summary>
    Public Property ObjLaengengrad As String = ""

    Public Property ObjBreitengrad As String = ""


    ''' <summary>
    ''' Leaves every property at its initializer, so the object starts with ObjID 0 and NoMatch
    ''' False, ready to be filled and passed to insert.
    ''' </summary>
    Sub New()

        ' Used only to label log entries.
        Dim sFuncName As String = "Sub Tab_KdnObj.new "

        Try

        Catch ex As Exception
            WriteErrorLog(ex.Message & " " & ex.StackTrace)
            cWSLog.WriteLog("", sFuncName, "", 1, ex.Message, ex.StackTrace)
        End Try

    End Sub

    ''' <summary>
    ''' Stores the key and then loads the row; the outcome is not returned, so callers must inspect
    ''' NoMatch afterwards.
    ''' </summary>
    Sub New(ByVal _KundenNr As String, _Objekt As String)

        ' Includes the arguments so a logged failure shows which key was requested.
        Dim sFuncName As String = "Sub Tab_KdnObj.new " & _KundenNr & ", " & _Objekt

        Try
            KundenNr = _KundenNr
            Objekt = _Objekt
            ' The String result of Read is discarded here; NoMatch carries the outcome instead.
            Read(KundenNr, Objekt)

        Catch ex As Exception
            WriteErrorLog(ex.Message & " " & ex.StackTrace)
            cWSLog.WriteLog("", sFuncName, "", 1, ex.Message, ex.StackTrace)
        End Try

    End Sub

    ''' <summary>
    ''' Returns Not NoMatch, which the String return type turns into the text True or False.
    ''' </summary>
    Public Function Read(ByVal _KundenNr As String, _Objekt As String) As String

        Dim sFuncName As String = "Function Tab_KdnObj.Read " & _KundenNr & ", " & _Objekt

        Try
            ' Set first so that a customer number that is not a number, a missing connection, a
            ' failed open or an empty result all return False.
            NoMatch = True
            ' Implicit conversion normalises the number, so an argument of "0042" is stored as 42.
            KundenNr = _KundenNr
            Objekt = _Objekt
            ' When this yields Nothing, no query runs and NoMatch stays True.
            Dim _dbConnection As MySql.Data.MySqlClient.MySqlConnection = GetNewConnByTable(TableName)
            If Not IsNothing(_dbConnection) Then
                Using _dbConnection
                    ' Only the table name is concatenated; both key values travel as parameters.
                    Dim _SQL As String = "SELECT * FROM " & TableName & " WHERE KundenNr = @KundenNr and Objekt = @Objekt"
                    Using command As New MySql.Data.MySqlClient.MySqlCommand(_SQL, _dbConnection)
                        ' Sends the converted number back as text, so "0042" is searched for as
                        ' "42".
                        command.Parameters.AddWithValue("@KundenNr", CStr(KundenNr))
                        command.Parameters.AddWithValue("@Objekt", Objekt)
                        Try
                            _dbConnection.Open()
                            Dim reader As MySql.Data.MySqlClient.MySqlDataReader = command.ExecuteReader()

                            ' Takes only the first row, because Exit While leaves after one pass;
                            ' with no ORDER BY, duplicate keys return whichever row the server
                            ' delivers first.
                            While reader.Read()
                                ObjID = col_int(reader, "ObjID")
                                ' Overwrites the requested KundenNr and Objekt with the stored
                                ' values, so after a hit they reflect the database.
                                KundenNr = col_int(reader, "KundenNr")
                                GUID = col_Str(reader, "GUID", 0)
                                Objekt = col_Str(reader, "Objekt", 0)
                                ObjAnrede = col_Str(reader, "ObjAnrede", 0)
                                ObjBriefanrede = col_Str(reader, "ObjBriefanrede", 0)
                                ObjMatchcode = col_Str(reader, "ObjMatchcode", 0)
                                ObjAnsprechpartner = col_Str(reader, "ObjAnsprechpartner", 0)
                                ObjName1 = col_Str(reader, "ObjName1", 0)
                                ObjName2 = col_Str(reader, "ObjName2", 0)
                                ObjName3 = col_Str(reader, "ObjName3", 0)
                                ' Column names containing ß and hyphens are read by their exact
                                ' stored names, unlike the property names.
                                ObjStrasse = col_Str(reader, "ObjStraße", 0)
                                ObjSPLZ = col_Str(reader, "ObjS-PLZ", 0)
                                ObjSOrt = col_Str(reader, "ObjS-Ort", 0)
                                ObjTel1 = col_Str(reader, "ObjTel1", 0)
                                ObjTel2 = col_Str(reader, "ObjTel2", 0)
                                ObjTel3 = col_Str(reader, "ObjTel3", 0)
                                ObjTel4 = col_Str(reader, "ObjTel4", 0)
                                ObjFax = col_Str(reader, "ObjFax", 0)
                                Objwww = col_Str(reader, "Objwww", 0)
                                ObjBemerkungen = col_Str(reader, "ObjBemerkungen", 0)
                                ObjHinweis = col_Str(reader, "ObjHinweis", 0)
                                ObjLaengengrad = col_Str(reader, "ObjLaengengrad", 0)
                                ObjBreitengrad = col_Str(reader, "ObjBreitengrad", 0)
                                ' Set only after every column has been copied; if a column read
                                ' throws midway, properties are partly filled while NoMatch
                                ' remains True.
                                NoMatch = False
                                Exit While
                            End While
                            ' Reached only on success; after an exception the enclosing Using
                            ' disposes the connection.
                            _dbConnection.Close()

                        Catch ex As Exception
                            ' Covers open, execute and column-read failures; control then falls
                            ' through to the final Return.
                            WriteErrorLog(ex.Message & " " & ex.StackTrace)
                            cWSLog.WriteLog("", sFuncName, "", 1, ex.Message, ex.StackTrace)
                        End Try
                    End Using
                End Using
            End If
        Catch ex As Exception
            ' Covers the customer-number conversion and connection lookup, which run before the
            ' inner Try.
            WriteErrorLog(ex.Message & " " & ex.StackTrace)
            cWSLog.WriteLog("", sFuncName, "", 1, ex.Message, ex.StackTrace)
        End Try

        ' On a miss the other properties keep whatever values they held before, since nothing
        ' clears them.
        Return Not NoMatch

    End Function

    ''' <summary>
    ''' Returns True once the row is written; False when no connection can be had or the statement
    ''' fails.
    ''' </summary>
    Public Function insert() As Boolean

        Dim sFuncName As String = "Function Tab_KdnObj.insert "

        Try
            ' Each call uses a fresh connection; a missing one skips straight to the final Return
            ' False.
            Dim _dbConnection As MySql.Data.MySqlClient.MySqlConnection = GetNewConnByTable(TableName)
            If Not IsNothing(_dbConnection) Then
                Using _dbConnection

                    ' ObjID is absent from the column list and not fetched afterwards, so the
                    ' object keeps its old ObjID after an insert. Backticks are needed for the
                    ' hyphenated columns.
                    Dim _SQL As String = "INSERT INTO " & TableName & " (`KundenNr`, `GUID`, `Objekt`, `ObjAnrede`, `ObjBriefanrede`, `ObjMatchcode`, `ObjAnsprechpartner`, `ObjName1`, `ObjName2`, `ObjName3`, `ObjStraße`, `ObjS-PLZ`, `ObjS-Ort`, `ObjTel1`, `ObjTel2`, `ObjTel3`, `ObjTel4`, `ObjFax`, `Objwww`, `ObjBemerkungen`, `ObjHinweis`, `ObjLaengengrad`, `ObjBreitengrad`) VALUES (@KundenNr, @GUID, @Objekt, @ObjAnrede, @ObjBriefanrede, @ObjMatchcode, @ObjAnsprechpartner, @ObjName1, @ObjName2, @ObjName3, @ObjStrasse, @ObjSPLZ, @ObjSOrt, @ObjTel1, @ObjTel2, @ObjTel3, @ObjTel4, @ObjFax, @Objwww, @ObjBemerkungen, @ObjHinweis, @ObjLaengengrad, @ObjBreitengrad)"
                    Using command As New MySql.Data.MySqlClient.MySqlCommand(_SQL, _dbConnection)
                        command.Parameters.AddWithValue("@KundenNr", KundenNr)
                        ' c_left is given a limit per column, such as 36 for GUID, 10 for ObjSPLZ
                        ' and 80 for ObjBriefanrede.
                        command.Parameters.AddWithValue("@GUID", c_left(GUID, 36))
                        command.Parameters.AddWithValue("@Objekt", c_left(Objekt, 50))
                        command.Parameters.AddWithValue("@ObjAnrede", c_left(ObjAnrede, 40))
                        command.Parameters.AddWithValue("@ObjBriefanrede", c_left(ObjBriefanrede, 80))
                        command.Parameters.AddWithValue("@ObjMatchcode", c_left(ObjMatchcode, 30))
                        command.Parameters.AddWithValue("@ObjAnsprechpartner", c_left(ObjAnsprechpartner, 40))
                        command.Parameters.AddWithValue("@ObjName1", c_left(ObjName1, 40))
                        command.Parameters.AddWithValue("@ObjName2", c_left(ObjName2, 40))
                        command.Parameters.AddWithValue("@ObjName3", c_left(ObjName3, 40))
                        command.Parameters.AddWithValue("@ObjStrasse", c_left(ObjStrasse, 40))
                        command.Parameters.AddWithValue("@ObjSPLZ", c_left(ObjSPLZ, 10))
                        command.Parameters.AddWithValue("@ObjSOrt", c_left(ObjSOrt, 40))
                        command.Parameters.AddWithValue("@ObjTel1", c_left(ObjTel1, 50))
                        command.Parameters.AddWithValue("@ObjTel2", c_left(ObjTel2, 50))
                        command.Parameters.AddWithValue("@ObjTel3", c_left(ObjTel3, 50))
                        command.Parameters.AddWithValue("@ObjTel4", c_left(ObjTel4, 50))
                        command.Parameters.AddWithValue("@ObjFax", c_left(ObjFax, 50))
                        ' Objwww, ObjBemerkungen and ObjHinweis are passed without c_left, so any
                        ' length goes to the server unchanged.
                        command.Parameters.AddWithValue("@Objwww", Objwww)
                        command.Parameters.AddWithValue("@ObjBemerkungen", ObjBemerkungen)
                        command.Parameters.AddWithValue("@ObjHinweis", ObjHinweis)
                        command.Parameters.AddWithValue("@ObjLaengengrad", c_left(ObjLaengengrad, 32))
                        command.Parameters.AddWithValue("@ObjBreitengrad", c_left(ObjBreitengrad, 32))
                        Try
                            _dbConnection.Open()
                            ' The scalar result is ignored; success is judged only by the absence
                            ' of an exception.
                            command.ExecuteScalar()
                            _dbConnection.Close()
                            Return True
                        Catch ex As Exception
                            ' Closes the connection first if the failure left it open, then logs
                            ' and reports False.
                            If _dbConnection.State <> ConnectionState.Closed Then _dbConnection.Close()
                            WriteErrorLog(ex.Message & " " & ex.StackTrace)
                            cWSLog.WriteLog("", sFuncName, "", 1, ex.Message, ex.StackTrace)
                            Return False
                        End Try
                    End Using
                End Using
            End If
        Catch ex As Exception
            WriteErrorLog(ex.Message & " " & ex.StackTrace)
            cWSLog.WriteLog("", sFuncName, "", 1, ex.Message, ex.StackTrace)
        End Try

        ' Reached only when no connection was obtained or the outer Catch ran.
        Return False

    End Function

    ''' <summary>
    ''' Returns True only when a row with this ObjID was updated.
    ''' </summary>
    Public Function update() As Boolean

        Dim sFuncName As String = "Function Tab_KdnObj.update "

        Try
            Dim _dbConnection As MySql.Data.MySqlClient.MySqlConnection = GetNewConnByTable(TableName)
            If Not IsNothing(_dbConnection) Then
                Using _dbConnection

                    ' The hyphenated columns need backticks or MySQL would parse the hyphen as
                    ' subtraction; ObjStraße, which has no hyphen, is left unquoted.
                    Dim _SQL As String = "UPDATE " & TableName & " SET " & _
                                                        " KundenNr=@KundenNr, " & _
                                                        "GUID=@GUID, " & _
                                                        "Objekt=@Objekt, " & _
                                                        "ObjAnrede=@ObjAnrede, " & _
                                                        "ObjBriefanrede=@ObjBriefanrede, " & _
                                                        "ObjMatchcode=@ObjMatchcode, " & _
                                                        "ObjAnsprechpartner=@ObjAnsprechpartner, " & _
                                                        "ObjName1=@ObjName1, " & _
                                                        "ObjName2=@ObjName2, " & _
                                                        "ObjName3=@ObjName3, " & _
                                                        "ObjStraße=@ObjStrasse, " & _
                                                        "`ObjS-PLZ`=@ObjSPLZ, " & _
                                                        "`ObjS-Ort`=@ObjSOrt, " & _
                                                        "ObjTel1=@ObjTel1, " & _
                                                        "ObjTel2=@ObjTel2, " & _
                                                        "ObjTel3=@ObjTel3, " & _
                                                        "ObjTel4=@ObjTel4, " & _
                                                        "ObjFax=@ObjFax, " & _
                                                        "Objwww=@Objwww, " & _
                                                        "ObjBemerkungen=@ObjBemerkungen, " & _
                                                        "ObjHinweis=@ObjHinweis, " & _
                                                        "ObjLaengengrad=@ObjLaengengrad, " & _
                                                        "ObjBreitengrad=@ObjBreitengrad " & _
                                                        " WHERE ObjID = @ObjID"
                    Using command As New MySql.Data.MySqlClient.MySqlCommand(_SQL, _dbConnection)
                        ' With the default ObjID of 0 the WHERE clause normally matches nothing
                        ' and the method returns False.
                        command.Parameters.AddWithValue("@ObjID", ObjID)
                        command.Parameters.AddWithValue("@KundenNr", KundenNr)
                        command.Parameters.AddWithValue("@GUID", c_left(GUID, 36))
                        command.Parameters.AddWithValue("@Objekt", c_left(Objekt, 50))
                        command.Parameters.AddWithValue("@ObjAnrede", c_left(ObjAnrede, 40))
                        command.Parameters.AddWithValue("@ObjBriefanrede", c_left(ObjBriefanrede, 80))
                        command.Parameters.AddWithValue("@ObjMatchcode", c_left(ObjMatchcode, 30))
                        command.Parameters.AddWithValue("@ObjAnsprechpartner", c_left(ObjAnsprechpartner, 40))
                        command.Parameters.AddWithValue("@ObjName1", c_left(ObjName1, 40))
                        command.Parameters.AddWithValue("@ObjName2", c_left(ObjName2, 40))
                        command.Parameters.AddWithValue("@ObjName3", c_left(ObjName3, 40))
                        command.Parameters.AddWithValue("@ObjStrasse", c_left(ObjStrasse, 40))
                        command.Parameters.AddWithValue("@ObjSPLZ", c_left(ObjSPLZ, 10))
                        command.Parameters.AddWithValue("@ObjSOrt", c_left(ObjSOrt, 40))
                        command.Parameters.AddWithValue("@ObjTel1", c_left(ObjTel1, 50))
                        command.Parameters.AddWithValue("@ObjTel2", c_left(ObjTel2, 50))
                        command.Parameters.AddWithValue("@ObjTel3", c_left(ObjTel3, 50))
                        command.Parameters.AddWithValue("@ObjTel4", c_left(ObjTel4, 50))
                        command.Parameters.AddWithValue("@ObjFax", c_left(ObjFax, 50))
                        command.Parameters.AddWithValue("@Objwww", Objwww)
                        command.Parameters.AddWithValue("@ObjBemerkungen", ObjBemerkungen)
                        command.Parameters.AddWithValue("@ObjHinweis", ObjHinweis)
                        command.Parameters.AddWithValue("@ObjLaengengrad", c_left(ObjLaengengrad, 32))
                        command.Parameters.AddWithValue("@ObjBreitengrad", c_left(ObjBreitengrad, 32))
                        Try
                            _dbConnection.Open()
                            ' Success depends on the row count ExecuteNonQuery reports, not just
                            ' on the absence of an error.
                            Dim iRows As Integer = command.ExecuteNonQuery()
                            _dbConnection.Close()
                            Return iRows > 0
                        Catch ex As Exception
                            ' Same cleanup as in insert, closing before logging so the connection
                            ' is not left open.
                            If _dbConnection.State <> ConnectionState.Closed Then _dbConnection.Close()
                            WriteErrorLog(ex.Message & " " & ex.StackTrace)
                            cWSLog.WriteLog("", sFuncName, "", 1, ex.Message, ex.StackTrace)
                            Return False
                        End Try
                    End Using
                End Using
            End If
        Catch ex As Exception
            WriteErrorLog(ex.Message & " " & ex.StackTrace)
            cWSLog.WriteLog("", sFuncName, "", 1, ex.Message, ex.StackTrace)
        End Try

        ' Reached only when no connection was obtained or the outer Catch ran.
        Return False

    End Function

End Class

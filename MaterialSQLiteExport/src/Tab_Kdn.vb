Partial Public Class Tab_Kdn
    Public Property EOF As Boolean = False
    ''' <summary>
    ''' Read, insert, update and Get_Count use this name.
    ''' </summary>
    Public Property TableName As String = "Kdn"
    ''' <summary>
    ''' Starts False, so a newly constructed object reports a match until Read runs and sets it.
    ''' </summary>
    Public Property NoMatch As Boolean = False


    ''' <summary>
    ''' Key for every statement: Read sets it from its argument, update matches on it, and insert
    ''' writes it exactly as the caller set it without generating a value.
    ''' </summary>
    Public Property Nr As Integer = 0
    Public Property Matchcode As String = ""
    Public Property Anrede As String = ""
    Public Property Name1 As String = ""
    Public Property Name2 As String = ""
    Public Property Name3 As String = ""
    ''' <summary>
    ''' Maps to the database column Straße; the column name in insert, update and FillFromDataReader
    ''' must stay in step with this property.
    ''' </summary>
    Public Property Strasse As String = ""
    ''' <summary>
    ''' SPLZ and SOrt map to the hyphenated columns S-PLZ and S-Ort.
    ''' </summary>
    Public Property SPLZ As String = ""
    Public Property SOrt As String = ""
    Public Property Ansprechpartner As String = ""
    Public Property Briefanrede As String = ""
    Public Property Tel1 As String = ""
    Public Property Tel2 As String = ""
    Public Property Tel3 As String = ""
    Public Property Tel4 As String = ""
    Public Property Fax As String = ""
    Public Property Bemerkungen As String = ""
    Public Property Hinweis As String = ""
    Public Property MwSt As Double = 0D
    Public Property KzMwStAnwenden As Boolean = False
    Public Property ArtikelTreeID As Integer = 0

    ''' <summary>
    ''' Does nothing; every starting value comes from the property initializers above.
    ''' </summary>
    Sub New()

    End Sub

    ''' <summary>
    ''' Loads the row whose Nr equals _Nr into this object's properties. If no row is found, only Nr
    ''' changes. For example, after Read(5) succeeds, a Read(9) that finds nothing leaves Nr = 9 but
    ''' Name1 and the other fields still holding row 5's values, and returns "False".
    ''' </summary>
    Function Read(ByVal _Nr As Integer) As String
        Dim LogProcedure As String = "Function Tab_Kdn.Read " & _Nr
        Try
            ' Nr is assigned before any database work, so it holds the requested number even when
            ' the connection or query fails.
            Nr = _Nr
            ' NoMatch starts as True and is cleared only after a row is filled. A missing
            ' connection, a failed query or no row all leave it True.
            NoMatch = True

            ' When this returns Nothing, the query is skipped entirely and Read returns "False"
            ' without logging anything.
            Dim conn As MySql.Data.MySqlClient.MySqlConnection = GetNewConnByTable(TableName)

            If Not IsNothing(conn) Then
                ' The Using block disposes the connection when the block ends, including when an
                ' exception leaves it early.
                Using conn

                    Dim sqlQuery As String = "SELECT * FROM " & TableName & " WHERE Nr = " & Nr & ""

                    Using cmd As New MySql.Data.MySqlClient.MySqlCommand(sqlQuery, conn)
                        Try
                            conn.Open()

                            Dim reader As MySql.Data.MySqlClient.MySqlDataReader = cmd.ExecuteReader
                            Do While reader.Read
                                FillFromDataReader(reader)
                                NoMatch = False
                                ' Only the first row is used. Nr is expected to identify a single
                                ' customer.
                                Exit Do
                            Loop

                            ' If an exception is thrown before this point, Close is skipped, but
                            ' the enclosing Using blocks still dispose the command and the
                            ' connection.
                            conn.Close()
                        Catch ex As Exception
                            ' Errors are logged to both sinks and not rethrown, so the caller
                            ' learns of a failure only through the "False" result.
                            WriteErrorLog(ex.Message & " " & ex.StackTrace)
                            cWSLog.WriteLog("", LogProcedure, "", 1, ex.Message, ex.StackTrace)
                        End Try
                    End Using
                End Using
            End If

        Catch ex As Exception
            ' Catches failures that occur outside the inner Try, such as building the connection
            ' or the command.
            WriteErrorLog(ex.Message & " " & ex.StackTrace)
            cWSLog.WriteLog("", LogProcedure, "", 1, ex.Message, ex.StackTrace)
        End Try

        ' The result is the string "True" or "False", not a Boolean.
        Read = CStr(NoMatch = False)
    End Function

    ''' <summary>
    ''' Writes all properties as a new row and returns True only when the statement completes
    ''' without an exception. Nothing here checks whether a row with this Nr already exists; any
    ''' database error is logged and produces False.
    ''' </summary>
    Function insert() As Boolean
        Dim LogProcedure As String = "Function Tab_Kdn.insert "
        insert = False
        Try
            Dim conn As MySql.Data.MySqlClient.MySqlConnection = GetNewConnByTable(TableName)
            If Not IsNothing(conn) Then
                Using conn

                    ' S-PLZ and S-Ort need backticks because an unquoted hyphen would be parsed as
                    ' subtraction.
                    Dim sqlQuery As String = "INSERT INTO " & TableName & " (`Nr`, `Matchcode`, `Anrede`, `Name1`, `Name2`, `Name3`, `Straße`, `S-PLZ`, `S-Ort`, `Ansprechpartner`, `Briefanrede`, `Tel1`, `Tel2`, `Tel3`, `Tel4`, `Fax`, `Bemerkungen`, `Hinweis`, `MwSt`, `KzMwStAnwenden`, `ArtikelTreeID`) VALUES (@Nr, @Matchcode, @Anrede, @Name1, @Name2, @Name3, @Strasse, @SPLZ, @SOrt, @Ansprechpartner, @Briefanrede, @Tel1, @Tel2, @Tel3, @Tel4, @Fax, @Bemerkungen, @Hinweis, @MwSt, @KzMwStAnwenden, @ArtikelTreeID)"

                    Using cmd As New MySql.Data.MySqlClient.MySqlCommand(sqlQuery, conn)

                        ' Nr goes to the database as the Integer it is, with no length handling.
                        cmd.Parameters.AddWithValue("@Nr", Nr)
                        ' Text values pass through c_left with a per-column length. Bemerkungen
                        ' and Hinweis below are sent unchanged.
                        cmd.Parameters.AddWithValue("@Matchcode", c_left(Matchcode, 30))
                        ' These lengths are repeated in update, so a change to a column size must
                        ' be made in both places.
                        cmd.Parameters.AddWithValue("@Anrede", c_left(Anrede, 40))
                        cmd.Parameters.AddWithValue("@Name1", c_left(Name1, 40))
                        cmd.Parameters.AddWithValue("@Name2", c_left(Name2, 40))
                        cmd.Parameters.AddWithValue("@Name3", c_left(Name3, 40))
                        cmd.Parameters.AddWithValue("@Strasse", c_left(Strasse, 40))
                        cmd.Parameters.AddWithValue("@SPLZ", c_left(SPLZ, 10))
                        cmd.Parameters.AddWithValue("@SOrt", c_left(SOrt, 40))
                        cmd.Parameters.AddWithValue("@Ansprechpartner", c_left(Ansprechpartner, 40))
                        cmd.Parameters.AddWithValue("@Briefanrede", c_left(Briefanrede, 80))
                        cmd.Parameters.AddWithValue("@Tel1", c_left(Tel1, 50))
                        cmd.Parameters.AddWithValue("@Tel2", c_left(Tel2, 50))
                        cmd.Parameters.AddWithValue("@Tel3", c_left(Tel3, 50))
                        cmd.Parameters.AddWithValue("@Tel4", c_left(Tel4, 50))
                        cmd.Parameters.AddWithValue("@Fax", c_left(Fax, 50))
                        cmd.Parameters.AddWithValue("@Bemerkungen", Bemerkungen)
                        cmd.Parameters.AddWithValue("@Hinweis", Hinweis)
                        ' Numeric and Boolean values are passed unchanged; AddWithValue takes the
                        ' parameter type from the .NET type of the value.
                        cmd.Parameters.AddWithValue("@MwSt", MwSt)
                        cmd.Parameters.AddWithValue("@KzMwStAnwenden", KzMwStAnwenden)
                        cmd.Parameters.AddWithValue("@ArtikelTreeID", ArtikelTreeID)

                        Try
                            conn.Open()

                            ' ExecuteScalar returns nothing useful for an INSERT and its result is
                            ' discarded, so success means only that no exception was thrown.
                            cmd.ExecuteScalar()

                            conn.Close()
                            ' Set only after Close, so an exception anywhere in the Try leaves the
                            ' result False.
                            insert = True
                        Catch ex As Exception
                            ' The connection may already be closed if Open itself failed, so it is
                            ' closed only when still open.
                            If conn.State <> ConnectionState.Closed Then
                                conn.Close()
                            End If
                            WriteErrorLog(ex.Message & " " & ex.StackTrace)
                            cWSLog.WriteLog("", LogProcedure, "", 1, ex.Message, ex.StackTrace)
                            insert = False
                            ' Leaving through Exit Function still runs the disposal of the
                            ' enclosing Using blocks.
                            Exit Function
                        End Try
                    End Using
                End Using
            End If

        Catch ex As Exception
            ' Reached for errors outside the inner Try; insert then keeps the False assigned at
            ' the start.
            WriteErrorLog(ex.Message & " " & ex.StackTrace)
            cWSLog.WriteLog("", LogProcedure, "", 1, ex.Message, ex.StackTrace)
        End Try
    End Function

    ''' <summary>
    ''' Overwrites every column of the row with this Nr and returns True only when ExecuteNonQuery
    ''' reports at least one affected row. It never creates a row: an update for an Nr that is not
    ''' in the table returns False without logging anything, so the caller must choose between
    ''' insert and update.
    ''' </summary>
    Function update() As Boolean
        Dim LogProcedure As String = "Function Tab_Kdn.update "
        update = False
        Try
            Dim conn As MySql.Data.MySqlClient.MySqlConnection = GetNewConnByTable(TableName)
            If Not IsNothing(conn) Then
                Using conn

                    ' Nr is set to the same value it is matched on, so the key never moves.
                    Dim sqlQuery As String = "UPDATE " & TableName & " SET " & _
                                            " Nr=@Nr, Matchcode=@Matchcode, Anrede=@Anrede, Name1=@Name1, Name2=@Name2, Name3=@Name3, Straße=@Strasse, `S-PLZ`=@SPLZ, `S-Ort`=@SOrt, Ansprechpartner=@Ansprechpartner, Briefanrede=@Briefanrede, Tel1=@Tel1, Tel2=@Tel2, Tel3=@Tel3, Tel4=@Tel4, Fax=@Fax, Bemerkungen=@Bemerkungen, Hinweis=@Hinweis, MwSt=@MwSt, KzMwStAnwenden=@KzMwStAnwenden, ArtikelTreeID=@ArtikelTreeID " & _
                                            " WHERE Nr = @Nr"

                    Using cmd As New MySql.Data.MySqlClient.MySqlCommand(sqlQuery, conn)

                        ' @Nr appears twice in the statement, in SET and in WHERE; one parameter
                        ' supplies both.
                        cmd.Parameters.AddWithValue("@Nr", Nr)
                        cmd.Parameters.AddWithValue("@Matchcode", c_left(Matchcode, 30))
                        cmd.Parameters.AddWithValue("@Anrede", c_left(Anrede, 40))
                        cmd.Parameters.AddWithValue("@Name1", c_left(Name1, 40))
                        cmd.Parameters.AddWithValue("@Name2", c_left(Name2, 40))
                        cmd.Parameters.AddWithValue("@Name3", c_left(Name3, 40))
                        cmd.Parameters.AddWithValue("@Strasse", c_left(Strasse, 40))
                        cmd.Parameters.AddWithValue("@SPLZ", c_left(SPLZ, 10))
                        cmd.Parameters.AddWithValue("@SOrt", c_left(SOrt, 40))
                        cmd.Parameters.AddWithValue("@Ansprechpartner", c_left(Ansprechpartner, 40))
                        cmd.Parameters.AddWithValue("@Briefanrede", c_left(Briefanrede, 80))
                        cmd.Parameters.AddWithValue("@Tel1", c_left(Tel1, 50))
                        cmd.Parameters.AddWithValue("@Tel2", c_left(Tel2, 50))
                        cmd.Parameters.AddWithValue("@Tel3", c_left(Tel3, 50))
                        cmd.Parameters.AddWithValue("@Tel4", c_left(Tel4, 50))
                        cmd.Parameters.AddWithValue("@Fax", c_left(Fax, 50))
                        cmd.Parameters.AddWithValue("@Bemerkungen", Bemerkungen)
                        cmd.Parameters.AddWithValue("@Hinweis", Hinweis)
                        cmd.Parameters.AddWithValue("@MwSt", MwSt)
                        cmd.Parameters.AddWithValue("@KzMwStAnwenden", KzMwStAnwenden)
                        cmd.Parameters.AddWithValue("@ArtikelTreeID", ArtikelTreeID)

                        Try
                            conn.Open()

                            ' A row count of 0 yields False and a count of 1 yields True; no
                            ' exception is thrown in either case.
                            update = cmd.ExecuteNonQuery() > 0

                            conn.Close()
                        Catch ex As Exception
                            If conn.State <> ConnectionState.Closed Then
                                conn.Close()
                            End If
                            WriteErrorLog(ex.Message & " " & ex.StackTrace)
                            cWSLog.WriteLog("", LogProcedure, "", 1, ex.Message, ex.StackTrace)
                            ' Resetting to False here matters only if ExecuteNonQuery had already
                            ' set the result before Close threw.
                            update = False
                            Exit Function
                        End Try
                    End Using
                End Using
            End If

        Catch ex As Exception
            ' For errors outside the inner Try, update keeps the False assigned at the start.
            WriteErrorLog(ex.Message & " " & ex.StackTrace)
            cWSLog.WriteLog("", LogProcedure, "", 1, ex.Message, ex.StackTrace)
        End Try
    End Function


    ''' <summary>
    ''' Copies the current row of dr into the properties by column name, so dr must already be
    ''' positioned on a row. If a column lookup throws partway through, the properties read before
    ''' it keep their new values and the rest keep their old ones.
    ''' </summary>
    Function FillFromDataReader(ByVal dr As MySql.Data.MySqlClient.MySqlDataReader) As Boolean
        Dim LogProcedure As String = "Function Tab_Kdn.FillFromDataReader "
        FillFromDataReader = False
        Try

            ' The column names used here, including Straße, S-PLZ and S-Ort, must match the names
            ' in the insert and update statements.
            Nr = col_int(dr, "Nr")
            Matchcode = col_Str(dr, "Matchcode", 0)
            Anrede = col_Str(dr, "Anrede", 0)
            Name1 = col_Str(dr, "Name1", 0)
            Name2 = col_Str(dr, "Name2", 0)
            Name3 = col_Str(dr, "Name3", 0)
            Strasse = col_Str(dr, "Straße", 0)
            SPLZ = col_Str(dr, "S-PLZ", 0)
            SOrt = col_Str(dr, "S-Ort", 0)
            Ansprechpartner = col_Str(dr, "Ansprechpartner", 0)
            Briefanrede = col_Str(dr, "Briefanrede", 0)
            Tel1 = col_Str(dr, "Tel1", 0)
            Tel2 = col_Str(dr, "Tel2", 0)
            Tel3 = col_Str(dr, "Tel3", 0)
            Tel4 = col_Str(dr, "Tel4", 0)
            Fax = col_Str(dr, "Fax", 0)
            Bemerkungen = col_Str(dr, "Bemerkungen", 0)
            Hinweis = col_Str(dr, "Hinweis", 0)
            ' MwSt and KzMwStAnwenden are read through their own typed helpers rather than
            ' col_Str.
            MwSt = col_dbl(dr, "MwSt")
            KzMwStAnwenden = col_bool(dr, "KzMwStAnwenden")
            ArtikelTreeID = col_int(dr, "ArtikelTreeID")

        Catch ex As Exception
            WriteErrorLog(ex.Message & " " & ex.StackTrace)
            cWSLog.WriteLog("", LogProcedure, "", 1, ex.Message, ex.StackTrace)
        End Try
        ' This mirrors NoMatch at call time, not whether the columns were read. Inside Read it is
        ' still True here.
        FillFromDataReader = (NoMatch = False)
    End Function


    ''' <summary>
    ''' Returns the number of rows in the table, optionally narrowed by a filter. Unlike the other
    ''' methods, it uses a connection supplied by the caller instead of one from GetNewConnByTable.
    ''' </summary>
    Function Get_Count(ByVal conn As MySql.Data.MySqlClient.MySqlConnection, ByVal filter As String) As Integer
        Get_Count = 0
        Try

            ' COUNT(Nr) counts only rows whose Nr is not NULL.
            Dim sqlQuery As String = "SELECT COUNT(Nr) FROM " & TableName
            If filter <> "" Then
                ' The filter is appended verbatim as the WHERE clause, so it must be valid SQL for
                ' this table.
                sqlQuery = sqlQuery & " WHERE " & filter
            End If

            ' The Using block disposes only the command; the connection outlives this method.
            Using cmd As New MySql.Data.MySqlClient.MySqlCommand(sqlQuery, conn)
                Try
                    ' The caller owns conn and must pass it closed, since Open on an open
                    ' connection throws. It is closed again but not disposed here.
                    conn.Open()

                    ' Any failure leaves the result at 0, which cannot be told apart from an empty
                    ' table.
                    Get_Count = CInt(cmd.ExecuteScalar)
                    ' On success the connection is returned to the caller closed, the same state
                    ' in which it had to arrive.
                    conn.Close()

                Catch ex As Exception
                    ' Closes the connection after a failure so the caller gets it back closed
                    ' whether or not the query worked.
                    If conn.State <> ConnectionState.Closed Then
                        conn.Close()
                    End If
                    ' Errors here go only to WriteErrorLog, not to cWSLog as in the other methods.
                    WriteErrorLog(ex.Message & " " & ex.StackTrace)
                End Try
            End Using

        Catch ex As Exception
            ' Catches errors raised while building the command, for example when conn is Nothing;
            ' the count then stays 0.
            WriteErrorLog(ex.Message & " " & ex.StackTrace)
        End Try
    End Function


End Class

' Loads, inserts and updates one row of the AnlagenTypen MySQL table, keeping its description and
' 60 AnlFld plus 60 MesswFld text columns in the AnlFld and MesswFld arrays. Read copies a row
' chosen by AnlTypeID into these fields. insert and update write the current field values back, so
' a caller reads or sets the fields before calling them. Each method gets a fresh connection from
' GetNewConnByTable and opens it for a single command. Errors are reported to WriteErrorLog and
' cWSLog rather than thrown, and NoMatch and AnlTypeID are shared state set by the read methods.
Imports MySql.Data.MySqlClient

Public Class Tab_AnlagenTypen
    Public Property TableName As String = "AnlagenTypen"
    ''' <summary>
    ''' Set to True at the start of each read and back to False only after a row has been copied, so
    ''' after an empty or failed read it stays True.
    ''' </summary>
    Public Property NoMatch As Boolean = False
    ''' <summary>
    ''' Upper index for AnlFld: the loops run from 1 to this value, so with 60 the columns AnlFld01
    ''' to AnlFld60 are used and index 0 of the array is never filled; the insert and update SQL
    ''' texts list exactly 60 columns each, so this count and those texts must change together.
    ''' </summary>
    Public Property AnlFldCount As Object = 60
    Public AnlFld() As String
    ''' <summary>
    ''' Upper index for MesswFld, used the same way as AnlFldCount, covering MesswFld01 to
    ''' MesswFld60.
    ''' </summary>
    Public Property MesswFldCount As Object = 60
    Public MesswFld() As String
    Public Property AnlTypeID As Integer = 0
    Public Property AnlTypeBez As String = ""

    ''' <summary>
    ''' Sizes both arrays to indexes 0..60, which is 61 slots for 60 columns, without touching the
    ''' database; all fields stay Nothing until set or read.
    ''' </summary>
    Public Sub New()
        ReDim AnlFld(AnlFldCount)
        ReDim MesswFld(MesswFldCount)
    End Sub

    Public Sub New(_AnlTypeID As Integer)
        ' The arrays must be sized before Read runs, because Read writes into them by index.
        ReDim AnlFld(AnlFldCount)
        ReDim MesswFld(MesswFldCount)
        Dim Method_Name As String = "Sub Tab_AnlagenTypen.new " & _AnlTypeID
        Try
            AnlTypeID = _AnlTypeID
            ' The result of Read is not used here; a caller of this constructor checks NoMatch to
            ' learn whether the row exists.
            Read(AnlTypeID)
        Catch ex As Exception
            WriteErrorLog(ex.Message & " " & ex.StackTrace)
            cWSLog.WriteLog("", Method_Name, "", 1, ex.Message, ex.StackTrace)
        End Try
    End Sub

    ''' <summary>
    ''' Copies the row with the given ID into AnlTypeBez, AnlFld and MesswFld, then returns the
    ''' Boolean (Not NoMatch) converted to text, for example "True" when the row exists. If the
    ''' connection is Nothing, no row matches or a step fails, the result is "False", and fields not
    ''' yet read keep their previous values.
    ''' </summary>
    Public Function Read(ByVal _AnlTypeID As Integer) As String
        Dim Method_Name As String = "Function Tab_AnlagenTypen.Read " & _AnlTypeID
        Try
            AnlTypeID = _AnlTypeID
            NoMatch = True
            Dim Con As MySqlConnection = GetNewConnByTable("AnlagenTypen")
            If IsNothing(Con) = False Then
                Using Con
                    Dim strSQL As String
                    ' SELECT * returns every column, and the loops below look each one up by name.
                    strSQL = "SELECT * FROM AnlagenTypen " _
                    & "WHERE AnlTypeID = " & AnlTypeID & ""
                    Using Cmd As New MySqlCommand(strSQL, Con)
                        Dim DR As MySqlDataReader ' Leer
                        Try
                            Con.Open() ' DB-Verbindung wird offen gehalten
                            DR = Cmd.ExecuteReader
                            While (DR.Read()) ' ist in Wirklichkeit ein If
                                AnlTypeID = col_int(DR, "AnlTypeID")
                                ' Passing 0 as the default makes a NULL column come back as the
                                ' text "0", not as an empty string.
                                AnlTypeBez = col_Str(DR, "AnlTypeBez", 0)

                                For i = 1 To AnlFldCount
                                    ' Column names are built with two digits, so i = 5 gives
                                    ' AnlFld05. If a name is missing from the result set, col_Str
                                    ' throws; the catch below logs it, and NoMatch stays True.
                                    AnlFld(i) = col_Str(DR, "AnlFld" & Format(i, "00"), 0)
                                Next i

                                For i = 1 To MesswFldCount
                                    MesswFld(i) = col_Str(DR, "MesswFld" & Format(i, "00"), 0)
                                Next i
                                ' Set only after every column has been copied, so a row that fails
                                ' partway still reports no match.
                                NoMatch = False
                                Exit While
                            End While
                            ' If an exception skips this Close, the surrounding Using still
                            ' disposes the connection.
                            Con.Close() ' wieder schliessen!
                        Catch ex As Exception
                            ' The error is logged to both sinks and control falls through to the
                            ' return, with NoMatch still True.
                            WriteErrorLog(ex.Message & " " & ex.StackTrace)
                            cWSLog.WriteLog("", Method_Name, "", 1, ex.Message, ex.StackTrace)
                        End Try
                    End Using
                End Using
            End If
        Catch ex As Exception
            WriteErrorLog(ex.Message & " " & ex.StackTrace)
            cWSLog.WriteLog("", Method_Name, "", 1, ex.Message, ex.StackTrace)
        End Try
        Return (Not NoMatch)
    End Function

    ''' <summary>
    ''' Fetches only the description for an ID and returns it, or "" if no row matches or an error
    ''' occurs. The local AnlTypeBez hides the property, so the object's AnlTypeBez is left
    ''' unchanged, while AnlTypeID and NoMatch are still set.
    ''' </summary>
    Public Function Read_AnlTypeBez(ByVal _AnlTypeID As Integer) As String
        Dim Method_Name As String = "Function Tab_AnlagenTypen.Read " & _AnlTypeID
        Dim AnlTypeBez As String = ""
        Try
            AnlTypeID = _AnlTypeID
            NoMatch = True
            Dim Con As MySqlConnection = GetNewConnByTable("AnlagenTypen")
            If IsNothing(Con) = False Then
                Using Con
                    Dim strSQL As String
                    strSQL = "SELECT AnlTypeBez FROM AnlagenTypen " _
                    & "WHERE AnlTypeID = " & AnlTypeID & ""
                    Using Cmd As New MySqlCommand(strSQL, Con)
                        Try
                            Con.Open() ' DB-Verbindung wird offen gehalten
                            Dim DR As MySqlDataReader = Cmd.ExecuteReader
                            While (DR.Read()) ' ist in Wirklichkeit ein If
                                ' A NULL description comes back as "0" because of the default
                                ' passed to col_Str.
                                AnlTypeBez = col_Str(DR, "AnlTypeBez", 0)

                                NoMatch = False
                                Exit While
                            End While
                            Con.Close() ' wieder schliessen!
                        Catch ex As Exception
                            WriteErrorLog(ex.Message & " " & ex.StackTrace)
                            cWSLog.WriteLog("", Method_Name, "", 1, ex.Message, ex.StackTrace)
                        End Try
                    End Using
                End Using
            End If

        Catch ex As Exception
            WriteErrorLog(ex.Message & " " & ex.StackTrace)
            cWSLog.WriteLog("", Method_Name, "", 1, ex.Message, ex.StackTrace)
        End Try
        Return AnlTypeBez
    End Function


    ''' <summary>
    ''' Adds a new row from the current AnlTypeBez, AnlFld(1..60) and MesswFld(1..60). It returns
    ''' True only when the command ran without an exception, and False when the connection is
    ''' Nothing or anything fails. AnlTypeID is not written, and the object's AnlTypeID is not
    ''' changed by the insert.
    ''' </summary>
    Public Function insert() As Boolean
        Dim Method_Name As String = "Function Tab_AnlagenTypen.insert "
        Dim ret As Boolean = False
        Try
            Dim Con As MySqlConnection = GetNewConnByTable(TableName)
            If IsNothing(Con) = False Then
                Using Con
                    Dim strSQL As String
                    ' Column list and placeholders must keep the same order and count (1 + 60 + 60
                    ' = 121), and each placeholder name must match one built in the loops below.
                    strSQL = "INSERT INTO " & TableName & " (`AnlTypeBez`, `AnlFld01`, `AnlFld02`, `AnlFld03`, `AnlFld04`, `AnlFld05`, `AnlFld06`, `AnlFld07`, `AnlFld08`, `AnlFld09`, `AnlFld10`, `AnlFld11`, `AnlFld12`, `AnlFld13`, `AnlFld14`, `AnlFld15`, `AnlFld16`, `AnlFld17`, `AnlFld18`, `AnlFld19`, `AnlFld20`, `AnlFld21`, `AnlFld22`, `AnlFld23`, `AnlFld24`, `AnlFld25`, `AnlFld26`, `AnlFld27`, `AnlFld28`, `AnlFld29`, `AnlFld30`, `AnlFld31`, `AnlFld32`, `AnlFld33`, `AnlFld34`, `AnlFld35`, `AnlFld36`, `AnlFld37`, `AnlFld38`, `AnlFld39`, `AnlFld40`, `AnlFld41`, `AnlFld42`, `AnlFld43`, `AnlFld44`, `AnlFld45`, `AnlFld46`, `AnlFld47`, `AnlFld48`, `AnlFld49`, `AnlFld50`, `AnlFld51`, `AnlFld52`, `AnlFld53`, `AnlFld54`, `AnlFld55`, `AnlFld56`, `AnlFld57`, `AnlFld58`, `AnlFld59`, `AnlFld60`, `MesswFld01`, `MesswFld02`, `MesswFld03`, `MesswFld04`, `MesswFld05`, `MesswFld06`, `MesswFld07`, `MesswFld08`, `MesswFld09`, `MesswFld10`, `MesswFld11`, `MesswFld12`, `MesswFld13`, `MesswFld14`, `MesswFld15`, `MesswFld16`, `MesswFld17`, `MesswFld18`, `MesswFld19`, `MesswFld20`, `MesswFld21`, `MesswFld22`, `MesswFld23`, `MesswFld24`, `MesswFld25`, `MesswFld26`, `MesswFld27`, `MesswFld28`, `MesswFld29`, `MesswFld30`, `MesswFld31`, `MesswFld32`, `MesswFld33`, `MesswFld34`, `MesswFld35`, `MesswFld36`, `MesswFld37`, `MesswFld38`, `MesswFld39`, `MesswFld40`, `MesswFld41`, `MesswFld42`, `MesswFld43`, `MesswFld44`, `MesswFld45`, `MesswFld46`, `MesswFld47`, `MesswFld48`, `MesswFld49`, `MesswFld50`, `MesswFld51`, `MesswFld52`, `MesswFld53`, `MesswFld54`, `MesswFld55`, `MesswFld56`, `MesswFld57`, `MesswFld58`, `MesswFld59`, `MesswFld60`) VALUES (@AnlTypeBez, @AnlFld01, @AnlFld02, @AnlFld03, @AnlFld04, @AnlFld05, @AnlFld06, @AnlFld07, @AnlFld08, @AnlFld09, @AnlFld10, @AnlFld11, @AnlFld12, @AnlFld13, @AnlFld14, @AnlFld15, @AnlFld16, @AnlFld17, @AnlFld18, @AnlFld19, @AnlFld20, @AnlFld21, @AnlFld22, @AnlFld23, @AnlFld24, @AnlFld25, @AnlFld26, @AnlFld27, @AnlFld28, @AnlFld29, @AnlFld30, @AnlFld31, @AnlFld32, @AnlFld33, @AnlFld34, @AnlFld35, @AnlFld36, @AnlFld37, @AnlFld38, @AnlFld39, @AnlFld40, @AnlFld41, @AnlFld42, @AnlFld43, @AnlFld44, @AnlFld45, @AnlFld46, @AnlFld47, @AnlFld48, @AnlFld49, @AnlFld50, @AnlFld51, @AnlFld52, @AnlFld53, @AnlFld54, @AnlFld55, @AnlFld56, @AnlFld57, @AnlFld58, @AnlFld59, @AnlFld60, @MesswFld01, @MesswFld02, @MesswFld03, @MesswFld04, @MesswFld05, @MesswFld06, @MesswFld07, @MesswFld08, @MesswFld09, @MesswFld10, @MesswFld11, @MesswFld12, @MesswFld13, @MesswFld14, @MesswFld15, @MesswFld16, @MesswFld17, @MesswFld18, @MesswFld19, @MesswFld20, @MesswFld21, @MesswFld22, @MesswFld23, @MesswFld24, @MesswFld25, @MesswFld26, @MesswFld27, @MesswFld28, @MesswFld29, @MesswFld30, @MesswFld31, @MesswFld32, @MesswFld33, @MesswFld34, @MesswFld35, @MesswFld36, @MesswFld37, @MesswFld38, @MesswFld39, @MesswFld40, @MesswFld41, @MesswFld42, @MesswFld43, @MesswFld44, @MesswFld45, @MesswFld46, @MesswFld47, @MesswFld48, @MesswFld49, @MesswFld50, @MesswFld51, @MesswFld52, @MesswFld53, @MesswFld54, @MesswFld55, @MesswFld56, @MesswFld57, @MesswFld58, @MesswFld59, @MesswFld60)"
                    Using Cmd As New MySqlCommand(strSQL, Con)
                        ' Every value, the description included, is passed through c_left with 50
                        ' before it is bound.
                        Cmd.Parameters.AddWithValue("@AnlTypeBez", c_left(AnlTypeBez, 50))
                        For i = 1 To AnlFldCount
                            ' Format(i, "00") gives the two-digit suffix, so i = 12 yields
                            ' @AnlFld12, matching its placeholder in strSQL.
                            Cmd.Parameters.AddWithValue("@AnlFld" & Format(i, "00"), c_left(AnlFld(i), 50))
                        Next i
                        For i = 1 To MesswFldCount
                            Cmd.Parameters.AddWithValue("@MesswFld" & Format(i, "00"), c_left(MesswFld(i), 50))
                        Next i

                        Try
                            Con.Open() ' DB-Verbindung wird offen gehalten

                            ' The scalar result is thrown away; success is judged only by the
                            ' absence of an exception.
                            Cmd.ExecuteScalar()
                            Con.Close()
                            ret = True
                        Catch ex As Exception
                            ' Closed here because the Return below leaves before the normal Close
                            ' runs; the Using block also disposes the connection.
                            If Con.State <> ConnectionState.Closed Then Con.Close()
                            WriteErrorLog(ex.Message & " " & ex.StackTrace)
                            cWSLog.WriteLog("", Method_Name, "", 1, ex.Message, ex.StackTrace)
                            Return False
                        End Try
                    End Using
                End Using
            End If
        Catch ex As Exception
            WriteErrorLog(ex.Message & " " & ex.StackTrace)
            cWSLog.WriteLog("", Method_Name, "", 1, ex.Message, ex.StackTrace)
        End Try
        Return ret
    End Function

    ''' <summary>
    ''' Writes the current values onto the row whose AnlTypeID equals this object's AnlTypeID, so
    ''' Read must run or AnlTypeID must be set first. It returns True whenever the command runs
    ''' without an exception, even when no row has that ID.
    ''' </summary>
    Public Function update() As Boolean
        Dim Method_Name As String = "Function Tab_AnlagenTypen.update "
        Dim ret As Boolean = False
        Try
            Dim Con As MySqlConnection = GetNewConnByTable(TableName)
            If IsNothing(Con) = False Then
                Using Con
                    Dim strSQL As String
                    ' Same columns as insert, written as SET pairs; the WHERE clause is the only
                    ' place @AnlTypeID appears.
                    strSQL = "UPDATE " & TableName & " SET " & _
                    " AnlTypeBez=@AnlTypeBez," & _
                      " AnlFld01=@AnlFld01, AnlFld02=@AnlFld02," & _
                      " AnlFld03=@AnlFld03, AnlFld04=@AnlFld04," & _
                      " AnlFld05=@AnlFld05, AnlFld06=@AnlFld06," & _
                      " AnlFld07=@AnlFld07, AnlFld08=@AnlFld08," & _
                      " AnlFld09=@AnlFld09, AnlFld10=@AnlFld10," & _
                      " AnlFld11=@AnlFld11, AnlFld12=@AnlFld12," & _
                      " AnlFld13=@AnlFld13, AnlFld14=@AnlFld14," & _
                      " AnlFld15=@AnlFld15, AnlFld16=@AnlFld16," & _
                      " AnlFld17=@AnlFld17, AnlFld18=@AnlFld18," & _
                      " AnlFld19=@AnlFld19, AnlFld20=@AnlFld20," & _
                      " AnlFld21=@AnlFld21, AnlFld22=@AnlFld22," & _
                      " AnlFld23=@AnlFld23, AnlFld24=@AnlFld24," & _
                      " AnlFld25=@AnlFld25, AnlFld26=@AnlFld26," & _
                      " AnlFld27=@AnlFld27, AnlFld28=@AnlFld28," & _
                      " AnlFld29=@AnlFld29, AnlFld30=@AnlFld30," & _
                      " AnlFld31=@AnlFld31, AnlFld32=@AnlFld32," & _
                      " AnlFld33=@AnlFld33, AnlFld34=@AnlFld34," & _
                      " AnlFld35=@AnlFld35, AnlFld36=@AnlFld36," & _
                      " AnlFld37=@AnlFld37, AnlFld38=@AnlFld38," & _
                      " AnlFld39=@AnlFld39, AnlFld40=@AnlFld40," & _
                      " AnlFld41=@AnlFld41, AnlFld42=@AnlFld42," & _
                      " AnlFld43=@AnlFld43, AnlFld44=@AnlFld44," & _
                      " AnlFld45=@AnlFld45, AnlFld46=@AnlFld46," & _
                      " AnlFld47=@AnlFld47, AnlFld48=@AnlFld48," & _
                      " AnlFld49=@AnlFld49, AnlFld50=@AnlFld50," & _
                      " AnlFld51=@AnlFld51, AnlFld52=@AnlFld52," & _
                      " AnlFld53=@AnlFld53, AnlFld54=@AnlFld54," & _
                      " AnlFld55=@AnlFld55, AnlFld56=@AnlFld56," & _
                      " AnlFld57=@AnlFld57, AnlFld58=@AnlFld58," & _
                      " AnlFld59=@AnlFld59, AnlFld60=@AnlFld60," & _
                      " MesswFld01=@MesswFld01, MesswFld02=@MesswFld02," & _
                      " MesswFld03=@MesswFld03, MesswFld04=@MesswFld04," & _
                      " MesswFld05=@MesswFld05, MesswFld06=@MesswFld06," & _
                      " MesswFld07=@MesswFld07, MesswFld08=@MesswFld08," & _
                      " MesswFld09=@MesswFld09, MesswFld10=@MesswFld10," & _
                      " MesswFld11=@MesswFld11, MesswFld12=@MesswFld12," & _
                      " MesswFld13=@MesswFld13, MesswFld14=@MesswFld14," & _
                      " MesswFld15=@MesswFld15, MesswFld16=@MesswFld16," & _
                      " MesswFld17=@MesswFld17, MesswFld18=@MesswFld18," & _
                      " MesswFld19=@MesswFld19, MesswFld20=@MesswFld20," & _
                      " MesswFld21=@MesswFld21, MesswFld22=@MesswFld22," & _
                      " MesswFld23=@MesswFld23, MesswFld24=@MesswFld24," & _
                      " MesswFld25=@MesswFld25, MesswFld26=@MesswFld26," & _
                      " MesswFld27=@MesswFld27, MesswFld28=@MesswFld28," & _
                    " MesswFld29=@MesswFld29, MesswFld30=@MesswFld30," & _
                    " MesswFld31=@MesswFld31, MesswFld32=@MesswFld32," & _
                    " MesswFld33=@MesswFld33, MesswFld34=@MesswFld34," & _
                    " MesswFld35=@MesswFld35, MesswFld36=@MesswFld36," & _
                    " MesswFld37=@MesswFld37, MesswFld38=@MesswFld38," & _
                    " MesswFld39=@MesswFld39, MesswFld40=@MesswFld40," & _
                    " MesswFld41=@MesswFld41, MesswFld42=@MesswFld42," & _
                    " MesswFld43=@MesswFld43, MesswFld44=@MesswFld44," & _
                    " MesswFld45=@MesswFld45, MesswFld46=@MesswFld46," & _
                    " MesswFld47=@MesswFld47, MesswFld48=@MesswFld48," & _
                    " MesswFld49=@MesswFld49, MesswFld50=@MesswFld50," & _
                    " MesswFld51=@MesswFld51, MesswFld52=@MesswFld52," & _
                    " MesswFld53=@MesswFld53, MesswFld54=@MesswFld54," & _
                    " MesswFld55=@MesswFld55, MesswFld56=@MesswFld56," & _
                    " MesswFld57=@MesswFld57, MesswFld58=@MesswFld58," & _
                    " MesswFld59=@MesswFld59, MesswFld60=@MesswFld60 " & _
                    " WHERE AnlTypeID = @AnlTypeID"
                    Using Cmd As New MySqlCommand(strSQL, Con)
                        ' Named parameters are matched by name, so the order of these Add calls
                        ' does not have to follow the SQL text.
                        Cmd.Parameters.AddWithValue("@AnlTypeID", AnlTypeID)
                        Cmd.Parameters.AddWithValue("@AnlTypeBez", c_left(AnlTypeBez, 50))
                        For i = 1 To AnlFldCount
                            Cmd.Parameters.AddWithValue("@AnlFld" & Format(i, "00"), c_left(AnlFld(i), 50))
                        Next i
                        For i = 1 To MesswFldCount
                            Cmd.Parameters.AddWithValue("@MesswFld" & Format(i, "00"), c_left(MesswFld(i), 50))
                        Next i

                        Try
                            Con.Open() ' DB-Verbindung wird offen gehalten
                            Cmd.ExecuteScalar()
                            Con.Close()
                            ret = True
                        Catch ex As Exception
                            If Con.State <> ConnectionState.Closed Then Con.Close()
                            WriteErrorLog(ex.Message & " " & ex.StackTrace)
                            cWSLog.WriteLog("", Method_Name, "", 1, ex.Message, ex.StackTrace)
                            Return False
                        End Try
                    End Using
                End Using
            End If
        Catch ex As Exception
            WriteErrorLog(ex.Message & " " & ex.StackTrace)
            cWSLog.WriteLog("", Method_Name, "", 1, ex.Message, ex.StackTrace)
        End Try
        Return ret
    End Function


End Class

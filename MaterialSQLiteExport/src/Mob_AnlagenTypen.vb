''' <summary>
''' Holds one row of a plant-type table as a designation key plus two text arrays of 60 attribute
''' fields and 60 measurement fields, and moves that row between ADO.NET data and a SQLite database.
''' A row or data set reaches the object through FillFromDataRow or FillFromDataSet, and FillOK
''' records whether the last fill succeeded. createSQLite creates the target table from sqlCreate,
''' and insertSQLite then writes the current field values as one new row. Both SQLite methods open
''' and close the passed connection themselves. Every method catches its own exceptions, writes them
''' to both logs and reports failure through its Boolean result instead of throwing.
''' </summary>
Public Class Mob_AnlagenTypen
    ''' <summary>
    ''' Starts False, so an object made with the empty constructor, or filled from a table with no
    ''' rows, reports that nothing was loaded.
    ''' </summary>
    Public Property FillOK As Boolean = False

    ''' <summary>
    ''' Read as the upper bound of the array below and of every fill and insert loop. Changing it
    ''' after construction does not resize the arrays, so a larger value makes those loops fail with
    ''' an index error, which is logged and returns False.
    ''' </summary>
    Public Property AnlFldCount As Object = 60
    Public Property MesswFldCount As Object = 60
    ''' <summary>
    ''' Field initializers run in declaration order, so the counts above are already 60 here, and
    ''' each array gets bounds 0 to 60. Index 0 is never used; slots 1 to 60 map to columns 01 to
    ''' 60.
    ''' </summary>
    Public AnlFld(AnlFldCount) As String
    Public MesswFld(MesswFldCount) As String

    ''' <summary>
    ''' Primary key of the SQLite table, so two objects with the same value cannot both be inserted.
    ''' </summary>
    Public Property AnlTypeBez As String = ""

    ''' <summary>
    ''' Column names must match the names built from Format(i, "00") in the fill and insert loops
    ''' and in the DataTable class, because all of them address columns by name.
    ''' </summary>
    Public Const sqlCreate As String = "CREATE TABLE AnlagenTypen (AnlTypeBez TEXT PRIMARY KEY, " &
                                "AnlFld01 TEXT, AnlFld02 TEXT, AnlFld03 TEXT, AnlFld04 TEXT, AnlFld05 TEXT, " &
                                "AnlFld06 TEXT, AnlFld07 TEXT, AnlFld08 TEXT, AnlFld09 TEXT, AnlFld10 TEXT, " &
                                "AnlFld11 TEXT, AnlFld12 TEXT, AnlFld13 TEXT, AnlFld14 TEXT, AnlFld15 TEXT, " &
                                "AnlFld16 TEXT, AnlFld17 TEXT, AnlFld18 TEXT, AnlFld19 TEXT, AnlFld20 TEXT, " &
                                "AnlFld21 TEXT, AnlFld22 TEXT, AnlFld23 TEXT, AnlFld24 TEXT, AnlFld25 TEXT, " &
                                "AnlFld26 TEXT, AnlFld27 TEXT, AnlFld28 TEXT, AnlFld29 TEXT, AnlFld30 TEXT, " &
                                "AnlFld31 TEXT, AnlFld32 TEXT, AnlFld33 TEXT, AnlFld34 TEXT, AnlFld35 TEXT, " &
                                "AnlFld36 TEXT, AnlFld37 TEXT, AnlFld38 TEXT, AnlFld39 TEXT, AnlFld40 TEXT, " &
                                "AnlFld41 TEXT, AnlFld42 TEXT, AnlFld43 TEXT, AnlFld44 TEXT, AnlFld45 TEXT, " &
                                "AnlFld46 TEXT, AnlFld47 TEXT, AnlFld48 TEXT, AnlFld49 TEXT, AnlFld50 TEXT, " &
                                "AnlFld51 TEXT, AnlFld52 TEXT, AnlFld53 TEXT, AnlFld54 TEXT, AnlFld55 TEXT, " &
                                "AnlFld56 TEXT, AnlFld57 TEXT, AnlFld58 TEXT, AnlFld59 TEXT, AnlFld60 TEXT, " &
                                "MesswFld01 TEXT, MesswFld02 TEXT, MesswFld03 TEXT, MesswFld04 TEXT, MesswFld05 TEXT, " &
                                "MesswFld06 TEXT, MesswFld07 TEXT, MesswFld08 TEXT, MesswFld09 TEXT, MesswFld10 TEXT, " &
                                "MesswFld11 TEXT, MesswFld12 TEXT, MesswFld13 TEXT, MesswFld14 TEXT, MesswFld15 TEXT, " &
                                "MesswFld16 TEXT, MesswFld17 TEXT, MesswFld18 TEXT, MesswFld19 TEXT, MesswFld20 TEXT, " &
                                "MesswFld21 TEXT, MesswFld22 TEXT, MesswFld23 TEXT, MesswFld24 TEXT, MesswFld25 TEXT, " &
                                "MesswFld26 TEXT, MesswFld27 TEXT, MesswFld28 TEXT, MesswFld29 TEXT, MesswFld30 TEXT, " &
                                "MesswFld31 TEXT, MesswFld32 TEXT, MesswFld33 TEXT, MesswFld34 TEXT, MesswFld35 TEXT, " &
                                "MesswFld36 TEXT, MesswFld37 TEXT, MesswFld38 TEXT, MesswFld39 TEXT, MesswFld40 TEXT, " &
                                "MesswFld41 TEXT, MesswFld42 TEXT, MesswFld43 TEXT, MesswFld44 TEXT, MesswFld45 TEXT, " &
                                "MesswFld46 TEXT, MesswFld47 TEXT, MesswFld48 TEXT, MesswFld49 TEXT, MesswFld50 TEXT, " &
                                "MesswFld51 TEXT, MesswFld52 TEXT, MesswFld53 TEXT, MesswFld54 TEXT, MesswFld55 TEXT, " &
                                "MesswFld56 TEXT, MesswFld57 TEXT, MesswFld58 TEXT, MesswFld59 TEXT, MesswFld60 TEXT)"

    ''' <summary>
    ''' Leaves every array slot Nothing and AnlTypeBez empty until a fill method is called.
    ''' </summary>
    Public Sub New()
        Try
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Any failure is caught and logged here, so a caller must check FillOK to find out whether the
    ''' row was loaded.
    ''' </summary>
    Public Sub New(ByRef row As DataRow)
        Dim ProcName As String = "Sub Mob_AnlagenTypen.new "
        Try
            FillFromDataRow(row)
        Catch ex As Exception
            WriteErrorLog(ex.Message & " " & ex.StackTrace)
            cWSLog.WriteLog("", ProcName, "", 1, ex.Message, ex.StackTrace)
        End Try
    End Sub

    ''' <summary>
    ''' Loads the rows of the "AnlagenTypen" table through FillFromDataSet; FillOK afterwards
    ''' reflects only the last row processed.
    ''' </summary>
    Public Sub New(ByRef ds As DataSet)
        Dim ProcName As String = "Sub Mob_AnlagenTypen.new "
        Try
            FillFromDataSet(ds)
        Catch ex As Exception
            WriteErrorLog(ex.Message & " " & ex.StackTrace)
            cWSLog.WriteLog("", ProcName, "", 1, ex.Message, ex.StackTrace)
        End Try
    End Sub

    ''' <summary>
    ''' Each row overwrites the same fields, so after the loop the object holds only the last row's
    ''' values. For three rows, the first two are read and then replaced by the third.
    ''' </summary>
    Public Function FillFromDataSet(ByRef ds As DataSet) As Boolean
        Dim ProcName As String = "Function Mob_AnlagenTypen.FillFromDataSet "
        Try
            ' If the data set has no table of this name, dt is Nothing and the loop throws; the
            ' exception is logged and FillOK keeps its previous value.
            Dim dt As DataTable = ds.Tables("AnlagenTypen")
            For Each row As DataRow In dt.Rows
                ' FillOK is overwritten per row, so a failing earlier row is hidden when a later
                ' row succeeds.
                FillOK = FillFromDataRow(row)
            Next row
        Catch ex As Exception
            WriteErrorLog(ex.Message & " " & ex.StackTrace)
            cWSLog.WriteLog("", ProcName, "", 1, ex.Message, ex.StackTrace)
        End Try
        Return FillOK
    End Function
    ''' <summary>
    ''' Reset to False first, so a failure partway through returns False, even though fields read
    ''' before the error keep their new values.
    ''' </summary>
    Public Function FillFromDataRow(ByRef row As DataRow) As Boolean
        Dim ProcName As String = "Function Mob_AnlagenTypen.FillFromDataRow "
        FillOK = False
        Try
            AnlTypeBez = col_Str(row, "AnlTypeBez")
            ' Builds names by zero-padding the index, so i = 7 reads column "AnlFld07" and i = 60
            ' reads "AnlFld60". A column missing from the row makes the lookup fail, which ends
            ' the fill and leaves FillOK False.
            For i As Object = 1 To AnlFldCount
                AnlFld(i) = col_Str(row, "AnlFld" + Format(i, "00"))
            Next i
            For i As Object = 1 To MesswFldCount
                MesswFld(i) = col_Str(row, "MesswFld" + Format(i, "00"))
            Next i
            ' Reached only when the key and all 120 fields were read without an exception.
            FillOK = True
        Catch ex As Exception
            WriteErrorLog(ex.Message & " " & ex.StackTrace)
            cWSLog.WriteLog("", ProcName, "", 1, ex.Message, ex.StackTrace)
        End Try
        Return FillOK
    End Function

    ''' <summary>
    ''' Writes the current field values as one new row and returns True only if the statement ran.
    ''' The connection is opened here, so it should arrive closed. A duplicate AnlTypeBez violates
    ''' the primary key, and the failure is logged with False returned.
    ''' </summary>
    Public Function insertSQLite(ByVal connSQLite As SQLite.SQLiteConnection) As Boolean
        Dim ProcName As String = "Function Mob_anlagen.insertSQLite "
        Dim success As Boolean = False
        Dim sql As String
        Try
            ' Column and parameter names are listed in the same order and must stay in step with
            ' sqlCreate and with the "@" names added below.
            sql = "INSERT INTO AnlagenTypen (AnlTypeBez, AnlFld01, AnlFld02, AnlFld03, AnlFld04, AnlFld05, AnlFld06, AnlFld07, AnlFld08, AnlFld09, AnlFld10, AnlFld11, AnlFld12, AnlFld13, AnlFld14, AnlFld15, AnlFld16, AnlFld17, AnlFld18, AnlFld19, AnlFld20, AnlFld21, AnlFld22, AnlFld23, AnlFld24, AnlFld25, AnlFld26, AnlFld27, AnlFld28, AnlFld29, AnlFld30, AnlFld31, AnlFld32, AnlFld33, AnlFld34, AnlFld35, AnlFld36, AnlFld37, AnlFld38, AnlFld39, AnlFld40, AnlFld41, AnlFld42, AnlFld43, AnlFld44, AnlFld45, AnlFld46, AnlFld47, AnlFld48, AnlFld49, AnlFld50, AnlFld51, AnlFld52, AnlFld53, AnlFld54, AnlFld55, AnlFld56, AnlFld57, AnlFld58, AnlFld59, AnlFld60, MesswFld01, MesswFld02, MesswFld03, MesswFld04, MesswFld05, MesswFld06, MesswFld07, MesswFld08, MesswFld09, MesswFld10, MesswFld11, MesswFld12, MesswFld13, MesswFld14, MesswFld15, MesswFld16, MesswFld17, MesswFld18, MesswFld19, MesswFld20, MesswFld21, MesswFld22, MesswFld23, MesswFld24, MesswFld25, MesswFld26, MesswFld27, MesswFld28, MesswFld29, MesswFld30, MesswFld31, MesswFld32, MesswFld33, MesswFld34, MesswFld35, MesswFld36, MesswFld37, MesswFld38, MesswFld39, MesswFld40, MesswFld41, MesswFld42, MesswFld43, MesswFld44, MesswFld45, MesswFld46, MesswFld47, MesswFld48, MesswFld49, MesswFld50, MesswFld51, MesswFld52, MesswFld53, MesswFld54, MesswFld55, MesswFld56, MesswFld57, MesswFld58, MesswFld59, MesswFld60) VALUES (@AnlTypeBez, @AnlFld01, @AnlFld02, @AnlFld03, @AnlFld04, @AnlFld05, @AnlFld06, @AnlFld07, @AnlFld08, @AnlFld09, @AnlFld10, @AnlFld11, @AnlFld12, @AnlFld13, @AnlFld14, @AnlFld15, @AnlFld16, @AnlFld17, @AnlFld18, @AnlFld19, @AnlFld20, @AnlFld21, @AnlFld22, @AnlFld23, @AnlFld24, @AnlFld25, @AnlFld26, @AnlFld27, @AnlFld28, @AnlFld29, @AnlFld30, @AnlFld31, @AnlFld32, @AnlFld33, @AnlFld34, @AnlFld35, @AnlFld36, @AnlFld37, @AnlFld38, @AnlFld39, @AnlFld40, @AnlFld41, @AnlFld42, @AnlFld43, @AnlFld44, @AnlFld45, @AnlFld46, @AnlFld47, @AnlFld48, @AnlFld49, @AnlFld50, @AnlFld51, @AnlFld52, @AnlFld53, @AnlFld54, @AnlFld55, @AnlFld56, @AnlFld57, @AnlFld58, @AnlFld59, @AnlFld60, @MesswFld01, @MesswFld02, @MesswFld03, @MesswFld04, @MesswFld05, @MesswFld06, @MesswFld07, @MesswFld08, @MesswFld09, @MesswFld10, @MesswFld11, @MesswFld12, @MesswFld13, @MesswFld14, @MesswFld15, @MesswFld16, @MesswFld17, @MesswFld18, @MesswFld19, @MesswFld20, @MesswFld21, @MesswFld22, @MesswFld23, @MesswFld24, @MesswFld25, @MesswFld26, @MesswFld27, @MesswFld28, @MesswFld29, @MesswFld30, @MesswFld31, @MesswFld32, @MesswFld33, @MesswFld34, @MesswFld35, @MesswFld36, @MesswFld37, @MesswFld38, @MesswFld39, @MesswFld40, @MesswFld41, @MesswFld42, @MesswFld43, @MesswFld44, @MesswFld45, @MesswFld46, @MesswFld47, @MesswFld48, @MesswFld49, @MesswFld50, @MesswFld51, @MesswFld52, @MesswFld53, @MesswFld54, @MesswFld55, @MesswFld56, @MesswFld57, @MesswFld58, @MesswFld59, @MesswFld60)"
            Using command As SQLite.SQLiteCommand = New SQLite.SQLiteCommand(sql, connSQLite)
                command.Parameters.AddWithValue("@AnlTypeBez", AnlTypeBez)
                ' Parameter names use the same zero padding as the placeholders, so i = 5 binds
                ' "@AnlFld05" to AnlFld(5).
                For i As Object = 1 To AnlFldCount
                    command.Parameters.AddWithValue("@AnlFld" + Format(i, "00"), AnlFld(i))
                Next i
                For i As Object = 1 To MesswFldCount
                    command.Parameters.AddWithValue("@MesswFld" + Format(i, "00"), MesswFld(i))
                Next i
                ' The inner handler closes the connection after a failed execute, so it is not
                ' left open. The outer handler catches errors raised while building the command or
                ' parameters.
                Try
                    ' ExecuteScalar runs the INSERT; its return value is ignored, and success
                    ' depends only on no exception being raised.
                    connSQLite.Open()
                    command.ExecuteScalar()
                    connSQLite.Close()
                    success = True
                Catch ex As Exception
                    If Not connSQLite.State = ConnectionState.Closed Then
                        connSQLite.Close()
                    End If
                    WriteErrorLog(ex.Message & " " & ex.StackTrace)
                    cWSLog.WriteLog("", ProcName, "", 1, ex.Message, ex.StackTrace)
                End Try
            End Using
        Catch ex As Exception
            WriteErrorLog(ex.Message & " " & ex.StackTrace)
            cWSLog.WriteLog("", ProcName, "", 1, ex.Message, ex.StackTrace)
        End Try
        Return success
    End Function

    ''' <summary>
    ''' Runs sqlCreate once on the passed connection. If the table already exists, SQLite rejects
    ''' the CREATE TABLE, and the method logs the error and returns False, so a False result does
    ''' not mean the table is missing.
    ''' </summary>
    Public Function createSQLite(ByVal connSQLite As SQLite.SQLiteConnection) As Boolean
        Dim ProcName As String = "Function Mob_anlagen.insertSQLite "
        Dim success As Boolean = False
        Try
            ' Opens and closes the connection around the single statement in the same way as
            ' insertSQLite, and the connection should be closed when passed in.
            Using command As SQLite.SQLiteCommand = New SQLite.SQLiteCommand(sqlCreate, connSQLite)
                Try
                    connSQLite.Open()
                    command.ExecuteScalar()
                    connSQLite.Close()
                    success = True
                Catch ex As Exception
                    If Not connSQLite.State = ConnectionState.Closed Then
                        connSQLite.Close()
                    End If
                    WriteErrorLog(ex.Message & " " & ex.StackTrace)
                    cWSLog.WriteLog("", ProcName, "", 1, ex.Message, ex.StackTrace)
                End Try
            End Using
        Catch ex As Exception
            WriteErrorLog(ex.Message & " " & ex.StackTrace)
            cWSLog.WriteLog("", ProcName, "", 1, ex.Message, ex.StackTrace)
        End Try
        Return success
    End Function
End Class

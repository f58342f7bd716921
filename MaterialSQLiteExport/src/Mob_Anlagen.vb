' Holds one record of the Anlagen table in memory and moves it between ADO.NET and SQLite. A
' record is loaded from a DataRow, or from the Anlagen table of a DataSet, into the scalar
' properties and the Anl slot array. createSQLite issues the CREATE TABLE statement held in
' sqlCreate, and insertSQLite writes the current property values as one row. Both SQLite methods
' open and close the connection they are given, so it must arrive closed. Errors are caught and
' logged rather than thrown, and success is reported only through the Boolean results or FillOK.
Imports System.Data.SQLite

Public Class Mob_Anlagen
    ''' <summary>
    ''' Set to False at the start of each FillFromDataRow and to True only when every column read in
    ''' it completed; FillFromDataSet returns it as well.
    ''' </summary>
    Property FillOK As Boolean = False
    ''' <summary>
    ''' Bounds the array below and every loop that fills, copies or binds the slots Anl01 to Anl60.
    ''' </summary>
    Property AnlCount = 60
    ''' <summary>
    ''' Field initializers run in declaration order, so AnlCount is already 60 here and the array
    ''' has indices 0 to 60; only 1 to 60 are used, matching columns Anl01 to Anl60, and index 0
    ''' stays Nothing.
    ''' </summary>
    Public Anl(AnlCount) As String
    Property AnlGUID As String = ""
    Property AnlKdnNr As String = ""
    Property AnlObjekt As String = ""
    Property AnlTypeBez As String = ""
    Property AnlHinweis As String = ""
    Property AnlSpezielles As String = ""
    ''' <summary>
    ''' Stays DateTime.MinValue until filled, and is bound as a DateTime parameter on insert
    ''' although the SQLite column is TEXT.
    ''' </summary>
    Property AnlLetzteWartung As DateTime

    ''' <summary>
    ''' Column layout that the INSERT statement and Mob_AnlagenDT line up with: seven named columns,
    ''' then Anl01 to Anl60, all TEXT, with AnlGUID as primary key. Without IF NOT EXISTS, running
    ''' it against a database that already has an Anlagen table fails.
    ''' </summary>
    Public Const sqlCreate As String = "CREATE TABLE Anlagen (" _
        & "AnlGUID TEXT PRIMARY KEY, " _
        & "AnlKdnNr TEXT, " _
        & "AnlObjekt TEXT, " _
        & "AnlTypeBez TEXT, " _
        & "AnlHinweis TEXT, " _
        & "AnlSpezielles TEXT, " _
        & "AnlLetzteWartung TEXT, " _
        & "Anl01 TEXT, " _
        & "Anl02 TEXT, " _
        & "Anl03 TEXT, " _
        & "Anl04 TEXT, " _
        & "Anl05 TEXT, " _
        & "Anl06 TEXT, " _
        & "Anl07 TEXT, " _
        & "Anl08 TEXT, " _
        & "Anl09 TEXT, " _
        & "Anl10 TEXT, " _
        & "Anl11 TEXT, " _
        & "Anl12 TEXT, " _
        & "Anl13 TEXT, " _
        & "Anl14 TEXT, " _
        & "Anl15 TEXT, " _
        & "Anl16 TEXT, " _
        & "Anl17 TEXT, " _
        & "Anl18 TEXT, " _
        & "Anl19 TEXT, " _
        & "Anl20 TEXT, " _
        & "Anl21 TEXT, " _
        & "Anl22 TEXT, " _
        & "Anl23 TEXT, " _
        & "Anl24 TEXT, " _
        & "Anl25 TEXT, " _
        & "Anl26 TEXT, " _
        & "Anl27 TEXT, " _
        & "Anl28 TEXT, " _
        & "Anl29 TEXT, " _
        & "Anl30 TEXT, " _
        & "Anl31 TEXT, " _
        & "Anl32 TEXT, " _
        & "Anl33 TEXT, " _
        & "Anl34 TEXT, " _
        & "Anl35 TEXT, " _
        & "Anl36 TEXT, " _
        & "Anl37 TEXT, " _
        & "Anl38 TEXT, " _
        & "Anl39 TEXT, " _
        & "Anl40 TEXT, " _
        & "Anl41 TEXT, " _
        & "Anl42 TEXT, " _
        & "Anl43 TEXT, " _
        & "Anl44 TEXT, " _
        & "Anl45 TEXT, " _
        & "Anl46 TEXT, " _
        & "Anl47 TEXT, " _
        & "Anl48 TEXT, " _
        & "Anl49 TEXT, " _
        & "Anl50 TEXT, " _
        & "Anl51 TEXT, " _
        & "Anl52 TEXT, " _
        & "Anl53 TEXT, " _
        & "Anl54 TEXT, " _
        & "Anl55 TEXT, " _
        & "Anl56 TEXT, " _
        & "Anl57 TEXT, " _
        & "Anl58 TEXT, " _
        & "Anl59 TEXT, " _
        & "Anl60 TEXT)"

    ''' <summary>
    ''' Leaves every property at its default, for callers that set values directly before inserting.
    ''' </summary>
    Public Sub New()
        Try

        Catch ex As Exception

        End Try

    End Sub
    ''' <summary>
    ''' Exceptions from filling are logged here and not rethrown, so the caller must check FillOK to
    ''' learn whether the row was read.
    ''' </summary>
    Public Sub New(ByRef row As DataRow)
        Dim prog_Name As String = "Sub Mob_Anlagen.new "
        Try
            FillFromDataRow(row)
        Catch ex As Exception
            WriteErrorLog(ex.Message & " " & ex.StackTrace)
        End Try
    End Sub
    ''' <summary>
    ''' Same as the DataRow form, but over every row of the DataSet's Anlagen table.
    ''' </summary>
    Public Sub New(ByRef ds As DataSet)
        Dim prog_Name As String = "Sub Mob_Anlagen.new "
        Try
            FillFromDataSet(ds)
        Catch ex As Exception
            WriteErrorLog(ex.Message & " " & ex.StackTrace)
        End Try
    End Sub
    Public Function FillFromDataSet(ByRef ds As DataSet) As Boolean
        Dim prog_Name As String = "Function Mob_Anlagen.FillFromDataSet "
        Dim tb As DataTable
        Try
            ' If the DataSet has no table named Anlagen, tb is Nothing and the loop throws; the
            ' error is logged and the current FillOK is returned.
            tb = ds.Tables("Anlagen")
            ' Each row overwrites all properties, so three rows leave the third row's values, and
            ' FillOK reflects only that last row. With no rows, FillOK keeps whatever value it had
            ' before.
            For Each row As DataRow In tb.Rows
                FillOK = FillFromDataRow(row)
            Next
        Catch ex As Exception
            WriteErrorLog(ex.Message & " " & ex.StackTrace)
        End Try
        Return FillOK
    End Function
    Public Function FillFromDataRow(ByRef row As DataRow) As Boolean
        Dim prog_Name As String = "Function Mob_Anlagen.FillFromDataRow "

        ' Reset first so that a failure in any column read leaves FillOK False even after an
        ' earlier successful fill; properties read before the failing column keep their new
        ' values.
        FillOK = False

        Try
            AnlGUID = col_Str(row, "AnlGUID")
            AnlKdnNr = col_Str(row, "AnlKdnNr")
            AnlObjekt = col_Str(row, "AnlObjekt")
            AnlTypeBez = col_Str(row, "AnlTypeBez")
            AnlHinweis = col_Str(row, "AnlHinweis")
            AnlSpezielles = col_Str(row, "AnlSpezielles")
            AnlLetzteWartung = col_date(row, "AnlLetzteWartung")

            ' Column names take the index with two digits, e.g. j = 7 gives Anl07, so they match
            ' sqlCreate and Mob_AnlagenDT.
            For j = 1 To AnlCount
                Anl(j) = col_Str(row, "Anl" & Format(j, "00"))
            Next

            FillOK = True
        Catch ex As Exception
            WriteErrorLog(ex.Message & " " & ex.StackTrace)
        End Try
        Return FillOK
    End Function
    ''' <summary>
    ''' Binds the current properties as named parameters and runs one INSERT, so values are never
    ''' spliced into the SQL text. Returns False when building or executing the command fails,
    ''' including when AnlGUID already exists, since it is the primary key.
    ''' </summary>
    Public Function insertSQLite(ByVal connSQLite As SQLiteConnection) As Boolean
        Dim prog_Name As String = "Function Mob_anlagen.insertSQLite "
        Dim OK As Boolean = False
        Dim sql As String

        Try
            sql = "INSERT INTO Anlagen (" _
                & "AnlGUID, " _
                & "AnlKdnNr, " _
                & "AnlObjekt, " _
                & "AnlTypeBez, " _
                & "AnlHinweis, " _
                & "AnlSpezielles, " _
                & "AnlLetzteWartung, " _
                & "Anl01, " _
                & "Anl02, " _
                & "Anl03, " _
                & "Anl04, " _
                & "Anl05, " _
                & "Anl06, " _
                & "Anl07, " _
                & "Anl08, " _
                & "Anl09, " _
                & "Anl10, " _
                & "Anl11, " _
                & "Anl12, " _
                & "Anl13, " _
                & "Anl14, " _
                & "Anl15, " _
                & "Anl16, " _
                & "Anl17, " _
                & "Anl18, " _
                & "Anl19, " _
                & "Anl20, " _
                & "Anl21, " _
                & "Anl22, " _
                & "Anl23, " _
                & "Anl24, " _
                & "Anl25, " _
                & "Anl26, " _
                & "Anl27, " _
                & "Anl28, " _
                & "Anl29, " _
                & "Anl30, " _
                & "Anl31, " _
                & "Anl32, " _
                & "Anl33, " _
                & "Anl34, " _
                & "Anl35, " _
                & "Anl36, " _
                & "Anl37, " _
                & "Anl38, " _
                & "Anl39, " _
                & "Anl40, " _
                & "Anl41, " _
                & "Anl42, " _
                & "Anl43, " _
                & "Anl44, " _
                & "Anl45, " _
                & "Anl46, " _
                & "Anl47, " _
                & "Anl48, " _
                & "Anl49, " _
                & "Anl50, " _
                & "Anl51, " _
                & "Anl52, " _
                & "Anl53, " _
                & "Anl54, " _
                & "Anl55, " _
                & "Anl56, " _
                & "Anl57, " _
                & "Anl58, " _
                & "Anl59, " _
                & "Anl60) " _
                & "VALUES (" _
                & "@AnlGUID, " _
                & "@AnlKdnNr, " _
                & "@AnlObjekt, " _
                & "@AnlTypeBez, " _
                & "@AnlHinweis, " _
                & "@AnlSpezielles, " _
                & "@AnlLetzteWartung, " _
                & "@Anl01, " _
                & "@Anl02, " _
                & "@Anl03, " _
                & "@Anl04, " _
                & "@Anl05, " _
                & "@Anl06, " _
                & "@Anl07, " _
                & "@Anl08, " _
                & "@Anl09, " _
                & "@Anl10, " _
                & "@Anl11, " _
                & "@Anl12, " _
                & "@Anl13, " _
                & "@Anl14, " _
                & "@Anl15, " _
                & "@Anl16, " _
                & "@Anl17, " _
                & "@Anl18, " _
                & "@Anl19, " _
                & "@Anl20, " _
                & "@Anl21, " _
                & "@Anl22, " _
                & "@Anl23, " _
                & "@Anl24, " _
                & "@Anl25, " _
                & "@Anl26, " _
                & "@Anl27, " _
                & "@Anl28, " _
                & "@Anl29, " _
                & "@Anl30, " _
                & "@Anl31, " _
                & "@Anl32, " _
                & "@Anl33, " _
                & "@Anl34, " _
                & "@Anl35, " _
                & "@Anl36, " _
                & "@Anl37, " _
                & "@Anl38, " _
                & "@Anl39, " _
                & "@Anl40, " _
                & "@Anl41, " _
                & "@Anl42, " _
                & "@Anl43, " _
                & "@Anl44, " _
                & "@Anl45, " _
                & "@Anl46, " _
                & "@Anl47, " _
                & "@Anl48, " _
                & "@Anl49, " _
                & "@Anl50, " _
                & "@Anl51, " _
                & "@Anl52, " _
                & "@Anl53, " _
                & "@Anl54, " _
                & "@Anl55, " _
                & "@Anl56, " _
                & "@Anl57, " _
                & "@Anl58, " _
                & "@Anl59, " _
                & "@Anl60)"

            Using cmd As New SQLiteCommand(sql, connSQLite)

                cmd.Parameters.AddWithValue("@AnlGUID", AnlGUID)
                cmd.Parameters.AddWithValue("@AnlKdnNr", AnlKdnNr)
                cmd.Parameters.AddWithValue("@AnlObjekt", AnlObjekt)
                cmd.Parameters.AddWithValue("@AnlTypeBez", AnlTypeBez)
                cmd.Parameters.AddWithValue("@AnlHinweis", AnlHinweis)
                cmd.Parameters.AddWithValue("@AnlSpezielles", AnlSpezielles)
                cmd.Parameters.AddWithValue("@AnlLetzteWartung", AnlLetzteWartung)

                For j = 1 To AnlCount
                    ' Each slot is passed through c_left with 50 before binding; parameter names
                    ' follow the same two-digit pattern as the column list, e.g. j = 12 binds
                    ' @Anl12.
                    cmd.Parameters.AddWithValue("@Anl" & Format(j, "00"), c_left(Anl(j), 50))
                Next

                Try
                    ' The method opens the connection itself, so an already open connection makes
                    ' Open throw and the insert is skipped; closing it afterwards lets the next
                    ' call open it again.
                    connSQLite.Open()
                    ' The returned value is not used; the call only runs the statement.
                    cmd.ExecuteScalar()
                    connSQLite.Close()
                    OK = True
                Catch ex As Exception
                    ' Closes only if Open got far enough to change the state, so the connection
                    ' ends closed for the next call whichever step failed.
                    If connSQLite.State <> ConnectionState.Closed Then connSQLite.Close()
                    WriteErrorLog(ex.Message & " " & ex.StackTrace)
                    cWSLog.WriteLog("", prog_Name, "", 1, ex.Message, ex.StackTrace)
                End Try

            End Using

        Catch ex As Exception
            ' Catches failures outside the execute block, such as in creating the command or
            ' adding parameters; OK stays False.
            WriteErrorLog(ex.Message & " " & ex.StackTrace)
            cWSLog.WriteLog("", prog_Name, "", 1, ex.Message, ex.StackTrace)
        End Try


        Return OK
    End Function
    ''' <summary>
    ''' Runs sqlCreate on the given closed connection with the same open, execute, close pattern as
    ''' insertSQLite; call it once on a new database before any insert. Returns False after logging
    ''' when the table already exists or the statement fails.
    ''' </summary>
    Public Function createSQLite(ByVal connSQLite As SQLiteConnection) As Boolean
        Dim prog_Name As String = "Function Mob_anlagen.insertSQLite "
        Dim OK As Boolean = False

        Try

            Using cmd As New SQLiteCommand(sqlCreate, connSQLite)

                Try
                    connSQLite.Open()
                    cmd.ExecuteScalar()
                    connSQLite.Close()
                    OK = True
                Catch ex As Exception
                    If connSQLite.State <> ConnectionState.Closed Then connSQLite.Close()
                    WriteErrorLog(ex.Message & " " & ex.StackTrace)
                    cWSLog.WriteLog("", prog_Name, "", 1, ex.Message, ex.StackTrace)
                End Try

            End Using

        Catch ex As Exception
            WriteErrorLog(ex.Message & " " & ex.StackTrace)
            cWSLog.WriteLog("", prog_Name, "", 1, ex.Message, ex.StackTrace)
        End Try


        Return OK
    End Function

End Class

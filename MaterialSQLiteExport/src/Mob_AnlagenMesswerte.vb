' Moves one set of plant measurement values between ADO.NET data and an SQLite table named
' AnlagenMesswerte. The object is filled from a DataRow, or from the AnlagenMesswerte table of a
' DataSet, into six header properties and the Messw array, and insertSQLite then writes those
' values as one row. createSQLite creates the target table from sqlCreate, so it has to succeed
' once per database before any insert. Every method catches its own exceptions, logs them through
' WriteErrorLog and cWSLog, and reports failure only through a Boolean result.
Imports System.Data.SQLite

Public Class Mob_AnlagenMesswerte
    ''' <summary>
    ''' The column list and order must stay in step with the INSERT statement in insertSQLite and
    ''' with the Messw loops. Plain CREATE TABLE raises an SQLite error if the table already exists,
    ''' so createSQLite returns False on a database that already has it.
    ''' </summary>
    Public Const sqlCreate As String = "CREATE TABLE AnlagenMesswerte (MesswGUID TEXT PRIMARY KEY, MesswAnlGUID TEXT, MesswDatum TEXT, MesswBemerkung TEXT, MesswKurzBemerkung TEXT, MesswMitarbeiterNr TEXT, Messw01 TEXT, Messw02 TEXT, Messw03 TEXT, Messw04 TEXT, Messw05 TEXT, Messw06 TEXT, Messw07 TEXT, Messw08 TEXT, Messw09 TEXT, Messw10 TEXT, Messw11 TEXT, Messw12 TEXT, Messw13 TEXT, Messw14 TEXT, Messw15 TEXT, Messw16 TEXT, Messw17 TEXT, Messw18 TEXT, Messw19 TEXT, Messw20 TEXT, Messw21 TEXT, Messw22 TEXT, Messw23 TEXT, Messw24 TEXT, Messw25 TEXT, Messw26 TEXT, Messw27 TEXT, Messw28 TEXT, Messw29 TEXT, Messw30 TEXT, Messw31 TEXT, Messw32 TEXT, Messw33 TEXT, Messw34 TEXT, Messw35 TEXT, Messw36 TEXT, Messw37 TEXT, Messw38 TEXT, Messw39 TEXT, Messw40 TEXT, Messw41 TEXT, Messw42 TEXT, Messw43 TEXT, Messw44 TEXT, Messw45 TEXT, Messw46 TEXT, Messw47 TEXT, Messw48 TEXT, Messw49 TEXT, Messw50 TEXT, Messw51 TEXT, Messw52 TEXT, Messw53 TEXT, Messw54 TEXT, Messw55 TEXT, Messw56 TEXT, Messw57 TEXT, Messw58 TEXT, Messw59 TEXT, Messw60 TEXT)"

    Public Property FillOK As Boolean = False
    ' Messwerte ()
    Public Property MesswCount = 60
    ''' <summary>
    ''' A VB array bound is the upper index, so this holds indices 0 to 60. The loops use only 1 to
    ''' 60, so Messw(i) lines up with column MesswNN and slot 0 stays Nothing.
    ''' </summary>
    Public Messw(MesswCount) As String

    ' Anlagen ()
    Public Property MesswGUID As String = ""
    Public Property MesswAnlGUID As String = ""
    Public Property MesswDatum As Date
    Public Property MesswBemerkung As String = ""
    Public Property MesswKurzBemerkung As String = ""
    Public Property MesswMitarbeiterNr As String = ""


    Public Sub New()
        Try


        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Errors inside FillFromDataRow are caught and logged there, so this catch only sees failures
    ''' outside that call.
    ''' </summary>
    Public Sub New(ByRef row As DataRow)
        Dim Log = "Sub Mob_AnlagenMesswerte.new "
        Try


            FillFromDataRow(row)

        Catch ex As Exception
            WriteErrorLog(ex.Message & " " & ex.StackTrace)
            cWSLog.WriteLog("", Log, "", 1, ex.Message, ex.StackTrace)
        End Try
    End Sub
    Public Sub New(ByRef ds As DataSet)
        Dim Log = "Sub Mob_AnlagenMesswerte.new "
        Try


            FillFromDataSet(ds)

        Catch ex As Exception
            WriteErrorLog(ex.Message & " " & ex.StackTrace)
            cWSLog.WriteLog("", Log, "", 1, ex.Message, ex.StackTrace)
        End Try
    End Sub

    ''' <summary>
    ''' Each row overwrites the same properties, so after a table of three rows the object holds the
    ''' third row, and FillOK tells only whether that last row was read. With an empty table FillOK
    ''' keeps its earlier value. A missing table leaves dt as Nothing, so the loop throws, the error
    ''' is logged and FillOK is returned unchanged.
    ''' </summary>
    Public Function FillFromDataSet(ByRef ds As DataSet) As Boolean
        Dim Log = "Function Mob_AnlagenMesswerte.FillFromDataSet "
        Try

            Dim dt As DataTable = ds.Tables("AnlagenMesswerte")
            For Each row As DataRow In dt.Rows
                FillOK = FillFromDataRow(row)
            Next

        Catch ex As Exception
            WriteErrorLog(ex.Message & " " & ex.StackTrace)
            cWSLog.WriteLog("", Log, "", 1, ex.Message, ex.StackTrace)
        End Try
        Return FillOK
    End Function


    Public Function FillFromDataRow(ByRef row As DataRow) As Boolean
        Dim Log = "Function Mob_AnlagenMesswerte.FillFromDataRow "
        ' Resetting first means an exception in any column read returns False, even though the
        ' properties read before the failure keep their new values.
        FillOK = False

        Try


            MesswGUID = col_Str(row, "MesswGUID")
            MesswAnlGUID = col_Str(row, "MesswAnlGUID")
            MesswDatum = col_date(row, "MesswDatum")
            MesswBemerkung = col_Str(row, "MesswBemerkung")
            MesswKurzBemerkung = col_Str(row, "MesswKurzBemerkung")
            MesswMitarbeiterNr = col_Str(row, "MesswMitarbeiterNr")

            For i = 1 To MesswCount
                ' Format(i, "00") pads the index to two digits, so i = 7 reads column Messw07 and
                ' i = 60 reads Messw60.
                Messw(i) = col_Str(row, "Messw" & Format(i, "00"))
            Next

            FillOK = True
        Catch ex As Exception
            WriteErrorLog(ex.Message & " " & ex.StackTrace)
            cWSLog.WriteLog("", Log, "", 1, ex.Message, ex.StackTrace)
        End Try
        Return FillOK
    End Function


    ''' <summary>
    ''' The command is parameterised, so values are never spliced into the SQL text. The connection
    ''' is opened and closed again inside this call, and the method returns True only if the
    ''' statement ran without an exception.
    ''' </summary>
    Public Function insertSQLite(connSQLite As SQLiteConnection) As Boolean
        Dim Log = "Function Mob_anlagenMesswerte.insertSQLite "
        Dim success As Boolean = False
        Try
            Dim sqlCommand As String = "INSERT INTO AnlagenMesswerte (MesswGUID, MesswAnlGUID, MesswDatum, MesswBemerkung, MesswKurzBemerkung, MesswMitarbeiterNr, Messw01, Messw02, Messw03, Messw04, Messw05, Messw06, Messw07, Messw08, Messw09, Messw10, Messw11, Messw12, Messw13, Messw14, Messw15, Messw16, Messw17, Messw18, Messw19, Messw20, Messw21, Messw22, Messw23, Messw24, Messw25, Messw26, Messw27, Messw28, Messw29, Messw30, Messw31, Messw32, Messw33, Messw34, Messw35, Messw36, Messw37, Messw38, Messw39, Messw40, Messw41, Messw42, Messw43, Messw44, Messw45, Messw46, Messw47, Messw48, Messw49, Messw50, Messw51, Messw52, Messw53, Messw54, Messw55, Messw56, Messw57, Messw58, Messw59, Messw60) VALUES (@MesswGUID, @MesswAnlGUID, @MesswDatum, @MesswBemerkung, @MesswKurzBemerkung, @MesswMitarbeiterNr, @Messw01, @Messw02, @Messw03, @Messw04, @Messw05, @Messw06, @Messw07, @Messw08, @Messw09, @Messw10, @Messw11, @Messw12, @Messw13, @Messw14, @Messw15, @Messw16, @Messw17, @Messw18, @Messw19, @Messw20, @Messw21, @Messw22, @Messw23, @Messw24, @Messw25, @Messw26, @Messw27, @Messw28, @Messw29, @Messw30, @Messw31, @Messw32, @Messw33, @Messw34, @Messw35, @Messw36, @Messw37, @Messw38, @Messw39, @Messw40, @Messw41, @Messw42, @Messw43, @Messw44, @Messw45, @Messw46, @Messw47, @Messw48, @Messw49, @Messw50, @Messw51, @Messw52, @Messw53, @Messw54, @Messw55, @Messw56, @Messw57, @Messw58, @Messw59, @Messw60)"
            Using cmd As New SQLiteCommand(sqlCommand, connSQLite)
                cmd.Parameters.AddWithValue("@MesswGUID", MesswGUID)
                cmd.Parameters.AddWithValue("@MesswAnlGUID", MesswAnlGUID)
                cmd.Parameters.AddWithValue("@MesswDatum", MesswDatum)
                cmd.Parameters.AddWithValue("@MesswBemerkung", MesswBemerkung)
                cmd.Parameters.AddWithValue("@MesswKurzBemerkung", MesswKurzBemerkung)
                cmd.Parameters.AddWithValue("@MesswMitarbeiterNr", MesswMitarbeiterNr)

                For i = 1 To MesswCount
                    ' Only the 60 measurement values pass through c_left with 50; the header
                    ' fields are bound as they are.
                    cmd.Parameters.AddWithValue("@Messw" & Format(i, "00"), c_left(Messw(i), 50))
                Next

                Try
                    connSQLite.Open()
                    ' ExecuteScalar's result is not used; the call serves only to run the INSERT.
                    cmd.ExecuteScalar()
                    connSQLite.Close()
                    success = True
                Catch ex As Exception
                    ' Closing here keeps a failed statement from leaving the shared connection
                    ' open for the next call.
                    If connSQLite.State <> Data.ConnectionState.Closed Then connSQLite.Close()
                    WriteErrorLog(ex.Message & " " & ex.StackTrace)
                    cWSLog.WriteLog("", Log, "", 1, ex.Message, ex.StackTrace)
                End Try
            End Using
        Catch ex As Exception
            WriteErrorLog(ex.Message & " " & ex.StackTrace)
            cWSLog.WriteLog("", Log, "", 1, ex.Message, ex.StackTrace)
        End Try

        Return success
    End Function

    ''' <summary>
    ''' Follows the same open, execute, close sequence as insertSQLite, but runs the CREATE TABLE
    ''' statement from sqlCreate.
    ''' </summary>
    Public Function createSQLite(connSQLite As SQLiteConnection) As Boolean
        Dim Log = "Function Mob_anlagenMesswerte.insertSQLite "
        Dim success As Boolean = False
        Try

            Using cmd As New SQLiteCommand(sqlCreate, connSQLite)

                Try
                    connSQLite.Open()
                    cmd.ExecuteScalar()
                    connSQLite.Close()
                    success = True
                Catch ex As Exception
                    If connSQLite.State <> Data.ConnectionState.Closed Then connSQLite.Close()
                    WriteErrorLog(ex.Message & " " & ex.StackTrace)
                    cWSLog.WriteLog("", Log, "", 1, ex.Message, ex.StackTrace)
                End Try
            End Using
        Catch ex As Exception
            WriteErrorLog(ex.Message & " " & ex.StackTrace)
            cWSLog.WriteLog("", Log, "", 1, ex.Message, ex.StackTrace)
        End Try

        Return success
    End Function


End Class

' Exports material master data (articles, an article tree and links between tree nodes and
' articles) from MySQL into a newly built SQLite file with a full-text index, zips that file and
' streams it to a transfer web service; readers for an Access source exist alongside the MySQL
' ones. The same form also runs a customer export or a plain upload of an existing zip, chosen at
' load time from the shape of cEinst.ExpSQLiteDB. The material export is a chain of
' BackgroundWorkers: the articles stage runs first, and then each completion handler starts the
' next stage, going on to the tree, then the links, then the zip and upload. Each stage streams
' rows into the shared DataTable data and hands every 50000 rows to a writer worker, then waits
' for it to finish, so reading and writing never overlap. The export code on the workers writes
' shared progress variables, and Timer1 copies them onto the labels and progress bars.
Imports System.IO
Imports System.ComponentModel
Imports System.ServiceModel
Imports System.Threading
Imports MySql.Data.MySqlClient
Imports System.Data.SQLite
Imports System.Data.OleDb
Imports System.Runtime.InteropServices

Public Class frmExport
    ''' <summary>
    ''' Number of Artikel rows from the count query. It sets ProgressBar1's range for the first
    ''' stage and marks when that stage's final partial batch is flushed. It is also the only count
    ''' sent to the web service, in request.Info.
    ''' </summary>
    Dim ArtikelCount As Integer = 0
    ''' <summary>
    ''' Row count of ArtikelTree, used the same way for the tree stage; the article stage's
    ''' completion handler copies it into ProgressBar1's maximum before starting the tree read.
    ''' </summary>
    Dim ArtikelTreeCount As Integer = 0
    ''' <summary>
    ''' Row count of ArtikelTreeArtikel for the link stage. After the last stage, the three counts
    ''' together decide whether anything is zipped and uploaded: only when all are 0 does the form
    ''' report that no articles were found.
    ''' </summary>
    Dim ArtikelTreeArtikelCount As Integer = 0
    ''' <summary>
    ''' Receives the complete Langtexte table during the MySQL or Access article read; it is cleared
    ''' first so a repeated read does not append to earlier rows.
    ''' </summary>
    Dim dt_Langtexte As New DataTable
    ''' <summary>
    ''' Staging table shared between a reading method and its writer worker. The reader fills it
    ''' with up to 50000 rows, starts the worker and waits on IsBusy before clearing it, so the two
    ''' threads never use it at the same time. Its columns are rebuilt from each source reader's
    ''' schema.
    ''' </summary>
    Dim data As New DataTable
    ''' <summary>
    ''' Connection for the article stage. The writer worker receives it as an argument, so its
    ''' inserts go through the same connection and therefore into the transaction opened by the
    ''' reader.
    ''' </summary>
    Dim SQLconnect As New SQLiteConnection
    ''' <summary>
    ''' Separate connection for the tree stage, because the article stage's Using block disposes
    ''' SQLconnect when that stage ends.
    ''' </summary>
    Dim SQLconnectTree As New SQLiteConnection
    ''' <summary>
    ''' Link-stage connection, opened by ArtikelTreeArtikel_Do_SQLite and passed to
    ''' BackgroundWorker6's writer.
    ''' </summary>
    Dim SQLconnectTreeArtikel As New SQLiteConnection
    ''' <summary>
    ''' Set to True only after the Langtexte fill completes; a failed fill leaves it False and the
    ''' article export still continues.
    ''' </summary>
    Dim LangtextSuccess As Boolean = False
    ''' <summary>
    ''' Started by each stage and never reset, so the elapsed time shown in later stages and during
    ''' the upload keeps counting from the first start; it is stopped only in UploadToWCF.
    ''' </summary>
    Dim stopwatch = New Stopwatch

    ''' <summary>
    ''' Runs once per form load. When cEinst.Read_All returns False nothing starts: the form stays
    ''' open with idle progress bars and nothing is logged here.
    ''' </summary>
    Private Sub frmExport_Load(sender As Object, e As EventArgs) Handles MyBase.Load

        Try

            If modGlobals.cEinst.Read_All Then

                ' The mode depends only on the path pattern. For example, "C:\exp\material.db"
                ' matches "*mat*.db" and builds the SQLite export, "C:\exp\material.zip" only
                ' uploads, and anything else, such as "kunden.db", runs the customer export.
                If modGlobals.cEinst.ExpSQLiteDB Like "*mat*.db" Then 'local DB
                    doExpMat()
                ElseIf modGlobals.cEinst.ExpSQLiteDB Like "*.zip" Then 'Export via WS
                    ' Upload-only mode. Both bars show percentages, and the worker gets just a
                    ' file name, which UploadToWCF looks up in the folder of cEinst.ExpSQLiteDB.
                    ' In this branch the file sent is therefore material.zip in that folder, not
                    ' the configured zip name.
                    ProgressBar1.Visible = True
                    ProgressBar1.Minimum = 0
                    ProgressBar1.Maximum = 100
                    ProgressBar1.Style = ProgressBarStyle.Blocks
                    ProgressBar2.Visible = True
                    ProgressBar2.Minimum = 0
                    ProgressBar2.Maximum = 100
                    ProgressBar2.Style = ProgressBarStyle.Blocks

                    BackgroundWorker7_Upload.RunWorkerAsync("material.zip")

                Else


                    ' Customer mode uses the same worker as the material export. Its DoWork calls
                    ' modExpKunden.Exp because the path does not match "*mat*.db", and its
                    ' completion handler closes the form and exits the application. The 5 ms
                    ' interval is how often shared progress values are copied to the controls.
                    Timer1.Interval = 5
                    Timer1.Start()

                    Me.Text = "Export Kunden ..."

                    ProgressBar1.Visible = True
                    ProgressBar2.Visible = True


                    ProgressBar2.Style = ProgressBarStyle.Blocks
                    ProgressBar2.Minimum = 0
                    ProgressBar2.Maximum = 100

                    ProgressBar1.Style = ProgressBarStyle.Blocks
                    ProgressBar1.Minimum = 0
                    ProgressBar1.Maximum = 100

                    BackgroundWorker1_Exp.RunWorkerAsync()

                End If

            End If

        Catch ex As Exception
            ' Errors during startup are only logged; the form stays open without a running export.
            WriteErrorLog(ex.Message & " " & ex.StackTrace)
        End Try
    End Sub

    ''' <summary>
    ''' Prepares a fresh SQLite file on the UI thread and then starts the background export. The
    ''' order is fixed: write the version, remove any old file, read the counts, size the bars,
    ''' create the schema, start the worker. The schema statements use plain CREATE TABLE and fail
    ''' on a file that already holds these tables, so an old file must be deleted first; declining
    ''' the prompt closes the form instead of exporting into it.
    ''' </summary>
    Private Sub doExpMat()

        Try

            Label1.Text = ""
            Label2.Text = ""

            ' CheckWriteVersion sleeps one second on the calling thread, so the form does not
            ' respond for that time at startup.
            CheckWriteVersion()

            ' When cEinst.bOK is not True, nothing below runs and the form stays open with no
            ' worker started.
            If cEinst.bOK = True Then

                Dim fi_Local_DB_File As New IO.FileInfo(cEinst.ExpSQLiteDB)

                If fi_Local_DB_File.Exists = True Then
                    Dim result As DialogResult = MessageBox.Show("Es ist bereits eine Datei " & cEinst.ExpSQLiteDB & " vorhanden. Soll diese Datei gelöscht werden damit der Export fortfahren kann.", "Export Materialdaten", MessageBoxButtons.YesNo, MessageBoxIcon.Question)

                    If result = DialogResult.Yes Then

                        Try
                            ' Delete fails when another process holds the file open; the user is
                            ' told, and the form then closes without exporting.
                            fi_Local_DB_File.Delete()
                        Catch ex As Exception
                            WriteErrorLog(ex.Message & " " & ex.StackTrace)
                            MessageBox.Show("Die Datei " & cEinst.ExpSQLiteDB & " kann nicht gelöscht werden. Sie ist wahrscheinlich gerade in Benutzung.", "Export Materialdaten", MessageBoxButtons.OK, MessageBoxIcon.Information)
                            Me.Close()
                            Exit Sub
                        End Try

                    Else

                        Me.Close()
                        Exit Sub
                    End If

                End If

                ' The timer must be running before the worker starts, because it is the only code
                ' that moves worker progress onto the controls.
                Timer1.Interval = 5
                Timer1.Start()

                ' Counts must be read before the progress bars and the export start. ArtikelCount
                ' sets ProgressBar1.Maximum, and each count decides when the last partial batch of
                ' its stage is written; rows beyond it are written after the read loop. A failed
                ' count query is only logged and leaves the count at 0.
                Get_ArtikelCount_MySQL() 'Artikelanzahl ermitteln

                Get_ArtikelTreeCount_MySQL() 'ArtikelTreeCount ermitteln
                Get_ArtikelTreeArtikelCount_MySQL() 'ArtikelTreeArtikelCount ermitteln

                'Progressbars vorbereiten
                ProgressBar1.Visible = True
                ProgressBar1.Style = ProgressBarStyle.Blocks
                ProgressBar1.Minimum = 0
                ' If the count query failed, ArtikelCount is 0 and the bar has no range.
                ' Timer1_Tick then fails when it sets a value above that maximum and swallows the
                ' error, so the bar stops moving while the export goes on.
                ProgressBar1.Maximum = ArtikelCount
                ProBar1_Max = ArtikelCount
                ProgressBar2.Visible = True
                ProgressBar2.Style = ProgressBarStyle.Blocks
                ProgressBar2.Minimum = 0
                ' The second bar tracks one write batch. Batches are capped at 50000 rows, so the
                ' writer's counter never exceeds this fixed maximum.
                ProgressBar2.Maximum = 50000
                ProBar2_Max = 50000

                ' Opening a connection to a missing file creates it with System.Data.SQLite's
                ' defaults, so CreateDataBase yields an empty file. CreateTables and
                ' CreateVirtualTables then add the schema, each over its own short-lived
                ' connection.
                CreateDataBase(cEinst.ExpSQLiteDB)
                CreateTables(cEinst.ExpSQLiteDB)
                CreateVirtualTables(cEinst.ExpSQLiteDB)

                ' From here the export continues on BackgroundWorker1_Exp and its completion
                ' chain. doExpMat returns at once, which leaves the UI thread free for Timer1.
                BackgroundWorker1_Exp.RunWorkerAsync()

            End If

        Catch ex As Exception
            WriteErrorLog(ex.Message & " " & ex.StackTrace)
        End Try

    End Sub

#Region "Version in info.ini schreiben"

    ''' <summary>
    ''' Appends the executing assembly's version to the form title and stores it under key Version
    ''' in section info of info.ini, next to the entry assembly. A missing ini file is created
    ''' empty, and the creation stream is disposed at once so the file is not held open when
    ''' ConfigFile is given the path. The result of WriteValue is not acted on.
    ''' </summary>
    Private Sub CheckWriteVersion()

        Try

            Dim oAssemblyName = System.Reflection.Assembly.GetExecutingAssembly().GetName
            Dim Version As String = oAssemblyName.Version.ToString
            Me.Text = Me.Text & "   Ver.: " & Version

            If File.Exists(IO.Path.Combine(ApplicationPath(), "info.ini")) = False Then File.Create(IO.Path.Combine(ApplicationPath, "info.ini")).Dispose()
            ' One-second pause on the calling thread, which is the UI thread when called from
            ' doExpMat.
            System.Threading.Thread.Sleep(1000)

            Dim Conf As New ConfigFile(IO.Path.Combine(ApplicationPath, "info.ini"))

            If Conf.WriteValue("info", "Version", Version) = True Then
            End If

        Catch ex As Exception
            WriteErrorLog(ex.Message & " " & ex.StackTrace)
        End Try

    End Sub

#End Region

#Region "Artikelanzahl für Progress ermitteln"

    ''' <summary>
    ''' Counts Artikel rows with the same optional filter as the export query. COUNT(IdentNr) skips
    ''' NULL values while SELECT * returns every matching row, so the count matches the rows read
    ''' only when IdentNr is never NULL. cEinst.ExpFilter is inserted verbatim after WHERE: for
    ''' example, "Posart = 'M'" gives "SELECT COUNT(IdentNr) FROM Artikel WHERE Posart = 'M'".
    ''' </summary>
    Private Sub Get_ArtikelCount_MySQL()

        Try

            Dim MySql_Connect_String As String = "server=" & cEinst.Server & ";user=" & cEinst.User & ";pwd=" & cEinst.PW & ";database=" & cEinst.MySQL_DB_Material & ";port=" & cEinst.Port & ";"
            Dim conn As New MySql.Data.MySqlClient.MySqlConnection(MySql_Connect_String)
            Dim SQL_SelectArtikelCount As String = String.Empty

            If cEinst.ExpFilter = "" Then
                SQL_SelectArtikelCount = "SELECT COUNT(IdentNr) FROM Artikel"
            Else
                SQL_SelectArtikelCount = "SELECT COUNT(IdentNr) FROM Artikel WHERE " & cEinst.ExpFilter
            End If

            ProBar1_Text = "Ermittle Artikelanzahl ..."

            Using cmd As MySqlCommand = New MySqlCommand(SQL_SelectArtikelCount, conn)

                Try
                    conn.Open()
                    ' CInt narrows the scalar returned by COUNT. A value above Integer.MaxValue
                    ' throws, the error is logged below, and ArtikelCount keeps its previous
                    ' value.
                    ArtikelCount = CInt(cmd.ExecuteScalar())
                    conn.Close()

                Catch ex As Exception

                    If conn.State <> ConnectionState.Closed Then
                        conn.Close()
                    End If

                    WriteErrorLog(ex.Message & " " & ex.StackTrace)
                End Try

            End Using

        Catch ex As Exception
            WriteErrorLog(ex.Message & " " & ex.StackTrace)
        End Try

    End Sub

    ''' <summary>
    ''' Access version of Get_ArtikelCount_MySQL. It reads cEinst.ExpMatMDBPath through the ACE OLE
    ''' DB provider with the same filter rule, and the outer Using disposes the connection after the
    ''' query.
    ''' </summary>
    Private Sub Get_ArtikelCount_Access()

        Try

            Dim AccessFile As String = "Provider=Microsoft.ACE.OLEDB.12.0;Data Source=" & cEinst.ExpMatMDBPath
            Dim AccessConnection As New OleDbConnection(AccessFile)
            Dim SQL_SelectArtikelCount As String = String.Empty

            If cEinst.ExpFilter = "" Then
                SQL_SelectArtikelCount = "SELECT COUNT(IdentNr) FROM Artikel"
            Else
                SQL_SelectArtikelCount = "SELECT COUNT(IdentNr) FROM Artikel WHERE " & cEinst.ExpFilter
            End If

            ProBar1_Text = "Ermittle Artikelanzahl ..."

            Using AccessConnection
                Using cmd As OleDbCommand = New OleDbCommand(SQL_SelectArtikelCount, AccessConnection)

                    Try
                        AccessConnection.Open()
                        ArtikelCount = CInt(cmd.ExecuteScalar())
                        AccessConnection.Close()

                    Catch ex As Exception

                        If AccessConnection.State <> ConnectionState.Closed Then
                            AccessConnection.Close()
                        End If

                        WriteErrorLog(ex.Message & " " & ex.StackTrace)
                    End Try

                End Using

            End Using

        Catch ex As Exception
            WriteErrorLog(ex.Message & " " & ex.StackTrace)
        End Try

    End Sub

#End Region
    ''' <summary>
    ''' Counts all ArtikelTree rows without a filter, because the tree export reads the whole table.
    ''' COUNT(ID) skips NULL IDs, which would make the count smaller than the number of rows read.
    ''' </summary>
    Private Sub Get_ArtikelTreeCount_MySQL()

        Try

            Dim MySql_Connect_String As String = "server=" & cEinst.Server & ";user=" & cEinst.User & ";pwd=" & cEinst.PW & ";database=" & cEinst.MySQL_DB_Material & ";port=" & cEinst.Port & ";"
            Dim conn As New MySql.Data.MySqlClient.MySqlConnection(MySql_Connect_String)
            Dim SQL_SelectArtikelTreeCount As String = String.Empty

            SQL_SelectArtikelTreeCount = "SELECT COUNT(ID) FROM ArtikelTree"

            ProBar1_Text = "Ermittle ArtikelTree-Anzahl ..."

            Using cmd As MySqlCommand = New MySqlCommand(SQL_SelectArtikelTreeCount, conn)

                Try
                    conn.Open()
                    ArtikelTreeCount = CInt(cmd.ExecuteScalar())
                    conn.Close()

                Catch ex As Exception

                    If conn.State <> ConnectionState.Closed Then
                        conn.Close()
                    End If

                    WriteErrorLog(ex.Message & " " & ex.StackTrace)
                End Try

            End Using

        Catch ex As Exception
            WriteErrorLog(ex.Message & " " & ex.StackTrace)
        End Try

    End Sub

    ''' <summary>
    ''' Access version of Get_ArtikelTreeCount_MySQL, against cEinst.ExpMatMDBPath.
    ''' </summary>
    Private Sub Get_ArtikelTreeCount_Access()

        Try

            Dim AccessFile As String = "Provider=Microsoft.ACE.OLEDB.12.0;Data Source=" & cEinst.ExpMatMDBPath
            Dim AccessConnection As New OleDbConnection(AccessFile)
            Dim SQL_SelectArtikelTreeCount As String = String.Empty

            SQL_SelectArtikelTreeCount = "SELECT COUNT(ID) FROM ArtikelTree"

            ProBar1_Text = "Ermittle ArtikelTree-Anzahl ..."

            Using cmd As OleDbCommand = New OleDbCommand(SQL_SelectArtikelTreeCount, AccessConnection)

                Try
                    AccessConnection.Open()
                    ArtikelTreeCount = CInt(cmd.ExecuteScalar())
                    AccessConnection.Close()

                Catch ex As Exception

                    If AccessConnection.State <> ConnectionState.Closed Then
                        AccessConnection.Close()
                    End If

                    WriteErrorLog(ex.Message & " " & ex.StackTrace)
                End Try

            End Using

        Catch ex As Exception
            WriteErrorLog(ex.Message & " " & ex.StackTrace)
        End Try

    End Sub

    ''' <summary>
    ''' Counts ArtikelTreeArtikel rows by NodeID, unfiltered. The count sets the link stage's
    ''' progress range and marks its final partial batch.
    ''' </summary>
    Private Sub Get_ArtikelTreeArtikelCount_MySQL()

        Try

            Dim MySql_Connect_String As String = "server=" & cEinst.Server & ";user=" & cEinst.User & ";pwd=" & cEinst.PW & ";database=" & cEinst.MySQL_DB_Material & ";port=" & cEinst.Port & ";"
            Dim conn As New MySql.Data.MySqlClient.MySqlConnection(MySql_Connect_String)
            Dim SQL_SelectArtikelTreeArtikelCount As String = String.Empty

            SQL_SelectArtikelTreeArtikelCount = "SELECT COUNT(NodeID) FROM ArtikelTreeArtikel"

            ProBar1_Text = "Ermittle ArtikelTreeArtikel-Anzahl ..."

            Using cmd As MySqlCommand = New MySqlCommand(SQL_SelectArtikelTreeArtikelCount, conn)

                Try
                    conn.Open()
                    ArtikelTreeArtikelCount = CInt(cmd.ExecuteScalar())
                    conn.Close()

                Catch ex As Exception

                    If conn.State <> ConnectionState.Closed Then
                        conn.Close()
                    End If

                    WriteErrorLog(ex.Message & " " & ex.StackTrace)
                End Try

            End Using

        Catch ex As Exception
            WriteErrorLog(ex.Message & " " & ex.StackTrace)
        End Try

    End Sub

    ''' <summary>
    ''' Access version of Get_ArtikelTreeArtikelCount_MySQL, against cEinst.ExpMatMDBPath.
    ''' </summary>
    Private Sub Get_ArtikelTreeArtikelCount_Access()

        Try

            Dim AccessFile As String = "Provider=Microsoft.ACE.OLEDB.12.0;Data Source=" & cEinst.ExpMatMDBPath
            Dim AccessConnection As New OleDbConnection(AccessFile)
            Dim SQL_SelectArtikelTreeArtikelCount As String = String.Empty

            SQL_SelectArtikelTreeArtikelCount = "SELECT COUNT(NodeID) FROM ArtikelTreeArtikel"

            ProBar1_Text = "Ermittle ArtikelTreeArtikel-Anzahl ..."

            Using cmd As OleDbCommand = New OleDbCommand(SQL_SelectArtikelTreeArtikelCount, AccessConnection)

                Try
                    AccessConnection.Open()
                    ArtikelTreeArtikelCount = CInt(cmd.ExecuteScalar())
                    AccessConnection.Close()

                Catch ex As Exception

                    If AccessConnection.State <> ConnectionState.Closed Then
                        AccessConnection.Close()
                    End If

                    WriteErrorLog(ex.Message & " " & ex.StackTrace)
                End Try

            End Using

        Catch ex As Exception
            WriteErrorLog(ex.Message & " " & ex.StackTrace)
        End Try

    End Sub

    ''' <summary>
    ''' Reads the source for the article stage over one MySQL connection used twice. First the whole
    ''' Langtexte table is buffered into dt_Langtexte and the connection closed. Then the connection
    ''' is reopened for a streaming read of Artikel, which is handed to ExpArtikel_Do_SQLite. That
    ''' reader stays open for the whole SQLite write, which can take long.
    ''' </summary>
    Private Sub ExpArtikel_FromMySQL()

        Try

            'MySQL-Verbindung zu cEinst.MySQL_DB_Material
            Dim MySql_Connect_StringZ As String = "server=" & cEinst.Server & ";user=" & cEinst.User & ";pwd=" & cEinst.PW & ";database=" & cEinst.MySQL_DB_Material & ";port=" & cEinst.Port & ";"
            Dim connz As New MySql.Data.MySqlClient.MySqlConnection(MySql_Connect_StringZ)

            Using connz

                'Lesedaten für Langtexte
                Try

                    ProBar1_Text = "Lese Daten vom MySQL Server " & cEinst.Server & " ... "

                    'Verbindung zur MySQL-DB herstellen und Table anzapfen

                    ' DataReaderVar and SQL String - read
                    Dim qs_Langtexte_Select As String = ""

                    ' Clearing first keeps only this read's Langtexte rows.
                    dt_Langtexte.Clear()

                    qs_Langtexte_Select = "SELECT * FROM Langtexte"

                    Dim myReaderCommand_Langtexte As New MySql.Data.MySqlClient.MySqlCommand(qs_Langtexte_Select, connz)

                    Try
                        connz.Open()
                        Dim da_Langtexte As New MySqlDataAdapter(myReaderCommand_Langtexte)
                        da_Langtexte.Fill(dt_Langtexte)
                        ' clean up
                        da_Langtexte.Dispose()
                        connz.Close()
                        LangtextSuccess = True
                    Catch ex As Exception

                        If connz.State <> ConnectionState.Closed Then
                            connz.Close()
                        End If

                        WriteErrorLog(ex.Message & " " & ex.StackTrace)
                    Finally
                        ' clean up
                        myReaderCommand_Langtexte.Dispose()
                    End Try

                    Dim SQL_SelectArtikel As String = ""

                    If cEinst.ExpFilter = "" Then
                        SQL_SelectArtikel = "SELECT * FROM Artikel"
                    Else
                        ' Same filter text as in Get_ArtikelCount_MySQL. If the two differ,
                        ' ArtikelCount no longer marks the last row, and the final partial batch
                        ' is written only after the read loop.
                        SQL_SelectArtikel = "SELECT * FROM Artikel WHERE " & cEinst.ExpFilter
                    End If

                    ' Sets net_write_timeout and net_read_timeout to 99999 seconds for this
                    ' session. The server has to wait while the client writes to SQLite between
                    ' reads. Session values apply only to the open connection they were set on, so
                    ' the command runs right after Open and before the reader starts.
                    Dim cmdSet_Time_Out As New MySqlCommand("set net_write_timeout=99999; set net_read_timeout=99999", connz)

                    Using cmd As MySqlCommand = New MySqlCommand(SQL_SelectArtikel, connz)

                        Try
                            connz.Open()

                            cmdSet_Time_Out.ExecuteNonQuery()
                            cmdSet_Time_Out.Dispose()

                            Dim dr As MySqlDataReader = cmd.ExecuteReader()
                            ' ExpArtikel_Do_SQLite consumes this reader to the end, including
                            ' every SQLite write and the full-text fill, before it is disposed.
                            ExpArtikel_Do_SQLite(dr)
                            dr.Dispose()

                            connz.Close()
                            connz.Dispose()

                        Catch ex As Exception

                            If connz.State <> ConnectionState.Closed Then
                                connz.Close()
                            End If

                            WriteErrorLog(ex.Message & " " & ex.StackTrace)
                        End Try

                    End Using

                Catch ex As Exception
                    WriteErrorLog(ex.Message & " " & ex.StackTrace)
                End Try

            End Using

        Catch ex As Exception
            WriteErrorLog(ex.Message & " " & ex.StackTrace)
        End Try

    End Sub

    ''' <summary>
    ''' Access version of ExpArtikel_FromMySQL: the same two reads from cEinst.ExpMatMDBPath through
    ''' the OLE DB provider, without the MySQL timeout command.
    ''' </summary>
    Private Sub ExpArtikel_FromAccess()

        Try

            Dim AccessFile As String = "Provider=Microsoft.ACE.OLEDB.12.0;Data Source=" & cEinst.ExpMatMDBPath
            Dim AccessConnection As New OleDbConnection(AccessFile)

            Using AccessConnection

                'Lesedaten für Langtexte
                Try

                    ProBar1_Text = "Lese Daten der Access-DB " & cEinst.ExpMatMDBPath & " ... "

                    dt_Langtexte.Clear()

                    ' DataReaderVar and SQL String - read
                    Dim qs_Langtexte_Select As String = ""

                    qs_Langtexte_Select = "SELECT * FROM Langtexte"

                    Dim myReaderCommand_Langtexte As New OleDbCommand(qs_Langtexte_Select, AccessConnection)

                    Try
                        AccessConnection.Open()
                        Dim da_Langtexte As New OleDbDataAdapter(myReaderCommand_Langtexte)
                        da_Langtexte.Fill(dt_Langtexte)
                        ' clean up
                        da_Langtexte.Dispose()
                        AccessConnection.Close()
                        LangtextSuccess = True
                    Catch ex As Exception

                        If AccessConnection.State <> ConnectionState.Closed Then
                            AccessConnection.Close()
                        End If

                        WriteErrorLog(ex.Message & " " & ex.StackTrace)
                    Finally
                        ' clean up
                        myReaderCommand_Langtexte.Dispose()
                    End Try

                    Dim SQL_SelectArtikel As String = ""

                    If cEinst.ExpFilter = "" Then
                        SQL_SelectArtikel = "SELECT * FROM Artikel"
                    Else
                        SQL_SelectArtikel = "SELECT * FROM Artikel WHERE " & cEinst.ExpFilter
                    End If

                    Using cmd As OleDbCommand = New OleDbCommand(SQL_SelectArtikel, AccessConnection)

                        Try
                            AccessConnection.Open()
                            Dim dr As OleDbDataReader = cmd.ExecuteReader()

                            ' Either reader type works here, because ExpArtikel_Do_SQLite takes
                            ' Object and calls HasRows, GetSchemaTable, Read and the name indexer
                            ' late bound.
                            ExpArtikel_Do_SQLite(dr)

                            AccessConnection.Close()

                        Catch ex As Exception

                            If AccessConnection.State <> ConnectionState.Closed Then
                                AccessConnection.Close()
                            End If

                            WriteErrorLog(ex.Message & " " & ex.StackTrace)
                        End Try

                    End Using

                Catch ex As Exception
                    WriteErrorLog(ex.Message & " " & ex.StackTrace)
                End Try

            End Using

        Catch ex As Exception
            WriteErrorLog(ex.Message & " " & ex.StackTrace)
        End Try

    End Sub

    ''' <summary>
    ''' Copies the Artikel reader into the SQLite file. The columns of data come from the reader's
    ''' schema, rows are buffered in data, and full batches go to BackgroundWorker2, which calls
    ''' ExpArtikel_Do_SQLiteU with data and SQLconnect. One transaction covers every batch and the
    ''' later full-text fill, and it is committed only at the end; if an exception occurs here
    ''' first, the transaction is disposed uncommitted. A reader with no rows writes nothing and
    ''' leaves fts_artikel empty.
    ''' </summary>
    Private Sub ExpArtikel_Do_SQLite(dr As Object)

        Try

            If dr.HasRows = True Then

                Dim dt As System.Data.DataTable = dr.GetSchemaTable()

                For Each row As DataRow In dt.Rows
                    Dim columnName As String = row.Field(Of String)("ColumnName")
                    Dim columnType As Type = row.Field(Of Type)("DataType")
                    ' On this first stage data has no columns yet. The tree stages clear the
                    ' columns first, because this method leaves the Artikel columns in place.
                    data.Columns.Add(columnName, columnType)
                Next

                'SQLconnect
                SQLconnect.ConnectionString = "Data Source=" & cEinst.ExpSQLiteDB & ";"

                ' This Using disposes the SQLconnect field when the stage ends; the later stages
                ' use their own connection fields.
                Using SQLconnect
                    SQLconnect.Open()

                    ' Stopwatch.Start only resumes a stopped watch and never resets it.
                    stopwatch.Start()

                    Dim zeile As Integer = 0

                    Using mytransaction As SQLiteTransaction = SQLconnect.BeginTransaction

                        Dim insertCount As Integer = 0
                        data.Clear()

                        While dr.Read

                            ' Values are copied by column name, so data must hold exactly the
                            ' reader's columns. A DBNull is stored as it is, and the writer later
                            ' turns it into "" or 0.
                            Dim newRow As DataRow = data.Rows.Add()

                            For Each column As DataColumn In data.Columns
                                newRow(column.ColumnName) = dr(column.ColumnName)
                            Next

                            insertCount = insertCount + 1
                            ProBar1_Value = zeile
                            zeile = zeile + 1

                            Dim ts As TimeSpan = stopwatch.Elapsed
                            ' Elapsed time is shown as hours:minutes:seconds:milliseconds.
                            ' TotalHours is floored, so 26 hours show as 26, and milliseconds get
                            ' at least two digits: 1 h 2 min 3 s 45 ms gives 01:02:03:45.
                            ProBar1_Text = "Lese Artikel ... " & zeile & " / " & ArtikelCount & vbCrLf &
                                   "Verarbeitungsdauer: " & String.Format("{0:00}:{1:00}:{2:00}:{3:00}",
                                    Math.Floor(ts.TotalHours), ts.Minutes, ts.Seconds, ts.Milliseconds)

                            ' Full batch. The worker writes data on its own thread while this
                            ' thread sleeps in 50 ms steps until IsBusy is False, so data is never
                            ' cleared or refilled during a write. The writer uses the same
                            ' SQLconnect, so its inserts belong to this method's open transaction.
                            ' Resetting ProBar2 afterwards readies the second bar for the next
                            ' batch.
                            If insertCount >= 50000 Then

                                BackgroundWorker2.RunWorkerAsync()

                                While BackgroundWorker2.IsBusy
                                    Threading.Thread.Sleep(50)
                                End While

                                insertCount = 0
                                ProBar2_Text = ""
                                ProBar2_Value = 0

                                data.Clear()

                            End If

                            'Das ist die Stelle für den Resttransfer,
                            'wenn am Ende  < 50000
                            If zeile = ArtikelCount Then

                                ' Trace for ArtikelCount = 120000: batches are written at rows
                                ' 50000 and 100000, and at row 120000 insertCount is 20000, so
                                ' those rows are written here. With a count of 30000, the single
                                ' write happens at row 30000 through this zeile < 50000 branch.
                                ' With a count of 100000, the full-batch write has already reset
                                ' insertCount, so the worker runs on an empty table and writes
                                ' nothing.
                                If zeile < 50000 Then

                                    BackgroundWorker2.RunWorkerAsync()

                                    While BackgroundWorker2.IsBusy
                                        Threading.Thread.Sleep(50)
                                    End While

                                    insertCount = 0
                                    ProBar2_Text = ""
                                    ProBar2_Value = 0

                                    data.Clear()


                                Else

                                    ' Counts of 50000 or more reach this check; insertCount is 0
                                    ' when the full-batch branch above has just written, otherwise
                                    ' it holds the rest since the last full batch.
                                    If insertCount < 50000 Then

                                        BackgroundWorker2.RunWorkerAsync()

                                        While BackgroundWorker2.IsBusy
                                            Threading.Thread.Sleep(50)
                                        End While

                                        insertCount = 0
                                        ProBar2_Text = ""
                                        ProBar2_Value = 0

                                        data.Clear()

                                    End If

                                End If

                            End If

                        End While

                        ' Rows beyond the count are still in data and are written here.
                        If insertCount > 0 Then

                            ' For example, reading 10 rows against a count of 12 never hits the
                            ' equality check above, so insertCount is 10 for this write.
                            BackgroundWorker2.RunWorkerAsync()

                            While BackgroundWorker2.IsBusy
                                Threading.Thread.Sleep(50)
                            End While

                        End If

                        data.Dispose()

                        'Virtuelle Tabelle auffüllen
                        ProBar1_Text = "Fülle Virtuelle Tabelle fts_Artikel mit Daten ... "
                        Dim ftsCommand As SQLiteCommand = SQLconnect.CreateCommand()

                        Using ftsCommand
                            ' docid is set to artikel.id, the rowid alias of the content table
                            ' that fts_artikel was created over, so each full-text row points at
                            ' its article row. The fill runs after every batch, so all articles
                            ' exist, and inside the same transaction, so it is committed together
                            ' with them.
                            ftsCommand.CommandText =
                                "INSERT INTO fts_artikel (docid, Identnr, Kurztext, Langtext, EAN, LfKennz, ArtikelNr, Matchcode) " _
                                & "SELECT id, IdentNr, Kurztext, Langtext, EAN, LfKennz, ArtikelNr, Matchcode FROM artikel"

                            ftsCommand.ExecuteNonQuery()

                        End Using

                        ftsCommand.Dispose()

                        ' Articles and full-text rows are committed together; nothing from this
                        ' stage is visible in the file before this point.
                        mytransaction.Commit()

                    End Using

                    SQLconnect.Close()
                    SQLconnect.Dispose()

                End Using

            End If

        Catch ex As Exception
            WriteErrorLog(ex.Message & " " & ex.StackTrace)
        End Try

    End Sub

    ''' <summary>
    ''' Writes one batch to the artikel table with one parameterised INSERT per row, on the
    ''' connection passed in. NULL text becomes "", NULL or unparsable numbers become 0, Kurztext1
    ''' and Kurztext2 are joined with a line break, Langtext goes through plaintext, and the source
    ''' column VK2 fills VK. A failing row is logged and skipped, and the loop goes on with the next
    ''' row.
    ''' </summary>
    Private Sub ExpArtikel_Do_SQLiteU(dt As System.Data.DataTable, SQLConnect As SQLiteConnection)

        Try

            Dim writeCount As Integer = 0
            Dim mywatch As Stopwatch = New Stopwatch()
            mywatch.Start()

            For Each drow As DataRow In dt.Rows

                Try

                    Dim str_IdentNr As String = ""
                    ' The source must have every column named in this block. If one is missing,
                    ' every row throws, so the whole batch is logged row by row and no row is
                    ' inserted.
                    If Not IsDBNull(drow("IdentNr")) Then str_IdentNr = drow("IdentNr").ToString()

                    Dim str_LfKennz As String = ""
                    If Not IsDBNull(drow("LfKennz")) Then str_LfKennz = drow("LfKennz").ToString()

                    Dim str_ArtikelNr As String = ""
                    If Not IsDBNull(drow("ArtikelNr")) Then str_ArtikelNr = drow("ArtikelNr").ToString()

                    ' Matchcode is the only field converted by c_str rather than through an
                    ' explicit DBNull check.
                    Dim str_Matchcode As String = c_str(drow("Matchcode"))

                    Dim str_Posart As String = ""
                    If Not IsDBNull(drow("Posart")) Then str_Posart = drow("Posart").ToString()

                    Dim str_Kurztext As String = ""

                    If Not IsDBNull(drow("Kurztext1")) Then str_Kurztext = drow("Kurztext1").ToString()
                    ' For example, Kurztext1 "Rohr" and Kurztext2 "DN 50" give "Rohr" & vbCrLf &
                    ' "DN 50". When Kurztext1 is NULL, the result starts with the line break.
                    If Not IsDBNull(drow("Kurztext2")) Then str_Kurztext = str_Kurztext & vbCrLf & drow("Kurztext2").ToString()

                    Dim str_Langtext As String = ""

                    If Not IsDBNull(drow("Langtext")) Then
                        str_Langtext = plaintext(drow("Langtext").ToString)
                    End If


                    Dim str_ME As String = ""
                    If Not IsDBNull(drow("ME")) Then str_ME = drow("ME").ToString()

                    Dim str_EAN As String = ""
                    If Not IsDBNull(drow("EAN")) Then str_EAN = drow("EAN").ToString()

                    Dim dbl_VPE As Double = 0.0#
                    ' CStr and Double.TryParse both use the current culture, so a numeric source
                    ' value converts back to the same number. When the text cannot be parsed,
                    ' TryParse leaves 0.
                    If Not IsDBNull(drow("VPE")) Then Double.TryParse(CStr(drow("VPE")), dbl_VPE)

                    Dim dbl_EK As Double = 0.0#
                    If Not IsDBNull(drow("EK")) Then Double.TryParse(CStr(drow("EK")), dbl_EK)

                    Dim dbl_Aufschlag As Double = 0.0#
                    If Not IsDBNull(drow("Aufschlag")) Then Double.TryParse(CStr(drow("Aufschlag")), dbl_Aufschlag)

                    Dim dbl_VK As Double = 0.0#
                    ' The SQLite VK column is filled from the source's VK2, not from a column
                    ' named VK.
                    If Not IsDBNull(drow("VK2")) Then Double.TryParse(CStr(drow("VK2")), dbl_VK)

                    Dim int_FormelID As Integer = 0
                    If Not IsDBNull(drow("FormelID")) Then Integer.TryParse(CStr(drow("FormelID")), int_FormelID)

                    Dim command As SQLiteCommand = SQLConnect.CreateCommand
                    command.CommandText = "INSERT INTO artikel (IdentNr, LfKennz, ArtikelNr, Matchcode, Posart, Kurztext, Langtext, " &
                    "VPE, ME, EAN, EK, Aufschlag, VK, FormelID) VALUES (@IdentNr, @LfKennz, @ArtikelNr, @Matchcode, @Posart, " &
                    "@Kurztext, @Langtext, @VPE, @ME, @EAN, @EK, @Aufschlag, @VK, @FormelID)"

                    command.Parameters.AddWithValue("@IdentNr", str_IdentNr)
                    command.Parameters.AddWithValue("@LfKennz", str_LfKennz)
                    command.Parameters.AddWithValue("@ArtikelNr", str_ArtikelNr)
                    command.Parameters.AddWithValue("@Matchcode", str_Matchcode)
                    command.Parameters.AddWithValue("@Posart", str_Posart)
                    command.Parameters.AddWithValue("@Kurztext", str_Kurztext)
                    command.Parameters.AddWithValue("@Langtext", str_Langtext)
                    command.Parameters.AddWithValue("@VPE", dbl_VPE)
                    command.Parameters.AddWithValue("@ME", str_ME)
                    command.Parameters.AddWithValue("@EAN", str_EAN)
                    command.Parameters.AddWithValue("@EK", dbl_EK)
                    command.Parameters.AddWithValue("@Aufschlag", dbl_Aufschlag)
                    command.Parameters.AddWithValue("@VK", dbl_VK)
                    command.Parameters.AddWithValue("@FormelID", int_FormelID)

                    ' writeCount rises before the insert, so a row that then fails still counts in
                    ' the progress text. The artikel.IdentNr column is UNIQUE, so a second row
                    ' with the same IdentNr fails at ExecuteNonQuery and is logged.
                    writeCount = writeCount + 1
                    ProBar2_Value = writeCount
                    command.ExecuteNonQuery()

                    Dim ts As TimeSpan = mywatch.Elapsed
                    ProBar2_Text = "Schreibe Artikel in die SQLite-DB ... " & writeCount & " / " & dt.Rows.Count & vbCrLf &
                       "Verarbeitungsdauer: " & String.Format("{0:00}:{1:00}:{2:00}:{3:00}",
                        Math.Floor(ts.TotalHours), ts.Minutes, ts.Seconds, ts.Milliseconds)

                    command.Dispose()

                Catch ex As Exception
                    WriteErrorLog(ex.Message & " " & ex.StackTrace)
                End Try

            Next


        Catch ex As Exception
            WriteErrorLog(ex.Message & " " & ex.StackTrace)
        End Try

    End Sub

    ''' <summary>
    ''' Opens and closes a connection, so that System.Data.SQLite creates the file when it does not
    ''' exist; an existing file is left as it is.
    ''' </summary>
    Private Sub CreateDataBase(File As String)
        Try

            Dim SQLconnect As New SQLiteConnection()
            SQLconnect.ConnectionString = "Data Source=" & File & ";"
            SQLconnect.Open()
            SQLconnect.Close()
        Catch ex As Exception
            WriteErrorLog(ex.Message & " " & ex.StackTrace)
        End Try
    End Sub

    ''' <summary>
    ''' Builds the three export tables and their indexes, one statement per command. artikel has its
    ''' own AUTOINCREMENT ID and a UNIQUE IdentNr. artikeltree uses ID as a plain INTEGER PRIMARY
    ''' KEY, so source IDs and the ParentID links to them are stored unchanged. artikeltreeartikel
    ''' gets its own ID. On a file that already has these tables, the first CREATE fails, the rest
    ''' are skipped, and only a log entry remains.
    ''' </summary>
    Private Sub CreateTables(File As String)
        Try

            Dim SQLconnect As New SQLiteConnection()
            Dim SQLcommand As SQLiteCommand
            SQLconnect.ConnectionString = "Data Source=" & File & ";"
            SQLconnect.Open()

            SQLcommand = SQLconnect.CreateCommand
            SQLcommand.CommandText = "CREATE TABLE artikel(ID INTEGER PRIMARY KEY AUTOINCREMENT, IdentNr TEXT UNIQUE , " &
                "LfKennz TEXT, ArtikelNr TEXT, Matchcode TEXT, Posart TEXT, Kurztext TEXT, Langtext TEXT, VPE DOUBLE, ME Text, " &
                "EAN TEXT, EK DOUBLE, Aufschlag DOUBLE, VK DOUBLE, FormelID INTEGER);"

            SQLcommand.ExecuteNonQuery()
            SQLcommand.Dispose()

            SQLcommand = SQLconnect.CreateCommand
            SQLcommand.CommandText = "CREATE TABLE artikeltree(ID INTEGER PRIMARY KEY, ParentID INTEGER, Text TEXT);"
            SQLcommand.ExecuteNonQuery()
            SQLcommand.Dispose()

            SQLcommand = SQLconnect.CreateCommand
            SQLcommand.CommandText = "CREATE INDEX ParentID ON artikeltree (ParentID);"
            SQLcommand.ExecuteNonQuery()
            SQLcommand.Dispose()

            SQLcommand = SQLconnect.CreateCommand
            SQLcommand.CommandText = "CREATE INDEX Text ON artikeltree (Text);"
            SQLcommand.ExecuteNonQuery()
            SQLcommand.Dispose()

            SQLcommand = SQLconnect.CreateCommand
            SQLcommand.CommandText = "CREATE TABLE artikeltreeartikel(ID INTEGER PRIMARY KEY AUTOINCREMENT, ArtikelTreeID INTEGER, IdentNr TEXT);"
            SQLcommand.ExecuteNonQuery()
            SQLcommand.Dispose()

            SQLcommand = SQLconnect.CreateCommand
            SQLcommand.CommandText = "CREATE INDEX ArtikelTreeID ON artikeltreeartikel (ArtikelTreeID);"
            SQLcommand.ExecuteNonQuery()
            SQLcommand.Dispose()

            SQLcommand = SQLconnect.CreateCommand
            SQLcommand.CommandText = "CREATE INDEX IdentNr ON artikeltreeartikel (IdentNr);"
            SQLcommand.ExecuteNonQuery()
            SQLcommand.Dispose()

            SQLconnect.Close()
        Catch ex As Exception
            WriteErrorLog(ex.Message & " " & ex.StackTrace)
        End Try
    End Sub

    ''' <summary>
    ''' Creates fts_artikel as an FTS4 table with external content from artikel: it holds the search
    ''' index for the seven listed columns, while the texts stay in artikel. ExpArtikel_Do_SQLite
    ''' fills the index once every article is written.
    ''' </summary>
    Private Sub CreateVirtualTables(File As String)
        Try

            Dim SQLconnect As New SQLiteConnection()
            Dim SQLcommand As SQLiteCommand
            SQLconnect.ConnectionString = "Data Source=" & File & ";"
            SQLconnect.Open()

            SQLcommand = SQLconnect.CreateCommand
            SQLcommand.CommandText = "CREATE VIRTUAL TABLE fts_artikel USING fts4 (content='artikel', " &
                "IdentNr, Kurztext, Langtext, EAN, LfKennz, ArtikelNr, Matchcode) ;"
            SQLcommand.ExecuteNonQuery()
            SQLcommand.Dispose()

            SQLconnect.Close()
        Catch ex As Exception
            WriteErrorLog(ex.Message & " " & ex.StackTrace)
        End Try
    End Sub

    ''' <summary>
    ''' Folder of the entry assembly, where info.ini is kept.
    ''' </summary>
    Private Function ApplicationPath() As String
        Return Path.GetDirectoryName(System.Reflection.Assembly.GetEntryAssembly().Location)
    End Function

    ''' <summary>
    ''' Returns, as text, the value of Field in the first row of "SELECT Field FROM Table WHERE
    ''' Filter" on cEinst.MySQL_DB_Material. No rows, a NULL value or any error gives "". The
    ''' arguments go into the statement as written, and Field must match the result column name,
    ''' because the row is indexed by it.
    ''' </summary>
    Public Function GetValueFromTable(Table As String, Field As String, Filter As String, MySQL_DB As String) As String

        Try

            Dim MySql_Connect_String As String = "server=" & cEinst.Server & ";user=" & cEinst.User & ";pwd=" & cEinst.PW & ";database=" & cEinst.MySQL_DB_Material & ";port=" & cEinst.Port & ";"
            Dim conn As New MySql.Data.MySqlClient.MySqlConnection(MySql_Connect_String)
            Dim dt As New DataTable
            Dim SQL_Select As String = "SELECT " & Field & " FROM " & Table & " WHERE " & Filter

            Using conn

                Using cmd As MySqlCommand = New MySqlCommand(SQL_Select, conn)

                    Try
                        conn.Open()
                        Dim da As New MySqlDataAdapter(cmd)
                        da.Fill(dt)
                        ' clean up
                        da.Dispose()
                        conn.Close()
                    Catch ex As Exception
                        WriteErrorLog(ex.Message & " " & ex.StackTrace)
                        Return ""
                    End Try

                End Using

            End Using

            ' The loop returns on its first row, so only the first row's value is used.
            If dt.Rows.Count > 0 Then

                For Each drow As DataRow In dt.Rows

                    If Not IsDBNull(drow(Field)) Then

                        Return drow(Field).ToString

                    Else
                        Return ""
                    End If

                Next

            Else
                Return ""
            End If

        Catch ex As Exception
            WriteErrorLog(ex.Message & " " & ex.StackTrace)
            Return ""
        End Try

    End Function

    ''' <summary>
    ''' Runs on the UI thread every Timer1.Interval milliseconds and copies the shared ProBar values
    ''' into the labels and bars; the export methods on the workers write only these variables.
    ''' Maximum is set before Value, because a Value above Maximum throws. Any exception is
    ''' swallowed and skips the rest of that tick, and the next tick tries again.
    ''' </summary>
    Private Sub Timer1_Tick(sender As Object, e As EventArgs) Handles Timer1.Tick

        'Timer as an update station

        Label1.Text = ProBar1_Text

        Try
            If ProgressBar1.Maximum <> ProBar1_Max Then
                ProgressBar1.Maximum = ProBar1_Max
            End If

            If Label1.Text <> ProBar1_Text Then
                Label1.Text = ProBar1_Text
            End If

            If ProgressBar1.Maximum <> ProBar1_Max Then
                ProgressBar1.Maximum = ProBar1_Max
            End If

            If ProgressBar1.Value <> ProBar1_Value Then
                ProgressBar1.Value = ProBar1_Value
            End If

            If Label2.Text <> ProBar2_Text Then
                Label2.Text = ProBar2_Text
            End If

            If ProgressBar2.Maximum <> ProBar2_Max Then
                ProgressBar2.Maximum = ProBar2_Max
            End If

            If ProgressBar2.Value <> ProBar2_Value Then
                ProgressBar2.Value = ProBar2_Value
            End If

        Catch ex As Exception
        End Try

    End Sub

#Region "WCF Interface"

    ''' <summary>
    ''' Formats a byte count with two decimals in the largest binary unit it reaches: 1536 gives
    ''' "1.50 KB", 5368709120 gives "5.00 GB", and 512 gives "512.00 Bytes". FormatNumber uses the
    ''' current culture, so a German system prints "1,50 KB".
    ''' </summary>
    Public Function FormatBytes(ByVal BytesCaller As ULong) As String
        Try

            Dim bytes As Double

            Select Case BytesCaller
                Case Is >= 1099511627776
                    bytes = BytesCaller / 1099511627776 'TB (Byte/TB)
                    FormatBytes = FormatNumber(bytes, 2) & " TB"
                Case 1073741824 To 1099511627775
                    bytes = BytesCaller / 1073741824 'GB (Byte/GB)
                    FormatBytes = FormatNumber(bytes, 2) & " GB"
                Case 1048576 To 1073741823
                    bytes = BytesCaller / 1048576 'MB (Byte/MB)
                    FormatBytes = FormatNumber(bytes, 2) & " MB"
                Case 1024 To 1048575
                    bytes = BytesCaller / 1024 'KB (Byte/KB)
                    FormatBytes = FormatNumber(bytes, 2) & " KB"
                Case 0 To 1023
                    bytes = BytesCaller 'Bytes
                    FormatBytes = FormatNumber(bytes, 2) & " Bytes"
                Case Else
                    FormatBytes = ""
            End Select
        Catch ex As Exception
            Return ""
        End Try

    End Function

    ''' <summary>
    ''' Turns upload progress into a percentage for ProgressBar1: 524288 of 2097152 bytes gives 25.
    ''' A zero Length is skipped, so there is no division by zero. Only the shared ProBar1 values
    ''' are written; Timer1_Tick moves them to the controls.
    ''' </summary>
    Private Sub uploadStreamWithProgress_ProgressChanged(ByVal sender As Object, ByVal e As StreamWithProgress.ProgressChangedEventArgs)
        'ProgressBar1

        If e.Length <> 0 Then
            ProBar1_Value = CInt((e.BytesRead * 100) / e.Length)
            Dim ts As TimeSpan = stopwatch.Elapsed
            ProBar1_Text = "Versende Daten zum Webservice " & vbCrLf & FormatBytes(e.BytesRead) & " / " & FormatBytes(e.Length) & vbCrLf &
              "Verarbeitungsdauer: " & String.Format("{0:00}:{1:00}:{2:00}:{3:00}",
                Math.Floor(ts.TotalHours), ts.Minutes, ts.Seconds, ts.Milliseconds)
        End If

    End Sub

#End Region

#Region "ArtikelTree und ArtikelTreeArtikel exportieren"
    '#################################################################################################
    Public Sub ReadArtikelTree_MySQL()

        ' Streams the whole ArtikelTree table from MySQL into ArtikelTree_Do_SQLite over one
        ' connection. It raises the same session timeouts as the article read, because the reader
        ' stays open while batches are written to SQLite. It runs on BackgroundWorker3 after the
        ' article stage has finished.
        Try

            'MySQL-Verbindung zu cEinst.MySQL_DB_Material
            Dim MySql_Connect_StringZ As String = "server=" & cEinst.Server & ";user=" & cEinst.User & ";pwd=" & cEinst.PW & ";database=" & cEinst.MySQL_DB_Material & ";port=" & cEinst.Port & ";"
            Dim connz As New MySql.Data.MySqlClient.MySqlConnection(MySql_Connect_StringZ)

            Using connz

                ProBar1_Text = "Lese Daten vom MySQL Server " & cEinst.Server & " ... "

                'Verbindung zur MySQL-DB herstellen und Table anzapfen
                ' DataReaderVar and SQL String - read
                Dim qs_ArtikelTree_Select As String = ""

                qs_ArtikelTree_Select = "SELECT * FROM ArtikelTree"

                Dim cmdSet_Time_Out As New MySqlCommand("set net_write_timeout=99999; set net_read_timeout=99999", connz)

                Using cmd As MySqlCommand = New MySqlCommand(qs_ArtikelTree_Select, connz)

                    Try
                        connz.Open()

                        cmdSet_Time_Out.ExecuteNonQuery()
                        cmdSet_Time_Out.Dispose()

                        Dim dr As MySqlDataReader = cmd.ExecuteReader()
                        ' ArtikelTree_Do_SQLite consumes the reader completely before it is
                        ' disposed.
                        ArtikelTree_Do_SQLite(dr)
                        dr.Dispose()

                        connz.Close()
                        connz.Dispose()

                    Catch ex As Exception

                        If connz.State <> ConnectionState.Closed Then
                            connz.Close()
                        End If

                        WriteErrorLog(ex.Message & " " & ex.StackTrace)
                    End Try

                End Using

            End Using

        Catch ex As Exception
            WriteErrorLog(ex.Message & " " & ex.StackTrace)
        End Try

    End Sub

    ''' <summary>
    ''' Access version of ReadArtikelTree_MySQL, reading ArtikelTree from cEinst.ExpMatMDBPath
    ''' without the timeout command.
    ''' </summary>
    Public Sub ReadArtikelTree_Access()

        Try

            Dim AccessFile As String = "Provider=Microsoft.ACE.OLEDB.12.0;Data Source=" & cEinst.ExpMatMDBPath
            Dim AccessConnection As New OleDbConnection(AccessFile)

            Using AccessConnection

                ProBar1_Text = "Lese Daten der Access-DB " & cEinst.ExpMatMDBPath & " ... "

                ' DataReaderVar and SQL String - read
                Dim qs_ArtikelTree_Select As String = ""

                qs_ArtikelTree_Select = "SELECT * FROM ArtikelTree"

                Using cmd As OleDbCommand = New OleDbCommand(qs_ArtikelTree_Select, AccessConnection)

                    Try
                        AccessConnection.Open()

                        Dim dr As OleDbDataReader = cmd.ExecuteReader()
                        ' Same late-bound hand-off as with the MySQL reader.
                        ArtikelTree_Do_SQLite(dr)
                        dr.Dispose()

                        AccessConnection.Close()
                        AccessConnection.Dispose()

                    Catch ex As Exception

                        If AccessConnection.State <> ConnectionState.Closed Then
                            AccessConnection.Close()
                        End If

                        WriteErrorLog(ex.Message & " " & ex.StackTrace)
                    End Try

                End Using

            End Using

        Catch ex As Exception
            WriteErrorLog(ex.Message & " " & ex.StackTrace)
        End Try

    End Sub

    ''' <summary>
    ''' Tree version of ExpArtikel_Do_SQLite: the same batching around ArtikelTreeCount, with
    ''' BackgroundWorker4 writing through SQLconnectTree inside one transaction, and no full-text
    ''' step. Here zeile is raised before ProBar1_Value is set, so the bar reaches ArtikelTreeCount
    ''' exactly.
    ''' </summary>
    Public Sub ArtikelTree_Do_SQLite(dr As Object)

        Try

            If dr.HasRows = True Then

                ' data still holds the Artikel columns from the previous stage. Both columns and
                ' rows are cleared before the tree schema is added, because adding a column name
                ' that already exists throws.
                data.Columns.Clear()
                data.Clear()

                Dim dt As System.Data.DataTable = dr.GetSchemaTable()

                For Each row As DataRow In dt.Rows
                    Dim columnName As String = row.Field(Of String)("ColumnName")
                    Dim columnType As Type = row.Field(Of Type)("DataType")
                    data.Columns.Add(columnName, columnType)
                Next

                'SQLconnectTree
                SQLconnectTree.ConnectionString = "Data Source=" & cEinst.ExpSQLiteDB & ";"

                Using SQLconnectTree
                    SQLconnectTree.Open()

                    ' The stopwatch continues from the article stage, so the time shown here is
                    ' cumulative.
                    stopwatch.Start()

                    Dim zeile As Integer = 0

                    Using mytransaction As SQLiteTransaction = SQLconnectTree.BeginTransaction

                        Dim insertCount As Integer = 0
                        data.Clear()

                        While dr.Read

                            Dim newRow As DataRow = data.Rows.Add()

                            For Each column As DataColumn In data.Columns
                                newRow(column.ColumnName) = dr(column.ColumnName)
                            Next

                            insertCount = insertCount + 1
                            zeile = zeile + 1
                            ProBar1_Value = zeile

                            Dim ts As TimeSpan = stopwatch.Elapsed
                            ProBar1_Text = "Lese ArtikelTree ... " & zeile & " / " & ArtikelTreeCount & vbCrLf &
                                       "Verarbeitungsdauer: " & String.Format("{0:00}:{1:00}:{2:00}:{3:00}",
                                        Math.Floor(ts.TotalHours), ts.Minutes, ts.Seconds, ts.Milliseconds)

                            ' Same 50000-row hand-off as in the article stage: BackgroundWorker4
                            ' writes, this thread polls IsBusy every 50 ms, then data is cleared.
                            If insertCount >= 50000 Then

                                BackgroundWorker4.RunWorkerAsync()

                                While BackgroundWorker4.IsBusy
                                    Threading.Thread.Sleep(50)
                                End While

                                insertCount = 0
                                ProBar2_Text = ""
                                ProBar2_Value = 0

                                data.Clear()

                            End If

                            'Das ist die Stelle für den Resttransfer,
                            'wenn am Ende  < 50000
                            If zeile = ArtikelTreeCount Then

                                ' Final partial batch: the article stage's trace applies, with
                                ' ArtikelTreeCount in place of ArtikelCount.
                                If zeile < 50000 Then

                                    BackgroundWorker4.RunWorkerAsync()

                                    While BackgroundWorker4.IsBusy
                                        Threading.Thread.Sleep(50)
                                    End While

                                    insertCount = 0
                                    ProBar2_Text = ""
                                    ProBar2_Value = 0

                                    data.Clear()


                                Else

                                    If insertCount < 50000 Then

                                        BackgroundWorker4.RunWorkerAsync()

                                        While BackgroundWorker4.IsBusy
                                            Threading.Thread.Sleep(50)
                                        End While

                                        insertCount = 0
                                        ProBar2_Text = ""
                                        ProBar2_Value = 0

                                        data.Clear()

                                    End If

                                End If

                            End If

                        End While

                        ' Rows beyond the count are still in data and are written here.
                        If insertCount > 0 Then

                            BackgroundWorker4.RunWorkerAsync()

                            While BackgroundWorker4.IsBusy
                                Threading.Thread.Sleep(50)
                            End While

                        End If

                        data.Dispose()

                        ' All tree rows are committed together; an exception before this line
                        ' leaves the transaction uncommitted when the Using ends.
                        mytransaction.Commit()

                    End Using

                    SQLconnectTree.Close()
                    SQLconnectTree.Dispose()

                End Using

            End If

        Catch ex As Exception
            WriteErrorLog(ex.Message & " " & ex.StackTrace)
        End Try

    End Sub

    ''' <summary>
    ''' Inserts one batch into artikeltree, keeping the source ID so that ParentID values still
    ''' point at the right nodes. A NULL or non-numeric ID or ParentID becomes 0, and a NULL Text
    ''' becomes "". A repeated ID, including a second ID turned into 0, violates the primary key;
    ''' that row is logged and skipped.
    ''' </summary>
    Private Sub ArtikelTree_Do_SQLiteU(dt As System.Data.DataTable, SQLConnect As SQLiteConnection)

        Try

            Dim writeCount As Integer = 0
            Dim mywatch As Stopwatch = New Stopwatch()
            mywatch.Start()

            For Each drow As DataRow In dt.Rows

                Try

                    Dim int_ID As Integer = 0
                    If Not IsDBNull(drow("ID")) Then Integer.TryParse(drow("ID").ToString, int_ID)

                    Dim int_ParentID As Integer = 0
                    If Not IsDBNull(drow("ParentID")) Then Integer.TryParse(drow("ParentID").ToString, int_ParentID)

                    Dim str_Text As String = ""
                    If Not IsDBNull(drow("Text")) Then str_Text = drow("Text").ToString

                    Dim command As SQLiteCommand = SQLConnect.CreateCommand
                    command.CommandText = "INSERT INTO artikeltree (ID, ParentID, Text) VALUES (@ID, @ParentID, @Text)"
                    command.Parameters.AddWithValue("@ID", int_ID)
                    command.Parameters.AddWithValue("@ParentID", int_ParentID)
                    command.Parameters.AddWithValue("@Text", str_Text)

                    writeCount = writeCount + 1
                    ProBar2_Value = writeCount
                    command.ExecuteNonQuery()

                    Dim ts As TimeSpan = mywatch.Elapsed
                    ProBar2_Text = "Schreibe Artikeltree in die SQLite-DB ... " & writeCount & " / " & dt.Rows.Count & vbCrLf &
                       "Verarbeitungsdauer: " & String.Format("{0:00}:{1:00}:{2:00}:{3:00}",
                        Math.Floor(ts.TotalHours), ts.Minutes, ts.Seconds, ts.Milliseconds)

                    command.Dispose()

                Catch ex As Exception
                    WriteErrorLog(ex.Message & " " & ex.StackTrace)
                End Try

            Next


        Catch ex As Exception
            WriteErrorLog(ex.Message & " " & ex.StackTrace)
        End Try

    End Sub

    ''' <summary>
    ''' Streams the whole ArtikelTreeArtikel table from MySQL into ArtikelTreeArtikel_Do_SQLite. It
    ''' runs on BackgroundWorker5 after the tree stage and raises the session timeouts for the
    ''' long-open reader, like the other MySQL reads.
    ''' </summary>
    Public Sub ReadArtikelTreeArtikel_MySQL()

        Try

            'MySQL-Verbindung zu cEinst.MySQL_DB_Material
            Dim MySql_Connect_StringZ As String = "server=" & cEinst.Server & ";user=" & cEinst.User & ";pwd=" & cEinst.PW & ";database=" & cEinst.MySQL_DB_Material & ";port=" & cEinst.Port & ";"
            Dim connz As New MySql.Data.MySqlClient.MySqlConnection(MySql_Connect_StringZ)

            Using connz

                ProBar1_Text = "Lese Daten vom MySQL Server " & cEinst.Server & " ... "

                'Verbindung zur MySQL-DB herstellen und Table anzapfen
                ' DataReaderVar and SQL String - read
                Dim qs_ArtikelTreeArtikel_Select As String = ""

                qs_ArtikelTreeArtikel_Select = "SELECT * FROM ArtikelTreeArtikel"

                Dim cmdSet_Time_Out As New MySqlCommand("set net_write_timeout=99999; set net_read_timeout=99999", connz)

                Using cmd As MySqlCommand = New MySqlCommand(qs_ArtikelTreeArtikel_Select, connz)

                    Try
                        connz.Open()

                        cmdSet_Time_Out.ExecuteNonQuery()
                        cmdSet_Time_Out.Dispose()

                        Dim dr As MySqlDataReader = cmd.ExecuteReader()
                        ArtikelTreeArtikel_Do_SQLite(dr)
                        dr.Dispose()

                        connz.Close()
                        connz.Dispose()

                    Catch ex As Exception

                        If connz.State <> ConnectionState.Closed Then
                            connz.Close()
                        End If

                        WriteErrorLog(ex.Message & " " & ex.StackTrace)
                    End Try

                End Using

            End Using

        Catch ex As Exception
            WriteErrorLog(ex.Message & " " & ex.StackTrace)
        End Try

    End Sub

    ''' <summary>
    ''' Access version of ReadArtikelTreeArtikel_MySQL, reading from cEinst.ExpMatMDBPath.
    ''' </summary>
    Public Sub ReadArtikelTreeArtikel_Access()

        Try

            Dim AccessFile As String = "Provider=Microsoft.ACE.OLEDB.12.0;Data Source=" & cEinst.ExpMatMDBPath
            Dim AccessConnection As New OleDbConnection(AccessFile)

            Using AccessConnection

                ProBar1_Text = "Lese Daten der Access-DB " & cEinst.ExpMatMDBPath & " ... "

                ' DataReaderVar and SQL String - read
                Dim qs_ArtikelTreeArtikel_Select As String = ""

                qs_ArtikelTreeArtikel_Select = "SELECT * FROM ArtikelTreeArtikel"

                Using cmd As OleDbCommand = New OleDbCommand(qs_ArtikelTreeArtikel_Select, AccessConnection)

                    Try
                        AccessConnection.Open()

                        Dim dr As OleDbDataReader = cmd.ExecuteReader()
                        ArtikelTreeArtikel_Do_SQLite(dr)
                        dr.Dispose()

                        AccessConnection.Close()
                        AccessConnection.Dispose()

                    Catch ex As Exception

                        If AccessConnection.State <> ConnectionState.Closed Then
                            AccessConnection.Close()
                        End If

                        WriteErrorLog(ex.Message & " " & ex.StackTrace)
                    End Try

                End Using

            End Using

        Catch ex As Exception
            WriteErrorLog(ex.Message & " " & ex.StackTrace)
        End Try

    End Sub

    ''' <summary>
    ''' Link-stage version of ArtikelTree_Do_SQLite: batching around ArtikelTreeArtikelCount, with
    ''' BackgroundWorker6 writing through SQLconnectTreeArtikel inside one transaction that is
    ''' committed after the last batch.
    ''' </summary>
    Public Sub ArtikelTreeArtikel_Do_SQLite(dr As Object)

        Try

            If dr.HasRows = True Then

                Dim dt As System.Data.DataTable = dr.GetSchemaTable()

                ' Clears the tree columns and rows left from the previous stage before the link
                ' schema is added.
                data.Columns.Clear()
                data.Clear()
                For Each row As DataRow In dt.Rows
                    Dim columnName As String = row.Field(Of String)("ColumnName")
                    Dim columnType As Type = row.Field(Of Type)("DataType")
                    data.Columns.Add(columnName, columnType)
                Next

                'SQLconnectTreeArtikel
                SQLconnectTreeArtikel.ConnectionString = "Data Source=" & cEinst.ExpSQLiteDB & ";"

                Using SQLconnectTreeArtikel
                    SQLconnectTreeArtikel.Open()

                    stopwatch.Start()

                    Dim zeile As Integer = 0

                    Using mytransaction As SQLiteTransaction = SQLconnectTreeArtikel.BeginTransaction

                        Dim insertCount As Integer = 0
                        data.Clear()

                        While dr.Read

                            Dim newRow As DataRow = data.Rows.Add()

                            For Each column As DataColumn In data.Columns
                                newRow(column.ColumnName) = dr(column.ColumnName)
                            Next

                            insertCount = insertCount + 1
                            zeile = zeile + 1
                            ProBar1_Value = zeile

                            Dim ts As TimeSpan = stopwatch.Elapsed
                            ProBar1_Text = "Lese ArtikelTreeArtikel ... " & zeile & " / " & ArtikelTreeArtikelCount & vbCrLf &
                                       "Verarbeitungsdauer: " & String.Format("{0:00}:{1:00}:{2:00}:{3:00}",
                                        Math.Floor(ts.TotalHours), ts.Minutes, ts.Seconds, ts.Milliseconds)

                            ' Full batch: BackgroundWorker6 writes data while this thread polls
                            ' IsBusy every 50 ms, then data is cleared for the next rows.
                            If insertCount >= 50000 Then

                                BackgroundWorker6.RunWorkerAsync()

                                While BackgroundWorker6.IsBusy
                                    Threading.Thread.Sleep(50)
                                End While

                                insertCount = 0
                                ProBar2_Text = ""
                                ProBar2_Value = 0

                                data.Clear()

                            End If

                            'Das ist die Stelle für den Resttransfer,
                            'wenn am Ende  < 50000
                            If zeile = ArtikelTreeArtikelCount Then

                                If zeile < 50000 Then

                                    BackgroundWorker6.RunWorkerAsync()

                                    While BackgroundWorker6.IsBusy
                                        Threading.Thread.Sleep(50)
                                    End While

                                    insertCount = 0
                                    ProBar2_Text = ""
                                    ProBar2_Value = 0

                                    data.Clear()


                                Else

                                    If insertCount < 50000 Then

                                        BackgroundWorker6.RunWorkerAsync()

                                        While BackgroundWorker6.IsBusy
                                            Threading.Thread.Sleep(50)
                                        End While

                                        insertCount = 0
                                        ProBar2_Text = ""
                                        ProBar2_Value = 0

                                        data.Clear()

                                    End If

                                End If

                            End If

                        End While

                        ' Rows beyond the count are still in data and are written here.
                        If insertCount > 0 Then

                            BackgroundWorker6.RunWorkerAsync()

                            While BackgroundWorker6.IsBusy
                                Threading.Thread.Sleep(50)
                            End While

                        End If

                        data.Dispose()

                        mytransaction.Commit()

                    End Using

                    SQLconnectTreeArtikel.Close()
                    SQLconnectTreeArtikel.Dispose()

                End Using

            End If

        Catch ex As Exception
            WriteErrorLog(ex.Message & " " & ex.StackTrace)
        End Try

    End Sub

    ''' <summary>
    ''' Inserts one batch into artikeltreeartikel. The source NodeID becomes ArtikelTreeID, linking
    ''' an article's IdentNr to a node in artikeltree, and SQLite assigns the row ID. A NULL NodeID
    ''' becomes 0 and a NULL IdentNr becomes "". No uniqueness applies to this table, so repeated
    ''' links are all stored.
    ''' </summary>
    Private Sub ArtikelTreeArtikel_Do_SQLiteU(dt As System.Data.DataTable, SQLConnect As SQLiteConnection)

        Try

            Dim writeCount As Integer = 0
            Dim mywatch As Stopwatch = New Stopwatch()
            mywatch.Start()

            For Each drow As DataRow In dt.Rows

                Try

                    Dim int_NodeID As Integer = 0
                    If Not IsDBNull(drow("NodeID")) Then Integer.TryParse(drow("NodeID").ToString, int_NodeID)

                    Dim str_IdentNr As String = ""
                    If Not IsDBNull(drow("IdentNr")) Then str_IdentNr = drow("IdentNr").ToString

                    Dim command As SQLiteCommand = SQLConnect.CreateCommand
                    command.CommandText = "INSERT INTO artikeltreeartikel ( ArtikelTreeID, IdentNr) VALUES (@ArtikelTreeID, @IdentNr)"
                    command.Parameters.AddWithValue("@ArtikelTreeID", int_NodeID)
                    command.Parameters.AddWithValue("@IdentNr", str_IdentNr)


                    writeCount = writeCount + 1
                    ProBar2_Value = writeCount
                    command.ExecuteNonQuery()

                    Dim ts As TimeSpan = mywatch.Elapsed
                    ProBar2_Text = "Schreibe ArtikelTreeArtikel in die SQLite-DB ... " & writeCount & " / " & dt.Rows.Count & vbCrLf &
                       "Verarbeitungsdauer: " & String.Format("{0:00}:{1:00}:{2:00}:{3:00}",
                        Math.Floor(ts.TotalHours), ts.Minutes, ts.Seconds, ts.Milliseconds)

                    command.Dispose()

                Catch ex As Exception
                    WriteErrorLog(ex.Message & " " & ex.StackTrace)
                End Try

            Next


        Catch ex As Exception
            WriteErrorLog(ex.Message & " " & ex.StackTrace)
        End Try

    End Sub

    '##############################################################################################################
#End Region
#Region "Upload DB-File to WCF"
    ''' <summary>
    ''' Streams a file from the folder of cEinst.ExpSQLiteDB to the transfer service. The FileStream
    ''' is wrapped in StreamWithProgress, whose ProgressChanged event drives ProgressBar1, and that
    ''' wrapper is sent as the request body. The request also carries the file name and length, the
    ''' fixed name "material", the WS credentials, an info text with ArtikelCount, and
    ''' cEinst.ExpArtikelAbw. Both streams are disposed only after UploadFile returns.
    ''' </summary>
    Private Sub UploadToWCF(fileNameToUpload As String)
        Try
            'ExpSQLiteDB is the name and path on the client!!!
            'fileNameToUpload holds the name of the file to upload. Client-side
            'in the same directory of client DB(ExpSQLiteDB)

            stopwatch.Start()

            ' For example, ExpSQLiteDB "C:\exp\material.db" and fileNameToUpload "material.zip"
            ' give "C:\exp\material.zip"; the name is appended after a literal backslash.
            Dim FileToUpload As New FileInfo(IO.Path.GetDirectoryName(cEinst.ExpSQLiteDB) & "\" & fileNameToUpload)

            Using FS As New FileStream(IO.Path.GetDirectoryName(cEinst.ExpSQLiteDB) & "\" & fileNameToUpload, FileMode.Open, FileAccess.Read)

                Using streamwithprogress As New StreamWithProgress(FS)

                    AddHandler streamwithprogress.ProgressChanged, AddressOf uploadStreamWithProgress_ProgressChanged

                    ' The first argument selects the client endpoint configuration by name from
                    ' the application configuration, and cEinst.WS_URL supplies the address.
                    Dim transferService As TransferService.ITransferService = New TransferService.TransferServiceClient("BasicHttpBinding_ITransferService",
                    cEinst.WS_URL) 'Argument 1 means Name in App.config

                    Dim request As New TransferService.RemoteFileInfo()
                    request.FileName = fileNameToUpload
                    request.Length = FileToUpload.Length
                    request.Name = "material"
                    request.PW = cEinst.WS_PW
                    request.User = cEinst.WS_User
                    ' In upload-only mode no count query runs, so this text reads "0 Artikel".
                    request.Info = ArtikelCount & " Artikel"
                    request.ArtikelAbw = cEinst.ExpArtikelAbw
                    request.FileByteStream = streamwithprogress
                    transferService.UploadFile(request)

                End Using

            End Using

            stopwatch.Stop()

        Catch ex As Exception
            WriteErrorLog(ex.Message & " " & ex.StackTrace)
        End Try
    End Sub
#End Region
#Region "Backgroundworker"

    ''' <summary>
    ''' In material mode this runs the article read and write; the later stages are started from the
    ''' completion handler, not from here. In any other mode it runs modExpKunden.Exp.
    ''' </summary>
    Private Sub BackgroundWorker1_Exp_DoWork(sender As Object, e As DoWorkEventArgs) Handles BackgroundWorker1_Exp.DoWork
        Dim FuncName As String = "frm.BackgroundWorker1_DoWork "
        Try

            'BackgroundWorker1 ist für Export der Materialien und
            'Export der Kunden in Arbeit
            If cEinst.ExpSQLiteDB Like "*mat*.db" Then

                ExpArtikel_FromMySQL()

            Else
                modExpKunden.Exp()
            End If

        Catch ex As Exception
            WriteErrorLog(ex.Message & " " & ex.StackTrace)
            cWSLog.WriteLog("", FuncName, "", 1, ex.Message, ex.StackTrace)
        End Try
    End Sub

    ''' <summary>
    ''' Runs on the UI thread after the article stage, so it may set ProgressBar1 directly. It must
    ''' also set ProBar1_Max, because Timer1_Tick would otherwise put the old maximum back on its
    ''' next tick.
    ''' </summary>
    Private Sub BackgroundWorker1_Exp_RunWorkerCompleted(sender As Object, e As RunWorkerCompletedEventArgs) Handles BackgroundWorker1_Exp.RunWorkerCompleted
        Dim FuncName As String = "frm.BackgroundWorker1_RunWorkerCompleted "
        Try
            If cEinst.ExpSQLiteDB Like "*mat*.db" Then

                ProgressBar1.Minimum = 0
                ProgressBar1.Maximum = ArtikelTreeCount
                ProBar1_Max = ArtikelTreeCount

                ' The tree stage starts only here, after the article transaction has been
                ' committed and SQLconnect disposed.
                BackgroundWorker3.RunWorkerAsync()

            Else

                ' Customer mode ends the application as soon as modExpKunden.Exp returns or fails.
                Me.Close()
                Application.Exit()

            End If

        Catch ex As Exception
            WriteErrorLog(ex.Message & " " & ex.StackTrace)
            cWSLog.WriteLog("", FuncName, "", 1, ex.Message, ex.StackTrace)
        End Try
    End Sub


    'BackgroundWorker2 = Export Stammdaten Material
    Private Sub BackgroundWorker2_DoWork(sender As Object, e As DoWorkEventArgs) Handles BackgroundWorker2.DoWork
        Dim FuncName As String = "frm.BackgroundWorker2_DoWork "
        Try

            ' Called only from the reading loop in ExpArtikel_Do_SQLite, which waits for it;
            ' writes the current contents of data through SQLconnect.
            ExpArtikel_Do_SQLiteU(data, SQLconnect)

        Catch ex As Exception
            WriteErrorLog(ex.Message & " " & ex.StackTrace)
            cWSLog.WriteLog("", FuncName, "", 1, ex.Message, ex.StackTrace)
        End Try
    End Sub

    'BackgroundWorker3 = Backupworker für Artikletree tree | nach ende von background 2
    Private Sub BackgroundWorker3_DoWork(sender As Object, e As DoWorkEventArgs) Handles BackgroundWorker3.DoWork
        Dim FuncName As String = "frm.BackgroundWorker3_DoWork "
        Try

            ' Tree stage read; its completion handler then starts the link stage.
            ReadArtikelTree_MySQL()

        Catch ex As Exception
            WriteErrorLog(ex.Message & " " & ex.StackTrace)
            cWSLog.WriteLog("", FuncName, "", 1, ex.Message, ex.StackTrace)
        End Try
    End Sub

    ''' <summary>
    ''' Same hand-over as after the article stage: ProBar1_Max is updated along with the bar so
    ''' Timer1 keeps the new range, then the link stage starts.
    ''' </summary>
    Private Sub BackgroundWorker3_RunWorkerCompleted(sender As Object, e As RunWorkerCompletedEventArgs) Handles BackgroundWorker3.RunWorkerCompleted
        Dim FuncName As String = "frm.BackgroundWorker3_RunWorkerCompleted "
        Try

            ProgressBar1.Minimum = 0
            ProgressBar1.Maximum = ArtikelTreeArtikelCount
            ProBar1_Max = ArtikelTreeArtikelCount


            BackgroundWorker5.RunWorkerAsync()

        Catch ex As Exception
            WriteErrorLog(ex.Message & " " & ex.StackTrace)
            cWSLog.WriteLog("", FuncName, "", 1, ex.Message, ex.StackTrace)
        End Try
    End Sub


    'BackgroundWorker4 Artikletree tree packer in SQlite
    Private Sub BackgroundWorker4_DoWork(sender As Object, e As DoWorkEventArgs) Handles BackgroundWorker4.DoWork
        Dim FuncName As String = "frm.BackgroundWorker4_DoWork "
        Try

            ' Writes the current tree batch in data through SQLconnectTree while
            ' ArtikelTree_Do_SQLite waits.
            ArtikelTree_Do_SQLiteU(data, SQLconnectTree)

        Catch ex As Exception
            WriteErrorLog(ex.Message & " " & ex.StackTrace)
            cWSLog.WriteLog("", FuncName, "", 1, ex.Message, ex.StackTrace)
        End Try
    End Sub

    Private Sub BackgroundWorker5_DoWork(sender As Object, e As DoWorkEventArgs) Handles BackgroundWorker5.DoWork
        Dim FuncName As String = "frm.BackgroundWorker5_DoWork "
        Try

            ' Link stage read; its completion handler zips the file and uploads it.
            ReadArtikelTreeArtikel_MySQL()

        Catch ex As Exception
            WriteErrorLog(ex.Message & " " & ex.StackTrace)
            cWSLog.WriteLog("", FuncName, "", 1, ex.Message, ex.StackTrace)
        End Try


    End Sub

    ''' <summary>
    ''' Last step of the material chain, on the UI thread. When any of the three counts is above 0,
    ''' the SQLite file is packed into a zip named after it in the same folder, and the upload
    ''' worker is started with the zip's file name. When all three are 0, the user is told that no
    ''' articles were found, and the form closes without uploading.
    ''' </summary>
    Private Sub BackgroundWorker5_RunWorkerCompleted(sender As Object, e As RunWorkerCompletedEventArgs) Handles BackgroundWorker5.RunWorkerCompleted
        Dim FuncName As String = "frm.BackgroundWorker5_RunWorkerCompleted "
        Try

            ' The counts come from the count queries, not from rows written, so a failed count
            ' query counts as 0 here.
            If ArtikelCount > 0 Or ArtikelTreeCount > 0 Or ArtikelTreeArtikelCount > 0 Then

                'Zip erzeugen und upload
                Try

                    ' Drops the references to the staging table and the disposed article
                    ' connection before the file is packed.
                    data = Nothing
                    SQLconnect = Nothing

                    Dim Zips As New List(Of String)
                    Zips.Add(cEinst.ExpSQLiteDB)

                    Dim fi As New IO.FileInfo(cEinst.ExpSQLiteDB)

                    Dim DirPath As String = fi.DirectoryName
                    ' For example, "C:\exp\material.db" gives "material.zip", created as
                    ' "C:\exp\material.zip".
                    Dim zipfile As String = Path.GetFileNameWithoutExtension(cEinst.ExpSQLiteDB) & ".zip"

                    ' When zipCreate returns False, the failure is only logged: no upload starts
                    ' and the form stays open.
                    If zipCreate(DirPath & "\" & zipfile, Zips) = False Then

                        WriteErrorLog("Die Datei " & cEinst.ExpSQLiteDB & " konnte nicht in das Archiv " & DirPath & "\" & zipfile & " gepackt werden.")

                    Else
                        ProgressBar1.Minimum = 0
                        ProgressBar1.Maximum = 100
                        ProBar1_Max = 100

                        ' Only the file name is passed; UploadToWCF rebuilds the path from the
                        ' folder of cEinst.ExpSQLiteDB, which is where the zip was just written.
                        BackgroundWorker7_Upload.RunWorkerAsync(zipfile)
                    End If

                Catch ex As Exception
                    WriteErrorLog(ex.Message & " " & ex.StackTrace)
                End Try

            Else

                If cEinst.ExpFilter = "" Then
                    WriteErrorLog("Es wurden keine Artikel gefunden")
                    MessageBox.Show("Es wurden keine Artikel gefunden", "Export Materialdaten", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Else
                    WriteErrorLog("Es wurden keine Artikel mit dem Filter " & cEinst.ExpFilter & " gefunden ")
                    MessageBox.Show("Es wurden keine Artikel mit dem Filter " & cEinst.ExpFilter & " gefunden ", "Export Materialdaten", MessageBoxButtons.OK, MessageBoxIcon.Information)
                End If

                Me.Close()

            End If

        Catch ex As Exception
            WriteErrorLog(ex.Message & " " & ex.StackTrace)
            cWSLog.WriteLog("", FuncName, "", 1, ex.Message, ex.StackTrace)
        End Try
    End Sub

    Private Sub BackgroundWorker6_DoWork(sender As Object, e As DoWorkEventArgs) Handles BackgroundWorker6.DoWork
        Dim FuncName As String = "frm.BackgroundWorker6_DoWork "
        Try

            ' Writes the current link batch in data through SQLconnectTreeArtikel while
            ' ArtikelTreeArtikel_Do_SQLite waits.
            ArtikelTreeArtikel_Do_SQLiteU(data, SQLconnectTreeArtikel)

        Catch ex As Exception
            WriteErrorLog(ex.Message & " " & ex.StackTrace)
            cWSLog.WriteLog("", FuncName, "", 1, ex.Message, ex.StackTrace)
        End Try
    End Sub

    Private Sub BackgroundWorker7_Upload_DoWork(sender As Object, e As DoWorkEventArgs) Handles BackgroundWorker7_Upload.DoWork
        'Upload
        Dim FuncName As String = "frm.BackgroundWorker7_DoWork "
        Try

            ' e.Argument is the file name given to RunWorkerAsync: "material.zip" in upload-only
            ' mode, or the name built after the export.
            UploadToWCF(CStr(e.Argument))

        Catch ex As Exception
            WriteErrorLog(ex.Message & " " & ex.StackTrace)
            cWSLog.WriteLog("", FuncName, "", 1, ex.Message, ex.StackTrace)
        End Try
    End Sub

    ''' <summary>
    ''' Runs after the upload whether it succeeded or not, because UploadToWCF only logs its own
    ''' errors; the form then closes and the application ends.
    ''' </summary>
    Private Sub BackgroundWorker7_Upload_RunWorkerCompleted(sender As Object, e As RunWorkerCompletedEventArgs) Handles BackgroundWorker7_Upload.RunWorkerCompleted
        Dim FuncName As String = "frm.BackgroundWorker7_RunWorkerCompleted "
        Try

            'Mach doch 'nen Abschluss oder Selbstzerstörung
            Me.Close()
            Application.Exit()

        Catch ex As Exception
            WriteErrorLog(ex.Message & " " & ex.StackTrace)
            cWSLog.WriteLog("", FuncName, "", 1, ex.Message, ex.StackTrace)
        End Try
    End Sub

#End Region
End Class

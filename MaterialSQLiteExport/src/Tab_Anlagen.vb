' Loads, inserts and updates one row of the MySQL table Anlagen through public properties that
' mirror its columns. Read fills the properties from the row matching AnlID, and insert and update
' write them back with parameterised commands. A typical sequence is Read (or the constructor that
' takes an ID), then changing properties, then update. Each call gets its own connection from
' GetNewConnByTable and closes it, and errors are passed to the two logging calls instead of being
' thrown. The sixty columns Anl01 to Anl60 map to Anl(1) to Anl(60), kept in step by AnlCount and
' the fixed column lists in the SQL text.
Imports MySql.Data.MySqlClient


Partial Public Class Tab_Anlagen
    ''' <summary>
    ''' AnlCount drives the loops over Anl in Read, insert and update, but the SQL statements name
    ''' exactly sixty Anl columns, so changing it means changing those lists too.
    ''' </summary>
    Public Property AnlCount = 60 'wieviele Anlagen wollen wir unterstützen

    ''' <summary>
    ''' Sized from AnlCount, which is already 60 when this initializer runs, so the indices are 0 to
    ''' 60; only 1 to 60 are read and written, and index 0 stays unused.
    ''' </summary>
    Public Anl(AnlCount) As String 'Die Strings mit Typ und Nr.
    Public Property TableName As String = "Anlagen"

    ''' <summary>
    ''' True after a Read that found no row or failed, False after a row was loaded.
    ''' </summary>
    Public Property NoMatch As Boolean = False
    Public Property AnlID As Integer = 0
    Public Property ObjID As Integer = 0
    Public Property AnlTypeID As Integer = 0
    Public Property Hinweis As String = ""
    ''' <summary>
    ''' Keeps the default Date value until Read loads a row.
    ''' </summary>
    Public Property LetzteWartung As Date
    Public Property Spezielles As String = ""

    Public Sub New()

    End Sub

    ''' <summary>
    ''' Loads the row for _AnlID at construction; a missing row leaves NoMatch True and the defaults
    ''' in place, and failures are logged, not thrown.
    ''' </summary>
    Public Sub New(ByVal _AnlID As Integer)
        Dim csFunc As String = "Sub Tab_Anlagen.new " & _AnlID
        Try
            AnlID = _AnlID
            Read(AnlID)

        Catch ex As Exception
            WriteErrorLog(ex.Message & " " & ex.StackTrace)
            Call cWSLog.WriteLog(Nix, csFunc, , 1, ex.Message, ex.StackTrace)
        End Try
    End Sub

    Public Function Read(ByVal _AnlID As Integer) As String
        Dim csFunc As String = "Function Tab_Anlagen.Read " & _AnlID

        Try
            Dim V As MySqlConnection
            Dim sSQL As String
            Dim R As MySqlDataReader
            AnlID = _AnlID
            ' Set before querying, so every path that loads no row, connection errors included,
            ' ends with NoMatch True.
            NoMatch = True
            ' Read names the table literally here and in its SQL, while insert and update use
            ' TableName.
            V = GetNewConnByTable("Anlagen")
            If IsNothing(V) = False Then
                Using (V)
                    ' AnlID is an Integer, so the concatenation yields only digits; for example,
                    ' 42 gives WHERE AnlID = 42.
                    sSQL = "SELECT * FROM Anlagen WHERE AnlID = " & AnlID & ""
                    Using Comm As New MySqlCommand(sSQL, V)
                        Try
                            V.Open()
                            R = Comm.ExecuteReader
                            While (R.Read())
                                AnlID = col_int(R, "AnlID")
                                ObjID = col_int(R, "ObjID")
                                GUID = col_Str(R, "GUID")
                                AnlTypeID = col_int(R, "AnlTypeID")
                                Hinweis = col_Str(R, "Hinweis")
                                LetzteWartung = col_date(R, "LetzteWartung")
                                Spezielles = col_Str(R, "Spezielles")
                                ' Format pads to two digits, so i = 7 reads column Anl07, matching
                                ' the parameter names used by insert and update.
                                For i = 1 To AnlCount
                                    Anl(i) = col_Str(R, "Anl" & Format(i, "00"))
                                Next
                                NoMatch = False
                                ' Only the first returned row is used.
                                Exit While
                            End While
                            V.Close()
                        Catch ex As Exception
                            WriteErrorLog(ex.Message & " " & ex.StackTrace)
                            Call cWSLog.WriteLog(Nix, csFunc, , 1, ex.Message, ex.StackTrace)
                        End Try
                    End Using
                End Using
            End If
        Catch ex As Exception
            WriteErrorLog(ex.Message & " " & ex.StackTrace)
            Call cWSLog.WriteLog(Nix, csFunc, , 1, ex.Message, ex.StackTrace)
        End Try

        ' The Boolean comparison is converted to the String return type, so a found row returns
        ' "True" and no row returns "False".
        Return NoMatch = False
    End Function


    ''' <summary>
    ''' AnlID is not among the inserted columns and is not read back afterwards, so this object's
    ''' AnlID keeps whatever value it had.
    ''' </summary>
    Public Function insert() As Boolean
        Const csFunc As String = "Function Tab_Anlagen.insert " & Nix
        Dim bOK As Boolean = False
        Try
            Dim V As MySqlConnection
            Dim sSQL As String
            V = GetNewConnByTable(TableName)
            If IsNothing(V) = False Then
                Using (V)
                    sSQL = "INSERT INTO " & TableName & " " _
                            & "(`ObjID`, `GUID`, `AnlTypeID`, `Hinweis`, `LetzteWartung`, `Spezielles`, `Anl01`, `Anl02`, `Anl03`, `Anl04`, `Anl05`, `Anl06`, `Anl07`, `Anl08`, `Anl09`, `Anl10`, `Anl11`, `Anl12`, `Anl13`, `Anl14`, `Anl15`, `Anl16`, `Anl17`, `Anl18`, `Anl19`, `Anl20`, `Anl21`, `Anl22`, `Anl23`, `Anl24`, `Anl25`, `Anl26`, `Anl27`, `Anl28`, `Anl29`, `Anl30`, `Anl31`, `Anl32`, `Anl33`, `Anl34`, `Anl35`, `Anl36`, `Anl37`, `Anl38`, `Anl39`, `Anl40`, `Anl41`, `Anl42`, `Anl43`, `Anl44`, `Anl45`, `Anl46`, `Anl47`, `Anl48`, `Anl49`, `Anl50`, `Anl51`, `Anl52`, `Anl53`, `Anl54`, `Anl55`, `Anl56`, `Anl57`, `Anl58`, `Anl59`, `Anl60`) " _
                            & "VALUES " _
                            & "(@ObjID, @GUID, @AnlTypeID, @Hinweis, @LetzteWartung, @Spezielles, @Anl01, @Anl02, @Anl03, @Anl04, @Anl05, @Anl06, @Anl07, @Anl08, @Anl09, @Anl10, @Anl11, @Anl12, @Anl13, @Anl14, @Anl15, @Anl16, @Anl17, @Anl18, @Anl19, @Anl20, @Anl21, @Anl22, @Anl23, @Anl24, @Anl25, @Anl26, @Anl27, @Anl28, @Anl29, @Anl30, @Anl31, @Anl32, @Anl33, @Anl34, @Anl35, @Anl36, @Anl37, @Anl38, @Anl39, @Anl40, @Anl41, @Anl42, @Anl43, @Anl44, @Anl45, @Anl46, @Anl47, @Anl48, @Anl49, @Anl50, @Anl51, @Anl52, @Anl53, @Anl54, @Anl55, @Anl56, @Anl57, @Anl58, @Anl59, @Anl60)"
                    Using Comm As New MySqlCommand(sSQL, V)
                        Comm.Parameters.AddWithValue("@ObjID", ObjID)
                        ' GUID is passed through c_left with 36, the length of a GUID in its usual
                        ' text form, and each Anl value below with 50.
                        Comm.Parameters.AddWithValue("@GUID", c_left(GUID, 36))
                        Comm.Parameters.AddWithValue("@AnlTypeID", AnlTypeID)
                        Comm.Parameters.AddWithValue("@Hinweis", Hinweis)
                        Comm.Parameters.AddWithValue("@LetzteWartung", LetzteWartung)
                        Comm.Parameters.AddWithValue("@Spezielles", Spezielles)
                        For i = 1 To AnlCount
                            Comm.Parameters.AddWithValue("@Anl" & Format(i, "00"), c_left(Anl(i), 50))
                        Next
                        Try
                            V.Open()
                            ' ExecuteScalar runs the INSERT and its result is discarded; success
                            ' is judged only by the absence of an exception.
                            Comm.ExecuteScalar()
                            V.Close()
                            bOK = True
                        Catch ex As Exception
                            ' Open may have succeeded before the command failed, so the connection
                            ' is closed here before logging.
                            If V.State <> ConnectionState.Closed Then
                                V.Close()
                            End If
                            WriteErrorLog(ex.Message & " " & ex.StackTrace)
                            Call cWSLog.WriteLog(Nix, csFunc, , 1, ex.Message, ex.StackTrace)
                        End Try
                    End Using
                End Using
            End If
        Catch ex As Exception
            WriteErrorLog(ex.Message & " " & ex.StackTrace)
            Call cWSLog.WriteLog(Nix, csFunc, , 1, ex.Message, ex.StackTrace)
        End Try

        Return bOK
    End Function

    ''' <summary>
    ''' ObjID and AnlTypeID are not in the SET list, so changes to them are not written. The row is
    ''' chosen by AnlID, and if none matches, no exception arises and bOK still becomes True.
    ''' </summary>
    Public Function update() As Boolean
        Const csFunc As String = "Function Tab_Anlagen.update " & Nix
        Dim bOK As Boolean = False
        Try

            Dim V As MySqlConnection
            Dim sSQL As String
            V = GetNewConnByTable(TableName)
            If IsNothing(V) = False Then
                Using (V)
                    sSQL = "UPDATE " & TableName & " SET " _
                            & " GUID=@GUID, Hinweis=@Hinweis, LetzteWartung=@LetzteWartung, Spezielles=@Spezielles, Anl01=@Anl01, Anl02=@Anl02, Anl03=@Anl03, Anl04=@Anl04, Anl05=@Anl05, Anl06=@Anl06, Anl07=@Anl07, Anl08=@Anl08, Anl09=@Anl09, Anl10=@Anl10, Anl11=@Anl11, Anl12=@Anl12, Anl13=@Anl13, Anl14=@Anl14, Anl15=@Anl15, Anl16=@Anl16, Anl17=@Anl17, Anl18=@Anl18, Anl19=@Anl19, Anl20=@Anl20, Anl21=@Anl21, Anl22=@Anl22, Anl23=@Anl23, Anl24=@Anl24, Anl25=@Anl25, Anl26=@Anl26, Anl27=@Anl27, Anl28=@Anl28, Anl29=@Anl29, Anl30=@Anl30, Anl31=@Anl31, Anl32=@Anl32, Anl33=@Anl33, Anl34=@Anl34, Anl35=@Anl35, Anl36=@Anl36, Anl37=@Anl37, Anl38=@Anl38, Anl39=@Anl39, Anl40=@Anl40, Anl41=@Anl41, Anl42=@Anl42, Anl43=@Anl43, Anl44=@Anl44, Anl45=@Anl45, Anl46=@Anl46, Anl47=@Anl47, Anl48=@Anl48, Anl49=@Anl49, Anl50=@Anl50, Anl51=@Anl51, Anl52=@Anl52, Anl53=@Anl53, Anl54=@Anl54, Anl55=@Anl55, Anl56=@Anl56, Anl57=@Anl57, Anl58=@Anl58, Anl59=@Anl59, Anl60=@Anl60 " _
                            & " WHERE AnlID = @AnlID"
                    Using Comm As New MySqlCommand(sSQL, V)
                        ' Parameters are matched by name, so adding @AnlID first does not conflict
                        ' with its place at the end of the statement.
                        Comm.Parameters.AddWithValue("@AnlID", AnlID)

                        Comm.Parameters.AddWithValue("@GUID", c_left(GUID, 36))

                        Comm.Parameters.AddWithValue("@Hinweis", Hinweis)
                        Comm.Parameters.AddWithValue("@LetzteWartung", LetzteWartung)
                        Comm.Parameters.AddWithValue("@Spezielles", Spezielles)
                        For i = 1 To AnlCount
                            Comm.Parameters.AddWithValue("@Anl" & Format(i, "00"), c_left(Anl(i), 50))
                        Next
                        Try
                            V.Open()
                            Comm.ExecuteScalar()
                            V.Close()
                            bOK = True
                        Catch ex As Exception
                            If V.State <> ConnectionState.Closed Then
                                V.Close()
                            End If
                            WriteErrorLog(ex.Message & " " & ex.StackTrace)
                            Call cWSLog.WriteLog(Nix, csFunc, , 1, ex.Message, ex.StackTrace)
                        End Try
                    End Using
                End Using
            End If
        Catch ex As Exception
            WriteErrorLog(ex.Message & " " & ex.StackTrace)
            Call cWSLog.WriteLog(Nix, csFunc, , 1, ex.Message, ex.StackTrace)
        End Try

        Return bOK
    End Function

End Class

Public Class Tab_Anlagen
    Property AnlCount = 60
    Public Anl(AnlCount) As String
    Private _GUID As String = ""
    Property TableName As String = "Anlagen"
    Property NoMatch As Boolean = False

    Property AnlID As Integer
    Property ObjID As Integer
    Property GUID As String
        Get
            Return _GUID
        End Get
        Set(value As String)
            If cEinst.isMysql Then
                _GUID = value
            Else
                _GUID = value
            End If
        End Set
    End Property
    Property AnlTypeID As Integer
    Property Hinweis As String
    Property LetzteWartung As DateTime
    Property Spezielles As String


    Sub New()
        AnlID = 0
        ObjID = 0
        AnlTypeID = 0
        Hinweis = ""
        Spezielles = ""
    End Sub

    Sub New(_AnlID As Integer)
        AnlID = 0
        ObjID = 0
        AnlTypeID = 0
        Hinweis = ""
        Spezielles = ""
        Dim Log As String = "Sub Tab_Anlagen.new " & _AnlID
        Try
            AnlID = _AnlID
            Read(AnlID)
        Catch ex As Exception
            WriteErrorLog(ex.Message & " " & ex.StackTrace)
            cWSLog.WriteLog("", Log, "", 1, ex.Message, ex.StackTrace)
        End Try
    End Sub

    Function Read(_AnlID As Integer) As String
        Dim Log As String = "Function Tab_Anlagen.Read " & _AnlID
        Try
            AnlID = _AnlID
            NoMatch = True
            Dim conn As MySql.Data.MySqlClient.MySqlConnection = GetNewConnByTable_Mysql("Anlagen")
            If Not IsNothing(conn) Then
                Using conn
                    Dim sql As String = "SELECT * FROM Anlagen WHERE AnlID = " & AnlID & ""
                    Using cmd As New MySql.Data.MySqlClient.MySqlCommand(sql, conn)
                        Try
                            conn.Open()
                            Dim myReader As MySql.Data.MySqlClient.MySqlDataReader = cmd.ExecuteReader()
                            Do While myReader.Read()
                                AnlID = col_int(myReader, "AnlID")
                                ObjID = col_int(myReader, "ObjID")
                                GUID = col_Str(myReader, "GUID", 0)
                                AnlTypeID = col_int(myReader, "AnlTypeID")
                                Hinweis = col_Str(myReader, "Hinweis", 0)
                                LetzteWartung = col_date(myReader, "LetzteWartung")
                                Spezielles = col_Str(myReader, "Spezielles", 0)
                                For i = 1 To AnlCount
                                    Anl(i) = col_Str(myReader, "Anl" & Format(i, "00"), 0)
                                Next
                                NoMatch = False
                                Exit Do
                            Loop
                            conn.Close()
                        Catch ex As Exception
                            WriteErrorLog(ex.Message & " " & ex.StackTrace)
                            cWSLog.WriteLog("", Log, "", 1, ex.Message, ex.StackTrace)
                        End Try
                    End Using
                End Using
            End If
        Catch ex As Exception
            WriteErrorLog(ex.Message & " " & ex.StackTrace)
            cWSLog.WriteLog("", Log, "", 1, ex.Message, ex.StackTrace)
        End Try
        Return NoMatch = False
    End Function

    Function insert() As Boolean
        Dim Log As String = "Function Tab_Anlagen.insert "
        Dim RetBool As Boolean = False
        Try
            Dim conn As MySql.Data.MySqlClient.MySqlConnection = GetNewConnByTable_Mysql(TableName)
            If Not IsNothing(conn) Then
                Using conn
                    Dim sql As String = "INSERT INTO " & TableName & " (`ObjID`, `GUID`, `AnlTypeID`, `Hinweis`, `LetzteWartung`, `Spezielles`, `Anl01`, `Anl02`, `Anl03`, `Anl04`, `Anl05`, `Anl06`, `Anl07`, `Anl08`, `Anl09`, `Anl10`, `Anl11`, `Anl12`, `Anl13`, `Anl14`, `Anl15`, `Anl16`, `Anl17`, `Anl18`, `Anl19`, `Anl20`, `Anl21`, `Anl22`, `Anl23`, `Anl24`, `Anl25`, `Anl26`, `Anl27`, `Anl28`, `Anl29`, `Anl30`, `Anl31`, `Anl32`, `Anl33`, `Anl34`, `Anl35`, `Anl36`, `Anl37`, `Anl38`, `Anl39`, `Anl40`, `Anl41`, `Anl42`, `Anl43`, `Anl44`, `Anl45`, `Anl46`, `Anl47`, `Anl48`, `Anl49`, `Anl50`, `Anl51`, `Anl52`, `Anl53`, `Anl54`, `Anl55`, `Anl56`, `Anl57`, `Anl58`, `Anl59`, `Anl60`) VALUES (@ObjID, @GUID, @AnlTypeID, @Hinweis, @LetzteWartung, @Spezielles, @Anl01, @Anl02, @Anl03, @Anl04, @Anl05, @Anl06, @Anl07, @Anl08, @Anl09, @Anl10, @Anl11, @Anl12, @Anl13, @Anl14, @Anl15, @Anl16, @Anl17, @Anl18, @Anl19, @Anl20, @Anl21, @Anl22, @Anl23, @Anl24, @Anl25, @Anl26, @Anl27, @Anl28, @Anl29, @Anl30, @Anl31, @Anl32, @Anl33, @Anl34, @Anl35, @Anl36, @Anl37, @Anl38, @Anl39, @Anl40, @Anl41, @Anl42, @Anl43, @Anl44, @Anl45, @Anl46, @Anl47, @Anl48, @Anl49, @Anl50, @Anl51, @Anl52, @Anl53, @Anl54, @Anl55, @Anl56, @Anl57, @Anl58, @Anl59, @Anl60)"
                    Using cmd As New MySql.Data.MySqlClient.MySqlCommand(sql, conn)
                        cmd.Parameters.AddWithValue("@ObjID", ObjID)
                        cmd.Parameters.AddWithValue("@GUID", c_left(GUID, 36))
                        cmd.Parameters.AddWithValue("@AnlTypeID", AnlTypeID)
                        cmd.Parameters.AddWithValue("@Hinweis", Hinweis)
                        cmd.Parameters.AddWithValue("@LetzteWartung", LetzteWartung)
                        cmd.Parameters.AddWithValue("@Spezielles", Spezielles)
                        For i = 1 To AnlCount
                            cmd.Parameters.AddWithValue("@Anl" & Format(i, "00"), c_left(Anl(i), 50))
                        Next
                        Try
                            conn.Open()
                            cmd.ExecuteScalar()
                            conn.Close()
                            RetBool = True
                        Catch ex As Exception
                            If conn.State <> 0 Then conn.Close()
                            WriteErrorLog(ex.Message & " " & ex.StackTrace)
                            cWSLog.WriteLog("", Log, "", 1, ex.Message, ex.StackTrace)
                        End Try
                    End Using
                End Using
            End If
        Catch ex As Exception
            WriteErrorLog(ex.Message & " " & ex.StackTrace)
            cWSLog.WriteLog("", Log, "", 1, ex.Message, ex.StackTrace)
        End Try
        Return RetBool
    End Function

    Function update() As Boolean
        Dim Log As String = "Function Tab_Anlagen.update "
        Dim RetBool As Boolean = False
        Try
            Dim conn As MySql.Data.MySqlClient.MySqlConnection = GetNewConnByTable_Mysql(TableName)
            If Not IsNothing(conn) Then
                Using conn
                    Dim sql As String = "UPDATE " & TableName & " SET  GUID=@GUID, Hinweis=@Hinweis, LetzteWartung=@LetzteWartung, Spezielles=@Spezielles, Anl01=@Anl01, Anl02=@Anl02, Anl03=@Anl03, Anl04=@Anl04, Anl05=@Anl05, Anl06=@Anl06, Anl07=@Anl07, Anl08=@Anl08, Anl09=@Anl09, Anl10=@Anl10, Anl11=@Anl11, Anl12=@Anl12, Anl13=@Anl13, Anl14=@Anl14, Anl15=@Anl15, Anl16=@Anl16, Anl17=@Anl17, Anl18=@Anl18, Anl19=@Anl19, Anl20=@Anl20, Anl21=@Anl21, Anl22=@Anl22, Anl23=@Anl23, Anl24=@Anl24, Anl25=@Anl25, Anl26=@Anl26, Anl27=@Anl27, Anl28=@Anl28, Anl29=@Anl29, Anl30=@Anl30, Anl31=@Anl31, Anl32=@Anl32, Anl33=@Anl33, Anl34=@Anl34, Anl35=@Anl35, Anl36=@Anl36, Anl37=@Anl37, Anl38=@Anl38, Anl39=@Anl39, Anl40=@Anl40, Anl41=@Anl41, Anl42=@Anl42, Anl43=@Anl43, Anl44=@Anl44, Anl45=@Anl45, Anl46=@Anl46, Anl47=@Anl47, Anl48=@Anl48, Anl49=@Anl49, Anl50=@Anl50, Anl51=@Anl51, Anl52=@Anl52, Anl53=@Anl53, Anl54=@Anl54, Anl55=@Anl55, Anl56=@Anl56, Anl57=@Anl57, Anl58=@Anl58, Anl59=@Anl59, Anl60=@Anl60  WHERE AnlID = @AnlID"
                    Using cmd As New MySql.Data.MySqlClient.MySqlCommand(sql, conn)
                        cmd.Parameters.AddWithValue("@AnlID", AnlID)
                        cmd.Parameters.AddWithValue("@GUID", c_left(GUID, 36))
                        cmd.Parameters.AddWithValue("@Hinweis", Hinweis)
                        cmd.Parameters.AddWithValue("@LetzteWartung", LetzteWartung)
                        cmd.Parameters.AddWithValue("@Spezielles", Spezielles)
                        For i = 1 To AnlCount
                            cmd.Parameters.AddWithValue("@Anl" & Format(i, "00"), c_left(Anl(i), 50))
                        Next
                        Try
                            conn.Open()
                            cmd.ExecuteScalar()
                            conn.Close()
                            RetBool = True
                        Catch ex As Exception
                            If conn.State <> 0 Then conn.Close()
                            WriteErrorLog(ex.Message & " " & ex.StackTrace)
                            cWSLog.WriteLog("", Log, "", 1, ex.Message, ex.StackTrace)
                        End Try
                    End Using
                End Using
            End If
        Catch ex As Exception
            WriteErrorLog(ex.Message & " " & ex.StackTrace)
            cWSLog.WriteLog("", Log, "", 1, ex.Message, ex.StackTrace)
        End Try
        Return RetBool
    End Function

End Class

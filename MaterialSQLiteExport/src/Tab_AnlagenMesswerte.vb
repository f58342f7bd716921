Imports MySql.Data.MySqlClient


Public Class Tab_AnlagenMesswerte

    ''' <summary>
    ''' Used by insert and update both as the table in the SQL text and for the connection lookup.
    ''' Read ignores it and always uses the literal AnlagenMesswerte.
    ''' </summary>
    Public Property TableName As String = "AnlagenMesswerte"
    ''' <summary>
    ''' Set only by Read: True until a row is found for the GUID.
    ''' </summary>
    Public Property NoMatch As Boolean = False

    ''' <summary>
    ''' Has no As clause, so it is typed Object. It has to be 60 to match the fixed Messw01..Messw60
    ''' column lists in the SQL below.
    ''' </summary>
    Public Property MesswCount = 60

    ''' <summary>
    ''' The array is sized when the object is created, after MesswCount receives 60, giving indexes
    ''' 0..60 with 0 unused by every loop. Changing MesswCount later does not resize the array.
    ''' </summary>
    Public Messw(MesswCount) As String
    Public Property MessID As Integer = 0
    Public Property AnlID As Integer = 0
    Public Property GUID As String = ""
    Public Property BerichtNr As Integer = 0
    Public Property Belegart As String = ""
    ''' <summary>
    ''' If no row sets it, Datum keeps the default Date value, and insert and update pass that value
    ''' as the parameter.
    ''' </summary>
    Public Property Datum As Date
    Public Property MitarbeiterNr As Integer = 0
    Public Property KurzBemerkung As String = ""
    Public Property Bemerkung As String = ""


    ''' <summary>
    ''' Leaves every field at its default. The list's Fill_U creates objects this way and sets the
    ''' fields from each row.
    ''' </summary>
    Sub New()

    End Sub

    ''' <summary>
    ''' Loads the record at construction. Read's result is discarded, so check NoMatch afterwards;
    ''' any exception is logged rather than thrown.
    ''' </summary>
    Sub New(ByVal _GUID As String)
        ' MyBase.New()

        Dim Act As String = "Sub Tab_AnlagenMesswerte.new " & _GUID
        Try
            GUID = _GUID
            Read(GUID)
        Catch ex As Exception
            WriteErrorLog(ex.Message & " " & ex.StackTrace)
            cWSLog.WriteLog("", Act, "", 1, ex.Message, ex.StackTrace)
        End Try

    End Sub


    ''' <summary>
    ''' Declared As String, so the Boolean Not NoMatch comes back as its string form "True" or
    ''' "False".
    ''' </summary>
    Public Function Read(ByVal _GUID As String) As String

        Dim Act As String = "Function Tab_AnlagenMesswerte.Read " & _GUID
        Try

            GUID = _GUID
            ' Starting with True means that a missing connection, an exception or an empty result
            ' all report no match.
            NoMatch = True

            ' When GetNewConnByTable returns Nothing, nothing is read and the method returns the
            ' string form of False.
            Dim cn As MySqlConnection = GetNewConnByTable("AnlagenMesswerte")
            If (Not IsNothing(cn)) Then
                Using (cn)

                    Dim Sql As String = "SELECT * FROM AnlagenMesswerte WHERE GUID = @GUID"

                    Using Cmd As New MySqlCommand(Sql, cn)
                        Cmd.Parameters.AddWithValue("@GUID", GUID)
                        Dim myReader As MySqlDataReader
                        Try

                            cn.Open()

                            myReader = Cmd.ExecuteReader()
                            ' Only the first row is used because of Exit Do. With several rows for
                            ' one GUID and no ORDER BY, which row wins depends on the database.
                            Do While myReader.Read()

                                MessID = col_int(myReader, "MessID")
                                AnlID = col_int(myReader, "AnlID")
                                ' Overwrites the requested GUID with the value stored in the row.
                                GUID = col_Str(myReader, "GUID", 0)
                                BerichtNr = col_int(myReader, "BerichtNr")
                                Belegart = col_Str(myReader, "Belegart", 0)
                                Datum = col_date(myReader, "Datum")
                                MitarbeiterNr = col_int(myReader, "MitarbeiterNr")
                                KurzBemerkung = col_Str(myReader, "KurzBemerkung", 0)
                                Bemerkung = col_Str(myReader, "Bemerkung", 0)


                                ' Reads columns Messw01 to Messw60 into Messw(1) to Messw(60); for
                                ' example, i = 12 reads "Messw12".
                                For i = 1 To MesswCount
                                    Messw(i) = col_Str(myReader, "Messw" & Format(i, "00"), 0)
                                Next

                                NoMatch = False
                                Exit Do
                            Loop
                            cn.Close()
                        Catch ex As Exception
                            WriteErrorLog(ex.Message & " " & ex.StackTrace)
                            cWSLog.WriteLog("", Act, "", 1, ex.Message, ex.StackTrace)
                        End Try
                    End Using
                End Using
            End If
        Catch ex As Exception
            WriteErrorLog(ex.Message & " " & ex.StackTrace)
            cWSLog.WriteLog("", Act, "", 1, ex.Message, ex.StackTrace)
        End Try

        Return Not NoMatch
    End Function

    ''' <summary>
    ''' MessID is not in the column list, so this object's MessID is never written and is not
    ''' refreshed after the insert. It returns False if no connection is available or the statement
    ''' fails.
    ''' </summary>
    Public Function insert() As Boolean

        Dim Act As String = "Function Tab_AnlagenMesswerte.insert "
        Dim B_OK As Boolean = False
        Try

            Dim cn As MySqlConnection = GetNewConnByTable(TableName)
            If (Not IsNothing(cn)) Then
                Using (cn)

                    Dim Sql As String = "INSERT INTO " & TableName & " " &
                                        "(`AnlID`, `GUID`, `BerichtNr`, `Belegart`, `Datum`, `MitarbeiterNr`, `KurzBemerkung`, `Bemerkung`, `Messw01`, `Messw02`, `Messw03`, `Messw04`, `Messw05`, `Messw06`, `Messw07`, `Messw08`, `Messw09`, `Messw10`, " &
                                        "`Messw11`, `Messw12`, `Messw13`, `Messw14`, `Messw15`, `Messw16`, `Messw17`, `Messw18`, `Messw19`, `Messw20`, `Messw21`, `Messw22`, `Messw23`, `Messw24`, `Messw25`, `Messw26`, `Messw27`, `Messw28`, `Messw29`, `Messw30`, " &
                                        "`Messw31`, `Messw32`, `Messw33`, `Messw34`, `Messw35`, `Messw36`, `Messw37`, `Messw38`, `Messw39`, `Messw40`, `Messw41`, `Messw42`, `Messw43`, `Messw44`, `Messw45`, `Messw46`, `Messw47`, `Messw48`, `Messw49`, `Messw50`, `Messw51`, `Messw52`, `Messw53`, `Messw54`, `Messw55`, `Messw56`, `Messw57`, `Messw58`, `Messw59`, `Messw60`) " &
                                        "VALUES " &
                                        "(@AnlID, @GUID, @BerichtNr, @Belegart, @Datum, @MitarbeiterNr, @KurzBemerkung, @Bemerkung, @Messw01, @Messw02, @Messw03, @Messw04, @Messw05, @Messw06, @Messw07, @Messw08, @Messw09, @Messw10, " &
                                        "@Messw11, @Messw12, @Messw13, @Messw14, @Messw15, @Messw16, @Messw17, @Messw18, @Messw19, @Messw20, @Messw21, @Messw22, @Messw23, @Messw24, @Messw25, @Messw26, @Messw27, @Messw28, @Messw29, @Messw30, " &
                                        "@Messw31, @Messw32, @Messw33, @Messw34, @Messw35, @Messw36, @Messw37, @Messw38, @Messw39, @Messw40, @Messw41, @Messw42, @Messw43, @Messw44, @Messw45, @Messw46, @Messw47, @Messw48, @Messw49, @Messw50, @Messw51, @Messw52, @Messw53, @Messw54, @Messw55, @Messw56, @Messw57, @Messw58, @Messw59, @Messw60)"


                    Using Cmd As New MySqlCommand(Sql, cn)
                        Cmd.Parameters.AddWithValue("@AnlID", AnlID)
                        ' GUID, Belegart, KurzBemerkung and each Messw value pass through c_left
                        ' with 36, 50, 40 and 50 respectively. Bemerkung is passed through as it
                        ' is.
                        Cmd.Parameters.AddWithValue("@GUID", c_left(GUID, 36))
                        Cmd.Parameters.AddWithValue("@BerichtNr", BerichtNr)
                        Cmd.Parameters.AddWithValue("@Belegart", c_left(Belegart, 50))
                        Cmd.Parameters.AddWithValue("@Datum", Datum)
                        Cmd.Parameters.AddWithValue("@MitarbeiterNr", MitarbeiterNr)
                        Cmd.Parameters.AddWithValue("@KurzBemerkung", c_left(KurzBemerkung, 40))
                        Cmd.Parameters.AddWithValue("@Bemerkung", Bemerkung)

                        ' The names built here, @Messw01 to @Messw60, must match the fixed
                        ' placeholder list in Sql, which holds only while MesswCount is 60.
                        For i = 1 To MesswCount
                            Cmd.Parameters.AddWithValue("@Messw" & Format(i, "00"), c_left(Messw(i), 50))
                        Next


                        Try
                            cn.Open()
                            Cmd.ExecuteScalar()
                            cn.Close()
                            B_OK = True
                        Catch ex As Exception
                            If (Not cn.State = ConnectionState.Closed) Then cn.Close()
                            WriteErrorLog(ex.Message & " " & ex.StackTrace)
                            cWSLog.WriteLog("", Act, "", 1, ex.Message, ex.StackTrace)
                            ' Returning from inside the Using blocks still disposes Cmd and cn.
                            Return False
                        End Try

                    End Using
                End Using
            End If
        Catch ex As Exception
            WriteErrorLog(ex.Message & " " & ex.StackTrace)
            cWSLog.WriteLog("", Act, "", 1, ex.Message, ex.StackTrace)
        End Try

        Return B_OK

    End Function

    ''' <summary>
    ''' Writes every column except MessID into all rows whose GUID matches. It returns True even
    ''' when no row matched, because the affected-row count is never checked.
    ''' </summary>
    Public Function update() As Boolean

        Dim Act As String = "Function Tab_AnlagenMesswerte.update "
        Dim B_OK As Boolean = False
        Try
            Dim cn As MySqlConnection = GetNewConnByTable(TableName)
            If (Not IsNothing(cn)) Then
                Using (cn)

                    Dim Sql As String = "UPDATE " & TableName & " SET  " &
                                        "AnlID=@AnlID, GUID=@GUID, BerichtNr=@BerichtNr, Belegart=@Belegart, Datum=@Datum, MitarbeiterNr=@MitarbeiterNr, KurzBemerkung=@KurzBemerkung, Bemerkung=@Bemerkung, Messw01=@Messw01, Messw02=@Messw02, Messw03=@Messw03, Messw04=@Messw04, Messw05=@Messw05, Messw06=@Messw06, Messw07=@Messw07, Messw08=@Messw08, Messw09=@Messw09, Messw10=@Messw10, " &
                                        "Messw11=@Messw11, Messw12=@Messw12, Messw13=@Messw13, Messw14=@Messw14, Messw15=@Messw15, Messw16=@Messw16, Messw17=@Messw17, Messw18=@Messw18, Messw19=@Messw19, Messw20=@Messw20, Messw21=@Messw21, Messw22=@Messw22, Messw23=@Messw23, Messw24=@Messw24, Messw25=@Messw25, Messw26=@Messw26, Messw27=@Messw27, Messw28=@Messw28, Messw29=@Messw29, Messw30=@Messw30, " &
                                        "Messw31=@Messw31, Messw32=@Messw32, Messw33=@Messw33, Messw34=@Messw34, Messw35=@Messw35, Messw36=@Messw36, Messw37=@Messw37, Messw38=@Messw38, Messw39=@Messw39, Messw40=@Messw40, Messw41=@Messw41, Messw42=@Messw42, Messw43=@Messw43, Messw44=@Messw44, Messw45=@Messw45, Messw46=@Messw46, Messw47=@Messw47, Messw48=@Messw48, Messw49=@Messw49, Messw50=@Messw50, Messw51=@Messw51, Messw52=@Messw52, Messw53=@Messw53, Messw54=@Messw54, Messw55=@Messw55, Messw56=@Messw56, Messw57=@Messw57, Messw58=@Messw58, Messw59=@Messw59, Messw60=@Messw60 " &
                                        " WHERE GUID = @GUID"


                    Using Cmd As New MySqlCommand(Sql, cn)
                        Cmd.Parameters.AddWithValue("@AnlID", AnlID)
                        ' The same @GUID value serves both SET and WHERE, so update can never
                        ' change a row's GUID. To move a measurement to another GUID, a new insert
                        ' is needed.
                        Cmd.Parameters.AddWithValue("@GUID", c_left(GUID, 36))
                        Cmd.Parameters.AddWithValue("@BerichtNr", BerichtNr)
                        Cmd.Parameters.AddWithValue("@Belegart", c_left(Belegart, 50))
                        Cmd.Parameters.AddWithValue("@Datum", Datum)
                        Cmd.Parameters.AddWithValue("@MitarbeiterNr", MitarbeiterNr)
                        Cmd.Parameters.AddWithValue("@KurzBemerkung", c_left(KurzBemerkung, 40))
                        Cmd.Parameters.AddWithValue("@Bemerkung", Bemerkung)

                        For i = 1 To MesswCount
                            Cmd.Parameters.AddWithValue("@Messw" & Format(i, "00"), c_left(Messw(i), 50))
                        Next


                        Try
                            cn.Open()
                            Cmd.ExecuteScalar()
                            cn.Close()
                            B_OK = True
                        Catch ex As Exception
                            If (Not cn.State = ConnectionState.Closed) Then cn.Close()
                            WriteErrorLog(ex.Message & " " & ex.StackTrace)
                            cWSLog.WriteLog("", Act, "", 1, ex.Message, ex.StackTrace)
                            ' On failure the connection is closed before returning, and the Using
                            ' blocks dispose the command and connection on the way out.
                            Return False
                        End Try

                    End Using
                End Using
            End If
        Catch ex As Exception
            WriteErrorLog(ex.Message & " " & ex.StackTrace)
            cWSLog.WriteLog("", Act, "", 1, ex.Message, ex.StackTrace)
        End Try

        Return B_OK

    End Function


End Class

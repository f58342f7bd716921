' Holds MySQL helpers: turning a string array into one delimited string and back, creating
' connections, looking up a row's ID by a field value, and reading a nullable text column. The ID
' lookups return -1 when nothing is found or an error occurs, and Tab_AnlagenTypen uses col_Str to
' copy reader columns into its fields.
Imports MySql.Data.MySqlClient
Partial Module modDB

#Region "store for mysql only"
    ' speichern von array in einem string durch | getrennt
    ' für MySQL
    Public Function array2txt(ByVal My_Array() As String, ByVal delimiter As String) As String
        Dim ret As String = ""
        Dim i As Integer = 0

        If IsNothing(My_Array) = True Then Return ret
        If My_Array.Length = 0 Then Return ret

        ' The delimiter is written before each element, so {"a","b"} with "|" gives "|a|b";
        ' Nothing or an empty array gives "".
        Do Until i = My_Array.Length
            ret = ret & delimiter & My_Array(i)
            i += 1
        Loop
        Return ret
    End Function

    Public Function txt2array(ByVal My_Text As String, ByVal delimiter As String) As String()
        Dim ret() As String = {}
        Dim i As Integer = 0
        If IsNothing(My_Text) = True Then Return ret
        If My_Text.Trim = "" Then Return ret
        ' Split keeps empty parts, so "|a|b" from array2txt comes back as {"", "a", "b"} with a
        ' leading empty element; Nothing, empty or blank text gives an empty array.
        ret = Split(My_Text, delimiter)
        Return ret
    End Function

    Public Function GetNewConn() As MySqlConnection
        ' Returns an unopened connection; the caller opens it and disposes of it.
        Return New MySqlConnection(connection_string)
    End Function

    Public Function GetKEY_ID_byPName(ByVal TableName As String, ByVal FieldName As String, ByVal FieldValue As String) As Integer
        Dim ret As Integer = -1
        Dim _ConString As String = connection_string ' PN Basis 

        ' An empty value returns -1 without running a query.
        If FieldValue = "" Then Return ret

        ' Only FieldValue is bound as a parameter; TableName and FieldName go into the text
        ' exactly as given.
        Dim strSQL As String = "SELECT [" & TableName & "].[ID]" & _
            " FROM [" & TableName & "]" & _
            " WHERE ([" & TableName & "].[" & FieldName & "]=@FieldValue)"
        Using Con As New MySqlConnection(_ConString)
            Dim Cmd As New MySqlCommand
            Dim DR As MySqlDataReader ' Leer

            Try
                With Cmd
                    .CommandText = strSQL
                    .Connection = Con
                    .Parameters.AddWithValue("@FieldValue", FieldValue)
                End With
                Con.Open() ' DB-Verbindung wird offen gehalten

                DR = Cmd.ExecuteReader

                While (DR.Read())
                    ' The first matching row's ID is taken; any exception is swallowed and leaves
                    ' -1.
                    ret = DR.Item("ID")
                    Exit While
                End While
                Con.Close() ' wieder schliessen!
            Catch ex As Exception

            End Try
        End Using

        Return ret
    End Function

    Public Function GetKEY_ID_byPN_AuftrNr(ByVal TableName As String, ByVal AuftrNr As String) As Integer
        Dim ret As Integer = -1
        ' Uses connection_string_PN_SQL rather than connection_string, and has no check for an
        ' empty value.
        Dim _ConString As String = connection_string_PN_SQL ' PN Basis 

        Dim strSQL As String = "SELECT [" & TableName & "].[ID]" & _
            " FROM [" & TableName & "]" & _
            " WHERE ([" & TableName & "].[AuftrNr]=@AuftrNr)"
        Using Con As New MySqlConnection(_ConString)
            Dim Cmd As New MySqlCommand
            Dim DR As MySqlDataReader ' Leer

            Try
                With Cmd
                    .CommandText = strSQL
                    .Connection = Con
                    .Parameters.AddWithValue("@AuftrNr", AuftrNr)
                End With
                Con.Open() ' DB-Verbindung wird offen gehalten

                DR = Cmd.ExecuteReader

                While (DR.Read())
                    ret = DR.Item("ID")
                    Exit While
                End While
                Con.Close() ' wieder schliessen!
            Catch ex As Exception

            End Try
        End Using

        Return ret
    End Function

#End Region

    Public Function col_Str(ByVal DR As MySqlDataReader, ByVal Colname As String, ByVal Default_Return As String) As String
        Dim ret As String
        ret = Default_Return
        ' GetOrdinal throws for an unknown column name, and Tab_AnlagenTypen.Read catches and logs
        ' that; a NULL value returns Default_Return unchanged.
        If DR.IsDBNull(DR.GetOrdinal(Colname)) = False Then
            ret = CType(DR.Item(Colname), String)
        End If
        Return ret
    End Function
End Module

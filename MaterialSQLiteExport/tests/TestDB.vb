Imports MySql.Data.MySqlClient
Imports System.Data.SQLite

Public Module TestDB
    ''' <summary>
    ''' Runs one statement on a MariaDB database of Einst.ini, the values bound as @p0, @p1, ...
    ''' </summary>
    Public Sub MySqlExec(database As String, sql As String, ParamArray values() As Object)
        Using conn As New MySqlConnection(cEinst.GetConnStr(database))
            conn.Open()
            Using cmd As New MySqlCommand(sql, conn)
                For i = 0 To values.Length - 1
                    cmd.Parameters.AddWithValue("@p" & i, values(i))
                Next
                cmd.ExecuteNonQuery()
            End Using
        End Using
    End Sub

    ''' <summary>
    ''' The rows of a query on a SQLite file, each row's columns joined by "|".
    ''' </summary>
    Public Function SQLiteRows(file As String, sql As String) As List(Of String)
        Dim rows As New List(Of String)
        Using conn As New SQLiteConnection("Data Source=" & file & ";")
            conn.Open()
            Using cmd As New SQLiteCommand(sql, conn)
                Using r = cmd.ExecuteReader()
                    While r.Read()
                        Dim values(r.FieldCount - 1) As Object
                        r.GetValues(values)
                        rows.Add(String.Join("|", values))
                    End While
                End Using
            End Using
        End Using
        Return rows
    End Function

    Public Function NewTempFile(prefix As String, extension As String) As String
        Return IO.Path.Combine(IO.Path.GetTempPath(), prefix & "_" & Guid.NewGuid.ToString & extension)
    End Function
End Module

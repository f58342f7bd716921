Imports System.Data.SQLite

Public Class ExpKundenTests
    <Fact>
    Public Sub Exp_Kdn_CreateDB_builds_the_five_tables()
        cEinst.ExpSQLiteDB = IO.Path.Combine(IO.Path.GetTempPath(), "createdb_" & Guid.NewGuid.ToString & ".db")
        Using conn As SQLiteConnection = GetSQLiteConn()
            modExpKunden.Exp_Kdn_CreateDB(conn)
            conn.Open()
            Using cmd As New SQLiteCommand("SELECT name FROM sqlite_master WHERE type = 'table' ORDER BY name", conn)
                Dim names As New List(Of String)
                Using r = cmd.ExecuteReader()
                    While r.Read()
                        names.Add(r.GetString(0))
                    End While
                End Using
                Assert.Equal({"Anlagen", "AnlagenMesswerte", "AnlagenTypen", "Kdn", "KdnObj"}, names.ToArray)
            End Using
        End Using
    End Sub
End Class

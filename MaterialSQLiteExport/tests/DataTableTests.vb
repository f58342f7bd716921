Imports MySql.Data.MySqlClient

Public Class DataTableTests
    <Fact>
    Public Sub AddRow_reports_the_row_it_added()
        Dim anlagen As New Mob_AnlagenDT
        Dim messwerte As New Mob_AnlagenMesswerteDT

        ' AddRow returns True for the row it appends, and each table's dt then holds exactly that
        ' one row.
        Assert.True(anlagen.AddRow(New Mob_Anlagen With {.AnlGUID = "g1"}))
        Assert.True(messwerte.AddRow(New Mob_AnlagenMesswerte With {.MesswGUID = "m1"}))

        Assert.Equal(1, anlagen.dt.Rows.Count)
        Assert.Equal(1, messwerte.dt.Rows.Count)
    End Sub

    <Fact>
    Public Sub col_lng_keeps_a_value_beyond_Int32()
        Dim table As New DataTable
        table.Columns.Add("Wert", GetType(Long))
        ' 5000000000 is above the Int32 maximum of 2147483647, so any narrowing to Integer would
        ' throw, and col_lng would then quietly return 0.
        Assert.Equal(5000000000L, col_lng(table.Rows.Add(5000000000L), "Wert"))

        ' The reader case needs the settings loaded and a MySQL server that can be reached.
        Assert.True(cEinst.Read_All())
        Using conn As New MySqlConnection(cEinst.GetConnStr(cEinst.MySQL_DB_Adressen))
            conn.Open()
            Using reader = New MySqlCommand("SELECT 5000000000 AS Wert", conn).ExecuteReader()
                reader.Read()
                Assert.Equal(5000000000L, col_lng(reader, "Wert"))
            End Using
        End Using
    End Sub
End Class

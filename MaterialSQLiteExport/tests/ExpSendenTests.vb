''' <summary>
''' Tests Exp_Senden, which uploads the zip at cEinst.ExpSQLiteZip to cEinst.WS_URL with the
''' configured user and password. The shared fixture answers at its Url, records each upload as a
''' line that WaitFor reads back, and stores the received file in its Folder. The Collection
''' attribute keeps the tests that share the fixture from running in parallel.
''' </summary>
<Collection("StandIn")>
Public Class ExpSendenTests
    Private ReadOnly StandIn As StandInFixture

    Public Sub New(fixture As StandInFixture)
        StandIn = fixture
        cEinst.WS_URL = StandInFixture.Url
        cEinst.WS_User = "export"
        cEinst.WS_PW = "export"
        ' A GUID in the zip name lets WaitFor pick out this test's upload only.
        cEinst.ExpSQLiteZip = IO.Path.Combine(IO.Path.GetTempPath(), "kunden_" & Guid.NewGuid.ToString & ".zip")
        ' An upper bound of 200000 gives 200001 bytes, filled from seed 7 so the content is the
        ' same on every run.
        Dim data(200000) As Byte
        Dim rnd As New Random(7)
        rnd.NextBytes(data)
        IO.File.WriteAllBytes(cEinst.ExpSQLiteZip, data)
    End Sub

    <Fact>
    Public Sub Exp_Senden_delivers_the_zip_with_Info_Adressen()
        Assert.True(modExpKunden.Exp_Senden())

        Dim sName As String = IO.Path.GetFileName(cEinst.ExpSQLiteZip)
        Dim line As String = StandIn.WaitFor("FileName=" & sName)
        Assert.Contains("Info=Adressen", line)
        Assert.Contains("Name=material", line)
        Assert.Equal(IO.File.ReadAllBytes(cEinst.ExpSQLiteZip), IO.File.ReadAllBytes(IO.Path.Combine(StandIn.Folder, sName)))
    End Sub

    <Fact>
    Public Sub Exp_Senden_with_a_wrong_password_returns_False_and_logs_the_error()
        Dim errorTxt As String = IO.Path.Combine(ApplicationPath(), "Error.txt")
        IO.File.Delete(errorTxt)
        cEinst.WS_PW = "falsch"

        Assert.False(modExpKunden.Exp_Senden())

        Assert.Contains("Benutzer oder Passwort ist falsch", IO.File.ReadAllText(errorTxt))
        ' With the wrong password, no file reaches the fixture's folder.
        Assert.False(IO.File.Exists(IO.Path.Combine(StandIn.Folder, IO.Path.GetFileName(cEinst.ExpSQLiteZip))))
    End Sub

    <Fact>
    Public Sub The_program_exports_customers_to_any_other_name_in_a_folder_named_format()
        Dim folder As String = NewTempFile("format", "")
        IO.Directory.CreateDirectory(folder)
        Dim zip As String = IO.Path.Combine(folder, "kunden_" & Guid.NewGuid.ToString("N") & ".zip")

        RunProgram(New Dictionary(Of String, String) From {
            {"ExpSQLiteDB", IO.Path.Combine(folder, "kunden.sqlite")}, {"ExpSQLiteZip", zip}, {"WS_URL", StandInFixture.Url}})

        Assert.Contains("Info=Adressen", StandIn.WaitFor("FileName=" & IO.Path.GetFileName(zip)))
    End Sub
End Class

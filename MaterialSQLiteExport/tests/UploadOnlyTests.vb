<Collection("StandIn")>
Public Class UploadOnlyTests
    Private ReadOnly StandIn As StandInFixture

    Public Sub New(fixture As StandInFixture)
        StandIn = fixture
    End Sub

    <Fact>
    Public Sub The_program_with_a_zip_name_uploads_material_zip_and_closes()
        Dim exportFolder As String = IO.Path.Combine(IO.Path.GetTempPath(), "upload_" & Guid.NewGuid.ToString)
        IO.Directory.CreateDirectory(exportFolder)
        ' The upper bound is inclusive, so this holds 100001 bytes; seed 3 makes the content
        ' repeatable.
        Dim data(100000) As Byte
        Dim rnd As New Random(3)
        rnd.NextBytes(data)
        IO.File.WriteAllBytes(IO.Path.Combine(exportFolder, "material.zip"), data)

        RunProgram(New Dictionary(Of String, String) From {
            {"ExpSQLiteDB", IO.Path.Combine(exportFolder, "upload.zip")}, {"WS_URL", StandInFixture.Url}})

        Dim line As String = StandIn.WaitFor("FileName=material.zip")
        Assert.Contains("Name=material", line)
        Assert.Equal(data, IO.File.ReadAllBytes(IO.Path.Combine(StandIn.Folder, "material.zip")))
    End Sub
End Class

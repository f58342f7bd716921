''' <summary>
''' Exercises IniFile on a fresh temp file. It covers writing, overwriting and reading keys, the
''' default for a missing key or section, and removing one key or a whole section.
''' </summary>
Public Class IniFileTests
    <Fact>
    Public Sub WriteValue_ReadValue_and_RemoveKey_work_on_the_file()
        Dim sFile As String = IO.Path.Combine(IO.Path.GetTempPath(), "ini_" & Guid.NewGuid.ToString & ".ini")
        Dim Ini As New IniFile(sFile)

        Assert.True(Ini.WriteValue("Einst", "Server", "localhost"))
        Assert.True(Ini.WriteValue("Einst", "Port", "3306"))
        ' Writing Server again replaces its value, so it reads "db1", and Port is left as it was.
        Assert.True(Ini.WriteValue("Einst", "Server", "db1"))
        Assert.Equal("db1", Ini.ReadValue("Einst", "Server"))
        Assert.Equal("3306", Ini.ReadValue("Einst", "Port"))
        Assert.Equal("nix", Ini.ReadValue("Einst", "User", "nix"))
        Assert.Equal("nix", Ini.ReadValue("Andere", "Server", "nix"))

        Assert.True(Ini.RemoveKey("Einst", "Server"))
        ' A removed key reads as "" when no default is given.
        Assert.Equal("", Ini.ReadValue("Einst", "Server"))
        Assert.Equal("3306", Ini.ReadValue("Einst", "Port"))

        Assert.True(Ini.RemoveSection("Einst"))
        Assert.Equal("", Ini.ReadValue("Einst", "Port"))
    End Sub
End Class

' Gives access to one INI-style file through the ANSI kernel32 profile-string functions, keyed by
' section and key. The constructor creates the file empty if it is missing and stores its path in
' Path, which all other members use. Reads return Nothing, and writes or removals return False,
' when Path is empty or the file no longer exists. Save copies the file and, unless JustCopy is
' set, redirects Path to the copy, while Delete removes the current file and reports whether it is
' gone.
Imports System.IO
Imports System.Runtime.InteropServices
Public Class IniFile
    Protected Declare Ansi Function GetPrivateProfileString Lib "kernel32" Alias "GetPrivateProfileStringA" (ByVal lpApplicationName As String, ByVal lpKeyName As String, ByVal lpDefault As String, ByVal lpReturnedString As String, ByVal nSize As Integer, ByVal lpFileName As String) As Integer
    Protected Declare Ansi Function WritePrivateProfileString Lib "kernel32" Alias "WritePrivateProfileStringA" (ByVal lpApplicationName As String, ByVal lpKeyName As String, <MarshalAs(UnmanagedType.LPStr)> ByVal lpString As String, ByVal lpFileName As String) As Integer
    ''' <summary>
    ''' Aliased to WritePrivateProfileStringA with integer arguments, so zero key and value are
    ''' passed as null pointers, which tells the API to delete the entire section.
    ''' </summary>
    Protected Declare Ansi Function DeletePrivateProfileSection Lib "kernel32" Alias "WritePrivateProfileStringA" (ByVal Section As String, ByVal NoKey As Integer, ByVal NoSetting As Integer, ByVal FileName As String) As Integer
    Public Property Path As String

    Public Sub New(ByVal FilePath As String)
        If FilePath = "" Then Throw New Exception("Dateipfad ist leer")
        If Not IO.File.Exists(FilePath) Then
            ' Creating the empty file up front lets the File.Exists guards in the other methods
            ' succeed.
            Call (File.CreateText(FilePath)).Close()
        End If
        Path = FilePath
    End Sub

    Public Function ReadValue(ByVal Section As String, ByVal Key As String, Optional ByVal DefaultValue As String = "", Optional ByVal BufferSize As Integer = 1024) As String
        If Path = "" Or Not IO.File.Exists(Path) Then Return Nothing

        Dim Data As String = Space(BufferSize)
        Dim Length As Integer = GetPrivateProfileString(Section, Key, DefaultValue, Data, BufferSize, Path)
        ' The return value is the number of characters copied, so Left drops the space padding;
        ' values of BufferSize characters or more come back truncated.
        Return Left(Data, Length)
    End Function
    Public Function WriteValue(ByVal Section As String, ByVal Key As String, ByVal Value As String) As Boolean
        If Path = "" Or Not IO.File.Exists(Path) Then Return False
        Return WritePrivateProfileString(Section, Key, Value, Path) <> 0
    End Function
    Public Function RemoveKey(ByVal Section As String, ByVal Key As String) As Boolean
        If Path = "" Or Not IO.File.Exists(Path) Then Return False
        ' A null value string makes the API remove the key.
        Return WritePrivateProfileString(Section, Key, vbNullString, Path) <> 0
    End Function
    Public Function RemoveSection(ByVal Section As String) As Boolean
        If Path = "" Or Not IO.File.Exists(Path) Then Return False
        Return DeletePrivateProfileSection(Section, Nothing, Nothing, Path) <> 0
    End Function
    Public Function Save(ByVal TargetPath As String, Optional ByVal JustCopy As Boolean = False) As Boolean
        If Path = "" Or Not IO.Directory.Exists(IO.Path.GetDirectoryName(Path)) Then Return False
        ' File.Copy is called without the overwrite flag, so an existing TargetPath raises an
        ' exception that propagates to the caller.
        IO.File.Copy(Path, TargetPath)
        If IO.File.Exists(TargetPath) Then
            If Not JustCopy Then Path = TargetPath
            Return True
        Else
            Return False
        End If
    End Function
    Public Function Delete() As Boolean
        If Path = "" Then Return False
        If IO.File.Exists(Path) Then IO.File.Delete(Path)
        Return Not IO.File.Exists(Path)
    End Function

End Class

' Reads and writes INI values through the Windows kernel32 profile-string functions, using the
' file named in path. IniWriteValue falls back to GlobalModule.Defaultinipath when path is empty
' and first creates an empty file if none exists. IniReadValue uses path as it stands.
Imports System.IO
Imports System.Text
Imports System.Runtime.InteropServices
Namespace Ini
Public Class IniFile
    Public path As String


    <DllImport("kernel32")> _
    Private Shared Function WritePrivateProfileString( _
        ByVal section As String, _
        ByVal key As String, _
        ByVal val As String, _
        ByVal filePath As String) As Long
    End Function

    <DllImport("kernel32")> _
    Private Shared Function GetPrivateProfileString( _
        ByVal section As String, _
        ByVal key As String, _
        ByVal def As String, _
        ByVal retVal As StringBuilder, _
        ByVal size As Integer, _
        ByVal filePath As String) As Integer
    End Function

    Public Sub New()

    End Sub

    Public Sub New(ByVal INIPath As String)
        path = INIPath
    End Sub


    Public Sub IniWriteValue(ByVal Section As String, _
           ByVal Key As String, ByVal Value As String)
        If path = "" Then path = Defaultinipath
        If Not File.Exists(path) Then
            File.Create(path).Dispose()
        End If
        WritePrivateProfileString(Section, Key, Value, path)

    End Sub


    Public Function IniReadValue(ByVal Section As String, _
           ByVal Key As String) As String

        ' The 255-character buffer cuts values off at 254 characters, and a missing section or key
        ' returns "" through the default argument.
        Dim temp As New StringBuilder(255)
        Dim I As Integer = GetPrivateProfileString(Section, _
               Key, "", temp, 255, path)

        Return temp.ToString()

    End Function

End Class
End Namespace

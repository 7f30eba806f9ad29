Imports System.IO

''' <summary>
''' Reads a Windows-style INI file: [section] headers and key=value lines, names matched ignoring
''' case. A missing file, section or key reads as "", False or 0.
''' </summary>
Public Class INIReader
    Private iniPath As String

    Public Sub New(ByVal path As String)
        iniPath = path
    End Sub

    Public Function ReadString(ByVal section As String, ByVal key As String) As String
        Dim inSection As Boolean = False
        If Not File.Exists(iniPath) Then
            Return ""
        End If
        For Each line As String In File.ReadAllLines(iniPath)
            line = line.Trim()
            Dim equalsAt As Integer = line.IndexOf("=")
            If line.StartsWith("[") AndAlso line.EndsWith("]") Then
                inSection = String.Equals(line.Substring(1, line.Length - 2).Trim(), section, StringComparison.OrdinalIgnoreCase)
            ElseIf inSection AndAlso equalsAt > 0 AndAlso String.Equals(line.Substring(0, equalsAt).Trim(), key, StringComparison.OrdinalIgnoreCase) Then
                Return line.Substring(equalsAt + 1).Trim()
            End If
        Next
        Return ""
    End Function

    ''' <summary>
    ''' True for "True" in any case and for "1".
    ''' </summary>
    Public Function ReadBoolean(ByVal section As String, ByVal key As String) As Boolean
        Dim value As String = ReadString(section, key)
        Return value.ToLower() = "true" OrElse value = "1"
    End Function

    Public Function ReadInteger(ByVal section As String, ByVal key As String) As Integer
        Dim value As Integer = 0
        Integer.TryParse(ReadString(section, key), value)
        Return value
    End Function
End Class

' Replacement for EasyIni, the small INI file library that the game reads and writes its
' settings with; no registry serves it. Plain INI text: [SECTION] lines and key=value lines.
Imports System.IO

Namespace EasyIni

    Public Class EasyIni

        Private ReadOnly fPath As String

        ' The [section] the values are read from and written to.
        Public Property INIAppName As String

        Public Sub New(ByVal pPath As String)
            fPath = pPath
        End Sub

        ' The value under the section, or "" where the file, section or key is missing.
        Public Function EasyGetVal(ByVal pKey As String) As String
            Dim lines As List(Of String) = ReadLines()
            Dim i As Integer = FindKey(lines, pKey)
            If i = -1 Then Return ""
            Return lines(i).Substring(lines(i).IndexOf("="c) + 1).Trim()
        End Function

        ' Writes or replaces key=value, adding the file or the section where missing.
        Public Sub EasySetVal(ByVal pKey As String, ByVal pValue As String)
            Dim lines As List(Of String) = ReadLines()
            Dim i As Integer = FindKey(lines, pKey)
            If i <> -1 Then
                lines(i) = pKey & "=" & pValue
            Else
                Dim s As Integer = lines.FindIndex(Function(l) l.Trim().Equals("[" & INIAppName & "]", StringComparison.OrdinalIgnoreCase))
                If s = -1 Then
                    lines.Add("[" & INIAppName & "]")
                    s = lines.Count - 1
                End If
                lines.Insert(s + 1, pKey & "=" & pValue)
            End If
            File.WriteAllLines(fPath, lines)
        End Sub

        Private Function ReadLines() As List(Of String)
            If Not File.Exists(fPath) Then Return New List(Of String)
            Return New List(Of String)(File.ReadAllLines(fPath))
        End Function

        ' The index of the key's line within the section, or -1.
        Private Function FindKey(ByVal lines As List(Of String), ByVal pKey As String) As Integer
            Dim inSection As Boolean = False
            For i As Integer = 0 To lines.Count - 1
                Dim t As String = lines(i).Trim()
                If t.StartsWith("[") Then
                    inSection = t.Equals("[" & INIAppName & "]", StringComparison.OrdinalIgnoreCase)
                ElseIf inSection AndAlso t.Contains("=") AndAlso
                    t.Substring(0, t.IndexOf("="c)).Trim().Equals(pKey, StringComparison.OrdinalIgnoreCase) Then
                    Return i
                End If
            Next
            Return -1
        End Function

    End Class

End Namespace

' Reads and writes keys of an ini file ("[Section]" headers and "Key=Value" lines) in managed
' code. Each call reads the file afresh; Write rewrites the whole file, adding the section or key
' when it is missing.
Imports System.IO

Public Class IniReader

    Dim stFile As String

    Public Sub New(ByVal FileName As String)
        stFile = FileName
    End Sub

    ''' <summary>
    ''' Returns the index of the first Key=Value line in Section whose trimmed key matches Key
    ''' ignoring case, or -1. SectionEnd gets the index just after the section's header or its last
    ''' non-blank line before the match, so for "[A]", "x=1", "", "[B]" it is 2 and an insert lands
    ''' before the blank line. It stays -1 when no header matches.
    ''' </summary>
    Private Function FindKey(ByVal lines As List(Of String), ByVal Section As String, ByVal Key As String, ByRef SectionEnd As Integer) As Integer
        Dim blInSection As Boolean = False
        SectionEnd = -1

        For i As Integer = 0 To lines.Count - 1
            Dim stLine As String = lines(i).Trim
            If stLine.StartsWith("[") And stLine.EndsWith("]") Then
                blInSection = String.Equals(stLine.Substring(1, stLine.Length - 2).Trim, Section, StringComparison.OrdinalIgnoreCase)
                If blInSection Then SectionEnd = i + 1
            ElseIf blInSection Then
                If stLine <> "" Then SectionEnd = i + 1
                If stLine.Contains("=") AndAlso String.Equals(stLine.Substring(0, stLine.IndexOf("=")).Trim, Key, StringComparison.OrdinalIgnoreCase) Then Return i
            End If
        Next

        Return -1
    End Function

    Private Function ReadLines() As List(Of String)
        If File.Exists(stFile) Then Return New List(Of String)(File.ReadAllLines(stFile))
        Return New List(Of String)
    End Function

    Public Function ReadString(ByVal Section As String, ByVal Key As String, ByVal DefaultValue As String) As String
        Dim lines As List(Of String) = ReadLines()
        ' The 0 only fills the ByRef SectionEnd, which a read does not use.
        Dim i As Integer = FindKey(lines, Section, Key, 0)
        If i = -1 Then Return DefaultValue
        Return lines(i).Substring(lines(i).IndexOf("=") + 1).Trim
    End Function

    Public Function ReadInteger(ByVal Section As String, ByVal Key As String, ByVal DefaultValue As Integer) As Integer
        Dim stValue As String = ReadString(Section, Key, "")
        ' A missing key gives "", which is not numeric and yields the default. CInt rounds a
        ' fraction to even, so "12.5" gives 12.
        If IsNumeric(stValue) Then Return CInt(stValue)
        Return DefaultValue
    End Function

    Public Function ReadBoolean(ByVal Section As String, ByVal Key As String, ByVal DefaultValue As Boolean) As Boolean
        Dim stValue As String = ReadString(Section, Key, "")
        Dim blValue As Boolean
        ' Only "True" or "False" in any case parse; "1" or "yes" gives the default.
        If Boolean.TryParse(stValue, blValue) Then Return blValue
        Return DefaultValue
    End Function

    Public Sub Write(ByVal Section As String, ByVal Key As String, ByVal Value As String)
        Dim lines As List(Of String) = ReadLines()
        Dim inSectionEnd As Integer
        Dim i As Integer = FindKey(lines, Section, Key, inSectionEnd)

        If i <> -1 Then
            ' The line is rebuilt from Key as passed, replacing the key's original spelling and
            ' spacing.
            lines(i) = Key & "=" & Value
        ElseIf inSectionEnd <> -1 Then
            lines.Insert(inSectionEnd, Key & "=" & Value)
        Else
            ' A missing file or section is appended at the end as a new header followed by the
            ' key.
            lines.Add("[" & Section & "]")
            lines.Add(Key & "=" & Value)
        End If

        File.WriteAllLines(stFile, lines.ToArray)
    End Sub

    Public Sub Write(ByVal Section As String, ByVal Key As String, ByVal Value As Integer)
        Write(Section, Key, Value.ToString)
    End Sub

    Public Sub Write(ByVal Section As String, ByVal Key As String, ByVal Value As Boolean)
        Write(Section, Key, Value.ToString)
    End Sub

End Class

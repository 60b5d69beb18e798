Imports System.IO

Namespace Global.GisIniFile

    ''' <summary>
    ''' Reads and writes one entry of an INI text file: [Section] lines, then Entry=Value lines;
    ''' names in any case, lines that start with ; are comments.
    ''' </summary>
    Public Class GetPut

        Public FileName As String = String.Empty
        Public SectionName As String = String.Empty
        Public EntryName As String = String.Empty
        Public DefaultValue As String = String.Empty

        ''' <summary>The names of the file's sections, in file order (none when the file is missing).</summary>
        Public ReadOnly Property Sections As List(Of String)
            Get
                Dim names As New List(Of String)
                If Not File.Exists(FileName) Then Return names
                For Each rawLine As String In File.ReadAllLines(FileName)
                    Dim line As String = rawLine.Trim()
                    If line.StartsWith("[") AndAlso line.EndsWith("]") Then names.Add(line.Substring(1, line.Length - 2).Trim())
                Next
                Return names
            End Get
        End Property

        ''' <summary>The entry's value, or DefaultValue when the file, section or entry is missing.</summary>
        Public ReadOnly Property GetValue As String
            Get
                If Not File.Exists(FileName) Then Return DefaultValue
                Dim inSection As Boolean = False
                For Each rawLine As String In File.ReadAllLines(FileName)
                    Dim line As String = rawLine.Trim()
                    If line.StartsWith("[") AndAlso line.EndsWith("]") Then
                        inSection = String.Equals(line.Substring(1, line.Length - 2).Trim(), SectionName, StringComparison.OrdinalIgnoreCase)
                    ElseIf inSection AndAlso Not line.StartsWith(";") Then
                        Dim eq As Integer = line.IndexOf("="c)
                        If eq > 0 AndAlso String.Equals(line.Substring(0, eq).Trim(), EntryName, StringComparison.OrdinalIgnoreCase) Then
                            Return line.Substring(eq + 1).Trim()
                        End If
                    End If
                Next
                Return DefaultValue
            End Get
        End Property

        ''' <summary>
        ''' Writes the entry's value, adding the entry at the end of its section, or the section at
        ''' the end of the file, where they are missing.
        ''' </summary>
        Public Sub PutValue(ByVal p_value As String)
            Dim lines As New List(Of String)
            If File.Exists(FileName) Then lines.AddRange(File.ReadAllLines(FileName))
            Dim insertAt As Integer = -1
            For i As Integer = 0 To lines.Count - 1
                Dim line As String = lines(i).Trim()
                If line.StartsWith("[") AndAlso line.EndsWith("]") Then
                    If insertAt >= 0 Then Exit For
                    If String.Equals(line.Substring(1, line.Length - 2).Trim(), SectionName, StringComparison.OrdinalIgnoreCase) Then insertAt = i + 1
                ElseIf insertAt >= 0 AndAlso line <> String.Empty Then
                    Dim eq As Integer = line.IndexOf("="c)
                    If eq > 0 AndAlso String.Equals(line.Substring(0, eq).Trim(), EntryName, StringComparison.OrdinalIgnoreCase) Then
                        lines(i) = EntryName & "=" & p_value
                        File.WriteAllLines(FileName, lines)
                        Return
                    End If
                    insertAt = i + 1
                End If
            Next
            If insertAt < 0 Then
                lines.Add("[" & SectionName & "]")
                insertAt = lines.Count
            End If
            lines.Insert(insertAt, EntryName & "=" & p_value)
            File.WriteAllLines(FileName, lines)
        End Sub

    End Class

End Namespace

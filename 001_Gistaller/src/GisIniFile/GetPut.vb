Imports System.IO

Namespace Global.GisIniFile

    ''' <summary>
    ''' Reads one entry of an INI text file: [Section] lines, then Entry=Value lines; names in any
    ''' case, lines that start with ; are comments.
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

    End Class

End Namespace

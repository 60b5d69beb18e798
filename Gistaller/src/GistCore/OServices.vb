Namespace Global.GistCore

    ''' <summary>Services of the operating system.</summary>
    Public Class OServices

        ''' <summary>How many running processes have a name that holds p_name (any case).</summary>
        Public Function GetActiveInstanceCount(ByVal p_GlobalData As GlobalData, ByVal p_name As String) As Integer
            Dim count As Integer = 0
            For Each p As Process In Process.GetProcesses()
                Try
                    If p.ProcessName.IndexOf(p_name, StringComparison.OrdinalIgnoreCase) >= 0 Then count += 1
                Catch ex As InvalidOperationException
                    ' the process ended while the list was read
                End Try
            Next
            Logging.Writelog("GetActiveInstanceCount " & p_name & ": " & count.ToString)
            Return count
        End Function

    End Class

End Namespace

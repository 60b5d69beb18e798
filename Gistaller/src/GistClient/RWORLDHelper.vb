Imports GistCore

Namespace Global.GistClient

    ''' <summary>The GIS client processes (gnclient) that an installation of the client stops and starts again.</summary>
    Public Module RWORLDHelper

        Private ReadOnly m_Stopped As New List(Of String)

        ''' <summary>Ends the running gnclient processes, keeping their programs to start them again.</summary>
        Public Function StopGNClient(ByVal p_GlobalData As GlobalData) As Boolean
            For Each p As Process In Process.GetProcesses()
                Try
                    If p.ProcessName.IndexOf("gnclient", StringComparison.OrdinalIgnoreCase) < 0 Then Continue For
                    m_Stopped.Add(p.MainModule.FileName)
                    p.Kill()
                    p.WaitForExit()
                Catch ex As InvalidOperationException
                    ' the process ended while the list was read
                End Try
            Next
            Logging.Writelog("StopGNClient: " & m_Stopped.Count.ToString)
            Return True
        End Function

        ''' <summary>Starts again the gnclient programs that StopGNClient ended.</summary>
        Public Function RestartGNClient(ByVal p_GlobalData As GlobalData) As Boolean
            Logging.Writelog("RestartGNClient: " & m_Stopped.Count.ToString)
            For Each program As String In m_Stopped
                Process.Start(program)
            Next
            m_Stopped.Clear()
            Return True
        End Function

    End Module

End Namespace

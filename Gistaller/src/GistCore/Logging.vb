Imports System.IO

Namespace Global.GistCore

    ''' <summary>
    ''' The run's log: Gistaller.log under GISTEMP. PushLog and PopLog indent the lines of each
    ''' nested step; nothing is written before StartLog.
    ''' </summary>
    Public Module Logging

        ''' <summary>
        ''' Set this before StartLog, which creates its folder first. Any failure there makes
        ''' StartLog return False.
        ''' </summary>
        Public GistallerLogFilePath As String = String.Empty
        Public GistallerLogFile As StreamWriter
        Private m_Depth As Integer

        Public Function StartLog(ByVal p_name As String) As Boolean
            Try
                Directory.CreateDirectory(Path.GetDirectoryName(GistallerLogFilePath))
                ' False truncates the previous log. AutoFlush writes each line at once, so the
                ' lines already written stay on disk even if the run stops without StopLog.
                GistallerLogFile = New StreamWriter(GistallerLogFilePath, False) With {.AutoFlush = True}
                m_Depth = 0
                Writelog("StartLog " & p_name & " " & DateTime.Now.ToString("yyyy-MM-dd HH:mm:ss"))
                Return True
            Catch ex As Exception
                Return False
            End Try
        End Function

        Public Sub StopLog()
            If GistallerLogFile Is Nothing Then Return
            Writelog("StopLog")
            GistallerLogFile.Close()
            ' Back to Nothing, so later Writelog calls and a second StopLog do nothing.
            GistallerLogFile = Nothing
        End Sub

        Public Sub PushLog()
            m_Depth += 1
        End Sub

        Public Sub PopLog()
            ' The depth is kept at zero or more, since New String with a negative count throws.
            If m_Depth > 0 Then m_Depth -= 1
        End Sub

        Public Sub Writelog(ByVal p_msg As String)
            If GistallerLogFile Is Nothing Then Return
            ' Each PushLog level adds two spaces, so at depth 2 the message follows the time, one
            ' space and four spaces of indent.
            GistallerLogFile.WriteLine(DateTime.Now.ToString("HH:mm:ss.fff") & " " & New String(" "c, m_Depth * 2) & p_msg)
        End Sub

    End Module

End Namespace

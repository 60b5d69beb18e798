Imports System.IO
Imports GisTypeLib.Enums
Imports GisTypeLib.Structures

Namespace Global.GistCore

    ''' <summary>
    ''' The end of a run: AbEnd logs why, shows the user message, removes the lock file and
    ''' gisboot.ini and ends the process with its code.
    ''' </summary>
    Public Module Terminate

        Public DebugLevel As e__DebugLevel
        Public UserCancel As Boolean
        Public FullpackDir As String = String.Empty
        Public InstanceId As String = String.Empty

        Public Function GetTraceInfos(ByVal ex As Exception) As String
            If ex Is Nothing Then Return String.Empty
            Return ex.GetType().FullName & ": " & ex.Message & Environment.NewLine & ex.StackTrace
        End Function

        Public Sub AbEnd(ByVal p_GlobalData As GlobalData,
                         Optional ByVal p_code As Integer = 0,
                         Optional ByVal p_opt As s__TerminateOpt = Nothing,
                         Optional ByVal p_traceInfo As String = Nothing,
                         Optional ByVal p_userMessage As String = Nothing,
                         Optional ByVal p_logMessage As String = Nothing)
            If p_GlobalData Is Nothing Then p_GlobalData = Global.Gistaller.GlobalVars.gv_GlobalData
            Logging.Writelog("AbEnd, code: " & p_code.ToString & ", user cancel: " & UserCancel.ToString)
            If String.IsNullOrEmpty(p_traceInfo) Then p_traceInfo = New StackTrace(1).ToString()
            Logging.Writelog("trace: " & p_traceInfo)
            If Not String.IsNullOrEmpty(p_userMessage) Then Logging.Writelog("user message: " & p_userMessage)
            If Not String.IsNullOrEmpty(p_logMessage) Then Logging.Writelog("message: " & p_logMessage)
            If Not String.IsNullOrEmpty(p_userMessage) Then
                MsgBox(p_userMessage, MsgBoxStyle.Critical, GistCoreGlobal.GistallerTitle)
            End If
            Try
                RemoveLockSetting(p_GlobalData, True, p_code)
            Catch ex As Exception
                Logging.Writelog("AbEnd cleanup: " & ex.Message)
            End Try
            Logging.StopLog()
            ' Under Mono an open dialog left to the finalizer at exit would end the process with another code.
            For Each openForm As Form In Application.OpenForms.Cast(Of Form)().ToList()
                openForm.Dispose()
            Next
            Environment.Exit(p_code)
        End Sub

        Friend Sub DeleteIfThere(ByVal p_path As String)
            If p_path <> String.Empty AndAlso File.Exists(p_path) Then File.Delete(p_path)
        End Sub

        ''' <summary>
        ''' Removes the lock file, so that the next installer of a chain can start; with p_flag the
        ''' consumed gisboot.ini goes too. p_code is only logged.
        ''' </summary>
        Public Function RemoveLockSetting(ByVal p_GlobalData As GlobalData, ByVal p_flag As Boolean, ByVal p_code As Integer) As Boolean
            Logging.Writelog("RemoveLockSetting, code: " & p_code.ToString)
            DeleteIfThere(p_GlobalData.Paths.Gistaller_P.gistlocker)
            If p_flag Then DeleteIfThere(p_GlobalData.Paths.Gistaller_P.gistbootinipath)
            Return Not File.Exists(p_GlobalData.Paths.Gistaller_P.gistlocker)
        End Function

        ''' <summary>Copies GISTEMP beside itself (GISTEMP.backup), before a chained installer uses it.</summary>
        Public Function BackupGistallerTEMP(ByVal p_GlobalData As GlobalData) As Boolean
            Dim temp As String = p_GlobalData.gv_GSYS.GetGistallerSysData.GISTEMP
            Return Global.Gistaller.SupportFx.Fx_CopyDir(temp, temp & ".backup")
        End Function

    End Module

End Namespace

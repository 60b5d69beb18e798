Imports System.IO
Imports GistCore

Namespace Global.GistServer

    ''' <summary>
    ''' The patch that a server asks for on connect: patch.ini in the server's folder, section
    ''' Patch: Pack (the folder of the patch files, copied into the server's giserver folder),
    ''' GistallerNeedsToRestart, OSserverNeedsToReboot and RequestNewSelect.
    ''' </summary>
    Public Module ServerPatching

        Public m_RequestNewSelect As Boolean

        Public Function IsSomePatchActionRequired(ByVal p_GlobalData As GlobalData) As Boolean
            Dim patchIni As String = PatchIniPath(p_GlobalData)
            Logging.Writelog("IsSomePatchActionRequired: " & patchIni)
            Return patchIni IsNot Nothing AndAlso File.Exists(patchIni)
        End Function

        ''' <summary>
        ''' Applies the pending patch and sets the run's patching flags; the patch is then done
        ''' (patch.ini becomes patch.done). False, with nothing applied, when its pack is missing.
        ''' </summary>
        Public Function CheckAndExecuteServerPatching(ByVal p_GlobalData As GlobalData) As Boolean
            Dim patchIni As String = PatchIniPath(p_GlobalData)
            Dim serverDir As String = Path.GetDirectoryName(patchIni)
            Dim pack As String = Storage.IniValue(patchIni, "Patch", "Pack", String.Empty)
            Dim packDir As String = Path.Combine(serverDir, pack)
            Logging.Writelog("CheckAndExecuteServerPatching: " & packDir)
            If pack = String.Empty OrElse Not Directory.Exists(packDir) Then Return False
            If Not Global.Gistaller.SupportFx.Fx_CopyDir(packDir, Path.Combine(serverDir, "giserver")) Then Return False
            p_GlobalData.Patching.GistallerNeedsToRestart = Storage.IniFlag(patchIni, "Patch", "GistallerNeedsToRestart")
            p_GlobalData.Patching.OSserverNeedsToReboot = Storage.IniFlag(patchIni, "Patch", "OSserverNeedsToReboot")
            m_RequestNewSelect = Storage.IniFlag(patchIni, "Patch", "RequestNewSelect")
            File.Copy(patchIni, Path.ChangeExtension(patchIni, ".done"), True)
            File.Delete(patchIni)
            Return True
        End Function

        Private Function PatchIniPath(ByVal p_GlobalData As GlobalData) As String
            If p_GlobalData.Modes.UseLocalInstaller Then Return Nothing
            Dim folder As String = RemoteExecute.ServerFolder(p_GlobalData, p_GlobalData.UIforms.NomeIpServer)
            If folder Is Nothing Then Return Nothing
            Return Path.Combine(folder, "patch.ini")
        End Function

    End Module

End Namespace

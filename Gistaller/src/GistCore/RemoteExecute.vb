Imports System.IO
Imports GisHelperFx

Namespace Global.GistCore

    ''' <summary>
    ''' What the installer brings from, or asks of, a GIS server. The servers are folders of this PC
    ''' (SERVERSDIR of the settings file), one a server, named as the server; its server.ini gives
    ''' its Address, Desc and Version.
    ''' </summary>
    Public Module RemoteExecute

        ''' <summary>The folder of the server named p_server (by name or Address, any case), or Nothing.</summary>
        Friend Function ServerFolder(ByVal p_GlobalData As GlobalData, ByVal p_server As String) As String
            Dim serversDir As String = p_GlobalData.gv_GSYS.GetGistallerSysData.SERVERSDIR
            If Not Directory.Exists(serversDir) Then Return Nothing
            For Each folder As String In Directory.GetDirectories(serversDir)
                If String.Equals(Path.GetFileName(folder), p_server, StringComparison.OrdinalIgnoreCase) OrElse
                   String.Equals(Storage.IniValue(Path.Combine(folder, "server.ini"), "Server", "Address", String.Empty), p_server, StringComparison.OrdinalIgnoreCase) Then
                    Return folder
                End If
            Next
            Return Nothing
        End Function

        ''' <summary>
        ''' Brings into the temporary info folder what the chosen server (UIforms.NomeIpServer) holds:
        ''' its sigla list (siglist.txt, one sigla a line), the info file of each sigla
        ''' (sigla_product.ini), its pack list (gistlproserver.ini) and gisroot.ini. For the local
        ''' installer, or this PC as the server, they come from the local sigle of this PC and its
        ''' GiDesk folder. False when the server is not found; its sigla list is then empty.
        ''' </summary>
        Public Function Get_ExistDirInstalledSigInfo(ByVal p_GlobalData As GlobalData) As Boolean
            Dim infoDir As String = p_GlobalData.Paths.GisTmpInfoserverDir
            Directory.CreateDirectory(infoDir)
            Logging.Writelog("Get_ExistDirInstalledSigInfo: " & p_GlobalData.UIforms.NomeIpServer & ", local: " & p_GlobalData.Modes.UseLocalInstaller.ToString)
            If InstalledInfos.IsThisPC(p_GlobalData) Then
                Dim sigle As New List(Of String)
                For Each inst As GisTypeLib.Structures.s__Installation_SiglaIni In InstalledInfos.LocalInstallations(p_GlobalData)
                    sigle.Add(inst.Sigla)
                    File.WriteAllLines(Path.Combine(infoDir, inst.Sigla & "_" & p_GlobalData.Product.InfoProdottoAttivo.NomeInterno & ".ini"),
                                       {"SiglaNome=" & inst.Sigla, "SiglaVinstallata=" & CommonFX.CFX_Ver2String(inst.GiDesk.Version), "SiglaRadice=" & inst.GiSLocal.GisRootPath})
                Next
                File.WriteAllLines(p_GlobalData.Paths.ServerSigListTempPath, sigle)
                CopyIfThere(Path.Combine(p_GlobalData.Paths.GiDesk_P.GiDeskDir, "gistlproserver.ini"), p_GlobalData.Paths.ServerProListTempPath)
                CopyIfThere(Path.Combine(p_GlobalData.Paths.GiDesk_P.GiDeskDir, "gisroot.ini"), p_GlobalData.Paths.gisrootiniTmpPath)
                Return True
            End If
            Dim folder As String = ServerFolder(p_GlobalData, p_GlobalData.UIforms.NomeIpServer)
            If folder Is Nothing Then
                Logging.Writelog("server not found")
                File.WriteAllText(p_GlobalData.Paths.ServerSigListTempPath, String.Empty)
                Return False
            End If
            For Each serverFile As String In Directory.GetFiles(folder)
                File.Copy(serverFile, Path.Combine(infoDir, Path.GetFileName(serverFile)), True)
            Next
            If Not File.Exists(p_GlobalData.Paths.ServerSigListTempPath) Then File.WriteAllText(p_GlobalData.Paths.ServerSigListTempPath, String.Empty)
            Return True
        End Function

        Private Sub CopyIfThere(ByVal p_from As String, ByVal p_to As String)
            If File.Exists(p_from) Then File.Copy(p_from, p_to, True)
        End Sub

        Private Const c_InstallerLock As String = "gistaller.lck"

        ''' <summary>
        ''' Whether the sigla's data are free: the users working on it leave a .lck file in its root.
        ''' While there are some, the user may retry or give up (False); once there are none the
        ''' installer leaves its own lock there, so that nobody enters during the installation.
        ''' </summary>
        Public Function GistUserLocks_GetSet(ByVal p_GlobalData As GlobalData) As Boolean
            Dim root As String = InstalledInfos.SiglaRoot(p_GlobalData)
            Directory.CreateDirectory(root)
            Do
                Dim users As New List(Of String)
                For Each lockFile As String In Directory.GetFiles(root, "*.lck")
                    If Path.GetFileName(lockFile) <> c_InstallerLock Then users.Add(Path.GetFileNameWithoutExtension(lockFile))
                Next
                Logging.Writelog("GistUserLocks_GetSet " & root & ": " & String.Join(", ", users))
                If users.Count = 0 Then Exit Do
                If MsgBox("Utenti collegati alla sigla " & p_GlobalData.ActiveGIS.InfoSiglaToInstall.Nome & ": " & String.Join(", ", users) &
                          ControlChars.CrLf & "Attendere l'uscita degli utenti e riprovare ?", MsgBoxStyle.Exclamation + MsgBoxStyle.RetryCancel) = MsgBoxResult.Cancel Then
                    Return False
                End If
            Loop
            File.WriteAllText(Path.Combine(root, c_InstallerLock), Environment.MachineName)
            Return True
        End Function

        ''' <summary>Removes the installer's lock from the sigla's root p_root.</summary>
        Friend Sub ReleaseUserLocks(ByVal p_root As String)
            Terminate.DeleteIfThere(Path.Combine(p_root, c_InstallerLock))
        End Sub

    End Module

End Namespace

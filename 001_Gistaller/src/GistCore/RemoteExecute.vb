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
            If p_GlobalData.Modes.UseLocalInstaller OrElse String.Equals(p_GlobalData.UIforms.NomeIpServer, Environment.MachineName, StringComparison.OrdinalIgnoreCase) Then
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

        Public Function GistUserLocks_GetSet(ByVal p_GlobalData As GlobalData) As Boolean
            Throw New NotImplementedException("issue 5: Installation")
        End Function

    End Module

End Namespace

Imports System.IO
Imports GisTypeLib.Enums
Imports GisTypeLib.Structures

Namespace Global.GistCore

    ''' <summary>The GIS installations of this PC.</summary>
    Public Module InstalledInfos

        ''' <summary>
        ''' Reads installazioni.ini in the GiDesk folder: one section a sigla, with GisRootPath
        ''' (from the GiDesk folder), GiDeskVersion and Server (empty for a local sigla, else the
        ''' server that holds its data). The first local sigla is the one GIS updates go to; with no
        ''' client, this PC stands as the selected server.
        ''' </summary>
        Public Function GetInstallationInfo(ByVal p_GlobalData As GlobalData) As Boolean
            Dim listPath As String = InstallationsList(p_GlobalData)
            Logging.Writelog("GetInstallationInfo: " & listPath)
            With p_GlobalData.ActiveGIS
                .Installazioni.Clear()
                .LocalCount = 0
                .SelectedServersNames.Clear()
                .TerminalServiceType = e__TerminalServices.None
                .InfoSiglaToInstallGisUpdates = Nothing
                For Each sigla As String In Storage.IniSections(listPath)
                    Dim inst As New s__Installation_SiglaIni
                    inst.Sigla = sigla
                    inst.GiSLocal.GisRootPath = Path.GetFullPath(Path.Combine(p_GlobalData.Paths.GiDesk_P.GiDeskDir, Storage.IniValue(listPath, sigla, "GisRootPath", sigla)))
                    inst.GiDesk.Version = GisHelperFx.CommonFX.CFX_String2Ver(Storage.IniValue(listPath, sigla, "GiDeskVersion", String.Empty))
                    .Installazioni(sigla) = inst
                    Dim server As String = Storage.IniValue(listPath, sigla, "Server", String.Empty)
                    If server = String.Empty Then
                        .LocalCount += 1
                        If .InfoSiglaToInstallGisUpdates.Nome Is Nothing Then
                            .InfoSiglaToInstallGisUpdates = New s__InfoSiglaInstallazione With {.Nome = sigla, .RootPath = inst.GiSLocal.GisRootPath, .V_Installata = inst.GiDesk.Version}
                        End If
                    ElseIf Not .SelectedServersNames.Contains(server) Then
                        .SelectedServersNames.Add(server)
                    End If
                    Logging.Writelog("installation: " & sigla & ", server: " & server & ", root: " & inst.GiSLocal.GisRootPath)
                Next
                If .SelectedServersNames.Count = 0 Then .SelectedServersNames.Add(Environment.MachineName)
                .SelectedServersCount = .SelectedServersNames.Count
                Logging.Writelog("installations: " & .Installazioni.Count.ToString & ", local: " & .LocalCount.ToString)
            End With
            Return True
        End Function

        ''' <summary>The local installations of this PC (those with no Server), in file order.</summary>
        Friend Function LocalInstallations(ByVal p_GlobalData As GlobalData) As List(Of s__Installation_SiglaIni)
            Dim listPath As String = InstallationsList(p_GlobalData)
            Dim result As New List(Of s__Installation_SiglaIni)
            For Each sigla As String In Storage.IniSections(listPath)
                If Storage.IniValue(listPath, sigla, "Server", String.Empty) = String.Empty AndAlso p_GlobalData.ActiveGIS.Installazioni.ContainsKey(sigla) Then
                    result.Add(CType(p_GlobalData.ActiveGIS.Installazioni(sigla), s__Installation_SiglaIni))
                End If
            Next
            Return result
        End Function

        ''' <summary>Whether the chosen server is this PC: the local installer, no server chosen, or this PC's name.</summary>
        Friend Function IsThisPC(ByVal p_GlobalData As GlobalData) As Boolean
            Return p_GlobalData.Modes.UseLocalInstaller OrElse p_GlobalData.UIforms.NomeIpServer = String.Empty OrElse
                   String.Equals(p_GlobalData.UIforms.NomeIpServer, Environment.MachineName, StringComparison.OrdinalIgnoreCase)
        End Function

        ''' <summary>
        ''' The root folder of the sigla to install: a local sigla's installation root (for a new
        ''' one, the folder chosen for it), else its root on the server (relative roots from the server's folder; a new sigla under the
        ''' server's GisAppliRootPath).
        ''' </summary>
        Friend Function SiglaRoot(ByVal p_GlobalData As GlobalData) As String
            With p_GlobalData
                If IsThisPC(p_GlobalData) Then
                    If .ActiveGIS.Installazioni.ContainsKey(.ActiveGIS.InfoSiglaToInstall.Nome) Then
                        Return CType(.ActiveGIS.Installazioni(.ActiveGIS.InfoSiglaToInstall.Nome), s__Installation_SiglaIni).GiSLocal.GisRootPath
                    End If
                    If .Paths.gisrootLocalpath <> String.Empty Then Return .Paths.gisrootLocalpath
                    Return .ActiveGIS.InfoSiglaToInstall.RootPath
                End If
                Dim server As String = RemoteExecute.ServerFolder(p_GlobalData, .UIforms.NomeIpServer)
                Dim root As String = .ActiveGIS.InfoSiglaToInstall.RootPath
                If String.IsNullOrEmpty(root) Then root = Path.Combine(.Ini.gisrootini.GisAppliRootPath, .ActiveGIS.InfoSiglaToInstall.Nome)
                Return Path.GetFullPath(Path.Combine(server, root))
            End With
        End Function

        ''' <summary>
        ''' Records the GiDesk version installed on the sigla, where the sigle tree reads it: the
        ''' installations of this PC, or the sigla's info file and list on its server.
        ''' </summary>
        Friend Sub RecordSigla(ByVal p_GlobalData As GlobalData, ByVal p_root As String, ByVal p_version As String)
            Dim sigla As String = p_GlobalData.ActiveGIS.InfoSiglaToInstall.Nome
            If IsThisPC(p_GlobalData) Then
                Dim tf As New GisIniFile.GetPut With {.FileName = InstallationsList(p_GlobalData), .SectionName = sigla, .EntryName = "GisRootPath"}
                tf.PutValue(p_root)
                tf.EntryName = "GiDeskVersion"
                tf.PutValue(p_version)
                Return
            End If
            Dim server As String = RemoteExecute.ServerFolder(p_GlobalData, p_GlobalData.UIforms.NomeIpServer)
            File.WriteAllLines(Path.Combine(server, sigla & "_" & p_GlobalData.Product.InfoProdottoAttivo.NomeInterno & ".ini"),
                               {"SiglaNome=" & sigla, "SiglaVinstallata=" & p_version, "SiglaRadice=" & p_root})
            Dim sigList As String = Path.Combine(server, "siglist.txt")
            If Array.IndexOf(File.ReadAllLines(sigList), sigla) < 0 Then File.AppendAllLines(sigList, {sigla})
        End Sub

        ''' <summary>Records the pack installed on the sigla in the pack list of its server (or of this PC).</summary>
        Friend Sub RecordPack(ByVal p_GlobalData As GlobalData, ByVal p_pack As s__ProductPacking)
            Dim list As String = Path.Combine(If(IsThisPC(p_GlobalData), p_GlobalData.Paths.GiDesk_P.GiDeskDir,
                                                 RemoteExecute.ServerFolder(p_GlobalData, p_GlobalData.UIforms.NomeIpServer)), "gistlproserver.ini")
            Dim tf As New GisIniFile.GetPut With {.FileName = list, .SectionName = p_GlobalData.ActiveGIS.InfoSiglaToInstall.Nome & "_" & p_pack.Name}
            For Each entry As KeyValuePair(Of String, String) In {
                    New KeyValuePair(Of String, String)("Name", p_pack.Name), New KeyValuePair(Of String, String)("BundleDesc", p_pack.BundleDesc),
                    New KeyValuePair(Of String, String)("SubProdotto", p_pack.SubProdotto), New KeyValuePair(Of String, String)("DllModule", p_pack.DllModule),
                    New KeyValuePair(Of String, String)("V_product", p_pack.V_product), New KeyValuePair(Of String, String)("V_Minime", p_pack.V_Minime),
                    New KeyValuePair(Of String, String)("GiornoPack", p_pack.GiornoPack_s)}
                tf.EntryName = entry.Key
                tf.PutValue(entry.Value)
            Next
        End Sub

        Private Function InstallationsList(ByVal p_GlobalData As GlobalData) As String
            Return Path.Combine(p_GlobalData.Paths.GiDesk_P.GiDeskDir, "installazioni.ini")
        End Function

    End Module

End Namespace

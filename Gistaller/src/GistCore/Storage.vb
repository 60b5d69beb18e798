Imports System.IO
Imports GisTypeLib.Enums
Imports GisTypeLib.Structures

Namespace Global.GistCore

    ''' <summary>
    ''' The installer's stored data: the GISTALLERSYS settings file, the product and pack lists,
    ''' the GistSettings and the histories.
    ''' </summary>
    Public Module Storage

        Public Const m_CreaNuovaSigla As String = "Crea Nuova Sigla"
        Public Const m_DllMod_GistServer As String = "GistServer"
        Public Const m_DllMod_GistClientW As String = "GistClientW"
        Public Const m_DllMod_GistAppli As String = "GistAppli"
        Public Const m_DllMod_GisFileSer As String = "GisFileSer"
        Public Const m_LastInstalledName As String = "GIST_LASTINSTALLED"

        Private Const c_SysSection As String = "GISTALLERSYS"
        Private Const c_HistorySection As String = "ServerNames"

        ''' <summary>
        ''' Reads the settings file that the environment variable GISTALLERSYS names, and the
        ''' server-name history beside it. Relative folders in it are taken from the settings file's
        ''' folder. False when there is none.
        ''' </summary>
        Public Function Get_GISTALLERSYS(ByVal p_GlobalData As GlobalData) As Boolean
            Dim sysPath As String = Environment.GetEnvironmentVariable("GISTALLERSYS")
            If String.IsNullOrEmpty(sysPath) OrElse Not File.Exists(sysPath) Then Return False
            Dim baseDir As String = Path.GetDirectoryName(Path.GetFullPath(sysPath))
            With p_GlobalData.gv_GSYS.GetGistallerSysData
                .GISTEMP = SysFolder(sysPath, baseDir, "GISTEMP")
                .GISTALLERDIR = SysFolder(sysPath, baseDir, "GISTALLERDIR")
                .GIDESKDIR = SysFolder(sysPath, baseDir, "GIDESKDIR")
                .GISERVERDIR = SysFolder(sysPath, baseDir, "GISERVERDIR")
                .COBOLDIR = SysFolder(sysPath, baseDir, "COBOLDIR")
                .SERVERSDIR = SysFolder(sysPath, baseDir, "SERVERSDIR")
                .COBOL = SysValue(sysPath, "COBOL", String.Empty)
                .AcuHostIPName = SysValue(sysPath, "AcuHostIPName", "LOCALHOST")
                .AthinDefaultPort = CInt(SysValue(sysPath, "AthinDefaultPort", "5632"))
                .DebugLevel = CType(CInt(SysValue(sysPath, "DebugLevel", "0")), e__DebugLevel)
                .GISELCOBOLMODE = CType([Enum].Parse(GetType(e__SelCobolMode), SysValue(sysPath, "GISELCOBOLMODE", "Default"), True), e__SelCobolMode)
                Terminate.DebugLevel = .DebugLevel
                .SERVERHISTORY = Path.Combine(baseDir, "servernames.ini")
            End With
            Get_ServerNamesHistory(p_GlobalData)
            Return True
        End Function

        Private Function SysValue(ByVal p_file As String, ByVal p_entry As String, ByVal p_default As String) As String
            Return IniValue(p_file, c_SysSection, p_entry, p_default)
        End Function

        ''' <summary>The value of an entry of an INI file, or p_default.</summary>
        Friend Function IniValue(ByVal p_file As String, ByVal p_section As String, ByVal p_entry As String, ByVal p_default As String) As String
            Dim tf As New GisIniFile.GetPut
            tf.FileName = p_file
            tf.SectionName = p_section
            tf.EntryName = p_entry
            tf.DefaultValue = p_default
            Return tf.GetValue
        End Function

        ''' <summary>An entry that is on when it reads 1 or True.</summary>
        Friend Function IniFlag(ByVal p_file As String, ByVal p_section As String, ByVal p_entry As String) As Boolean
            Dim value As String = IniValue(p_file, p_section, p_entry, "0")
            Return value = "1" OrElse String.Equals(value, "True", StringComparison.OrdinalIgnoreCase)
        End Function

        Friend Function IniSections(ByVal p_file As String) As List(Of String)
            Return New GisIniFile.GetPut With {.FileName = p_file}.Sections
        End Function

        Private Function SysFolder(ByVal p_file As String, ByVal p_baseDir As String, ByVal p_entry As String) As String
            Return Path.GetFullPath(Path.Combine(p_baseDir, SysValue(p_file, p_entry, String.Empty)))
        End Function

        ''' <summary>
        ''' Reads the product list, elencoprodotti.ini in the installer folder: one section a product,
        ''' named by the text the product combo shows, with NomeInterno, Nome and Desc. False when the
        ''' list is missing. p_flag is not used (its callers pass False: the installer's own copy).
        ''' </summary>
        Public Function Get_EleProdIni(ByVal p_GlobalData As GlobalData, ByVal p_flag As Boolean) As Boolean
            Dim listPath As String = Path.Combine(p_GlobalData.gv_GSYS.GetGistallerSysData.GISTALLERDIR, "elencoprodotti.ini")
            Logging.Writelog("Get_EleProdIni: " & listPath)
            If Not File.Exists(listPath) Then Return False
            p_GlobalData.Product.ElencoProdotti.Clear()
            For Each name As String In IniSections(listPath)
                Dim prod As New s__InfoProdotto
                prod.NomeInterno = IniValue(listPath, name, "NomeInterno", String.Empty)
                prod.Nome = IniValue(listPath, name, "Nome", name)
                prod.Desc = IniValue(listPath, name, "Desc", String.Empty)
                p_GlobalData.Product.ElencoProdotti(name) = prod
                Logging.Writelog("product: " & name & " (" & prod.NomeInterno & ")")
            Next
            Return True
        End Function

        ''' <summary>
        ''' Reads GistSettings.ini in the installer folder, when there is one (GistSettingsIsOn):
        ''' sections Unattended, GisLive and MultInstaller.
        ''' </summary>
        Public Function Get_GistSettings(ByVal p_GlobalData As GlobalData) As Boolean
            Dim setPath As String = GistSettingsPath(p_GlobalData)
            p_GlobalData.GistSettingsIsOn = File.Exists(setPath)
            Logging.Writelog("Get_GistSettings: " & setPath & ", present: " & p_GlobalData.GistSettingsIsOn.ToString)
            If Not p_GlobalData.GistSettingsIsOn Then Return True
            With p_GlobalData.GistSettings
                .Unattended.IsOn = IniFlag(setPath, "Unattended", "IsOn")
                .GisLive.IsOn = IniFlag(setPath, "GisLive", "IsOn")
                .GisLive.Modo = CType(CInt(IniValue(setPath, "GisLive", "Modo", "0")), e__AutoManual)
                .MultInstaller.IsOn = IniFlag(setPath, "MultInstaller", "IsOn")
                .MultInstaller.IsFirstRun = IniFlag(setPath, "MultInstaller", "IsFirstRun")
                .MultInstaller.NomeIpServer = IniValue(setPath, "MultInstaller", "NomeIpServer", String.Empty)
                .MultInstaller.Sigla = IniValue(setPath, "MultInstaller", "Sigla", String.Empty)
                .MultInstaller.PRODUCT_NextInstallName = IniValue(setPath, "MultInstaller", "PRODUCT_NextInstallName", String.Empty)
                .MultInstaller.PRODUCT_InstallCount = CInt(IniValue(setPath, "MultInstaller", "PRODUCT_InstallCount", "0"))
                Logging.Writelog("Unattended: " & .Unattended.IsOn.ToString & ", GisLive: " & .GisLive.IsOn.ToString &
                                 ", MultInstaller: " & .MultInstaller.IsOn.ToString & ", first run: " & .MultInstaller.IsFirstRun.ToString)
            End With
            Return True
        End Function

        ''' <summary>
        ''' Adds the packs of a pack list to Product.ProductPacks: one section a pack, and a section
        ''' "pack/item" for each of its auto items. The installer's own lists (p_installer True) are
        ''' keyed "$AA_installatore_|name|version", go to InstallerPacks too and give
        ''' SubProdottoInstaller; any other list keeps its section names as keys. False when the
        ''' list is missing.
        ''' </summary>
        Public Function Get_ProductPacks(ByVal p_installer As Boolean, ByVal p_path As String, ByVal p_GlobalData As GlobalData) As Boolean
            Logging.Writelog("Get_ProductPacks: " & p_path)
            If Not File.Exists(p_path) Then Return False
            Dim sections As List(Of String) = IniSections(p_path)
            For Each name As String In sections
                If name.Contains("/") Then Continue For
                Dim pack As New s__ProductPacking
                pack.Name = IniValue(p_path, name, "Name", name)
                pack.BundleDesc = IniValue(p_path, name, "BundleDesc", pack.Name)
                pack.PackDesc = IniValue(p_path, name, "PackDesc", String.Empty)
                pack.SubProdotto = IniValue(p_path, name, "SubProdotto", String.Empty)
                pack.DirProdotto = IniValue(p_path, name, "DirProdotto", pack.Name)
                pack.DllModule = IniValue(p_path, name, "DllModule", String.Empty)
                pack.V_product = IniValue(p_path, name, "V_product", String.Empty)
                pack.V_Minime = IniValue(p_path, name, "V_Minime", String.Empty)
                pack.GiornoPack_s = IniValue(p_path, name, "GiornoPack", String.Empty)
                pack.Gistallertype = CType([Enum].Parse(GetType(e__GistallerType), IniValue(p_path, name, "Gistallertype", "BaseTest"), True), e__GistallerType)
                pack.ShowOnlyInstPack = IniFlag(p_path, name, "ShowOnlyInstPack")
                pack.ShowSameYearPack = IniFlag(p_path, name, "ShowSameYearPack")
                pack.ForceApplInstaller = IniFlag(p_path, name, "ForceApplInstaller")
                pack.ContainerIsFolderGisUpdates = IniFlag(p_path, name, "ContainerIsFolderGisUpdates")
                pack.ContainerIsFolderGistaller = p_installer
                pack.ListaAutoListViewItem = New Hashtable
                For Each itemName As String In sections
                    If Not itemName.StartsWith(name & "/") Then Continue For
                    Dim item As New s__AutoListViewItem
                    item.Desc = IniValue(p_path, itemName, "Desc", String.Empty)
                    item.Versione = IniValue(p_path, itemName, "Versione", String.Empty)
                    item.Minima = IniValue(p_path, itemName, "Minima", String.Empty)
                    item.Data = IniValue(p_path, itemName, "Data", String.Empty)
                    item.InstallManager = IniValue(p_path, itemName, "InstallManager", String.Empty)
                    item.InstallGroup = IniValue(p_path, itemName, "InstallGroup", String.Empty)
                    item.ListViewShowCondition = IniValue(p_path, itemName, "ListViewShowCondition", String.Empty)
                    item.ListViewUnsupportedOS = IniValue(p_path, itemName, "ListViewUnsupportedOS", String.Empty)
                    pack.ListaAutoListViewItem(itemName.Substring(name.Length + 1)) = item
                Next
                Dim key As String = If(p_installer, "$AA_installatore_|" & pack.Name & "|" & pack.V_product, name)
                p_GlobalData.Product.ProductPacks(key) = pack
                If p_installer Then
                    p_GlobalData.Product.InstallerPacks(key) = pack
                    p_GlobalData.Product.SubProdottoInstaller = pack.SubProdotto
                End If
                Logging.Writelog("pack: " & key)
            Next
            Return True
        End Function

        ''' <summary>
        ''' Sets the active COBOL platform from its line "VERSION,folder" (e.g. "MICROFOCUS_9032,900"):
        ''' p_SetLine, or when that is empty the settings file's COBOL line. The active, installer and
        ''' updating COBOL take it, and their paths follow (GlobalData.ReAssignGlobalVars). p_flag is
        ''' not used (its callers pass False).
        ''' </summary>
        Public Sub Set_ActiveCOBOL(ByVal p_GlobalData As GlobalData, ByVal p_SetLine As String, ByVal p_Logger As StreamWriter, ByVal p_flag As Boolean)
            Dim line As String = CobolLine(p_GlobalData, p_SetLine)
            SetCobol(p_GlobalData.ActiveGIS.COBOL, line)
            SetCobol(p_GlobalData.GistallerCOBOL, line)
            SetCobol(p_GlobalData.UpdatingCOBOL, line)
            p_GlobalData.ReAssignGlobalVars()
            p_Logger.WriteLine("Set_ActiveCOBOL: " & line & ", runtime: " & p_GlobalData.ActiveGIS.COBOL.AcuRunExePath)
        End Sub

        ''' <summary>Sets the COBOL of the last run (UpdatingCOBOL) from its line, as Set_ActiveCOBOL.</summary>
        Public Sub Set_LastrunCOBOL(ByVal p_GlobalData As GlobalData, ByVal p_SetLine As String, ByVal p_Logger As StreamWriter)
            Dim line As String = CobolLine(p_GlobalData, p_SetLine)
            SetCobol(p_GlobalData.UpdatingCOBOL, line)
            p_GlobalData.ReAssignGlobalVars()
            p_Logger.WriteLine("Set_LastrunCOBOL: " & line & ", runtime: " & p_GlobalData.UpdatingCOBOL.AcuRunExePath)
        End Sub

        ''' <summary>The folder of a pack's files in the installer folder.</summary>
        Friend Function PackFolder(ByVal p_GlobalData As GlobalData, ByVal p_pack As s__ProductPacking) As String
            Return Path.Combine(p_GlobalData.gv_GSYS.GetGistallerSysData.GISTALLERDIR, p_pack.DirProdotto)
        End Function

        Private Function CobolLine(ByVal p_GlobalData As GlobalData, ByVal p_SetLine As String) As String
            If String.IsNullOrEmpty(p_SetLine) Then Return p_GlobalData.gv_GSYS.GetGistallerSysData.COBOL
            Return p_SetLine
        End Function

        Private Sub SetCobol(ByVal p_cobol As GlobalData.CobolData, ByVal p_line As String)
            Dim parts As String() = p_line.Split(","c)
            p_cobol.SetLine = p_line
            p_cobol.Version = If(parts(0).Trim() = String.Empty, Nothing, CType([Enum].Parse(GetType(e__COBOL), parts(0).Trim(), True), e__COBOL))
            p_cobol.VersionFolder = If(parts.Length > 1, parts(1).Trim(), String.Empty)
        End Sub

        ''' <summary>
        ''' Puts the chosen server (UIforms.NomeIpServer) first in the server-name history and
        ''' saves the history (servernames.ini beside the settings file, at most 10 names), so
        ''' that the next run offers it.
        ''' </summary>
        Public Function Update_ServerNamesHistory(ByVal p_GlobalData As GlobalData) As Boolean
            With p_GlobalData.UIforms
                If .NomeIpServer <> String.Empty Then
                    .ServerNameHistory.Remove(.NomeIpServer)
                    .ServerNameHistory.Insert(0, .NomeIpServer)
                    If .ServerNameHistory.Count > 10 Then .ServerNameHistory.RemoveRange(10, .ServerNameHistory.Count - 10)
                End If
                .ServerNameHistoryCount = .ServerNameHistory.Count
                Dim lines As New List(Of String) From {"[" & c_HistorySection & "]"}
                For i As Integer = 0 To .ServerNameHistory.Count - 1
                    lines.Add("Name" & i.ToString & "=" & .ServerNameHistory(i))
                Next
                File.WriteAllLines(p_GlobalData.gv_GSYS.GetGistallerSysData.SERVERHISTORY, lines)
                Logging.Writelog("Update_ServerNamesHistory: " & String.Join(", ", .ServerNameHistory))
            End With
            Return True
        End Function

        Private Sub Get_ServerNamesHistory(ByVal p_GlobalData As GlobalData)
            Dim historyPath As String = p_GlobalData.gv_GSYS.GetGistallerSysData.SERVERHISTORY
            With p_GlobalData.UIforms
                .ServerNameHistory.Clear()
                Do
                    Dim name As String = IniValue(historyPath, c_HistorySection, "Name" & .ServerNameHistory.Count.ToString, String.Empty)
                    If name = String.Empty Then Exit Do
                    .ServerNameHistory.Add(name)
                Loop
                .ServerNameHistoryCount = .ServerNameHistory.Count
            End With
        End Sub

        ''' <summary>
        ''' Reads the server's gisroot.ini (section gisrootini, GisAppliRootPath). False when it is
        ''' missing.
        ''' </summary>
        Public Function Get_gisrootini(ByVal p_GlobalData As GlobalData, ByVal p_path As String) As Boolean
            Logging.Writelog("Get_gisrootini: " & p_path)
            If Not File.Exists(p_path) Then Return False
            p_GlobalData.Ini.gisrootini.GisAppliRootPath = IniValue(p_path, "gisrootini", "GisAppliRootPath", String.Empty)
            Return True
        End Function

        ''' <summary>
        ''' Reads the pre-selection (pre_appli.ini in GISTEMP, written by Set_Pre) when there is one:
        ''' the sigla and the server chosen before, into GistSettings.MultInstaller.
        ''' </summary>
        Public Function Get_PreAppli(ByVal p_GlobalData As GlobalData) As Boolean
            Dim prePath As String = PreAppliPath(p_GlobalData)
            Logging.Writelog("Get_PreAppli: " & prePath)
            If Not File.Exists(prePath) Then Return True
            With p_GlobalData.GistSettings.MultInstaller
                .Sigla = IniValue(prePath, "Pre", "Sigla", .Sigla)
                .NomeIpServer = IniValue(prePath, "Pre", "NomeIpServer", .NomeIpServer)
            End With
            Return True
        End Function

        ''' <summary>Saves the pre-selection (GistSettings.MultInstaller's sigla and server) in pre_appli.ini.</summary>
        Public Function Set_Pre(ByVal p_GlobalData As GlobalData) As Boolean
            Dim prePath As String = PreAppliPath(p_GlobalData)
            Logging.Writelog("Set_Pre: " & prePath)
            With p_GlobalData.GistSettings.MultInstaller
                Dim tf As New GisIniFile.GetPut With {.FileName = prePath, .SectionName = "Pre", .EntryName = "Sigla"}
                tf.PutValue(.Sigla)
                tf.EntryName = "NomeIpServer"
                tf.PutValue(.NomeIpServer)
            End With
            Return True
        End Function

        Private Function GistSettingsPath(ByVal p_GlobalData As GlobalData) As String
            Return Path.Combine(p_GlobalData.gv_GSYS.GetGistallerSysData.GISTALLERDIR, "GistSettings.ini")
        End Function

        Private Function PreAppliPath(ByVal p_GlobalData As GlobalData) As String
            Return Path.Combine(p_GlobalData.gv_GSYS.GetGistallerSysData.GISTEMP, "pre_appli.ini")
        End Function

        ''' <summary>
        ''' For the multi-installer, keeps the chosen server in the settings file (AcuHostIPName), so
        ''' that the next installers of the chain offer it.
        ''' </summary>
        Public Function Update_GISTALLERSYS_MUI(ByVal p_GlobalData As GlobalData) As Boolean
            If Not p_GlobalData.GistSettings.MultInstaller.IsOn Then Return True
            Dim tf As New GisIniFile.GetPut With {.FileName = Environment.GetEnvironmentVariable("GISTALLERSYS"), .SectionName = c_SysSection, .EntryName = "AcuHostIPName"}
            tf.PutValue(p_GlobalData.UIforms.NomeIpServer)
            Logging.Writelog("Update_GISTALLERSYS_MUI: " & p_GlobalData.UIforms.NomeIpServer)
            Return True
        End Function

        ''' <summary>For the multi-installer, adds the product being installed to the chain's installed products.</summary>
        Public Function Update_GistSettingsMultiList(ByVal p_GlobalData As GlobalData) As Boolean
            If Not p_GlobalData.GistSettings.MultInstaller.IsOn Then Return True
            Dim setPath As String = GistSettingsPath(p_GlobalData)
            Dim installed As New List(Of String)(IniValue(setPath, "MultInstaller", "Installed", String.Empty).Split(New Char() {","c}, StringSplitOptions.RemoveEmptyEntries))
            If Not installed.Contains(p_GlobalData.Product.InfoProdottoAttivo.NomeInterno) Then installed.Add(p_GlobalData.Product.InfoProdottoAttivo.NomeInterno)
            Dim tf As New GisIniFile.GetPut With {.FileName = setPath, .SectionName = "MultInstaller", .EntryName = "Installed"}
            tf.PutValue(String.Join(",", installed))
            Return True
        End Function

        ''' <summary>
        ''' For the multi-installer, leaves in GistSettings.ini what the next installer of the chain
        ''' starts from: not the first run, the sigla and the server of this one.
        ''' </summary>
        Public Function Update_GistSettingsMultiIni(ByVal p_GlobalData As GlobalData) As Boolean
            If Not p_GlobalData.GistSettings.MultInstaller.IsOn Then Return True
            Dim tf As New GisIniFile.GetPut With {.FileName = GistSettingsPath(p_GlobalData), .SectionName = "MultInstaller"}
            tf.EntryName = "IsFirstRun"
            tf.PutValue("0")
            tf.EntryName = "Sigla"
            tf.PutValue(p_GlobalData.ActiveGIS.InfoSiglaToInstall.Nome)
            tf.EntryName = "NomeIpServer"
            tf.PutValue(p_GlobalData.UIforms.NomeIpServer)
            Logging.Writelog("Update_GistSettingsMultiIni: " & p_GlobalData.ActiveGIS.InfoSiglaToInstall.Nome & "@" & p_GlobalData.UIforms.NomeIpServer)
            Return True
        End Function

    End Module

End Namespace

Imports System.IO
Imports GisTypeLib.Enums
Imports GisTypeLib.Structures

Namespace Global.GistCore

    ''' <summary>
    ''' All the data of one installer run. The records are public fields, since the callers
    ''' assign through them.
    ''' </summary>
    Public Class GlobalData

        ''' <summary>
        ''' GetInstallationInfo fills this record from installazioni.ini. SiglaRoot, RecordSigla and
        ''' RecordPack read the sigla to install from it.
        ''' </summary>
        Public ActiveGIS As New ActiveGISData
        Public Modes As New ModesData
        Public UIforms As New UIformsData
        Public Paths As New PathsData
        Public Product As New ProductData
        Public GistSettings As New GistSettingsData
        Public GistSettingsIsOn As Boolean
        Public Ini As New IniData
        Public SetupInfos As New SetupInfosData
        Public Patching As New PatchingData
        ''' <summary>
        ''' ReAssignGlobalVars derives the paths of this record, like those of ActiveGIS.COBOL and
        ''' GistallerCOBOL, from its VersionFolder.
        ''' </summary>
        Public UpdatingCOBOL As New CobolData
        Public GistallerCOBOL As New CobolData
        ''' <summary>
        ''' This is the one holder of the settings-file values. ReAssignGlobalVars, GetPCList and
        ''' RemoteExecute.ServerFolder all read their folders through it.
        ''' </summary>
        Public gv_GSYS As New GistallerSys
        Public xBias As Integer
        Public yBias As Integer

        ''' <summary>
        ''' VersionFolder is the input. AcuRunExePath, AcuConnectDir and AliasPath are derived from
        ''' it by ReAssignGlobalVars, and Get_AcuConnectStatus tests whether they exist.
        ''' </summary>
        Public Class CobolData
            Public AliasPath As String = String.Empty
            Public AcuRunExePath As String = String.Empty
            Public AcuConnectDir As String = String.Empty
            Public SetLine As String = String.Empty
            Public Version As e__COBOL
            Public VersionFolder As String = String.Empty
        End Class

        Public Class ActiveGISData
            Public GisLayout As e__GisLayout
            Public COBOL As New CobolData
            ''' <summary>
            ''' Its Nome names the sigla that SiglaRoot, RecordSigla, RecordPack and the lock files
            ''' work on.
            ''' </summary>
            Public InfoSiglaToInstall As s__InfoSiglaInstallazione
            ''' <summary>
            ''' GetInstallationInfo resets it to Nothing, and a Nome still Nothing marks that no
            ''' local sigla has been met yet. The first sigla with an empty Server then fills it.
            ''' </summary>
            Public InfoSiglaToInstallGisUpdates As s__InfoSiglaInstallazione
            ''' <summary>Sigla to s__Installation_SiglaIni.</summary>
            Public Installazioni As New Hashtable
            ''' <summary>
            ''' This counts the installazioni.ini sections whose Server is empty.
            ''' </summary>
            Public LocalCount As Integer
            Public SelectedServersCount As Integer
            ''' <summary>
            ''' It holds each distinct Server of the installations once, or only this PC's machine
            ''' name when none names a server. SelectedServersCount is copied from its Count.
            ''' </summary>
            Public SelectedServersNames As New List(Of String)
            Public SigleDelServer As New Hashtable
            Public TerminalServiceType As e__TerminalServices
        End Class

        Public Class ModesData
            Public UIWizardMode As e__UIWizardMode
            ''' <summary>
            ''' EvaluateCondition compares this with a GistallerType term.
            ''' </summary>
            Public GistallerType As e__GistallerType
            ''' <summary>
            ''' When True, IsThisPC holds, so sigla data, pack lists and locks all go to this PC. It
            ''' is also a condition name.
            ''' </summary>
            Public UseLocalInstaller As Boolean
            Public MUIForceLocalInstaller As Boolean
            Public MustRebootAtEnd As Boolean
            Public GisUserAddType As e__GisUserAddType
            Public StartingMode As e__StartingMode
        End Class

        Public Class UIoptionsData
            Public EnableWizard As Boolean
            Public ForceShowNew As Boolean
            Public EnableSigSelection As Boolean
            Public SelectedSigs As New SortedList
            Public UserSettings As e__UserSettings
        End Class

        Public Class UIformsData
            Public UIoptions As New UIoptionsData
            Public TipoSelectNomeIPserver As e__TipoSelectNomeIPserver
            Public InputState As e__InputState
            Public GistPhase As e__GisPhaser
            Public GistallerCanInstall As Boolean
            Public GistallerCanExit As Boolean
            Public IsInfoDbpRead As Boolean
            Public IsListViewPro_ValidateEnabled As Boolean
            Public IsNewInstallationSelected As Boolean
            Public LimitSiglaName15 As Boolean
            Public cbxServerProgramUpdateOn As Boolean
            ''' <summary>
            ''' This is the chosen server, matched by ServerFolder against a folder name or an
            ''' Address in any case. Empty counts as this PC.
            ''' </summary>
            Public NomeIpServer As String = String.Empty
            Public DependencyReport As String = String.Empty
            Public ServerNameHistoryCount As Integer
            Public ServerNameHistory As New List(Of String)
            Public SelectedGroups As New Dictionary(Of String, Boolean)
        End Class

        Public Class GiDeskPaths
            Public GiDeskDir As String = String.Empty
            Public GideskGisSysDir As String = String.Empty
        End Class

        Public Class GistallerPaths
            Public GiSrunningDir As String = String.Empty
            Public GistAppliProLstPath As String = String.Empty
            Public GistBaseProLstPath As String = String.Empty
            Public GistIniPath As String = String.Empty
            Public gistbootinipath As String = String.Empty
            Public gistlocker As String = String.Empty
        End Class

        Public Class GiserverPaths
            Public giserver As String = String.Empty
            Public giserverVerDir As String = String.Empty
        End Class

        ''' <summary>
        ''' ReAssignGlobalVars sets most of these. It leaves FullpackDir, HomeDir, NewRootPath and
        ''' gisrootLocalpath as they are.
        ''' </summary>
        Public Class PathsData
            Public FullpackDir As String = String.Empty
            Public GisAcuiniPath As String = String.Empty
            ''' <summary>
            ''' Get_ExistDirInstalledSigInfo creates this folder and copies a server's files into
            ''' it. The three temp paths below lie inside it.
            ''' </summary>
            Public GisTmpInfoserverDir As String = String.Empty
            Public GisTmpLogserverDir As String = String.Empty
            Public HomeDir As String = String.Empty
            Public NewRootPath As String = String.Empty
            Public ServerProListTempPath As String = String.Empty
            Public ServerSigListTempPath As String = String.Empty
            ''' <summary>
            ''' When this is not empty and the sigla to install is not among the installations,
            ''' SiglaRoot takes it as the new local sigla's root.
            ''' </summary>
            Public gisrootLocalpath As String = String.Empty
            Public gisrootiniTmpPath As String = String.Empty
            Public GiDesk_P As New GiDeskPaths
            Public Gistaller_P As New GistallerPaths
            Public giserver_P As New GiserverPaths
        End Class

        Public Class ProductData
            ''' <summary>
            ''' Pack key to s__ProductPacking, in key order: the installer's packs ("$AA_installatore_")
            ''' come first, as the package list needs.
            ''' </summary>
            Public ProductPacks As New SortedList(StringComparer.Ordinal)
            Public InstallerPacks As New Hashtable
            ''' <summary>The text the product combo shows to s__InfoProdotto.</summary>
            Public ElencoProdotti As New Dictionary(Of String, s__InfoProdotto)
            Public GistallerProduct As e__GistallerProduct
            ''' <summary>
            ''' Its NomeInterno ends the name of each sigla info file, as in
            ''' "sigla_NomeInterno.ini".
            ''' </summary>
            Public InfoProdottoAttivo As s__InfoProdotto
            Public PackProdottoAttivo As s__ProductPacking
            Public ProductPfxKey As String = String.Empty
            Public SelectedName As String = String.Empty
            Public SubProdottoInstaller As String = String.Empty
        End Class

        Public Class GisLiveData
            Public IsOn As Boolean
            Public Modo As e__AutoManual
        End Class

        Public Class MultInstallerData
            Public IsOn As Boolean
            Public IsFirstRun As Boolean
            Public NomeIpServer As String = String.Empty
            Public Sigla As String = String.Empty
            Public PRODUCT_NextInstallName As String = String.Empty
            Public PRODUCT_InstallCount As Integer
        End Class

        Public Class UnattendedData
            Public IsOn As Boolean
        End Class

        Public Class GistSettingsData
            Public GisLive As New GisLiveData
            Public MultInstaller As New MultInstallerData
            Public Unattended As New UnattendedData
        End Class

        Public Class GISacuiniData
            Public AcuHost As String = String.Empty
            ''' <summary>
            ''' Get_GisAcuini reads this with CInt, passing the current value as the default.
            ''' </summary>
            Public PortaAthin As Integer
        End Class

        Public Class GISiniData
            Public OS As e__eGisOSes
        End Class

        Public Class gisrootiniData
            ''' <summary>
            ''' For a new sigla on a server, SiglaRoot places its root under this folder.
            ''' </summary>
            Public GisAppliRootPath As String = String.Empty
        End Class

        Public Class IniData
            Public GISacuini As New GISacuiniData
            Public GISini As New GISiniData
            Public gisrootini As New gisrootiniData
        End Class

        Public Class OSinfoData
            ''' <summary>
            ''' EvaluateCondition compares this with a ProcessorArchitecture term, as it does
            ''' BTECHISLOCAL below.
            ''' </summary>
            Public ProcessorArchitecture As e__OSpa
            Public Product As e__OSproduct
            Public ServicePack As e__OSsp
            Public szOSlabel As String = String.Empty
        End Class

        Public Class SetupInfosData
            Public BTECHISLOCAL As Boolean
            Public PreReqMode As e__PreReqMode
            Public OSinfo As New OSinfoData
        End Class

        Public Class PatchingData
            Public GistallerNeedsToRestart As Boolean
            Public OSserverNeedsToReboot As Boolean
        End Class

        ''' <summary>The values of the GISTALLERSYS settings file (Storage.Get_GISTALLERSYS).</summary>
        Public Class GistallerSysData
            Public GISTEMP As String = String.Empty
            ''' <summary>The installer folder: gist.ini, gisboot.ini, the pack lists.</summary>
            Public GISTALLERDIR As String = String.Empty
            Public GIDESKDIR As String = String.Empty
            Public GISERVERDIR As String = String.Empty
            ''' <summary>The folder that stands for the GIS servers of the network: one sub-folder a server.</summary>
            Public SERVERSDIR As String = String.Empty
            ''' <summary>The folder of the COBOL runtimes of this PC, one sub-folder a platform.</summary>
            Public COBOLDIR As String = String.Empty
            ''' <summary>The COBOL line of this PC: "VERSION,folder".</summary>
            Public COBOL As String = String.Empty
            ''' <summary>The server-name history, beside the settings file.</summary>
            Public SERVERHISTORY As String = String.Empty
            Public AcuHostIPName As String = String.Empty
            Public AthinDefaultPort As Integer
            Public DebugLevel As e__DebugLevel
            Public GISELCOBOLMODE As e__SelCobolMode
        End Class

        Public Class GistallerSys
            ''' <summary>
            ''' ReadOnly fixes only the reference. The fields are filled in place, and every reader
            ''' sees the same instance.
            ''' </summary>
            Public ReadOnly GetGistallerSysData As New GistallerSysData
        End Class

        ''' <summary>The values a run starts from, before the settings file is read.</summary>
        Public Sub AssignDefaultGlobalValues()
            ' Run this before the settings file is read. ReAssignGlobalVars follows once gv_GSYS
            ' holds its values.
            Modes.UIWizardMode = e__UIWizardMode.NoWizard
            UIforms.InputState = e__InputState.NoANYselection
            ActiveGIS.TerminalServiceType = e__TerminalServices.None
            ActiveGIS.GisLayout = e__GisLayout.Undef
            ' Empty rather than Nothing, because Hashtable.ContainsKey in SiglaRoot throws on a
            ' Nothing key.
            ActiveGIS.InfoSiglaToInstall.Nome = String.Empty
            ' Get_GisAcuini passes the current value as its default, so LOCALHOST stays when
            ' gisacu.ini has no AcuHost.
            Ini.GISacuini.AcuHost = "LOCALHOST"
        End Sub

        ''' <summary>
        ''' Derives every path of the run from the folders of the settings file, the COBOL paths
        ''' from each COBOL's version folder.
        ''' </summary>
        Public Sub ReAssignGlobalVars()
            ' With empty folders, each Path.Combine below yields a bare file name, such as
            ' "gist.ini", relative to the current directory.
            Dim sys As GistallerSysData = gv_GSYS.GetGistallerSysData
            With Paths
                .Gistaller_P.GistIniPath = Path.Combine(sys.GISTALLERDIR, "gist.ini")
                .Gistaller_P.gistbootinipath = Path.Combine(sys.GISTALLERDIR, "gisboot.ini")
                .Gistaller_P.GistBaseProLstPath = Path.Combine(sys.GISTALLERDIR, "gistlprobase.ini")
                .Gistaller_P.GistAppliProLstPath = Path.Combine(sys.GISTALLERDIR, "gistlproappli.ini")
                .Gistaller_P.gistlocker = Path.Combine(sys.GISTEMP, "gistaller.lock")
                ' This must be set before the three lines that follow, which combine it: GISTEMP
                ' "C:\gt" gives "C:\gt\infoserver\siglist.txt".
                .GisTmpInfoserverDir = Path.Combine(sys.GISTEMP, "infoserver")
                .GisTmpLogserverDir = Path.Combine(sys.GISTEMP, "logserver")
                .ServerSigListTempPath = Path.Combine(.GisTmpInfoserverDir, "siglist.txt")
                .ServerProListTempPath = Path.Combine(.GisTmpInfoserverDir, "gistlproserver.ini")
                .gisrootiniTmpPath = Path.Combine(.GisTmpInfoserverDir, "gisroot.ini")
                .GiDesk_P.GiDeskDir = sys.GIDESKDIR
                .GiDesk_P.GideskGisSysDir = Path.Combine(sys.GIDESKDIR, "gissys")
                ' Get_AcuConnectStatus tests this file in the GiDesk folder, and Get_GisAcuini
                ' reads it.
                .GisAcuiniPath = Path.Combine(sys.GIDESKDIR, "gisacu.ini")
                .giserver_P.giserver = sys.GISERVERDIR
                .giserver_P.giserverVerDir = Path.Combine(sys.GISERVERDIR, "ver")
            End With
            ' CobolData is a class, so the assignments below change the three records themselves.
            ' COBOLDIR "C:\cob" with VersionFolder "v9" gives "C:\cob\v9\bin\wrun32.exe" and
            ' "C:\cob\v9\acuconnect\alias.ini"; an empty VersionFolder uses COBOLDIR itself.
            For Each cobol As CobolData In {ActiveGIS.COBOL, GistallerCOBOL, UpdatingCOBOL}
                Dim root As String = Path.Combine(sys.COBOLDIR, cobol.VersionFolder)
                cobol.AcuRunExePath = Path.Combine(root, "bin", "wrun32.exe")
                cobol.AcuConnectDir = Path.Combine(root, "acuconnect")
                ' This comes after AcuConnectDir, which it builds on.
                cobol.AliasPath = Path.Combine(cobol.AcuConnectDir, "alias.ini")
            Next
        End Sub

    End Class

End Namespace

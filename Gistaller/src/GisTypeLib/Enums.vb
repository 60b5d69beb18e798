''' <summary>
''' The enums of the installer. Names that the files use for the same value share it (the
''' alias lines below); every other name has its own value.
''' </summary>
Namespace Global.GisTypeLib.Enums

    ''' <summary>Installer type: gist.ini gTipoGist ba / bc / pa / pc, or a pack's type.</summary>
    Public Enum e__GistallerType
        BaseTest
        gstype_gisbase = BaseTest
        Patch = BaseTest
        AlwaysInstaller = BaseTest
        AggiornaSiglaEsistente = BaseTest
        CoreUpD = BaseTest
        Setup = BaseTest
        BaseCert
        gstype_gisenv = BaseCert
        MUI = BaseCert
        SingleInstallerOnClientBTechLocal = BaseCert
        Server = BaseCert
        CoreComplete = BaseCert
        Main = BaseCert
        ProgettoTest
        gstype_ProductSetup = ProgettoTest
        Local = ProgettoTest
        SingleInstallerOnClientLocal = ProgettoTest
        SiglaNuovaLocale = ProgettoTest
        Is_GisInstallerForPC = ProgettoTest
        InstallerAz = ProgettoTest
        ProgettoCert
        gstype_olivades = ProgettoCert
        Remote = ProgettoCert
        SingleInstallerOnServer = ProgettoCert
        SiglaNuovaRemoto = ProgettoCert
        Is_GisInstallerForSERVER = ProgettoCert
        InstAz2 = ProgettoCert
        pullingActiveCobol
        GistallerForMaint
        GistallerForZlmgr
        GistFileSerPack
        GisAppliClientOpPack
        ProdottoCompleto
        SilentClient
        CheckInstall
    End Enum

    ''' <summary>Wizard mode; the main loop of frm_Gistaller dispatches the first name of each group.</summary>
    Public Enum e__UIWizardMode
        NoWizard
        mode_CompleteWizard = NoWizard
        mode_ManualReInst = NoWizard
        Wizard_Disabled = NoWizard
        Wizard_Undef_NOT_Started_Yet = NoWizard
        WizardUndefined = NoWizard
        undefined = NoWizard
        GisWiz = NoWizard
        WizardLocalOnly
        mode_ManageSigle = WizardLocalOnly
        justaddmenuitem = WizardLocalOnly
        WizardServerOnly
        mode_RunOnlyReInst = WizardServerOnly
        WizardMultInstallerFirst
        mode_MuiTotalInst = WizardMultInstallerFirst
        MultInstallerFirst = WizardMultInstallerFirst
        WizardMultInstallerNext
        mode_MuiLocalUpDate = WizardMultInstallerNext
        MultInstallerNext = WizardMultInstallerNext
        Wizard_AssistByUser
        Wizard_AutomaticallyRun
        AutomaticCheck
        LocalFileCheck
        ModalDialog
        ModalInstaller
        shortcutToChangeSigla
        NewInstall_Next_VPort
        NewInstall_Next
        NewInstall_Grant
        Update_Inst
        DrivingWithSecStep
    End Enum

    Public Enum e__TipoSelectNomeIPserver
        SelectFromCombobox
        ListaDesktop = SelectFromCombobox
        Rete = SelectFromCombobox
        ByUser = SelectFromCombobox
        SelectFromGui
        ListaVuotaAuto = SelectFromGui
        ListaVuotaMult = SelectFromGui
        ForceFromPack
        ByScript = ForceFromPack
    End Enum

    Public Enum e__InputState
        undefined
        Ended = undefined
        NoANYselection = undefined
        AllReady
        GoNext = AllReady
        RestartIsPending
        CheckingNeeded = RestartIsPending
        EnableSelezione
    End Enum

    Public Enum e__GisLayout
        gl__notApplicable
        Undef = gl__notApplicable
        gl_notInstalled
        Is_A_PureMonosito = gl_notInstalled
        EmptyLayout = gl_notInstalled
        gl__ClientsOnly
        Is_A_OnlyClientsSite = gl__ClientsOnly
        gl__CobRun
        Is_A_ServerLocalSite = gl__CobRun
        gl__newPack
        Is_A_ClientLocalSite = gl__newPack
        gl__ex_complete_wiz
        gl__PipeRun
        gl__instancex
        gl__ServerComponentOnly
        Is_A_ClientServerLocalSite
        Is_A_MasterOnlySite
        Is_A_ServerOnlySite
        Mixed
        ATTIVE_by_server
        MonoSite
        MonoSiteMulti
    End Enum

    ''' <summary>
    ''' Product; GiDesk and giserver keep this case, their ToString is compared. The applicativi are
    ''' GisStudio's (the selector never names GisStudio otherwise, and its risk confirmation asks for it).
    ''' </summary>
    Public Enum e__GistallerProduct
        GiDesk
        giserver
        Applicativo
        InfoDbp = Applicativo
        GisStudio = Applicativo
        Language
        Provvigioni
    End Enum

    ''' <summary>gisboot.ini $_GisUserAddType: 1 add local, 2 add domain.</summary>
    Public Enum e__GisUserAddType
        None = 0
        noset = None
        User = 1
        Administrator = 2
    End Enum

    Public Enum e__TerminalServices
        None
        Disabled = None
    End Enum

    Public Enum e__UserSettings
        ALL_USERS
        FixedOnExe = ALL_USERS
        THIS_USER
        UserDefined = THIS_USER
    End Enum

    ''' <summary>GisLive mode; 0 is the interactive (manual) run.</summary>
    Public Enum e__AutoManual
        Auto = 1
        NonInteractive = Auto
    End Enum

    ''' <summary>gisboot.ini $_OSinfo processor architecture; 9 is the 64-bit one.</summary>
    Public Enum e__OSpa
        undef = -1
        P64 = 9
    End Enum

    ''' <summary>gisboot.ini $_OSinfo product number.</summary>
    Public Enum e__OSproduct
        undef = -1
    End Enum

    ''' <summary>gisboot.ini $_OSinfo service pack number.</summary>
    Public Enum e__OSsp
        undef = -1
    End Enum

    ''' <summary>gisboot.ini $_PREREQmode.</summary>
    Public Enum e__PreReqMode
        undef = 0
        AutoDownload_File = 1
        OnlyServerModules = 2
    End Enum

    Public Enum e__StartingMode
        FromStarterS1ex
        FromStarterS0
    End Enum

    Public Enum e__GisPhaser
        Pre
    End Enum

    ''' <summary>Settings file GISELCOBOLMODE: how the COBOL platform is chosen.</summary>
    Public Enum e__SelCobolMode
        [Default]
        AutoBase
        Dialog
    End Enum

    ''' <summary>Settings file DebugLevel; 0 is a normal run.</summary>
    Public Enum e__DebugLevel
        Duplicate = 1
        DebugBreakPoints = 2
        VuErrException = 3
    End Enum

    Public Enum e__eGisOSes
        WINDOWS
    End Enum

    ''' <summary>COBOL platform; 0 is no choice (frm_COBOLselector).</summary>
    Public Enum e__COBOL
        MICROFOCUS_7032 = 1
        MICROFOCUS_8032
        MICROFOCUS_9032
        MICROFOCUS_9232
        MICROFOCUS_10032
    End Enum

End Namespace

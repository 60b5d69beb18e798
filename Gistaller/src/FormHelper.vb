' Chooses how the installer's UI wizard will run by writing gv_GlobalData.Modes.UIWizardMode,
' ActiveGIS.GisLayout and sometimes Modes.UseLocalInstaller. The choice rests on the installer
' type, on files found on disk, on the multi-installer (MUI) settings and on the AcuConnect
' status. TryBestUIWizard is the entry point: it settles the simple installer types itself, then
' calls the MUI, local-only and server-only probes in that order. The probes share one convention:
' mode_CompleteWizard means no decision yet, so the router stops at the first probe that leaves
' any other mode, and a probe returning False aborts routing. The sort fields at the end hold
' ListView sorting state.
Imports System.IO
Imports GisTypeLib.Enums.e__GisLayout
Imports GisTypeLib.Enums.e__UIWizardMode
Imports GisTypeLib.Enums.e__GistallerType
Imports GisTypeLib.Enums
Imports GisTypeLib.Structures
Imports GistCore
Imports GistCore.Terminate
Imports GistCore.GIDeskStructure
Imports GistCore.ConstsAriap
Imports GistCore.Storage
Imports GistCore.Server
Imports GistCore.WinApiHelper
Imports GistCore.ACUhelper

Imports GistClient.Client
Imports GistClient.Uninstall

Partial Module FormHelper

    Private m_root As TreeNode

    ''' <summary>
    ''' WithEvents lets methods of this module subscribe to the options form's events through
    ''' Handles clauses, and assigning a new form instance rebinds them.
    ''' </summary>
    Private WithEvents m_frmOptions As frm_Options
#Region "Router: Try Best UI Wizard"

    Private m_OnlyInstPackMode As Boolean = False   'no progset check
    Private m_SameYearPackMode As Boolean = False   'no progset check
    Private m_SameYear As Integer = 0
    Private m_NewPackProcessed As Boolean = False

    ''' <summary>
    ''' Returns False when a probe returns False, and True on every other normal path after leaving
    ''' a mode and a layout in gv_GlobalData. Pass p_afternewoptions = True to keep the GisLayout
    ''' already set; the mode is reset to mode_CompleteWizard either way.
    ''' </summary>
    Public Function TryBestUIWizard(Optional p_afternewoptions As Boolean = False) As Boolean
        Try
            ' Every exit path below pops the log level pushed here, so any new early Return must
            ' also call Logging.PopLog.
            Logging.PushLog()
            Logging.Writelog("TryBestUIWizard")

            'temp setting
            gv_GlobalData.Modes.UIWizardMode = e__UIWizardMode.mode_CompleteWizard
            ' The mode is forced to mode_CompleteWizard first because the probe chain below reads
            ' that value as undecided; the layout survives only when p_afternewoptions is True.
            If p_afternewoptions = False Then gv_GlobalData.ActiveGIS.GisLayout = gl__notApplicable


            'GISTYPE
            If gv_GlobalData.UIforms.UIoptions.EnableWizard = False Then
                ' With the wizard disabled, ResetWizardMode decides the state and none of the
                ' detection below runs.
                ResetWizardMode()
                Logging.Writelog("disabled, return from reset")
                Logging.PopLog()
                Return True
            End If


            Logging.Writelog("PreDefs...")
            Logging.Writelog("gv_GlobalData.Modes.GistallerType: " & gv_GlobalData.Modes.GistallerType.ToString)
            Logging.Writelog("gv_GlobalData.Modes.UIWizardMode.: " & gv_GlobalData.Modes.UIWizardMode.ToString)
            Logging.Writelog("gv_GlobalData.ActiveGIS.GisLayout: " & gv_GlobalData.ActiveGIS.GisLayout.ToString)


            Logging.Writelog("TryBest...")
            ' gisbase installers skip detection entirely: the mode stays mode_CompleteWizard, the
            ' layout is whatever the start of the method left, and the network browser button is
            ' disabled.
            If gv_GlobalData.Modes.GistallerType = gstype_gisbase Then
                gv_frmSelector.but_NetBrowser.Enabled = False
                Logging.Writelog("minimal setting gisbase")
                Logging.Writelog("gv_GlobalData.Modes.UIWizardMode.: " & gv_GlobalData.Modes.UIWizardMode.ToString)
                Logging.Writelog("gv_GlobalData.ActiveGIS.GisLayout: " & gv_GlobalData.ActiveGIS.GisLayout.ToString)
                Logging.PopLog()
                Return True
            End If

            ' gisenv installers only look at the COBOL runtime; each outcome sets
            ' mode_ManualReInst and returns without running the probes.
            If gv_GlobalData.Modes.GistallerType = gstype_gisenv Then

                Dim i_existCobDir As Boolean = False
                Dim i_existCobAcuini As Boolean = False
                ' Both flags are filled by reference. The directory (with or without the ini)
                ' gives gl__ex_complete_wiz, the ini alone gives gl__CobRun, and neither gives
                ' gl_notInstalled.
                COBOLdirectoryExist(i_existCobDir, i_existCobAcuini)

                Dim ALL_COBOL_exist As Boolean = i_existCobDir Or i_existCobAcuini

                If ALL_COBOL_exist = True Then

                    ' The both-present and directory-only branches produce the same mode and
                    ' layout; only the log text differs.
                    If i_existCobDir = True And i_existCobAcuini = True Then

                        gv_GlobalData.Modes.UIWizardMode = mode_ManualReInst
                        gv_GlobalData.ActiveGIS.GisLayout = gl__ex_complete_wiz
                        Logging.Writelog("non applicabile per questo gistype, but ALL COBOL exist")
                        Logging.Writelog("gv_GlobalData.Modes.UIWizardMode.: " & gv_GlobalData.Modes.UIWizardMode.ToString)
                        Logging.Writelog("gv_GlobalData.ActiveGIS.GisLayout: " & gv_GlobalData.ActiveGIS.GisLayout.ToString)
                        Logging.PopLog()
                        Return True

                    ElseIf i_existCobDir = True Then

                        gv_GlobalData.Modes.UIWizardMode = mode_ManualReInst
                        gv_GlobalData.ActiveGIS.GisLayout = gl__ex_complete_wiz
                        Logging.Writelog("non applicabile per questo gistype, but ACUCON COBOL exist")
                        Logging.Writelog("gv_GlobalData.Modes.UIWizardMode.: " & gv_GlobalData.Modes.UIWizardMode.ToString)
                        Logging.Writelog("gv_GlobalData.ActiveGIS.GisLayout: " & gv_GlobalData.ActiveGIS.GisLayout.ToString)
                        Logging.PopLog()
                        Return True

                    ElseIf i_existCobAcuini = True Then

                        gv_GlobalData.Modes.UIWizardMode = mode_ManualReInst
                        gv_GlobalData.ActiveGIS.GisLayout = gl__CobRun
                        Logging.Writelog("non applicabile per questo gistype, but ACURUN COBOL exist")
                        Logging.Writelog("gv_GlobalData.Modes.UIWizardMode.: " & gv_GlobalData.Modes.UIWizardMode.ToString)
                        Logging.Writelog("gv_GlobalData.ActiveGIS.GisLayout: " & gv_GlobalData.ActiveGIS.GisLayout.ToString)
                        Logging.PopLog()
                        Return True

                    Else
                        AbEnd(gv_GlobalData, TrapID__UIWizardMode_Unexpected, Nothing, Nothing, Nothing, "[>>> Gistaller Internal Error <<<] #1#")

                    End If
                Else
                    gv_GlobalData.Modes.UIWizardMode = mode_ManualReInst
                    gv_GlobalData.ActiveGIS.GisLayout = gl_notInstalled
                    Logging.Writelog("non applicabile per questo gistype, and COBOL not found")
                    Logging.Writelog("gv_GlobalData.Modes.UIWizardMode.: " & gv_GlobalData.Modes.UIWizardMode.ToString)
                    Logging.Writelog("gv_GlobalData.ActiveGIS.GisLayout: " & gv_GlobalData.ActiveGIS.GisLayout.ToString)
                    Logging.PopLog()
                    Return True
                End If
            End If


            ' A product setup on a PC that only has clients gets mode_ManualReInst with
            ' gl__ClientsOnly; other product setups fall through to the probes.
            If gv_GlobalData.Modes.GistallerType = gstype_ProductSetup Then
                If ThisPCHasOnlyClients() Then
                    gv_GlobalData.Modes.UIWizardMode = mode_ManualReInst
                    gv_GlobalData.ActiveGIS.GisLayout = gl__ClientsOnly
                    Logging.Writelog("installatore per applicativo con solo clients presenti, no wiz")
                    Logging.Writelog("gv_GlobalData.Modes.UIWizardMode.: " & gv_GlobalData.Modes.UIWizardMode.ToString)
                    Logging.Writelog("gv_GlobalData.ActiveGIS.GisLayout: " & gv_GlobalData.ActiveGIS.GisLayout.ToString)
                    Logging.PopLog()
                    Return True
                End If
            End If


            'NONE wizard to try
            gv_GlobalData.Modes.UIWizardMode = e__UIWizardMode.mode_CompleteWizard
            ' Starting state for the probe chain: any probe that changes the mode away from
            ' mode_CompleteWizard ends the search with its own choice.
            gv_GlobalData.ActiveGIS.GisLayout = gl__notApplicable
            Logging.Writelog("gv_GlobalData.Modes.UIWizardMode.: " & gv_GlobalData.Modes.UIWizardMode.ToString)
            Logging.Writelog("gv_GlobalData.ActiveGIS.GisLayout: " & gv_GlobalData.ActiveGIS.GisLayout.ToString)


            '1) try wiz_MUI
            Logging.Writelog("wizard_trying: TryBestUIWizard_MUI()")
            ' Only the MUI probe returns False on a normal path (UpdateMUIStatus failing), and it
            ' has already rolled the mode back before this method propagates the failure.
            If TryBestUIWizard_MUI() = False Then
                Logging.Writelog(Boolean.FalseString)
                Logging.PopLog()
                Return False
            End If
            ' When MUI is on, the MUI probe either fails or sets a Mui mode, so a MUI install
            ' never reaches the local-only probe.
            If gv_GlobalData.Modes.UIWizardMode <> e__UIWizardMode.mode_CompleteWizard Then
                Logging.Writelog("gv_GlobalData.Modes.UIWizardMode.: " & gv_GlobalData.Modes.UIWizardMode.ToString)
                Logging.Writelog("gv_GlobalData.ActiveGIS.GisLayout: " & gv_GlobalData.ActiveGIS.GisLayout.ToString)
                Logging.Writelog(Boolean.TrueString)
                Logging.PopLog()
                Return True
            End If


            '2) try wiz_local_only
            Logging.Writelog("wizard_trying: TryBestUIWizard_LocalOnly()")
            ' The local-only probe leaves the mode at mode_CompleteWizard for clients-only PCs,
            ' most mixed layouts, a missing GIS or runtime, and a booting AcuConnect service,
            ' letting the server-only probe decide those.
            If TryBestUIWizard_LocalOnly() = False Then
                Logging.Writelog(Boolean.FalseString)
                Logging.PopLog()
                Return False
            End If
            If gv_GlobalData.Modes.UIWizardMode <> e__UIWizardMode.mode_CompleteWizard Then
                Logging.Writelog("gv_GlobalData.Modes.UIWizardMode.: " & gv_GlobalData.Modes.UIWizardMode.ToString)
                Logging.Writelog("gv_GlobalData.ActiveGIS.GisLayout: " & gv_GlobalData.ActiveGIS.GisLayout.ToString)
                Logging.Writelog(Boolean.TrueString)
                Logging.PopLog()
                Return True
            End If


            '3) try wiz_server_only
            Logging.Writelog("wizard_trying: TryBestUIWizard_ServerOnly()")
            ' Reached only when the local-only probe stayed undecided; its gl_notInstalled or
            ' gl__ServerComponentOnly layouts are what this probe turns into run-only reinstall.
            If TryBestUIWizard_ServerOnly() = False Then
                Logging.Writelog(Boolean.FalseString)
                Logging.PopLog()
                Return False
            End If
            If gv_GlobalData.Modes.UIWizardMode <> e__UIWizardMode.mode_CompleteWizard Then
                Logging.Writelog("gv_GlobalData.Modes.UIWizardMode.: " & gv_GlobalData.Modes.UIWizardMode.ToString)
                Logging.Writelog("gv_GlobalData.ActiveGIS.GisLayout: " & gv_GlobalData.ActiveGIS.GisLayout.ToString)
                Logging.Writelog(Boolean.TrueString)
                Logging.PopLog()
                Return True
            End If

            'last chance if something's setted up externally
            Logging.Writelog("No wizard to apply, if undef try to set layout type")
            ' Fallback when no probe chose a mode: manual reinstall. A layout set elsewhere is
            ' accepted, so only an undefined, non-mixed layout goes to AbEnd. For example, an
            ' olivades installer without the AcuRun executable gets gl_notInstalled from the
            ' local-only probe and is left untouched by the server-only probe, so it ends here as
            ' mode_ManualReInst with no AbEnd.
            gv_GlobalData.Modes.UIWizardMode = e__UIWizardMode.mode_ManualReInst
            If gv_GlobalData.ActiveGIS.GisLayout = e__GisLayout.gl__notApplicable AndAlso Not IsMixedLayout() Then
                AbEnd(Nothing, TrapID__NA_Layout, Nothing, Nothing, Nothing, "Unable to set layout type")
            End If

            Logging.Writelog("gv_GlobalData.Modes.UIWizardMode.: " & gv_GlobalData.Modes.UIWizardMode.ToString)
            Logging.Writelog("gv_GlobalData.ActiveGIS.GisLayout: " & gv_GlobalData.ActiveGIS.GisLayout.ToString)
            Logging.Writelog(Boolean.TrueString)
            Logging.PopLog()
            Return True

        Catch ex As Exception
            ' Any exception goes to AbEnd with its HResult and trace; if AbEnd returns, the
            ' function yields the default value False.
            Terminate.AbEnd(gv_GlobalData, ex.HResult, Nothing, GetTraceInfos(ex), ex.Message, Nothing)
        End Try
    End Function

    ''' <summary>
    ''' Returns True with the mode unchanged when MUI is off, so the chain continues. When MUI is
    ''' on, the first run maps to mode_MuiTotalInst and later runs map to mode_MuiLocalUpDate, both
    ''' with gl__PipeRun. Unless a local installer is forced, UpdateMUIStatus must then succeed.
    ''' Forcing the local installer keeps the Mui mode but switches the layout to gl__CobRun.
    ''' </summary>
    Private Function TryBestUIWizard_MUI() As Boolean
        'Multi Installer Single one !
        Try
            Logging.PushLog()
            Logging.Writelog("TryBestUIWizard_MUI")

            If gv_GlobalData.GistSettings.MultInstaller.IsOn = False Then
                Logging.Writelog("MUI is off, non applicabile")
                Logging.Writelog(Boolean.TrueString)
                Logging.PopLog()
                Return True
            End If

            Logging.Writelog("gv_GlobalData.Modes.MUIForceLocalInstaller.........: " & gv_GlobalData.Modes.MUIForceLocalInstaller.ToString)
            Logging.Writelog("gv_GlobalData.GistSettings.MultInstaller.IsFirstRun: " & gv_GlobalData.GistSettings.MultInstaller.IsFirstRun.ToString)

            ' IsFirstRun is a Boolean, so exactly one of the two branches runs and a Mui mode is
            ' always assigned here.
            If gv_GlobalData.GistSettings.MultInstaller.IsFirstRun = True Then
                Logging.Writelog("wizard_assume: " & mode_MuiTotalInst.ToString)
                gv_GlobalData.Modes.UIWizardMode = mode_MuiTotalInst
                gv_GlobalData.ActiveGIS.GisLayout = gl__PipeRun
            ElseIf gv_GlobalData.GistSettings.MultInstaller.IsFirstRun = False Then
                Logging.Writelog("wizard_assume: " & mode_MuiLocalUpDate.ToString)
                gv_GlobalData.Modes.UIWizardMode = mode_MuiLocalUpDate
                gv_GlobalData.ActiveGIS.GisLayout = gl__PipeRun
            End If

            If gv_GlobalData.Modes.MUIForceLocalInstaller = False Then
                ' On failure only the mode is rolled back; the layout stays gl__PipeRun.
                If UpdateMUIStatus() = False Then
                    Logging.Writelog("wizard_reseTo: " & e__UIWizardMode.mode_CompleteWizard.ToString)
                    gv_GlobalData.Modes.UIWizardMode = e__UIWizardMode.mode_CompleteWizard
                    Logging.Writelog(Boolean.FalseString)
                    Logging.PopLog()
                    Return False
                End If
            Else
                gv_GlobalData.Modes.UseLocalInstaller = True
                gv_GlobalData.ActiveGIS.GisLayout = gl__CobRun
            End If

            Logging.Writelog(Boolean.TrueString)
            Logging.PopLog()

            Return True

        Catch ex As Exception
            Terminate.AbEnd(gv_GlobalData, ex.HResult, Nothing, GetTraceInfos(ex), ex.Message, Nothing)
        End Try
    End Function

    ''' <summary>
    ''' Every Return here gives True. The probe either commits the PC to local-only management
    ''' (mode_ManageSigle, gl__CobRun, local installer) or leaves the mode undecided, sometimes
    ''' after setting a layout for the server-only probe to read.
    ''' </summary>
    Private Function TryBestUIWizard_LocalOnly() As Boolean '(Advanced WIZARD )
        Try
            Logging.PushLog()
            Logging.Writelog("TryBestUIWizard_LocalOnly")

            ' Clients-only PCs are left undecided here so the server-only probe can map
            ' gl__ClientsOnly to run-only reinstall.
            If ThisPCHasOnlyClients() Then
                Logging.Writelog(Boolean.TrueString)
                Logging.PopLog()
                Return True
            End If


            Dim myLayout As e__GisLayout
            ' For mixed layouts the existing layout is kept. Only gl__newPack with
            ' EnableSigSelection off can change the mode, and only through the question to the
            ' user.
            If IsMixedLayout() Then

                Logging.Writelog("(MIXED) gv_GlobalData.ActiveGIS.GisLayout: " & gv_GlobalData.ActiveGIS.GisLayout.ToString)
                myLayout = gv_GlobalData.ActiveGIS.GisLayout

                If myLayout = e__GisLayout.gl__newPack Then 'newPack when found but not newSigla
                    ' With EnableSigSelection on, the mode stays undecided and no question is
                    ' asked.
                    If gv_GlobalData.UIforms.UIoptions.EnableSigSelection = True Then
                        Logging.Writelog(Boolean.TrueString)
                        Logging.PopLog()
                        Return True
                    Else
                        'ask for choice for (multi) giPack in a locally installed PC
                        If MsgBox("" _
                                & "Su questo PC sono installati dei Clients e delle sigle Locali." & vbCrLf _
                                & "Preferisci gestire prima le installazioni Locali ?" & vbCrLf _
                            , MsgBoxStyle.YesNo Or MsgBoxStyle.DefaultButton2 Or MsgBoxStyle.SystemModal, "Selezione sigle") = MsgBoxResult.Yes Then
                            ' The question is system-modal and defaults to No (DefaultButton2).
                            ' Only Yes switches to local management; No leaves the mode undecided.
                            gv_GlobalData.Modes.UIWizardMode = mode_ManageSigle
                            gv_GlobalData.Modes.UseLocalInstaller = True
                        End If
                    End If

                    Logging.Writelog(Boolean.TrueString)
                    Logging.PopLog()
                    Return True

                ElseIf myLayout = e__GisLayout.gl__instancex Then 'instancex when found but not multi_ditta
                    Logging.Writelog(Boolean.TrueString)
                    Logging.PopLog()
                    Return True
                Else
                    Logging.Writelog("layout unknow, return true")
                    Logging.Writelog(Boolean.TrueString)
                    Logging.PopLog()
                    Return True
                End If
            End If

            Logging.Writelog("GistallerType: " & gv_GlobalData.Modes.GistallerType.ToString)

            ' gisbase and gisenv never arrive here from TryBestUIWizard, since it has already
            ' returned for them. A type outside the four listed ends in AbEnd.
            Select Case gv_GlobalData.Modes.GistallerType
                Case Is = e__GistallerType.gstype_gisbase,
                          e__GistallerType.gstype_gisenv,
                          e__GistallerType.gstype_ProductSetup,
                          e__GistallerType.gstype_olivades

                    Logging.Writelog("Search for: " & gv_GlobalData.ActiveGIS.COBOL.AliasPath)
                    Logging.Writelog("     & for: " & gv_GlobalData.Paths.GiDesk_P.GiDeskDir)

                    ' Both being missing means no GIS at all. If only one is missing the method
                    ' goes on. For example, a PC with the GiDesk folder but no alias file, and
                    ' with the AcuRun executable present, reaches the default below and becomes
                    ' local-only.
                    If File.Exists(gv_GlobalData.ActiveGIS.COBOL.AliasPath) = False And
                    Directory.Exists(gv_GlobalData.Paths.GiDesk_P.GiDeskDir) = False Then
                        Logging.Writelog("Immpossibile accedere al file..: " & gv_GlobalData.ActiveGIS.COBOL.AliasPath)
                        Logging.Writelog("Immpossibile accedere allal dir: " & gv_GlobalData.Paths.GiDesk_P.GiDeskDir)

                        gv_GlobalData.ActiveGIS.GisLayout = gl_notInstalled
                        Logging.Writelog("pc senza gis, assume NO localonly")
                        gv_GlobalData.Modes.UIWizardMode = e__UIWizardMode.mode_CompleteWizard
                        Logging.Writelog(Boolean.TrueString)
                        Logging.PopLog()
                        Return True
                    End If

                    Logging.Writelog("Search for: " & gv_GlobalData.ActiveGIS.COBOL.AcuRunExePath)
                    ' Without the AcuRun executable the PC cannot run locally. The server-only
                    ' probe treats the resulting gl_notInstalled the same as
                    ' gl__ServerComponentOnly.
                    If File.Exists(gv_GlobalData.ActiveGIS.COBOL.AcuRunExePath) = False Then
                        Logging.Writelog("Immpossibile accedere al file..: " & gv_GlobalData.ActiveGIS.COBOL.AcuRunExePath)

                        gv_GlobalData.ActiveGIS.GisLayout = gl_notInstalled
                        Logging.Writelog("pc senza runtime locale, NO localonly")
                        gv_GlobalData.Modes.UIWizardMode = e__UIWizardMode.mode_CompleteWizard
                        Logging.Writelog(Boolean.TrueString)
                        Logging.PopLog()
                        Return True
                    End If

                    Logging.Writelog("Search for: " & gv_GlobalData.ActiveGIS.COBOL.AliasPath)
                    If File.Exists(gv_GlobalData.ActiveGIS.COBOL.AliasPath) = True Then
                        Logging.Writelog("Found: " & gv_GlobalData.ActiveGIS.COBOL.AliasPath)

                        Logging.Writelog("Search for an active acuservice")


                        ' Of the status flags filled below, only acuconBoot is read by this
                        ' method.
                        Get_GisAcuini(gv_GlobalData, gv_GlobalData.Paths.GisAcuiniPath)
                        Dim acuconBoot As Boolean,
                            acuconUp As Boolean,
                            acuconRun As Boolean,
                            acuconInavailable As Boolean,
                            connectionTYPE As Boolean

                        Get_AcuConnectStatus(gv_GlobalData,
                                        acuconBoot,
                                        acuconUp,
                                        acuconRun,
                                        acuconInavailable,
                                        connectionTYPE)

                        ' Both branches give gl__ServerComponentOnly with the mode undecided,
                        ' whatever the installation count; they differ only in the log text.
                        ' Without acuconBoot the PC drops to the local-only default.
                        If gv_GlobalData.ActiveGIS.Installazioni.Count = 0 And acuconBoot = True Then
                            gv_GlobalData.ActiveGIS.GisLayout = gl__ServerComponentOnly
                            Logging.Writelog("nessun prodotto && server con acuconnect, NO localonly")
                            gv_GlobalData.Modes.UIWizardMode = e__UIWizardMode.mode_CompleteWizard
                            Logging.Writelog(Boolean.TrueString)
                            Logging.PopLog()
                            Return True

                        ElseIf gv_GlobalData.ActiveGIS.Installazioni.Count > 0 And acuconBoot = True Then
                            gv_GlobalData.ActiveGIS.GisLayout = gl__ServerComponentOnly
                            Logging.Writelog("prodotti presenti && server con acuconnect, NO localonly")
                            gv_GlobalData.Modes.UIWizardMode = e__UIWizardMode.mode_CompleteWizard
                            Logging.Writelog(Boolean.TrueString)
                            Logging.PopLog()
                            Return True
                        Else
                            Logging.Writelog("TryBestUIWizard_LocalOnly(): #else 1# ")
                        End If
                    Else
                        Logging.Writelog("TryBestUIWizard_LocalOnly(): #else 2# ")
                    End If

                Case Else
                    AbEnd(gv_GlobalData, TrapID__NA_Gistype, Nothing, Nothing, Nothing, "Tipo installatore sconosciuto: " & gv_GlobalData.Modes.GistallerType.ToString)
            End Select


            ' Reached when the runtime exists and no booting AcuConnect was found, or when the
            ' alias file is missing but the GiDesk folder exists.
            Logging.Writelog("default: assume wizard as localOnly")
            gv_GlobalData.Modes.UIWizardMode = e__UIWizardMode.mode_ManageSigle
            gv_GlobalData.ActiveGIS.GisLayout = gl__CobRun
            gv_GlobalData.Modes.UseLocalInstaller = True
            Logging.Writelog(Boolean.TrueString)
            Logging.PopLog()
            Return True

        Catch ex As Exception
            Terminate.AbEnd(gv_GlobalData, ex.HResult, Nothing, GetTraceInfos(ex), ex.Message, Nothing)
        End Try
    End Function

    ''' <summary>
    ''' Decides whether the PC should only run against a server, meaning mode_RunOnlyReInst without
    ''' the local installer. Mixed layouts act only on gl__ClientsOnly. Installer types other than
    ''' gisbase, gisenv and ProductSetup, such as gstype_olivades, return with the mode unchanged
    ''' and leave the decision to the fallback in TryBestUIWizard.
    ''' </summary>
    Private Function TryBestUIWizard_ServerOnly() As Boolean
        Try
            Logging.PushLog()
            Logging.Writelog("TryBestUIWizard_ServerOnly")

            If IsMixedLayout() Then

                Logging.Writelog("(MIXED) gv_GlobalData.ActiveGIS.GisLayout: " & gv_GlobalData.ActiveGIS.GisLayout.ToString)
                Dim myLayout As e__GisLayout = gv_GlobalData.ActiveGIS.GisLayout

                If myLayout = e__GisLayout.gl__ClientsOnly Then
                    gv_GlobalData.Modes.UIWizardMode = mode_RunOnlyReInst
                    gv_GlobalData.Modes.UseLocalInstaller = False
                    Logging.Writelog(Boolean.TrueString)
                    Logging.PopLog()
                    Return True
                Else
                    Logging.Writelog(Boolean.TrueString)
                    Logging.PopLog()
                    Return True
                End If
            End If


            Logging.Writelog("GistallerType: " & gv_GlobalData.Modes.GistallerType.ToString)

            Select Case gv_GlobalData.Modes.GistallerType
                Case Is = e__GistallerType.gstype_gisbase,
                          e__GistallerType.gstype_gisenv,
                          e__GistallerType.gstype_ProductSetup

                    If File.Exists(gv_GlobalData.ActiveGIS.COBOL.AliasPath) = False And
                            Directory.Exists(gv_GlobalData.Paths.GiDesk_P.GiDeskDir) = False Then
                        ' With no alias file and no GiDesk folder, the mode stays undecided, and
                        ' the fallback in TryBestUIWizard turns it into manual reinstall with
                        ' gl_notInstalled, which does not trigger AbEnd.
                        gv_GlobalData.ActiveGIS.GisLayout = gl_notInstalled
                        gv_GlobalData.Modes.UIWizardMode = e__UIWizardMode.mode_CompleteWizard
                        Logging.Writelog("return cause NO gis found, assume: NOT ServerOnly")
                        Logging.Writelog(Boolean.TrueString)
                        Logging.PopLog()
                        Return True
                    End If

                    Get_GisAcuini(gv_GlobalData, gv_GlobalData.Paths.GisAcuiniPath)
                    Dim acuconBoot As Boolean,
                            acuconUp As Boolean,
                            acuconRun As Boolean,
                            acuconInavailable As Boolean,
                            connectionTYPE As Boolean

                    Get_AcuConnectStatus(gv_GlobalData,
                                     acuconBoot,
                                     acuconUp,
                                     acuconRun,
                                     acuconInavailable,
                                     connectionTYPE)

                    ' Unlike the local-only probe, this probe switches the layout only when there
                    ' is at most one installation. For example, 0 or 1 installations with
                    ' acuconBoot give gl__ServerComponentOnly. With 2, the layout keeps any
                    ' earlier value, such as a gl__ServerComponentOnly already set by the
                    ' local-only probe.
                    If gv_GlobalData.ActiveGIS.Installazioni.Count <= 1 And acuconBoot = True Then
                        gv_GlobalData.ActiveGIS.GisLayout = gl__ServerComponentOnly
                        Logging.Writelog("change layout: " & gv_GlobalData.ActiveGIS.GisLayout.ToString)
                    End If

                    ' gl_notInstalled and gl__ServerComponentOnly both become run-only reinstall.
                    ' Any other layout returns undecided, so TryBestUIWizard falls back to manual
                    ' reinstall.
                    Select Case gv_GlobalData.ActiveGIS.GisLayout
                        Case Is = gl_notInstalled, gl__ServerComponentOnly

                            'non ci sono prodotti, nemmeno della cartella principale
                            gv_GlobalData.Modes.UIWizardMode = e__UIWizardMode.mode_RunOnlyReInst


                            gv_GlobalData.Modes.UseLocalInstaller = False
                            Logging.Writelog("gv_GlobalData.Modes.UIWizardMode.: " & gv_GlobalData.Modes.UIWizardMode.ToString)
                            Logging.Writelog("gv_GlobalData.ActiveGIS.GisLayout: " & gv_GlobalData.ActiveGIS.GisLayout.ToString)
                            Logging.Writelog(Boolean.TrueString)
                            Logging.PopLog()
                            Return True
                        Case Else
                            Logging.Writelog("return cause layout is set to: " & gv_GlobalData.ActiveGIS.GisLayout.ToString)
                            Logging.Writelog(Boolean.TrueString)
                            Logging.PopLog()
                            Return True
                    End Select

                Case Else

                    'Applicazioni installabili esterne (GiPack installers...)
                    Logging.Writelog(Boolean.TrueString)
                    Logging.PopLog()
                    Return True
            End Select


        Catch ex As Exception
            Terminate.AbEnd(gv_GlobalData, ex.HResult, Nothing, GetTraceInfos(ex), ex.Message, Nothing)
        End Try
    End Function

#End Region

#Region "Router: Sort"
    Public m_colSortorder As New Hashtable ' For the items in the ListView
    ''' <summary>
    ''' Sorting starts in Za order until changed.
    ''' </summary>
    Public m_colsortmode As e__SortMode = FormHelper.e__SortMode.Za

    ''' <summary>
    ''' Starts at column index 0.
    ''' </summary>
    Private m_selectedproductcol As Integer = 0 ' For the subItems
#End Region

End Module

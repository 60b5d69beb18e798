' Works out how this PC relates to a GIS installation and stores the result in
' gv_GlobalData.ActiveGIS.GisLayout, adjusting the wizard mode and the local-installer flag along
' the way. UpdateMUIStatus decides in a fixed priority order. A forced local install wins first.
' Then IsMixedLayout tries three mixed layouts built from ThisPCHasClients, the AcuConnect status
' and LocalCount. Finally the installer type and file checks choose a pure, master-only,
' server-only or local layout. All functions share gv_GlobalData as their only state and bracket
' their logging with PushLog/PopLog, while ResetWizardMode clears the wizard and settings switches
' and re-enables the selector form for manual choice.
Option Strict Off

Imports System.IO

Imports GistCore.Storage
Imports GistCore.Terminate
Imports GistCore.Logging
Imports GistCore.ACUhelper

Imports GistServer

Imports GisTypeLib.Enums
Imports GisTypeLib.Structures


Partial Module FormHelper


    ''' <summary>
    ''' Returns True and stores a layout when the PC has local installations (LocalCount &gt; 0) in
    ''' one of three mixes. The passes run in order and the first match wins, so a PC that meets
    ''' both pass 1 and pass 3 is classed as ClientServerLocal. The And operator does not
    ''' short-circuit, so ThisPCHasClients is evaluated and logged in every pass, even when an
    ''' earlier term is already False.
    ''' </summary>
    Private Function IsMixedLayout() As Boolean

        ' mResult is assigned only here and stays True, so it never decides a pass by itself.
        Dim mResult As Boolean = True

        Try

            ' Every normal return below calls PopLog first to match this PushLog; a new return
            ' path must do the same to keep the log nesting balanced.
            PushLog()
            Writelog("IsMixedLayout")

            Dim Is_Acuconnect_exist As Boolean
            Dim Is_Acurun_exist As Boolean
            Dim Is_Acuini_exist As Boolean
            Dim Is_Server As Boolean
            Dim Is_Online As Boolean

            ' Fills the status flags by reference at this one moment; the passes below test only
            ' Is_Acuconnect_exist and Is_Online from it.
            Get_AcuConnectStatus(gv_GlobalData, Is_Acuconnect_exist, Is_Acurun_exist, Is_Acuini_exist, Is_Server, Is_Online)
            Writelog("PASS 1/3 - CheckIf Is_A_ClientServerLocalSite...")
            ' Example: 5 installations with 2 local makes ThisPCHasClients True (5 differs from 2)
            ' and LocalCount 2 > 0; with AcuConnect present and online, this pass matches.
            If mResult _
                And ThisPCHasClients() _
                And Is_Acuconnect_exist _
                And Is_Online _
                And gv_GlobalData.ActiveGIS.LocalCount > 0 Then

                Writelog("Mixed layout is: e__GisLayout.Is_A_ClientServerLocalSite")
                Writelog("gv_GlobalData.ActiveGIS.Installazioni.Count.: " & gv_GlobalData.ActiveGIS.Installazioni.Count.ToString)
                Writelog("gv_GlobalData.ActiveGIS.LocalCount..........: " & gv_GlobalData.ActiveGIS.LocalCount.ToString)

                ' Both branches set the same layout and reset the wizard to Undef, so in this pass
                ' the wizard mode is reset whatever it was.
                Select Case gv_GlobalData.Modes.UIWizardMode
                    Case e__UIWizardMode.Wizard_AssistByUser, e__UIWizardMode.Wizard_AutomaticallyRun
                        gv_GlobalData.ActiveGIS.GisLayout = e__GisLayout.Is_A_ClientServerLocalSite
                        gv_GlobalData.Modes.UIWizardMode = e__UIWizardMode.Wizard_Undef_NOT_Started_Yet
                        Writelog("Wizard -> ReseTo Undef")
                    Case Else
                        gv_GlobalData.ActiveGIS.GisLayout = e__GisLayout.Is_A_ClientServerLocalSite
                        gv_GlobalData.Modes.UIWizardMode = e__UIWizardMode.Wizard_Undef_NOT_Started_Yet
                        Writelog("Wizard -> ReseTo Undef")
                End Select

                Writelog(Boolean.TrueString)
                PopLog()
                Return True
            End If


            ' Reached only when pass 1 failed. This pass needs clients and local installations
            ' with AcuConnect offline, and it does not test whether AcuConnect exists.
            Writelog("PASS 2/3 - CheckIf Is_A_ClientLocalSite...")
            If mResult _
                And ThisPCHasClients() _
                And gv_GlobalData.ActiveGIS.LocalCount > 0 _
                And Not Is_Online Then

                Writelog("Mixed layout is: e__GisLayout.Is_A_ClientLocalSite")
                Writelog("gv_GlobalData.ActiveGIS.Installazioni.Count.: " & gv_GlobalData.ActiveGIS.Installazioni.Count.ToString)
                Writelog("gv_GlobalData.ActiveGIS.LocalCount..........: " & gv_GlobalData.ActiveGIS.LocalCount.ToString)

                ' Unlike passes 1 and 3, an assisted or automatic wizard keeps its mode here; only
                ' other wizard modes are reset to Undef.
                Select Case gv_GlobalData.Modes.UIWizardMode
                    Case e__UIWizardMode.Wizard_AssistByUser, e__UIWizardMode.Wizard_AutomaticallyRun
                        gv_GlobalData.ActiveGIS.GisLayout = e__GisLayout.Is_A_ClientLocalSite
                        Writelog(Boolean.TrueString)
                        PopLog()
                        Return True
                    Case Else
                        gv_GlobalData.ActiveGIS.GisLayout = e__GisLayout.Is_A_ClientLocalSite
                        gv_GlobalData.Modes.UIWizardMode = e__UIWizardMode.Wizard_Undef_NOT_Started_Yet
                        Writelog("Wizard -> ReseTo Undef")
                        Writelog(Boolean.TrueString)
                        PopLog()
                        Return True
                End Select
            End If


            ' There is no ThisPCHasClients test, so this pass matches chiefly when every
            ' installation is local (Count equals LocalCount) and AcuConnect is present and
            ' online. A PC with clients that is online but has no AcuConnect matches none of the
            ' three passes and gets False.
            Writelog("PASS 3/3 - CheckIf Is_A_ServerLocalSite...")
            If mResult _
                And Is_Acuconnect_exist _
                And Is_Online _
                And gv_GlobalData.ActiveGIS.LocalCount > 0 Then

                Writelog("Mixed layout is: e__GisLayout.Is_A_ServerLocalSite")
                Writelog("gv_GlobalData.ActiveGIS.Installazioni.Count.: " & gv_GlobalData.ActiveGIS.Installazioni.Count.ToString)
                Writelog("gv_GlobalData.ActiveGIS.LocalCount..........: " & gv_GlobalData.ActiveGIS.LocalCount.ToString)

                Select Case gv_GlobalData.Modes.UIWizardMode
                    Case e__UIWizardMode.Wizard_AssistByUser, e__UIWizardMode.Wizard_AutomaticallyRun
                        gv_GlobalData.ActiveGIS.GisLayout = e__GisLayout.Is_A_ServerLocalSite
                        gv_GlobalData.Modes.UIWizardMode = e__UIWizardMode.Wizard_Undef_NOT_Started_Yet
                        Writelog("Wizard -> ReseTo Undef")
                        Writelog(Boolean.TrueString)
                        PopLog()
                        Return True
                    Case Else

                        gv_GlobalData.ActiveGIS.GisLayout = e__GisLayout.Is_A_ServerLocalSite
                        gv_GlobalData.Modes.UIWizardMode = e__UIWizardMode.Wizard_Undef_NOT_Started_Yet
                        Writelog("Wizard -> ReseTo Undef")
                        Writelog(Boolean.TrueString)
                        PopLog()
                        Return True

                End Select

            End If

            ' No pass matched, so GisLayout and the wizard mode keep whatever values they had on
            ' entry.
            Writelog("PASS END")
            Writelog("NO mixed layout !!")

            Writelog(Boolean.FalseString)
            PopLog()

            Return False

        Catch ex As Exception
            ' Exceptions go to AbEnd as a program error with trace info; if AbEnd returns, the
            ' function ends with the Boolean default, False.
            AbEnd(gv_GlobalData, GistCore.eAbendStatus.ProgramError, Nothing, GetTraceInfos(ex), ex.Message, Nothing)
        End Try


    End Function


    ''' <summary>
    ''' True only when no installation is local, at least one exists, and there is no file at
    ''' UpdatingCOBOL.AliasPath. On a match it sets OnlyClientsSite and resets the wizard to Undef;
    ''' on no match it changes nothing.
    ''' </summary>
    Private Function ThisPCHasOnlyClients() As Boolean

        Try

            PushLog()
            Writelog("ThisPCHasOnlyClients")

            ' During a multi-installer run after the first pack, this returns False straight away,
            ' so later packs never switch the layout to OnlyClients here.
            If gv_GlobalData.GistSettings.MultInstaller.IsOn _
                And Not gv_GlobalData.GistSettings.MultInstaller.IsFirstRun Then

                Writelog("MUI on, next pack, must go on ....")
                Writelog(Boolean.FalseString)
                PopLog()
                Return False

            End If

            Writelog("check if onlyclients")

            ' Example: LocalCount 0 with 3 installations and no alias file gives True; LocalCount
            ' 0 with 0 installations gives False, so an empty PC is not clients-only. The alias
            ' tested belongs to UpdatingCOBOL, not ActiveGIS.COBOL.
            If gv_GlobalData.ActiveGIS.LocalCount = 0 _
                And gv_GlobalData.ActiveGIS.Installazioni.Count > 0 _
                And Not File.Exists(gv_GlobalData.UpdatingCOBOL.AliasPath) Then

                gv_GlobalData.ActiveGIS.GisLayout = e__GisLayout.Is_A_OnlyClientsSite
                gv_GlobalData.Modes.UIWizardMode = e__UIWizardMode.Wizard_Undef_NOT_Started_Yet

                Writelog("non esiste gv_GlobalData.UpdatingCOBOL.AliasPath: " & gv_GlobalData.UpdatingCOBOL.AliasPath)
                Writelog("ci sono solo clients, (local)=" & gv_GlobalData.ActiveGIS.LocalCount.ToString & _
                         ", Total: " & gv_GlobalData.ActiveGIS.Installazioni.Count.ToString)

                Writelog(Boolean.TrueString)
                PopLog()
                Return True

            Else

                Writelog(Boolean.FalseString)
                PopLog()
                Return False

            End If

        Catch ex As Exception
            AbEnd(gv_GlobalData, GistCore.eAbendStatus.ProgramError, Nothing, GetTraceInfos(ex), ex.Message, Nothing)
        End Try

    End Function


    ''' <summary>
    ''' True when at least one installation is not local, judged by Count differing from LocalCount.
    ''' It only reads and logs, so IsMixedLayout can call it repeatedly. Example: 4 total with 1
    ''' local gives True; 4 total with 4 local gives False; 0 total gives False whatever LocalCount
    ''' is.
    ''' </summary>
    Private Function ThisPCHasClients() As Boolean

        Try

            PushLog()
            Writelog("ThisPCHasClients()")

            Writelog("gv_GlobalData.ActiveGIS.Installazioni.Count.....: " & gv_GlobalData.ActiveGIS.Installazioni.Count.ToString)
            Writelog("gv_GlobalData.ActiveGIS.LocalCount..............: " & gv_GlobalData.ActiveGIS.LocalCount.ToString)

            If gv_GlobalData.ActiveGIS.Installazioni.Count > 0 _
                And gv_GlobalData.ActiveGIS.Installazioni.Count <> gv_GlobalData.ActiveGIS.LocalCount Then

                Writelog(Boolean.TrueString)
                PopLog()
                Return True

            Else

                Writelog(Boolean.FalseString)
                PopLog()
                Return False

            End If

        Catch ex As Exception
            AbEnd(gv_GlobalData, GistCore.eAbendStatus.ProgramError, Nothing, GetTraceInfos(ex), ex.Message, Nothing)
        End Try

    End Function


    ''' <summary>
    ''' Reports through the two ByRef arguments whether the files at ActiveGIS.COBOL.AliasPath and
    ''' AcuRunExePath exist. It checks files, not directories. It returns True whenever no exception
    ''' occurs, so callers must read the arguments rather than the result.
    ''' </summary>
    Private Function COBOLdirectoryExist(ByRef p_acuconnectexist As Boolean,
                                         ByRef p_acurunexist As Boolean) As Boolean

        Try

            PushLog()
            Writelog("COBOLdirectoryExist")

            p_acuconnectexist = File.Exists(gv_GlobalData.ActiveGIS.COBOL.AliasPath)
            p_acurunexist = File.Exists(gv_GlobalData.ActiveGIS.COBOL.AcuRunExePath)

            Writelog("p_acuconnectexist: " & p_acuconnectexist.ToString)
            Writelog("p_acurunexist....: " & p_acurunexist.ToString)

            Writelog(Boolean.TrueString)
            PopLog()
            Return True

        Catch ex As Exception
            AbEnd(gv_GlobalData, GistCore.eAbendStatus.ProgramError, Nothing, GetTraceInfos(ex), ex.Message, Nothing)
        End Try


    End Function


    ''' <summary>
    ''' Fixes the layout for the run and, where a local install is chosen, sets UseLocalInstaller.
    ''' The order is forced local, then mixed layout, then installer-type checks, then the
    ''' ServerLocal default. Every normal path returns True, so callers learn the outcome only from
    ''' gv_GlobalData.
    ''' </summary>
    Public Function UpdateMUIStatus() As Boolean


        Try

            PushLog()
            Writelog("UpdateMUIStatus")
            Writelog("gv_GlobalData.ActiveGIS.GisLayout: " & gv_GlobalData.ActiveGIS.GisLayout.ToString)

            Writelog("If gv_GlobalData.Modes.MUIForceLocalInstaller then ...")
            ' A forced local install converts only ClientServerLocal to ServerLocal and keeps any
            ' other layout, including Undef; UseLocalInstaller is set True in every case.
            If gv_GlobalData.Modes.MUIForceLocalInstaller Then
                Writelog("Change, return, cause MUIForceLocalInstaller")
                Select Case gv_GlobalData.ActiveGIS.GisLayout
                    Case e__GisLayout.Is_A_ClientServerLocalSite
                        gv_GlobalData.ActiveGIS.GisLayout = e__GisLayout.Is_A_ServerLocalSite
                    Case e__GisLayout.Is_A_ServerLocalSite
                        gv_GlobalData.ActiveGIS.GisLayout = e__GisLayout.Is_A_ServerLocalSite
                End Select
                gv_GlobalData.Modes.UseLocalInstaller = True
                Writelog("new gv_GlobalData.Modes.UseLocalInstaller: " & gv_GlobalData.Modes.UseLocalInstaller.ToString)
                Writelog("new gv_GlobalData.ActiveGIS.GisLayout....: " & gv_GlobalData.ActiveGIS.GisLayout.ToString)
                Writelog(Boolean.TrueString)
                PopLog()
                Return True

            End If

            Writelog("If FormHelper.IsMixedLayout() Then ...")
            ' When IsMixedLayout returns True it has already stored a layout, and this Select
            ' narrows it. ClientServerLocal becomes ServerLocal with the local installer.
            ' ClientLocal becomes OnlyClients and leaves UseLocalInstaller untouched. ServerLocal
            ' is kept as it is.
            If FormHelper.IsMixedLayout() Then

                Select Case gv_GlobalData.ActiveGIS.GisLayout
                    Case e__GisLayout.Is_A_ServerLocalSite
                        Writelog(Boolean.TrueString)
                        PopLog()
                        Return True
                    Case e__GisLayout.Is_A_ClientServerLocalSite
                        gv_GlobalData.ActiveGIS.GisLayout = e__GisLayout.Is_A_ServerLocalSite
                        gv_GlobalData.Modes.UseLocalInstaller = True
                        Writelog("new gv_GlobalData.Modes.UseLocalInstaller: " & gv_GlobalData.Modes.UseLocalInstaller.ToString)
                        Writelog(Boolean.TrueString)
                        PopLog()
                        Return True
                    Case e__GisLayout.Is_A_ClientLocalSite
                        gv_GlobalData.ActiveGIS.GisLayout = e__GisLayout.Is_A_OnlyClientsSite
                        Writelog(Boolean.TrueString)
                        PopLog()
                        Return True
                    Case Else
                        Writelog("NO changes, return cause IsMixed")
                        Writelog(Boolean.TrueString)
                        PopLog()
                        Return True
                End Select

            End If

            ' Refreshed by Get_AcuConnectStatus only on the branch where the alias file exists;
            ' Is_Online is read only there.
            Dim Is_Acuconnect_exist As Boolean
            Dim Is_Acurun_exist As Boolean
            Dim Is_Acuini_exist As Boolean
            Dim Is_Server As Boolean
            Dim Is_Online As Boolean

            Writelog("Continue to CheckOn GistallerType: " & gv_GlobalData.Modes.GistallerType.ToString)
            ' Only the PC and SERVER installer types get these checks; any other type goes
            ' straight to the default ServerLocal layout with the local installer.
            Select Case gv_GlobalData.Modes.GistallerType

                Case e__GistallerType.Is_GisInstallerForPC,
                     e__GistallerType.Is_GisInstallerForSERVER

                    Writelog("gis presente ? ...")
                    ' Both sides are evaluated because And does not short-circuit. The layout
                    ' becomes PureMonosito only when neither the alias file nor the GiDesk folder
                    ' exists.
                    If Not File.Exists(gv_GlobalData.ActiveGIS.COBOL.AliasPath) And Not Directory.Exists(gv_GlobalData.Paths.GiDesk_P.GiDeskDir) Then

                        gv_GlobalData.ActiveGIS.GisLayout = e__GisLayout.Is_A_PureMonosito
                        Writelog("Change, return, cause PureMonositoPC")
                        Writelog("pc senza gis, no locals changes")
                        Writelog("new gv_GlobalData.ActiveGIS.GisLayout....: " & gv_GlobalData.ActiveGIS.GisLayout.ToString)
                        ' An assisted or automatic wizard keeps its mode and any other mode is
                        ' reset to Undef; the later branches apply the same rule.
                        Select Case gv_GlobalData.Modes.UIWizardMode
                            Case e__UIWizardMode.Wizard_AssistByUser, e__UIWizardMode.Wizard_AutomaticallyRun
                                Writelog("wizard_keep: " & gv_GlobalData.Modes.UIWizardMode.ToString)
                            Case Else
                                Writelog("wizard_reset")
                                gv_GlobalData.Modes.UIWizardMode = e__UIWizardMode.Wizard_Undef_NOT_Started_Yet
                                Writelog("new gv_GlobalData.ActiveGIS.GisLayout....: " & gv_GlobalData.ActiveGIS.GisLayout.ToString)
                        End Select

                        Writelog(Boolean.TrueString)
                        PopLog()
                        Return True

                    End If

                    Writelog("acuconnect presente ? ...")
                    If File.Exists(gv_GlobalData.ActiveGIS.COBOL.AliasPath) Then

                        Writelog("SI, acuconnect presente: " & gv_GlobalData.ActiveGIS.COBOL.AliasPath)
                        ' The ini at GisAcuiniPath is read first, then the status flags are
                        ' refreshed for the two tests that follow.
                        Call Get_GisAcuini(gv_GlobalData, gv_GlobalData.Paths.GisAcuiniPath)
                        Call Get_AcuConnectStatus(gv_GlobalData, Is_Acuconnect_exist, Is_Acurun_exist, Is_Acuini_exist, Is_Server, Is_Online)

                        Writelog("empty ? ...")
                        ' With AcuConnect online, no installations gives MasterOnlySite and one or
                        ' more gives ServerOnlySite. When it is offline, neither test matches and
                        ' control drops to the default ServerLocal layout at the end.
                        If gv_GlobalData.ActiveGIS.Installazioni.Count = 0 _
                            And Is_Online Then

                            gv_GlobalData.ActiveGIS.GisLayout = e__GisLayout.Is_A_MasterOnlySite
                            Writelog("nessun prodotto ma server con acuconnect, no locals changes")
                            Writelog("new gv_GlobalData.ActiveGIS.GisLayout....: " & gv_GlobalData.ActiveGIS.GisLayout.ToString)
                            Select Case gv_GlobalData.Modes.UIWizardMode
                                Case e__UIWizardMode.Wizard_AssistByUser, e__UIWizardMode.Wizard_AutomaticallyRun
                                    Writelog("wizard_keep: " & gv_GlobalData.Modes.UIWizardMode.ToString)
                                Case Else
                                    Writelog("wizard_reset")
                                    gv_GlobalData.Modes.UIWizardMode = e__UIWizardMode.Wizard_Undef_NOT_Started_Yet
                                    Writelog("new gv_GlobalData.ActiveGIS.GisLayout....: " & gv_GlobalData.ActiveGIS.GisLayout.ToString)
                            End Select

                            Writelog(Boolean.TrueString)
                            PopLog()
                            Return True

                        End If

                        Writelog("any productss ?")
                        If gv_GlobalData.ActiveGIS.Installazioni.Count > 0 _
                            And Is_Online Then

                            gv_GlobalData.ActiveGIS.GisLayout = e__GisLayout.Is_A_ServerOnlySite
                            Writelog("prodotti presenti e server con acuconnect, no locals changes")
                            Select Case gv_GlobalData.Modes.UIWizardMode
                                Case e__UIWizardMode.Wizard_AssistByUser, e__UIWizardMode.Wizard_AutomaticallyRun
                                    Writelog("wizard_keep: " & gv_GlobalData.Modes.UIWizardMode.ToString)
                                Case Else
                                    Writelog("wizard_reset")
                                    gv_GlobalData.Modes.UIWizardMode = e__UIWizardMode.Wizard_Undef_NOT_Started_Yet
                                    Writelog("new gv_GlobalData.ActiveGIS.GisLayout....: " & gv_GlobalData.ActiveGIS.GisLayout.ToString)
                            End Select


                            Writelog(Boolean.TrueString)
                            PopLog()
                            Return True

                        End If

                    Else

                        ' Reached only when the alias file is missing but the GiDesk folder
                        ' exists, because the case with both missing has already returned.
                        Writelog("NO, acuconnect not found")
                        Writelog("local runtime license ?")

                        ' A local runtime license forces the ServerLocal layout with the local
                        ' installer. Without one, the layout is left unchanged and only the wizard
                        ' rule applies.
                        If AcuLicense.RuntimeLicV3Exist(gv_GlobalData) Then

                            Writelog("local runtime license found")
                            Writelog("Change, return, force local !")
                            gv_GlobalData.ActiveGIS.GisLayout = e__GisLayout.Is_A_ServerLocalSite
                            gv_GlobalData.Modes.UseLocalInstaller = True
                            Writelog("new gv_GlobalData.Modes.UseLocalInstaller: " & gv_GlobalData.Modes.UseLocalInstaller.ToString)
                            Writelog("new gv_GlobalData.ActiveGIS.GisLayout....: " & gv_GlobalData.ActiveGIS.GisLayout.ToString)

                            Writelog(Boolean.TrueString)
                            PopLog()

                            Return True
                        Else

                            Writelog("acuconnect not found & local runtime license not found, no locals changes")

                            Select Case gv_GlobalData.Modes.UIWizardMode

                                Case e__UIWizardMode.Wizard_AssistByUser, e__UIWizardMode.Wizard_AutomaticallyRun
                                    Writelog("wizard_keep: " & gv_GlobalData.Modes.UIWizardMode.ToString)

                                Case Else

                                    Writelog("wizard_reset")
                                    gv_GlobalData.Modes.UIWizardMode = e__UIWizardMode.Wizard_Undef_NOT_Started_Yet
                                    Writelog("new gv_GlobalData.ActiveGIS.GisLayout....: " & gv_GlobalData.ActiveGIS.GisLayout.ToString)

                            End Select

                            Writelog(Boolean.TrueString)
                            PopLog()

                            Return True
                        End If

                    End If

            End Select


            ' Reached by installer types other than PC and SERVER, and by a PC or SERVER install
            ' whose alias file exists while AcuConnect is offline.
            Writelog("Change, default to local")
            gv_GlobalData.ActiveGIS.GisLayout = e__GisLayout.Is_A_ServerLocalSite
            gv_GlobalData.Modes.UseLocalInstaller = True
            Writelog("new gv_GlobalData.Modes.UseLocalInstaller: " & gv_GlobalData.Modes.UseLocalInstaller.ToString)
            Writelog("new gv_GlobalData.ActiveGIS.GisLayout....: " & gv_GlobalData.ActiveGIS.GisLayout.ToString)

            Writelog(Boolean.TrueString)
            PopLog()

            Return True

        Catch ex As Exception
            AbEnd(gv_GlobalData, GistCore.eAbendStatus.ProgramError, Nothing, GetTraceInfos(ex), ex.Message, Nothing)
        End Try


    End Function

    ''' <summary>
    ''' Turns the wizard off, switches off the unattended, GisLive and multi-installer settings,
    ''' sets server selection to network mode, and re-enables the selector form controls for manual
    ''' choice. An Undef layout is sent to AbEnd with its own code and message.
    ''' </summary>
    Public Function ResetWizardMode() As Boolean

        Try

            PushLog()

            Writelog("ResetWizardMode")

            gv_GlobalData.Modes.UIWizardMode = e__UIWizardMode.Wizard_Disabled

            gv_GlobalData.UIforms.TipoSelectNomeIPserver = e__TipoSelectNomeIPserver.Rete

            gv_GlobalData.GistSettingsIsOn = False

            gv_GlobalData.GistSettings.Unattended.IsOn = False
            gv_GlobalData.GistSettings.GisLive.IsOn = False
            gv_GlobalData.GistSettings.MultInstaller.IsOn = False

            ' Only Undef has an action; the other listed layouts, and any layout not listed, pass
            ' through with nothing done.
            Select Case gv_GlobalData.ActiveGIS.GisLayout

                Case e__GisLayout.Undef
                    Call AbEnd(gv_GlobalData, 2147483615, , , , "Cannot proceed, layout is undef")

                Case e__GisLayout.Is_A_PureMonosito

                Case e__GisLayout.Is_A_MasterOnlySite

                Case e__GisLayout.Is_A_ServerOnlySite
                    'PASS

                Case e__GisLayout.Is_A_OnlyClientsSite
                    'PASS

                Case e__GisLayout.Is_A_ClientLocalSite
                    ' PASS

            End Select

            gv_frmSelector.cbx_Computer.DropDownStyle = ComboBoxStyle.DropDown
            ' Selecting index 0 needs the combo to hold at least one item. On an empty list
            ' WinForms throws ArgumentOutOfRangeException, which the Catch routes to AbEnd.
            gv_frmSelector.cbx_Computer.SelectedIndex = 0
            gv_frmSelector.cbx_Computer.Enabled = True
            gv_frmSelector.but_NetBrowser.Enabled = True
            gv_frmSelector.but_Seleziona.Enabled = True
            gv_frmSelector.tvw_Sigle.Enabled = True

            Call TreeViewPro_InitSiglaNuova("")

            Writelog(Boolean.TrueString)
            PopLog()

            Return True

        Catch ex As Exception
            AbEnd(gv_GlobalData, GistCore.eAbendStatus.ProgramError, Nothing, GetTraceInfos(ex), ex.Message, Nothing)
        End Try

    End Function


End Module

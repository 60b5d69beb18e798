' Runs the installer's choose-then-install flow. Each Starting_* entry point reads flags in
' GlobalData.GistSettings and picks one of three courses: an interactive wizard, the
' non-interactive GisLive update, or a fatal stop through Terminate.AbEnd. The Interactive_*
' functions set up the shared gv_frmSelector form (server combo and sigla tree) and then show it
' modally in a loop until UIforms.GistallerCanInstall is set. When the m_CreaNuovaSigla entry is
' picked, they open the local or remote options dialog. After confirmation, ExecutePackInstaller
' checks the selected packs, runs Installer.ExecuteInstaller, applies folder rights and may hand
' off to the next product's installer through ExecuteMultInstaller. All state moves through
' GlobalData and the module-level forms. Each function pushes a log level on entry and pops it
' before its ordinary returns.
Imports GistCore
Imports GisHelperFx
Imports GisTypeLib
Imports GisTypeLib.Enums
Imports System.IO
Imports System.Environment
Imports System.Threading
Imports System.Windows.Forms.Application

Public Module GoGist


#Region "STARTING"

    ''' <summary>
    ''' Uses the interactive local wizard only when no settings file is active, and returns that
    ''' wizard's result. With settings active, Unattended mode is refused with a message and AbEnd.
    ''' GisLive mode is delegated to GisLiveUpdate. Any other combination ends in AbEnd with
    ''' internal error #3. Because VB names are case-insensitive, the parameter hides the
    ''' module-level gv_GlobalData inside this function. GisLiveUpdate, however, reads the
    ''' module-level object.
    ''' </summary>
    Public Function Starting_WizardLocalOnly(ByVal gv_globaldata As GlobalData) As Boolean
        Try
            ' PushLog opens a nested log level. Every ordinary Return below is preceded by PopLog
            ' so that the nesting stays balanced for the caller.
            Logging.PushLog()
            Logging.Writelog("(GoGist).Starting_WizardLocalOnly")

            Logging.Writelog("gv_globaldata.GistSettingsIsOn: " & gv_globaldata.GistSettingsIsOn.ToString)
            Select Case gv_globaldata.GistSettingsIsOn
                Case False
                    ' The wizard's Boolean passes straight through. The extra
                    ' TrueString/FalseString lines only record the outcome in the log.
                    If Interactive_WizardLocalOnly(gv_globaldata) Then
                        Logging.Writelog("returned TRUE from GoGist.Interactive_WizardLocalOnly()")
                        Logging.Writelog(Boolean.TrueString)
                        Logging.PopLog()
                        Return True
                    Else
                        Logging.Writelog("returned FALSE from GoGist.Interactive_WizardLocalOnly()")
                        Logging.Writelog(Boolean.FalseString)
                        Logging.PopLog()
                        Return False
                    End If

                Case True
                    ' Unattended is tested before GisLive. A settings file with both switched on
                    ' therefore always hits the "not implemented" message first.
                    If gv_globaldata.GistSettings.Unattended.IsOn Then
                        MsgBox("Modalità di installazione non implementata: (GistSettings.Unattended)", MsgBoxStyle.Critical)
                        Terminate.AbEnd(gv_globaldata, 2147483615)
                    End If

                    Logging.Writelog("gv_globaldata.GistSettings.GisLive.IsOn: " & _
                                              gv_globaldata.GistSettings.GisLive.IsOn.ToString)
                    ' Only GisLive mode has a working path when settings are active. A settings
                    ' file with GisLive off is treated as an internal error here, not as an
                    ' interactive run.
                    If gv_globaldata.GistSettings.GisLive.IsOn Then
                        Logging.Writelog("If GoGist.GisLiveUpdate")
                        If GisLiveUpdate() Then
                            Logging.Writelog(Boolean.TrueString)
                            Logging.PopLog()
                            Return True
                        Else
                            Logging.Writelog(Boolean.FalseString)
                            Logging.PopLog()
                            Return False
                        End If
                    Else
                        Terminate.AbEnd(gv_globaldata, 2147483615, Nothing, Nothing, Nothing, "[>>> Gistaller Internal Error <<<] #3#")
                    End If
                Case Else
                    Terminate.AbEnd(gv_globaldata, 2147483615, Nothing, Nothing, Nothing, "[>>> Gistaller Internal Error <<<] #3#")
            End Select
        Catch ex As Exception
            ' Any exception from the wizard, the forms or the installer ends up here. Its trace
            ' and message are handed to AbEnd as a ProgramError.
            Terminate.AbEnd(gv_globaldata, eAbendStatus.ProgramError, Nothing, Terminate.GetTraceInfos(ex), ex.Message, Nothing)
        End Try

    End Function


    ''' <summary>
    ''' Follows the same pattern as the local entry point, with two differences. When settings are
    ''' active but GisLive is off, it falls back to the interactive server wizard instead of
    ''' aborting. Its Case Else returns True. Unattended mode again stops with a message and AbEnd.
    ''' </summary>
    Public Function Starting_WizardServerOnly(ByVal gv_globaldata As GlobalData) As Boolean
        Try
            Logging.PushLog()
            Logging.Writelog("(GoGist).Starting_WizardServerOnly")

            ' GistSettingsIsOn decides between the purely interactive path and the settings-driven
            ' path. The settings-driven path tests Unattended and GisLive in that order.
            Select Case gv_globaldata.GistSettingsIsOn
                Case False
                    Logging.Writelog("GistSettingsIsOn false")
                    If Interactive_WizardServerOnly(gv_globaldata) Then
                        Logging.Writelog(Boolean.TrueString)
                        Logging.PopLog()
                        Return True
                    Else
                        Logging.Writelog(Boolean.FalseString)
                        Logging.PopLog()
                        Return False
                    End If

                Case True
                    Logging.Writelog("GistSettingsIsOn true")
                    ' This is the same Unattended check as in the local entry point, but it
                    ' reports the ProgramError enum value instead of a raw status number.
                    If gv_globaldata.GistSettings.Unattended.IsOn Then
                        MsgBox("Modalità di installazione non implementata: (GistSettings.Unattended)", MsgBoxStyle.Critical)
                        Terminate.AbEnd(gv_globaldata, eAbendStatus.ProgramError)
                    End If

                    If gv_globaldata.GistSettings.GisLive.IsOn Then
                        Logging.Writelog(".GistSettings.GisLive.IsOn True")
                        If GisLiveUpdate() Then
                            Logging.Writelog(Boolean.TrueString)
                            Logging.PopLog()
                            Return True
                        Else
                            Logging.Writelog(Boolean.FalseString)
                            Logging.PopLog()
                            Return False
                        End If
                    Else
                        Logging.Writelog(".GistSettings.GisLive.IsOn False")
                        ' With settings present and GisLive off, the user still gets the normal
                        ' server wizard. This mirrors the GistSettingsIsOn = False branch.
                        If Interactive_WizardServerOnly(gv_globaldata) Then
                            Logging.Writelog(Boolean.TrueString)
                            Logging.PopLog()
                            Return True
                        Else
                            Logging.Writelog(Boolean.FalseString)
                            Logging.PopLog()
                            Return False
                        End If
                    End If
                Case Else
                    Logging.Writelog(Boolean.TrueString)
                    Logging.PopLog()
                    Return True
            End Select
        Catch ex As Exception
            ' Exceptions from the wizard or GisLiveUpdate are turned into a ProgramError AbEnd
            ' with the trace details.
            Terminate.AbEnd(gv_globaldata, eAbendStatus.ProgramError, Nothing, Terminate.GetTraceInfos(ex), ex.Message, Nothing)
        End Try
    End Function


    ''' <summary>
    ''' Entry point for the first installer of a multi-product run. It only logs GistSettingsIsOn
    ''' and reads GistSettings.Unattended and MultInstaller directly. MultInstaller must be on;
    ''' otherwise the flow is reported as wrong and ends through AbEnd. Unattended mode is refused
    ''' before that check.
    ''' </summary>
    Public Function Starting_WizardMultInstallerFirst(ByVal gv_globaldata As GlobalData) As Boolean
        Try
            Logging.PushLog()
            Logging.Writelog("(GoGist).Starting_WizardMultInstallerFirst")

            Logging.Writelog("GistSettingsIsOn: " & _
                             gv_globaldata.GistSettingsIsOn.ToString)
            ' Checked before MultInstaller, so an unattended settings file never reaches the
            ' multi-installer wizard.
            If gv_globaldata.GistSettings.Unattended.IsOn Then
                MsgBox("Modalità di installazione non implementata: (GistSettings.Unattended)", MsgBoxStyle.Critical)
                Terminate.AbEnd(gv_globaldata, eAbendStatus.ProgramError)
            End If

            If gv_globaldata.GistSettings.MultInstaller.IsOn Then
                Logging.Writelog(".GistSettings.MultInstaller.IsOn True")

                ' The result of Interactive_WizardMultinstallerFirst is returned unchanged once
                ' the log level is popped.
                If Interactive_WizardMultinstallerFirst(gv_globaldata) Then
                    Logging.Writelog(Boolean.TrueString)
                    Logging.PopLog()
                    Return True
                Else
                    Logging.Writelog(Boolean.FalseString)
                    Logging.PopLog()
                    Return False
                End If
            Else
                Terminate.AbEnd(gv_globaldata, 2147483615, Nothing, Nothing, Nothing, "[>>>CRITICAL ERROR<<<] Bad Flow in Starting_WizardMultInstallerFirst")
            End If
        Catch ex As Exception
            ' Any exception raised while the first multi-installer wizard runs is reported through
            ' AbEnd with its trace.
            Terminate.AbEnd(gv_globaldata, eAbendStatus.ProgramError, Nothing, Terminate.GetTraceInfos(ex), ex.Message, Nothing)
        End Try
    End Function

    ''' <summary>
    ''' Entry point for each later installer in a multi-product run. It requires both
    ''' GistSettingsIsOn and MultInstaller.IsOn. Each failed condition ends with its own conflict
    ''' message, (1) or (2), so the log shows which one failed.
    ''' </summary>
    Public Function Starting_WizardMultInstallerNext(ByVal gv_globaldata As GlobalData) As Boolean
        Try
            Logging.PushLog()
            Logging.Writelog("(GoGist).Starting_WizardMultInstallerNext")

            Select Case gv_globaldata.GistSettingsIsOn
                Case True
                    Logging.Writelog("GistSettingsIsOn true")
                    If gv_globaldata.GistSettings.Unattended.IsOn Then
                        MsgBox("Modalità di installazione non implementata: (GistSettings.Unattended)", MsgBoxStyle.Critical)
                        Terminate.AbEnd(gv_globaldata, eAbendStatus.ProgramError)
                    End If

                    ' With MultInstaller on, the "Next" wizard takes server and sigla from the
                    ' script values, so the user makes no choice.
                    If gv_globaldata.GistSettings.MultInstaller.IsOn Then
                        Logging.Writelog(".GistSettings.MultInstaller.IsOn True")
                        If Interactive_WizardMultInstallerNext(gv_globaldata) Then
                            Logging.Writelog(Boolean.TrueString)
                            Logging.PopLog()
                            Return True
                        Else
                            Logging.Writelog(Boolean.FalseString)
                            Logging.PopLog()
                            Return False
                        End If
                    Else
                        Terminate.AbEnd(gv_globaldata, eAbendStatus.ProgramError, Nothing, Nothing, Nothing, "Conflitto opzioni GistSettings/MUInext (1)")
                    End If
                Case Else
                    Terminate.AbEnd(gv_globaldata, eAbendStatus.ProgramError, Nothing, Nothing, Nothing, "Conflitto opzioni GistSettings/MUInext (2)")
            End Select
            ' Every branch of the Select above either returns or calls AbEnd. These lines run only
            ' if an AbEnd call comes back to this code.
            Logging.Writelog(Boolean.TrueString)
            Logging.PopLog()
            Return True
        Catch ex As Exception
            Terminate.AbEnd(gv_globaldata, eAbendStatus.ProgramError, Nothing, Terminate.GetTraceInfos(ex), ex.Message, Nothing)
        End Try
    End Function
#End Region


#Region "INTERACTIVE"

    ''' <summary>
    ''' Local-only wizard. It disables server choice, pre-selects the only local installation when
    ''' there is exactly one, and then loops on the selector. It either gathers new-installation
    ''' options or takes the chosen installation's local root path. It then runs
    ''' ExecutePackInstaller.
    ''' </summary>
    Private Function Interactive_WizardLocalOnly(ByVal gv_globaldata As GlobalData) As Boolean
        Try
            Logging.PushLog()
            Logging.Writelog("Interactive_WizardLocalOnly")
            ' ----------------------------------------------------------------
            ' UNA SIGLA LOCALE FORZATA
            ' ----------------------------------------------------------------
            Update_ServerToConnect(gv_globaldata, "NoAutoServerName")

            ' The preceding Update_ServerToConnect call passes a fixed token, not a real server
            ' name. If input has already Ended while the wizard mode is still WizardUndefined, the
            ' wizard is reset and reported as success without installing anything.
            If gv_globaldata.UIforms.InputState = e__InputState.Ended And gv_globaldata.Modes.UIWizardMode = e__UIWizardMode.WizardUndefined Then
                ResetWizardMode()
                Logging.Writelog(Boolean.TrueString)
                Logging.PopLog()
                Return True
            End If

            ' Exactly one local installation: AutoSelectSigla picks it in the tree, and the tree
            ' is locked so the choice cannot change. If that selection fails, the wizard resets
            ' and returns False. With zero or several local installations the tree stays open for
            ' the user. Server selection is disabled in both cases because the run is local.
            If gv_globaldata.ActiveGIS.LocalCount = 1 Then
                If AutoSelectSigla(Nothing, gv_frmSelector.tvw_Sigle, False) = False Then
                    ResetWizardMode()
                    Logging.Writelog(Boolean.FalseString)
                    Logging.PopLog()
                    Return False
                End If
                DisableServerSelection()
                gv_frmSelector.tvw_Sigle.Enabled = False
            Else
                DisableServerSelection()
                gv_frmSelector.tvw_Sigle.Enabled = True
            End If

            ' ----------------------------------------------------------------
            ' PROPOSTA  
            ' ----------------------------------------------------------------
            gv_frmSelector.Visible = False
            ' ShowDialog blocks until the selector closes. The state the form leaves in GlobalData
            ' then decides the next step. A pending restart returns True at once without
            ' installing. The new-sigla branch does not set GistallerCanInstall itself, so the
            ' selector reappears unless the form or the options dialog has set it.
            Do While gv_globaldata.UIforms.GistallerCanInstall = False
                Logging.Writelog("while not oK...")
                gv_frmSelector.ShowDialog()
                gv_frmSelector.Activate()
                gv_frmSelector.Refresh()
                If gv_globaldata.UIforms.InputState = e__InputState.RestartIsPending Then
                    Logging.Writelog("rtn restartispending")
                    Logging.Writelog(Boolean.TrueString)
                    Logging.PopLog()
                    Return True
                Else
                    ' Choosing the m_CreaNuovaSigla entry marks a new installation. The local
                    ' options dialog opens with a default folder built by Fx_ComposeAPdir from the
                    ' global data.
                    If gv_globaldata.ActiveGIS.InfoSiglaToInstall.Nome = GistCore.Storage.m_CreaNuovaSigla Then
                        Logging.Writelog("Interactive, siglanuova")
                        gv_globaldata.UIforms.IsNewInstallationSelected = True

                        Dim default_Folder As String = Fx_ComposeAPdir(gv_globaldata)
                        gv_frmGisAppliOptLocal.DefaultFolder = default_Folder
                        gv_frmGisAppliOptLocal.ShowDialog()

                    Else
                        Logging.Writelog("Interactive, sigla esistente:" & _
                                          gv_globaldata.ActiveGIS.InfoSiglaToInstall.Nome)
                        gv_globaldata.UIforms.IsNewInstallationSelected = False
                        ' Choosing an existing sigla sets GistallerCanInstall directly, so the
                        ' loop ends after this pass.
                        gv_globaldata.UIforms.GistallerCanInstall = True

                        ' Looks up the chosen sigla's installation record by name in
                        ' ActiveGIS.Installazioni, to take the local GIS root path from it.
                        Dim s_sfolder As Structures.s__Installation_SiglaIni = _
                                            CType(gv_globaldata.ActiveGIS.Installazioni _
                                            .Item(gv_globaldata.ActiveGIS.InfoSiglaToInstall.Nome), _
                                            Structures.s__Installation_SiglaIni)

                        gv_globaldata.Paths.gisrootLocalpath = s_sfolder.GiSLocal.GisRootPath
                        Logging.Writelog("[>>>MOD<<<].gisrootLocalpath: " & gv_globaldata.Paths.gisrootLocalpath)
                        ' A root path that is empty or only whitespace is fatal. AssignRights
                        ' later uses gisrootLocalpath as one of the folders whose rights it sets.
                        If gv_globaldata.Paths.gisrootLocalpath.Trim.Length = 0 Then
                            Terminate.AbEnd(gv_globaldata, eAbendStatus.ProgramError, Nothing, Nothing, Nothing, "Empty path !!!")
                        End If
                    End If
                End If
            Loop
            ' Reached only once GistallerCanInstall is True. From here ExecutePackInstaller runs
            ' the install and its result becomes this function's result.
            Logging.Writelog("confermato")

            ' CONFERMATO
            If ExecutePackInstaller() Then
                Logging.Writelog(Boolean.TrueString)
                Logging.PopLog()
                Return True
            Else
                Logging.Writelog(Boolean.FalseString)
                Logging.PopLog()
                Return False
            End If

        Catch ex As Exception
            Terminate.AbEnd(gv_globaldata, eAbendStatus.ProgramError, Nothing, Terminate.GetTraceInfos(ex), ex.Message, Nothing)
        End Try
    End Function

    ''' <summary>
    ''' Server wizard. It reads the server chosen in the combo, applies it, and then sets up the
    ''' tree and server controls according to how many real siglas that server has. It loops on the
    ''' selector as the local wizard does. New installations are configured through the remote
    ''' options dialog.
    ''' </summary>
    Public Function Interactive_WizardServerOnly(ByVal gv_globaldata As GlobalData) As Boolean
        Try
            Logging.PushLog()
            Logging.Writelog("Interactive_WizardServerOnly")

            ' ----------------------------------------------------------------
            ' SELEZIONE SERVER IN COMBO
            ' ----------------------------------------------------------------

            gv_globaldata.UIforms.TipoSelectNomeIPserver = e__TipoSelectNomeIPserver.ByUser

            ' If the combo has no selected item, SelectedItem is Nothing and the ToString call
            ' throws. The Catch at the end then turns that into an AbEnd.
            Dim _chosen_server As String = gv_frmSelector.cbx_Computer.SelectedItem.ToString
            Logging.Writelog("selected server is: " & _
                              _chosen_server)

            ' The combo selection is applied first, then GlobalData is updated for that server.
            ' The multi-installer wizards use the same order.
            Select_ServerToConnect(_chosen_server)
            Update_ServerToConnect(gv_globaldata, _chosen_server)

            ' As in the local wizard, an Ended input state with an undefined wizard mode after the
            ' server update resets the wizard and returns True without installing.
            If gv_globaldata.UIforms.InputState = e__InputState.Ended And gv_globaldata.Modes.UIWizardMode = e__UIWizardMode.WizardUndefined Then
                ResetWizardMode()
                Logging.Writelog(Boolean.TrueString)
                Logging.PopLog()
                Return True
            End If

            ' SigleDelServer can hold the m_CreaNuovaSigla entry next to real siglas. That entry
            ' is subtracted so only real siglas are counted. For example, keys {m_CreaNuovaSigla,
            ' A, B} give Count 3, normalised to 2, which selects Case Else. A map holding only
            ' that entry normalises to 0.
            Logging.Writelog("n. sigle del server: " & gv_globaldata.ActiveGIS.SigleDelServer.Count.ToString)
            ' Test su numero sigle:
            Dim count_sigle_of_server As Integer
            If gv_globaldata.ActiveGIS.SigleDelServer.ContainsKey(Storage.m_CreaNuovaSigla) Then
                count_sigle_of_server = gv_globaldata.ActiveGIS.SigleDelServer.Count - 1
            Else
                count_sigle_of_server = gv_globaldata.ActiveGIS.SigleDelServer.Count
            End If

            Logging.Writelog("n. sigle del server normalizzato: " & count_sigle_of_server.ToString)
            Select Case count_sigle_of_server
                ' No real sigla on the server. File-server and client-op packs lock the server
                ' choice, and every other type lets the user pick another server. The tree stays
                ' enabled in both cases so the new-sigla entry can be chosen.
                Case 0
                    ' NUOVA INSTALLAZIONE
                    Select Case gv_globaldata.Modes.GistallerType
                        Case e__GistallerType.GistFileSerPack, e__GistallerType.GisAppliClientOpPack
                            DisableServerSelection()
                            gv_frmSelector.tvw_Sigle.Enabled = True
                        Case Else
                            EnableServerSelection()
                            gv_frmSelector.tvw_Sigle.Enabled = True
                    End Select

                ' Exactly one real sigla: AutoSelectSigla picks it. If that fails, a MonoSite
                ' layout still returns True and any other layout returns False; both first reset
                ' the wizard. The Seleziona button is disabled afterwards. The tree is locked only
                ' for GisAppliClientOpPack.
                Case 1
                    ' UNA SOLA SIGLA ESISTENTE
                    If AutoSelectSigla(Nothing, gv_frmSelector.tvw_Sigle, False) = False Then
                        ResetWizardMode()
                        Select Case gv_globaldata.ActiveGIS.GisLayout
                            Case e__GisLayout.MonoSite
                                ' Gistaller rimuove l'installazione completamente ( grezza !)
                                Logging.Writelog(Boolean.TrueString)
                                Logging.PopLog()
                                Return True
                            Case Else
                                Logging.Writelog(Boolean.FalseString)
                                Logging.PopLog()
                                Return False
                        End Select
                    End If

                    gv_frmSelector.but_Seleziona.Enabled = False
                    Select Case gv_globaldata.Modes.GistallerType
                        Case e__GistallerType.GisAppliClientOpPack
                            gv_frmSelector.tvw_Sigle.Enabled = False
                        Case Else
                            gv_frmSelector.tvw_Sigle.Enabled = True
                    End Select

                ' Two or more real siglas. Both the server choice and the tree stay open so the
                ' user can switch.
                Case Else
                    ' ANCHE SIGLE NUOVE
                    EnableServerSelection()
                    gv_frmSelector.tvw_Sigle.Enabled = True
            End Select

            ' ----------------------------------------------------------------
            ' PROPOSTA  
            ' ----------------------------------------------------------------

            gv_frmSelector.Visible = False
            ' Same selection loop as the local wizard. Here, though, an existing sigla needs no
            ' path lookup, because the install target is remote.
            Do While gv_globaldata.UIforms.GistallerCanInstall = False
                Logging.Writelog("while not oK...")
                gv_frmSelector.ShowDialog()
                gv_frmSelector.Activate()
                gv_frmSelector.Refresh()
                If gv_globaldata.UIforms.InputState = e__InputState.RestartIsPending Then
                    Logging.Writelog("rtn restartispending")
                    Logging.PopLog()
                    Return True

                Else
                    ' For a new remote installation, the remote options dialog is prefilled with
                    ' the server name chosen through the UI, a Windows-server flag, the product
                    ' type and the application root path taken from the ini data.
                    If gv_globaldata.ActiveGIS.InfoSiglaToInstall.Nome = GistCore.Storage.m_CreaNuovaSigla Then
                        Logging.Writelog("Interactive, siglanuova")
                        gv_globaldata.UIforms.IsNewInstallationSelected = True

                        Logging.Writelog("gv_globaldata.UIforms.NomeIpServer: " & gv_globaldata.UIforms.NomeIpServer)
                        gv_frmGisAppliOptRemote.NomeIPServer = gv_globaldata.UIforms.NomeIpServer

                        ' The server counts as Windows if the AcuConnect directory exists on this
                        ' machine or the GIS ini reports a Windows OS. Directory.Exists returns
                        ' False for an empty or invalid path instead of throwing.
                        gv_frmGisAppliOptRemote.IsWindowServer = _
                                                Directory.Exists(gv_globaldata.ActiveGIS.COBOL.AcuConnectDir) _
                                                Or gv_globaldata.Ini.GISini.OS = e__eGisOSes.WINDOWS

                        gv_frmGisAppliOptRemote.TipoGistaller = _
                                                gv_globaldata.Product.GistallerProduct
                        gv_frmGisAppliOptRemote.GisAppliRootPath = gv_globaldata.Ini.gisrootini.GisAppliRootPath
                        gv_frmGisAppliOptRemote.ShowDialog()

                    Else
                        Logging.Writelog("Interactive, sigla esistente:" & _
                                          gv_globaldata.ActiveGIS.InfoSiglaToInstall.Nome)
                        ' An existing sigla on the server is accepted as it is. Setting
                        ' GistallerCanInstall ends the loop after this pass.
                        gv_globaldata.UIforms.IsNewInstallationSelected = False
                        gv_globaldata.UIforms.GistallerCanInstall = True
                    End If
                End If
            Loop
            Logging.Writelog("confermato")

            ' CONFERMATO
            If ExecutePackInstaller() Then
                Logging.Writelog(Boolean.TrueString)
                Logging.PopLog()
                Return True
            Else
                Logging.Writelog(Boolean.FalseString)
                Logging.PopLog()
                Return False
            End If

        Catch ex As Exception
            ' Exceptions, including a missing combo selection, are reported through AbEnd with
            ' their trace.
            Terminate.AbEnd(gv_globaldata, eAbendStatus.ProgramError, Nothing, Terminate.GetTraceInfos(ex), ex.Message, Nothing)
        End Try
    End Function


#Region "GIST PACK MULT INST"
    ''' <summary>
    ''' First wizard of a multi-product run. The server still comes from the combo, but the server
    ''' controls depend on the GIS layout. An empty layout opens server selection. Any other layout
    ''' auto-applies the chosen server and then prepares the tree according to UseLocalInstaller. It
    ''' then loops on the selector and runs ExecutePackInstaller.
    ''' </summary>
    Private Function Interactive_WizardMultinstallerFirst(ByVal gv_globaldata As GlobalData) As Boolean
        Try
            Logging.PushLog()
            Logging.Writelog("Interactive_WizardMultinstallerFirst")

            ' ----------------------------------------------------------------
            ' INPUT in COMBO
            ' ----------------------------------------------------------------
            Dim _chosen_server As String = gv_frmSelector.cbx_Computer.SelectedItem.ToString
            Logging.Writelog("selected server is: " & _
                              _chosen_server)


            ' piu' sopra di interactive_wizardmulti
            ' test sul server
            Select Case gv_globaldata.ActiveGIS.GisLayout
                ' An empty layout means a new installation. The user is allowed to pick the
                ' server.
                Case e__GisLayout.EmptyLayout
                    ' NUOVA INSTALLAZIONE
                    Logging.Writelog("Empty site, prepare for user server selection")
                    EnableServerSelection()

                Case Else
            End Select

            ' The selection mode is set to ByScript before Select_ServerToConnect runs, just as
            ' the other wizards set their mode before selecting.
            gv_globaldata.UIforms.TipoSelectNomeIPserver = e__TipoSelectNomeIPserver.ByScript

            Select_ServerToConnect(_chosen_server)

            ' For every layout except EmptyLayout, Update_ServerToConnect runs between two
            ' UpdateMUIStatus calls. An empty layout skips the update and keeps the values already
            ' in place.
            Select Case gv_globaldata.ActiveGIS.GisLayout
                Case e__GisLayout.EmptyLayout
                Case Else
                    ' allinea la variable gestita interattivamente per 
                    ' il proseguimento della procedura
                    Logging.Writelog("autoselect the server")
                    UpdateMUIStatus()
                    Update_ServerToConnect(gv_globaldata, _chosen_server)
                    UpdateMUIStatus()
            End Select

            ' The same Ended/WizardUndefined test as the other wizards: the wizard is reset and
            ' success is reported without installing.
            If gv_globaldata.UIforms.InputState = e__InputState.Ended And gv_globaldata.Modes.UIWizardMode = e__UIWizardMode.WizardUndefined Then
                ResetWizardMode()
                Logging.Writelog(Boolean.TrueString)
                Logging.PopLog()
                Return True
            End If

            ' Test su numero sigle:

            Select Case gv_globaldata.Modes.UseLocalInstaller
                ' A local installer repeats the local-only rules. One local installation is
                ' auto-selected and locked, and a failed selection returns False. Otherwise the
                ' tree is left open. Server selection is disabled either way.
                Case True

                    If gv_globaldata.ActiveGIS.LocalCount = 1 Then
                        ' Gistaller rimuove l'installazione completamente ( grezza !)
                        If AutoSelectSigla(Nothing, gv_frmSelector.tvw_Sigle, False) = False Then
                            ResetWizardMode()
                            Logging.Writelog(Boolean.FalseString)
                            Logging.PopLog()
                            Return False
                        End If
                        DisableServerSelection()
                        gv_frmSelector.tvw_Sigle.Enabled = False

                    Else
                        ' NON CONOSCE LA SIGLA LOCALE SE GIA' ESISTENTE.
                        DisableServerSelection()
                        gv_frmSelector.tvw_Sigle.Enabled = True
                    End If
                ' A remote installer always opens the tree. Server selection stays as it is for
                ' EmptyLayout, which was enabled above, and for MonoSiteMulti. Every other layout
                ' disables it.
                Case False

                    gv_frmSelector.tvw_Sigle.Enabled = True
                    Select Case gv_globaldata.ActiveGIS.GisLayout
                        Case e__GisLayout.EmptyLayout
                            ' usa i valori dello script
                        Case e__GisLayout.MonoSiteMulti
                            ' solo alla prima installazione
                        Case Else
                            DisableServerSelection()
                    End Select

            End Select


            ' ----------------------------------------------------------------
            ' PROPOSTE LISTBOX VIEW E CONTROLLI 
            ' ----------------------------------------------------------------

            gv_frmSelector.Visible = False
            ' Same selection loop as the other wizards. The new-sigla branch also splits on
            ' UseLocalInstaller to choose the remote or local options dialog.
            Do While gv_globaldata.UIforms.GistallerCanInstall = False
                Logging.Writelog("while not oK...")
                gv_frmSelector.ShowDialog()
                gv_frmSelector.Activate()
                gv_frmSelector.Refresh()

                If gv_globaldata.UIforms.InputState = e__InputState.RestartIsPending Then
                    Logging.Writelog("rtn restartispending")
                    Logging.PopLog()
                    Return True

                Else

                    If gv_globaldata.ActiveGIS.InfoSiglaToInstall.Nome = GistCore.Storage.m_CreaNuovaSigla Then
                        ' SIGLA NUOVA !
                        Logging.Writelog("Interactive, siglanuova")

                        Select Case gv_globaldata.Modes.UseLocalInstaller

                            Case False
                                ' Unlike the server wizard, the remote dialog here is prefilled
                                ' from the GISacuini host and port rather than from
                                ' UIforms.NomeIpServer.
                                gv_globaldata.UIforms.IsNewInstallationSelected = True
                                Logging.Writelog("gv_globaldata.Ini.GISacuini.AcuHost: " & gv_globaldata.Ini.GISacuini.AcuHost)
                                ' si aspetta la struttura GISacuini pulita
                                gv_frmGisAppliOptRemote.NomeIPserver = gv_globaldata.Ini.GISacuini.AcuHost
                                ' PortaAthin is numeric in the ini data. The form property takes
                                ' it as text.
                                gv_frmGisAppliOptRemote.AcuPort = gv_globaldata.Ini.GISacuini.PortaAthin.ToString

                                ' Same Windows-server test as in the server wizard: a local
                                ' AcuConnect directory or a Windows OS in the GIS ini.
                                gv_frmGisAppliOptRemote.IsWindowServer = _
                                                        Directory.Exists(gv_globaldata.ActiveGIS.COBOL.AcuConnectDir) _
                                                          Or gv_globaldata.Ini.GISini.OS = e__eGisOSes.WINDOWS

                                gv_frmGisAppliOptRemote.TipoGistaller = _
                                                        gv_globaldata.Product.GistallerProduct
                                gv_frmGisAppliOptRemote.GisAppliRootPath = gv_globaldata.Ini.gisrootini.GisAppliRootPath
                                gv_frmGisAppliOptRemote.ShowDialog()

                            Case True
                                ' A local new installation opens the local options dialog with the
                                ' folder from Fx_ComposeAPdir, as in the local-only wizard.
                                gv_globaldata.UIforms.IsNewInstallationSelected = True
                                Dim default_Folder As String = Fx_ComposeAPdir(gv_globaldata)
                                gv_frmGisAppliOptLocal.DefaultFolder = default_Folder
                                gv_frmGisAppliOptLocal.ShowDialog()

                            Case Else
                        End Select

                    Else
                        ' SIGLA ESISTENTE
                        Logging.Writelog("Interactive, sigla esistente:" & _
                                          gv_globaldata.ActiveGIS.InfoSiglaToInstall.Nome)
                        ' An existing sigla ends the loop after this pass. The local root path is
                        ' looked up only when a local installer is in use.
                        gv_globaldata.UIforms.IsNewInstallationSelected = False
                        gv_globaldata.UIforms.GistallerCanInstall = True

                        ' Only local installs need gisrootLocalpath. A remote install leaves the
                        ' path as it was.
                        If gv_globaldata.Modes.UseLocalInstaller Then
                            Dim s_sfolder As Structures.s__Installation_SiglaIni = _
                                                CType(gv_globaldata.ActiveGIS.Installazioni _
                                                .Item(gv_globaldata.ActiveGIS.InfoSiglaToInstall.Nome), _
                                                Structures.s__Installation_SiglaIni)


                            gv_globaldata.Paths.gisrootLocalpath = s_sfolder.GiSLocal.GisRootPath
                            Logging.Writelog("[>>>MOD<<<].gisrootLocalpath: " & gv_globaldata.Paths.gisrootLocalpath)
                            ' An empty or blank local root path stops the run. AssignRights relies
                            ' on this path.
                            If gv_globaldata.Paths.gisrootLocalpath.Trim.Length = 0 Then
                                Terminate.AbEnd(gv_globaldata, eAbendStatus.ProgramError, Nothing, Nothing, Nothing, "Empty path !!!")
                            End If
                        End If

                    End If

                End If
            Loop
            ' The loop only ends with GistallerCanInstall True. The pack installer runs next.
            Logging.Writelog("confermato")

            ' ----------------------------------------------------------------
            ' CONFERMATO
            ' ----------------------------------------------------------------
            If ExecutePackInstaller() Then
                Logging.Writelog(Boolean.TrueString)
                Logging.PopLog()
                Return True
            Else
                Logging.Writelog(Boolean.FalseString)
                Logging.PopLog()
                Return False
            End If

        Catch ex As Exception
            Terminate.AbEnd(gv_globaldata, eAbendStatus.ProgramError, Nothing, Terminate.GetTraceInfos(ex), ex.Message, Nothing)
        End Try
    End Function

    ''' <summary>
    ''' Later wizard of a multi-product run. Server and sigla come from GistSettings.MultInstaller
    ''' instead of user choice. The server is applied between two UpdateMUIStatus calls, the sigla
    ''' is auto-selected and the controls are locked. The selector is then shown once to confirm,
    ''' and the script's sigla overrides whatever the tree holds.
    ''' </summary>
    Public Function Interactive_WizardMultInstallerNext(ByVal gv_globaldata As GlobalData) As Boolean
        Try
            Logging.PushLog()
            ' ----------------------------------------------------------------
            ' Server MULTI INSTALL da SCRIPT
            ' ----------------------------------------------------------------
            Logging.Writelog("Interactive_WizardMultInstallerNext")

            ' INPUT in COMBO
            Dim _chosen_server As String = gv_globaldata.GistSettings.MultInstaller.NomeIpServer
            Logging.Writelog("selected server is: " & _
                              _chosen_server)


            ' The selection mode is ByUser here, although the server name comes from the script
            ' settings.
            gv_globaldata.UIforms.TipoSelectNomeIPserver = e__TipoSelectNomeIPserver.ByUser
            Select_ServerToConnect(_chosen_server)

            ' UpdateMUIStatus runs before and after Update_ServerToConnect, the same bracket the
            ' first multi-installer wizard uses for non-empty layouts.
            UpdateMUIStatus()
            ' allinea la variable gestita interattivamente per il proseguimento della procedura
            Update_ServerToConnect(gv_globaldata, _chosen_server)
            UpdateMUIStatus()

            ' An Ended input state with an undefined wizard mode resets the wizard and returns
            ' True without installing.
            If gv_globaldata.UIforms.InputState = e__InputState.Ended And gv_globaldata.Modes.UIWizardMode = e__UIWizardMode.WizardUndefined Then
                ResetWizardMode()
                Logging.Writelog(Boolean.TrueString)
                Logging.PopLog()
                Return True
            End If


            ' Test su numero sigle:
            Logging.Writelog("n. sigle del server: " & gv_globaldata.ActiveGIS.SigleDelServer.Count.ToString)
            Dim count_sigle_of_server As Integer
            ' Same normalisation as the server wizard. The m_CreaNuovaSigla entry is not counted
            ' as a real sigla.
            If gv_globaldata.ActiveGIS.SigleDelServer.ContainsKey(Storage.m_CreaNuovaSigla) Then
                count_sigle_of_server = gv_globaldata.ActiveGIS.SigleDelServer.Count - 1
            Else
                count_sigle_of_server = gv_globaldata.ActiveGIS.SigleDelServer.Count
            End If

            Logging.Writelog("n. sigle del server normalizzato: " & count_sigle_of_server.ToString)

            ' Always auto-selects, whatever the count. If selection fails, the wizard resets and
            ' returns False. On success, server and tree are both locked so the script's choice
            ' cannot change.
            If AutoSelectSigla(Nothing, gv_frmSelector.tvw_Sigle, False) = False Then
                ResetWizardMode()
                Logging.Writelog(Boolean.FalseString)
                Logging.PopLog()
                Return False
            End If
            DisableServerSelection()
            gv_frmSelector.tvw_Sigle.Enabled = False


            ' ----------------------------------------------------------------
            ' PROPOSTE LISTBOX VIEW E CONTROLLI 
            ' ----------------------------------------------------------------
            gv_frmSelector.Visible = False
            ' Each pass either returns on a pending restart or sets GistallerCanInstall. The
            ' selector is therefore shown at most once before the loop ends.
            Do While gv_globaldata.UIforms.GistallerCanInstall = False
                Logging.Writelog("while not oK...")
                gv_frmSelector.ShowDialog()
                gv_frmSelector.Activate()
                gv_frmSelector.Refresh()

                If gv_globaldata.UIforms.InputState = e__InputState.RestartIsPending Then
                    Logging.Writelog("rtn restartispending")
                    Logging.Writelog(Boolean.TrueString)
                    Logging.PopLog()
                    Return True

                Else

                    ' The script's sigla is written into InfoSiglaToInstall. This replaces any
                    ' selection made in the dialog.
                    gv_globaldata.ActiveGIS.InfoSiglaToInstall.Nome = gv_globaldata.GistSettings.MultInstaller.Sigla

                    Logging.Writelog("Interactive, sigla mui:" & _
                                      gv_globaldata.ActiveGIS.InfoSiglaToInstall.Nome)
                    gv_globaldata.UIforms.IsNewInstallationSelected = False
                    gv_globaldata.UIforms.GistallerCanInstall = True

                    ' With a local installer, the sigla's local root path is looked up by name and
                    ' must not be blank, as in the other wizards.
                    If gv_globaldata.Modes.UseLocalInstaller Then
                        Dim s_sfolder As Structures.s__Installation_SiglaIni = _
                                            CType(gv_globaldata.ActiveGIS.Installazioni _
                                            .Item(gv_globaldata.ActiveGIS.InfoSiglaToInstall.Nome), _
                                            Structures.s__Installation_SiglaIni)


                        gv_globaldata.Paths.gisrootLocalpath = s_sfolder.GiSLocal.GisRootPath
                        Logging.Writelog("[>>>MOD<<<].gisrootLocalpath: " & gv_globaldata.Paths.gisrootLocalpath)
                        If gv_globaldata.Paths.gisrootLocalpath.Trim.Length = 0 Then
                            Terminate.AbEnd(gv_globaldata, eAbendStatus.ProgramError, Nothing, Nothing, Nothing, "Empty path !!!")
                        End If
                    End If

                End If
            Loop
            ' Confirmed. ExecutePackInstaller's result is returned.
            Logging.Writelog("confermato")

            ' ----------------------------------------------------------------
            ' CONFERMATO
            ' ----------------------------------------------------------------
            If ExecutePackInstaller() Then
                Logging.Writelog(Boolean.TrueString)
                Logging.PopLog()
                Return True
            Else
                Logging.Writelog(Boolean.FalseString)
                Logging.PopLog()
                Return False
            End If
        Catch ex As Exception
            Terminate.AbEnd(gv_globaldata, eAbendStatus.ProgramError, Nothing, Terminate.GetTraceInfos(ex), ex.Message, Nothing)
        End Try
    End Function

#End Region

#End Region

#Region "STARTING NOWIZARD"
    ''' <summary>
    ''' Entry point used when no wizard mode applies. It takes no parameter and works on the
    ''' module-level gv_GlobalData. Without settings it runs Interactive_NoWiz. With settings,
    ''' Unattended mode aborts and GisLive delegates to GisLiveUpdate. A settings file without
    ''' GisLive is logged as an anomaly and returns False instead of aborting.
    ''' </summary>
    Public Function Starting_NoWiz() As Boolean
        Try
            Logging.PushLog()
            Logging.Writelog("(GoGist).Starting_NoWiz")

            Logging.Writelog("GistSettingsIsOn: " & gv_GlobalData.GistSettingsIsOn.ToString)
            Logging.Writelog("GisLiveIsOn: " & gv_GlobalData.GistSettings.GisLive.IsOn.ToString)
            Select Case gv_GlobalData.GistSettingsIsOn
                Case False
                    If Interactive_NoWiz() Then
                        Logging.Writelog(Boolean.TrueString)
                        Logging.PopLog()
                        Return True
                    Else
                        Logging.Writelog(Boolean.FalseString)
                        Logging.PopLog()
                        Return False
                    End If

                Case True
                    ' Unattended mode is checked first and stops the run with a message and AbEnd.
                    If gv_GlobalData.GistSettings.Unattended.IsOn Then
                        MsgBox("Modalità di installazione non implementata: (GistSettings.Unattended)", MsgBoxStyle.Critical)
                        Terminate.AbEnd(gv_GlobalData, eAbendStatus.ProgramError)
                    End If

                    If gv_GlobalData.GistSettings.GisLive.IsOn Then
                        If GisLiveUpdate() Then
                            Logging.Writelog(Boolean.TrueString)
                            Logging.PopLog()
                            Return True
                        Else
                            Logging.Writelog(Boolean.FalseString)
                            Logging.PopLog()
                            Return False
                        End If
                    Else
                        ' This branch only logs that the settings file is unexpected here and
                        ' reports False. It does not terminate.
                        Logging.Writelog("[>>>ERROR<<<] BadWizardMode || " & _
                                         "Start installatore senza utilizzo di setup.exe || " & _
                                         "Presenza anomala del file GistSettings.ini")

                        Logging.Writelog(Boolean.FalseString)
                        Logging.PopLog()
                        Return False
                    End If

                Case Else
                    Logging.Writelog(Boolean.FalseString)
                    Logging.PopLog()
                    Return False
            End Select

        Catch ex As Exception
            ' Exceptions here end through AbEnd with the module-level global data.
            Terminate.AbEnd(gv_GlobalData, eAbendStatus.ProgramError, Nothing, Terminate.GetTraceInfos(ex), ex.Message, Nothing)
        End Try

    End Function

    ''' <summary>
    ''' Interactive flow without wizard mode. TreeViewPro_ReInit4MultiSelect prepares the selector
    ''' tree, and if it fails the function returns False before any form is shown. It then runs the
    ''' usual selection loop. New installations split on UseLocalInstaller, and existing ones take
    ''' their local root path when the installer is local.
    ''' </summary>
    Private Function Interactive_NoWiz() As Boolean
        Try
            Logging.PushLog()
            Logging.Writelog("Interactive_NoWiz")
            ' ----------------------------------------------------------------
            ' TEST SU NUMERO SIGLE -> PROPOSTE LISTBOX VIEW 
            ' ----------------------------------------------------------------

            If TreeViewPro_ReInit4MultiSelect() = False Then
                Logging.Writelog(Boolean.FalseString)
                Logging.PopLog()
                Return False
            End If

            gv_frmSelector.Visible = False
            ' ShowDialog blocks until the selector closes. A pending restart returns True without
            ' installing. Otherwise the chosen sigla decides between the options dialogs and
            ' accepting the existing installation.
            Do While gv_GlobalData.UIforms.GistallerCanInstall = False
                Logging.Writelog("while not oK, showdialog...")
                gv_frmSelector.ShowDialog()
                gv_frmSelector.Activate()
                gv_frmSelector.Refresh()

                If gv_GlobalData.UIforms.InputState = e__InputState.RestartIsPending Then
                    Logging.Writelog("rtn, RestartIsPending")
                    Logging.PopLog()
                    Return True

                Else
                    If gv_GlobalData.ActiveGIS.InfoSiglaToInstall.Nome = Storage.m_CreaNuovaSigla Then
                        Logging.Writelog("Interactive, siglanuova")
                        Select Case gv_GlobalData.Modes.UseLocalInstaller
                            Case False
                                gv_GlobalData.UIforms.IsNewInstallationSelected = True
                                Logging.Writelog("gv_GlobalData.UIforms.NomeIpServer: " & gv_GlobalData.UIforms.NomeIpServer)
                                ' The remote dialog is prefilled from UIforms.NomeIpServer, as in
                                ' the server wizard, plus the same Windows-server test, product
                                ' type and root path.
                                gv_frmGisAppliOptRemote.NomeIPServer = gv_GlobalData.UIforms.NomeIpServer
                                gv_frmGisAppliOptRemote.IsWindowServer = _
                                                        Directory.Exists(gv_GlobalData.ActiveGIS.COBOL.AcuConnectDir) _
                                                        Or gv_GlobalData.Ini.GISini.OS = e__eGisOSes.WINDOWS

                                gv_frmGisAppliOptRemote.TipoGistaller = gv_GlobalData.Product.GistallerProduct
                                gv_frmGisAppliOptRemote.GisAppliRootPath = gv_GlobalData.Ini.gisrootini.GisAppliRootPath
                                gv_frmGisAppliOptRemote.ShowDialog()
                            Case True
                                ' A local new installation uses the folder from Fx_ComposeAPdir as
                                ' the dialog's default.
                                gv_GlobalData.UIforms.IsNewInstallationSelected = True
                                Dim default_Folder As String = Fx_ComposeAPdir(gv_GlobalData)
                                gv_frmGisAppliOptLocal.DefaultFolder = default_Folder
                                gv_frmGisAppliOptLocal.ShowDialog()
                            Case Else
                                ' NOP
                        End Select
                    Else
                        Logging.Writelog("Interactive, sigla esistente:" & _
                                          gv_GlobalData.ActiveGIS.InfoSiglaToInstall.Nome)
                        gv_GlobalData.UIforms.IsNewInstallationSelected = False
                        ' An existing sigla ends the loop after this pass. A local installer must
                        ' also yield a non-blank root path.
                        gv_GlobalData.UIforms.GistallerCanInstall = True

                        If gv_GlobalData.Modes.UseLocalInstaller Then
                            Dim s_sfolder As Structures.s__Installation_SiglaIni = _
                                                CType(gv_GlobalData.ActiveGIS.Installazioni _
                                                .Item(gv_GlobalData.ActiveGIS.InfoSiglaToInstall.Nome), _
                                                Structures.s__Installation_SiglaIni)

                            gv_GlobalData.Paths.gisrootLocalpath = s_sfolder.GiSLocal.GisRootPath
                            Logging.Writelog("[>>>MOD<<<].gisrootLocalpath: " & gv_GlobalData.Paths.gisrootLocalpath)
                            If gv_GlobalData.Paths.gisrootLocalpath.Trim.Length = 0 Then
                                Terminate.AbEnd(gv_GlobalData, eAbendStatus.ProgramError, Nothing, Nothing, Nothing, "Empty path !!!")
                            End If
                        End If

                    End If
                End If
            Loop
            Logging.Writelog("confermato")

            ' ----------------------------------------------------------------
            ' CONFERMATO
            ' ----------------------------------------------------------------

            If ExecutePackInstaller() Then
                Logging.Writelog(Boolean.TrueString)
                Logging.PopLog()
                Return True
            Else
                Logging.Writelog(Boolean.FalseString)
                Logging.PopLog()
                Return False
            End If

        Catch ex As Exception
            Terminate.AbEnd(gv_GlobalData, eAbendStatus.ProgramError, Nothing, Terminate.GetTraceInfos(ex), ex.Message, Nothing)
        End Try

    End Function
#End Region

#Region "AUTO - GIS LIVE"
    ''' <summary>
    ''' Dispatches on the GisLive mode. Only NonInteractive is handled. Any other mode shows its
    ''' name in a critical message and ends through AbEnd. IsOk starts as False, so that is what is
    ''' returned if AbEnd comes back.
    ''' </summary>
    Public Function GisLiveUpdate() As Boolean
        Try
            Logging.PushLog()
            Logging.Writelog("GisLiveUpdate")
            Dim IsOk As Boolean = False

            Select Case gv_GlobalData.GistSettings.GisLive.Modo
                Case e__AutoManual.NonInteractive
                    IsOk = GisLiveUpdate_NonInteractive()
                Case Else
                    MsgBox("Modalità di installazione non implementata (GisLiveUpdate): " & _
                           gv_GlobalData.GistSettings.GisLive.Modo.ToString, MsgBoxStyle.Critical)
                    Terminate.AbEnd(gv_GlobalData, eAbendStatus.ProgramError)
            End Select

            Logging.Writelog(IsOk.ToString)
            Logging.PopLog()
            Return IsOk
        Catch ex As Exception
            Terminate.AbEnd(gv_GlobalData, eAbendStatus.ProgramError, Nothing, Terminate.GetTraceInfos(ex), ex.Message, Nothing)
        End Try
    End Function

    ''' <summary>
    ''' Installs updates without user interaction. The selector is briefly shown minimised and
    ''' hidden, the target sigla is taken from InfoSiglaToInstallGisUpdates, and every pack's module
    ''' is checked. The installer then runs and the run finishes through AbEnd with NormalEnding.
    ''' </summary>
    Public Function GisLiveUpdate_NonInteractive() As Boolean
        Try
            Logging.PushLog()
            Logging.Writelog("GisLiveUpdate_NonInteractive")

            ' Show followed by Hide lets the minimised selector go through its first-show
            ' handling, such as Load, without staying on screen. DoEvents then processes the
            ' queued window messages.
            gv_frmSelector.WindowState = FormWindowState.Minimized
            gv_frmSelector.Show()
            gv_frmSelector.Hide()
            System.Windows.Forms.Application.DoEvents()

            ' No user choice is made. The run is marked as an update of an existing installation
            ' that may proceed, and its target is the sigla recorded for GIS updates.
            gv_GlobalData.UIforms.IsNewInstallationSelected = False
            gv_GlobalData.UIforms.GistallerCanInstall = True
            gv_GlobalData.ActiveGIS.InfoSiglaToInstall.Nome = _
                            gv_GlobalData.ActiveGIS.InfoSiglaToInstallGisUpdates.Nome

            ' Checks every entry in ProductPacks, not only selected ones, unlike
            ' ExecutePackInstaller. Any DllModule outside the four known modules aborts before
            ' anything is installed.
            Dim d_enum As IDictionaryEnumerator = gv_GlobalData.Product.ProductPacks.GetEnumerator
            Do While d_enum.MoveNext
                Dim p As Structures.s__ProductPacking = _
                        CType(d_enum.Value, Structures.s__ProductPacking)
                Select Case p.DllModule
                    Case Storage.m_DllMod_GistClientW, _
                        Storage.m_DllMod_GistServer, _
                        Storage.m_DllMod_GistAppli, _
                        Storage.m_DllMod_GisFileSer

                        ' Kwnow DllMod ... continuo

                    Case Else
                        Terminate.AbEnd(gv_GlobalData, eAbendStatus.ProgramError, Nothing, Nothing, Nothing, "Modulo di installazione sconosciuto: " & p.DllModule)
                End Select
            Loop
            ' DO MULTI
            '------------------------------------------------------------------------
            If Installer.ExecuteInstaller Then
                ' Continua 
            Else
                ' The splash screen is closed before each AbEnd so it does not stay on screen.
                ' After a successful install this path skips AssignRights and multi-install
                ' chaining.
                gv_SplashScreen.Close()
                Terminate.AbEnd(gv_GlobalData, eAbendStatus.ProgramError, Nothing, Nothing, Nothing, Nothing)
            End If
            gv_SplashScreen.Close()
            ' Success also ends the run through AbEnd, using the NormalEnding status.
            Terminate.AbEnd(gv_GlobalData, eAbendStatus.NormalEnding, Nothing, Nothing, Nothing, Nothing)
        Catch ex As Exception
            Terminate.AbEnd(gv_GlobalData, eAbendStatus.ProgramError, Nothing, Terminate.GetTraceInfos(ex), ex.Message, Nothing)
        End Try

    End Function
#End Region

    ''' <summary>
    ''' Final install step shared by all the wizards. It checks the DllModule of each manually
    ''' selected pack and runs Installer.ExecuteInstaller. It then applies folder rights and, when
    ''' the settings list more products, hands off to ExecuteMultInstaller. The run then finishes
    ''' through AbEnd with NormalEnding. Every failure closes the splash screen and ends through
    ''' AbEnd with ProgramError.
    ''' </summary>
    Public Function ExecutePackInstaller() As Boolean
        Try
            Logging.PushLog()
            Logging.Writelog("ExecutePackInstaller")

            Dim d_enum As IDictionaryEnumerator = gv_GlobalData.Product.ProductPacks.GetEnumerator
            Do While d_enum.MoveNext
                Dim p As Structures.s__ProductPacking = _
                        CType(d_enum.Value, Structures.s__ProductPacking)
                ' Only packs with IsSelectedManual are checked. An unselected pack with an unknown
                ' module does not stop the install.
                If p.IsSelectedManual Then

                    Select Case p.DllModule
                        Case Storage.m_DllMod_GistClientW, _
                            Storage.m_DllMod_GistServer, _
                            Storage.m_DllMod_GistAppli, _
                            Storage.m_DllMod_GisFileSer
                            ' continua

                        Case Else
                            Terminate.AbEnd(gv_GlobalData, eAbendStatus.ProgramError, Nothing, Nothing, Nothing, "Modulo di installazione sconosciuto: " & p.DllModule)
                    End Select
                End If
            Loop

            ' The installer runs only after all selected modules have passed the check. If it
            ' fails, the splash is closed and the run ends with ProgramError.
            If Installer.ExecuteInstaller Then
                ' Continua 
            Else
                gv_SplashScreen.Close()
                Terminate.AbEnd(gv_GlobalData, eAbendStatus.ProgramError, Nothing, Nothing, Nothing, Nothing)
            End If

            ' 10/10/2012 ASSEGNAZIONE DIRITTI
            If AssignRights() = False Then
                ' Rights are assigned only after a successful install, so the target folders can
                ' exist by then. AssignRights skips any folder that does not exist.
                gv_SplashScreen.Close()
                Terminate.AbEnd(gv_GlobalData, eAbendStatus.ProgramError, Nothing, Nothing, Nothing, Nothing)
            End If

            '14/4/2015 MULTINSTALL in NOLOCAT
            If gv_GlobalData.GistSettings.MultInstaller.PRODUCT_InstallCount > 0 Then
                'prosegue multinstall
                Logging.Writelog("prosegue multinstall, >0")
                ' A positive PRODUCT_InstallCount means more products follow. ExecuteMultInstaller
                ' ends this process itself once it starts the next installer. On its failure paths
                ' it shows "cannot continue" and ends with ProgramError.
                If ExecuteMultInstaller() Then
                    ' ok
                Else
                    MsgBox("Impossibile proseguire l'installazione", _
                        MsgBoxStyle.Critical + MsgBoxStyle.SystemModal)
                    gv_SplashScreen.Close()
                    Terminate.AbEnd(gv_GlobalData, eAbendStatus.ProgramError, Nothing, Nothing, Nothing, Nothing)
                End If
            Else
                Logging.Writelog("finish, no multinstall")
                ' finish
            End If

            ' With no further product, or after the multi-install call comes back, the run ends
            ' with NormalEnding.
            gv_SplashScreen.Close()
            Terminate.AbEnd(gv_GlobalData, eAbendStatus.NormalEnding, Nothing, Nothing, Nothing, Nothing)

            Logging.Writelog(Boolean.FalseString)
            Logging.PopLog()
            Return False

        Catch ex As Exception
            Terminate.AbEnd(gv_GlobalData, eAbendStatus.ProgramError, Nothing, Terminate.GetTraceInfos(ex), ex.Message, Nothing)
        End Try
    End Function

    ''' <summary>
    ''' Hands over to the next product's installer. It builds HomeDir\Gistudio.auto\&lt;next product
    ''' name&gt;, rejects relative or slash-rooted results, and requires that folder to exist and
    ''' hold exactly one GIS*.exe. It releases the lock setting and backs up temporary files in
    ''' Duplicate debug level. It then sets two environment variables, starts the executable and
    ''' exits with code 0. Each failure closes the form, shows a message and returns False.
    ''' </summary>
    Private Function ExecuteMultInstaller() As Boolean
        Try
            Logging.PushLog()
            Logging.Writelog("ExecuteMultInstaller")
            Logging.Writelog("nextname=" & gv_GlobalData.GistSettings.MultInstaller.PRODUCT_NextInstallName)

            ' The frm_Starting form shows which installer is about to start. Every exit path below
            ' closes it.
            Dim frm_startingapp As New frm_Starting()
            With frm_startingapp
                .lbl_Infos.Text = "Avvio installatore di " & gv_GlobalData.GistSettings.MultInstaller.PRODUCT_NextInstallName
                .Show()
                .Activate()
                .Refresh()


                ' guarda se te' il gistudio.auto
                Dim dirgistudioauto As String = String.Empty
                ' Path.Combine joins the parts with the platform separator. For example, HomeDir
                ' "C:\Gis" and next name "P2" give "C:\Gis\Gistudio.auto\P2". If the name is
                ' itself a rooted path, Combine returns the name alone.
                dirgistudioauto = Path.Combine(gv_GlobalData.Paths.HomeDir, "Gistudio.auto")
                dirgistudioauto = Path.Combine(dirgistudioauto, gv_GlobalData.GistSettings.MultInstaller.PRODUCT_NextInstallName)
                Logging.Writelog("Controllo tipo dir: " & dirgistudioauto)
                ' A combined path starting with "." (as when HomeDir is relative) or with "/" (a
                ' slash-rooted path) is refused before any file access.
                If dirgistudioauto.StartsWith(".") Then
                    Logging.Writelog("Tentativo di avviare altro installatore senza DVD completo")
                    frm_startingapp.Close()
                    MsgBox("Errore in accesso a: " & dirgistudioauto, MsgBoxStyle.Critical)
                    Logging.Writelog(Boolean.FalseString)
                    Logging.PopLog()
                    Return False
                ElseIf dirgistudioauto.StartsWith("/") Then
                    Logging.Writelog("Tentativo di avviare altro installatore da ambiente sconosciuto")
                    frm_startingapp.Close()
                    MsgBox("Errore in accesso a: " & dirgistudioauto, MsgBoxStyle.Critical)
                    Logging.Writelog(Boolean.FalseString)
                    Logging.PopLog()
                    Return False
                End If

                Logging.Writelog("Controllo dir: " & dirgistudioauto)
                ' The product folder must exist, otherwise the handoff stops with an access error
                ' message.
                If Directory.Exists(dirgistudioauto) = False Then
                    .Close()
                    Logging.Writelog("[>>>ERROR<<<] DIRECTORY")
                    MsgBox("Errore in accesso a: " & dirgistudioauto, MsgBoxStyle.Critical)
                    Logging.Writelog(Boolean.FalseString)
                    Logging.PopLog()
                    Return False
                End If

                Logging.Writelog("Ricerca install pattern GIS*.exe in: " & dirgistudioauto)
                ' GisSetup , GisSetup Rilasci,  GisSetupScr
                Dim listafile As String() = _
                  Directory.GetFiles(dirgistudioauto, "GIS*.exe")
                ' The pattern must match exactly one executable. Zero matches, or several (for
                ' example two GIS*.exe setups), stop the handoff because no single installer can
                ' be chosen.
                If listafile.Length <> 1 Then
                    .Close()
                    Logging.Writelog("[>>>ERROR<<<] EXEs number")
                    MsgBox("Errore in accesso all'installatore nel folder: " & dirgistudioauto, MsgBoxStyle.Critical)
                    Logging.Writelog(Boolean.FalseString)
                    Logging.PopLog()
                    Return False
                End If


                Logging.Writelog("Avvio nuovo installatore: " & listafile(0))

                Logging.Writelog("RemoveLockSetting...")
                ' RemoveLockSetting must succeed before anything is launched. On failure the form
                ' is closed and False is returned.
                If Terminate.RemoveLockSetting(gv_GlobalData, True, 0) Then
                    ' proseguiamo coi duplicati
                Else
                    .Close()
                    Logging.Writelog("[>>>ERROR<<<] Unlock")
                    MsgBox("Errore in preparazione avvio nuovo installatore: " & listafile(0), MsgBoxStyle.Critical)
                    Logging.Writelog(Boolean.FalseString)
                    Logging.PopLog()
                    Return False
                End If

                Logging.Writelog("DebugLevel: " & Terminate.DebugLevel.ToString)
                ' Temporary installer files are backed up only at the Duplicate debug level. A
                ' failed backup stops the handoff.
                If Terminate.DebugLevel = e__DebugLevel.Duplicate Then
                    Logging.Writelog("BackupGistallerFiles...")
                    If Terminate.BackupGistallerTEMP(gv_GlobalData) Then
                    Else
                        .Close()
                        Logging.Writelog("[>>>ERROR<<<] backup")
                        MsgBox("Errore in preparazione avvio nuovo installatore: " & listafile(0), MsgBoxStyle.Critical)
                        Logging.Writelog(Boolean.FalseString)
                        Logging.PopLog()
                        Return False
                    End If
                End If


                ' vai col multinstall
                gv_SplashScreen.Close()
                ' m_LastInstalledName is set to "FALSE" and the next product's name to "TRUE".
                ' SetEnvironmentVariable changes this process's environment. A child started with
                ' UseShellExecute False inherits it, so both values reach the next installer.
                Logging.Writelog("setenv: " & Storage.m_LastInstalledName & " false")
                Logging.Writelog("setenv: " & gv_GlobalData.GistSettings.MultInstaller.PRODUCT_NextInstallName & " true")
                SetEnvironmentVariable(Storage.m_LastInstalledName, "FALSE")  ' esegui una volta: diventa FALSE !
                SetEnvironmentVariable(gv_GlobalData.GistSettings.MultInstaller.PRODUCT_NextInstallName, "TRUE")
                ' This moves this process's own current directory to the Windows system folder;
                ' where there is none (Mono), it stays as it is. The new installer gets its
                ' WorkingDirectory set separately below, so this line does not decide where the
                ' child starts.
                Dim systemdir As String = System.Environment.GetFolderPath(Environment.SpecialFolder.System)
                If systemdir <> String.Empty Then CurrentDirectory = systemdir
                ' Processes pending messages, waits one second and processes them again. This lets
                ' the closed splash screen and form updates be handled before the new process
                ' starts.
                DoEvents()
                System.Threading.Thread.Sleep(1000)
                DoEvents()

                ' The child starts from the product folder, with any quote characters removed from
                ' the path, with no arguments and with a normal window.
                Dim objProcess As New Process()
                Logging.Writelog("Start NewInstaller, then Exit Gistaller: " & listafile(0))
                With objProcess.StartInfo
                    .Arguments = String.Empty
                    .CreateNoWindow = False
                    .ErrorDialog = True
                    .FileName = listafile(0)
                    .WindowStyle = ProcessWindowStyle.Normal
                    .WorkingDirectory = dirgistudioauto.Replace(ControlChars.Quote, String.Empty)
                    .UseShellExecute = False
                End With
                ' Start returns without waiting for the child. Logging is stopped, the form is
                ' closed, and the process exits with code 0. On this path the function never
                ' returns to ExecutePackInstaller.
                objProcess.Start()
                Logging.StopLog()
                .Close()
                System.Windows.Forms.Application.Exit()
                System.Environment.Exit(0)
            End With
        Catch ex As Exception
            ' An exception anywhere in the handoff, for example from GetFiles or Process.Start,
            ' ends through AbEnd with its trace.
            Terminate.AbEnd(gv_GlobalData, eAbendStatus.ProgramError, Nothing, Terminate.GetTraceInfos(ex), ex.Message, Nothing)
        End Try
    End Function

    ''' <summary>
    ''' Applies access rights after installation. With GisUserAddType None it returns True at once.
    ''' Otherwise, while a wait form is shown, it visits the GiDesk folder, the giserver folder, the
    ''' application root and the local GIS root. Each folder that exists receives user-group or
    ''' administrator-group rights according to the mode. An unrecognised mode ends through AbEnd.
    ''' </summary>
    Private Function AssignRights() As Boolean
        Try
            Logging.PushLog()
            Logging.Writelog("AssignRights()")
            Logging.Writelog("gv_GlobalData.Modes.GisUserAddType=" & gv_GlobalData.Modes.GisUserAddType.ToString)
            If gv_GlobalData.Modes.GisUserAddType = e__GisUserAddType.None Then
                Logging.Writelog(Boolean.TrueString)
                Logging.PopLog()
                Return True
            Else
                ' 10/10/2012
                Dim frm_waitex As New frm_Wait()
                With frm_waitex
                    .txt_InfoRem.Text = "Assegnazione permessi ..."
                    .Show()
                    .Activate()
                    .Refresh()

                    Dim folder_waitex(32) As String
                    folder_waitex(0) = gv_GlobalData.Paths.GiDesk_P.GiDeskDir
                    folder_waitex(1) = gv_GlobalData.Paths.giserver_P.giserver
                    folder_waitex(2) = gv_GlobalData.Ini.gisrootini.GisAppliRootPath
                    folder_waitex(3) = gv_GlobalData.Paths.gisrootLocalpath
                    ' The loop covers indices 0 to 3, matching the four folders filled above.
                    ' Activate and Refresh on each pass keep the wait form in front and redrawn
                    ' during the ACL work.
                    For i As Integer = 0 To 3
                        .Activate()
                        .Refresh()
                        Logging.Writelog("dir: " & folder_waitex(i))
                        ' Directory.Exists returns False for an empty or Nothing path. A folder
                        ' that was never set, or not created for this product, is therefore
                        ' skipped rather than causing an error.
                        If System.IO.Directory.Exists(folder_waitex(i)) = True Then
                            Logging.Writelog("set ACL ... ")
                            ' The mode chooses between CFX_SetUserGroupRights and
                            ' CFX_SetAdminGroupRights. Both receive the same second argument,
                            ' True.
                            Select Case gv_GlobalData.Modes.GisUserAddType
                                Case e__GisUserAddType.User
                                    CommonFX.CFX_SetUserGroupRights(folder_waitex(i), True)
                                Case e__GisUserAddType.Administrator
                                    CommonFX.CFX_SetAdminGroupRights(folder_waitex(i), True)
                                Case Else
                                    .Close()
                                    Terminate.AbEnd(gv_GlobalData, eAbendStatus.ProgramError, Nothing, Nothing, Nothing, "GisUserAddType sconosciuto")
                            End Select

                        End If
                    Next
                    ' Reached after all four folders have been processed. The wait form is closed
                    ' and True is returned.
                    .Close()
                    Logging.Writelog(Boolean.TrueString)
                    Logging.PopLog()
                    Return True
                End With
            End If

        Catch ex As Exception
            ' An exception from the ACL calls ends through AbEnd with its trace.
            Terminate.AbEnd(gv_GlobalData, eAbendStatus.ProgramError, Nothing, Terminate.GetTraceInfos(ex), ex.Message, Nothing)
        End Try
    End Function

End Module

' Handles the server-choice step of the selector form. It fills the computer combo box and turns
' the chosen entry, or a name forced from the pack, into the target server and the local/network
' mode kept in the shared global data. When the pack needs it, it also runs server patching.
' UpdateServerCombo rebuilds gv_frmSelector.cbx_Computer; Select_ServerToConnect and
' Update_ServerToConnect then read that combo and set UseLocalInstaller, ProductPfxKey and
' NomeIpServer, so the combo must be filled first. Every routine works on gv_GlobalData and
' gv_frmSelector, brackets its work with PushLog/PopLog, and hands any exception to AbEnd with
' ProgramError. ShowStatusBar writes version or path details into the selector's status bar, and
' Opzioni opens the options dialog with the current UI options.
Imports GisHelperFx.CommonFX
Imports GistCore
Imports GistCore.Terminate
Imports GisTypeLib
Imports GisTypeLib.Enums
Imports GisTypeLib.Structures
Imports GistCore.GlobalVars
Imports GistCore.Logging
Imports GistServer

Partial Friend Module FormHelper

#Region "Common in Selezione comune"

#Region "select/update servername comune"
    ''' <summary>
    ''' Decides which server the setup targets and records only whether it is local. The prereq mode
    ''' OnlyServerModules and the BTECHISLOCAL flag both force the local entry, the ForceFromPack
    ''' mode takes p_servername as given, and any other mode reads the combo's selected item.
    ''' NomeIpServer is not set here; Update_ServerToConnect does that. On success it returns True;
    ''' if AbEnd returns after an exception, the function ends with the VB default False.
    ''' </summary>
    Public Function Select_ServerToConnect(Optional ByVal p_servername As String = "NoAutoServerName") As Boolean
        Try
            PushLog()
            Logging.Writelog("Select_ServerToConnect")
            Logging.Writelog("server proposto: " & p_servername)

            ' Every branch below assigns this, so the comparison after the Select always tests a
            ' chosen name.
            Dim t_ServerToSelect As String = String.Empty

            '-------------------------------------------------------------------
            Logging.Writelog("gv_GlobalData.SetupInfos.PreReqMode: " & gv_GlobalData.SetupInfos.PreReqMode.ToString)
            Select Case gv_GlobalData.SetupInfos.PreReqMode
                Case Enums.e__PreReqMode.OnlyServerModules
                    Logging.Writelog("only server modules, force local")
                    t_ServerToSelect = "(LOCALE: solo per questo pc)"
                Case Else
                    If (gv_GlobalData.SetupInfos.BTECHISLOCAL = True) Then
                        'forzo local x to InstallGiDesk (FileSetup.infos) e Confermata in forms preview
                        Logging.Writelog("Btech Is Local (Setup-Selection), force local")
                        t_ServerToSelect = "(LOCALE: solo per questo pc)"
                    Else

                    '-------------------------------------------------------------------
                    'force direttamente dal pack-Files
                    Select Case gv_GlobalData.UIforms.TipoSelectNomeIPserver
                        Case Enums.e__TipoSelectNomeIPserver.ForceFromPack
                            ' With the default argument this is the literal NoAutoServerName,
                            ' which does not match the local entry and therefore selects network
                            ' mode.
                            t_ServerToSelect = p_servername

                        ' This relies on the combo having a selected item. UpdateServerCombo
                        ' always ends with an item selected on a non-empty list.
                        Case Else
                            'caso normale ... da form selector
                            t_ServerToSelect = gv_frmSelector.cbx_Computer.SelectedItem.ToString
                    End Select
                    End If
            End Select

            'controllo server <> locale (Cartella di rete)
            gv_GlobalData.UIforms.IsInfoDbpRead = False
            ' The exact text of the local combo entry is the only marker for local mode, and
            ' IsInfoDbpRead has just been cleared on every pass. Any other string counts as a
            ' network server, including this computer's own name: picking it sets
            ' UseLocalInstaller False and the $zz_storico_ prefix key.
            If t_ServerToSelect = "(LOCALE: solo per questo pc)" Then
                gv_GlobalData.Modes.UseLocalInstaller = True
                gv_GlobalData.Product.ProductPfxKey = String.Empty
            Else
                gv_GlobalData.Modes.UseLocalInstaller = False
                gv_GlobalData.Product.ProductPfxKey = "$zz_storico_"
            End If
            Logging.Writelog("server selezionato: " & t_ServerToSelect)

            Logging.Writelog(Boolean.TrueString)
            PopLog()
            Return True
        Catch ex As Exception
            AbEnd(gv_GlobalData, eAbendStatus.ProgramError, Nothing, GetTraceInfos(ex), ex.Message, Nothing)
        End Try
    End Function

    ''' <summary>
    ''' Turns the current selection into an upper-case NomeIpServer, saves it to the server-name
    ''' history and runs server patching behind a wait popup when the pack carries patches. VB names
    ''' are case-insensitive, so the parameter gv_globaldata shadows the module-wide gv_GlobalData
    ''' inside this method, while ShowStatusBar, called without arguments, reads the global itself.
    ''' Apart from the exception path, it returns False only when CheckAndExecuteServerPatching
    ''' fails; a needed reboot or restart ends through AbEnd instead.
    ''' </summary>
    Public Function Update_ServerToConnect(ByVal gv_globaldata As GistCore.GlobalData,
           Optional ByVal p_servername As String = "NoAutoServerName") As Boolean

        Try
            PushLog()
            Logging.Writelog("Update_ServerToConnect")
            Logging.Writelog("p_servername: " & p_servername)
            Logging.Writelog("Tiposelect: " & gv_globaldata.UIforms.TipoSelectNomeIPserver.ToString)

            '------------------------------------------------------------------------------------------------
            gv_frmSelector.TopMost = False
            gv_frmSelector.Refresh()
            ' Called before the selection is processed, so the status bar does not keep text from
            ' an earlier selection while the server is resolved.
            ShowStatusBar()

            '------------------------------------------------------------------------------------------------
            Select Case gv_globaldata.UIforms.TipoSelectNomeIPserver

                ' Starts from this computer's name and replaces it with the ini AcuHost unless
                ' that is LOCALHOST. UseLocalInstaller is not touched in this branch and keeps
                ' whatever value it already had.
                Case Enums.e__TipoSelectNomeIPserver.SelectFromGui
                    '1- DadaGV. ( x uso automatico da pulsanti Setup)
                    ' In gv_NomeIpServer è già impostato il server dalle funzioni in modSETUP /SetupSection
                    '2- Forzato da gistTECH
                    Logging.Writelog("SelectFromGui")
                    gv_globaldata.UIforms.NomeIpServer = Environment.MachineName              'per match con sigla.acu (locale)
                    If gv_globaldata.Ini.GISacuini.AcuHost <> "LOCALHOST" Then
                        gv_globaldata.UIforms.NomeIpServer = gv_globaldata.Ini.GISacuini.AcuHost    'x match x cartella di rete
                    End If


                Case Enums.e__TipoSelectNomeIPserver.SelectFromCombobox
                    'da Combobox della form di selezione
                    Logging.Writelog("SelectFromCombobox")
                    ' SelectAll makes SelectedText cover the whole edit text, so the trimmed value
                    ' read next is the full entry rather than only a highlighted part.
                    gv_frmSelector.cbx_Computer.SelectAll()
                    gv_globaldata.UIforms.NomeIpServer = gv_frmSelector.cbx_Computer.SelectedText.Trim
                    ' The local entry is swapped for this computer's name, so NomeIpServer holds a
                    ' host name while UseLocalInstaller keeps the fact that local was picked.
                    If gv_globaldata.UIforms.NomeIpServer = "(LOCALE: solo per questo pc)" Then
                        gv_globaldata.UIforms.NomeIpServer = Environment.MachineName
                        gv_globaldata.Modes.UseLocalInstaller = True
                    Else
                        gv_globaldata.Modes.UseLocalInstaller = False
                    End If

                ' Same mapping as the combobox case, but the name comes from p_servername; with
                ' the default argument NomeIpServer becomes NoAutoServerName and then
                ' NOAUTOSERVERNAME after upper-casing.
                Case Enums.e__TipoSelectNomeIPserver.ForceFromPack
                    Logging.Writelog("ForceFromPack")
                    gv_globaldata.UIforms.NomeIpServer = p_servername
                    If gv_globaldata.UIforms.NomeIpServer = "(LOCALE: solo per questo pc)" Then
                        gv_globaldata.UIforms.NomeIpServer = Environment.MachineName
                        gv_globaldata.Modes.UseLocalInstaller = True
                    Else
                        gv_globaldata.Modes.UseLocalInstaller = False
                    End If

                Case Else
                    ' Any other selection mode has no rule for filling NomeIpServer, so it goes to
                    ' AbEnd as a program error.
                    AbEnd(gv_globaldata, eAbendStatus.ProgramError, Nothing, Nothing, Nothing, "Modo selezione server sconosciuto: " & gv_globaldata.UIforms.TipoSelectNomeIPserver.ToString)
            End Select


            'maiuscolo
            gv_globaldata.UIforms.NomeIpServer = gv_globaldata.UIforms.NomeIpServer.ToUpper
            ' From here on NomeIpServer is upper case; for example, a combo entry srv01 reaches
            ' the history save and patching as SRV01.
            Logging.Writelog("server selezionato: " & gv_globaldata.UIforms.NomeIpServer)


            '------------------------------------------------------------------------------------------------
            'x fixare threading giservices
            If gv_globaldata.Modes.UIWizardMode = Enums.e__UIWizardMode.MultInstallerFirst _
               Or gv_globaldata.Modes.UIWizardMode = Enums.e__UIWizardMode.MultInstallerNext Then
                ' Only the two multi-installer wizard modes refresh the MUI status, and they do so
                ' after the name is final and before the history is saved.
                UpdateMUIStatus()
            End If

            '----------------------------------------------------------------------------------------------------
            'salvo pack_giserver@nomeServer.gist e reload combobox server ------------------------------------
            Logging.Writelog("try Update_ServerNameHistory...")
            ' When the history save reports False, the method returns True early and skips all
            ' patching. The selector is restored, Update_Selector rebuilds the form and combo, and
            ' selection input is enabled again.
            If Storage.Update_ServerNamesHistory(gv_globaldata) = False Then
                With gv_frmSelector
                    .WindowState = FormWindowState.Normal
                    .Activate()
                    .Refresh()
                End With

                Update_Selector(gv_globaldata)                          'refresh form & combo
                gv_globaldata.UIforms.InputState = Enums.e__InputState.EnableSelezione

                PopLog()
                Logging.Writelog(Boolean.TrueString)
                Return True
            End If


            '----------------------------------------------------------------------------------------------------
            Dim t_isSomePatchActionRequired As Boolean

            Logging.Writelog("SomePatchActionRequired ?")
            t_isSomePatchActionRequired = ServerPatching.IsSomePatchActionRequired(gv_globaldata)

            ' No patch action means the same restore-and-return-True path as above; only packs
            ' that need patch action go on to the wait popup.
            If Not t_isSomePatchActionRequired Then
                With gv_frmSelector
                    .WindowState = FormWindowState.Normal
                    .Activate()
                    .Refresh()
                End With

                Update_Selector(gv_globaldata)                      'refresh form & combo
                gv_globaldata.UIforms.InputState = Enums.e__InputState.EnableSelezione
                Logging.Writelog("no patch action required")
                PopLog()
                Logging.Writelog(Boolean.TrueString)
                Return True
            End If

            '----------------------------------------------------------------------------------------------------
            'devo fare un check adeguamento al pk_giserver@nomeserver.gist
            Dim gv_MyPopUp_Wait As frm_Wait
            Dim t_checkpatch As Boolean

            Logging.Writelog("Pack Contains patches, Check & Install...")
            ' The selector is minimized while the wait popup is up. Both the failure and the
            ' success branch close the popup and bring the selector back to Normal.
            gv_frmSelector.WindowState = FormWindowState.Minimized
            gv_MyPopUp_Wait = New frm_Wait

            With gv_MyPopUp_Wait
                .txt_InfoRem.Text = "Controllo aggiornamenti per giserver ..."
                .Show()
                .Activate()
                .Refresh()
            End With

            ' The call blocks, so the popup stays on screen until patching has finished or failed.
            t_checkpatch = ServerPatching.CheckAndExecuteServerPatching(gv_globaldata)

            ' On failure the input state, wizard mode and info-db flag are reset, so the wizard
            ' state of this selection does not carry over. This is the only non-exception path
            ' that returns False.
            If t_checkpatch = False Then
                gv_MyPopUp_Wait.Close()
                With gv_frmSelector
                    .WindowState = FormWindowState.Normal
                    .Activate()
                    .Refresh()
                End With

                gv_globaldata.UIforms.InputState = Enums.e__InputState.undefined
                gv_globaldata.Modes.UIWizardMode = Enums.e__UIWizardMode.undefined
                gv_globaldata.UIforms.IsInfoDbpRead = False

                PopLog()
                Logging.Writelog(Boolean.FalseString)
                Return False
            End If


            'patch eseguita senza errore ---------------------------------------------
            gv_MyPopUp_Wait.Close()
            gv_frmSelector.WindowState = FormWindowState.Normal : gv_frmSelector.Activate() : gv_frmSelector.Refresh()

            '-----------------------------------------------------------------------
            Logging.Writelog("Check for special postactions")
            Logging.Writelog("gv_globaldata.Patching.GistallerNeedsToRestart: " &
                             gv_globaldata.Patching.GistallerNeedsToRestart.ToString)
            Logging.Writelog("gv_globaldata.Patching.OSserverNeedsToReboot..: " &
                             gv_globaldata.Patching.OSserverNeedsToReboot.ToString)

            '------------------------------------------ ATTENZIONE -----------------------------------------
            If gv_globaldata.Patching.OSserverNeedsToReboot = True Then
                'patch operazione omessa x update da giserver, gisdesk potrebbe subire conseguenze mentre è in esercizio
                '(esempio: update .net4.5 omesso)
                'per adesso forzo che devo riavviare il server
                Select Case gv_globaldata.Modes.UseLocalInstaller
                    ' Both branches end through AbEnd with NormalEnding; only the message differs,
                    ' naming the PC for a local install and the GIS server otherwise.
                    Case True
                        If gv_globaldata.Modes.UseLocalInstaller = True Then
                            AbEnd(gv_globaldata, eAbendStatus.NormalEnding, Nothing, Nothing, "E' necessario riavviare il PC e rieseguire l'installatore", "OSserver needs to reboot")
                        End If
                    Case Else
                        AbEnd(gv_globaldata, eAbendStatus.NormalEnding, Nothing, Nothing, "E' necessario riavviare il server di GIS e rieseguire l'installatore", "OSserver needs to reboot")
                End Select
            End If

            ' Tested after the reboot flag, so when both flags are set the reboot AbEnd is called
            ' first.
            If gv_globaldata.Patching.GistallerNeedsToRestart = True Then
                'spengo x riavvio automatico
                AbEnd(gv_globaldata, Integer.MaxValue, Nothing, Nothing,
                    "Ora l'installatore si riavvierà automaticamente.", "Gistaller needs to restart")
            End If

            With gv_frmSelector
                .WindowState = FormWindowState.Normal
                .Activate()
                .Refresh()
            End With
            ' Reached after a successful patch run with neither post-action flag stopping it; the
            ' combo is rebuilt and input re-enabled just as on the early exits.
            Update_Selector(gv_globaldata)                  'refresh form & combo
            gv_globaldata.UIforms.InputState = Enums.e__InputState.EnableSelezione
            Logging.Writelog("No special postactions")


            '-------------------------------------------------------------------------
            If ServerPatching.m_RequestNewSelect = True Then
                ' When patching asks for a new selection, justaddmenuitem, shortcutToChangeSigla
                ' and both multi-installer modes continue without a prompt. GisWiz tells the user
                ' to press SELEZIONA again, and any other wizard mode is treated as a program
                ' error.
                Select Case gv_globaldata.Modes.UIWizardMode
                    Case Enums.e__UIWizardMode.justaddmenuitem, Enums.e__UIWizardMode.shortcutToChangeSigla, Enums.e__UIWizardMode.MultInstallerFirst, Enums.e__UIWizardMode.MultInstallerNext
                    Case Enums.e__UIWizardMode.GisWiz
                        MsgBox("Eseguire di nuovo 'SELEZIONA'.", MsgBoxStyle.SystemModal Or MsgBoxStyle.Information)
                    Case Else
                        AbEnd(gv_globaldata, eAbendStatus.ProgramError, Nothing, Nothing, Nothing,
                              "Anomalia, wizard non gestito: " & gv_globaldata.Modes.UIWizardMode.ToString)
                End Select
            End If

            PopLog()
            Logging.Writelog(Boolean.TrueString)
            Return True

        Catch ex As Exception
            AbEnd(gv_globaldata, eAbendStatus.ProgramError, Nothing, GetTraceInfos(ex), ex.Message, Nothing)
        End Try
    End Function
#End Region

#Region "load/update combobox sharednames"
    ''' <summary>
    ''' update combobox lista names with names string
    '''     testa 2 nomi ricavati dai nomi dei pack: "NAMEsigla2" x gistDESK e"NAMEsigla3" x server, in questo ordine
    '''     se trova un duplicato "Name" allora mette i nomi gistDesk.
    '''     gestisce UseLocalInstaller
    ''' </summary>
    ''' <param name="p_packname">gistDesk | giserver | (nuluzzato)</param>
    ''' <returns></returns>
    ''' <remarks>
    ''' calcolo le code: P_PackName Applicativo
    ''' 
    '''gistDESK    GisWiz
    '''            Multinst
    '''            Justaddmenu
    '''            Shortcut
    '''            
    '''giserver    code
    '''            SelpackIsServer
    ''' </remarks>
    Public Function UpdateServerCombo(ByVal p_packname As String,
                                      Optional ByVal p_NameToForce As String = "") As Boolean
        ' Sets GistallerProduct from p_packname and rebuilds the combo list. GiDesk lists the
        ' saved history followed by this machine, giserver offers the network-role entry and,
        ' without terminal services, the local entry, and any other pack name is shaped by
        ' UIWizardMode. p_NameToForce is read only in MultInstallerFirst network mode, where it
        ' takes the place of the host and machine names.
        Try
            PushLog()
            Logging.Writelog("UpdateServerCombo")
            Logging.Writelog("p_NameToForce: " & p_NameToForce)

            Dim m_cbx As System.Windows.Forms.ComboBox

            ' chiamo ogni volta con la form per ricalcolare le righe piene e per non aver avuto bisogno di una var
            m_cbx = gv_frmSelector.cbx_Computer
            m_cbx.Enabled = True
            ' Clearing on each call keeps entries from an earlier pack or mode out of the list and
            ' leaves no row selected, which is what the SelectedIndex < 0 checks below rely on.
            m_cbx.Items.Clear()


            ' Only the two literal names GiDesk and giserver pick those products; every other pack
            ' name is treated as an application.
            Select Case p_packname
                Case "GiDesk"
                    Logging.Writelog("p_packname: GiDesk")

                    '----Caso == gistDESK ---------------------------------------------------------------------------------------
                    gv_GlobalData.Product.GistallerProduct = Enums.e__GistallerProduct.GiDesk
                    ' History comes first: with a history of SRV01 and SRV02 the list is SRV01,
                    ' SRV02, then this machine, and index 0 selects SRV01.
                    LoadServerNamesHistory()
                    gv_frmSelector.cbx_Computer.Items.Add(Environment.MachineName)
                    If gv_frmSelector.cbx_Computer.SelectedIndex < 0 Then
                        gv_frmSelector.cbx_Computer.SelectedIndex = 0
                    End If

                Case "giserver"
                    Logging.Writelog("p_packname: giserver")

                    '-----Caso = giserver ----------------------------------------------------------------------------------------
                    gv_GlobalData.Product.GistallerProduct = Enums.e__GistallerProduct.GiServer

                    m_cbx.Items.Add("(IN RETE: questo pc ha il ruolo di server)")
                    ' The local entry is offered only when no terminal service type is set, so on
                    ' a terminal-service machine the list holds just the network-role entry.
                    If gv_GlobalData.ActiveGIS.TerminalServiceType = Enums.e__TerminalServices.None Then
                        m_cbx.Items.Add("(LOCALE: solo per questo pc)")
                    End If
                    If gv_frmSelector.cbx_Computer.SelectedIndex < 0 Then
                        gv_frmSelector.cbx_Computer.SelectedIndex = 0
                    End If

                    'forzo locale x pe
                    If gv_GlobalData.Modes.UseLocalInstaller = True AndAlso m_cbx.Items.Count > 1 Then
                        ' Index 1 is the local entry, when it was added above.
                        gv_frmSelector.cbx_Computer.SelectedIndex = 1  'consento solo la categoria tipo filesystem/gistdesklocale
                    End If

                Case Else
                    Logging.Writelog("(case else) p_packname applicativo: " & p_packname)
                    gv_GlobalData.Product.GistallerProduct = Enums.e__GistallerProduct.Applicativo

                    '--------------Caso = Applicativo -------------------------------------------------------------------------------
                    Logging.Writelog("UIWizardMode: " & gv_GlobalData.Modes.UIWizardMode.ToString)
                    Select Case gv_GlobalData.Modes.UIWizardMode
                        ' Adding a menu item works only locally, so the list is reduced to the
                        ' local entry.
                        Case Enums.e__UIWizardMode.justaddmenuitem
                            m_cbx.Items.Clear()
                            m_cbx.Items.Add("(LOCALE: solo per questo pc)")

                        ' Lists AcuHost unless it is LOCALHOST, then the first selected server
                        ' name, with this machine placed before it in the ATTIVE_by_server layout
                        ' when the two names differ. SelectedServersNames must hold at least one
                        ' name. Example: AcuHost SRV, ATTIVE_by_server, server SRV and machine PC1
                        ' give SRV, PC1, SRV.
                        Case Enums.e__UIWizardMode.shortcutToChangeSigla
                            If gv_GlobalData.Ini.GISacuini.AcuHost <> "LOCALHOST" Then
                                m_cbx.Items.Add(gv_GlobalData.Ini.GISacuini.AcuHost)
                            End If

                            If gv_GlobalData.ActiveGIS.GisLayout = Enums.e__GisLayout.ATTIVE_by_server Then
                                If gv_GlobalData.ActiveGIS.SelectedServersNames(0) <> Environment.MachineName Then
                                    m_cbx.Items.Add(Environment.MachineName)
                                    m_cbx.Items.Add(gv_GlobalData.ActiveGIS.SelectedServersNames(0))
                                Else
                                    m_cbx.Items.Add(gv_GlobalData.ActiveGIS.SelectedServersNames(0))
                                End If
                            Else
                                m_cbx.Items.Add(gv_GlobalData.ActiveGIS.SelectedServersNames(0))
                            End If


                        ' In local mode the local entry comes first, so index 0 picks it. In
                        ' network mode it is appended last, after either the forced name or the
                        ' host and server names, so index 0 picks a network name. Example: network
                        ' mode with p_NameToForce PCK gives PCK, then the local entry.
                        Case Enums.e__UIWizardMode.MultInstallerFirst
                            m_cbx.Items.Clear()
                            Logging.Writelog("(case MultInstallerFirst) UseLocalInstaller: " & gv_GlobalData.Modes.UseLocalInstaller.ToString)
                            If gv_GlobalData.Modes.UseLocalInstaller = True Then
                                m_cbx.Items.Add("(LOCALE: solo per questo pc)")
                                If gv_GlobalData.ActiveGIS.SelectedServersNames(0) <> Environment.MachineName Then
                                    m_cbx.Items.Add(Environment.MachineName)
                                    m_cbx.Items.Add(gv_GlobalData.ActiveGIS.SelectedServersNames(0))
                                Else
                                    m_cbx.Items.Add(gv_GlobalData.ActiveGIS.SelectedServersNames(0))
                                End If
                            Else
                                If p_NameToForce = String.Empty Then
                                    If gv_GlobalData.Ini.GISacuini.AcuHost <> "LOCALHOST" Then
                                        m_cbx.Items.Add(gv_GlobalData.Ini.GISacuini.AcuHost)
                                    End If
                                    If gv_GlobalData.ActiveGIS.SelectedServersNames(0) <> Environment.MachineName Then
                                        m_cbx.Items.Add(Environment.MachineName)
                                        m_cbx.Items.Add(gv_GlobalData.ActiveGIS.SelectedServersNames(0))
                                    Else
                                        m_cbx.Items.Add(gv_GlobalData.ActiveGIS.SelectedServersNames(0))
                                    End If
                                Else
                                    'ulteriore forza da pack
                                    m_cbx.Items.Add(p_NameToForce)
                                End If

                                m_cbx.Items.Add("(LOCALE: solo per questo pc)")
                            End If

                        ' Same layout as MultInstallerFirst, except that p_NameToForce is ignored
                        ' and local mode lists only the local entry.
                        Case Enums.e__UIWizardMode.MultInstallerNext
                            Logging.Writelog("(case MultInstallerNext) UseLocalInstaller: " & gv_GlobalData.Modes.UseLocalInstaller.ToString)
                            m_cbx.Items.Clear()
                            If gv_GlobalData.Modes.UseLocalInstaller = True Then
                                m_cbx.Items.Add("(LOCALE: solo per questo pc)")
                            Else
                                If gv_GlobalData.Ini.GISacuini.AcuHost <> "LOCALHOST" Then
                                    m_cbx.Items.Add(gv_GlobalData.Ini.GISacuini.AcuHost)
                                End If
                                If gv_GlobalData.ActiveGIS.SelectedServersNames(0) <> Environment.MachineName Then
                                    m_cbx.Items.Add(Environment.MachineName)
                                    m_cbx.Items.Add(gv_GlobalData.ActiveGIS.SelectedServersNames(0))
                                Else
                                    m_cbx.Items.Add(gv_GlobalData.ActiveGIS.SelectedServersNames(0))
                                End If
                                m_cbx.Items.Add("(LOCALE: solo per questo pc)")
                            End If

                        ' Network mode lists AcuHost first when it is set. AlwaysInstaller and
                        ' SingleInstallerOnServer then add this machine ahead of the history;
                        ' other installer types add the history and add this machine only when the
                        ' history is empty. Local mode puts the local entry first, then history,
                        ' then this machine.
                        Case Else
                            Logging.Writelog("(case else) UseLocalInstaller: " & gv_GlobalData.Modes.UseLocalInstaller.ToString)
                            Select Case gv_GlobalData.Modes.UseLocalInstaller
                                Case False
                                    If gv_GlobalData.Ini.GISacuini.AcuHost <> "LOCALHOST" Then
                                        m_cbx.Items.Add(gv_GlobalData.Ini.GISacuini.AcuHost)
                                    End If

                                    Select Case gv_GlobalData.Modes.GistallerType
                                        Case Enums.e__GistallerType.AlwaysInstaller,
                                             Enums.e__GistallerType.SingleInstallerOnServer
                                            gv_frmSelector.cbx_Computer.Items.Add(Environment.MachineName)
                                            LoadServerNamesHistory()

                                            If gv_GlobalData.ActiveGIS.TerminalServiceType = Enums.e__TerminalServices.None Then
                                                m_cbx.Items.Add("(LOCALE: solo per questo pc)")
                                            End If

                                        Case Else

                                            LoadServerNamesHistory()
                                            ' A count of 0 means LoadServerNamesHistory added
                                            ' nothing, so this machine becomes the only named
                                            ' choice.
                                            If gv_GlobalData.UIforms.ServerNameHistoryCount = 0 Then
                                                gv_frmSelector.cbx_Computer.Items.Add(Environment.MachineName)
                                            End If

                                            If gv_GlobalData.ActiveGIS.TerminalServiceType = Enums.e__TerminalServices.None Then
                                                m_cbx.Items.Add("(LOCALE: solo per questo pc)")
                                            End If
                                    End Select

                                Case True
                                    m_cbx.Items.Add("(LOCALE: solo per questo pc)")
                                    LoadServerNamesHistory()
                                    gv_frmSelector.cbx_Computer.Items.Add(Environment.MachineName)
                            End Select
                    End Select
            End Select

            ' set e fix common
            m_cbx = Nothing
            Logging.Writelog("gv_frmSelector.cbx_Computer.Items.Count: " & gv_frmSelector.cbx_Computer.Items.Count.ToString)
            ' Fallback for an empty list: AcuHost unless it is LOCALHOST, then this machine. For
            ' example, AcuHost SRV on PC1 gives SRV, PC1, and index 0 selects SRV.
            If gv_frmSelector.cbx_Computer.Items.Count = 0 Then
                If gv_GlobalData.Ini.GISacuini.AcuHost <> "LOCALHOST" Then
                    gv_frmSelector.cbx_Computer.Items.Add(gv_GlobalData.Ini.GISacuini.AcuHost)
                End If
                gv_frmSelector.cbx_Computer.Items.Add(Environment.MachineName)
            End If

            ' After the fallback the list is never empty, so selecting index 0 cannot fail. A
            ' row already chosen above (the forced local one) stays.
            If gv_frmSelector.cbx_Computer.SelectedIndex < 0 Then gv_frmSelector.cbx_Computer.SelectedIndex = 0
            Logging.Writelog(Boolean.TrueString)

            PopLog()
            Return True

        Catch ex As Exception
            AbEnd(gv_GlobalData, eAbendStatus.ProgramError, Nothing, GetTraceInfos(ex), ex.Message, Nothing)
        End Try
    End Function
#End Region



    ''' <summary>
    ''' Appends the stored server names to the selector combo in history order without clearing it
    ''' first, so each caller decides what goes before and after them. A count of 0 adds nothing,
    ''' and ServerNameHistory must hold at least ServerNameHistoryCount entries.
    ''' </summary>
    Private Function LoadServerNamesHistory() As Boolean
        Try
            PushLog()
            Logging.Writelog("LoadServerNamesHistory")
            Logging.Writelog("ServerHistoryCount: " & gv_GlobalData.UIforms.ServerNameHistoryCount.ToString)

            Dim server_combo As ComboBox
            Dim i As Integer
            server_combo = gv_frmSelector.cbx_Computer
            ' The count, not the array length, limits the loop: a count of 3 reads entries 0, 1
            ' and 2 even if the array is longer.
            For i = 0 To gv_GlobalData.UIforms.ServerNameHistoryCount - 1
                Logging.Writelog("servername: " & gv_GlobalData.UIforms.ServerNameHistory(i))
                server_combo.Items.Add(gv_GlobalData.UIforms.ServerNameHistory(i))
            Next
            server_combo = Nothing

            Logging.Writelog(Boolean.TrueString)
            PopLog()
            Return True
        Catch ex As Exception
            AbEnd(gv_GlobalData, eAbendStatus.ProgramError, Nothing, GetTraceInfos(ex), ex.Message, Nothing)
        End Try
    End Function


    ''' <summary>
    ''' Writes the selector's status-bar text according to GistallerType. Under AlwaysInstaller,
    ''' GiDesk shows the installed client version of the sigla to install and GiServer shows the
    ''' version from GetServerVersion. SingleInstallerOnServer shows the application root path, and
    ''' the two client-local types show the sigla name, the version passed in and the install path.
    ''' </summary>
    Public Function ShowStatusBar(Optional ByVal p_vinstallata As s__Version = Nothing) As Boolean
        Try
            PushLog()
            Logging.Writelog("ShowStatusBar")

            If IsNothing(p_vinstallata) Then
                gv_frmSelector.sbp_info.Text = String.Empty
                gv_frmSelector.stb_Infos.Refresh()
                PopLog()
                Return True
            End If

            '-----------------------------------------------------------------------------
            'calcolo info
            Dim t_versioneclient1 As String = "?.?.?.?"
            Dim t_versioneclient2 As String = "?.?.?.?"

            '-----------------------------------------------------------------------------
            Logging.Writelog("gv_GlobalData.Modes.GistallerType: " & gv_GlobalData.Modes.GistallerType.ToString)
            Select Case gv_GlobalData.Modes.GistallerType
                Case GisTypeLib.Enums.e__GistallerType.AlwaysInstaller
                    Select Case gv_GlobalData.Product.GistallerProduct 'nome passato in GistallerProduct
                        Case GisTypeLib.Enums.e__GistallerProduct.GiDesk 'sigla da gistdesk
                            ' The client version comes from the Installazioni entry keyed by the
                            ' sigla name; when there is no such entry, the text says Non
                            ' Installato instead.
                            If gv_GlobalData.ActiveGIS.Installazioni.ContainsKey(gv_GlobalData.ActiveGIS.InfoSiglaToInstall.Nome) Then
                                Dim GiDeskInst As GisTypeLib.Structures.s__Installation_SiglaIni

                                GiDeskInst = CType(gv_GlobalData.ActiveGIS.Installazioni(gv_GlobalData.ActiveGIS.InfoSiglaToInstall.Nome), GisTypeLib.Structures.s__Installation_SiglaIni)
                                t_versioneclient2 = CFX_Ver2String(GiDeskInst.GiDesk.Version)
                            Else
                                t_versioneclient2 = " Non Installato !!"
                            End If

                            gv_frmSelector.sbp_info.Text = "Selezionata: " & gv_GlobalData.ActiveGIS.InfoSiglaToInstall.Nome & "  -  Versione del client: " & t_versioneclient2

                        Case GisTypeLib.Enums.e__GistallerProduct.GiServer
                            ' t_versioneclient1 is handed to GetServerVersion; if the call leaves
                            ' it unchanged, the bar shows the ?.?.?.? placeholder.
                            GistServer.ServerInstaller.GetServerVersion(gv_GlobalData, t_versioneclient1)
                            gv_frmSelector.sbp_info.Text = "Versione attuale: " & t_versioneclient1

                        Case Else
                            ' Under AlwaysInstaller only GiDesk and GiServer have a status text;
                            ' any other product ends through AbEnd with an internal-error message.
                            AbEnd(gv_GlobalData, 2147483615, Nothing, Nothing, Nothing, "[>>> Gistaller Internal Error <<<] #2#")
                    End Select

                Case GisTypeLib.Enums.e__GistallerType.SingleInstallerOnServer
                    gv_frmSelector.sbp_info.Text = "Directory di installazione: " & gv_GlobalData.Ini.gisrootini.GisAppliRootPath

                Case GisTypeLib.Enums.e__GistallerType.SingleInstallerOnClientLocal
                    ' The two client-local types show the version supplied by the caller, not one
                    ' looked up here. Any GistallerType without a case below leaves the text as it
                    ' was.
                    gv_frmSelector.sbp_info.Text = "Selezionata: " & gv_GlobalData.ActiveGIS.InfoSiglaToInstall.Nome &
                                                   "  -  Versione: " & CFX_Ver2String(p_vinstallata) &
                                                   "  -  Installata in: " & gv_GlobalData.ActiveGIS.InfoSiglaToInstall.RootPath

                Case GisTypeLib.Enums.e__GistallerType.SingleInstallerOnClientBTechLocal
                    gv_frmSelector.sbp_info.Text = "Selezionata: " & gv_GlobalData.ActiveGIS.InfoSiglaToInstall.Nome &
                                                   "  -  Versione: " & CFX_Ver2String(p_vinstallata) &
                                                   "  -  Installata in: " & gv_GlobalData.ActiveGIS.InfoSiglaToInstall.RootPath

            End Select

            gv_frmSelector.stb_Infos.Refresh()
            Logging.Writelog(Boolean.TrueString)
            PopLog()
            Return True

        Catch ex As Exception
            AbEnd(gv_GlobalData, eAbendStatus.ProgramError, Nothing, GetTraceInfos(ex), ex.Message, Nothing)
        End Try
    End Function


    ''' <summary>
    ''' Visualizza delle opzioni booleane (dimensionamento e promptbpr)
    ''' visualizza/manipola varibili da in gui forms
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function Opzioni() As Boolean
        ' Copies four UI option values from gv_GlobalData into a new frm_Options, shows it
        ' modally, then closes and disposes it. Nothing is read back from the form here after the
        ' dialog returns, and m_frmOptions is replaced by a fresh form on each call.
        Try
            PushLog()
            Logging.Writelog("Opzioni")

            m_frmOptions = New frm_Options
            With m_frmOptions
                ' TopMost keeps the dialog above the selector; ShowDialog blocks until the user
                ' closes it, so Close and Dispose run only afterwards.
                .TopMost = True
                .EnableWizard = gv_GlobalData.UIforms.UIoptions.EnableWizard
                .ForceShowNew = gv_GlobalData.UIforms.UIoptions.ForceShowNew
                .EnableSigSelection = gv_GlobalData.UIforms.UIoptions.EnableSigSelection
                .UserSettings = gv_GlobalData.UIforms.UIoptions.UserSettings

                .Activate()
                .ShowDialog()
                .Close()
                .Dispose() ' Disposed here: under Mono a dialog left to the finalizer ends the process.
            End With

            Logging.Writelog(Boolean.TrueString)
            PopLog()
            Return True

        Catch ex As Exception
            AbEnd(gv_GlobalData, eAbendStatus.ProgramError, Nothing, GetTraceInfos(ex), ex.Message, Nothing)
        End Try
    End Function


#End Region

End Module

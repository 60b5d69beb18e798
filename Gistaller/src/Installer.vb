' Drives one installer run from user confirmation to the final settings update. ExecuteInstaller
' calls UserAccepted, the post-selection initialization, ControlloStopProcessi, three storage
' updates, GoInstall and one last storage update, and stops at the first step that returns False.
' GoInstall runs GoInstall_OneSig once for each selected sig, or a single time. GoInstall_OneSig
' installs the product packs in key order through the server, client and application installers.
' State is shared through gv_GlobalData, whose sig and active pack are written just before the
' calls that use them.
Imports GisTypeLib.Enums
Imports GisTypeLib.Structures

Imports GisHelperFx
Imports GistCore
Imports GistCore.Logging
Imports GistCore.Terminate

Module Installer
    ''' <summary>
    ''' Returns True only when every step succeeds. The first failure logs False, pops the log level
    ''' and returns False, so the later steps do not run, including the post-install MultiIni
    ''' update. A declined confirmation goes to AbEnd instead of returning.
    ''' </summary>
    Public Function ExecuteInstaller() As Boolean

        Try

            PushLog()
            WriteLog("Gistaller: ExecuteInstaller")
            ' Application.DoEvents between the steps processes pending window messages, so the UI
            ' can repaint during the long sequence.
            Application.DoEvents()

            '>>> CONFERMA
            If Not UserAccepted() Then
                WriteLog(Boolean.TrueString)
                AbEnd(gv_GlobalData, eAbendStatus.ProgramError, Nothing, Nothing, "Installazione interrotta dall'Utente.", Nothing)
            End If
            Application.DoEvents()
            '>>> INITIALIZE GISTALLER
            If Not Initialize.InitGistallerPostSelect() Then
                WriteLog(Boolean.FalseString)
                Logging.PopLog()
                Return False
            End If
            Application.DoEvents()
            '>>> CONTROLLO PROCESSI CVM ATHIN
            If Not ControlloStopProcessi(gv_GlobalData) Then
                WriteLog(Boolean.FalseString)
                PopLog()
                Return False
            End If
            Application.DoEvents()
            '>>> UPDATE GISTSYS
            If Not GistCore.Storage.Update_GISTALLERSYS_MUI(gv_GlobalData) Then
                WriteLog(Boolean.FalseString)
                PopLog()
                Return False
            End If
            Application.DoEvents()
            '>>> UPDATE MULTILIST
            If Not GistCore.Storage.Update_GistSettingsMultiList(gv_GlobalData) Then
                WriteLog(Boolean.FalseString)
                PopLog()
                Return False
            End If
            Application.DoEvents()
            '>>> UPDATE SERVERNAME_HISTORY
            If Not GistCore.Storage.Update_ServerNamesHistory(gv_GlobalData) Then
                WriteLog(Boolean.FalseString)
                PopLog()
                Return False
            End If
            Application.DoEvents()
            '>>> INSTALL
            If Not GoInstall() Then
                WriteLog(Boolean.FalseString)
                PopLog()
                Return False
            End If
            Application.DoEvents()
            '>>> UPDATE MULTI_INI
            If Not GistCore.Storage.Update_GistSettingsMultiIni(gv_GlobalData) Then
                WriteLog(Boolean.FalseString)
                PopLog()
                Return False
            End If
            Application.DoEvents()

            WriteLog(Boolean.TrueString)
            PopLog()
            Return True

        Catch ex As System.Exception
            ' Any exception from these steps lands here. If AbEnd returns, the function ends
            ' without a Return and yields the Boolean default, False.
            AbEnd(gv_GlobalData, eAbendStatus.ProgramError, Nothing, GetTraceInfos(ex), ex.Message, Nothing)
        End Try

    End Function

#Region "Controllo processi"

    ''' <summary>
    ''' Runs the running-program checks for each manually selected GistServer pack. With two
    ''' selected GistServer packs, both checks and their prompts can appear twice. Selected packs of
    ''' the other three known modules need no check, and a selected pack with any other module goes
    ''' to AbEnd. Unselected packs are not inspected here at all.
    ''' </summary>
    Private Function ControlloStopProcessi(p_GlobalData As GistCore.GlobalData) As Boolean

        Try

            PushLog()
            WriteLog("ControlloStopProcessi")
            '>>> ATHIN

            Dim frmWait As frm_Starting

            ' The wait form stays visible during the whole loop. It is closed on the success path
            ' and on each failed-check return.
            frmWait = New frm_Starting
            frmWait.lbl_Infos.Text = "Controllo processi..."
            frmWait.Show()
            frmWait.Activate()
            frmWait.Refresh()

            Dim iPack As DictionaryEntry
            Dim productpack As s__ProductPacking
            Dim m_global_services As GistCore.OServices
            m_global_services = New GistCore.OServices

            ' Each entry's Value must be an s__ProductPacking. Otherwise the CType below throws
            ' and the Catch calls AbEnd.
            For Each iPack In gv_GlobalData.Product.ProductPacks

                Application.DoEvents()

                productpack = CType(iPack.Value, s__ProductPacking)

                If productpack.IsSelectedManual Then

                    Select Case productpack.DllModule

                        Case "GistServer"

                            ' The Athin check runs first. If the user aborts it, the CVM check is
                            ' never reached.
                            If Not ControllaProcessi_Athin(m_global_services) Then
                                frmWait.Close()
                                WriteLog(Boolean.FalseString)
                                PopLog()
                                Return False
                            End If

                            If Not ControllaProcessi_CVM(m_global_services) Then
                                frmWait.Close()
                                WriteLog(Boolean.FalseString)
                                PopLog()
                                Return False
                            End If

                        Case "GistClientW"
                        Case "GistAppli"
                        Case "GisFileSer"
                        Case Else
                            AbEnd(p_GlobalData, eAbendStatus.ProgramError, Nothing, Nothing, Nothing, "Modulo di installazione sconosciuto: " & productpack.DllModule)
                    End Select
                End If

            Next
            m_global_services = Nothing
            frmWait.Close()
            Application.DoEvents()

            WriteLog(Boolean.TrueString)
            PopLog()
            Return True

        Catch ex As System.Exception
            AbEnd(p_GlobalData, eAbendStatus.ProgramError, Nothing, GetTraceInfos(ex), ex.Message, Nothing)
        End Try

    End Function

    ''' <summary>
    ''' Counts running "acuthin" instances through OServices and loops until none remain or the user
    ''' picks Ignore. Abort returns False. Retry, or any other result, counts again. For example, if
    ''' three are running and the user closes two and retries, the prompt appears again with 1.
    ''' </summary>
    Private Function ControllaProcessi_Athin(p_service As GistCore.OServices) As Boolean

        Try

            PushLog()
            WriteLog("ControllaProcessi_Athin")

            Dim m_count As Integer
            Dim m_msg_answer As MsgBoxResult

            While (True)
                m_count = p_service.GetActiveInstanceCount(gv_GlobalData, "acuthin")
                If m_count > 0 Then
                    ' DefaultButton3 makes Ignore the default, since it is the third button of
                    ' AbortRetryIgnore. Pressing Enter therefore continues the installation with
                    ' the instances still running.
                    m_msg_answer = MsgBox("Ci sono " & m_count.ToString & " AcuThinClient attivi, si consiglia di chiuderli prima di continuare l'installazione", MsgBoxStyle.Exclamation Or MsgBoxStyle.AbortRetryIgnore Or MsgBoxStyle.DefaultButton3)
                    Select Case m_msg_answer
                        Case MsgBoxResult.Abort
                            WriteLog(Boolean.FalseString)
                            PopLog()
                            Return False
                        Case MsgBoxResult.Retry
                            'Nulla
                        Case MsgBoxResult.Ignore
                            ' Exit While leads to the True return, so Ignore counts as success for
                            ' ControlloStopProcessi.
                            Exit While
                        Case Else
                            'Nulla
                    End Select
                Else
                    'Nessuna Athin attiva
                    Exit While
                End If

            End While

            WriteLog(Boolean.TrueString)
            PopLog()
            Return True

        Catch ex As Exception
            AbEnd(gv_GlobalData, eAbendStatus.ProgramError, Nothing, GetTraceInfos(ex), ex.Message, Nothing)
        End Try

    End Function

    ''' <summary>
    ''' Uses the same Abort, Retry and Ignore loop as ControllaProcessi_Athin, but counts "wrun32"
    ''' instances.
    ''' </summary>
    Private Function ControllaProcessi_CVM(p_service As GistCore.OServices) As Boolean

        Try

            PushLog()
            WriteLog("ControllaProcessi_CVM")

            Dim m_count As Integer
            Dim m_msg_answer As MsgBoxResult

            While (True)
                m_count = p_service.GetActiveInstanceCount(gv_GlobalData, "wrun32")
                If m_count > 0 Then
                    m_msg_answer = MsgBox("Ci sono " & m_count.ToString & " AcuRuntime attive, si consiglia di chiuderle prima di continuare l'installazione", MsgBoxStyle.Exclamation Or MsgBoxStyle.AbortRetryIgnore Or MsgBoxStyle.DefaultButton3)
                    Select Case m_msg_answer
                        Case MsgBoxResult.Abort
                            WriteLog(Boolean.FalseString)
                            PopLog()
                            Return False
                        Case MsgBoxResult.Retry
                            'Nulla
                        Case MsgBoxResult.Ignore
                            Exit While
                        Case Else
                            'Nulla
                    End Select
                Else
                    'Nessuna AcuRuntime attiva
                    Exit While
                End If

            End While

            WriteLog(Boolean.TrueString)
            PopLog()
            Return True

        Catch ex As Exception
            AbEnd(gv_GlobalData, eAbendStatus.ProgramError, Nothing, GetTraceInfos(ex), ex.Message, Nothing)
        End Try

    End Function

#End Region

#Region "ExecuteGoInstall"

    ''' <summary>
    ''' With EnableSigSelection on, each entry of SelectedSigs is written to InfoSiglaToInstall.Nome
    ''' and passed to FormHelper.LoopSelectSigla, then installed by a full GoInstall_OneSig pass.
    ''' Otherwise a single pass runs for whatever sig gv_GlobalData already holds. The first failing
    ''' sig stops the loop, and later sigs are not installed. An empty SelectedSigs installs nothing
    ''' and still returns True.
    ''' </summary>
    Private Function GoInstall() As Boolean

        Try

            PushLog()
            WriteLog("GoInstall")
            WriteLog("UIoptions.EnableSigSelection: " & gv_GlobalData.UIforms.UIoptions.EnableSigSelection.ToString)
            Dim t_sig As String
            Select Case gv_GlobalData.UIforms.UIoptions.EnableSigSelection

                Case True
                    '>>> Se abilitata la selezione multipla della sigla da installare
                    '>>> Creo  ini individuali per tutte le sigle selezionate nell'elenco
                    WriteLog("Looping trough selected sigs...")

                    Dim iSig As DictionaryEntry

                    ' Each iteration reruns the whole ordered pack scan. With two selected sigs,
                    ' every selected pack is installed twice, once per sig.
                    For Each iSig In gv_GlobalData.UIforms.UIoptions.SelectedSigs

                        t_sig = iSig.Value.ToString
                        ' Nome is set before LoopSelectSigla and GoInstall_OneSig, so both find
                        ' the current sig in gv_GlobalData. It is not restored after the loop,
                        ' which leaves the last sig in place.
                        gv_GlobalData.ActiveGIS.InfoSiglaToInstall.Nome = t_sig
                        WriteLog("t_sig: " & t_sig)

                        If Not FormHelper.LoopSelectSigla(t_sig) Then
                            WriteLog(Boolean.FalseString)
                            PopLog()
                            Return False
                        End If

                        If Not GoInstall_OneSig() Then
                            WriteLog(Boolean.FalseString)
                            PopLog()
                            Return False
                        End If

                    Next

                ' This branch handles False. No sig is assigned here, so InfoSiglaToInstall.Nome
                ' must already hold the sig to install.
                Case Else
                    '>>> Se disabilitata la selezione multipla della sigla da installare
                    '>>> Creo solo 1 ini ("HA" o "LM" o "GC")
                    If Not GoInstall_OneSig() Then
                        WriteLog(Boolean.FalseString)
                        PopLog()
                        Return False
                    End If

            End Select

            WriteLog(Boolean.TrueString)
            PopLog()
            Return True

        Catch ex As System.Exception
            AbEnd(gv_GlobalData, eAbendStatus.ProgramError, Nothing, GetTraceInfos(ex), ex.Message, Nothing)
        End Try

    End Function


    ''' <summary>
    ''' Sorts all packs into a SortedList, then installs them in key order. Each pack is written to
    ''' PackProdottoAttivo just before its installer runs. GistServer and GistAppli packs run only
    ''' if selected manually. GistClientW is bracketed by stopping and restarting the client, and
    ''' GistAppli first checks user locks. Any False result returns at once and skips the remaining
    ''' packs.
    ''' </summary>
    Private Function GoInstall_OneSig() As Boolean

        Try

            PushLog()
            WriteLog("GoInstall_OneSig")
            WriteLog("Sigla....: " & gv_GlobalData.ActiveGIS.InfoSiglaToInstall.Nome)
            WriteLog("Server...: " & gv_GlobalData.UIforms.NomeIpServer)

            '>>> Reindexing in an ordered sortlist
            Dim orderedsortlist As SortedList
            ' 64 is only the starting capacity; the list grows if there are more packs.
            orderedsortlist = New SortedList(64)
            WriteLog("Reorder packs by Version")

            Dim iPack As DictionaryEntry
            Dim productpack As s__ProductPacking
            Dim mProductKey As String
            ' Counts the manually selected GistAppli packs. It is passed to RunAppliInstaller as the
            ' total.
            Dim SelectedCounter As Integer = 0

            ' Every pack is added, selected or not. Below, GistClientW packs are installed without
            ' checking IsSelectedManual only in a GisLive update, which selects nothing.
            For Each iPack In gv_GlobalData.Product.ProductPacks
                productpack = CType(iPack.Value, s__ProductPacking)
                ' The key is the padded V_product, a dot, then the original dictionary key. Packs
                ' therefore sort by version text first and by key on ties, compared as strings.
                ' Appending the original key keeps entries unique when two packs share a version,
                ' since SortedList.Add throws on a duplicate key.
                mProductKey = CommonFX.CFX_String2PaddedString(productpack.V_product) & "." & iPack.Key.ToString
                orderedsortlist.Add(mProductKey, productpack)
                If productpack.IsSelectedManual AndAlso productpack.DllModule = "GistAppli" Then
                    SelectedCounter += 1
                End If
            Next

            '>>> Ordered cicle

            Dim iPack2 As DictionaryEntry
            Dim productpack2 As s__ProductPacking

            Dim inst_seq As Integer = 0

            WriteLog("Scan pack collection...")
            ' Enumeration follows ascending key order. A pack with a lower version key installs
            ' before one with a higher key, whatever its module.
            For Each iPack2 In orderedsortlist

                Application.DoEvents()

                WriteLog("Installing nextpack")

                productpack2 = CType(iPack2.Value, s__ProductPacking)

                WriteLog("iPack.Key...............:" & iPack2.Key.ToString)
                WriteLog("productpack.PackDesc....:" & productpack2.PackDesc)
                WriteLog("productpack.GiornoPack_s:" & productpack2.GiornoPack_s)
                WriteLog("productpack.DllModule...:" & productpack2.DllModule)

                ' Only GistServer, GistClientW, GistAppli and GisFileSer (which has nothing to run
                ' here) are accepted. Any other module goes to AbEnd.
                Select Case productpack2.DllModule

                    Case "GistServer"

                        If productpack2.IsSelectedManual Then
                            gv_GlobalData.Product.PackProdottoAttivo = productpack2

                            ' The splash refresh timer is switched off while the server installer
                            ' runs. It is switched back on after both the success and the failure
                            ' outcome.
                            gv_SplashScreen.tmr_Refresh.Enabled = False

                            '===========================================================================================
                            '============= C L I E N T S   I N S T A L L   H I S T O R I C A L   S T U F F  =============
                            If Not GistServer.ServerInstaller.RunInstall(gv_GlobalData) Then
                                WriteLog(Boolean.FalseString)
                                PopLog()
                                gv_SplashScreen.tmr_Refresh.Enabled = True
                                Return False
                            End If
                            '===========================================================================================

                            gv_SplashScreen.tmr_Refresh.Enabled = True

                        Else
                            WriteLog("skip, non selezionato")
                        End If



                    Case "GistClientW"
                        ' Continue For skips the stop, install and restart steps for this pack
                        ' only; the loop goes on with the next key.
                        If Not productpack2.IsSelectedManual AndAlso Not gv_GlobalData.GistSettings.GisLive.IsOn Then
                            WriteLog("non selezionato, skip")
                            Continue For
                        End If
                        '>>> Arresto processi stand alone in esecuzione 
                        If Not GistClient.RWORLDHelper.StopGNClient(gv_GlobalData) Then
                            WriteLog(Boolean.FalseString)
                            PopLog()
                            Return False
                        End If

                        gv_GlobalData.Product.PackProdottoAttivo = productpack2

                        If Not GistClient.ClientInstaller.RunInstall(gv_GlobalData) Then
                            WriteLog(Boolean.FalseString)
                            PopLog()
                            Return False
                        End If

                        If Not GistClient.RWORLDHelper.RestartGNClient(gv_GlobalData) Then
                            WriteLog(Boolean.FalseString)
                            PopLog()
                            Return False
                        End If

                    Case "GistAppli"
                        If Not productpack2.IsSelectedManual Then
                            WriteLog("non selezionato, skip")
                            Continue For
                        End If

                        Application.DoEvents()

                        gv_GlobalData.Product.PackProdottoAttivo = productpack2
                        '>>> Se il pack è quello delle apllicazioni e devo installarlo / aggiornarlo ...
                        '>>> ... controllo che nessuno stia lavorando su dati a cui potrei accedere durante l'installazione
                        If Not CheckUserActivity() Then
                            WriteLog(Boolean.FalseString)
                            PopLog()
                            Return False
                        End If

                        Application.DoEvents()


                        ' Incremented only for GistAppli packs that are actually installed, so the
                        ' first call receives 1. With 3 selected packs (1 server, 2 appli), the
                        ' calls get 1 of 2 and 2 of 2.
                        inst_seq += 1

                        ' SelectedCounter counts every selected GistAppli pack in the whole list,
                        ' so each call gets the same total. inst_seq reaches that total on the
                        ' last selected application pack.
                        If Not GistApplicativo.AppliInstaller.RunAppliInstaller(gv_GlobalData, inst_seq, SelectedCounter) Then
                            WriteLog(Boolean.FalseString)
                            PopLog()
                            Return False
                        End If

                        Application.DoEvents()

                    Case "GisFileSer"
                    ' Unlike ControlloStopProcessi, this check also covers unselected packs,
                    ' because every pack was added to the sorted list. An unknown module is
                    ' reported with its DllModule text.
                    Case Else
                        AbEnd(gv_GlobalData, eAbendStatus.ProgramError, Nothing, Nothing, Nothing, "Modulo di installazione sconosciuto: " & productpack2.DllModule)
                End Select
            Next

            WriteLog(Boolean.TrueString)
            PopLog()
            Return True

        Catch ex As System.Exception
            AbEnd(gv_GlobalData, eAbendStatus.ProgramError, Nothing, GetTraceInfos(ex), ex.Message, Nothing)
        End Try

    End Function

    ''' <summary>
    ''' Shows a wait form while RemoteExecute.GistUserLocks_GetSet runs. A False result closes the
    ''' form and calls AbEnd with no message. Every path that reaches the end returns True, so
    ''' failures are handled by AbEnd rather than by a False result.
    ''' </summary>
    Private Function CheckUserActivity() As Boolean

        Try

            PushLog()

            WriteLog("Controllo utenti...")

            Dim frmWait As frm_Starting
            frmWait = New frm_Starting
            frmWait.lbl_Infos.Text = "Controllo utenti..."
            frmWait.Show()
            frmWait.Activate()
            frmWait.Refresh()
            If Not GistCore.RemoteExecute.GistUserLocks_GetSet(gv_GlobalData) Then
                frmWait.Close()
                GistCore.Terminate.AbEnd(gv_GlobalData, eAbendStatus.ProgramError, Nothing, Nothing, Nothing, Nothing)
            End If
            frmWait.Close()
            WriteLog(Boolean.TrueString)
            PopLog()
            Return True

        Catch ex As System.Exception
            AbEnd(gv_GlobalData, eAbendStatus.ProgramError, Nothing, GetTraceInfos(ex), ex.Message, Nothing)
        End Try

    End Function

#End Region

#Region "Richiesta consenso lavoro"

    ''' <summary>
    ''' Decides whether the run may proceed, checking in order: GisLive on in Auto mode, then the
    ''' listed wizard modes, then a per-type answer. For local installs that use the local
    ''' installer, it also creates the local root folder.
    ''' </summary>
    Private Function UserAccepted() As Boolean

        Dim m_Answer As MsgBoxResult

        Try

            PushLog()

            WriteLog("Conferma")
            WriteLog("gv_GlobalData.GistSettings.GisLive.IsOn: " & gv_GlobalData.GistSettings.GisLive.IsOn.ToString)
            WriteLog("gv_GlobalData.GistSettings.GisLive.Modo: " & gv_GlobalData.GistSettings.GisLive.Modo.ToString)
            WriteLog("gv_GlobalData.Modes.UIWizardMode.........: " & gv_GlobalData.Modes.UIWizardMode.ToString)
            ' GisLive in Auto mode accepts without any prompt. It returns before the directory
            ' step below, so gisrootLocalpath is not created on this path.
            If gv_GlobalData.GistSettings.GisLive.IsOn Then
                If gv_GlobalData.GistSettings.GisLive.Modo = e__AutoManual.Auto Then
                    'auto run: yes
                    WriteLog(Boolean.TrueString)
                    PopLog()
                    Return True
                End If
            End If

            Select Case gv_GlobalData.Modes.UIWizardMode
                ' Case Is = with a list matches any of the four modes. These modes also return
                ' before the directory creation below.
                Case Is = e__UIWizardMode.NewInstall_Next_VPort, e__UIWizardMode.NewInstall_Next, e__UIWizardMode.NewInstall_Grant, e__UIWizardMode.Update_Inst
                    WriteLog(Boolean.TrueString)
                    PopLog()
                    Return True

                Case Else
                    'Procede
            End Select
            ' No is the starting answer, so a GistallerType not matched below leaves the run
            ' refused.
            m_Answer = MsgBoxResult.No

            ' A prompt appears only in two cases: GisStudio products on Local without the local
            ' installer, and GisStudio products on Remote. Both use OverRiskConfirm. Every other
            ' matched combination answers Yes without a prompt; for example, Patch gives Yes
            ' whether or not a new installation is selected.
            Select Case gv_GlobalData.Modes.GistallerType
                Case Is = e__GistallerType.Local
                    If Not gv_GlobalData.Modes.UseLocalInstaller Then
                        If gv_GlobalData.Product.GistallerProduct = e__GistallerProduct.GisStudio Then
                            '>>> PROD ING CONFIRM RISK ACCEPTANCE ...
                            m_Answer = ModProdAdvice.OverRiskConfirm()
                        Else
                            m_Answer = MsgBoxResult.Yes
                        End If
                    ElseIf gv_GlobalData.Modes.UseLocalInstaller Then
                        m_Answer = MsgBoxResult.Yes
                    End If
                Case Is = e__GistallerType.Remote
                    If gv_GlobalData.Product.GistallerProduct = e__GistallerProduct.GisStudio Then
                        m_Answer = OverRiskConfirm()
                    Else
                        m_Answer = MsgBoxResult.Yes
                    End If
                Case Is = e__GistallerType.Patch
                    If gv_GlobalData.UIforms.IsNewInstallationSelected Then
                        'Rischio accettato
                        m_Answer = MsgBoxResult.Yes
                    Else
                        m_Answer = MsgBoxResult.Yes
                    End If
                Case Is = e__GistallerType.MUI
                    m_Answer = MsgBoxResult.Yes
                Case Else
                    'BAD?!
            End Select


            ' Only an exact No refuses. Any other result returned by OverRiskConfirm counts as
            ' acceptance.
            If m_Answer = MsgBoxResult.No Then
                WriteLog(Boolean.FalseString)
                PopLog()
                Return False
            End If

            '>>> CREAZIONE DIRECTORIES LOCALI

            Select Case gv_GlobalData.Modes.GistallerType
                ' Only the Local type with UseLocalInstaller creates gisrootLocalpath. The Exists
                ' check skips creation when the folder is already there, and a creation error goes
                ' to the Catch and AbEnd.
                Case Is = e__GistallerType.Local
                    If gv_GlobalData.Modes.UseLocalInstaller Then
                        WriteLog("CreateDirectory locales: " & gv_GlobalData.Paths.gisrootLocalpath)
                        If Not System.IO.Directory.Exists(gv_GlobalData.Paths.gisrootLocalpath) Then
                            System.IO.Directory.CreateDirectory(gv_GlobalData.Paths.gisrootLocalpath)
                        End If
                    End If
                Case Is = e__GistallerType.Remote
                    'Nulla
                Case Is = e__GistallerType.Patch
                    'Nulla
                Case Is = e__GistallerType.MUI
                    'Nulla
                Case Else
                    'BAD?!
            End Select

            WriteLog(Boolean.TrueString)
            PopLog()
            Return True

        Catch ex As System.Exception
            AbEnd(gv_GlobalData, eAbendStatus.ProgramError, Nothing, GetTraceInfos(ex), ex.Message, Nothing)
        End Try

    End Function

#End Region

End Module

#Region " IMPORTS "

Imports GistCore
Imports GistCore.Logging

Imports GistClient
Imports GisHelperFx

#End Region

''' <summary>
''' Main selection window. Closing is always cancelled, so the form leaves the screen only through
''' Hide or through Terminate.AbEnd.
''' </summary>
Public Class frm_Selector

#Region " DECLARATIONS "

  '---------------- Project Scope Variables -------------------
  Public m_SelectedServer As String = String.Empty 'Server selected on combobox - return form value
  ''' <summary>
  ''' Set while FormHelper.ListViewPro_ItemCheck runs, so check changes it makes to other items do
  ''' not re-enter lvw_Products_ItemCheck.
  ''' </summary>
  Private m_ignore_LVIEWevents As Boolean = False
  ''' <summary>
  ''' Set while the TreeViewPro_Select helpers change node check states, because each change
  ''' raises BeforeCheck again.
  ''' </summary>
  Private m_ignore_TVcheck As Boolean = False
  ''' <summary>
  ''' A new instance is created on every network browse.
  ''' </summary>
  Private m_ServerListForm As frm_ServerList
  ''' <summary>
  ''' The last check change that lvw_Products_ItemCheck judged; its NewValue is what the item keeps.
  ''' </summary>
  Private m_LastItemCheck As ItemCheckEventArgs

#End Region

#Region " FORM EVENT PROCEDURES "

  ''' <summary>
  ''' Under Mono, ShowDialog disables every open form, this one too when it was shown before
  ''' (PreSettings shows it, the starters show it again as a dialog); it is enabled again here.
  ''' </summary>
  Private Sub frm_Selector_VisibleChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.VisibleChanged
    If Me.Visible AndAlso Me.Modal AndAlso Not Me.Enabled Then Me.Enabled = True
  End Sub

  ''' <summary>
  ''' Disattivazione chiusura con menu dell'UI
  ''' </summary>
  Public Sub frm_Selector_Closing(ByVal sender As System.Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
    '----------------------------------------------------------------
    '! [DES]   : Procedure event implementation.
    '
    '! [OUT]   : None.
    '! [RET]   : Cancel the Form Closing. The user can terminate the 
    '          execution by clicking on [Esci] button only.
    '----------------------------------------------------------------

    e.Cancel = True

  End Sub

#End Region

#Region " CONTROL EVENT PROCEDURES "
  ''' <summary>
  ''' SelectedIndexChanged del combobox di selezione del prodotto (GIS|NET)
  ''' </summary>
  ''' <param name="sender"></param>
  ''' <param name="e"></param>
  ''' <remarks></remarks>
  Public Sub cbx_Prodotto_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cbx_Prodotto.SelectedIndexChanged
    '----------------------------------------------------------------
    '! [DES]   : Procedure event implementation.
    '
    '! [OUT]   : None.
    '! [RET]   : None.
    '----------------------------------------------------------------

    Try
    ' Every exit path must call PopLog to match this PushLog. Keep the pair balanced when adding
    ' early exits.
    PushLog()
    Logging.WriteLog("cbx_Prodotto_SelectedIndexChanged")

    ' With no item selected, SelectedItem is Nothing, this line throws and the Catch ends the
    ' run through AbEnd.
    GV_GlobalData.Product.SelectedName = cbx_Prodotto.SelectedItem.ToString()
    ' An unknown product name is reported by name and ends with code 1 before the lookup and
    ' cast below.
    If Not GV_GlobalData.Product.ElencoProdotti.ContainsKey(GV_GlobalData.Product.SelectedName) Then
      MsgBox("Componente non presente nell'elenco prodotti: " & GV_GlobalData.Product.SelectedName, MsgBoxStyle.Exclamation)
      GistCore.Terminate.AbEnd(GV_GlobalData, eAbendStatus.ProgramError, Nothing, Nothing, Nothing, Nothing)
    End If
    Logging.WriteLog("cbx_Prodotto_SelectedIndexChanged #1")
    GV_GlobalData.Product.InfoProdottoAttivo = CType(GV_GlobalData.Product.ElencoProdotti(GV_GlobalData.Product.SelectedName), GisTypeLib.Structures.s__InfoProdotto)
    Logging.WriteLog("cbx_Prodotto_SelectedIndexChanged #2")

    ' The status bar shows the active product description and the installer sub-component.
    GV_frmSelector.sbp_info.Text = _
      "Prodotto: " & GV_GlobalData.Product.InfoProdottoAttivo.Desc & "  -  " & _
      "Componente: " & GV_GlobalData.Product.SubProdottoInstaller
    GV_frmSelector.stb_Infos.Refresh()
    PopLog()

    Catch ex As Exception
      GistCore.Terminate.AbEnd(GV_GlobalData, eAbendStatus.ProgramError, Nothing, GistCore.Terminate.GetTraceInfos(ex), ex.Message, Nothing)
    End Try

  End Sub

  ''' <summary>
  ''' Evento FIRE su cambi di SELEZIONE del combobox di selezione server
  ''' Viene catturato + volte questo evento ( _SelectedValueChanged + _SelectedIndexChanged )
  ''' </summary>
  ''' <param name="sender"></param>
  ''' <param name="e"></param>
  ''' <remarks></remarks>
  Public Sub cbx_Computer_SelectedValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cbx_Computer.SelectedValueChanged
    '----------------------------------------------------------------

    Try
      ' UpdateServerCombo runs with this flag set in but_Seleziona_Click, so repopulating the
      ' combo does not trigger a server switch. One user change fires both this event and
      ' SelectedIndexChanged, so Select_ServerToConnect can run twice per selection.
      If GV_GlobalData.UIforms.cbxServerProgramUpdateOn = True Then
        Exit Sub
      End If
      Logging.WriteLog("cbx_Computer_SelectedValueChanged")

    ' In DrivingWithSecStep mode the first preselected server is passed, and an empty
    ' SelectedServersNames throws into the Catch. Otherwise the literal "NoAutoServerName" is
    ' passed.
    If GV_GlobalData.Modes.UIWizardMode = GisTypeLib.Enums.E__UIWizardMode.DrivingWithSecStep Then
      Call FormHelper.Select_ServerToConnect(GV_GlobalData.ActiveGIS.SelectedServersNames(0))
    Else
      Call FormHelper.Select_ServerToConnect("NoAutoServerName")
    End If

    Catch ex As Exception
      GistCore.Terminate.AbEnd(GV_GlobalData, eAbendStatus.ProgramError, Nothing, GistCore.Terminate.GetTraceInfos(ex), ex.Message, Nothing)
    End Try
  End Sub

  ''' <summary>
  ''' Evento FIRE su CLICK di SELEZIONE del combobox di selezione server
  ''' Viene catturato + volte questo evento ( _SelectedValueChanged + _SelectedIndexChanged )
  ''' </summary>
  ''' <param name="sender"></param>
  ''' <param name="e"></param>
  ''' <remarks></remarks>
  Public Sub cbx_Computer_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cbx_Computer.SelectedIndexChanged
    '----------------------------------------------------------------

    Try
      ' Same guard and body as the SelectedValueChanged handler. Keep both handlers in step.
      If GV_GlobalData.UIforms.cbxServerProgramUpdateOn = True Then
        Exit Sub
      End If
      Logging.WriteLog("cbx_Computer_SelectedIndexChanged")

      If GV_GlobalData.Modes.UIWizardMode = GisTypeLib.Enums.E__UIWizardMode.DrivingWithSecStep Then
        Call FormHelper.Select_ServerToConnect(GV_GlobalData.ActiveGIS.SelectedServersNames(0))
      Else
        Call FormHelper.Select_ServerToConnect("NoAutoServerName")
      End If

    Catch ex As Exception
      GistCore.Terminate.AbEnd(GV_GlobalData, eAbendStatus.ProgramError, Nothing, GistCore.Terminate.GetTraceInfos(ex), ex.Message, Nothing)
    End Try
  End Sub

  ''' <summary>
  ''' Evento on CHECK in treeview delle sigle
  ''' </summary>
  ''' <param name="sender"></param>
  ''' <param name="e"></param>
  ''' <remarks>
  ''' cfr: TreeViewPro_SelectOne(ByVal tvw_Sigle As TreeNode, ByVal State As Boolean)
  ''' </remarks>
  Private Sub tvw_Sigle_BeforeCheck(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewCancelEventArgs) Handles tvw_Sigle.BeforeCheck
    '----------------------------------------------------------------

    Try
      ' Re-entry from the helpers' own check changes stops here. The flag is cleared only at the
      ' end of the Try.
      If m_ignore_TVcheck = True Then
        Exit Sub
      End If

      PushLog()
      Logging.WriteLog("tvw_Sigle_BeforeCheck")
      m_ignore_TVcheck = True

      With e.Node
        ' The root node is recognised by the Tag "$root". A node with no Tag throws here.
        If .Tag.ToString = "$root" Then
          ' In BeforeCheck, Checked still holds the old state. True means the node is being
          ' unchecked, so False is passed to the helper, and the reverse for False.
          Select Case .Checked
            Case True
              FormHelper.TreeViewPro_SelectAll(e.Node, False)

            Case False
              FormHelper.TreeViewPro_SelectAll(e.Node, True)
          End Select
        Else
          Select Case .Checked
            Case True
              FormHelper.TreeViewPro_SelectOne(e.Node, False)

            Case False
              FormHelper.TreeViewPro_SelectOne(e.Node, True)
          End Select
        End If
      End With

      m_ignore_TVcheck = False
      PopLog()

    Catch ex As Exception
      GistCore.Terminate.AbEnd(GV_GlobalData, eAbendStatus.ProgramError, Nothing, GistCore.Terminate.GetTraceInfos(ex), ex.Message, Nothing)
    End Try
  End Sub

  ''' <summary>
  ''' Evento on CLICK in treeview delle sigle
  ''' </summary>
  ''' <param name="sender"></param>
  ''' <param name="e"></param>
  ''' <remarks></remarks>
  Public Sub tvw_Sigle_AfterSelect(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles tvw_Sigle.AfterSelect
    '----------------------------------------------------------------

    Try
      PushLog()
      Logging.WriteLog("tvw_Sigle_AfterSelect")

      ' Or evaluates both operands. The message appears when the initial info is not yet read or
      ' when nothing is selected.
      If Not GV_GlobalData.UIforms.IsInfoDbpRead = True Or GV_GlobalData.UIforms.InputState = GisTypeLib.Enums.E__InputState.NoANYselection Then
        MsgBox("Non è stata effettuata nessuna selezione", MsgBoxStyle.Exclamation)
        PopLog()
        Exit Sub
      Else
        ' AutoSelectSigla is given the event node here. In but_Seleziona_Click it is given the
        ' whole tree instead.
        Call FormHelper.AutoSelectSigla(e.Node, Nothing, False)    ' controlla e imposta ListView
      End If

      PopLog()

    Catch ex As Exception
      GistCore.Terminate.AbEnd(GV_GlobalData, eAbendStatus.ProgramError, Nothing, GistCore.Terminate.GetTraceInfos(ex), ex.Message, Nothing)
    End Try
  End Sub

  ''' <summary>
  ''' Unlike AfterSelect, this handler checks only IsInfoDbpRead, not InputState.
  ''' </summary>
  Public Sub tvw_Sigle_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles tvw_Sigle.DoubleClick
    '----------------------------------------------------------------

    Try
      PushLog()
      Logging.WriteLog("tvw_Sigle_DoubleClick")

      If Not GV_GlobalData.UIforms.IsInfoDbpRead = True Then
        MsgBox("Non è stata effettuata nessuna selezione", MsgBoxStyle.Exclamation)
        PopLog()
        Exit Sub
      Else
        Call FormHelper.AutoSelectSigla(tvw_Sigle.SelectedNode, Nothing, False)    ' controlla e imposta ListView
      End If

      PopLog()

    Catch ex As Exception
      GistCore.Terminate.AbEnd(GV_GlobalData, eAbendStatus.ProgramError, Nothing, GistCore.Terminate.GetTraceInfos(ex), ex.Message, Nothing)
    End Try
  End Sub

  ''' <summary>
  ''' Under Mono a NewValue changed in ItemCheck is not applied: the item takes the judged value
  ''' here, once the change is done.
  ''' </summary>
  Private Sub lvw_Products_ItemChecked(ByVal sender As Object, ByVal e As ItemCheckedEventArgs) Handles lvw_Products.ItemChecked
    If m_ignore_LVIEWevents OrElse m_LastItemCheck Is Nothing OrElse m_LastItemCheck.Index <> e.Item.Index Then Exit Sub
    Dim judged As Boolean = (m_LastItemCheck.NewValue = CheckState.Checked)
    m_LastItemCheck = Nothing
    If e.Item.Checked <> judged Then
      m_ignore_LVIEWevents = True
      e.Item.Checked = judged
      m_ignore_LVIEWevents = False
    End If
  End Sub

  ''' <summary>
  ''' Evento on CHECK in Product ListView
  ''' </summary>
  ''' <param name="sender"></param>
  ''' <param name="e"></param>
  ''' <remarks></remarks>
  Public Sub lvw_Products_ItemCheck(ByVal sender As Object, ByVal e As System.Windows.Forms.ItemCheckEventArgs) Handles lvw_Products.ItemCheck
    '----------------------------------------------------------------
    Try
      PushLog()
      Logging.WriteLog("lvw_Products_ItemCheck")

      ' Skips check changes made by ListViewPro_ItemCheck itself, for example while it syncs a
      ' single tree node selection.
      If m_ignore_LVIEWevents = True Then
        Logging.WriteLog("m_ignore_LVIEWevents: " & m_ignore_LVIEWevents.ToString)
        PopLog()
        Exit Sub
      End If

      If Not GV_GlobalData.UIforms.IsInfoDbpRead = True Then  ' NB info iniziali...
        MsgBox("Non è stata effettuata nessuna selezione", MsgBoxStyle.Exclamation)
        ' ItemCheck fires before the change is applied. Copying CurrentValue into NewValue
        ' cancels the user's click.
        e.NewValue = e.CurrentValue
        PopLog()
        Exit Sub
      End If

      If Not GV_GlobalData.UIforms.InputState = GisTypeLib.Enums.E__InputState.AllReady Then
        MsgBox("Non è stata selezionata nessuna sigla", MsgBoxStyle.Exclamation)
        ' Checks are refused until InputState is AllReady, that is, until a sigla has been
        ' chosen.
        e.NewValue = e.CurrentValue
        PopLog()
        Exit Sub
      End If

      Logging.WriteLog("lvw_Products_ItemCheck, proceed...")
      m_LastItemCheck = e
      m_ignore_LVIEWevents = True    ' disable LV handling while managing single treeview node selection

      ' The return value only chooses the log line. The check itself is already decided through
      ' e.
      If FormHelper.ListViewPro_ItemCheck(e) = True Then
        Logging.WriteLog("Selection ISchanged")
      Else
        Logging.WriteLog("Selection UNchanged")
      End If

      m_ignore_LVIEWevents = False
      PopLog()

    Catch ex As Exception
      GistCore.Terminate.AbEnd(GV_GlobalData, eAbendStatus.ProgramError, Nothing, GistCore.Terminate.GetTraceInfos(ex), ex.Message, Nothing)
      Exit Sub
    End Try

  End Sub

  ''' <summary>
  ''' Evento on SORT in Product ListView
  ''' </summary>
  ''' <param name="sender"></param>
  ''' <param name="e"></param>
  ''' <remarks></remarks>
  Public Sub lvw_Products_ColumnClick(ByVal sender As Object, ByVal e As System.Windows.Forms.ColumnClickEventArgs) Handles lvw_Products.ColumnClick
    '----------------------------------------------------------------
    Try
      PushLog()
      Logging.WriteLog("lvw_Products_ColumnClick")

      If Not GV_GlobalData.UIforms.IsInfoDbpRead = True Then
        MsgBox("Non è stata effettuata nessuna selezione", MsgBoxStyle.Exclamation)
        PopLog()
        Exit Sub
      End If

      ' The comparer is installed only once a sigla is chosen. It replaces the designer's plain
      ' Ascending sort and re-sorts the list on the clicked column.
      If Not GV_GlobalData.UIforms.InputState = GisTypeLib.Enums.E__InputState.AllReady Then
        MsgBox("Non è stata scelta nessuna sigla")
        PopLog()
        Exit Sub

      Else
        ' Specify the form-level ListViewItemSorter property to 
        ' an instance of the ListViewItemComparer comparer class.
        Me.lvw_Products.ListViewItemSorter = _
          New FormHelper.lvwProductComparer(e.Column, FormHelper.SetColumnSortOrder(e.Column))

      End If

      PopLog()

    Catch ex As Exception
      GistCore.Terminate.AbEnd(GV_GlobalData, eAbendStatus.ProgramError, Nothing, GistCore.Terminate.GetTraceInfos(ex), ex.Message, Nothing)
    End Try
  End Sub

  ''' <summary>
  ''' Evento on click in pulsante seleziona
  ''' </summary>
  ''' <param name="sender"></param>
  ''' <param name="e"></param>
  ''' <remarks></remarks>
  Public Sub but_Seleziona_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles but_Seleziona.Click
    '----------------------------------------------------------------
    Try
      PushLog()
      Logging.WriteLog("but_Seleziona_Click()")

      ' Undoes the lock set further down by an earlier click that auto-selected the sigle.
      GV_frmSelector.tvw_Sigle.Enabled = True  ' riattiva treeview only if it was disabled

      If GV_GlobalData.Modes.UIWizardMode = GisTypeLib.Enums.E__UIWizardMode.DrivingWithSecStep Then
        FormHelper.Update_ServerToConnect(GV_GlobalData, GV_GlobalData.ActiveGIS.SelectedServersNames(0))
      Else
        FormHelper.Update_ServerToConnect(GV_GlobalData, "NoAutoServerName")
      End If

      ' **** Lancio procedura OnChange del cbo server, per settare: Connected vers, RequestedVers, InstallDir *****
      Select Case GV_GlobalData.Modes.GistallerType
        ' In these modes the combo has already been filled and its change event applied, so no
        ' refresh is done here.
        Case GisTypeLib.Enums.E__GistallerType.SilentClient, GisTypeLib.Enums.E__GistallerType.CheckInstall
          ' don't update anything, the thread has yet applied the selectedindexchanged event during the cbx Pop

        Case Else
          ' Must be reset after UpdateServerCombo, otherwise both server combo handlers stay
          ' silent.
          GV_GlobalData.UIforms.cbxServerProgramUpdateOn = True   ' ignore the server combo change events
          FormHelper.UpdateServerCombo(GV_GlobalData.Product.GistallerProduct.ToString(), GV_GlobalData.UIforms.NomeIpServer)
          GV_GlobalData.UIforms.cbxServerProgramUpdateOn = False

      End Select

      ' **** Proseguo alla selezione automatica delle sigle ( mono voci )  **** 

      Select Case GV_GlobalData.Modes.GistallerType
        Case GisTypeLib.Enums.E__GistallerType.Setup       'Avvio da installed
          ' nothing to do

        Case GisTypeLib.Enums.E__GistallerType.Main        'Avvio da installer
          ' With a local installer there are no sigle to auto-select.
          If GV_GlobalData.Modes.UseLocalInstaller = True Then '== installer su FS locale!!!
            PopLog()
            Exit Sub                                           ' no sigle
          End If

          ' This product skips auto-selection. The comparison ignores case.
          If UCase(GV_GlobalData.Product.InfoProdottoAttivo.Nome) = UCase("GiDesk") Then
            PopLog()
            Exit Sub
          End If

          ' On False, the tree stays enabled and the user picks the sigle by hand.
          If Not FormHelper.AutoSelectSigla(Nothing, GV_frmSelector.tvw_Sigle, True) Then  ' INPUT: NodeEvent, or NodeObject
            ' error in matching with default data
            PopLog()
            Exit Sub   'proceed normally as without AutoSelectSigla
          End If

          ' A successful auto-selection locks the tree so the user cannot change it.
          GV_frmSelector.tvw_Sigle.Enabled = False  ' disable treeview

      End Select

      PopLog()

    Catch ex As Exception
      GistCore.Terminate.AbEnd(GV_GlobalData, eAbendStatus.ProgramError, Nothing, GistCore.Terminate.GetTraceInfos(ex), ex.Message, Nothing)
    End Try

  End Sub

  ''' <summary>
  ''' Evento on click in pulsante browsa rete
  ''' </summary>
  ''' <param name="sender"></param>
  ''' <param name="e"></param>
  ''' <remarks></remarks>
  Public Sub but_NetBrowser_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles but_NetBrowser.Click
    '----------------------------------------------------------------
    Dim dizPCGis As SortedList

    Try
      PushLog()
      Logging.WriteLog("but_NetBrowser_Click")

      ' Dropped so the modal server list can come in front. DoEvents lets the change take effect
      ' before the list is built.
      Me.TopMost = False  ' !!!!

      System.Windows.Forms.Application.DoEvents()

      ' Lista server
      dizPCGis = GistCore.CoreSupportFx.GetPCList(GV_GlobalData)

      m_ServerListForm = New frm_ServerList       ' Form modale
      m_ServerListForm.FormTitle = "Selezionare il server dell'applicativo GIS"
      With m_ServerListForm
        Dim enumServer As IDictionaryEnumerator = dizPCGis.GetEnumerator()
        While enumServer.MoveNext()
          ' Each value is expected as "name@text". A value without '@' makes index 1 throw into
          ' the Catch.
          Dim parvalues As String() = enumServer.Value.ToString.Split("@"c)
          ' The name is lowercased and padded to 17 characters so the second field lines up.
          ' Example: "Host1@abc" becomes "host1", 12 spaces, then "abc". Longer names are not
          ' cut.
          .lbx_ServerList.Items.Add((parvalues(0).ToLower).PadRight(17, " "c) & parvalues(1))
        End While

        .TopMost = True

        .ShowDialog()       ' PUSH
        .Dispose() ' Disposed here: under Mono a dialog left to the finalizer ends the process.
      End With

      System.Windows.Forms.Application.DoEvents()

      ' Aggiorno la lista dei PC nella form principale
      cbx_Computer.Items.Clear()
      ' The combo is rebuilt with the single value of m_SelectedServer, which starts as
      ' String.Empty.
      cbx_Computer.Items.Add(m_SelectedServer)

      ' Clear resets the selection to -1, so this assignment always raises the change events.
      ' The update flag is not set, so Select_ServerToConnect runs.
      cbx_Computer.SelectedIndex = 0   ' scateno l'evento di cambio server !!! 

      Me.TopMost = True   ' ristabilisco il focus sulla form principale

      Me.Activate()
      Me.Refresh()
      System.Windows.Forms.Application.DoEvents()

      PopLog()

    Catch ex As Exception
      GistCore.Terminate.AbEnd(GV_GlobalData, eAbendStatus.ProgramError, Nothing, GistCore.Terminate.GetTraceInfos(ex), ex.Message, Nothing)
    End Try
  End Sub

  ''' <summary>
  ''' Evento on click in pulsante About
  ''' </summary>
  ''' <param name="sender"></param>
  ''' <param name="e"></param>
  ''' <remarks></remarks>
  Public Sub but_About_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles but_About.Click
    '----------------------------------------------------------------

    Try
      ' The main window is minimised while the modal About is shown, then restored. TopMost is
      ' left unchanged here.
      Me.WindowState = System.Windows.Forms.FormWindowState.Minimized   ' gestione finestre multiple correlate

      With GV_About
        .TopMost = True

        .StartPosition = FormStartPosition.CenterScreen
        .ShowDialog()     ' PUSH
        .Close()          ' DISPOSE
      End With
      Me.WindowState = System.Windows.Forms.FormWindowState.Normal
      Me.Activate()
      Me.Refresh()

    Catch ex As Exception
      GistCore.Terminate.AbEnd(GV_GlobalData, eAbendStatus.ProgramError, Nothing, GistCore.Terminate.GetTraceInfos(ex), ex.Message, Nothing)
    End Try
  End Sub

  ''' <summary>
  ''' Evento on click on button OPTIONS
  ''' </summary>
  ''' <param name="sender"></param>
  ''' <param name="e"></param>
  ''' <remarks></remarks>
  Public Sub but_Opzioni_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles but_Opzioni.Click
    '----------------------------------------------------------------

    Try
      ' NB: MUI bypass = NO OPZIONI != da 1st Setup
      If GV_GlobalData.GistSettings.MultInstaller.IsOn = True And GV_GlobalData.GistSettings.MultInstaller.IsFirstRun = False Then
        Logging.WriteLog("MUI is on, no show, return back")
        MsgBox("Opzioni non modificabili in questa fase dell'installazione.", MsgBoxStyle.Information Or MsgBoxStyle.SystemModal)
        Exit Sub
      End If

      ' Reached only when the multi-installer is off or in its first run. Otherwise options are
      ' locked.
      Me.WindowState = FormWindowState.Minimized   ' gestione finestre multiple correlate

      FormHelper.Opzioni()

      Me.WindowState = FormWindowState.Normal
      Me.Activate()
      Me.Refresh()

      ' Rieseguo l'analisi in modalità UI
      FormHelper.TryBestUIWizard(True)
      ' Forces the input state to be checked again after the options may have changed.
      GV_GlobalData.UIforms.InputState = GisTypeLib.Enums.E__InputState.CheckingNeeded  ' to force checking
      ' Hidden, not closed, because Closing is always cancelled.
      Me.Hide()         ' Invisibilizzo..

    Catch ex As Exception
      GistCore.Terminate.AbEnd(GV_GlobalData, eAbendStatus.ProgramError, Nothing, GistCore.Terminate.GetTraceInfos(ex), ex.Message, Nothing)
    End Try
  End Sub

  ''' <summary>
  ''' Evento on click in pulsante Installa
  ''' </summary>
  ''' <param name="sender"></param>
  ''' <param name="e"></param>
  ''' <remarks></remarks>
  Public Sub but_Forward_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles but_Forward.Click
    '----------------------------------------------------------------

    Try
    PushLog()
    Logging.WriteLog("but_Forward_Click")

    If Not GV_GlobalData.UIforms.IsInfoDbpRead = True Then
      MsgBox("Non è stata effettuata nessuna selezione", MsgBoxStyle.Exclamation)
      PopLog()
      Exit Sub
    End If

    If Not GV_GlobalData.UIforms.InputState = GisTypeLib.Enums.E__InputState.AllReady Then
      MsgBox("Non è stata scelta nessuna sigla")
      PopLog()
      Exit Sub
    End If

    ' Definizione oggetto prodotto/sigla da proseguire ! --------------   
    If GV_GlobalData.UIforms.UIoptions.EnableSigSelection = True And GV_GlobalData.UIforms.UIoptions.SelectedSigs.Count = 0 Then
      ' Applies only when sigla selection is enabled in the UI options.
      MsgBox("Non è stata selezionata nessuna sigla")
      PopLog()
      Exit Sub
    End If

    ' Controllo se proseguire all'installazione ---------------------
    If Not FormHelper.CanStartInstaller() Then
        PopLog()
        Exit Sub
    End If

    ' Hiding hands control back without closing the form. InputState was already AllReady at the
    ' check above, and is set again here.
    Me.Hide()  ' Invisibilizzo.., 
    GV_GlobalData.UIforms.InputState = GisTypeLib.Enums.E__InputState.AllReady

    PopLog()

    Catch ex As Exception
      GistCore.Terminate.AbEnd(GV_GlobalData, eAbendStatus.ProgramError, Nothing, GistCore.Terminate.GetTraceInfos(ex), ex.Message, Nothing)
    End Try
  End Sub

  ''' <summary>
  ''' Evento on click in pulsante Esci
  ''' </summary>
  ''' <param name="sender"></param>
  ''' <param name="e"></param>
  ''' <remarks></remarks>
  Public Sub but_Esci_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles but_Esci.Click
    '----------------------------------------------------------------


    Try
      PushLog()
      Logging.WriteLog("but_Exit_Click")

      ' When exit is allowed, AbEnd is called with code 0 and no confirmation is asked.
      If GV_GlobalData.UIforms.GistallerCanExit = True Then
        Me.TopMost = False
        Me.TopLevel = False   ' for being enabled the focus to switch over pendant windows
        Me.Activate()
        Me.Refresh()
        GistCore.Terminate.AbEnd(GV_GlobalData, eAbendStatus.NormalEnding, Nothing, Nothing, Nothing, Nothing)   ' closes the app
      End If

      ' DefaultButton2 makes No the default, so pressing Enter does not quit.
      If MsgBox("L'installazione non è stata completata," & vbCrLf & _
                "si desidera uscire ugualmente ?", _
                        MsgBoxStyle.Critical + MsgBoxStyle.Question + MsgBoxStyle.YesNo + MsgBoxStyle.DefaultButton2) = MsgBoxResult.Yes Then

        Me.TopMost = False
        Me.TopLevel = False   ' for being enabled the focus to switch over pendant windows

        Me.Activate()
        Me.Refresh()
        ' Set before AbEnd so the termination code sees a user cancel. The exit code differs
        ' from the 0 and 1 used elsewhere.
        GistCore.Terminate.UserCancel = True
        GistCore.Terminate.AbEnd(GV_GlobalData, 2147483583, Nothing, Nothing, Nothing, Nothing)
      End If
      PopLog()

    Catch ex As Exception
      GistCore.Terminate.AbEnd(GV_GlobalData, eAbendStatus.ProgramError, Nothing, GistCore.Terminate.GetTraceInfos(ex), ex.Message, Nothing)
    End Try
  End Sub

  ''' <summary>
  ''' Evento on click del pulsante SHOWSIGNAL dello UI
  ''' </summary>
  ''' <param name="sender"></param>
  ''' <param name="e"></param>
  ''' <remarks></remarks>
  Private Sub but_ShowSignal_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles but_ShowSignal.Click
    '----------------------------------------------------------------
    Dim frmShowInfo As frm_ShowInfo

    Try
      ' Minimised for the modal report window, and restored below with TopMost set again.
      Me.WindowState = System.Windows.Forms.FormWindowState.Minimized   ' gestione finestre multiple correlate

      ' Report sulla consistenza dell'ambiente ------------
      Dim s_AdminReport As String = FormHelper.Set_AdminReport()

      frmShowInfo = New frm_ShowInfo
      With frmShowInfo
        ' The environment report and the dependency report are joined with CR LF.
        .rtb_Text.Text = s_AdminReport & vbCrLf & GV_GlobalData.UIforms.DependencyReport
        .TopMost = True

        .Activate()
        .ShowDialog()
        .Close()
        .Dispose() ' Disposed here: under Mono a dialog left to the finalizer ends the process.
      End With

      ' ripristino la control box --------------------------------------------------------------------------------
      Me.WindowState = System.Windows.Forms.FormWindowState.Normal
      Me.TopMost = True
      Me.Activate()
      Me.Refresh()

    Catch ex As Exception
      GistCore.Terminate.AbEnd(GV_GlobalData, eAbendStatus.ProgramError, Nothing, GistCore.Terminate.GetTraceInfos(ex), ex.Message, Nothing)
    End Try
  End Sub
  
#End Region

End Class

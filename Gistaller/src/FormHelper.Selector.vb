' Builds and refreshes the product selector window, as part of the FormHelper module. InitSelector
' fills the product combo from the loaded pack and, based on the pack name and the wizard mode,
' sets up the server combo, the sigle tree and the product list. Update_Selector runs when the
' radio choice changes: it empties the cached pack data and the temporary info folder, reloads
' packs and sigle for the selected product, then rebuilds the list through ListviewPro_Load.
' ListviewPro_Load turns ProductPacks into checkable rows. All state is shared through GlobalVars,
' and every routine pairs PushLog with PopLog on its normal exits and sends exceptions to
' Terminate.AbEnd.
Option Strict Off
Option Explicit On

Imports System
Imports System.IO
Imports System.Collections
Imports System.Windows.Forms

Imports GistCore
Imports GistCore.Logging
Imports GistCore.XplatForm

Imports GisTypeLib
Imports GisTypeLib.Enums
Imports GisTypeLib.Structures


Partial Module FormHelper



#Region "Selector"
    ''' <summary>
    ''' Prepares the selector form from the current pack and returns True on success. If an
    ''' exception reaches the Catch and AbEnd returns, the function ends without a Return and so
    ''' yields the default False.
    ''' </summary>
    Public Function InitSelector() As Boolean

        Try

            Call PushLog()
            Call Writelog("InitSelector")

            ' Exactly one product pack is expected here. Any other count is reported through AbEnd
            ' as a program error, with the actual count added to the message.
            If GlobalVars.gv_GlobalData.Product.ProductPacks.Count <> 1 Then
                Call Terminate.AbEnd(GlobalVars.gv_GlobalData, eAbendStatus.ProgramError, Nothing, Nothing, Nothing, "Numero pacchi non gestito: " & GlobalVars.gv_GlobalData.Product.ProductPacks.Count.ToString)
            End If
            ' ProductPacks is walked through a dictionary enumerator, so its Value entries are the
            ' pack structures and the keys are not used.
            Dim t_hashtable As IDictionaryEnumerator
            t_hashtable = GlobalVars.gv_GlobalData.Product.ProductPacks.GetEnumerator
            Dim t_packing As New s__ProductPacking

            Call Writelog("combo prodotto")
            With GlobalVars.gv_frmSelector.cbx_Prodotto
                .Items.Clear()

                While t_hashtable.MoveNext
                    ' After the loop t_packing holds the last pack enumerated. With the single
                    ' pack required above, that is the only pack, and its Name drives every choice
                    ' below.
                    t_packing = CType(t_hashtable.Value, s__ProductPacking)
                    .Items.Add(t_packing.BundleDesc)
                End While
            End With

            ' Selects the one description just added, so the combo never opens with an empty
            ' selection.
            GlobalVars.gv_frmSelector.cbx_Prodotto.SelectedIndex = 0

            ' The pack name is passed with an empty second argument before any product-specific
            ' setup runs.
            Call UpdateServerCombo(t_packing.Name, "")

            '//enable sige treeview controls
            GlobalVars.gv_frmSelector.tvw_Sigle.Enabled = True

            ' The instance id is the pack name with a "P." prefix, for example "P.GiDesk" for the
            ' GiDesk pack.
            Terminate.InstanceId = "P." & t_packing.Name

            ' The pack name picks the setup. "GiDesk" and "GiDesk_TECNO" are desktop packs,
            ' "giserver" is the server pack, and any other name is treated as an application.
            Select Case t_packing.Name

                ' The desktop setup uses an editable server combo (DropDown), so the user can type
                ' a name not in the list, and turns off ForceShowNew.
                Case "GiDesk"
                    Call Writelog("GiDesk")
                    GlobalVars.gv_GlobalData.Product.GistallerProduct = e__GistallerProduct.gidesk
                    GlobalVars.gv_GlobalData.UIforms.TipoSelectNomeIPserver = e__TipoSelectNomeIPserver.ListaDesktop
                    '//configure userinterface controls
                    GlobalVars.gv_frmSelector.cbx_Computer.DropDownStyle = ComboBoxStyle.DropDown
                    Call EnableServerSelection()
                    '//specific settings
                    GlobalVars.gv_GlobalData.UIforms.UIoptions.ForceShowNew = False
                    ' Passes the lowercased pack name, for example "gidesk", while the
                    ' GiDesk_TECNO branch passes "gidesk_tecno". That is the only difference
                    ' between the two desktop branches.
                    Call TreeViewPro_InitSiglaNuova(t_packing.Name.ToLower)
                    ' With the local installer both flags passed to the sigle loader are True.
                    ' Otherwise both are False.
                    If GlobalVars.gv_GlobalData.Modes.UseLocalInstaller = True Then
                        Call TreeViewPro_LoadAll_Sigle(True, True)
                    Else
                        Call TreeViewPro_LoadAll_Sigle(False, False)
                    End If

                Case "GiDesk_TECNO"
                    Call Writelog("GiDesk_TECNO")
                    GlobalVars.gv_GlobalData.Product.GistallerProduct = e__GistallerProduct.gidesk
                    GlobalVars.gv_GlobalData.UIforms.TipoSelectNomeIPserver = e__TipoSelectNomeIPserver.ListaDesktop
                    '//configure userinterface controls
                    GlobalVars.gv_frmSelector.cbx_Computer.DropDownStyle = ComboBoxStyle.DropDown
                    Call EnableServerSelection()
                    '//specific settings
                    GlobalVars.gv_GlobalData.UIforms.UIoptions.ForceShowNew = False
                    Call TreeViewPro_InitSiglaNuova(t_packing.Name.ToLower)
                    If GlobalVars.gv_GlobalData.Modes.UseLocalInstaller = True Then
                        Call TreeViewPro_LoadAll_Sigle(True, True)
                    Else
                        Call TreeViewPro_LoadAll_Sigle(False, False)
                    End If

                ' The server setup uses a fixed-list combo (DropDownList) with an automatic empty
                ' list type, and it disables the network browser button.
                Case "giserver"

                    Call Writelog("giserver")
                    GlobalVars.gv_GlobalData.Product.GistallerProduct = e__GistallerProduct.giserver
                    GlobalVars.gv_GlobalData.UIforms.TipoSelectNomeIPserver = e__TipoSelectNomeIPserver.ListaVuotaAuto
                    '//configure userinterface controls
                    GlobalVars.gv_frmSelector.cbx_Computer.DropDownStyle = ComboBoxStyle.DropDownList
                    Call EnableServerSelection()
                    '//specific settings
                    GlobalVars.gv_frmSelector.but_NetBrowser.Enabled = False
                    ' Uses the all-sigle root setup instead of the new-sigla setup used by every
                    ' other branch.
                    Call TreeViewPro_InitSiglaTutte_Root()
                    ' Turns the tree back off after it was enabled just before the Select, so the
                    ' server pack shows the tree without allowing interaction.
                    GlobalVars.gv_frmSelector.tvw_Sigle.Enabled = False

                Case Else
                    'no btech
                    Call Writelog("NO BTech, è un applicativo")
                    GlobalVars.gv_GlobalData.Product.GistallerProduct = e__GistallerProduct.Applicativo
                    Call Writelog("wizmode: " & GlobalVars.gv_GlobalData.Modes.UIWizardMode.ToString)
                    ' For applications, the wizard mode decides the list type and whether server
                    ' selection stays available. Every mode ends with the new-sigla setup using an
                    ' empty name.
                    Select Case GlobalVars.gv_GlobalData.Modes.UIWizardMode
                        ' AutomaticCheck and LocalFileCheck both lock the combo to DropDownList
                        ' and disable server selection. They differ only in the list type
                        ' (ListaVuotaAuto versus ListaVuotaMult).
                        Case e__UIWizardMode.AutomaticCheck
                            GlobalVars.gv_GlobalData.UIforms.TipoSelectNomeIPserver = e__TipoSelectNomeIPserver.ListaVuotaAuto
                            '//configure userinterface controls
                            GlobalVars.gv_frmSelector.cbx_Computer.DropDownStyle = ComboBoxStyle.DropDownList
                            Call DisableServerSelection()
                            '//specific settings
                            Call TreeViewPro_InitSiglaNuova("")
                        Case e__UIWizardMode.LocalFileCheck
                            GlobalVars.gv_GlobalData.UIforms.TipoSelectNomeIPserver = e__TipoSelectNomeIPserver.ListaVuotaMult
                            '//configure userinterface controls
                            GlobalVars.gv_frmSelector.cbx_Computer.DropDownStyle = ComboBoxStyle.DropDownList
                            Call DisableServerSelection()
                            '//specific settings
                            Call TreeViewPro_InitSiglaNuova("")
                        ' ModalDialog keeps the combo editable. Only when the local installer is
                        ' used does it disable server selection and the tree.
                        Case e__UIWizardMode.ModalDialog
                            GlobalVars.gv_GlobalData.UIforms.TipoSelectNomeIPserver = e__TipoSelectNomeIPserver.ListaDesktop
                            '//configure userinterface controls
                            GlobalVars.gv_frmSelector.cbx_Computer.DropDownStyle = ComboBoxStyle.DropDown
                            '//specific settings
                            If GlobalVars.gv_GlobalData.Modes.UseLocalInstaller = True Then
                                Call DisableServerSelection()
                                GlobalVars.gv_frmSelector.tvw_Sigle.Enabled = False
                            Else
                                Call EnableServerSelection()
                            End If
                            Call TreeViewPro_InitSiglaNuova("")
                        ' ModalInstaller empties the combo and puts in the single server name from
                        ' the MultInstaller settings. With DropDownList that entry is the only
                        ' possible choice.
                        Case e__UIWizardMode.ModalInstaller
                            GlobalVars.gv_GlobalData.UIforms.TipoSelectNomeIPserver = e__TipoSelectNomeIPserver.ListaVuotaMult
                            '//configure userinterface controls
                            With GlobalVars.gv_frmSelector.cbx_Computer
                                .DropDownStyle = ComboBoxStyle.DropDownList
                                .Items.Clear()
                                .Items.Add(GlobalVars.gv_GlobalData.GistSettings.MultInstaller.NomeIpServer)
                            End With
                            Call DisableServerSelection()
                            '//specific settings
                            Call TreeViewPro_InitSiglaNuova("")
                        ' Any other wizard mode gets the same editable, enabled setup as
                        ' ModalDialog without the local installer.
                        Case Else
                            GlobalVars.gv_GlobalData.UIforms.TipoSelectNomeIPserver = e__TipoSelectNomeIPserver.ListaDesktop
                            '//configure userinterface controls
                            GlobalVars.gv_frmSelector.cbx_Computer.DropDownStyle = ComboBoxStyle.DropDown
                            '//specific settings
                            Call EnableServerSelection()
                            Call TreeViewPro_InitSiglaNuova("")
                    End Select

            End Select

            ' Applies the list view display settings after every branch. Rows are filled later by
            ' ListviewPro_Load, and the returned flag is not checked here.
            Call ListviewPro_Init()

            ' Logs success and closes the log level opened at entry before returning True.
            Call Writelog(True)
            Call PopLog()
            Return True

        Catch ex As Exception
            Call Terminate.AbEnd(GlobalVars.gv_GlobalData, eAbendStatus.ProgramError, Nothing, Terminate.GetTraceInfos(ex), ex.Message, Nothing)
        End Try

    End Function


    ''' <summary>
    ''' Rebuilds the selector for the product chosen in cbx_Prodotto. It works on the passed
    ''' GlobalData, but reads the form through GlobalVars. Any failed step logs False, pops the log
    ''' and returns False, leaving IsInfoDbpRead False.
    ''' </summary>
    Public Function Update_Selector(ByVal gv_globaldata As GlobalData) As Boolean
        'update_selector for change in radio button

        Try

            Call PushLog()
            Call Writelog("Update_Selector")
            Call Writelog("UseLocalInstaller: " & gv_globaldata.Modes.UseLocalInstaller.ToString)

            ' Stays False until one branch below has finished all of its loading. An early return
            ' therefore leaves it False.
            gv_globaldata.UIforms.IsInfoDbpRead = False

            Call Writelog("Cleaning gv_globaldata.ActiveGIS.SigleDelServer")
            ' Emptied so the server sigle read later in the application branch starts from nothing
            ' and keeps no entries from a previous product.
            gv_globaldata.ActiveGIS.SigleDelServer.Clear()

            '//svuoto le combo prodotto e version pack per prepararle a nuov caricamento
            If gv_globaldata.Product.ProductPacks IsNot Nothing Then
                ' Both pack collections are cleared only when ProductPacks exists. The
                ' Get_ProductPacks calls in each branch then repopulate them.
                Call gv_globaldata.Product.ProductPacks.Clear()
                Call gv_globaldata.Product.InstallerPacks.Clear()
            End If

            '//svuoto cartella temporanea
            If Directory.Exists(gv_globaldata.Paths.GisTmpInfoserverDir) Then
                ' A recursive delete followed by CreateDirectory leaves an empty temporary folder
                ' whether or not it existed before, so no stale remote info files survive.
                Call Directory.Delete(gv_globaldata.Paths.GisTmpInfoserverDir, True)
            End If
            'ricreo la directory temporanea x l'info dai server remoti
            Call Directory.CreateDirectory(gv_globaldata.Paths.GisTmpInfoserverDir)


            '//NOME_INTERNO prodotto selezionato
            Dim t_myInfoPro As s__InfoProdotto = CType(gv_globaldata.Product.ElencoProdotti(GlobalVars.gv_frmSelector.cbx_Prodotto.SelectedItem.ToString), s__InfoProdotto)
            ' The product entry is looked up using the selected combo text as the key.
            ' ElencoProdotti must therefore be keyed by the same text shown in cbx_Prodotto, and
            ' its NomeInterno value picks the branch.
            Select Case t_myInfoPro.NomeInterno
                Case "GiDesk"
                    Call Writelog("Update_Selector: gidesk")
                    ' Resets the tree to the new-sigla setup and resets the list settings before
                    ' anything is loaded.
                    Call TreeViewPro_InitSiglaNuova(t_myInfoPro.NomeInterno.ToLower)
                    Call ListviewPro_Init()

                    ' Only the GiDesk branch runs the post-select initialisation, and it does so
                    ' before any remote info or pack list is read.
                    If Initialize.InitGistallerPostSelect() = False Then
                        Call Writelog(False)
                        Call PopLog()
                        Return False
                    End If

                    ' Its result is ignored here, whereas the application branch stops when the
                    ' same call returns False.
                    Call RemoteExecute.Get_ExistDirInstalledSigInfo(gv_globaldata)

                    ' Reloads ProductPacks from the base product list path, which refills the
                    ' collection cleared earlier.
                    If Storage.Get_ProductPacks(True, gv_globaldata.Paths.Gistaller_P.GistBaseProLstPath, gv_globaldata) = False Then
                        Call Writelog(False)
                        Call PopLog()
                        Return False
                    End If

                    ' Uses the same flag pairs as InitSelector: True,True with the local installer
                    ' and False,False without it. A failed load aborts the update.
                    If gv_globaldata.Modes.UseLocalInstaller = True Then
                        If TreeViewPro_LoadAll_Sigle(True, True) = False Then
                            Call Writelog(False)
                            Call PopLog()
                            Return False
                        End If
                    Else
                        If TreeViewPro_LoadAll_Sigle(False, False) = False Then
                            Call Writelog(False)
                            Call PopLog()
                            Return False
                        End If
                    End If
                    gv_globaldata.UIforms.IsInfoDbpRead = True


                Case "giserver"
                    Call Writelog("Update_Selector: giserver")
                    Call Writelog("gv_globaldata.Modes.UseLocalInstaller: " & gv_globaldata.Modes.UseLocalInstaller.ToString)
                    ' Branches on the local installer flag. False is plain giserver and True is
                    ' giserver M, as the inline markers say.
                    Select Case gv_globaldata.Modes.UseLocalInstaller
                        Case False '//giserver
                            ' Plain giserver only resets the tree root and the list, then reloads
                            ' packs. It reads no remote sigla info.
                            Call TreeViewPro_InitSiglaTutte_Root()
                            Call ListviewPro_Init()
                            If Storage.Get_ProductPacks(True, gv_globaldata.Paths.Gistaller_P.GistBaseProLstPath, gv_globaldata) = False Then
                                Call Writelog(False)
                                Call PopLog()
                                Return False
                            End If
                        Case True '//giserver M
                            Call TreeViewPro_InitSiglaNuova("")
                            Call ListviewPro_Init()
                            ' In giserver M the remote info result and the sigle load result are
                            ' both ignored. Only a failed pack load aborts, and the sigle are
                            ' loaded before the packs here.
                            Call RemoteExecute.Get_ExistDirInstalledSigInfo(gv_globaldata)
                            Call TreeViewPro_LoadAll_Sigle(False, True)
                            If Storage.Get_ProductPacks(True, gv_globaldata.Paths.Gistaller_P.GistBaseProLstPath, gv_globaldata) = False Then
                                Call Writelog(False)
                                Call PopLog()
                                Return False
                            End If
                    End Select
                    gv_globaldata.UIforms.IsInfoDbpRead = True

                ' Any other internal name is an application. It runs the numbered steps #2 to #6
                ' in order, and a False from any of them stops the update at that step.
                Case Else
                    Call Writelog("Update_Selector: applicativo")
                    Call TreeViewPro_InitSiglaNuova("")
                    Call ListviewPro_Init()

                    '//read pre_appli.ini if exist
                    Call Writelog("Update_Selector: applicativo #2")
                    If Storage.Get_PreAppli(gv_globaldata) = False Then
                        Call Writelog(False)
                        Call PopLog()
                        Return False
                    End If

                    '//get info directory
                    Call Writelog("Update_Selector: applicativo #3")
                    If RemoteExecute.Get_ExistDirInstalledSigInfo(gv_globaldata) = False Then
                        Call Writelog(False)
                        Call PopLog()
                        Return False
                    End If

                    '//read gistDellaserver.ini: build dictionary object and put it into globaldata.ActiveGIS.SigleDelServer
                    '//on client-temp
                    Call Writelog("Update_Selector: applicativo #4")
                    ' This is the only pack load with False as the first argument. It reads the
                    ' server list from the temporary path that was recreated above.
                    If Storage.Get_ProductPacks(False, gv_globaldata.Paths.ServerProListTempPath, gv_globaldata) = False Then
                        Call Writelog(False)
                        Call PopLog()
                        Return False
                    End If

                    '//Get prolst.inf
                    Call Writelog("Update_Selector: applicativo #5")
                    ' Loads the application product list after the server list, so ProductPacks is
                    ' filled from GistAppliProLstPath at this point.
                    If Storage.Get_ProductPacks(True, gv_globaldata.Paths.Gistaller_P.GistAppliProLstPath, gv_globaldata) = False Then
                        Call Writelog(False)
                        Call PopLog()
                        Return False
                    End If

                    '//read gisroot.ini ----> in gisroot.ini ora c'è il GisSetupOption (default)
                    Call Writelog("Update_Selector: applicativo #5B")
                    ' Reads gisroot.ini from its temporary path after the pack lists and before
                    ' the sigle tree is loaded.
                    If Storage.Get_gisrootini(gv_globaldata, gv_globaldata.Paths.gisrootiniTmpPath) = False Then
                        Call Writelog(False)
                        Call PopLog()
                        Return False
                    End If

                    Call Writelog("Update_Selector: applicativo #6")
                    ' Applications use False,True with the local installer and False,False without
                    ' it. This differs from the GiDesk True,True pair.
                    If gv_globaldata.Modes.UseLocalInstaller = True Then
                        If TreeViewPro_LoadAll_Sigle(False, True) = False Then
                            Call Writelog(False)
                            Call PopLog()
                            Return False
                        End If
                    Else
                        If TreeViewPro_LoadAll_Sigle(False, False) = False Then
                            Call Writelog(False)
                            Call PopLog()
                            Return False
                        End If
                    End If


                    gv_globaldata.UIforms.IsInfoDbpRead = True

            End Select

            ' Builds the list rows from the ProductPacks just reloaded by whichever branch ran. A
            ' failure here also returns False.
            If ListviewPro_Load() = False Then
                Call Writelog(False)
                Call PopLog()
                Return False
            End If

            Call Writelog(True)
            Call PopLog()
            Return True
        Catch ex As Exception
            Call Terminate.AbEnd(gv_globaldata, eAbendStatus.ProgramError, Nothing, Terminate.GetTraceInfos(ex), ex.Message, Nothing)
        End Try
    End Function
#End Region


#Region "ListViewPro"

    ''' <summary>
    ''' Sets only display properties on lvw_Products: detail view, checkboxes, full-row selection
    ''' and grid lines, with label editing and column reordering turned off. It does not touch
    ''' existing rows or columns.
    ''' </summary>
    Private Function ListviewPro_Init() As Boolean
        Try
            Call PushLog()
            Call Writelog("ListviewPro_Init")

            With GlobalVars.gv_frmSelector.lvw_Products
                .View = View.Details

                .LabelEdit = False
                .AllowColumnReorder = False
                .CheckBoxes = True
                .FullRowSelect = True
                .GridLines = True
                ' Sorting None keeps rows in insertion order until ListviewPro_Load installs a
                ' comparer.
                .Sorting = System.Windows.Forms.SortOrder.None
            End With

            Call Writelog(True)
            Call PopLog()
            Return True
        Catch ex As Exception
            Call Terminate.AbEnd(GlobalVars.gv_GlobalData, eAbendStatus.ProgramError, Nothing, Terminate.GetTraceInfos(ex), ex.Message, Nothing)
        End Try
    End Function


    ''' <summary>
    ''' Fills lvw_Products with one row per accepted pack. On a server installation it also adds the
    ''' auto items whose show condition holds, then resizes the columns and refreshes the form.
    ''' </summary>
    Private Function ListviewPro_Load() As Boolean
        Try
            Call PushLog()
            Call Writelog("ListviewPro_Load")
            Dim t_listfilter As String
            ' A blank or all-space ProductPfxKey falls back to the default filter
            ' "$AA_installatore_". Otherwise the key itself is passed as the filter for each pack.
            If GlobalVars.gv_GlobalData.Product.ProductPfxKey.Trim.Length = 0 Then
                t_listfilter = "$AA_installatore_"
            Else
                t_listfilter = GlobalVars.gv_GlobalData.Product.ProductPfxKey
            End If
            Call Writelog("t_listfilter: " & t_listfilter)

            ' BeginUpdate holds off repainting while rows are cleared and re-added, and the
            ' EndUpdate below releases it after both the filled and the empty cases.
            GlobalVars.gv_frmSelector.lvw_Products.BeginUpdate()
            GlobalVars.gv_frmSelector.lvw_Products.Items.Clear()

            ' Counts the rows added by this method, so Items(t_count) is used to reach the row
            ' just appended.
            Dim t_count As Integer = 0
            If GlobalVars.gv_GlobalData.Product.ProductPacks IsNot Nothing Then
                Call Writelog("At least one product")
                ' These module flags are reset to False before the pack loop, so each reload
                ' starts from the same state.
                m_OnlyInstPackMode = False
                m_SameYearPackMode = False
                m_NewPackProcessed = False

                Dim t_items As IDictionaryEnumerator = GlobalVars.gv_GlobalData.Product.ProductPacks.GetEnumerator
                Dim t_addItemResult As m_rtnAddItem
                Call Writelog("Add all packs...")
                While t_items.MoveNext
                    '************************************ aggiunge key interna allo standard-item ***************************
                    t_addItemResult = AddOneListViewItem(t_items, t_listfilter)
                    If t_addItemResult.x_key IsNot Nothing Then
                        Call Writelog("Assegna al tag dello standard-item: " & t_count.ToString & " la key: " & t_addItemResult.x_key)
                        GlobalVars.gv_frmSelector.lvw_Products.Items(t_count).Checked = False
                        ' The pack key is stored in the row Tag. Auto items added next copy this
                        ' key into their own tag, which links them to this row.
                        GlobalVars.gv_frmSelector.lvw_Products.Items(t_count).Tag = t_addItemResult.x_key
                        t_count = t_count + 1

                        '***************************** Aggiunta delle auto-item solo per giserver & giserver M
                        If GlobalVars.gv_GlobalData.Modes.GistallerType = e__GistallerType.Server Then

                            Select Case GlobalVars.gv_GlobalData.Product.GistallerProduct
                                Case e__GistallerProduct.gidesk, e__GistallerProduct.giserver
                                    Call Writelog("Adding all AutoListViewItems to GideskFull &| giserver ...")
                                    Dim t_autoItem As s__AutoListViewItem
                                    Dim t_canShow As Boolean
                                    Dim t_listviewitem As ListViewItem
                                    ' Enumerates the auto items of the current pack, which is read
                                    ' from the outer enumerator's Value.
                                    Dim t_allItemsForThisPack As IDictionaryEnumerator = CType(t_items.Value, s__ProductPacking).ListaAutoListViewItem.GetEnumerator
                                    While t_allItemsForThisPack.MoveNext
                                        t_autoItem = CType(t_allItemsForThisPack.Value, s__AutoListViewItem)
                                        ' Each auto item's show condition is evaluated against the
                                        ' global data. A False result means the item is skipped
                                        ' and the count is unchanged.
                                        t_canShow = CoreSupportFx.EvaluateCondition(GlobalVars.gv_GlobalData, t_autoItem.ListViewShowCondition)
                                        Call Writelog("t_canshow: " & t_canShow.ToString)
                                        If t_canShow = True Then
                                            ' The tag built below joins "@utoitem", the
                                            ' InstallManager and the owning standard item's key
                                            ' with Char.MinValue separators. Readers split on it, so
                                            ' none of those values may contain that character.
                                            t_listviewitem = New ListViewItem(t_autoItem.Desc.Trim, 0)
                                            ' The columns after the description are, in order,
                                            ' version (trimmed), minimum and date.
                                            t_listviewitem.SubItems.Add(t_autoItem.Versione.Trim)
                                            t_listviewitem.SubItems.Add(t_autoItem.Minima)
                                            t_listviewitem.SubItems.Add(t_autoItem.Data)
                                            'aggiungo 2 proprietà al tag : -autoitem e installmanagername
                                            t_listviewitem.Tag = "@utoitem" & Char.MinValue & t_autoItem.InstallManager & Char.MinValue & t_addItemResult.x_key
                                            Call Writelog("Assegna al tag dell'auto-item" & t_count.ToString & " la key: " & t_listviewitem.Tag.ToString)
                                            GlobalVars.gv_frmSelector.lvw_Products.Items.Add(t_listviewitem)
                                            ' t_count equals the index of the row just added, so
                                            ' this clears its checkbox before the counter moves
                                            ' on.
                                            GlobalVars.gv_frmSelector.lvw_Products.Items(t_count).Checked = False
                                            t_count = t_count + 1
                                        End If

                                    End While
                                Case Else
                                    ' Sorts on column 0 in the order returned by
                                    ' SetColumnSortOrder(0). It is set again on every pass of the
                                    ' pack loop.
                                    GlobalVars.gv_frmSelector.lvw_Products.ListViewItemSorter = _
                                            New lvwProductComparer(0, SetColumnSortOrder(0))
                            End Select

                        Else
                            GlobalVars.gv_frmSelector.lvw_Products.ListViewItemSorter = _
                            New lvwProductComparer(0, SetColumnSortOrder(0))
                        End If

                    End If
                End While
            Else
                Call Writelog("Empty list, No product packs !!")
            End If

            With GlobalVars.gv_frmSelector
                .lvw_Products.EndUpdate()

                Call Writelog("gv_frmSelector.Splitter1.SplitPosition.ToString(): " & .Splitter1.SplitPosition.ToString)

                ' Columns are counted from 1. The first four are sized to their content and any
                ' further column is sized to its header, so a fifth column gets the width of its
                ' header text.
                Dim t_count2 As Integer = 0
                For Each t_col As ColumnHeader In GlobalVars.gv_frmSelector.lvw_Products.Columns
                    t_count2 = t_count2 + 1
                    Select Case t_count2
                        Case 1, 2, 3, 4
                            t_col.AutoResize(ColumnHeaderAutoResizeStyle.ColumnContent)
                        Case Else
                            t_col.AutoResize(ColumnHeaderAutoResizeStyle.HeaderSize)
                    End Select
                Next

                ' Repaints the tree, splitter and list after the rebuild.
                .tvw_Sigle.Refresh()
                .Splitter1.Refresh()
                .lvw_Products.Refresh()
            End With
            Call Writelog(True)
            Call PopLog()
            Return True
        Catch ex As Exception
            Call Terminate.AbEnd(GlobalVars.gv_GlobalData, eAbendStatus.ProgramError, Nothing, Terminate.GetTraceInfos(ex), ex.Message, Nothing)
        End Try
    End Function


    ''' <summary>
    ''' Rebuilds the list rows first and then runs the installed-version pass. This order means the
    ''' check pass works on freshly loaded rows. It returns False if either step fails.
    ''' </summary>
    Public Function ListViewPro_UpdateVinst_Local() As Boolean

        Try
            Call PushLog()
            Call Writelog("ListViewPro_UpdateVinst_Local()")

            If ListviewPro_Load() = False Then
                Call Writelog(False)
                Call PopLog()
                Return False
            End If

            If ListViewPro_UpdateVinst() = False Then
                Call Writelog(False)
                Call PopLog()
                Return False
            End If

            Call Writelog(True)
            Call PopLog()
            Return True

        Catch ex As Exception
            Call Terminate.AbEnd(GlobalVars.gv_GlobalData, eAbendStatus.ProgramError, Nothing, Terminate.GetTraceInfos(ex), ex.Message, Nothing)
        End Try

    End Function

    ''' <summary>
    ''' Builds the dictionary with ListViewPro_BuildList and then passes it to
    ''' ListViewPro_CheckItems. On either failure it pops the log and returns False without logging
    ''' a False result.
    ''' </summary>
    Public Function ListViewPro_UpdateVinst() As Boolean
        Try
            Call PushLog()
            Call Writelog("ListViewPro_UpdateVinst()")
            'popola dizionario con chiave: key di GiPtr.ini e val: IdConcatenato
            Dim t_dictionary As New Hashtable(64)
            ' The Hashtable starts with room for 64 entries and grows if more keys are added.
            If ListViewPro_BuildList(t_dictionary) = False Then
                Call PopLog()
                Return False
            End If

            ' Runs only after the dictionary has been built successfully, because the check step
            ' relies on its contents.
            If ListViewPro_CheckItems(t_dictionary) = False Then
                Call PopLog()
                Return False
            End If

            Call Writelog(True)
            Call PopLog()
            Return True

        Catch ex As Exception
            Call Terminate.AbEnd(GlobalVars.gv_GlobalData, eAbendStatus.ProgramError, Nothing, Terminate.GetTraceInfos(ex), ex.Message, Nothing)
        End Try
    End Function
#End Region


End Module

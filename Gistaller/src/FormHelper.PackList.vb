' Fills the product list view of gv_frmSelector from gv_GlobalData.Product.ProductPacks, sets the
' first check marks and then vets each later check change. ListViewPro_BuildList clears the list,
' resets the shared filter flags and hands every pack enumerator entry to AddOneListViewItem. That
' function takes the filter mode from an installer pack and decides whether each pack is shown.
' Shown packs that SupportFx.Fx_IsInstallRequired accepts have their Tag added to the caller's
' Hashtable. ListViewPro_CheckItems must follow, because it applies that table to the items, ends
' the BeginUpdate that BuildList started, sorts the list and turns validation back on.
' ListViewPro_ItemCheck then accepts, confirms or cancels each check change and stores the result
' in the pack.
#Region " Imports "

Imports Microsoft.VisualBasic.ControlChars

Imports Microsoft.Win32

Imports GisTypeLib.Enums
Imports GisTypeLib.Structures
Imports GisHelperFx.CommonFX
Imports GistCore
Imports GistClient
Imports GistApplicativo
Imports GistServer

#End Region

Partial Module FormHelper
#Region " private variables "

#End Region
#Region " private methods "

    ''' <summary>
    ''' Decides whether the pack at the enumerator's current position belongs in the list and, if
    ''' so, adds it to lvw_Products. The returned m_rtnAddItem has x_key, x_item and x_pack filled
    ''' only when the item was added, and ListViewPro_BuildList tests x_key for that. It reads and
    ''' sets m_SameYear, m_OnlyInstPackMode, m_SameYearPackMode and m_NewPackProcessed, so it relies
    ''' on BuildList resetting them before the first call of a pass.
    ''' </summary>
    Private Function AddOneListViewItem(ByVal p_ipropack As IDictionaryEnumerator _
                                      , ByVal p_listfilter As String) As m_rtnAddItem
        Try : Logging.PushLog() : Logging.Writelog("AddOneListViewItem")

            ' x_key left as Nothing is the "not added" signal for the caller, and x_pack gets a
            ' new pack so it is set even then.
            Dim t_rtn As New m_rtnAddItem : t_rtn.x_item = Nothing : t_rtn.x_key = Nothing
            t_rtn.x_pack = New s__ProductPacking

            ' Only the enumerator's current entry is read; the caller owns MoveNext.
            Dim t_productpack As s__ProductPacking = CType(p_ipropack.Value, s__ProductPacking)
            Dim t_propkey As String = CType(p_ipropack.Key, String)

            Logging.Writelog("key................: " & t_propkey)
            Logging.Writelog("subprod............: " & t_productpack.SubProdotto)
            Logging.Writelog("subprod installer..: " & gv_GlobalData.Product.SubProdottoInstaller)
            Logging.Writelog("ShowOnlyInstPack...: " & t_productpack.ShowOnlyInstPack.ToString)
            Logging.Writelog("Showm_SameYearPack.: " & t_productpack.ShowSameYearPack.ToString)

            ' An installer pack sets the filter mode for every later call in the same pass. Its
            ' key is split on '|', the third field is split on '.', and the first part becomes the
            ' year: a third field of "12.5" gives m_SameYear = 12. A key with fewer than three '|'
            ' fields, or a non-numeric first part, throws and the Catch abends.
            If t_propkey.StartsWith("$AA_installatore_") Then
                Dim t_pkeytok() As String = t_propkey.Split("|"c)
                t_pkeytok = t_pkeytok(2).Split("."c)
                m_SameYear = Convert.ToInt32(t_pkeytok(0))
                Logging.Writelog("assume same year as: " & t_pkeytok(0))
                ' The mode flags come from the installer pack itself, and a later installer key in
                ' the same pass overwrites them and the year.
                m_OnlyInstPackMode = t_productpack.ShowOnlyInstPack
                m_SameYearPackMode = t_productpack.ShowSameYearPack
                m_NewPackProcessed = True
            ElseIf Not m_NewPackProcessed Then
                Logging.Writelog("Ordine di selezione pacchi errato")
                Terminate.AbEnd(gv_GlobalData, eAbendStatus.ProgramError, , , , "Ordine di selezione pacchi errato")
            End If

            ' Valuta se aggiungere item
            Dim t_canadd As Boolean = True

            ' The four branches cover every combination of the two mode flags. Both same-year
            ' branches compare the first '.' field of the pack's V_product with m_SameYear:
            ' V_product "12.7.3" is kept only when m_SameYear is 12. A non-numeric first field
            ' throws and abends.
            If m_OnlyInstPackMode And m_SameYearPackMode Then ' Seleziona una produzione di uno specifico anno
                Logging.Writelog("if #1")
                Logging.Writelog("casem_SameYearPack ")
                Dim t_pkeytok() As String = t_productpack.V_product.Split("."c)
                Logging.Writelog("equal ?: " & t_pkeytok(0) & " " & m_SameYear.ToString())
                t_canadd = t_canadd And Convert.ToInt32(t_pkeytok(0)) = m_SameYear

            ElseIf m_OnlyInstPackMode And Not m_SameYearPackMode Then ' Rilevazione installaotre ultimo anno non è per forze l'installer
                Logging.Writelog("if #2")
                Logging.Writelog("caseOnlyInstPack ")
                ' Keeps only installer-keyed packs that have ShowOnlyInstPack set themselves.
                t_canadd = t_canadd And t_propkey.StartsWith("$AA_installatore_") And t_productpack.ShowOnlyInstPack

            ElseIf Not m_OnlyInstPackMode And m_SameYearPackMode Then ' Seleziona produzioni dello stesso anno del pack
                Logging.Writelog("if #3")
                Logging.Writelog("casem_SameYearPack ")
                Dim t_pkeytok() As String = t_productpack.V_product.Split("."c)
                Logging.Writelog("equal ?: " & t_pkeytok(0) & " " & m_SameYear.ToString())
                t_canadd = t_canadd And Convert.ToInt32(t_pkeytok(0)) = m_SameYear

            ElseIf Not m_OnlyInstPackMode And Not m_SameYearPackMode Then ' caso non installazione prima volta su macchina
                ' 20070527 Installazione normale supporta multi componenti selezionabili
                Logging.Writelog("if #4")
                ' Normal mode needs both conditions. The key must start with the list filter
                ' (ProductPfxKey or the installer prefix) or with the installer prefix, and the
                ' pack's SubProdotto must equal SubProdottoInstaller.
                t_canadd = t_canadd And (t_propkey.StartsWith(p_listfilter) Or t_propkey.StartsWith("$AA_installatore_")) _
                                    And t_productpack.SubProdotto = gv_GlobalData.Product.SubProdottoInstaller
            Else
                Logging.Writelog("[>>>ERROR<<<] Impossibile applicare filtro selezione listview")
                Terminate.AbEnd(gv_GlobalData, eAbendStatus.ProgramError, , , , "Impossibile applicare filtro selezione listview")
            End If


            ' Aggiungi item in listview
            Dim t_listitem As New ListViewItem
            If t_canadd Then
                Logging.Writelog("YES, add item")

                ' In maintenance mode the caption is the fixed product name, not the pack name.
                ' For a GistallerProduct other than Gidesk or Giserver, the blank item created
                ' above is kept, so its first column is empty.
                If gv_GlobalData.Modes.GistallerType = e__GistallerType.GistallerForMaint Then
                    Select Case gv_GlobalData.Product.GistallerProduct
                        Case e__GistallerProduct.Gidesk : t_listitem = New ListViewItem("GiDesk", 0)
                        Case e__GistallerProduct.Giserver : t_listitem = New ListViewItem("giserver", 0)
                    End Select
                Else
                    t_listitem = New ListViewItem(t_productpack.Name, 0)
                End If

                ' Columns are name, version, minimum versions with square brackets removed, then
                ' pack date. The Tag holds the ProductPacks key. ListViewPro_CheckItems and
                ' ListViewPro_ItemCheck use it to find the pack again, and BuildList adds it to
                ' the checked-items table.
                With t_listitem
                    .SubItems.Add(t_productpack.V_product.Trim)
                    .SubItems.Add(t_productpack.V_Minime.Replace("[", String.Empty).Replace("]", String.Empty))
                    .SubItems.Add(t_productpack.GiornoPack_s)
                    .Tag = t_propkey

                End With
                ' The item is added unchecked whether or not the caller later marks it; check
                ' states are applied afterwards by ListViewPro_CheckItems.
                gv_frmSelector.lvw_Products.Items.Add(t_listitem)

                t_rtn.x_key = t_propkey
                t_rtn.x_pack = t_productpack
                t_rtn.x_item = t_listitem

            Else
                Logging.Writelog("NO, do not add item")
            End If

            ' Pops the log level pushed on entry before returning the result.
            Logging.Writelog(Boolean.TrueString) : Logging.PopLog()
            Return t_rtn
        Catch ex As Exception
            ' Any exception, including a failed key or version parse above, is reported through
            ' Terminate.AbEnd with its trace.
            Terminate.AbEnd(gv_GlobalData, eAbendStatus.ProgramError, , Terminate.GetTraceInfos(ex), ex.Message)
            Return Nothing
        End Try
    End Function

#End Region
#Region " public methods "
    ' da V03.50.32
    Public Function ListViewPro_BuildList(ByRef p_checkeditems As Hashtable) As Boolean
        ' Rebuilds the list from scratch. It fills p_checkeditems with the Tag of each shown pack
        ' that Fx_IsInstallRequired accepts, except packs found only in the update history folder.
        ' The list is still inside BeginUpdate when this returns, so ListViewPro_CheckItems must
        ' be called next to apply the checks and call EndUpdate. DependencyReport is emptied first
        ' so it holds only this pass's notes.
        Try : Logging.PushLog() : Logging.Writelog("ListViewPro_BuildList()")
            gv_GlobalData.UIforms.DependencyReport = String.Empty
            ' Validation stays off until ListViewPro_CheckItems finishes. Until then, check
            ' changes that reach ListViewPro_ItemCheck's general branch are stored without
            ' confirmation prompts.
            gv_GlobalData.UIforms.IsListViewPro_ValidateEnabled = False

            ' Aggiornamento listview
            '---------------------------------------------------------------------------
            gv_frmSelector.lvw_Products.BeginUpdate()
            gv_frmSelector.lvw_Products.Items.Clear()

            ' V_Installata of the GIS being installed is the version every pack is judged against,
            ' and it is also passed to ShowStatusBar.
            Dim t_installedversion As s__Version = gv_GlobalData.ActiveGIS.InfoSiglaToInstall.V_Installata

            ' Filtro selezione listview
            Dim t_listfilter As String
            ' An empty or blank ProductPfxKey falls back to the installer prefix, so in normal
            ' mode only installer-keyed packs pass the prefix test.
            If gv_GlobalData.Product.ProductPfxKey.Trim.Length = 0 Then
                t_listfilter = "$AA_installatore_"
            Else
                t_listfilter = gv_GlobalData.Product.ProductPfxKey
            End If

            Logging.Writelog("filtro: " & t_listfilter)

            ShowStatusBar(t_installedversion)
            ' Counter handed to every Fx_IsInstallRequired call of this pass, starting at zero.
            Dim t_cumulatepackaging As Integer = 0

            ' Reset before enumerating, so AddOneListViewItem abends unless an installer pack
            ' comes before any other pack in this pass.
            m_OnlyInstPackMode = False
            m_SameYearPackMode = False
            m_NewPackProcessed = False

            Dim t_enumpacks As IDictionaryEnumerator
            Dim t_choise As m_rtnAddItem
            '---------------------------------------------------------------------------
            ' Crea AutoListViewItem a partire dal singolo item
            ' del listview per cui ha settato la property Autoadd = TRUE
            '---------------------------------------------------------------------------

            t_enumpacks = gv_GlobalData.Product.ProductPacks.GetEnumerator()
            ' Each pack goes through AddOneListViewItem, and only packs it actually added (x_key
            ' set) are tested with Fx_IsInstallRequired.
            Do While t_enumpacks.MoveNext
                t_choise = AddOneListViewItem(t_enumpacks, t_listfilter)
                If t_choise.x_key IsNot Nothing Then

                    Logging.Writelog("valuta Fx_IsInstallRequired del packaging: " & t_choise.x_pack.V_product)
                    If SupportFx.Fx_IsInstallRequired(t_installedversion _
                                                      , t_choise.x_pack _
                                                      , t_cumulatepackaging _
                                                      , gv_GlobalData.UIforms.DependencyReport) Then

                        ' A required pack found only in the update history folder is shown but
                        ' never pre-checked, and the reason is appended to DependencyReport.
                        If t_choise.x_pack.ContainerIsFolderGisUpdates Then
                            Logging.Writelog("SI ma è nello storico, add checked impossibile per: " & t_choise.x_item.Tag.ToString)
                            gv_GlobalData.UIforms.DependencyReport &=
                                ControlChars.NewLine &
                                "La versione " & t_choise.x_pack.V_product & " non è presente nell'installatore per cui non è selezionabile." &
                                ControlChars.NewLine
                        Else
                            ' The Tag, which is the pack key, is the entry ListViewPro_CheckItems
                            ' looks up. Hashtable.Add throws if that key is already in the table,
                            ' and the Catch then abends.
                            Logging.Writelog("SI, add checked: " & t_choise.x_item.Tag.ToString)
                            ' Aggiorna collezione che contiene i pacchi selezionati
                            p_checkeditems.Add(t_choise.x_item.Tag.ToString, True)

                            ' LISTVIEW AUTOLISTVIEWITEM --------------------------- BEGIN
                            ' Aggiunge gli autoadditem ma li aggiunge senza check perchè li chekka 
                            ' il metodo applyrules-validate-loaddata
                            ' se lo facessi qua, se annullassi il validate sarebbero spuri
                            If gv_GlobalData.Modes.GistallerType = e__GistallerType.GistallerForMaint Then
                                ' For Gidesk or Giserver in maintenance mode, each auto item of
                                ' every pack whose ListViewShowCondition is true is added
                                ' unchecked. This inner pass runs again for each pack that reaches
                                ' this branch.
                                Select Case gv_GlobalData.Product.GistallerProduct
                                    Case e__GistallerProduct.Gidesk, e__GistallerProduct.Giserver
                                        ' The inner pass has its own enumerator, so the outer loop
                                        ' goes on with the packs after this one.
                                        Dim t_allpacks As IDictionaryEnumerator = gv_GlobalData.Product.ProductPacks.GetEnumerator()

                                        Logging.Writelog("Enum all packs...")

                                        Do While t_allpacks.MoveNext
                                            Logging.Writelog("Adding all AutoListViewItems as UNchecked ")
                                            Dim t_productpack As s__ProductPacking = CType(t_allpacks.Value, s__ProductPacking)

                                            ' ListViewPro_CheckItems later looks the auto item up
                                            ' in this dictionary by its InstallManager value,
                                            ' taken from the Tag.
                                            Dim t_AutoItems As IDictionaryEnumerator = t_productpack.ListaAutoListViewItem.GetEnumerator()

                                            Do While t_AutoItems.MoveNext
                                                Dim t_autolistviewitem As s__AutoListViewItem = CType(t_AutoItems.Value, s__AutoListViewItem)

                                                ' The show condition is evaluated against the
                                                ' current global data each time the inner pass runs.
                                                Dim t_canshow As Boolean = CoreSupportFx.EvaluateCondition(gv_GlobalData, t_autolistviewitem.ListViewShowCondition)
                                                Logging.Writelog("t_canshow: " & t_canshow.ToString)

                                                ' ListviewItem
                                                If t_canshow Then
                                                    ' Columns match the pack rows: description, version,
                                                    ' minimum version and date.
                                                    Dim t_listitem As New ListViewItem(t_autolistviewitem.Desc.Trim, 0)
                                                    t_listitem.SubItems.Add(t_autolistviewitem.Versione.Trim)
                                                    t_listitem.SubItems.Add(t_autolistviewitem.Minima)
                                                    t_listitem.SubItems.Add(t_autolistviewitem.Data)
                                                    ' The tag packs three fields separated by
                                                    ' Char.MinValue: the "@utoitem" marker, the
                                                    ' InstallManager name and the key of the pack
                                                    ' that holds the auto item. ListViewPro_CheckItems
                                                    ' splits on the same character, so neither the
                                                    ' name nor the key may contain it.
                                                    t_listitem.Tag = "@utoitem" & Char.MinValue _
                                                                                 & t_autolistviewitem.InstallManager & Char.MinValue _
                                                                                 & CStr(t_allpacks.Key)
                                                    gv_frmSelector.lvw_Products.Items.Add(t_listitem)
                                                End If

                                            Loop
                                        Loop
                                    Case Else
                                        ' Do nothing
                                End Select
                            End If
                            ' LISTVIEW AUTOLISTVIEWITEM --------------------------- END
                        End If
                    Else
                        ' Shown but not required, so the item stays in the list with no entry in
                        ' p_checkeditems.
                        Logging.Writelog("NO, add checked: " & t_choise.x_item.Tag.ToString)
                    End If
                End If
            Loop
            Logging.Writelog(Boolean.TrueString) : Logging.PopLog() : Return True
        Catch ex As Exception
            Terminate.AbEnd(gv_GlobalData, eAbendStatus.ProgramError, , Terminate.GetTraceInfos(ex), ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' Applies p_checkeditems to every list item. An item is checked and selected when its Tag is a
    ''' key in the table, and unchecked and deselected otherwise; the matching pack or auto item
    ''' gets the same selection flags. It then closes the BeginUpdate from ListViewPro_BuildList,
    ''' sorts the list and re-enables validation, so it is the second half of every build.
    ''' </summary>
    Public Function ListViewPro_CheckItems(ByRef p_checkeditems As Hashtable) As Boolean
        Try : Logging.PushLog() : Logging.Writelog("ListViewPro_CheckItems()")

            ' Seleziona gli item checked
            ' NOTA BENE, non effettua nessun ceck, il parametro di ingresso deve essere adeguatamento verificato prima di entrare nella funzione.
            ' es utilizzo: capitato con multiselper onetime
            '---------------------------------------------------------------------------
            Dim t_itemsel As ListViewItem
            Dim t_subitem As ListViewItem.ListViewSubItem

            ' Seleziona gli item checked
            Dim t_count As Integer
            ' 20060629
            For t_count = 0 To gv_frmSelector.lvw_Products.Items.Count - 1
                t_itemsel = gv_frmSelector.lvw_Products.Items(t_count)
                ' SubItems(0) is the item's own first-column text and is used only for logging.
                t_subitem = t_itemsel.SubItems(0)

                ' Chiave dizionario vbdata
                Dim t_packkey As String = CType(t_itemsel.Tag, String)
                Logging.Writelog("packkey: " & t_packkey)

                ' An auto item carries the three-part Tag built in ListViewPro_BuildList: field 1
                ' is the InstallManager name and field 2 the owning pack key. A Tag with fewer
                ' than three parts throws at the logging below and abends.
                If t_packkey.StartsWith("@utoitem") Then
                    Logging.Writelog("Is an AutoListViewItem")
                    Dim t_pkeytok() As String = t_packkey.Split(Char.MinValue)
                    Logging.Writelog("t_pkeytok(0)_tag: " & t_pkeytok(0))
                    Logging.Writelog("t_pkeytok(1)_fil: " & t_pkeytok(1))
                    Logging.Writelog("t_pkeytok(2)_pro: " & t_pkeytok(2))

                    ' Aggiorna vbdata 
                    '---------------------------------------------------------------------------
                    If Not gv_GlobalData.Product.ProductPacks.ContainsKey(t_pkeytok(2)) Then
                        MsgBox("Componente da installare assente nell'elenco: " & t_pkeytok(2), MsgBoxStyle.Critical)
                        Logging.Writelog(Boolean.FalseString) : Logging.PopLog() : Return False
                    End If

                    Dim t_productpack As s__ProductPacking
                    t_productpack = CType(gv_GlobalData.Product.ProductPacks.Item(t_pkeytok(2)), s__ProductPacking)

                    If Not t_productpack.ListaAutoListViewItem.ContainsKey(t_pkeytok(1)) Then
                        MsgBox("Componente da installare assente nell'elenco: " & t_pkeytok(1), MsgBoxStyle.Critical)
                        Logging.Writelog(Boolean.FalseString) : Logging.PopLog() : Return False
                    End If

                    Dim t_autolistviewitems As s__AutoListViewItem
                    t_autolistviewitems = CType(t_productpack.ListaAutoListViewItem.Item(t_pkeytok(1)), s__AutoListViewItem)
                    '---------------------------------------------------------------------------
                    Logging.Writelog("Found autoadditem..: " & t_pkeytok(1))
                    ' Membership is tested with the full auto-item Tag, so the caller's table must
                    ' use that same format for auto items; ListViewPro_BuildList adds only plain
                    ' pack keys.
                    If p_checkeditems.ContainsKey(t_itemsel.Tag.ToString) Then
                        Logging.Writelog("Checked " & t_subitem.Text)
                        gv_frmSelector.lvw_Products.Items(t_count).Selected = True
                        gv_frmSelector.lvw_Products.Items(t_count).Checked = True
                        t_autolistviewitems.IsSelected = True
                    Else
                        Logging.Writelog("UNchecked " & t_subitem.Text)
                        gv_frmSelector.lvw_Products.Items(t_count).Selected = False
                        gv_frmSelector.lvw_Products.Items(t_count).Checked = False
                        t_autolistviewitems.IsSelected = False
                    End If
                    ' The changed auto item is stored back into its pack, and the pack back into
                    ' ProductPacks, under the same keys.
                    t_productpack.ListaAutoListViewItem(t_pkeytok(1)) = t_autolistviewitems
                    gv_GlobalData.Product.ProductPacks(t_pkeytok(2)) = t_productpack
                Else
                    Logging.Writelog("Is a StandardItem")
                    ' A missing pack key for a standard item ends the loop, not the function.
                    ' Remaining items keep their current check state, and the list is still
                    ' closed, sorted and validation turned on.
                    If Not gv_GlobalData.Product.ProductPacks.ContainsKey(t_packkey) Then
                        MsgBox("Aggiornamento check, impossibile accedere al pacco: " & t_packkey, MsgBoxStyle.Exclamation)
                        Exit For
                    End If

                    Dim t_productPack As s__ProductPacking
                    t_productPack = CType(gv_GlobalData.Product.ProductPacks.Item(t_packkey), s__ProductPacking)

                    Logging.Writelog("subitem: " & t_subitem.Text)
                    If p_checkeditems.ContainsKey(t_itemsel.Tag.ToString) Then
                        Logging.Writelog("Checked " & t_subitem.Text)
                        gv_frmSelector.lvw_Products.Items(t_count).Selected = True
                        gv_frmSelector.lvw_Products.Items(t_count).Checked = True

                        ' Both flags are set to the same value here. ListViewPro_ItemCheck later
                        ' treats any difference between IsSelectedManual and
                        ' IsSelectedAutoConfigure as a user change from this baseline.
                        t_productPack.IsSelectedManual = True
                        t_productPack.IsSelectedAutoConfigure = True

                    Else
                        Logging.Writelog("UNchecked " & t_subitem.Text)
                        gv_frmSelector.lvw_Products.Items(t_count).Selected = False
                        gv_frmSelector.lvw_Products.Items(t_count).Checked = False

                        t_productPack.IsSelectedManual = False
                        t_productPack.IsSelectedAutoConfigure = False

                    End If
                    gv_GlobalData.Product.ProductPacks(t_packkey) = t_productPack
                End If
            Next

            Dim t_frmselector As frm_Selector = gv_frmSelector
            With t_frmselector
                ' Ends the BeginUpdate opened in ListViewPro_BuildList.
                .lvw_Products.EndUpdate()
                ' Assigning a sorter makes the ListView sort at once, here on column 0 in the
                ' order SetColumnSortOrder(0) returns.
                .lvw_Products.ListViewItemSorter = New lvwProductComparer(0, SetColumnSortOrder(0))

                .tvw_Sigle.Refresh()

                .Splitter1.Refresh()

                .lvw_Products.Refresh()
            End With
            ' Turned on only after every item has its check state. While those states were being
            ' set, ListViewPro_ItemCheck's general branch stored changes without prompting.
            gv_GlobalData.UIforms.IsListViewPro_ValidateEnabled = True

            Logging.Writelog(Boolean.TrueString) : Logging.PopLog() : Return True
        Catch ex As Exception
            Terminate.AbEnd(gv_GlobalData, eAbendStatus.ProgramError, , Terminate.GetTraceInfos(ex), ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' Handles one pending check change on lvw_Products and returns True when the change is
    ''' accepted and stored in the pack. On rejection it sets NewValue back to CurrentValue, which
    ''' cancels the change in the ItemCheckEventArgs, and it resets IsSelectedManual to
    ''' IsSelectedAutoConfigure. Tests run in this order: auto items are delegated, update-history
    ''' packs are refused, unchecking a maintenance pack is refused, and finally the mode decides
    ''' whether to ask for confirmation.
    ''' </summary>
    Public Function ListViewPro_ItemCheck(ByVal p_event As System.Windows.Forms.ItemCheckEventArgs) As Boolean
        Try : Logging.PushLog() : Logging.Writelog("ListViewPro_ItemCheck")

            ' Set flag user-modify item
            Dim t_productPack As s__ProductPacking

            ' p_event.Index is the row being changed, and its Tag tells whether it is a pack or an
            ' auto item.
            Dim t_itemsel As ListViewItem = gv_frmSelector.lvw_Products.Items(p_event.Index)
            Dim t_subitem As ListViewItem.ListViewSubItem = t_itemsel.SubItems(0)
            Dim t_IsVersioneInstallatore As Boolean

            ' Chiave dizionario vbdata
            Dim t_packkey As String = t_itemsel.Tag.ToString
            If t_packkey.StartsWith("@utoitem") Then
                Logging.Writelog("Is an AutoListViewItem")
                ' Auto items are judged by ListViewPro_ItemCheck_AutoListViewItem with the same
                ' event, and a False result cancels the check change.
                If Not ListViewPro_ItemCheck_AutoListViewItem(p_event) Then
                    t_productPack.IsSelectedManual = t_productPack.IsSelectedAutoConfigure
                    t_itemsel.Checked = t_productPack.IsSelectedAutoConfigure
                    p_event.NewValue = p_event.CurrentValue
                    Logging.Writelog(Boolean.FalseString) : Logging.PopLog() : Return False
                Else
                    Logging.Writelog(Boolean.TrueString) : Logging.PopLog() : Return True
                End If
            Else


                ' Aggiorna vbdata 
                '---------------------------------------------------------------------------
                If Not gv_GlobalData.Product.ProductPacks.ContainsKey(t_packkey) Then
                    ' An unknown key returns False without touching NewValue, so the check change
                    ' itself still takes effect.
                    MsgBox("Componente da installare assente nell'elenco: " & t_packkey, MsgBoxStyle.Critical)
                    Logging.Writelog(Boolean.FalseString) : Logging.PopLog() : Return False
                End If

                Logging.Writelog("trovata key: " & t_packkey)
                t_productPack = CType(gv_GlobalData.Product.ProductPacks.Item(t_packkey), s__ProductPacking)
                Logging.Writelog("pack    : " & t_productPack.DirProdotto & " " & t_productPack.V_product)
                Logging.Writelog("selected: " & t_productPack.IsSelectedManual.ToString)
                Logging.Writelog("ContainerIsFolderGistaller : " & t_productPack.ContainerIsFolderGistaller.ToString)
                Logging.Writelog("ContainerIsFolderGisUpdates: " & t_productPack.ContainerIsFolderGisUpdates.ToString)


                ' Packs found only in the update history folder can never be checked or unchecked
                ' by the user. ListViewPro_BuildList also leaves them unchecked and notes them in
                ' DependencyReport.
                If t_productPack.ContainerIsFolderGisUpdates Then
                    MsgBox("La versione selezionata non è presente nell'installatore.", MsgBoxStyle.Exclamation)
                    ' A rejection restores the auto-configured state, sets the item's check to
                    ' match and puts CurrentValue back into NewValue. The same three steps recur
                    ' in each rejection below.
                    t_productPack.IsSelectedManual = t_productPack.IsSelectedAutoConfigure
                    t_itemsel.Checked = t_productPack.IsSelectedAutoConfigure
                    p_event.NewValue = p_event.CurrentValue
                    Logging.Writelog(Boolean.FalseString) : Logging.PopLog() : Return False
                End If

                '20051108 
                Logging.Writelog("t_productpack.Gistallertype: " & t_productPack.Gistallertype.ToString)
                Logging.Writelog("p_event.NewValue...........: " & p_event.NewValue.ToString)
                ' A pack built for maintenance can never be unchecked. The change is forced to
                ' Checked rather than back to CurrentValue.
                If (t_productPack.Gistallertype = e__GistallerType.GistallerForMaint _
                    And p_event.NewValue = CheckState.Unchecked) Then
                    Logging.Writelog("Non è possibile deselezionare questo prodotto.")
                    MsgBox("Non è possibile deselezionare questo prodotto.", MsgBoxStyle.Exclamation)
                    t_productPack.IsSelectedManual = t_productPack.IsSelectedAutoConfigure
                    t_itemsel.Checked = True
                    p_event.NewValue = CheckState.Checked
                    Logging.Writelog(Boolean.FalseString) : Logging.PopLog() : Return False
                End If

                ' From here IsSelectedManual holds the requested state, while
                ' IsSelectedAutoConfigure keeps the value set by ListViewPro_CheckItems. A
                ' difference between the two means the user departs from the default.
                If p_event.NewValue = CheckState.Checked Then
                    t_productPack.IsSelectedManual = True
                Else
                    t_productPack.IsSelectedManual = False
                End If

                Select Case gv_GlobalData.Modes.GistallerType

                    ' In maintenance and Zlmgr modes any change that got this far is stored
                    ' without confirmation.
                    Case e__GistallerType.GistallerForMaint, e__GistallerType.GistallerForZlmgr
                        Logging.Writelog("gv_GlobalData.Modes.GistallerType: " & gv_GlobalData.Modes.GistallerType.ToString)
                        Logging.Writelog("check on..: " & t_packkey & " - " & t_productPack.GiornoPack_s)
                        Logging.Writelog("checkvalue: " & t_productPack.IsSelectedManual.ToString)
                        Logging.Writelog("return")
                        gv_GlobalData.Product.ProductPacks.Item(t_packkey) = t_productPack
                        Logging.Writelog(Boolean.TrueString) : Logging.PopLog() : Return True

                    ' In the other modes, while validation is off (from ListViewPro_BuildList
                    ' until the end of ListViewPro_CheckItems), the change is stored at once
                    ' without prompts.
                    Case Else
                        ' Non sto aggiornando l'interfaccia e quindi è il programma che automaticamente 
                        ' cambia il check di qualche componente.. NON deve intervenire
                        If Not gv_GlobalData.UIforms.IsListViewPro_ValidateEnabled Then
                            Logging.Writelog("gv_GlobalData.UIforms.IsListViewPro_ValidateEnabled: " & gv_GlobalData.UIforms.IsListViewPro_ValidateEnabled.ToString)
                            Logging.Writelog("check on..: " & t_packkey & " - " & t_productPack.GiornoPack_s)
                            Logging.Writelog("checkvalue: " & t_productPack.IsSelectedManual.ToString)
                            Logging.Writelog("return")
                            gv_GlobalData.Product.ProductPacks.Item(t_packkey) = t_productPack
                            Logging.Writelog(Boolean.TrueString) : Logging.PopLog() : Return True
                        End If

                        ' Gestione caso modifica del check sulla versione installatore
                        '---------------------------------------------------------------------------
                        t_IsVersioneInstallatore = t_productPack.V_product.Trim = CFX_Ver2String(gv_GlobalData.ActiveGIS.InfoSiglaToInstall.V_Installata).Trim

                        ' A pack whose trimmed V_product equals the trimmed V_Installata string
                        ' gets one critical Yes/No prompt, defaulting to No, only when the new
                        ' state differs from IsSelectedAutoConfigure. Answering No cancels the
                        ' change. For example, V_product " 3.1 " matches a version string "3.1"
                        ' after trimming.
                        If t_IsVersioneInstallatore Then
                            Select Case True
                                Case t_IsVersioneInstallatore

                                    Dim strqst As String = String.Empty

                                    strqst = strqst & "La modifica della selezione standard dei programmi da installare può portare ad errori nell'applicativo GIS." & ControlChars.NewLine

                                    strqst = strqst & "Confermi la selezione diversa da quella predefinta ?"

                                    If t_productPack.IsSelectedManual <> t_productPack.IsSelectedAutoConfigure Then
                                        ' modifica rispetto stato precedente
                                        If MsgBox(strqst, MsgBoxStyle.Critical + MsgBoxStyle.YesNo + MsgBoxStyle.DefaultButton2 + MsgBoxStyle.SystemModal) = MsgBoxResult.No Then
                                            t_productPack.IsSelectedManual = t_productPack.IsSelectedAutoConfigure
                                            t_itemsel.Checked = t_productPack.IsSelectedAutoConfigure
                                            p_event.NewValue = p_event.CurrentValue
                                            Logging.Writelog(Boolean.FalseString) : Logging.PopLog() : Return False
                                        End If
                                    End If

                            End Select

                        Else ' not t_IsVersioneInstallatore

                            ' For other packs, leaving the default asks for confirmation only when
                            ' the pack is in the installer folder. After a Yes, DoCpn must also
                            ' return True, or the change is cancelled.
                            If t_productPack.IsSelectedManual <> t_productPack.IsSelectedAutoConfigure Then
                                If t_productPack.ContainerIsFolderGistaller Then
                                    ' controllo reale installazione..

                                    Select Case t_productPack.IsSelectedAutoConfigure

                                        ' IsSelectedAutoConfigure False means the user is adding
                                        ' the pack, and True means removing it. Both paths cancel
                                        ' on No or on a False from DoCpn.
                                        Case False ' Scelta di aggiungere
                                            If MsgBox("Confermi la modifica della selezione del prodotto presente nell'installatore ?", _
                                                      MsgBoxStyle.YesNo + MsgBoxStyle.Question + MsgBoxStyle.DefaultButton2) = MsgBoxResult.No Then
                                                t_productPack.IsSelectedManual = t_productPack.IsSelectedAutoConfigure
                                                t_itemsel.Checked = t_productPack.IsSelectedAutoConfigure
                                                p_event.NewValue = p_event.CurrentValue
                                                Logging.Writelog(Boolean.FalseString) : Logging.PopLog() : Return False
                                            Else
                                                If Not DoCpn() Then
                                                    t_productPack.IsSelectedManual = t_productPack.IsSelectedAutoConfigure
                                                    t_itemsel.Checked = t_productPack.IsSelectedAutoConfigure
                                                    p_event.NewValue = p_event.CurrentValue
                                                    Logging.Writelog(Boolean.FalseString) : Logging.PopLog() : Return False
                                                End If
                                            End If

                                        Case True ' Scelta di togliere

                                            If MsgBox("Confermi la deselezione del prodotto presente nell'installatore ?", _
                                                  MsgBoxStyle.YesNo + MsgBoxStyle.Question + MsgBoxStyle.DefaultButton2) = MsgBoxResult.No Then
                                                t_productPack.IsSelectedManual = t_productPack.IsSelectedAutoConfigure
                                                t_itemsel.Checked = t_productPack.IsSelectedAutoConfigure
                                                p_event.NewValue = p_event.CurrentValue
                                                Logging.Writelog(Boolean.FalseString) : Logging.PopLog() : Return False
                                            Else
                                                If Not DoCpn() Then
                                                    t_productPack.IsSelectedManual = t_productPack.IsSelectedAutoConfigure
                                                    t_itemsel.Checked = t_productPack.IsSelectedAutoConfigure
                                                    p_event.NewValue = p_event.CurrentValue
                                                    Logging.Writelog(Boolean.FalseString) : Logging.PopLog() : Return False

                                                End If
                                            End If

                                    End Select

                                End If

                                If t_productPack.ContainerIsFolderGisUpdates Then
                                    MsgBox("Non è possibile modificare la selezione di questa release.", MsgBoxStyle.Exclamation)
                                    t_productPack.IsSelectedManual = t_productPack.IsSelectedAutoConfigure
                                    t_itemsel.Checked = t_productPack.IsSelectedAutoConfigure
                                    p_event.NewValue = p_event.CurrentValue
                                    Logging.Writelog(Boolean.FalseString) : Logging.PopLog() : Return False
                                End If
                            End If

                        End If

                End Select

                ' Every accepted path of the general branch ends here and stores the updated pack
                ' under its key.
                gv_GlobalData.Product.ProductPacks.Item(t_packkey) = t_productPack
                Logging.Writelog("new state is")
                Logging.Writelog("check on..: " & t_packkey & " - " & t_productPack.GiornoPack_s)
                Logging.Writelog("checkvalue: " & t_productPack.IsSelectedManual.ToString)
                Logging.Writelog(Boolean.TrueString) : Logging.PopLog() : Return True
            End If

        Catch ex As Exception
            Terminate.AbEnd(gv_GlobalData, eAbendStatus.ProgramError, , Terminate.GetTraceInfos(ex), ex.Message)
        End Try
    End Function

#End Region

End Module

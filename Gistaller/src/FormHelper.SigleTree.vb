' Drives the selector form's product list and its tree of sigle, keeping gv_GlobalData in step
' with what the user sees. When a product row is checked, the code finds its pack and item through
' keys packed in the row's Tag. It then stores the new selection and updates the set of selected
' install groups. Tree building clears the tree and inserts a root node held in m_root, then the
' other routines add the "$new" or "$all" action nodes and the sigle read from the server list
' file. Sigle are added in order of their lowercased names. Each routine hands any exception to
' Terminate.AbEnd.
Imports System.Collections.Generic
Imports System.IO
Imports GistCore
Imports GistCore.Logging
Imports GisHelperFx.modUpdate
Imports GistCore.SharedFuncs
Imports GistCore.SharedVars
Imports GisTypeLib.Enums
Imports GisTypeLib.Structures
Imports GisHelperFx.modDownload
Imports GisHelperFx.modInterop
Imports GisHelperFx.modShared
Imports GisHelperFx.modSysFile
Imports GistServer.modSW

Partial Module FormHelper

    'Cpn
    Private Function DoCpn() As Boolean
        ' Shows frm_Request modally and returns True once it closes; any failure goes to AbEnd and
        ' the function returns False.
        Try
            Dim t_req As New frm_Request
            ' The right shift keeps only the top bits of each global bias before the offsets of +3
            ' and -3 are applied; for example an xBias of 134217728 (2^27) shifts to 2 and becomes
            ' 5.
            t_req.xBias = (gv_GlobalData.xBias >> 26) + 3
            t_req.yBias = (gv_GlobalData.yBias >> 26) - 3
            Logging.Writelog("gv_GlobalData.xBias:" & gv_GlobalData.xBias.ToString)
            Logging.Writelog("gv_GlobalData.yBias:" & gv_GlobalData.yBias.ToString)
            Logging.Writelog("t_req.xBias:" & t_req.xBias.ToString)
            Logging.Writelog("t_req.yBias:" & t_req.yBias.ToString)
            t_req.ShowDialog()
            t_req.Dispose() ' Disposed here: under Mono a dialog left to the finalizer ends the process.
            Return True
        Catch ex As Exception
            Terminate.AbEnd(gv_GlobalData, eAbendStatus.ProgramError, Nothing, Terminate.GetTraceInfos(ex), ex.Message)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Runs for an ItemCheck event, which WinForms raises before the new state is applied. It
    ''' returns False after a message box when the pack or item is unknown or the current OS is
    ''' excluded, and True once the selection and its install group are recorded. If AbEnd returns,
    ''' the Catch falls through and the function yields the default False.
    ''' </summary>
    Public Function ListViewPro_ItemCheck_AutoListViewItem(ByVal p_event As ItemCheckEventArgs) As Boolean
        Try
            PushLog()
            Writelog("ListViewPro_ItemCheck_AutoListViewItem")

            ' p_event.Index is the position of the row in lvw_Products.Items, so the row is read
            ' from the list rather than from the event.
            Dim t_item As ListViewItem = gv_frmSelector.lvw_Products.Items.Item(p_event.Index)

            Dim t_item0 As ListViewItem.ListViewSubItem = t_item.SubItems(0)

            'chiave di gestione  (tag + descrizione + key)
            'P==>Punto Fisso|Punto Fisso|attivo 
            'G==>GisteUtilities|GisteUtilities|attivo

            Dim t_pkeytok() As String
            Dim t_AutoListViewItem As New s__AutoListViewItem

            Dim t_ProductPacking As New s__ProductPacking

            ' New Char(0) {} is a one-element array holding the null character, so the Tag is
            ' split on Chr(0). Field 1 keys the item in ListaAutoListViewItem and field 2 keys the
            ' pack in ProductPacks. A Tag with fewer than three fields throws on the index and
            ' ends in AbEnd.
            t_pkeytok = t_item.Tag.ToString.Split(New Char(0) {})
            Writelog("t_pkeytok(0)_tag: " & t_pkeytok(0))
            Writelog("t_pkeytok(1)_des: " & t_pkeytok(1))
            Writelog("t_pkeytok(2)_pro: " & t_pkeytok(2))

            ' The pack key is checked before the item key inside that pack, so the Item lookups
            ' that follow cannot miss.
            If gv_GlobalData.Product.ProductPacks.ContainsKey(t_pkeytok(2)) = False Then
                MsgBox("Componente da installare assente nell'elenco: " & t_pkeytok(2), vbOKOnly + vbCritical)
                Writelog(Boolean.FalseString)
                PopLog()
                Return False
            End If

            t_ProductPacking = gv_GlobalData.Product.ProductPacks.Item(t_pkeytok(2))

            If t_ProductPacking.ListaAutoListViewItem.ContainsKey(t_pkeytok(1)) = False Then
                MsgBox("Componente da installare assente nell'elenco: " & t_pkeytok(1), vbOKOnly + vbCritical)
                Writelog(Boolean.FalseString)
                PopLog()
                Return False
            End If

            t_AutoListViewItem = t_ProductPacking.ListaAutoListViewItem.Item(t_pkeytok(1))

            Writelog("Found autoadditem: " & t_pkeytok(1))

            Writelog("t_AutoListViewItem.ListViewUnsupportedOS.ToUpper: " & t_AutoListViewItem.ListViewUnsupportedOS.ToUpper)
            ' Case-insensitive substring test: the item is refused when the current OS label
            ' appears anywhere in its ListViewUnsupportedOS text, e.g. a label "XP" inside
            ' "XP;2000".
            If t_AutoListViewItem.ListViewUnsupportedOS.ToUpper.IndexOf( _
            gv_GlobalData.SetupInfos.OSinfo.szOSlabel.ToUpper) >= 0 Then
                MsgBox(t_AutoListViewItem.Desc & _
                " non può essere installato in questa versione di Windows.", MsgBoxStyle.Exclamation)
                Writelog(Boolean.FalseString)
                PopLog()
                Return False
            End If

            Writelog("IsSelected (pre)...: " & t_AutoListViewItem.IsSelected.ToString)
            ' Only CheckState.Checked counts as selected; Unchecked and Indeterminate both clear
            ' IsSelected.
            t_AutoListViewItem.IsSelected = (p_event.NewValue = CheckState.Checked)
            Writelog("IsSelected (post)..: " & t_AutoListViewItem.IsSelected.ToString)
            ' The changed item is stored back under its key, and the pack under its key below, so
            ' the new state is held in gv_GlobalData.Product.ProductPacks.
            t_ProductPacking.ListaAutoListViewItem.Item(t_pkeytok(1)) = t_AutoListViewItem

            'aggiorno
            gv_GlobalData.Product.ProductPacks.Item(t_pkeytok(2)) = t_ProductPacking

            'gestione groupinstall
            Writelog("Manage installgroup: " & t_AutoListViewItem.InstallGroup)
            ' The ContainsKey guards keep Add from meeting a duplicate key and Remove from a
            ' missing one. A group is added when any of its items is checked and dropped as soon
            ' as any of its items is unchecked.
            If t_AutoListViewItem.IsSelected Then
                If gv_GlobalData.UIforms.SelectedGroups.ContainsKey(t_AutoListViewItem.InstallGroup) = False Then
                    Writelog("AddToGroup: " & t_AutoListViewItem.InstallGroup)
                    gv_GlobalData.UIforms.SelectedGroups.Add(t_AutoListViewItem.InstallGroup, True)
                End If
            Else
                If gv_GlobalData.UIforms.SelectedGroups.ContainsKey(t_AutoListViewItem.InstallGroup) Then
                    Writelog("RemoveFromGroup: " & t_AutoListViewItem.InstallGroup)
                    gv_GlobalData.UIforms.SelectedGroups.Remove(t_AutoListViewItem.InstallGroup)
                End If
            End If

            Writelog(Boolean.TrueString)
            PopLog()
            Return True
        Catch ex As Exception
            Terminate.AbEnd(gv_GlobalData, eAbendStatus.ProgramError, Nothing, Terminate.GetTraceInfos(ex), ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' Flips and remembers the sort direction of each column in m_colSortorder, and records the
    ''' column in m_selectedproductcol. For column 3 the first call returns Za, the next Az, then Za
    ''' again. After an exception and AbEnd, the function yields the enum's default value.
    ''' </summary>
    Public Function SetColumnSortOrder(ByVal p_col As Integer) As e__SortMode
        Try
            PushLog()
            Writelog("SetColumnSortOrder per la colonna: " & p_col.ToString)
            Dim t_sortmode As e__SortMode
            m_selectedproductcol = p_col
            If m_colSortorder.ContainsKey(m_selectedproductcol) Then
                t_sortmode = m_colSortorder(m_selectedproductcol)
                If t_sortmode = e__SortMode.Az Then
                    t_sortmode = e__SortMode.Za
                Else
                    t_sortmode = e__SortMode.Az
                End If
                m_colSortorder(m_selectedproductcol) = t_sortmode
            Else
                ' A column seen for the first time starts at Za.
                t_sortmode = e__SortMode.Za
                m_colSortorder(m_selectedproductcol) = t_sortmode
            End If
            Writelog("nuovo sortorder: " & t_sortmode.ToString)
            PopLog()
            Return t_sortmode
        Catch ex As Exception
            Terminate.AbEnd(gv_GlobalData, eAbendStatus.ProgramError, Nothing, Terminate.GetTraceInfos(ex), ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' Rebuilds the sigle tree for multi-selection only for SiglaNuovaRemoto installs with sig
    ''' selection enabled. A local installer or disabled selection returns True without touching the
    ''' tree, and other installer types also leave the tree unchanged.
    ''' </summary>
    Public Function TreeViewPro_ReInit4MultiSelect() As Boolean
        Try
            PushLog()
            Writelog("TreeViewPro_ReInit4MultiSelect")

            If gv_GlobalData.Modes.UseLocalInstaller = True Then
                Writelog("IsLocal, NO ReInit")
                Writelog(Boolean.TrueString)
                PopLog()
                Return True
            End If

            If gv_GlobalData.UIforms.UIoptions.EnableSigSelection = False Then
                Writelog("SigSelection disabled, NO ReInit")
                Writelog(Boolean.TrueString)
                PopLog()
                Return True
            End If

            Select Case gv_GlobalData.Modes.GistallerType
                Case e__GistallerType.SiglaNuovaRemoto
                    TreeViewPro_InitRoot()
                    ' p_forcereload is True, so every line of the server list is loaded, including
                    ' names already held in SigleDelServer.
                    TreeViewPro_LoadAll_InfoDbp(False, True)
            End Select

            Writelog(Boolean.TrueString)
            PopLog()
            Return True
        Catch ex As Exception
            Terminate.AbEnd(gv_GlobalData, eAbendStatus.ProgramError, Nothing, Terminate.GetTraceInfos(ex), ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' Resets the tree to its root, then adds the new-sigla action for the two SiglaNuova types.
    ''' AggiornaSiglaEsistente leaves only the empty root.
    ''' </summary>
    Private Function TreeViewPro_InitSiglaNuova(Optional ByVal p_packname As String = "") As Boolean
        Try
            PushLog()
            Writelog("TreeViewPro_InitSiglaNuova")

            TreeViewPro_InitRoot()

            Select Case gv_GlobalData.Modes.GistallerType
                Case e__GistallerType.SiglaNuovaRemoto
                    TreeViewPro_InitSiglaNuova_Sigla(p_packname)

                Case e__GistallerType.SiglaNuovaLocale
                    TreeViewPro_InitSiglaNuova_Sigla()

                Case e__GistallerType.AggiornaSiglaEsistente

            End Select

            Writelog(Boolean.TrueString)
            PopLog()
            Return True
        Catch ex As Exception
            Terminate.AbEnd(gv_GlobalData, eAbendStatus.ProgramError, Nothing, Terminate.GetTraceInfos(ex), ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' Clears the tree, applies the checkbox option and inserts the "$root" node at index 0. The
    ''' node is kept in m_root, which the other builders use as the parent for their nodes, so this
    ''' must run before them.
    ''' </summary>
    Private Function TreeViewPro_InitRoot() As Boolean
        Try
            PushLog()
            Writelog("TreeViewPro_InitRoot")
            With gv_frmSelector

                ' BeginUpdate and EndUpdate stop repainting while the nodes change; they must stay
                ' paired.
                .tvw_Sigle.BeginUpdate()

                .tvw_Sigle.Nodes.Clear()
                .tvw_Sigle.LabelEdit = False
                .tvw_Sigle.CheckBoxes = gv_GlobalData.UIforms.UIoptions.EnableSigSelection

                'root
                m_root = New TreeNode
                m_root.Text = "Elenco sigle"
                m_root.Tag = "$root"
                .tvw_Sigle.Nodes.Insert(0, m_root)

                .tvw_Sigle.EndUpdate()
                .tvw_Sigle.Refresh()
            End With
            Writelog(Boolean.TrueString)
            PopLog()
            Return True
        Catch ex As Exception
            Terminate.AbEnd(gv_GlobalData, eAbendStatus.ProgramError, Nothing, Terminate.GetTraceInfos(ex), ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' Decides whether the "Crea Nuova Sigla" action is offered and, if so, registers a placeholder
    ''' sigla and adds its "$new" node under m_root. m_root must already exist.
    ''' </summary>
    Private Function TreeViewPro_InitSiglaNuova_Sigla(Optional ByVal p_packname As String = "") As Boolean
        Try
            PushLog()
            Writelog("TreeViewPro_InitSiglaNuova_Sigla")

            Writelog("Cleaning gv_globaldata.ActiveGIS.SigleDelServer")
            ' The load routines skip names found in SigleDelServer, so clearing it here means that
            ' only the placeholder, if it is added below, is excluded from later loads.
            gv_GlobalData.ActiveGIS.SigleDelServer.Clear()
            gv_GlobalData.ActiveGIS.InfoSiglaToInstall = Nothing

            'siglainstallazione vuota
            With gv_GlobalData.ActiveGIS.InfoSiglaToInstall
                .Nome = "Crea Nuova Sigla"
                .V_Installata.BuildNumber = 0
                .V_Installata.Major = 0
                .V_Installata.Minor = 0
                .V_Installata.Revision = 0
                .RootPath = String.Empty
            End With

            Writelog("gv_GlobalData.Product.GistallerProduct..............: " & gv_GlobalData.Product.GistallerProduct.ToString)
            Writelog("gv_GlobalData.Modes.GistallerType...................: " & gv_GlobalData.Modes.GistallerType.ToString)
            Writelog("gv_GlobalData.Modes.UseLocalInstaller...............: " & gv_GlobalData.Modes.UseLocalInstaller.ToString)
            Writelog("gv_GlobalData.Product.InfoProdottoAttivo.NomeInterno: " & gv_GlobalData.Product.InfoProdottoAttivo.NomeInterno)
            Writelog("gv_GlobalData.GistSettings.MultInstaller.IsOn.......: " & gv_GlobalData.GistSettings.MultInstaller.IsOn.ToString)
            Writelog("gv_GlobalData.GistSettings.MultInstaller.IsFirstRun.: " & gv_GlobalData.GistSettings.MultInstaller.IsFirstRun.ToString)
            Writelog("gv_GlobalData.UIforms.UIoptions.EnableSigSelection..: " & gv_GlobalData.UIforms.UIoptions.EnableSigSelection.ToString)
            Writelog("gv_GlobalData.UIforms.UIoptions.ForceShowNew........: " & gv_GlobalData.UIforms.UIoptions.ForceShowNew.ToString)

            'assumption

            Dim bShowMakeNewSig As Boolean = False
            ' The checks below run in order and each later match overrides the earlier ones.
            ' ForceShowNew therefore wins over everything, and EnableSigSelection over every
            ' product and multi-installer rule.
            Writelog("(INIassume).bShowMakeNewSig: " & bShowMakeNewSig.ToString)

            ' Take InfoDbp with SiglaNuovaLocale, no local installer, NomeInterno "GISBASE",
            ' MultInstaller off and both UI options off: only rule 01 fires and the action is
            ' shown. Turning EnableSigSelection on makes rule 11 hide it.
            If gv_GlobalData.Product.GistallerProduct = e__GistallerProduct.InfoDbp _
                And gv_GlobalData.Modes.GistallerType = e__GistallerType.SiglaNuovaLocale Then
                bShowMakeNewSig = True
                Writelog("(01).bShowMakeNewSig: " & bShowMakeNewSig.ToString)
            End If

            If gv_GlobalData.Product.GistallerProduct = e__GistallerProduct.Language Then
                bShowMakeNewSig = True
                Writelog("(02).bShowMakeNewSig: " & bShowMakeNewSig.ToString)
            End If

            If gv_GlobalData.Product.GistallerProduct = e__GistallerProduct.InfoDbp _
                And gv_GlobalData.Modes.UseLocalInstaller = True Then
                bShowMakeNewSig = False
                Writelog("(03).bShowMakeNewSig: " & bShowMakeNewSig.ToString)
            End If

            If gv_GlobalData.Product.GistallerProduct = e__GistallerProduct.Provvigioni Then
                bShowMakeNewSig = False
                Writelog("(04).bShowMakeNewSig: " & bShowMakeNewSig.ToString)
            End If

            If gv_GlobalData.Product.GistallerProduct = e__GistallerProduct.InfoDbp _
                And gv_GlobalData.Modes.GistallerType = e__GistallerType.AggiornaSiglaEsistente Then
                bShowMakeNewSig = False
                Writelog("(05).bShowMakeNewSig: " & bShowMakeNewSig.ToString)
            End If

            If gv_GlobalData.Product.GistallerProduct = e__GistallerProduct.InfoDbp _
                And gv_GlobalData.Product.InfoProdottoAttivo.NomeInterno <> "GISBASE" Then
                bShowMakeNewSig = False
                Writelog("(06).bShowMakeNewSig: " & bShowMakeNewSig.ToString)
            End If

            ' On a multi-installer first run, the action is shown only when not using the local
            ' installer and not for an InfoDbp product other than GISBASE. Later runs always hide
            ' it, overriding rules 01 to 06.
            If gv_GlobalData.GistSettings.MultInstaller.IsOn Then
                If gv_GlobalData.GistSettings.MultInstaller.IsFirstRun Then

                    If gv_GlobalData.Modes.UseLocalInstaller Then
                        bShowMakeNewSig = False
                        Writelog("(07).bShowMakeNewSig: " & bShowMakeNewSig.ToString)
                    Else
                        bShowMakeNewSig = True
                        Writelog("(08).bShowMakeNewSig: " & bShowMakeNewSig.ToString)
                    End If
                    If gv_GlobalData.Product.GistallerProduct = e__GistallerProduct.InfoDbp _
                        And gv_GlobalData.Product.InfoProdottoAttivo.NomeInterno <> "GISBASE" Then
                        bShowMakeNewSig = False
                        Writelog("(09).bShowMakeNewSig: " & bShowMakeNewSig.ToString)
                    End If

                Else
                    bShowMakeNewSig = False
                    Writelog("(10).bShowMakeNewSig: " & bShowMakeNewSig.ToString)
                End If
            End If

            If gv_GlobalData.UIforms.UIoptions.EnableSigSelection Then
                bShowMakeNewSig = False
                Writelog("(11).bShowMakeNewSig: " & bShowMakeNewSig.ToString)
            End If

            If gv_GlobalData.UIforms.UIoptions.ForceShowNew Then
                bShowMakeNewSig = True
                Writelog("(12).bShowMakeNewSig: " & bShowMakeNewSig.ToString)
            End If

            Writelog("(ENDassume).bShowMakeNewSig: " & bShowMakeNewSig.ToString)

            gv_frmSelector.tvw_Sigle.BeginUpdate()

            If bShowMakeNewSig Then
                ' The placeholder is registered in SigleDelServer under its own name. A
                ' server-list line with that same text is then skipped by a non-forced load.
                gv_GlobalData.ActiveGIS.SigleDelServer.Add( _
                                            gv_GlobalData.ActiveGIS.InfoSiglaToInstall.Nome, _
                                            gv_GlobalData.ActiveGIS.InfoSiglaToInstall)

                'azione di creazione
                Dim azionecrea As New TreeNode
                azionecrea.Text = "Crea Nuova Sigla"
                ' The "$new" tag marks the node as the create action rather than a real sigla.
                azionecrea.Tag = "$new"
                m_root.Nodes.Add(azionecrea)
                azionecrea.EnsureVisible()
            Else
                ' Without the action, the placeholder name is cleared from InfoSiglaToInstall.
                gv_GlobalData.ActiveGIS.InfoSiglaToInstall.Nome = String.Empty
            End If

            gv_frmSelector.tvw_Sigle.EndUpdate()
            gv_frmSelector.tvw_Sigle.Refresh()

            Writelog(Boolean.TrueString)
            PopLog()
            Return True
        Catch ex As Exception
            Terminate.AbEnd(gv_GlobalData, eAbendStatus.ProgramError, Nothing, Terminate.GetTraceInfos(ex), ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' Works like TreeViewPro_InitRoot but also adds the "Tutte le Sigle" action tagged "$all"
    ''' under the new m_root.
    ''' </summary>
    Private Function TreeViewPro_InitSiglaTutte_Root() As Boolean
        Try
            PushLog()

            Writelog("TreeViewPro_InitSiglaTutte_Root")
            With gv_frmSelector

                .tvw_Sigle.BeginUpdate()

                .tvw_Sigle.Nodes.Clear()
                .tvw_Sigle.LabelEdit = False
                .tvw_Sigle.CheckBoxes = gv_GlobalData.UIforms.UIoptions.EnableSigSelection

                'root
                m_root = New TreeNode
                m_root.Text = "Elenco sigle"
                m_root.Tag = "$root"
                .tvw_Sigle.Nodes.Insert(0, m_root)

                'azionetutti
                Dim azionetutte As New TreeNode
                azionetutte.Text = "Tutte le Sigle"
                azionetutte.Tag = "$all"
                m_root.Nodes.Add(azionetutte)
                azionetutte.EnsureVisible()

                .tvw_Sigle.EndUpdate()
                .tvw_Sigle.Refresh()
            End With
            Writelog(Boolean.TrueString)
            PopLog()
            Return True
        Catch ex As Exception
            Terminate.AbEnd(gv_GlobalData, eAbendStatus.ProgramError, Nothing, Terminate.GetTraceInfos(ex), ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' Fills the tree from the sigle list. A local-only call goes straight to the InfoDbp loader
    ''' without checking for the file. Otherwise loading happens only if ServerSigListTempPath
    ''' exists, through the GiDesk or the InfoDbp loader. A missing file leaves the tree as it was
    ''' and still returns True.
    ''' </summary>
    Private Function TreeViewPro_LoadAll_Sigle(ByVal p_PerGiDesk As Boolean, ByVal p_LocalOnly As Boolean) As Boolean
        Try
            PushLog()
            Writelog("TreeViewPro_LoadAll_Sigle")
            Writelog("p_PerGiDesk.................: " & p_PerGiDesk.ToString)
            Writelog("p_LocalOnly.................: " & p_LocalOnly.ToString)
            Writelog("UIoptions.EnableSigSelection: " & gv_GlobalData.UIforms.UIoptions.EnableSigSelection.ToString)

            With gv_frmSelector

                ' This BeginUpdate wraps the node additions made by the loader called below.
                .tvw_Sigle.BeginUpdate()

                .tvw_Sigle.CheckBoxes = gv_GlobalData.UIforms.UIoptions.EnableSigSelection
                Select Case p_LocalOnly
                    Case True
                        Writelog("IsLocal -> Redirect to .TreeViewPro_LoadAll_InfoDbp")
                        TreeViewPro_LoadAll_InfoDbp(p_LocalOnly)
                    Case Else
                        If File.Exists(gv_GlobalData.Paths.ServerSigListTempPath) Then
                            If p_PerGiDesk Then
                                TreeViewPro_LoadAll_GiDesk()
                            Else
                                TreeViewPro_LoadAll_InfoDbp(p_LocalOnly)
                            End If
                        End If
                End Select

                .tvw_Sigle.EndUpdate()
                .tvw_Sigle.Refresh()
                Writelog(Boolean.TrueString)
                PopLog()
                Return True
            End With
        Catch ex As Exception
            Terminate.AbEnd(gv_GlobalData, eAbendStatus.ProgramError, Nothing, Terminate.GetTraceInfos(ex), ex.Message)
        End Try
    End Function

    'ad uso solo gistinfo: se diverso GistCore aggiornare anche MultiSelect...

    Private Function TreeViewPro_LoadAll_InfoDbp(ByVal p_localonly As Boolean, _
    Optional ByVal p_forcereload As Boolean = False) As Boolean
        ' Reads ServerSigListTempPath one trimmed line at a time into a SortedList keyed by the
        ' lowercased text, so sigle are added in order of their lowercased names while keeping
        ' their original casing. Without p_forcereload, lines already in SigleDelServer (compared
        ' with their original casing) are skipped. Two lines that differ only in case, such as
        ' "Abc" and "ABC", give the same key, so SortedList.Add throws and the load ends in AbEnd.
        Try
            PushLog()
            Writelog("TreeViewPro_LoadAll_InfoDbp")
            Dim t_allsigle As StreamReader = _
            New StreamReader(gv_GlobalData.Paths.ServerSigListTempPath)

            Dim t_ln As String
            ' 256 is only the starting capacity; the list grows past it.
            Dim t_sovrap As New SortedList(256)

            Writelog("readfile: " & gv_GlobalData.Paths.ServerSigListTempPath)
            Do
                t_ln = t_allsigle.ReadLine
                If t_ln Is Nothing Then Exit Do
                t_ln = t_ln.Trim
                If p_forcereload Then
                    Writelog("forcesortAdd: " & t_ln)
                    t_sovrap.Add(t_ln.ToLower, t_ln)
                Else
                    If Not gv_GlobalData.ActiveGIS.SigleDelServer.ContainsKey(t_ln) Then
                        Writelog("sortAdd: " & t_ln)
                        t_sovrap.Add(t_ln.ToLower, t_ln)
                    End If
                End If
            Loop
            ' The file is closed before any tree node is added.
            t_allsigle.Close()

            Writelog("scan sorted list")
            Dim t_enum As IDictionaryEnumerator = t_sovrap.GetEnumerator
            Dim t_sigla As String
            ' Each sigla is added in sorted order by TreeViewPro_LoadAll_InfoDbp_Sigla. The first
            ' failure stops the loop and returns False, and nodes added before it stay in the
            ' tree.
            Do While t_enum.MoveNext
                t_sigla = t_enum.Value
                Writelog("treeAdd: " & t_sigla)
                If TreeViewPro_LoadAll_InfoDbp_Sigla(p_localonly, t_sigla) = False Then
                    Writelog(Boolean.FalseString)
                    PopLog()
                    Return False
                End If
            Loop
            Writelog(Boolean.TrueString)
            PopLog()
            Return True
        Catch ex As Exception
            Terminate.AbEnd(gv_GlobalData, eAbendStatus.ProgramError, Nothing, Terminate.GetTraceInfos(ex), ex.Message)
        End Try
    End Function

End Module

' Fills a WinForms tree under the shared root node m_root with installation nodes, one per sigla,
' taken either from per-sigla info files or from the server sigla list, and registers each sigla's
' info in gv_GlobalData.ActiveGIS.SigleDelServer. The selection helpers keep
' UIoptions.SelectedSigs in step with the check boxes, and the activation functions turn a chosen
' node into InfoSiglaToInstall, the product prefix and a refreshed version list. Node tags
' ("$sigla", "$new", "$all", "$root") steer every decision, and activation looks up its info by
' node text, so a node's sigla must be in SigleDelServer before it is activated, as both loaders
' ensure when they add a node. The last two routines set which server-selection controls of the
' selector form can be used. Each routine sends any exception to AbEnd.
Imports GistCore
Imports GistCore.Terminate
Imports GisTypeLib
Imports GisHelperFx.CommonFX
Imports System.Windows.Forms

Partial Module FormHelper

#Region "TREEVIEW HELPER FUNCTIONS"

    ''' <summary>
    ''' Funzione che aggiunge sigla/e al treeview (root) caricandole dall'info server
    ''' </summary>
    ''' <param name="p_localonly"></param>
    ''' <param name="p_sigla"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function TreeViewPro_LoadAll_InfoDbp_Sigla(ByVal p_localonly As Boolean, ByVal p_sigla As String) As Boolean
        Try

            Logging.PushLog()
            Logging.Writelog("TreeViewPro_LoadAll_InfoDbp_sigla")
            '------------------------------------------------------------------------
            Dim t_infosigla As New Structures.s__InfoSiglaInstallazione
            ' TrimEnd keeps trailing blanks out of the file name and the node text; a SiglaNome
            ' line in the file replaces this value untrimmed.
            t_infosigla.Nome = p_sigla.TrimEnd

            t_infosigla.V_Installata.Major = 0
            t_infosigla.V_Installata.Minor = 0
            t_infosigla.V_Installata.BuildNumber = 0
            t_infosigla.V_Installata.Revision = 0

            t_infosigla.RootPath = String.Empty
            '------------------------------------------------------------------------
            Dim t_prodinipath As String = IO.Path.Combine(gv_GlobalData.Paths.GisTmpInfoserverDir, t_infosigla.Nome & "_" & gv_GlobalData.Product.InfoProdottoAttivo.NomeInterno) & ".ini"

            Logging.Writelog("TreeViewPro_LoadAll_InfoDbp #2")
            Logging.Writelog("t_prodinipath: " & t_prodinipath)
            '------------------------------------------------------------------------
            If IO.File.Exists(t_prodinipath) Then
                Using t_streader As New IO.StreamReader(t_prodinipath)
                Dim t_bufferline As String
                Dim t_bufferarray As String()
                Dim t_tag As String
                '------------------------------------------------------------------------
                Do
                    t_bufferline = t_streader.ReadLine
                    If t_bufferline Is Nothing Then Exit Do
                    Logging.Writelog(t_bufferline)

                    ' Each line is read as key=value split at every "=", so only the text up to a
                    ' second "=" becomes the value. A line for one of the three keys that has no
                    ' "=" has no element 1 and ends in the Catch, while unknown keys, section
                    ' headers and blank lines fall through the Select Case unused.
                    t_bufferarray = t_bufferline.Split("=".ToCharArray)
                    t_tag = t_bufferarray(0)
                    '------------------------------------------------------------------------
                    Select Case t_tag
                        Case "SiglaNome"
                            t_infosigla.Nome = t_bufferarray(1)

                        Case "SiglaVinstallata"
                            ' CFX_String2Ver turns the text value into the version structure that
                            ' V_Installata holds.
                            t_infosigla.V_Installata = CFX_String2Ver(t_bufferarray(1))

                        Case "SiglaRadice"
                            t_infosigla.RootPath = t_bufferarray(1)

                    End Select
                Loop
                End Using
            End If
            Logging.Writelog("TreeViewPro_LoadAll_InfoDbp #3")
            ' The Installazioni entry is read under the Nome as possibly overridden by the file,
            ' and it supplies the local root path checked in the local-only case.
            Dim t_infoinstall As Structures.s__Installation_SiglaIni = gv_GlobalData.ActiveGIS.Installazioni.Item(t_infosigla.Nome)

            Dim t_node As TreeNode = New TreeNode

            '------------------------------------------------------------------------
            Select Case p_localonly
                Case False
                    t_node.Text = t_infosigla.Nome.TrimEnd

                Case True
                    Logging.Writelog("t_infoinstall.GisLocal.GisRootPath: " & t_infoinstall.GiSLocal.GisRootPath)
                    If IO.Directory.Exists(t_infoinstall.GiSLocal.GisRootPath) Then
                        t_node.Text = t_infosigla.Nome.TrimEnd
                    Else
                        Logging.Writelog("non accessibile")
                        ' AutoActivateSigla strips the " - (non accessibile)" suffix again before
                        ' its lookup. RootPath is set to the unreachable local path, so that path
                        ' is what gets registered with the info.
                        t_node.Text = t_infosigla.Nome.TrimEnd & " - (non accessibile)"
                        t_infosigla.RootPath = t_infoinstall.GiSLocal.GisRootPath
                    End If


            End Select
            t_node.Tag = "$sigla"

            '----------------------------------------------------------------------------------
            m_root.Nodes.Add(t_node)
            ' EnsureVisible expands m_root as needed and scrolls so the new node can be seen.
            t_node.EnsureVisible()
            '----------------------------------------------------------------------------------
            If Not gv_GlobalData.ActiveGIS.SigleDelServer.ContainsKey(t_infosigla.Nome) Then
                gv_GlobalData.ActiveGIS.SigleDelServer.Add(t_infosigla.Nome, t_infosigla)
            End If

            Logging.Writelog(Boolean.TrueString)
            Logging.PopLog()
            Return True

        Catch ex As Exception
            AbEnd(gv_GlobalData, eAbendStatus.ProgramError, Nothing, GetTraceInfos(ex), ex.Message, Nothing)
        End Try
    End Function

    ''' <summary>
    ''' Funzione che carica sigle presenti nella sigordprd <see cref="gv_GlobalData.Paths.ServerSigListTempPath" /> 
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function TreeViewPro_LoadAll_GiDesk() As Boolean
        Try
            Logging.PushLog()
            Logging.Writelog("TreeViewPro_LoadAll_GiDesk")

            ' Constructing the reader on a path that does not exist throws, and the function ends
            ' in AbEnd before any node is added.
            Dim t_userlistreader As New IO.StreamReader(gv_GlobalData.Paths.ServerSigListTempPath)
            Dim t_currentsigla As String = String.Empty

            '---------------------------LEGGIAMO I DATI E LI DISPONIAMO IN SORTEDLIST
            Dim t_wsl As New SortedList(256)
            Logging.Writelog("gv_GlobalData.Paths.ServerSigListTempPath: " & gv_GlobalData.Paths.ServerSigListTempPath)

            Do
                t_currentsigla = t_userlistreader.ReadLine
                If t_currentsigla Is Nothing Then Exit Do
                Logging.Writelog(">line: " & t_currentsigla)
                ' TrimEnd removes only trailing blanks; leading blanks stay part of the name and
                ' of its key.
                t_currentsigla = t_currentsigla.TrimEnd

                ' This skips sigle already registered, for example by the info-file loader, and a
                ' sigla already read in another letter case. The trimmed line is what gets stored.
                If Not gv_GlobalData.ActiveGIS.SigleDelServer.ContainsKey(t_currentsigla) AndAlso Not t_wsl.ContainsKey(t_currentsigla.ToLower) Then
                    Logging.Writelog(">add to sortedlist")
                    t_wsl.Add(t_currentsigla.ToLower, t_currentsigla)
                End If
            Loop
            t_userlistreader.Close()

            Logging.Writelog("tSortedList.Count: " & t_wsl.Count.ToString)

            '---------------------------SCORRIAMO IL SORTEDLIST E AGGIUNGIAMO AL PANNELLO DI SCELTA
            Logging.Writelog("scanning sortedlist...")
            Dim tIDict As IDictionaryEnumerator
            tIDict = t_wsl.GetEnumerator
            Dim tSigNome As String
            ' The enumerator yields entries in key order, so the nodes are appended alphabetically
            ' after any nodes already under m_root.
            While tIDict.MoveNext

                Dim t_infosigla As Structures.s__InfoSiglaInstallazione = New Structures.s__InfoSiglaInstallazione
                ' The trimmed original-case line is used for the Installazioni lookup.
                tSigNome = tIDict.Value.ToString
                Logging.Writelog("tSiglaNome: " & tSigNome)
                '------------------------------------------------------------------------
                If (gv_GlobalData.ActiveGIS.Installazioni.ContainsKey(tSigNome)) Then
                    ' The stored Installazioni structure is taken whole, so the node text and the
                    ' SigleDelServer key come from its Nome rather than from the list line.
                    t_infosigla = gv_GlobalData.ActiveGIS.Installazioni(tSigNome)
                Else
                    t_infosigla.Nome = tSigNome.TrimEnd
                    t_infosigla.V_Installata.Major = 0
                    t_infosigla.V_Installata.Minor = 0
                    t_infosigla.V_Installata.BuildNumber = 0
                    t_infosigla.V_Installata.Revision = 0
                    t_infosigla.RootPath = String.Empty
                End If

                Dim t_node As TreeNode = New TreeNode
                t_node.Text = t_infosigla.Nome
                t_node.Tag = "$sigla"
                '-------------------------------------------------
                m_root.Nodes.Add(t_node)
                t_node.EnsureVisible()

                ' This Add has no ContainsKey guard and relies on the filter above, which lets each
                ' trimmed name through once.
                gv_GlobalData.ActiveGIS.SigleDelServer.Add(t_infosigla.Nome, t_infosigla)
            End While

            Logging.Writelog(Boolean.TrueString)
            Logging.PopLog()
            Return True

        Catch ex As Exception
            AbEnd(gv_GlobalData, eAbendStatus.ProgramError, Nothing, GetTraceInfos(ex), ex.Message, Nothing)
        End Try
    End Function

    ''' <summary>
    ''' Funzione che seleziona tutti i nodi di un treeview (tutte le sigle)
    ''' </summary>
    ''' <param name="p_rootnode"></param>
    ''' <param name="p_selectstatus"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function TreeViewPro_SelectAll(ByVal p_rootnode As TreeNode, ByVal p_selectstatus As Boolean) As Boolean
        ' Sets the check box of every direct child of p_rootnode, except a "$root" node, to
        ' p_selectstatus and rebuilds SelectedSigs from scratch. With True the list holds each
        ' checked node's text; with False it stays empty. Grandchildren are not visited.
        Try
            Logging.PushLog()
            Logging.Writelog("TreeViewPro_SelectAll")
            Logging.Writelog("p_selectstatus: " & p_selectstatus.ToString)

            ' A fresh list drops every earlier selection, including any made through
            ' TreeViewPro_SelectOne.
            gv_GlobalData.UIforms.UIoptions.SelectedSigs = New SortedList(256)

            Dim nodeenum As IEnumerator
            nodeenum = p_rootnode.Nodes.GetEnumerator

            Do While nodeenum.MoveNext
                Dim t_node As TreeNode = CType(nodeenum.Current, TreeNode)
                Logging.Writelog("nodeText: " & t_node.Text)

                ' Tag.ToString needs every child to carry a tag; a node without one ends in the
                ' Catch.
                If t_node.Tag.ToString = "$root" Then
                    'ok niente
                Else
                    t_node.Checked = p_selectstatus

                    If p_selectstatus = True Then
                        ' SortedList.Add throws on a repeated key, so two children with the same
                        ' text end in the Catch.
                        gv_GlobalData.UIforms.UIoptions.SelectedSigs.Add(t_node.Text, t_node.Text)
                    Else
                        'ok niente
                    End If
                End If
            Loop
            Logging.Writelog(Boolean.TrueString)
            Logging.PopLog()
            Return True

        Catch ex As Exception
            AbEnd(gv_GlobalData, eAbendStatus.ProgramError, Nothing, GetTraceInfos(ex), ex.Message, Nothing)
        End Try
    End Function

    ''' <summary>
    ''' Funzione che gestisce la selezione/deselezione di un singolo nodo 
    ''' </summary>
    ''' <param name="p_node">il nodo da gestire</param>
    ''' <param name="p_selectstatus">il nuovo stato</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function TreeViewPro_SelectOne(ByVal p_node As TreeNode, ByVal p_selectstatus As Boolean) As Boolean
        ' Keeps SelectedSigs in step with one node's check state, using the node text as both key
        ' and value. SelectedSigs must already exist, as TreeViewPro_SelectAll creates it.
        Try
            Logging.PushLog()
            Logging.Writelog("TreeViewPro_SelectOne")
            Logging.Writelog("p_selectstatus: " & p_selectstatus.ToString)

            Logging.Writelog("nodeText......: " & p_node.Text)

            If p_selectstatus Then
                ' Adding a text already in the list throws and ends in the Catch; removing a text
                ' that is absent leaves the list as it is.
                gv_GlobalData.UIforms.UIoptions.SelectedSigs.Add(p_node.Text, p_node.Text)
            Else
                gv_GlobalData.UIforms.UIoptions.SelectedSigs.Remove(p_node.Text)
            End If
            Logging.Writelog(Boolean.TrueString)
            Logging.PopLog()
            Return True

        Catch ex As Exception
            AbEnd(gv_GlobalData, eAbendStatus.ProgramError, Nothing, GetTraceInfos(ex), ex.Message, Nothing)
        End Try
    End Function


#End Region

    ''' <summary>
    ''' Funzione che seleziona una sigla nel treeview
    ''' </summary>
    ''' <param name="p_node">i nodi da selezionare, se Nothing allora verifica l'unicità della sigla presente</param>
    ''' <param name="p_tree"></param>
    ''' <param name="p_SigAll"></param>
    ''' <returns></returns>
    ''' <remarks>
    '''     1. tutte le sigle
    '''     3. verifica la sigla del multinstaller
    '''     4. verifica se è una sola sigla
    ''' </remarks>
    Public Function AutoSelectSigla(ByVal p_node As TreeNode,
                               Optional ByVal p_tree As TreeView = Nothing,
                               Optional ByVal p_SigAll As Boolean = False) As Boolean
        ' Chooses and activates a sigla by the first of three cases that applies. With p_SigAll
        ' set, all sigle are taken. When the multinstaller is on and past its first run, its
        ' configured sigla is taken. Otherwise the node passed in is used or, when p_node is
        ' Nothing, the first "$sigla" node under m_root. Activation itself is left to
        ' AutoSelectSigla_Tutte or AutoActivateSigla, whose result is returned.
        Try
            Logging.PushLog()
            Logging.Writelog("AutoSelectSigla")

            Logging.Writelog("tutte le sigle: " & p_SigAll.ToString)
            Logging.Writelog("multinstaller.: " & gv_GlobalData.GistSettings.MultInstaller.IsOn.ToString)

            Dim t_tag As String = String.Empty

            '
            ' 1. seleziona tutte le sigle = layout misto o remoto
            '
            If p_SigAll Then
                ' The log level is popped before delegating, since the called function pushes and
                ' pops its own.
                Logging.PopLog()
                Return AutoSelectSigla_Tutte(p_tree)
                '
                ' 3. acquisizione sigla del multinstaller ed attivazione
                '
            ElseIf gv_GlobalData.GistSettings.MultInstaller.IsOn And gv_GlobalData.GistSettings.MultInstaller.IsFirstRun = False Then

                ' AutoselectSigla_MUI returns Nothing when no "$sigla" node carries the configured
                ' name. The Mixed layout and every other layout then both return False and differ
                ' only in what is logged.
                Dim t_node As TreeNode = AutoselectSigla_MUI()
                If t_node Is Nothing Then
                    Select Case gv_GlobalData.ActiveGIS.GisLayout
                        Case Enums.e__GisLayout.Mixed
                            Logging.Writelog("Layout is mixed, backtrack, waiting for wizard reset")
                            Logging.Writelog(Boolean.FalseString)
                            Logging.PopLog()
                            Return False
                        Case Else
                            Logging.Writelog(Boolean.FalseString)
                            Logging.PopLog()
                            Return False
                    End Select

                Else
                    Logging.PopLog()
                    Return AutoActivateSigla(t_node)
                End If

            Else
                '
                ' 4. analisi treeview: programselect or autoselect
                '
                Select Case p_node Is Nothing
                    ' Without a node, the scan stops at the first "$sigla" node and skips "$new"
                    ' nodes. It gives up with False at an "$all" node met before any sigla, and
                    ' passes over nodes with other tags.
                    Case True

                        Logging.Writelog("autoselect unica sigla...")
                        Dim nodeenum As IEnumerator
                        nodeenum = m_root.Nodes.GetEnumerator

                        'root._nodes della corrente pagina
                        Do While nodeenum.MoveNext
                            p_node = CType(nodeenum.Current, TreeNode)
                            t_tag = CStr(p_node.Tag)

                            Logging.Writelog("trovato tag: " & t_tag)

                            Select Case t_tag
                                Case "$all"
                                    Logging.Writelog(Boolean.FalseString)
                                    Logging.PopLog()
                                    Return False
                                Case "$new"
                                Case "$sigla"
                                    Exit Do
                            End Select
                        Loop
                        ' If no "$sigla" node turns up, p_node stays on the last node scanned, so
                        ' a tree holding only "$new" nodes activates the last of them. With no
                        ' child nodes p_node is Nothing, and AutoActivateSigla ends in its Catch.
                        Logging.PopLog()
                        Return AutoActivateSigla(p_node)
                        '
                        ' 4.1 programselect: caso apertura treeview e click
                        '
                    Case Else
                        Logging.Writelog("programselect sigla...")
                        ' A clicked "$all" node is accepted without activating anything, "$new"
                        ' and "$sigla" nodes are activated, and any other tag returns False.
                        t_tag = CStr(p_node.Tag)
                        Select Case t_tag
                            Case "$all"
                                Logging.Writelog(Boolean.TrueString)
                                Logging.PopLog()
                                Return True
                            Case "$new", "$sigla"
                                Logging.PopLog()
                                Return AutoActivateSigla(p_node)
                            Case Else
                                Logging.Writelog(Boolean.FalseString)
                                Logging.PopLog()
                                Return False
                        End Select
                End Select
            End If
            Logging.Writelog(Boolean.FalseString)
            Logging.PopLog()
            Return False

        Catch ex As Exception
            AbEnd(gv_GlobalData, eAbendStatus.ProgramError, Nothing, GetTraceInfos(ex), ex.Message, Nothing)
        End Try
    End Function

    ''' <summary>
    ''' Activates p_sigla by exact name through LoopAutoActivateSigla, which only loads
    ''' InfoSiglaToInstall from SigleDelServer. Unlike AutoSelectSigla, it leaves input state,
    ''' product prefix and version list untouched.
    ''' </summary>
    Public Function LoopSelectSigla(ByVal p_sigla As String) As Boolean
        Try
            Logging.PushLog()
            Logging.Writelog("LoopSelectSigla")

            Logging.Writelog("multinstaller.: " & gv_GlobalData.GistSettings.MultInstaller.IsOn.ToString)

            Return LoopAutoActivateSigla(p_sigla)

        Catch ex As Exception
            AbEnd(gv_GlobalData, eAbendStatus.ProgramError, Nothing, GetTraceInfos(ex), ex.Message, Nothing)
        End Try
    End Function

    ''' <summary>
    ''' Funzione che individua un nodo per vecchia installazione gistaller server based (multinstaller)
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function AutoselectSigla_MUI() As TreeNode
        ' Looks for the first "$sigla" node under m_root whose whole text equals the multinstaller
        ' sigla, ignoring case. So "ABC" matches a node "abc" but not "ABC - (non accessibile)".
        ' Returns Nothing when no node matches.
        Try
            'auto-attivazione del multinstaller:
            Logging.PushLog()
            Logging.Writelog("AutoSelectSigla_MUI")

            Logging.Writelog("Ricerca node per sigla MI: " & gv_GlobalData.GistSettings.MultInstaller.Sigla)

            Dim nodeenum As IEnumerator
            nodeenum = m_root.Nodes.GetEnumerator

            'root._nodes della corrente pagina
            Do While nodeenum.MoveNext
                Dim t_node As TreeNode = CType(nodeenum.Current, TreeNode)
                Dim t_tag As String = CStr(t_node.Tag)
                Logging.Writelog("node.tag: " & t_tag)
                Logging.Writelog("node.text: " & t_node.Text)

                If t_tag = "$sigla" And t_node.Text.ToLower = gv_GlobalData.GistSettings.MultInstaller.Sigla.ToLower Then
                    Logging.Writelog("oK, rtn Node")
                    Logging.PopLog()
                    Return t_node

                End If
            Loop

            Logging.Writelog("Non trovo node per sigla MI: " & gv_GlobalData.GistSettings.MultInstaller.Sigla)
            Logging.PopLog()
            Return Nothing

        Catch ex As Exception
            AbEnd(gv_GlobalData, eAbendStatus.ProgramError, Nothing, GetTraceInfos(ex), ex.Message, Nothing)
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' funzione che seleziona tutte le sigle del treeview e ne attiva una di default
    ''' </summary>
    ''' <param name="p_tree"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function AutoSelectSigla_Tutte(ByVal p_tree As TreeView) As Boolean
        ' Activates the all-sigle choice. The scan decides on the first node tagged "$sigla",
        ' "$new" or "$all", and only "$all" lets it go on. So the "$all" node must come before
        ' every sigla and new-sigla node under m_root, and its text must be a SigleDelServer key.
        Try
            Logging.PushLog()
            Logging.Writelog("AutoSelectSigla_Tutte")

            Dim t_tag As String = String.Empty
            Dim t_node As New TreeNode
            Logging.Writelog("autoselect 'tutte'...")
            Dim nodeenum As IEnumerator
            nodeenum = m_root.Nodes.GetEnumerator

            'root._nodes della corrente pagina
            Do While nodeenum.MoveNext
                t_node = CType(nodeenum.Current, TreeNode)
                t_tag = CStr(t_node.Tag)
                Logging.Writelog("trovato tag: " & t_tag)
                '------------------------------------------------------------------------
                Select Case t_tag
                    Case "$sigla" ' caso sigla specifica esistente
                        Logging.Writelog(Boolean.FalseString)
                        Logging.PopLog()
                        Return False
                    Case "$new" ' caso nuova sigla
                        'non autoattivabile
                        Logging.Writelog(Boolean.FalseString)
                        Logging.PopLog()
                        Return False
                    Case "$all" ' caso multiproduct su tutte le sigle
                        Exit Do
                End Select
            Loop
            '--------------------------------------------------------------------------------------------
            gv_GlobalData.UIforms.InputState = Enums.e__InputState.GoNext
            gv_GlobalData.ActiveGIS.InfoSiglaToInstall = New Structures.s__InfoSiglaInstallazione

            gv_GlobalData.ActiveGIS.InfoSiglaToInstall = gv_GlobalData.ActiveGIS.SigleDelServer.Item(t_node.Text)
            Logging.Writelog("selezionata sigla: " & gv_GlobalData.ActiveGIS.InfoSiglaToInstall.Nome)
            '--------------------------------------------------------------------------------------------
            gv_GlobalData.UIforms.IsNewInstallationSelected = False
            gv_GlobalData.Product.ProductPfxKey = "$zz_storico_" 'si può aggiornare
            Logging.Writelog("new pacpfx: " & gv_GlobalData.Product.ProductPfxKey)
            '--------------------------------------------------------------------------------------------
            ListViewPro_UpdateVinst()
            Logging.Writelog(Boolean.TrueString)
            Logging.PopLog()
            Return True

        Catch ex As Exception
            AbEnd(gv_GlobalData, eAbendStatus.ProgramError, Nothing, GetTraceInfos(ex), ex.Message, Nothing)
        End Try
    End Function

    ''' <summary>
    ''' Loads the info registered for the node's sigla into InfoSiglaToInstall and sets the
    ''' selection state that follows from it. That covers InputState GoNext,
    ''' IsNewInstallationSelected true only for a "$new" node, the product prefix, and a refresh of
    ''' the local or server version list. Returns True; if AbEnd returns, the result is False.
    ''' </summary>
    Private Function AutoActivateSigla(ByVal p_node As TreeNode) As Boolean
        Try
            Logging.PushLog()
            Logging.Writelog("AutoActivateSigla")
            ' Removing the marker added by TreeViewPro_LoadAll_InfoDbp_Sigla turns "ABC - (non
            ' accessibile)" back into "ABC", the key under which that function registered the
            ' info.
            Dim t_name As String = p_node.Text.Replace(" - (non accessibile)", String.Empty).TrimEnd
            '--------------------------------------------------------------------------------------------
            gv_GlobalData.UIforms.InputState = Enums.e__InputState.GoNext
            gv_GlobalData.ActiveGIS.InfoSiglaToInstall = New Structures.s__InfoSiglaInstallazione

            gv_GlobalData.ActiveGIS.InfoSiglaToInstall = gv_GlobalData.ActiveGIS.SigleDelServer.Item(t_name)
            Logging.Writelog("t_name: " & t_name)

            Logging.Writelog("gv_GlobalData.ActiveGIS.InfoSiglaToInstall.Nome: " & gv_GlobalData.ActiveGIS.InfoSiglaToInstall.Nome)
            '--------------------------------------------------------------------------------------------
            If p_node.Tag.ToString = "$new" Then
                gv_GlobalData.UIforms.IsNewInstallationSelected = True
            Else
                gv_GlobalData.UIforms.IsNewInstallationSelected = False
            End If

            ' The prefix comes from the loaded Nome, not from the node tag. "Crea Nuova Sigla"
            ' gives "$AA_installatore_". Otherwise, with the local installer, a sigla "ABC" gives
            ' "ABC_", and without it the prefix is "$zz_storico_".
            If gv_GlobalData.ActiveGIS.InfoSiglaToInstall.Nome = "Crea Nuova Sigla" Then
                gv_GlobalData.Product.ProductPfxKey = "$AA_installatore_" 'in attesa di reset sigla da parte dell'utente
            ElseIf gv_GlobalData.Modes.UseLocalInstaller = True Then
                gv_GlobalData.Product.ProductPfxKey = gv_GlobalData.ActiveGIS.InfoSiglaToInstall.Nome & "_" 'si può aggiornare...
            Else
                gv_GlobalData.Product.ProductPfxKey = "$zz_storico_" 'si può aggiornare...
            End If

            Logging.Writelog("new pacpfx: " & gv_GlobalData.Product.ProductPfxKey)
            '--------------------------------------------------------------------------------------------
            If gv_GlobalData.Modes.UseLocalInstaller Then
                ListViewPro_UpdateVinst_Local()
            Else
                ListViewPro_UpdateVinst()
            End If

            Logging.Writelog(Boolean.TrueString)
            Logging.PopLog()
            Return True

        Catch ex As Exception
            AbEnd(gv_GlobalData, eAbendStatus.ProgramError, Nothing, GetTraceInfos(ex), ex.Message, Nothing)
        End Try
    End Function

    ''' <summary>
    ''' Sets InfoSiglaToInstall to the SigleDelServer entry for p_sigla as given, with no trimming
    ''' or marker removal, so p_sigla must match a registered key exactly. Nothing else in the
    ''' shared state changes.
    ''' </summary>
    Private Function LoopAutoActivateSigla(ByVal p_sigla As String) As Boolean
        Try
            Logging.PushLog()
            Logging.Writelog("LoopAutoActivateSigla")

            Dim t_name As String = p_sigla
            '--------------------------------------------------------------------------------------------
            gv_GlobalData.ActiveGIS.InfoSiglaToInstall = New Structures.s__InfoSiglaInstallazione

            gv_GlobalData.ActiveGIS.InfoSiglaToInstall = gv_GlobalData.ActiveGIS.SigleDelServer.Item(t_name)
            Logging.Writelog("t_name: " & t_name)

            Logging.Writelog("gv_GlobalData.ActiveGIS.InfoSiglaToInstall.Nome: " & gv_GlobalData.ActiveGIS.InfoSiglaToInstall.Nome)
            '--------------------------------------------------------------------------------------------
            Logging.Writelog(Boolean.TrueString)
            Logging.PopLog()
            Return True

        Catch ex As Exception
            AbEnd(gv_GlobalData, eAbendStatus.ProgramError, Nothing, GetTraceInfos(ex), ex.Message, Nothing)
        End Try
    End Function
#Region "UTILITA REGISTRY PREREQ SERVER/LOCALE"

    ''' <summary>
    ''' Puts the selector form in a locked state: the computer combo shows its first entry, and the
    ''' combo, network browse button and Seleziona button are disabled. Setting index 0 needs at
    ''' least one item in the combo; an empty combo throws and ends in AbEnd.
    ''' </summary>
    Sub DisableServerSelection() 'PROVVISORIO

        Try
            Logging.Writelog("DisableServerSelection()")
            '-------------------------------------------------------------------

            With gv_frmSelector
                .cbx_Computer.SelectedIndex = 0
                .cbx_Computer.Enabled = False
                .but_NetBrowser.Enabled = False
                .but_Seleziona.Enabled = False
            End With

        Catch ex As Exception
            AbEnd(gv_GlobalData, eAbendStatus.ProgramError, Nothing, GetTraceInfos(ex), ex.Message, Nothing)
        End Try

    End Sub

    ''' <summary>
    ''' Re-enables the selector form according to the prerequisite mode. With AutoDownload_File the
    ''' second combo entry is chosen when present, the combo and browse button stay disabled, and
    ''' only Seleziona is enabled. Any other mode selects the first entry and enables all three
    ''' controls.
    ''' </summary>
    Sub EnableServerSelection() 'PROVVISORIO

        Try
            Logging.Writelog("EnableServerSelection()")
            '-------------------------------------------------------------------
            Logging.Writelog("gv_GlobalData.SetupInfos.PreReqMode: " & gv_GlobalData.SetupInfos.PreReqMode.ToString)
            Select Case gv_GlobalData.SetupInfos.PreReqMode
                Case Enums.e__PreReqMode.AutoDownload_File
                    With gv_frmSelector
                        ' Index 1 is taken only when the combo box holds it.
                        If .cbx_Computer.Items.Count > 1 Then .cbx_Computer.SelectedIndex = 1
                        .cbx_Computer.Enabled = False
                        .but_NetBrowser.Enabled = False
                        .but_Seleziona.Enabled = True
                    End With
                Case Else
                    With gv_frmSelector
                        .cbx_Computer.SelectedIndex = 0
                        .cbx_Computer.Enabled = True
                        .but_NetBrowser.Enabled = True
                        .but_Seleziona.Enabled = True
                    End With
            End Select

            '-------------------------------------------------------------------
            Logging.Writelog("gv_GlobalData.SetupInfos.BTECHISLOCAL: " & gv_GlobalData.SetupInfos.BTECHISLOCAL.ToString)
            ' Checked after the mode switch so that, when set, it imposes the AutoDownload_File
            ' locked state over whatever Case Else enabled.
            If gv_GlobalData.SetupInfos.BTECHISLOCAL Then
                With gv_frmSelector
                    If .cbx_Computer.Items.Count > 1 Then .cbx_Computer.SelectedIndex = 1
                    .cbx_Computer.Enabled = False
                    .but_NetBrowser.Enabled = False
                    .but_Seleziona.Enabled = True
                End With
            End If


        Catch ex As Exception
            AbEnd(gv_GlobalData, eAbendStatus.ProgramError, Nothing, GetTraceInfos(ex), ex.Message, Nothing)
        End Try

    End Sub

#End Region

End Module

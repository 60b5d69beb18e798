Imports System.Windows.Forms
Imports GistCore
Imports GisTypeLib.Enums
Imports GisTypeLib.Structures
Imports Gistaller
Imports Xunit

''' <summary>The rules that the server, sigla and package list jobs rest on, in this process.</summary>
Public Class ServerRulesTests

    ''' <summary>
    ''' A fresh GlobalData for every test becomes the global that the rules read, so flags set by
    ''' one test do not leak into another.
    ''' </summary>
    Private ReadOnly m_data As New GlobalData

    Public Sub New()
        GlobalVars.gv_GlobalData = m_data
        m_data.Modes.GistallerType = e__GistallerType.ProgettoTest
    End Sub

    ''' <summary>
    ''' Builds a GiDesk pack with the given release and bracketed minimum. It also fills the pack
    ''' date and an empty table for auto items, so code that reads them finds values.
    ''' </summary>
    Private Shared Function Pack(ByVal p_version As String, ByVal p_minimum As String) As s__ProductPacking
        Return New s__ProductPacking With {.Name = "GiDesk", .SubProdotto = "GIDESK", .V_product = p_version, .V_Minime = p_minimum,
                                           .GiornoPack_s = "2021-04-15", .ListaAutoListViewItem = New Hashtable}
    End Function

    ''' <summary>
    ''' Turns a dotted version string into the version value that the install rule compares.
    ''' </summary>
    Private Shared Function Installed(ByVal p_version As String) As s__Version
        Return GisHelperFx.CommonFX.CFX_String2Ver(p_version)
    End Function

    <Fact>
    Public Sub IsInstallRequired_OnlyBetweenTheMinimumAndTheRelease_OrOnAnEmptySiglaForTheBaseInstallers()
        Dim count As Integer = 0
        Dim explain As String = String.Empty
        Dim release As s__ProductPacking = Pack("2021.04.1.0", "[2021.01.0.0]")
        Assert.True(SupportFx.Fx_IsInstallRequired(Installed("2021.02.1.0"), release, count, explain))
        Assert.Contains("può essere installata e verrà selezionata automaticamente", explain)
        Assert.False(SupportFx.Fx_IsInstallRequired(Installed("2021.04.1.0"), release, count, explain))
        Assert.False(SupportFx.Fx_IsInstallRequired(Installed("2021.05.1.0"), release, count, explain))
        Assert.False(SupportFx.Fx_IsInstallRequired(Installed("2020.12.1.0"), release, count, explain))
        Assert.False(SupportFx.Fx_IsInstallRequired(Installed("0.0.0.0"), release, count, explain))
        m_data.Modes.GistallerType = e__GistallerType.BaseCert
        Assert.True(SupportFx.Fx_IsInstallRequired(Installed("0.0.0.0"), release, count, explain))
        ' the installer types InstallerAz / InstAz2 install a forced pack whatever its versions
        m_data.Modes.GistallerType = e__GistallerType.InstallerAz
        ' With InstallerAz, ForceApplInstaller requires the install even when the installed
        ' version equals the release.
        release.ForceApplInstaller = True
        Assert.True(SupportFx.Fx_IsInstallRequired(Installed("2021.04.1.0"), release, count, explain))
    End Sub

    <Fact>
    Public Sub ProductComparer_SortsVersionsAndDates_BothWays_AndTheNameColumnAToZ()
        ' In columns 1 to 3, which hold versions and dates, the older row sorts first under Az
        ' (-1) and after under Za (1). In column 0, names B and A give 1 under Za as well, the
        ' sign an A-to-Z order gives.
        Dim older As New ListViewItem({"B", "2020.10.1.0", "2020.01.0.0", "2020-11-20"})
        Dim newer As New ListViewItem({"A", "2021.04.1.0", "2021.01.0.0", "2021-04-15"})
        For Each col As Integer In {1, 2, 3}
            Assert.Equal(-1, New FormHelper.lvwProductComparer(col, FormHelper.e__SortMode.Az).Compare(older, newer))
            Assert.Equal(1, New FormHelper.lvwProductComparer(col, FormHelper.e__SortMode.Za).Compare(older, newer))
        Next
        Assert.Equal(1, New FormHelper.lvwProductComparer(0, FormHelper.e__SortMode.Za).Compare(older, newer))
    End Sub

    <Fact>
    Public Sub SetColumnSortOrder_StartsEachColumnZToA_ThenToggles()
        ' The sort mode is kept per column number across calls. The first call for column 7 gives
        ' Za, each later call flips it, and column 8 starts again at Za.
        Assert.Equal(FormHelper.e__SortMode.Za, FormHelper.SetColumnSortOrder(7))
        Assert.Equal(FormHelper.e__SortMode.Az, FormHelper.SetColumnSortOrder(7))
        Assert.Equal(FormHelper.e__SortMode.Za, FormHelper.SetColumnSortOrder(7))
        Assert.Equal(FormHelper.e__SortMode.Za, FormHelper.SetColumnSortOrder(8))
    End Sub

    <Fact>
    Public Sub BuildList_ShowsTheInstallersAndTheSiglasPacks_OrOnlyTheInstallersOrTheSameYear()
        ' There are four packs: the installer release, the DEMO pack matching ProductPfxKey,
        ' another sigla's pack, and a $zz_storico pack. By default the installer and the DEMO pack
        ' are listed. ShowOnlyInstPack leaves only the installer. Adding ShowSameYearPack brings
        ' in the other 2021 pack, 2021.01.1.0, but not DEMO's 2020 one.
        Dim installer As s__ProductPacking = Pack("2021.04.1.0", "[2021.01.0.0]")
        m_data.Product.ProductPacks("$AA_installatore_|GiDesk|2021.04.1.0") = installer
        m_data.Product.ProductPacks("DEMO_GiDesk") = Pack("2020.10.1.0", "[2020.01.0.0]")
        m_data.Product.ProductPacks("OTHER_GiDesk") = Pack("2021.01.1.0", "[2020.01.0.0]")
        m_data.Product.ProductPacks("$zz_storico_GiDesk") = Pack("2019.01.1.0", "[2019.01.0.0]")
        m_data.Product.ProductPfxKey = "DEMO_"
        m_data.Product.SubProdottoInstaller = "GIDESK"
        m_data.ActiveGIS.InfoSiglaToInstall = New s__InfoSiglaInstallazione With {.Nome = "DEMO", .V_Installata = Installed("2021.02.1.0")}
        Assert.Equal({"2021.04.1.0", "2020.10.1.0"}, ListedVersions())

        installer.ShowOnlyInstPack = True
        ' The changed pack is stored again under its key, so the rebuild reads the new flag.
        m_data.Product.ProductPacks("$AA_installatore_|GiDesk|2021.04.1.0") = installer
        Assert.Equal({"2021.04.1.0"}, ListedVersions())

        installer.ShowSameYearPack = True
        m_data.Product.ProductPacks("$AA_installatore_|GiDesk|2021.04.1.0") = installer
        Assert.Equal({"2021.04.1.0", "2021.01.1.0"}, ListedVersions())
    End Sub

    ''' <summary>
    ''' Builds the selector list with p_checked, or a new table when none is given, and returns
    ''' column 1 of each row, the version, in list order.
    ''' </summary>
    Private Function ListedVersions(Optional ByVal p_checked As Hashtable = Nothing) As String()
        Dim checked As Hashtable = If(p_checked, New Hashtable)
        Assert.True(FormHelper.ListViewPro_BuildList(checked))
        Return (From item As ListViewItem In GlobalVars.gv_frmSelector.lvw_Products.Items Select item.SubItems(1).Text).ToArray()
    End Function

    <Fact>
    Public Sub BuildList_InMaintenance_ListsEveryPack_AndTagsEachAutoItemWithItsOwnPack()
        ' In maintenance, both installer packs and the auto item of the tools pack are listed. The
        ' versions are sorted before comparing, so the test ignores list order. CheckItems then
        ' runs with its boxes answered and must succeed.
        m_data.Modes.GistallerType = e__GistallerType.GistallerForMaint
        m_data.Product.GistallerProduct = e__GistallerProduct.GiDesk
        m_data.Product.ProductPacks("$AA_installatore_|GiDesk|2021.04.1.0") = Pack("2021.04.1.0", "[2021.01.0.0]")
        Dim tools As s__ProductPacking = Pack("2021.02.1.0", "[2021.01.0.0]")
        tools.ListaAutoListViewItem("extra") = New s__AutoListViewItem With {.Desc = "Extra", .Versione = "1.0.0.0", .InstallManager = "extra"}
        m_data.Product.ProductPacks("$AA_installatore_|GiTools|2021.02.1.0") = tools
        m_data.Product.ProductPfxKey = String.Empty
        m_data.Product.SubProdottoInstaller = "GIDESK"
        m_data.ActiveGIS.InfoSiglaToInstall = New s__InfoSiglaInstallazione With {.Nome = "DEMO", .V_Installata = Installed("2021.02.1.0")}
        Dim checked As New Hashtable
        Assert.Equal({"1.0.0.0", "2021.02.1.0", "2021.04.1.0"}, ListedVersions(checked).OrderBy(Function(v) v))
        Dim result As Boolean
        GistallerRun.AnsweringBoxes(Sub() result = FormHelper.ListViewPro_CheckItems(checked))
        Assert.True(result)
    End Sub

    <Fact>
    Public Sub ServerChoice_ALocalSetupOrALocalServerPack_KeepsThisPC()
        ' With BTECHISLOCAL and server program update both on, choosing SRV1 still keeps the local
        ' installer. UpdateServerCombo for giserver then selects the local entry of the combo.
        m_data.SetupInfos.BTECHISLOCAL = True
        m_data.UIforms.cbxServerProgramUpdateOn = True
        With GlobalVars.gv_frmSelector.cbx_Computer
            .Items.Clear()
            .Items.Add("SRV1")
            .SelectedIndex = 0
        End With
        Assert.True(FormHelper.Select_ServerToConnect())
        Assert.True(m_data.Modes.UseLocalInstaller)

        ' the Seleziona button refills the combo of a server pack with its events off
        m_data.Modes.UseLocalInstaller = True
        Assert.True(FormHelper.UpdateServerCombo("giserver"))
        Assert.Equal("(LOCALE: solo per questo pc)", GlobalVars.gv_frmSelector.cbx_Computer.SelectedItem)
    End Sub

    <Fact>
    Public Sub AutoItem_ForAnUnsupportedOSStaysOff_OthersJoinTheirInstallGroup()
        ' The OS label Sample OS matches the old item's SAMPLE OS despite the case, so checking
        ' that item is refused and G1 stays out. Checking the new item adds G2 and marks it
        ' IsSelected in its pack. Unchecking it removes G2.
        Dim installer As s__ProductPacking = Pack("2021.04.1.0", "[2021.01.0.0]")
        installer.ListaAutoListViewItem("old") = New s__AutoListViewItem With {.Desc = "Vecchio", .ListViewUnsupportedOS = "SAMPLE OS", .InstallGroup = "G1"}
        installer.ListaAutoListViewItem("new") = New s__AutoListViewItem With {.Desc = "Nuovo", .ListViewUnsupportedOS = "OTHER OS", .InstallGroup = "G2"}
        m_data.Product.ProductPacks("KEY") = installer
        m_data.SetupInfos.OSinfo.szOSlabel = "Sample OS"
        With GlobalVars.gv_frmSelector.lvw_Products.Items
            .Clear()
            ' Each tag joins a marker, the item key and the pack key with NUL characters. The
            ' handler finds the item in ProductPacks through these keys.
            .Add(New ListViewItem("Vecchio") With {.Tag = "@utoitem" & Chr(0) & "old" & Chr(0) & "KEY"})
            .Add(New ListViewItem("Nuovo") With {.Tag = "@utoitem" & Chr(0) & "new" & Chr(0) & "KEY"})
        End With
        ' The refused check shows a box, so it runs inside AnsweringBoxes. ItemCheckEventArgs
        ' takes the index, then the new value, then the current one.
        GistallerRun.AnsweringBoxes(Sub() Assert.False(FormHelper.ListViewPro_ItemCheck_AutoListViewItem(New ItemCheckEventArgs(0, CheckState.Checked, CheckState.Unchecked))))
        Assert.True(FormHelper.ListViewPro_ItemCheck_AutoListViewItem(New ItemCheckEventArgs(1, CheckState.Checked, CheckState.Unchecked)))
        Assert.True(m_data.UIforms.SelectedGroups.ContainsKey("G2"))
        Assert.False(m_data.UIforms.SelectedGroups.ContainsKey("G1"))
        Assert.True(CType(CType(m_data.Product.ProductPacks("KEY"), s__ProductPacking).ListaAutoListViewItem("new"), s__AutoListViewItem).IsSelected)
        Assert.True(FormHelper.ListViewPro_ItemCheck_AutoListViewItem(New ItemCheckEventArgs(1, CheckState.Unchecked, CheckState.Checked)))
        Assert.False(m_data.UIforms.SelectedGroups.ContainsKey("G2"))
    End Sub

    <Fact>
    Public Sub SiglaSelection_TicksOneOrAllSigleIntoSelectedSigs()
        ' SelectAll with True adds every child of the root to SelectedSigs by its text. SelectOne
        ' with False then removes just ALFA, leaving BETA.
        Dim root As New TreeNode("Elenco sigle") With {.Tag = "$root"}
        root.Nodes.Add(New TreeNode("ALFA") With {.Tag = "$sigla"})
        root.Nodes.Add(New TreeNode("BETA") With {.Tag = "$sigla"})
        Assert.True(FormHelper.TreeViewPro_SelectAll(root, True))
        Assert.Equal({"ALFA", "BETA"}, m_data.UIforms.UIoptions.SelectedSigs.Keys.Cast(Of String)().ToArray())
        Assert.True(FormHelper.TreeViewPro_SelectOne(root.Nodes(0), False))
        Assert.Equal({"BETA"}, m_data.UIforms.UIoptions.SelectedSigs.Keys.Cast(Of String)().ToArray())
    End Sub

    ''' <summary>Validates p_form's fields with p_box's text set, answering the boxes; True when it passed.</summary>
    Private Shared Function Validated(ByVal p_form As Form, ByVal p_box As TextBox, ByVal p_text As String) As Boolean
        Dim result As Boolean
        p_box.Text = p_text
        ' ValidateChildren runs the Validating handlers of the form's controls. The boxes they
        ' show are answered, so the call returns instead of waiting.
        GistallerRun.AnsweringBoxes(Sub() result = p_form.ValidateChildren())
        Return result
    End Function

    <Fact>
    Public Sub NewLocalSiglaDialog_RefusesBadNamesAndFolders()
        ' The refused names are a two-letter name, one with a space, one that is too long, con,
        ' and demo, which clashes with the existing DEMO despite the case. Each refusal puts the
        ' prompt text back in the box. The folder check refuses a bare /tmp, a path with a space,
        ' and a GISPAGHE folder.
        m_data.ActiveGIS.Installazioni("DEMO") = New s__Installation_SiglaIni With {.Sigla = "DEMO"}
        Dim dialog As frm_GisAppliOptLocal = GlobalVars.gv_frmGisAppliOptLocal
        ' The dialog is shown before validating. Finally hides the shared instance even when an
        ' assertion fails.
        dialog.Show()
        Try
            dialog.txt_AppDirectory.Text = "/tmp/sigle/nuova"
            For Each bad As String In {"ab", "a b", "UNNOMEDISIGLALUNGO123", "con", "demo"}
                Assert.False(Validated(dialog, dialog.txt_SiglaInstallazione, bad), bad)
                Assert.Equal("<Indicare il nome della nuova sigla>", dialog.txt_SiglaInstallazione.Text)
            Next
            Assert.True(Validated(dialog, dialog.txt_SiglaInstallazione, "NUOVA"))
            For Each bad As String In {"/tmp", "/tmp/a b", "/tmp/GISPAGHE"}
                Assert.False(Validated(dialog, dialog.txt_AppDirectory, bad), bad)
            Next
        Finally
            dialog.Hide()
        End Try
    End Sub

    <Fact>
    Public Sub NewRemoteSiglaDialog_RefusesBadServersPortsAndNames()
        ' Ports 80, 70000 and a non-number are refused, and each puts 16001 back. An empty or
        ' spaced server name is refused, leaving the port at 16002 and the server box equal to the
        ' dialog's NomeIPServer. A quote in the sigla is refused. A valid sigla stores the port
        ' into the GISacuini settings as 16002.
        Dim dialog As frm_GisAppliOptRemote = GlobalVars.gv_frmGisAppliOptRemote
        dialog.Show()
        Try
            dialog.txt_Sigla.Text = "NUOVA"
            dialog.txt_NomeIPServer.Text = "SRV1"
            For Each bad As String In {"80", "70000", "porta"}
                Assert.False(Validated(dialog, dialog.txt_AcuPortNo, bad), bad)
                Assert.Equal("16001", dialog.txt_AcuPortNo.Text)
            Next
            dialog.txt_AcuPortNo.Text = "16002"
            For Each bad As String In {"", "srv 1"}
                Assert.False(Validated(dialog, dialog.txt_NomeIPServer, bad), bad)
            Next
            Assert.Equal("16002", dialog.txt_AcuPortNo.Text)
            Assert.Equal(dialog.NomeIPServer, dialog.txt_NomeIPServer.Text)
            dialog.txt_NomeIPServer.Text = "SRV1"
            Assert.False(Validated(dialog, dialog.txt_Sigla, "a'b"))
            Assert.True(Validated(dialog, dialog.txt_Sigla, "NUOVA"))
            Assert.Equal(16002, m_data.Ini.GISacuini.PortaAthin)
        Finally
            dialog.Hide()
        End Try
    End Sub

End Class

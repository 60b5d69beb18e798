Imports GistCore
Imports GisTypeLib.Enums
Imports GisTypeLib.Structures
Imports Gistaller
Imports Xunit

''' <summary>What the selector's product combo, About box and Info report show.</summary>
Public Class FormsTests

    ''' <summary>
    ''' Setting SelectedIndex fires the combo's selection handler, which looks the shown name up in
    ''' ElencoProdotti; the status bar text is built from that entry's Desc and
    ''' SubProdottoInstaller.
    ''' </summary>
    <Fact>
    Public Sub PickingAProduct_ShowsItAndItsComponentInTheStatusBar()
        Dim data As New GlobalData
        GlobalVars.gv_GlobalData = data
        data.Product.ElencoProdotti("GIS Desktop") = New s__InfoProdotto With {.NomeInterno = "GiDesk", .Desc = "GIS per il desktop"}
        data.Product.SubProdottoInstaller = "GIDESK"
        With GlobalVars.gv_frmSelector.cbx_Prodotto
            .Items.Clear()
            .Items.Add("GIS Desktop")
            .SelectedIndex = 0
        End With
        Assert.Equal("GiDesk", data.Product.InfoProdottoAttivo.NomeInterno)
        Assert.Equal("Prodotto: GIS per il desktop  -  Componente: GIDESK", GlobalVars.gv_frmSelector.sbp_info.Text)
    End Sub

    <Fact>
    Public Sub AboutBox_ListsTheLoadedAssemblies_AndTheInfoReportTheEnvironment()
        ' The About box fills its text when shown, with each assembly name padded with dots before
        ' its version.
        GlobalVars.gv_About.Show()
        Assert.Matches("Gistaller\.+\d+\.\d+", GlobalVars.gv_About.rtf_infos.Text)
        GlobalVars.gv_About.Hide()

        Dim data As New GlobalData
        ' Set_AdminReport reads gv_GlobalData, so the fresh data must be assigned before the
        ' report is built.
        GlobalVars.gv_GlobalData = data
        data.ActiveGIS.COBOL.Version = e__COBOL.MICROFOCUS_9232
        data.ActiveGIS.SelectedServersNames.Add("SRV1")
        ' The count is set to match the one server name added.
        data.ActiveGIS.SelectedServersCount = 1
        Dim report As String = FormHelper.Set_AdminReport()
        Assert.Matches("COBOL attivo\.+ MICROFOCUS_9232", report)
        Assert.Matches("- IP/Nome\.+ SRV1", report)
    End Sub

End Class

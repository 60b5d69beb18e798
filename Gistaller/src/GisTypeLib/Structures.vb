''' <summary>
''' The records that the installer copies by value: versions, packs, products, sigle.
''' </summary>
Namespace Global.GisTypeLib.Structures

    Public Structure s__Version
        Public Major As Integer
        Public Minor As Integer
        Public BuildNumber As Integer
        Public Revision As Integer
    End Structure

    ''' <summary>One pack of a pack list (Product.ProductPacks).</summary>
    Public Structure s__ProductPacking
        Public Name As String
        Public BundleDesc As String
        Public PackDesc As String
        Public SubProdotto As String
        Public DirProdotto As String
        Public DllModule As String
        Public V_product As String
        Public V_Minime As String
        Public GiornoPack_s As String
        Public Gistallertype As Enums.e__GistallerType
        Public ShowOnlyInstPack As Boolean
        Public ShowSameYearPack As Boolean
        Public ContainerIsFolderGistaller As Boolean
        Public ContainerIsFolderGisUpdates As Boolean
        Public IsSelectedManual As Boolean
        Public IsSelectedAutoConfigure As Boolean
        Public ForceApplInstaller As Boolean
        ''' <summary>Item key to s__AutoListViewItem.</summary>
        Public ListaAutoListViewItem As Hashtable
    End Structure

    ''' <summary>One product of the product list (Product.ElencoProdotti).</summary>
    Public Structure s__InfoProdotto
        Public NomeInterno As String
        Public Nome As String
        Public Desc As String
    End Structure

    ''' <summary>An automatic item of a pack, shown in the package list under its condition.</summary>
    Public Structure s__AutoListViewItem
        Public Desc As String
        Public Versione As String
        Public Minima As String
        Public Data As String
        Public InstallManager As String
        Public InstallGroup As String
        Public ListViewShowCondition As String
        Public ListViewUnsupportedOS As String
        Public IsSelected As Boolean
    End Structure

    Public Structure s__InfoSiglaInstallazione
        Public Nome As String
        Public V_Installata As s__Version
        Public RootPath As String
    End Structure

    ''' <summary>One GIS installation of this PC (ActiveGIS.Installazioni).</summary>
    Public Structure s__Installation_SiglaIni
        Public Structure s__GiSLocal
            Public GisRootPath As String
        End Structure
        Public Structure s__GiDesk
            Public Version As s__Version
        End Structure
        Public Sigla As String
        Public GiSLocal As s__GiSLocal
        Public GiDesk As s__GiDesk
    End Structure

    Public Structure s__TerminateOpt
        Public NoOpt As Boolean
    End Structure

End Namespace

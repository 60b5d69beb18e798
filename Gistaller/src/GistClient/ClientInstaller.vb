Imports System.IO
Imports GistCore

Namespace Global.GistClient

    ''' <summary>The installer of the GIS client (packs of DllModule GistClientW).</summary>
    Public Module ClientInstaller

        ''' <summary>
        ''' Installs the active pack: its folder of the installer is copied into the client folder
        ''' (GiDesk) and its version is recorded for the sigla, whose root is made when it is new.
        ''' </summary>
        Public Function RunInstall(ByVal p_GlobalData As GlobalData) As Boolean
            Dim pack As GisTypeLib.Structures.s__ProductPacking = p_GlobalData.Product.PackProdottoAttivo
            Dim root As String = InstalledInfos.SiglaRoot(p_GlobalData)
            Logging.Writelog("ClientInstaller.RunInstall: " & pack.Name & " " & pack.V_product & " -> " & p_GlobalData.Paths.GiDesk_P.GiDeskDir & ", sigla root " & root)
            If Not Global.Gistaller.SupportFx.Fx_CopyDir(Storage.PackFolder(p_GlobalData, pack), p_GlobalData.Paths.GiDesk_P.GiDeskDir) Then Return False
            Directory.CreateDirectory(root)
            InstalledInfos.RecordSigla(p_GlobalData, root, pack.V_product)
            Return True
        End Function

    End Module

End Namespace

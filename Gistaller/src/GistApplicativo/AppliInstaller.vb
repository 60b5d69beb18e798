Imports GistCore

Namespace Global.GistApplicativo

    ''' <summary>The installer of the GIS applications (packs of DllModule GistAppli).</summary>
    Public Module AppliInstaller

        ''' <summary>
        ''' Copies the active pack's folder of the installer into the sigla's root, records the pack
        ''' in the pack list of the sigla's server and lets the users in again.
        ''' </summary>
        Public Function RunAppliInstaller(ByVal p_GlobalData As GlobalData, ByVal p_seq As Integer, ByVal p_total As Integer) As Boolean
            Dim pack As GisTypeLib.Structures.s__ProductPacking = p_GlobalData.Product.PackProdottoAttivo
            Dim root As String = InstalledInfos.SiglaRoot(p_GlobalData)
            Logging.Writelog("RunAppliInstaller " & p_seq.ToString & "/" & p_total.ToString & ": " & pack.Name & " " & pack.V_product & " -> " & root)
            If Not Global.Gistaller.SupportFx.Fx_CopyDir(Storage.PackFolder(p_GlobalData, pack), root) Then Return False
            InstalledInfos.RecordPack(p_GlobalData, pack)
            RemoteExecute.ReleaseUserLocks(root)
            Return True
        End Function

    End Module

End Namespace

Imports System.IO
Imports GistCore

Namespace Global.GistServer

    ''' <summary>The installer of the GIS server component (packs of DllModule GistServer).</summary>
    Public Module ServerInstaller

        ''' <summary>
        ''' Copies the active pack's folder of the installer into the giserver folder of the chosen
        ''' server (this PC's GISERVERDIR for the local installer) and records the pack's version
        ''' in that server's server.ini.
        ''' </summary>
        Public Function RunInstall(ByVal p_GlobalData As GlobalData) As Boolean
            Dim pack As GisTypeLib.Structures.s__ProductPacking = p_GlobalData.Product.PackProdottoAttivo
            Dim folder As String = RemoteExecute.ServerFolder(p_GlobalData, p_GlobalData.UIforms.NomeIpServer)
            Dim target As String
            If p_GlobalData.Modes.UseLocalInstaller OrElse folder Is Nothing Then
                target = p_GlobalData.Paths.giserver_P.giserver
                folder = target
            Else
                target = Path.Combine(folder, "giserver")
            End If
            Logging.Writelog("ServerInstaller.RunInstall: " & pack.Name & " " & pack.V_product & " -> " & target)
            If Not Global.Gistaller.SupportFx.Fx_CopyDir(Storage.PackFolder(p_GlobalData, pack), target) Then Return False
            Dim tf As New GisIniFile.GetPut With {.FileName = Path.Combine(folder, "server.ini"), .SectionName = "Server", .EntryName = "Version"}
            tf.PutValue(pack.V_product)
            Return True
        End Function

        ''' <summary>The version of the chosen server (its server.ini); p_version stays as it is when unknown.</summary>
        Public Sub GetServerVersion(ByVal p_GlobalData As GlobalData, ByRef p_version As String)
            Dim folder As String = RemoteExecute.ServerFolder(p_GlobalData, p_GlobalData.UIforms.NomeIpServer)
            If folder IsNot Nothing Then p_version = Storage.IniValue(Path.Combine(folder, "server.ini"), "Server", "Version", p_version)
        End Sub

    End Module

End Namespace

Imports GistCore

Namespace Global.GistServer

    Public Module ServerInstaller

        Public Function RunInstall(ByVal p_GlobalData As GlobalData) As Boolean
            Throw New NotImplementedException("issue 5: Installation")
        End Function

        ''' <summary>The version of the chosen server (its server.ini); p_version stays as it is when unknown.</summary>
        Public Sub GetServerVersion(ByVal p_GlobalData As GlobalData, ByRef p_version As String)
            Dim folder As String = RemoteExecute.ServerFolder(p_GlobalData, p_GlobalData.UIforms.NomeIpServer)
            If folder IsNot Nothing Then p_version = Storage.IniValue(IO.Path.Combine(folder, "server.ini"), "Server", "Version", p_version)
        End Sub

    End Module

End Namespace

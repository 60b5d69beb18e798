Imports GistCore

Namespace Global.GistServer

    Public Module ServerInstaller

        Public Function RunInstall(ByVal p_GlobalData As GlobalData) As Boolean
            Throw New NotImplementedException("issue 5: Installation")
        End Function

        Public Sub GetServerVersion(ByVal p_GlobalData As GlobalData, ByRef p_version As String)
            Throw New NotImplementedException("issue 4: Server, sigle and the package list")
        End Sub

    End Module

End Namespace

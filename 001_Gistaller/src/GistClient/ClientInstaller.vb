Imports GistCore

Namespace Global.GistClient

    Public Module ClientInstaller

        Public Function RunInstall(ByVal p_GlobalData As GlobalData) As Boolean
            Throw New NotImplementedException("issue 5: Installation")
        End Function

    End Module

End Namespace

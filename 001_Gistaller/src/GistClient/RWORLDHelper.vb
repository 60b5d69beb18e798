Imports GistCore

Namespace Global.GistClient

    Public Module RWORLDHelper

        Public Function StopGNClient(ByVal p_GlobalData As GlobalData) As Boolean
            Throw New NotImplementedException("issue 5: Installation")
        End Function

        Public Function RestartGNClient(ByVal p_GlobalData As GlobalData) As Boolean
            Throw New NotImplementedException("issue 5: Installation")
        End Function

    End Module

End Namespace

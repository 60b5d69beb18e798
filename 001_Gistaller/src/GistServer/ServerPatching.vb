Imports GistCore

Namespace Global.GistServer

    Public Module ServerPatching

        Public m_RequestNewSelect As Boolean

        Public Function IsSomePatchActionRequired(ByVal p_GlobalData As GlobalData) As Boolean
            Throw New NotImplementedException("issue 4: Server, sigle and the package list")
        End Function

        Public Function CheckAndExecuteServerPatching(ByVal p_GlobalData As GlobalData) As Boolean
            Throw New NotImplementedException("issue 4: Server, sigle and the package list")
        End Function

    End Module

End Namespace

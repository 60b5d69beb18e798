Namespace Global.GistCore

    ''' <summary>What the installer brings from, or asks of, a GIS server.</summary>
    Public Module RemoteExecute

        Public Function Get_ExistDirInstalledSigInfo(ByVal p_GlobalData As GlobalData) As Boolean
            Throw New NotImplementedException("issue 4: Server, sigle and the package list")
        End Function

        Public Function GistUserLocks_GetSet(ByVal p_GlobalData As GlobalData) As Boolean
            Throw New NotImplementedException("issue 5: Installation")
        End Function

    End Module

End Namespace

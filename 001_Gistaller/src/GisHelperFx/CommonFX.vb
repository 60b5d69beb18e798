Imports GistCore
Imports GisTypeLib.Structures

Namespace Global.GisHelperFx

    Public Module CommonFX

        Public Function CFX_String2Ver(ByVal p_version As String) As s__Version
            Throw New NotImplementedException("issue 3: Start-up data and wizard routing")
        End Function

        Public Function CFX_Ver2String(ByVal p_version As s__Version) As String
            Throw New NotImplementedException("issue 3: Start-up data and wizard routing")
        End Function

        Public Function CFX_String2PaddedString(ByVal p_version As String) As String
            Throw New NotImplementedException("issue 5: Installation")
        End Function

        Public Function CFX_SetUserGroupRights(ByVal p_folder As String, ByVal p_recursive As Boolean) As Boolean
            Throw New NotImplementedException("issue 5: Installation")
        End Function

        Public Function CFX_SetAdminGroupRights(ByVal p_folder As String, ByVal p_recursive As Boolean) As Boolean
            Throw New NotImplementedException("issue 5: Installation")
        End Function

        ''' <summary>The default folder of a new local sigla.</summary>
        Public Function Fx_ComposeAPdir(ByVal p_GlobalData As GlobalData) As String
            Throw New NotImplementedException("issue 5: Installation")
        End Function

    End Module

End Namespace

Imports GistCore

Namespace Global.GistApplicativo

    Public Module AppliInstaller

        Public Function RunAppliInstaller(ByVal p_GlobalData As GlobalData, ByVal p_seq As Integer, ByVal p_total As Integer) As Boolean
            Throw New NotImplementedException("issue 5: Installation")
        End Function

    End Module

End Namespace

Imports GistCore

Namespace Global.GistServer

    ''' <summary>Reports whether a runtime licence is present; it makes no licence.</summary>
    Public Module AcuLicense

        Public Function RuntimeLicV3Exist(ByVal p_GlobalData As GlobalData) As Boolean
            Throw New NotImplementedException("issue 3: Start-up data and wizard routing")
        End Function

    End Module

End Namespace

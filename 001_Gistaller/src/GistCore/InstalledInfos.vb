Namespace Global.GistCore

    ''' <summary>The GIS installations of this PC.</summary>
    Public Module InstalledInfos

        Public Function GetInstallationInfo(ByVal p_GlobalData As GlobalData) As Boolean
            Throw New NotImplementedException("issue 3: Start-up data and wizard routing")
        End Function

    End Module

End Namespace

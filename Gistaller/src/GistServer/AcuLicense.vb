Imports System.IO
Imports GistCore

Namespace Global.GistServer

    ''' <summary>Reports whether a runtime licence is present; it makes no licence.</summary>
    Public Module AcuLicense

        ''' <summary>Whether the runtime's licence file (wrun32.alc beside the runtime) is there.</summary>
        Public Function RuntimeLicV3Exist(ByVal p_GlobalData As GlobalData) As Boolean
            Dim runtime As String = p_GlobalData.ActiveGIS.COBOL.AcuRunExePath
            Return runtime <> String.Empty AndAlso File.Exists(Path.Combine(Path.GetDirectoryName(runtime), "wrun32.alc"))
        End Function

    End Module

End Namespace

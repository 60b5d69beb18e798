Namespace Global.GistCore

    ''' <summary>Exit codes of AbEnd.</summary>
    Public Enum eAbendStatus
        NormalEnding = 0
        ProgramError = 1
    End Enum

    ''' <summary>Exit code of AbEnd for an error with no code of its own.</summary>
    Public Enum E_GIS_ERROR
        UnNamedException = 1
    End Enum

    ''' <summary>Exit codes of AbEnd for the states the wizard routing can't handle.</summary>
    Public Module ConstsAriap
        Public Const TrapID__UIWizardMode_Unexpected As Integer = 101
        Public Const TrapID__NA_Layout As Integer = 102
        Public Const TrapID__NA_Gistype As Integer = 103
    End Module

End Namespace

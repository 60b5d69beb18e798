''' <summary>Constants of the installer.</summary>
Namespace Global.GisTypeLib

    Public Module Konstants
        ''' <summary>Path separator of the installer's paths.</summary>
        Public Const k__dsp As String = "\"
        ''' <summary>Names that a sigla can't take (upper case): the reserved device names.</summary>
        Public ReadOnly k__IllegalDirs As String() = {"CON", "PRN", "AUX", "NUL", "COM1", "COM2", "COM3", "COM4", "LPT1", "LPT2", "LPT3"}
    End Module

End Namespace

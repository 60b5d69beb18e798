Namespace Global.GistCore

    ''' <summary>Title and version of the installer that runs, for the boxes and the log.</summary>
    Public Class GistCoreGlobal
        Public Shared GistallerTitle As String = String.Empty
        Public Shared GistallerVersion As String = String.Empty
    End Class

End Namespace

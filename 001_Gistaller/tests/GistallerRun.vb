Imports System.IO
Imports Xunit

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Runs Gistaller.exe as a child process on a copy of the sample environment in stubs/, under
''' the test run's display, pressing the given keys in whatever box it shows.
''' </summary>
Friend Class GistallerRun

    Public ReadOnly Sample As String
    Public ExitCode As Integer

    Public Sub New()
        Sample = Path.Combine(Path.GetTempPath(), "gistaller-test-" & Guid.NewGuid().ToString("N"))
        CopyDir(Path.GetFullPath(Path.Combine(AppContext.BaseDirectory, "..", "..", "..", "..", "..", "stubs")), Sample)
    End Sub

    Public ReadOnly Property SettingsFile As String
        Get
            Return Path.Combine(Sample, "gistallersys.ini")
        End Get
    End Property

    Public ReadOnly Property Log As String
        Get
            Dim logPath As String = Path.Combine(Sample, "temp", "Gistaller.logs", "logclient", "Gistaller.log")
            Return If(File.Exists(logPath), File.ReadAllText(logPath), String.Empty)
        End Get
    End Property

    ''' <summary>Starts the program, presses p_keys (xdotool names) until it ends, returns its exit code.</summary>
    Public Function Run(ByVal p_keys As String, ByVal p_settings As String, ByVal ParamArray p_args() As String) As Integer
        Dim info As New ProcessStartInfo("mono")
        info.Arguments = """" & Path.Combine(AppContext.BaseDirectory, "Gistaller.exe") & """ " & String.Join(" ", p_args)
        info.UseShellExecute = False
        info.EnvironmentVariables("MONO_IOMAP") = "all"
        If p_settings Is Nothing Then
            info.EnvironmentVariables.Remove("GISTALLERSYS")
        Else
            info.EnvironmentVariables("GISTALLERSYS") = p_settings
        End If
        Using p As Process = Process.Start(info)
            Dim waited As Integer = 0
            Do Until p.WaitForExit(700)
                waited += 700
                If waited > 30000 Then p.Kill() : Throw New TimeoutException("Gistaller did not end")
                If p_keys <> String.Empty Then Process.Start("xdotool", "key " & p_keys).WaitForExit()
            Loop
            ExitCode = p.ExitCode
        End Using
        Return ExitCode
    End Function

    Public Sub WriteFile(ByVal p_relative As String, ByVal p_text As String)
        File.WriteAllText(Path.Combine(Sample, p_relative), p_text)
    End Sub

    Private Shared Sub CopyDir(ByVal p_from As String, ByVal p_to As String)
        Directory.CreateDirectory(p_to)
        For Each f As String In Directory.GetFiles(p_from)
            File.Copy(f, Path.Combine(p_to, Path.GetFileName(f)))
        Next
        For Each d As String In Directory.GetDirectories(p_from)
            CopyDir(d, Path.Combine(p_to, Path.GetFileName(d)))
        Next
    End Sub

End Class

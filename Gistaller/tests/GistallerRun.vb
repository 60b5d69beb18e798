Imports System.IO
Imports System.Threading
Imports Xunit

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Runs Gistaller.exe as a child process on a copy of the sample environment in stubs/, under
''' the test run's display, and works its windows with xdotool steps ("key alt+e", ...).
''' </summary>
Friend Class GistallerRun

    ''' <summary>Esci, then Yes in its confirmation.</summary>
    Public Shared ReadOnly EsciYes As String() = {Click("&Esci"), "key Tab", "key Return"}
    ''' <summary>The user-cancel code 2147483583 as the process ends with it (its low byte).</summary>
    Public Const UserCancelCode As Integer = 191

    ''' <summary>The server combo of the selector (it shows this PC's name).</summary>
    Public Const ServerCombo As String = "search --onlyvisible --name ^vm$ mousemove --window %1 20 8 click 1"

    ''' <summary>p_steps, then Esci and Yes.</summary>
    Public Shared Function ThenEsciYes(ByVal ParamArray p_steps As String()) As String()
        Return p_steps.Concat(EsciYes).ToArray()
    End Function

    ''' <summary>The step that clicks the button whose text is p_text.</summary>
    Public Shared Function Click(ByVal p_text As String) As String
        Return "search --onlyvisible --name ^" & p_text.Replace(" ", ".") & "$ mousemove --window %1 10 10 click 1"
    End Function

    ''' <summary>The step that clicks the selector at (x, y) of its window, found through its Seleziona button.</summary>
    Public Shared Function ClickSelector(ByVal p_x As Integer, ByVal p_y As Integer) As String
        Return "search --onlyvisible --name ^&Seleziona$ mousemove --window %1 -- " & (p_x - 560).ToString & " " & (p_y - 15).ToString & " click 1"
    End Function

    ''' <summary>Runs p_action in this process while a background thread answers each box with its OK.</summary>
    Public Shared Sub AnsweringBoxes(ByVal p_action As Action)
        Dim running As Boolean = True
        Dim presser As New Thread(Sub()
                                      While running
                                          Thread.Sleep(400)
                                          Process.Start("xdotool", Click("OK")).WaitForExit()
                                      End While
                                  End Sub)
        presser.Start()
        Try
            p_action()
        Finally
            running = False
            presser.Join()
        End Try
    End Sub

    Public ReadOnly Sample As String
    ''' <summary>The settings file that GISTALLERSYS names; Nothing leaves the variable unset.</summary>
    Public Settings As String

    Public Sub New()
        Sample = Path.Combine(Path.GetTempPath(), "gistaller-test-" & Guid.NewGuid().ToString("N"))
        CopyDir(Path.GetFullPath(Path.Combine(AppContext.BaseDirectory, "..", "..", "..", "..", "..", "stubs")), Sample)
        Settings = Path.Combine(Sample, "gistallersys.ini")
    End Sub

    Public ReadOnly Property Log As String
        Get
            Dim logPath As String = Path.Combine(Sample, "temp", "Gistaller.logs", "logclient", "Gistaller.log")
            If Not File.Exists(logPath) Then Return String.Empty
            Using reader As New StreamReader(New FileStream(logPath, FileMode.Open, FileAccess.Read, FileShare.ReadWrite))
                Return reader.ReadToEnd()
            End Using
        End Get
    End Property

    ''' <summary>
    ''' Starts the program with p_args in the sample folder (as start.sh does), waits until its log holds p_waitFor (when given), then
    ''' runs each xdotool step in turn and returns the exit code.
    ''' </summary>
    Public Function Run(ByVal p_args As String(), ByVal p_waitFor As String, ByVal ParamArray p_steps As String()) As Integer
        Dim info As New ProcessStartInfo("mono")
        info.Arguments = """" & Path.Combine(AppContext.BaseDirectory, "Gistaller.exe") & """ " & String.Join(" ", p_args)
        info.UseShellExecute = False
        info.WorkingDirectory = Sample
        info.EnvironmentVariables("MONO_IOMAP") = "all"
        If Settings Is Nothing Then
            info.EnvironmentVariables.Remove("GISTALLERSYS")
        Else
            info.EnvironmentVariables("GISTALLERSYS") = Settings
        End If
        Using p As Process = Process.Start(info)
            Dim waited As Integer = 0
            Do While p_waitFor <> String.Empty AndAlso Not Log.Contains(p_waitFor) AndAlso Not p.HasExited AndAlso waited < 30000
                Thread.Sleep(250)
                waited += 250
            Loop
            For Each stepArgs As String In p_steps
                Thread.Sleep(1500)
                If p.HasExited Then Exit For
                Process.Start("xdotool", stepArgs).WaitForExit()
            Next
            If Not p.WaitForExit(30000) Then
                p.Kill()
                Throw New TimeoutException("Gistaller did not end; log:" & vbLf & Log)
            End If
            Return p.ExitCode
        End Using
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

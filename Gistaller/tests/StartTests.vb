Imports System.IO
Imports Xunit

''' <summary>Issue 2's jobs: the start with no argument, the start-up checks and their error ends.</summary>
Public Class StartTests

    ''' <summary>
    ''' The same starter argument as in ServerTests.
    ''' </summary>
    Private Const Starter As String = "/STARTER:SETUP,P1,S1"

    <Fact>
    Public Sub NoArgument_ShowsTheVersionBoxAndEndsWith0()
        Dim run As New GistallerRun()
        ' With no arguments the run waits for Get_CommandParms, and one Return closes the version
        ' box.
        Assert.Equal(0, run.Run({}, "Get_CommandParms", "key Return"))
    End Sub

    <Theory>
    <InlineData(Starter)>
    <InlineData("/STARTER:GISETUPPRE,P1,S0")>
    Public Sub Starter_RunsTheChecksAndReadsBootAndGistIni(ByVal p_starter As String)
        Dim run As New GistallerRun()
        ' Each starter form must get through all start-up checks to the main window, where EsciYes
        ' ends the run.
        Assert.Equal(GistallerRun.UserCancelCode, run.Run({p_starter}, "while not oK", GistallerRun.EsciYes))
        Dim log As String = run.Log
        Assert.Contains("Assemblies attivi", log)
        Assert.Contains("Gistaller.......................: ", log)
        ' Each stage must appear in the log, in any order.
        For Each stage As String In {"IstanzeMenuGIStaller", "exename: acuthin", "exename: wrun32", "exename: sview", "exename: GiDeskMenu"}
            Assert.Contains(stage, log)
        Next
        ' One token is allowed between the step name and its True result.
        Assert.Matches("Set_GistallerLock\s+\S+\s+True", log)
        Assert.Matches("ParseStarter\s+\S+\s+True", log)
        Assert.Contains(".ProcessorArchitecture:P64", log)
        Assert.Contains("BTECHISLOCAL, False", log)
        Assert.Contains("gv_GlobalData.Modes.GistallerType: ", log)
    End Sub

    <Fact>
    Public Sub ErrorPaths_EndWithTheirCodeAndSayWhy()
        ' an unknown option
        Dim run As New GistallerRun()
        ' The log must show Get_CommandParms both before and after the AbEnd line with code 1.
        Assert.Equal(1, run.Run({"/UNKNOWN"}, "Get_CommandParms", "key Return"))
        Assert.Matches("Get_CommandParms[\s\S]*AbEnd, code: 1[\s\S]*Get_CommandParms", run.Log)

        ' more than five arguments: two boxes
        run = New GistallerRun()
        ' Six arguments raise two message boxes, hence two Returns, and still end with code 1.
        Assert.Equal(1, run.Run({"a", "b", "c", "d", "e", "f"}, "Get_CommandParms", "key Return", "key Return"))
        Assert.Matches("AbEnd, code: 1[\s\S]*Get_CommandParms", run.Log)

        ' GISTALLERSYS unset, or naming no file: code 2 and no log
        run = New GistallerRun()
        ' Both cases pass an empty wait and no steps. The run must end with code 2 on its own
        ' without writing any log.
        run.Settings = Nothing
        Assert.Equal(2, run.Run({Starter}, String.Empty))
        run.Settings = Path.Combine(run.Sample, "missing.ini")
        Assert.Equal(2, run.Run({Starter}, String.Empty))
        Assert.Equal(String.Empty, run.Log)

        ' an unknown gTipoGist ends with its message, and the lock file and gisboot.ini go
        run = New GistallerRun()
        ' zz is not a known gTipoGist. The run must end with code 1 and remove gistaller.lock and
        ' gisboot.ini, as checked below.
        run.WriteFile(Path.Combine("installer", "gist.ini"), "[GIST]" & vbLf & "gTipoGist=zz" & vbLf)
        Assert.Equal(1, run.Run({Starter}, String.Empty))
        Assert.Contains("message: gTipoGist sconosciuto: zz", run.Log)
        Assert.False(File.Exists(Path.Combine(run.Sample, "temp", "gistaller.lock")))
        Assert.False(File.Exists(Path.Combine(run.Sample, "installer", "gisboot.ini")))
    End Sub

    <Fact>
    Public Sub RunningAcuthin_AsksToRetry_AndNoEndsTheRun()
        Dim fake As String = Path.Combine(Path.GetTempPath(), "acuthin")
        ' A copy of /bin/sleep named acuthin gives a running process with that name for 60
        ' seconds. This needs /bin/sleep to exist.
        File.Copy("/bin/sleep", fake, True)
        Using acuthin As Process = Process.Start(fake, "60")
            Try
                Dim run As New GistallerRun()
                ' Yes asks again while acuthin runs; No ends the run
                Assert.Equal(1, run.Run({Starter}, "GetActiveInstanceCount acuthin", "key Return", "key Tab", "key Return"))
                Assert.Matches("t_serviceon: True[\s\S]*t_serviceon: True[\s\S]*message: E' in esecuzione AcuThin\.", run.Log)
            Finally
                ' Kill runs even when an assertion fails, so the fake acuthin never outlives the
                ' test.
                acuthin.Kill()
            End Try
        End Using
    End Sub

End Class

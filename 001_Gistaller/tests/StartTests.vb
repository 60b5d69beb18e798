Imports System.IO
Imports Xunit

''' <summary>Issue 2's jobs: the start with no argument, the start-up checks and their error ends.</summary>
Public Class StartTests

    <Fact>
    Public Sub NoArgument_ShowsTheVersionBoxAndEndsWith0()
        Dim run As New GistallerRun()
        Assert.Equal(0, run.Run("Return", run.SettingsFile))
        Assert.Contains("Get_CommandParms", run.Log)
    End Sub

    <Theory>
    <InlineData("/STARTER:SETUP,P1,S1")>
    <InlineData("/STARTER:GISETUPPRE,P1,S0")>
    Public Sub Starter_RunsTheChecksAndReadsBootAndGistIni(ByVal p_starter As String)
        Dim run As New GistallerRun()
        run.Run("Return", run.SettingsFile, p_starter)
        Dim log As String = run.Log
        Assert.Contains("Assemblies attivi", log)
        Assert.Contains("Gistaller.......................: ", log)
        For Each stage As String In {"IstanzeMenuGIStaller", "exename: acuthin", "exename: wrun32", "exename: sview", "exename: GiDeskMenu"}
            Assert.Contains(stage, log)
        Next
        Assert.Matches("Set_GistallerLock\s+\S+\s+True", log)
        Assert.Contains("ParseStarter", log)
        Assert.Contains(".ProcessorArchitecture:P64", log)
        Assert.Contains("BTECHISLOCAL, False", log)
        Assert.Contains("Inipath: ", log)
        Assert.Contains("ResetCOBOLDefs", log)
    End Sub

    <Fact>
    Public Sub ErrorPaths_EndWithTheirCodeAndSayWhy()
        ' an unknown option
        Dim run As New GistallerRun()
        Assert.Equal(1, run.Run("Return", run.SettingsFile, "/UNKNOWN"))
        Assert.Matches("Get_CommandParms[\s\S]*AbEnd, code: 1", run.Log)

        ' more than five arguments
        run = New GistallerRun()
        Assert.Equal(1, run.Run("Return", run.SettingsFile, "a", "b", "c", "d", "e", "f"))
        Assert.Matches("Get_CommandParms[\s\S]*AbEnd, code: 1", run.Log)

        ' GISTALLERSYS unset, or naming no file: code 2 and no log
        run = New GistallerRun()
        Assert.Equal(2, run.Run(String.Empty, Nothing, "/STARTER:SETUP,P1,S1"))
        Assert.Equal(2, run.Run(String.Empty, Path.Combine(run.Sample, "missing.ini"), "/STARTER:SETUP,P1,S1"))
        Assert.Equal(String.Empty, run.Log)

        ' an unknown gTipoGist ends with its message, and the lock file and gisboot.ini go
        run = New GistallerRun()
        run.WriteFile(Path.Combine("installer", "gist.ini"), "[GIST]" & vbCrLf & "gTipoGist=zz" & vbCrLf)
        Assert.Equal(1, run.Run("Return", run.SettingsFile, "/STARTER:SETUP,P1,S1"))
        Assert.Contains("message: gTipoGist sconosciuto: zz", run.Log)
        Assert.False(File.Exists(Path.Combine(run.Sample, "temp", "gistaller.lock")))
        Assert.False(File.Exists(Path.Combine(run.Sample, "installer", "gisboot.ini")))
    End Sub

    <Fact>
    Public Sub RunningAcuthin_AsksToRetry_AndNoEndsTheRun()
        Dim fake As String = Path.Combine(Path.GetTempPath(), "acuthin")
        File.Copy("/bin/sleep", fake, True)
        Using acuthin As Process = Process.Start(fake, "60")
            Try
                Dim run As New GistallerRun()
                Assert.Equal(1, run.Run("Tab Return", run.SettingsFile, "/STARTER:SETUP,P1,S1"))
                Assert.Contains("message: E' in esecuzione AcuThin.", run.Log)
            Finally
                acuthin.Kill()
            End Try
        End Using
    End Sub

End Class

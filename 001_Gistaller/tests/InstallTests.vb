Imports System.IO
Imports Xunit

''' <summary>Issue 5's jobs: "Installa >" installs the chosen packs and records them.</summary>
Public Class InstallTests

    Private Const Starter As String = "/STARTER:SETUP,P1,S1"

    <Fact>
    Public Sub Installa_OnALocalSigla_InstallsAndRecordsTheVersion_TheNextRunHasNothingLeft()
        Dim run As New GistallerRun()
        Assert.Equal(0, run.Run({Starter}, "while not oK", GistallerRun.ClickSelector(72, 100), GistallerRun.Click("&Installa >")))
        Assert.True(File.Exists(Path.Combine(run.Sample, "gidesk", "gidesk.txt")))
        Assert.Contains("GiDeskVersion=2021.04.1.0", File.ReadAllText(Path.Combine(run.Sample, "gidesk", "installazioni.ini")))
        Assert.Matches("ClientInstaller.RunInstall: GiDesk 2021.04.1.0[\s\S]*AbEnd, code: 0", run.Log)

        Assert.Equal(GistallerRun.UserCancelCode, run.Run({Starter}, "while not oK",
            GistallerRun.ThenEsciYes(GistallerRun.ClickSelector(72, 100), GistallerRun.Click("&Installa >"), "key Return")))
        Assert.Matches("t_name: DEMO[\s\S]*NO, add checked[\s\S]*CanStartInstaller\s+\S+\s+False", run.Log)
    End Sub

    <Fact>
    Public Sub Installa_OnAServerSigla_RecordsTheVersionInItsInfoFile()
        Dim run As New GistallerRun()
        run.WriteFile(Path.Combine("installer", "gist.ini"), "[GIST]" & vbLf & "gTipoGist=bc" & vbLf)
        Assert.Equal(0, run.Run({Starter}, "while not oK", GistallerRun.ServerCombo, "key ctrl+a", "type SRV1",
                                GistallerRun.Click("&Seleziona"), GistallerRun.ClickSelector(72, 100), GistallerRun.Click("&Installa >")))
        Assert.Contains("SiglaVinstallata=2021.04.1.0", File.ReadAllText(Path.Combine(run.Sample, "servers", "SRV1", "ALFA_GiDesk.ini")))
    End Sub

    <Fact>
    Public Sub GisLive_InstallsWithoutADialog()
        Dim run As New GistallerRun()
        run.WriteFile(Path.Combine("installer", "GistSettings.ini"), "[GisLive]" & vbLf & "IsOn=1" & vbLf & "Modo=1" & vbLf)
        Assert.Equal(0, run.Run({Starter}, String.Empty))
        Assert.Contains("GiDeskVersion=2021.04.1.0", File.ReadAllText(Path.Combine(run.Sample, "gidesk", "installazioni.ini")))
        Assert.DoesNotContain("while not oK", run.Log)
    End Sub

End Class

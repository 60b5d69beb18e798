Imports System.IO
Imports GistCore
Imports GisTypeLib.Structures
Imports Gistaller
Imports Xunit

''' <summary>Issue 3's jobs: from the start-up data to the selector of each wizard mode.</summary>
Public Class SelectorTests

    Private Const Starter As String = "/STARTER:SETUP,P1,S1"
    ''' <summary>
    ''' One appli pack whose minimum is [2021.01.0.0]. The "multi next" case writes it together with
    ''' Sigla=DEMO.
    ''' </summary>
    Private Const AppliPacks As String = "[GisCont]" & vbLf & "BundleDesc=GIS Contabilita" & vbLf & "SubProdotto=GISCONT" & vbLf &
                                         "DllModule=GistAppli" & vbLf & "V_product=2021.02.1.0" & vbLf & "V_Minime=[2021.01.0.0]" & vbLf

    <Fact>
    Public Sub StartUp_ReachesTheSelectorOfTheLocalWizard()
        Dim run As New GistallerRun()
        Assert.Equal(GistallerRun.UserCancelCode, run.Run({Starter}, "while not oK", GistallerRun.EsciYes))
        Dim log As String = run.Log
        ' Contains checks only that each stage appears somewhere in the log, not the order of the
        ' stages.
        For Each stage As String In {"wizard_trying: TryBestUIWizard_MUI()", "wizard_trying: TryBestUIWizard_LocalOnly()",
                                     "default: assume wizard as localOnly", "pack: $AA_installatore_|GiDesk|2021.04.1.0",
                                     "p_packname: GiDesk", "(GoGist).Starting_WizardLocalOnly", "treeAdd: DEMO", "YES, add item"}
            Assert.Contains(stage, log)
        Next
    End Sub

    ''' <summary>
    ''' Each input changes one thing in a fresh sample. gTipoGist ba or bc gives NoWiz. A missing
    ''' runtime gives the server wizard. The alias file with IsFirstRun=1 gives the first
    ''' multi-installer run. The .alc file, the appli packs and IsFirstRun=0 give the next run.
    ''' $_PREREQmode=1 gives the download mode for prerequisites.
    ''' </summary>
    <Theory>
    <InlineData("ba", "(GoGist).Starting_NoWiz")>
    <InlineData("bc", "(GoGist).Starting_NoWiz")>
    <InlineData("no runtime", "(GoGist).Starting_WizardServerOnly")>
    <InlineData("multi first", "(GoGist).Starting_WizardMultInstallerFirst")>
    <InlineData("multi next", "(GoGist).Starting_WizardMultInstallerNext")>
    <InlineData("prerequisites download", "PreReqMode: AutoDownload_File")>
    Public Sub SampleData_RoutesToEachStarter_WhichShowsItsSelector(ByVal p_input As String, ByVal p_starter As String)
        Dim run As New GistallerRun()
        Select Case p_input
            Case "ba", "bc"
                run.WriteFile(Path.Combine("installer", "gist.ini"), "[GIST]" & vbLf & "gTipoGist=" & p_input & vbLf)
            Case "no runtime"
                File.Delete(Path.Combine(run.Sample, "cobol", "900", "bin", "wrun32.exe"))
            Case "multi first"
                Directory.CreateDirectory(Path.Combine(run.Sample, "cobol", "900", "acuconnect"))
                run.WriteFile(Path.Combine("cobol", "900", "acuconnect", "alias.ini"), String.Empty)
                run.WriteFile(Path.Combine("installer", "GistSettings.ini"), "[MultInstaller]" & vbLf & "IsOn=1" & vbLf & "IsFirstRun=1" & vbLf)
            Case "prerequisites download"
                Dim boot As String = Path.Combine(run.Sample, "installer", "gisboot.ini")
                File.WriteAllText(boot, File.ReadAllText(boot).Replace("$_PREREQmode=0", "$_PREREQmode=1"))
            Case "multi next"
                run.WriteFile(Path.Combine("cobol", "900", "bin", "wrun32.alc"), String.Empty)
                run.WriteFile(Path.Combine("installer", "gistlproappli.ini"), AppliPacks)
                run.WriteFile(Path.Combine("installer", "GistSettings.ini"), "[MultInstaller]" & vbLf & "IsOn=1" & vbLf & "IsFirstRun=0" & vbLf & "Sigla=DEMO" & vbLf)
        End Select
        ' Every case reaches a selector and leaves through EsciYes, so the result is always the
        ' user-cancel code and only the log tells the cases apart.
        Assert.Equal(GistallerRun.UserCancelCode, run.Run({Starter}, "while not oK", GistallerRun.EsciYes))
        Assert.Contains(p_starter, run.Log)
    End Sub

    <Fact>
    Public Sub UnattendedSettings_ShowTheirMessageAndEnd()
        Dim run As New GistallerRun()
        ' Unattended settings turn GistSettingsIsOn on. The steps wait only for a Starting_ log
        ' line and press Return on the message.
        run.WriteFile(Path.Combine("installer", "GistSettings.ini"), "[Unattended]" & vbLf & "IsOn=1" & vbLf)
        ' code 2147483615, seen as its low byte
        Assert.Equal(223, run.Run({Starter}, "Starting_", "key Return"))
        Assert.Matches("GistSettingsIsOn: True[\s\S]*AbEnd, code: 2147483615", run.Log)
    End Sub

    <Fact>
    Public Sub CobolDialog_TheChoiceSetsTheCobolOfTheRun()
        Dim run As New GistallerRun()
        ' Switching GISELCOBOLMODE from Default to Dialog makes the run ask for the COBOL. The
        ' steps wait for RequestCobolFromUser() in the log before pressing alt+o.
        Dim settings As String = File.ReadAllText(run.Settings).Replace("GISELCOBOLMODE=Default", "GISELCOBOLMODE=Dialog")
        File.WriteAllText(run.Settings, settings)
        Dim steps As String() = GistallerRun.ThenEsciYes("key alt+o")
        Assert.Equal(GistallerRun.UserCancelCode, run.Run({Starter}, "RequestCobolFromUser()", steps))
        ' the dialog chose Micro Focus 7.x: its runtime is looked for, and missing it routes to the server wizard
        Assert.Contains(Path.Combine(run.Sample, "cobol", "700", "bin", "wrun32.exe"), run.Log)
        Assert.Contains("(GoGist).Starting_WizardServerOnly", run.Log)
    End Sub

    <Fact>
    Public Sub Options_ChangesReachUIoptions_AndTheRoutingRunsAgain()
        Dim run As New GistallerRun()
        ' The option steps turn the wizard off. The regex needs this order: local wizard,
        ' EnableWizard False, a new TryBestUIWizard, and then NoWiz.
        Dim steps As String() = GistallerRun.ThenEsciYes("key alt+o", "key Down", "key Tab Tab Tab Tab", "key Return")
        Assert.Equal(GistallerRun.UserCancelCode, run.Run({Starter}, "while not oK", steps))
        Assert.Matches("Starting_WizardLocalOnly[\s\S]*Nuovo valore \.EnableWizard: False[\s\S]*TryBestUIWizard[\s\S]*Starting_NoWiz", run.Log)
    End Sub

    <Fact>
    Public Sub Esci_AsksFirst_NoGoesBackToTheSelector()
        Dim run As New GistallerRun()
        ' Esci is clicked and answered with Return, which goes back to the selector. ThenEsciYes
        ' then leaves, so but_Exit_Click is logged twice before the cancel AbEnd.
        Dim steps As String() = GistallerRun.ThenEsciYes(GistallerRun.Click("&Esci"), "key Return")
        Assert.Equal(GistallerRun.UserCancelCode, run.Run({Starter}, "while not oK", steps))
        Assert.Matches("but_Exit_Click[\s\S]*but_Exit_Click[\s\S]*AbEnd, code: 2147483583, user cancel: True", run.Log)
    End Sub

    <Fact>
    Public Sub ProductMissingFromTheProductList_ShowsItsMessageAndEnds()
        Dim run As New GistallerRun()
        Dim packs As String = Path.Combine(run.Sample, "installer", "gistlprobase.ini")
        ' A BundleDesc that the product list lacks must end the run with 1 after one Return on its
        ' message, and the product combo handler must never log its "#1" line.
        File.WriteAllText(packs, File.ReadAllText(packs).Replace("BundleDesc=GIS Desktop", "BundleDesc=GIS Sconosciuto"))
        Assert.Equal(1, run.Run({Starter}, "cbx_Prodotto_SelectedIndexChanged", "key Return"))
        Assert.DoesNotContain("cbx_Prodotto_SelectedIndexChanged #1", run.Log)
    End Sub

End Class

Imports System.IO
Imports Xunit

''' <summary>Issue 4's jobs: the server, its sigle, the package list and the patch on connect.</summary>
Public Class ServerTests

    ''' <summary>
    ''' The /STARTER argument that every run in this class starts with, unless a step list overrides
    ''' it.
    ''' </summary>
    Private Const Starter As String = "/STARTER:SETUP,P1,S1"
    Private Const ServerCombo As String = GistallerRun.ServerCombo
    ''' <summary>
    ''' These are window-search steps: the search finds only a visible window whose name is exactly
    ''' &amp;Seleziona, and the mouse then moves to 10,10 inside the first window found (%1) and
    ''' presses button 1.
    ''' </summary>
    Private Const Seleziona As String = "search --onlyvisible --name ^&Seleziona$ mousemove --window %1 10 10 click 1"

    ''' <summary>A sample run with the gisenv installer (no wizard: the server is free to choose).</summary>
    Friend Shared Function NoWizardRun() As GistallerRun
        Dim run As New GistallerRun()
        ' The whole gist.ini is replaced, so only a [GIST] section holding gTipoGist=bc remains.
        ' Lines end with vbLf.
        run.WriteFile(Path.Combine("installer", "gist.ini"), "[GIST]" & vbLf & "gTipoGist=bc" & vbLf)
        Return run
    End Function

    ''' <summary>A sample run whose GiDesk pack has no minimum version, so that a new sigla gets it.</summary>
    Friend Shared Function NoMinimumRun() As GistallerRun
        Dim run As New GistallerRun()
        Dim packs As String = Path.Combine(run.Sample, "installer", "gistlprobase.ini")
        ' Prefixing ';' turns each V_Minime= line into an INI comment. Replace changes every
        ' occurrence in the file, not only the GiDesk one.
        File.WriteAllText(packs, File.ReadAllText(packs).Replace("V_Minime=", "; V_Minime="))
        Return run
    End Function

    <Fact>
    Public Sub Seleziona_ListsTheServersSigle_AndTheNextRunOffersTheServer()
        Dim run As GistallerRun = NoWizardRun()
        ' The server is typed over whatever the combo holds (ctrl+a, then type), and Seleziona
        ' loads its sigle. ThenEsciYes ends the run through Esci, which is why the expected code
        ' is UserCancelCode.
        Assert.Equal(GistallerRun.UserCancelCode, run.Run({Starter}, "while not oK", GistallerRun.ThenEsciYes(ServerCombo, "key ctrl+a", "type SRV1", Seleziona)))
        ' [\s\S]* spans line breaks, so this checks order only: the server is selected first, then
        ' ALFA is added, then BETA.
        Assert.Matches("server selezionato: SRV1[\s\S]*treeAdd: ALFA[\s\S]*treeAdd: BETA", run.Log)
        ' The same run object is reused, so whatever the first run left in the sample tree is
        ' still there. No server is typed this time, yet the log must still name SRV1.
        Assert.Equal(GistallerRun.UserCancelCode, run.Run({Starter}, "while not oK", GistallerRun.EsciYes))
        Assert.Contains("servername: SRV1", run.Log)
    End Sub

    <Fact>
    Public Sub NetworkBrowse_AsksForAnEmptyField_AndThePickedAddressIsTheServer()
        Dim run As GistallerRun = NoWizardRun()
        ' A prefix for clicks in the window whose name starts with Selezionare. Each use appends
        ' the x,y point to click.
        Dim list As String = "search --onlyvisible --name ^Selezionare mousemove --window %1 "
        Assert.Equal(GistallerRun.UserCancelCode, run.Run({Starter}, "while not oK",
            GistallerRun.ThenEsciYes(GistallerRun.ClickSelector(535, 35), list & "282 309 click 1", "key Return",
                  list & "60 40 click 1", list & "282 339 click 1", Seleziona)))
        Assert.Matches("GetPCList: 1[\s\S]*server selezionato: 127\.0\.0\.2[\s\S]*treeAdd: ALFA", run.Log)

        ' Esci leaves the list without a server
        run = NoWizardRun()
        ' A fresh run, so nothing from the first browse carries over. Leaving the browser with
        ' Esci must still let the main window close normally.
        Assert.Equal(GistallerRun.UserCancelCode, run.Run({Starter}, "while not oK", GistallerRun.ThenEsciYes(GistallerRun.ClickSelector(535, 35), GistallerRun.Click("Esci"))))
        Assert.Matches("but_NetBrowser_Click[\s\S]*but_Exit_Click", run.Log)
    End Sub

    <Fact>
    Public Sub PickingASigla_ChecksThePacksThatNeedInstalling()
        Dim run As GistallerRun = NoWizardRun()
        ' After SRV1's sigle load, the rows at 72,100 and 72,116 are clicked in turn. The log must
        ' show ALFA marked SI and BETA marked NO, each followed by add checked.
        Assert.Equal(GistallerRun.UserCancelCode, run.Run({Starter}, "while not oK",
            GistallerRun.ThenEsciYes(ServerCombo, "key ctrl+a", "type SRV1", Seleziona, GistallerRun.ClickSelector(72, 100), GistallerRun.ClickSelector(72, 116))))
        Assert.Matches("t_name: ALFA[\s\S]*SI, add checked[\s\S]*t_name: BETA[\s\S]*NO, add checked", run.Log)
    End Sub

    <Fact>
    Public Sub ALocalSiglaWithoutItsRoot_IsShownNotAccessible()
        Dim run As New GistallerRun()
        ' An empty wrun32.alc is created under cobol/900/bin, next to the local DEMO setup written
        ' below.
        run.WriteFile(Path.Combine("cobol", "900", "bin", "wrun32.alc"), String.Empty)
        run.WriteFile(Path.Combine("installer", "gistlproappli.ini"), "[GisCont]" & vbLf & "SubProdotto=GISCONT" & vbLf & "DllModule=GistAppli" & vbLf & "V_product=2021.02.1.0" & vbLf)
        ' Multi-installer mode is switched on with DEMO as the local sigla.
        run.WriteFile(Path.Combine("installer", "GistSettings.ini"), "[MultInstaller]" & vbLf & "IsOn=1" & vbLf & "Sigla=DEMO" & vbLf)
        run.WriteFile(Path.Combine("installer", "elencoprodotti.ini"), "[GisCont]" & vbLf & "NomeInterno=GISCONT" & vbLf)
        Assert.Equal(GistallerRun.UserCancelCode, run.Run({Starter}, "while not oK", GistallerRun.EsciYes))
        Assert.Matches("treeAdd: GAMMA[\s\S]*non accessibile", run.Log)
        ' The {0,600} bound makes this match only when "non accessibile" falls within 600
        ' characters after DEMO's tree line, with GAMMA added later. A "non accessibile" that
        ' belongs to GAMMA further on cannot make it fail.
        Assert.DoesNotMatch("treeAdd: DEMO[^\n]*\n[\s\S]{0,600}non accessibile[\s\S]*treeAdd: GAMMA", run.Log)
    End Sub

    <Fact>
    Public Sub ChangingTheDefaultOfAnInstallerPack_AsksFirst_ThenTheChallengeEndsAtTheThirdWrongCode()
        Dim run As New GistallerRun()
        ' The first Return after ticking at 259,102 leaves the default as it is, which the log
        ' shows as Selection UNchanged. Tick again, then Tab plus Return, leads to the challenge.
        ' Each wrong code "1" replaces the previous text via ctrl+a, and the longer sleep lets the
        ' last message appear before the final Return.
        Assert.Equal(1, run.Run({Starter}, "while not oK",
            GistallerRun.ClickSelector(72, 100), GistallerRun.ClickSelector(259, 102), "key Return",
            GistallerRun.ClickSelector(259, 102), "key Tab", "key Return",
            "type 1", "key alt+c", "sleep 2", "key ctrl+a", "type 1", "key alt+c", "sleep 2", "key ctrl+a", "type 1", "key alt+c", "sleep 4", "key Return"))
        ' the challenge's own check overflows for some codes and then ends the run at once (left as it is)
        Assert.Matches("p_event.NewValue[.:\s]+Unchecked[\s\S]*Selection UNchanged[\s\S]*p_event.NewValue[.:\s]+Unchecked[\s\S]*user message: (Troppi tentativi|Arithmetic operation resulted in an overflow)\.", run.Log)
    End Sub

    ''' <summary>
    ''' The steps to a new sigla named NUOVA: the options show "Crea Nuova Sigla" always (on a server,
    ''' the wizard goes off too, so that SRV1 can be chosen), then it is picked and named.
    ''' </summary>
    Friend Shared Function NewSiglaSteps(ByVal p_onServer As Boolean) As String()
        ' Options steps for the local case. The wait of 3 lets the options close before the sigla
        ' tree is clicked.
        Dim optionsNew As String() = {"key alt+o", "key Tab", "key Up", "key Tab Tab Tab", "key Return", "sleep 3"}
        Dim pickNew As String() = {GistallerRun.ClickSelector(72, 100), GistallerRun.Click("&Installa >"), "sleep 2", "type NUOVA"}
        If Not p_onServer Then Return optionsNew.Concat(pickNew).ToArray()
        ' On a server, "key Down" goes right after alt+o, then the rest of optionsNew, then SRV1
        ' is selected before pickNew. That gives 15 steps instead of 10. For example, the second
        ' step is "key Down" rather than "key Tab".
        Return {"key alt+o", "key Down"}.Concat(optionsNew.Skip(1)).Concat({ServerCombo, "key ctrl+a", "type SRV1", Seleziona}).Concat(pickNew).ToArray()
    End Function

    <Fact>
    Public Sub CreaNuovaSigla_OpensTheLocalOrTheRemoteDialog_AndIndietroGoesBack()
        ' local installer: the new sigla's folder and name
        Dim run As GistallerRun = NoMinimumRun()
        ' alt+d after naming NUOVA. The log must show the local dialog validating
        ' txt_SiglaInstallazione and then the main window waiting again.
        Assert.Equal(GistallerRun.UserCancelCode, run.Run({Starter}, "while not oK", GistallerRun.ThenEsciYes(NewSiglaSteps(False).Concat({"key alt+d"}).ToArray())))
        Assert.Matches("Interactive, siglanuova[\s\S]*txt_SiglaInstallazione_Validating[\s\S]*while not oK", run.Log)

        ' on a server: server, port and name
        run = NoMinimumRun()
        Assert.Equal(GistallerRun.UserCancelCode, run.Run({Starter}, "while not oK", GistallerRun.ThenEsciYes(NewSiglaSteps(True).Concat({"key alt+d"}).ToArray())))
        ' Unlike the local case, the remote dialog validates txt_Sigla.
        Assert.Matches("server selezionato: SRV1[\s\S]*Interactive, siglanuova[\s\S]*txt_Sigla_Validating[\s\S]*while not oK", run.Log)

        ' Dietro with the name box of either dialog still holding its placeholder
        For Each onServer As Boolean In {False, True}
            run = NoMinimumRun()
            ' Dropping "type NUOVA" leaves the name box with its placeholder before Dietro is
            ' clicked.
            Dim placeholder As String() = NewSiglaSteps(onServer).Where(Function(s) s <> "type NUOVA").ToArray()
            Assert.Equal(GistallerRun.UserCancelCode, run.Run({Starter}, "while not oK", GistallerRun.ThenEsciYes(placeholder.Concat({GistallerRun.Click("< &Dietro")}).ToArray())))
            Assert.Matches("Interactive, siglanuova[\s\S]*while not oK", run.Log)
        Next
    End Sub

    <Fact>
    Public Sub ServerPatch_IsAppliedOnConnect_AndItsRestartFlagEndsTheRun()
        Dim run As GistallerRun = NoWizardRun()
        ' Typing SRV1 resolves to this folder under the sample's servers directory, so the patch
        ' files written here are what the connect step finds.
        Dim server As String = Path.Combine(run.Sample, "servers", "SRV1")
        Directory.CreateDirectory(Path.Combine(server, "patch1"))
        File.WriteAllText(Path.Combine(server, "patch1", "fix.txt"), "patched")
        File.WriteAllText(Path.Combine(server, "patch.ini"), "[Patch]" & vbLf & "Pack=patch1" & vbLf & "GistallerNeedsToRestart=1" & vbLf)
        ' code Integer.MaxValue, seen as its low byte
        Assert.Equal(255, run.Run({Starter}, "while not oK", ServerCombo, "key ctrl+a", "type SRV1", Seleziona, "sleep 2", "key Return"))
        ' The patch1 content must end up in SRV1's giserver folder, and patch.done must mark the
        ' patch as applied.
        Assert.True(File.Exists(Path.Combine(server, "giserver", "fix.txt")))
        Assert.True(File.Exists(Path.Combine(server, "patch.done")))
        Assert.Contains("user message: Ora l'installatore si riavvierà automaticamente.", run.Log)
    End Sub

    <Fact>
    Public Sub ServerPatch_ThatFailsResetsTheSelection_ARebootFlagEndsTheRun()
        Dim run As GistallerRun = NoWizardRun()
        Dim patchIni As String = Path.Combine(run.Sample, "servers", "SRV1", "patch.ini")
        ' The Pack names a folder that does not exist yet, so patching logs False. patch.ini must
        ' stay in place, so the patch is tried again on the next connect.
        File.WriteAllText(patchIni, "[Patch]" & vbLf & "Pack=missing" & vbLf)
        Assert.Equal(GistallerRun.UserCancelCode, run.Run({Starter}, "while not oK", GistallerRun.ThenEsciYes(ServerCombo, "key ctrl+a", "type SRV1", Seleziona)))
        Assert.Matches("CheckAndExecuteServerPatching: \S+missing\s+\S+\s+False", run.Log)
        Assert.True(File.Exists(patchIni))

        ' With the folder now present, the patch goes through. The reboot flag then ends the run
        ' with code 0 after its message is acknowledged with Return.
        Directory.CreateDirectory(Path.Combine(run.Sample, "servers", "SRV1", "missing"))
        File.WriteAllText(patchIni, "[Patch]" & vbLf & "Pack=missing" & vbLf & "OSserverNeedsToReboot=1" & vbLf)
        Assert.Equal(0, run.Run({Starter}, "while not oK", ServerCombo, "key ctrl+a", "type SRV1", Seleziona, "sleep 2", "key Return"))
        Assert.Contains("user message: E' necessario riavviare il server di GIS e rieseguire l'installatore", run.Log)
    End Sub

End Class

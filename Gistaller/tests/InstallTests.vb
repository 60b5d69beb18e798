Imports System.IO
Imports Xunit

''' <summary>Issue 5's jobs: "Installa >" installs the chosen packs and records them.</summary>
Public Class InstallTests

    ''' <summary>
    ''' Every run in this class starts with this one argument, so the tests differ only in the
    ''' sample files they edit and the steps they replay.
    ''' </summary>
    Private Const Starter As String = "/STARTER:SETUP,P1,S1"

    ''' <summary>
    ''' Two runs share one sample folder. The first installs and must leave the pack file, the
    ''' version line in installazioni.ini, and a log where the GiDesk RunInstall entry comes before
    ''' a zero AbEnd. The second run replays the same clicks and then leaves through Esci. Its
    ''' result must be the user-cancel code, and its log must show DEMO listed with NO and
    ''' CanStartInstaller False.
    ''' </summary>
    <Fact>
    Public Sub Installa_OnALocalSigla_InstallsAndRecordsTheVersion_TheNextRunHasNothingLeft()
        Dim run As New GistallerRun()
        ' The second argument is a text expected in the log before the listed steps are replayed.
        ' The GisLive test passes none because no dialog is shown there.
        Assert.Equal(0, run.Run({Starter}, "while not oK", GistallerRun.ClickSelector(72, 100), GistallerRun.Click("&Installa >")))
        Assert.True(File.Exists(Path.Combine(run.Sample, "gidesk", "gidesk.txt")))
        Assert.Contains("GiDeskVersion=2021.04.1.0", File.ReadAllText(Path.Combine(run.Sample, "gidesk", "installazioni.ini")))
        ' [\s\S]* also matches line breaks, so the pattern checks only the order of the two
        ' entries, not what lies between them.
        Assert.Matches("ClientInstaller.RunInstall: GiDesk 2021.04.1.0[\s\S]*AbEnd, code: 0", run.Log)

        ' The earlier install is now recorded in the same folder, so the run can only end through
        ' ThenEsciYes, which gives the user-cancel code.
        Assert.Equal(GistallerRun.UserCancelCode, run.Run({Starter}, "while not oK",
            GistallerRun.ThenEsciYes(GistallerRun.ClickSelector(72, 100), GistallerRun.Click("&Installa >"), "key Return")))
        ' DEMO is still listed and added checked, yet CanStartInstaller ends False, because the
        ' installed version already equals the pack's.
        Assert.Matches("t_name: DEMO[\s\S]*NO, add checked[\s\S]*CanStartInstaller\s+\S+\s+False", run.Log)
    End Sub

    ''' <summary>
    ''' A server sigla keeps its installed version under SiglaVinstallata in
    ''' servers/&lt;server&gt;/&lt;sigla&gt;_GiDesk.ini, not in installazioni.ini. ctrl+a selects
    ''' the combo text so that typing SRV1 replaces it before Seleziona.
    ''' </summary>
    <Fact>
    Public Sub Installa_OnAServerSigla_RecordsTheVersionInItsInfoFile()
        Dim run As GistallerRun = ServerTests.NoWizardRun()
        Assert.Equal(0, run.Run({Starter}, "while not oK", GistallerRun.ServerCombo, "key ctrl+a", "type SRV1",
                                GistallerRun.Click("&Seleziona"), GistallerRun.ClickSelector(72, 100), GistallerRun.Click("&Installa >")))
        Assert.Contains("SiglaVinstallata=2021.04.1.0", File.ReadAllText(Path.Combine(run.Sample, "servers", "SRV1", "ALFA_GiDesk.ini")))
    End Sub

    ''' <summary>
    ''' The new-sigla steps run twice on fresh runs: False for the local dialog and True for the
    ''' remote one. alt+i follows the &amp; mnemonic of "&amp;Installa &gt;" to start the install.
    ''' </summary>
    <Fact>
    Public Sub ANewSigla_ThroughEitherDialog_GetsItsRootWithThePacks()
        Dim run As GistallerRun = ServerTests.NoMinimumRun()
        ' The steps come back as a sequence, so alt+i is appended and the result is turned back
        ' into an array for Run.
        Assert.Equal(0, run.Run({Starter}, "while not oK", ServerTests.NewSiglaSteps(False).Concat({"key alt+i"}).ToArray()))
        Assert.True(Directory.Exists(Path.Combine(run.Sample, "gidesk", "sigle", "nuova")))
        ' Locally, the root folder is the lower-case nuova while the section header is [NUOVA].
        ' The regex needs GisRootPath and GiDeskVersion in this order, with only whitespace
        ' between them.
        Assert.Matches("\[NUOVA\]\s+GisRootPath=\S+nuova\s+GiDeskVersion=2021\.04\.1\.0", File.ReadAllText(Path.Combine(run.Sample, "gidesk", "installazioni.ini")))

        run = ServerTests.NoMinimumRun()
        Assert.Equal(0, run.Run({Starter}, "while not oK", ServerTests.NewSiglaSteps(True).Concat({"key alt+i"}).ToArray()))
        Dim server As String = Path.Combine(run.Sample, "servers", "SRV1")
        Assert.True(Directory.Exists(Path.Combine(server, "NUOVA")))
        Assert.Contains("SiglaVinstallata=2021.04.1.0", File.ReadAllText(Path.Combine(server, "NUOVA_GiDesk.ini")))
        ' ReadAllLines makes this a whole-line match, so NUOVA must be a line of its own in
        ' siglist.txt, not part of a longer one.
        Assert.Contains("NUOVA", File.ReadAllLines(Path.Combine(server, "siglist.txt")))
    End Sub

    ''' <summary>
    ''' A second local sigla, TERZA, is prepared by hand: an installazioni.ini section with an older
    ''' version and an empty root folder. Ticking both DEMO and TERZA must then bring both to the
    ''' new version.
    ''' </summary>
    <Fact>
    Public Sub SiglaSelection_InstallsEachTickedSigla_InItsOwnRoot()
        Dim run As New GistallerRun()
        Dim installations As String = Path.Combine(run.Sample, "gidesk", "installazioni.ini")
        ' TERZA starts at 2021.01.1.0, so only the install can turn its line into the 2021.04.1.0
        ' that the loop below expects.
        File.AppendAllText(installations, "[TERZA]" & vbLf & "GisRootPath=sigle/TERZA" & vbLf & "GiDeskVersion=2021.01.1.0" & vbLf)
        Directory.CreateDirectory(Path.Combine(run.Sample, "gidesk", "sigle", "TERZA"))
        ' Options: multiple sigla selection on; DEMO and TERZA ticked
        Assert.Equal(0, run.Run({Starter}, "while not oK", "key alt+o", "key Tab Tab", "key Down", "key Tab Tab", "key Return", "sleep 3",
                                GistallerRun.ClickSelector(61, 100), GistallerRun.ClickSelector(61, 133), GistallerRun.ClickSelector(72, 133), GistallerRun.Click("&Installa >")))
        ' Each ticked sigla needs its own section, a root path ending in its name, and the new
        ' version. This proves the pack went into every root, not only into DEMO's.
        For Each sigla As String In {"DEMO", "TERZA"}
            Assert.Matches("\[" & sigla & "\]\s+GisRootPath=\S+" & sigla & "\s+GiDeskVersion=2021\.04\.1\.0", File.ReadAllText(installations))
        Next
    End Sub

    ''' <summary>
    ''' Copying the gislive settings over GistSettings.ini makes the run install without the
    ''' selector. No wait text is passed, the selector loop text must be absent from the log, and
    ''' GisLiveUpdate must reach its non-interactive branch.
    ''' </summary>
    <Fact>
    Public Sub GisLive_InstallsWithoutADialog_AnUnknownModuleEndsIt()
        Dim run As New GistallerRun()
        File.Copy(Path.Combine(run.Sample, "settings", "gislive.ini"), Path.Combine(run.Sample, "installer", "GistSettings.ini"))
        Assert.Equal(0, run.Run({Starter}, String.Empty))
        Assert.Contains("GiDeskVersion=2021.04.1.0", File.ReadAllText(Path.Combine(run.Sample, "gidesk", "installazioni.ini")))
        Assert.DoesNotContain("while not oK", run.Log)
        Assert.Matches("If GoGist.GisLiveUpdate\s[\s\S]*GisLiveUpdate_NonInteractive", run.Log)

        Dim packs As String = Path.Combine(run.Sample, "installer", "gistlprobase.ini")
        ' Renaming the pack's DllModule to Ignoto, a module name the run does not know, must end
        ' the second run with 1 and its message.
        File.WriteAllText(packs, File.ReadAllText(packs).Replace("DllModule=GistClientW", "DllModule=Ignoto"))
        Assert.Equal(1, run.Run({Starter}, String.Empty))
        Assert.Contains("message: Modulo di installazione sconosciuto: Ignoto", run.Log)
    End Sub

    ''' <summary>A first run of the multi-installer (the sample settings) whose next installer is p_next.</summary>
    Private Shared Function MultiInstallerRun(ByVal p_next As String) As GistallerRun
        Dim run As New GistallerRun()
        ' Replacing "=GisCont" points every such key of the sample settings at p_next. A name with
        ' no matching folder, as in the Manca case, makes the run fail.
        run.WriteFile(Path.Combine("installer", "GistSettings.ini"), File.ReadAllText(Path.Combine(run.Sample, "settings", "multinstaller.ini")).Replace("=GisCont", "=" & p_next))
        ' The folder is created first so that WriteFile can put the empty alias.ini in it. This is
        ' the same file that the "multi first" case of SelectorTests writes.
        Directory.CreateDirectory(Path.Combine(run.Sample, "cobol", "900", "acuconnect"))
        run.WriteFile(Path.Combine("cobol", "900", "acuconnect", "alias.ini"), String.Empty)
        Return run
    End Function

    <Fact>
    Public Sub MultiInstaller_PreparesTheNextInstaller_OrShowsWhyItCannot()
        ' the next installer (the sample's stand-in) is started with its variables, and the run ends with 0
        Dim run As GistallerRun = MultiInstallerRun("GisCont")
        Assert.Equal(0, run.Run({Starter}, "while not oK", GistallerRun.ClickSelector(72, 100), GistallerRun.Click("&Installa >")))
        Assert.Matches("Avvio nuovo installatore: dvd/Gistudio.auto/GisCont/GISSETUP.exe[\s\S]*RemoveLockSetting[\s\S]*setenv: GisCont true[\s\S]*Start NewInstaller", run.Log)
        Dim record As String = Path.Combine(run.Sample, "dvd", "Gistudio.auto", "GisCont", "next-installer.txt")
        ' The next installer runs on its own, so its record file is polled: 21 checks, 500 ms
        ' apart, wait at most about 10.5 seconds before the content is read.
        For waited As Integer = 0 To 20
            If File.Exists(record) Then Exit For
            Threading.Thread.Sleep(500)
        Next
        ' The record must show the folder and the two variables set before the start,
        ' GIST_LASTINSTALLED=FALSE and GisCont=TRUE, matching the setenv line of the log.
        Assert.Matches("folder=\S+GisCont GIST_LASTINSTALLED=FALSE GisCont=TRUE", File.ReadAllText(record))

        run = MultiInstallerRun("Manca")
        ' The two Return presses answer the boxes that follow the error. Result 1 and the
        ' DIRECTORY error show that the missing folder is caught before any start.
        Assert.Equal(1, run.Run({Starter}, "while not oK", GistallerRun.ClickSelector(72, 100), GistallerRun.Click("&Installa >"), "sleep 3", "key Return", "key Return"))
        Assert.Matches("\[>>>ERROR<<<\] DIRECTORY[\s\S]*AbEnd, code: 1", run.Log)

        run = MultiInstallerRun("GisCont")
        ' A second empty exe beside GISSETUP.exe must make the check on the number of executables
        ' in the folder fail.
        run.WriteFile(Path.Combine("dvd", "Gistudio.auto", "GisCont", "GISSETUP2.exe"), String.Empty)
        Assert.Equal(1, run.Run({Starter}, "while not oK", GistallerRun.ClickSelector(72, 100), GistallerRun.Click("&Installa >"), "sleep 3", "key Return", "key Return"))
        Assert.Matches("\[>>>ERROR<<<\] EXEs number[\s\S]*AbEnd, code: 1", run.Log)
    End Sub

    ''' <summary>
    ''' $_GisUserAddType in gisboot.ini decides the mode left on the DEMO root: 0 gives 700, 1 gives
    ''' 775 and 2 gives 755. The mode is read back in octal with stat -c %a.
    ''' </summary>
    <Theory>
    <InlineData(0, "700")>
    <InlineData(1, "775")>
    <InlineData(2, "755")>
    Public Sub GisUserAddType_GivesTheInstalledFoldersTheirRights(ByVal p_type As Integer, ByVal p_mode As String)
        Dim run As New GistallerRun()
        Dim boot As String = Path.Combine(run.Sample, "installer", "gisboot.ini")
        File.WriteAllText(boot, File.ReadAllText(boot).Replace("$_GisUserAddType=0", "$_GisUserAddType=" & p_type.ToString))
        Dim demo As String = Path.Combine(run.Sample, "gidesk", "sigle", "DEMO")
        ' chmod 700 first fixes the starting mode, so types 1 and 2 pass only if the install
        ' actually changes the rights.
        Process.Start("chmod", "700 " & demo).WaitForExit()
        Assert.Equal(0, run.Run({Starter}, "while not oK", GistallerRun.ClickSelector(72, 100), GistallerRun.Click("&Installa >")))
        ' Reading stat's output needs RedirectStandardOutput with UseShellExecute off. Trim drops
        ' the trailing newline before comparing.
        Using stat As Process = Process.Start(New ProcessStartInfo("stat", "-c %a " & demo) With {.RedirectStandardOutput = True, .UseShellExecute = False})
            Assert.Equal(p_mode, stat.StandardOutput.ReadToEnd().Trim())
        End Using
    End Sub

    ''' <summary>
    ''' Three runs share one sample. No to the risk question ends with 1. A lock file in the sigla
    ''' folder plus Cancel ends with 1 and installs nothing. Once the lock is removed, Yes installs
    ''' GisCont into the DEMO root.
    ''' </summary>
    <Fact>
    Public Sub AnApplicativo_AsksTheRisk_ThenWaitsForTheSiglasUsers_ThenInstallsIntoItsRoot()
        Dim run As New GistallerRun()
        ' The empty wrun32.alc, the appli pack list and the multi-installer settings with
        ' Sigla=DEMO prepare a run much like the "multi next" case of SelectorTests.
        run.WriteFile(Path.Combine("cobol", "900", "bin", "wrun32.alc"), String.Empty)
        run.WriteFile(Path.Combine("installer", "gistlproappli.ini"), "[GisCont]" & vbLf & "BundleDesc=GIS Contabilita" & vbLf & "SubProdotto=GISCONT" & vbLf & "DllModule=GistAppli" & vbLf & "V_product=2021.02.1.0" & vbLf)
        run.WriteFile(Path.Combine("installer", "GistSettings.ini"), "[MultInstaller]" & vbLf & "IsOn=1" & vbLf & "Sigla=DEMO" & vbLf)
        run.WriteFile(Path.Combine("installer", "gist.ini"), "[GIST]" & vbLf & "gTipoGist=pc" & vbLf)
        Dim install As String = GistallerRun.Click("&Installa >")
        ' No to the GisStudio risk stops
        Assert.Equal(1, run.Run({Starter}, "while not oK", install, "sleep 2", GistallerRun.Click("No"), "sleep 2", "key Return"))
        Assert.Contains("user message: Installazione interrotta dall'Utente.", run.Log)

        ' a user on the sigla: Cancel stops
        Dim demo As String = Path.Combine(run.Sample, "gidesk", "sigle", "DEMO")
        ' A .lck file in the sigla folder is reported as a user on it. The log must name the
        ' folder and the file name without its extension.
        File.WriteAllText(Path.Combine(demo, "rossi.lck"), String.Empty)
        Assert.Equal(1, run.Run({Starter}, "while not oK", install, "sleep 2", GistallerRun.Click("Yes"), "sleep 2", GistallerRun.Click("Cancel")))
        Assert.Contains("GistUserLocks_GetSet " & demo & ": rossi", run.Log)
        Assert.False(File.Exists(Path.Combine(demo, "giscont.txt")))

        ' the sigla's packs hold a client pack (not ticked) and a GisFileSer pack too
        File.Delete(Path.Combine(demo, "rossi.lck"))
        ' Two extra DEMO packs are appended. One is a GistClientW pack left unticked, whose
        ' gitools.txt must not reach gidesk. The other is a GisFileSer pack. The install must
        ' still succeed and add a [DEMO_GisCont] section.
        File.AppendAllText(Path.Combine(run.Sample, "gidesk", "gistlproserver.ini"),
                           "[DEMO_GiTools]" & vbLf & "Name=GiTools" & vbLf & "SubProdotto=GIDESK" & vbLf & "DllModule=GistClientW" & vbLf & "V_product=2021.01.1.0" & vbLf &
                           "[DEMO_GisFile]" & vbLf & "SubProdotto=GIDESK" & vbLf & "DllModule=GisFileSer" & vbLf & "V_product=2021.01.1.0" & vbLf)
        Directory.CreateDirectory(Path.Combine(run.Sample, "installer", "GiTools"))
        run.WriteFile(Path.Combine("installer", "GiTools", "gitools.txt"), String.Empty)
        Assert.Equal(0, run.Run({Starter}, "while not oK", install, "sleep 2", GistallerRun.Click("Yes")))
        Assert.True(File.Exists(Path.Combine(demo, "giscont.txt")))
        Assert.False(File.Exists(Path.Combine(run.Sample, "gidesk", "gitools.txt")))
        Assert.Contains("[DEMO_GisCont]", File.ReadAllText(Path.Combine(run.Sample, "gidesk", "gistlproserver.ini")))
    End Sub

    <Fact>
    Public Sub AServerPack_WithAcuthinRunning_AsksAbortRetryIgnore_AndAbortStops()
        Dim run As GistallerRun = ServerTests.NoWizardRun()
        run.WriteFile(Path.Combine("installer", "gistlprobase.ini"), "[giserver]" & vbLf & "BundleDesc=GIS Server" & vbLf & "SubProdotto=GISERVER" & vbLf & "DllModule=GistServer" & vbLf & "V_product=2021.04.1.0" & vbLf)
        File.AppendAllText(Path.Combine(run.Sample, "installer", "elencoprodotti.ini"), "[GIS Server]" & vbLf & "NomeInterno=giserver" & vbLf)
        Directory.CreateDirectory(Path.Combine(run.Sample, "installer", "giserver"))
        run.WriteFile(Path.Combine("installer", "giserver", "giserver.txt"), String.Empty)
        Dim fake As String = Path.Combine(run.Sample, "acuthin")
        ' The copy of /bin/sleep is named acuthin, so a process with that name can be kept alive
        ' for a set time.
        File.Copy("/bin/sleep", fake)
        ' acuthin starts once the selector is up; Retry asks again, Abort stops
        Using acuthin As Process = Process.Start("sh", "-c ""sleep 5; exec '" & fake & "' 30""")
            Assert.Equal(1, run.Run({Starter}, "while not oK", GistallerRun.Click("&Seleziona"), "sleep 4", GistallerRun.Click("&Installa >"),
                                    "sleep 2", GistallerRun.Click("Retry"), "sleep 2", GistallerRun.Click("Abort")))
            acuthin.Kill()
            acuthin.WaitForExit()
        End Using
        ' Two counts of 1 are logged, one for the first question and one after Retry, before AbEnd
        ' with code 1.
        Assert.Matches("GetActiveInstanceCount acuthin: 1[\s\S]*GetActiveInstanceCount acuthin: 1[\s\S]*AbEnd, code: 1", run.Log)
        Assert.False(File.Exists(Path.Combine(run.Sample, "giserver", "giserver.txt")))

        ' With acuthin gone, the same pack installs into giserver and records its version in
        ' server.ini.
        Assert.Equal(0, run.Run({Starter}, "while not oK", GistallerRun.Click("&Seleziona"), GistallerRun.Click("&Installa >")))
        Assert.True(File.Exists(Path.Combine(run.Sample, "giserver", "giserver.txt")))
        Assert.Contains("Version=2021.04.1.0", File.ReadAllText(Path.Combine(run.Sample, "giserver", "server.ini")))
    End Sub

End Class

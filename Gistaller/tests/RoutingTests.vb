Imports System.IO
Imports GistCore
Imports GisTypeLib.Enums
Imports GisTypeLib.Structures
Imports Gistaller
Imports Xunit

''' <summary>The wizard routing rules on prepared GlobalData, with the COBOL files of a temporary folder.</summary>
Public Class RoutingTests

    ''' <summary>
    ''' Each test instance gets its own GUID-named temporary folder, so the COBOL and gidesk files
    ''' of separate tests do not collide. xUnit builds a new instance for every test.
    ''' </summary>
    Private ReadOnly m_dir As String = Directory.CreateDirectory(Path.Combine(Path.GetTempPath(), "gistaller-routing-" & Guid.NewGuid().ToString("N"))).FullName
    Private ReadOnly m_data As New GlobalData

    ''' <summary>
    ''' A fresh GlobalData becomes the shared global before each test, so routing reads only this
    ''' state. The alias path is copied to UpdatingCOBOL. Only the runtime exe is created, leaving
    ''' the alias and licence files for the tests to add.
    ''' </summary>
    Public Sub New()
        GlobalVars.gv_GlobalData = m_data
        m_data.UIforms.UIoptions.EnableWizard = True
        m_data.Modes.GistallerType = e__GistallerType.ProgettoTest
        With m_data.ActiveGIS.COBOL
            .AcuConnectDir = Path.Combine(m_dir, "acuconnect")
            .AliasPath = Path.Combine(m_dir, "acuconnect", "alias.ini")
            .AcuRunExePath = Path.Combine(m_dir, "bin", "wrun32.exe")
        End With
        m_data.UpdatingCOBOL.AliasPath = m_data.ActiveGIS.COBOL.AliasPath
        m_data.Paths.GiDesk_P.GiDeskDir = Directory.CreateDirectory(Path.Combine(m_dir, "gidesk")).FullName
        m_data.Paths.GisAcuiniPath = Path.Combine(m_dir, "gisacu.ini")
        Touch(m_data.ActiveGIS.COBOL.AcuRunExePath)
    End Sub

    Private Shared Sub Touch(ByVal p_file As String)
        Directory.CreateDirectory(Path.GetDirectoryName(p_file))
        File.WriteAllText(p_file, String.Empty)
    End Sub

    ''' <summary>
    ''' Adds a sigla record keyed by its name. Only a local one raises LocalCount, and the routing
    ''' uses that count to tell local sigle from client ones.
    ''' </summary>
    Private Sub AddInstallation(ByVal p_sigla As String, ByVal p_local As Boolean)
        m_data.ActiveGIS.Installazioni(p_sigla) = New s__Installation_SiglaIni With {.Sigla = p_sigla}
        If p_local Then m_data.ActiveGIS.LocalCount += 1
    End Sub

    ''' <summary>
    ''' Runs the routing with False, requires it to report success, and returns the mode it chose.
    ''' </summary>
    Private Function Route() As e__UIWizardMode
        Assert.True(FormHelper.TryBestUIWizard(False))
        Return m_data.Modes.UIWizardMode
    End Function

    ''' <summary>A running process that stands for the connector (acuserve), while p_action runs.</summary>
    Private Shared Sub WithConnectorOnline(ByVal p_action As Action)
        Dim fake As String = Path.Combine(Path.GetTempPath(), "acuserve")
        File.Copy("/bin/sleep", fake, True)
        Using connector As Process = Process.Start(fake, "30")
            Try
                p_action()
            Finally
                connector.Kill()
            End Try
        End Using
    End Sub

    <Fact>
    Public Sub BaseInstallers_EndInNoWizard_GisenvByTheCobolFiles()
        ' BaseTest and BaseCert both give NoWizard. For BaseCert the layout follows the COBOL
        ' files: runtime only gives gl__CobRun, runtime plus alias gives gl__ex_complete_wiz, and
        ' neither gives gl_notInstalled.
        m_data.Modes.GistallerType = e__GistallerType.BaseTest
        Assert.Equal(e__UIWizardMode.NoWizard, Route())
        ' NoWizard also leaves the network browse button of the selector disabled.
        Assert.False(GlobalVars.gv_frmSelector.but_NetBrowser.Enabled)

        m_data.Modes.GistallerType = e__GistallerType.BaseCert
        Assert.Equal(e__UIWizardMode.NoWizard, Route())
        Assert.Equal(e__GisLayout.gl__CobRun, m_data.ActiveGIS.GisLayout)
        Touch(m_data.ActiveGIS.COBOL.AliasPath)
        Route()
        Assert.Equal(e__GisLayout.gl__ex_complete_wiz, m_data.ActiveGIS.GisLayout)
        File.Delete(m_data.ActiveGIS.COBOL.AliasPath)
        File.Delete(m_data.ActiveGIS.COBOL.AcuRunExePath)
        Route()
        Assert.Equal(e__GisLayout.gl_notInstalled, m_data.ActiveGIS.GisLayout)
    End Sub

    <Fact>
    Public Sub LocalSigleAndARuntime_GiveTheLocalWizard_NoRuntimeTheServerOne()
        ' With a local sigla, the runtime exe decides the route: present gives WizardLocalOnly
        ' with the local installer, absent gives WizardServerOnly.
        AddInstallation("DEMO", True)
        Assert.Equal(e__UIWizardMode.WizardLocalOnly, Route())
        Assert.True(m_data.Modes.UseLocalInstaller)
        Assert.Equal(e__GisLayout.gl__CobRun, m_data.ActiveGIS.GisLayout)

        File.Delete(m_data.ActiveGIS.COBOL.AcuRunExePath)
        ' The flag is reset first, so the False below shows that the second route does not set it,
        ' not a value left from the first call.
        m_data.Modes.UseLocalInstaller = False
        Assert.Equal(e__UIWizardMode.WizardServerOnly, Route())
        Assert.False(m_data.Modes.UseLocalInstaller)
    End Sub

    <Fact>
    Public Sub OnlyClients_EndInNoWizard_WithTheClientsLayout()
        ' A non-local sigla alone leaves LocalCount at zero, which ends in NoWizard with the
        ' clients-only layout.
        AddInstallation("CLI", False)
        Assert.Equal(e__UIWizardMode.NoWizard, Route())
        Assert.Equal(e__GisLayout.gl__ClientsOnly, m_data.ActiveGIS.GisLayout)
    End Sub

    <Fact>
    Public Sub MultInstaller_FirstOrNextRun_KeepsItsModeOnlyWithALocalRuntimeLicence()
        ' The multi-installer modes need the wrun32.alc licence beside the runtime. Without it the
        ' local wizard stays. With it, IsFirstRun picks First or Next.
        AddInstallation("DEMO", True)
        m_data.GistSettings.MultInstaller.IsOn = True
        m_data.GistSettings.MultInstaller.IsFirstRun = True
        Assert.Equal(e__UIWizardMode.WizardLocalOnly, Route())

        Touch(Path.Combine(m_dir, "bin", "wrun32.alc"))
        Assert.Equal(e__UIWizardMode.WizardMultInstallerFirst, Route())
        Assert.True(m_data.Modes.UseLocalInstaller)
        m_data.GistSettings.MultInstaller.IsFirstRun = False
        Assert.Equal(e__UIWizardMode.WizardMultInstallerNext, Route())
    End Sub

    <Fact>
    Public Sub UpdateMUIStatus_FollowsIsMixedLayoutsThreePasses_OrTheForcedLocalInstaller()
        ' The alias file is present for all passes. UseLocalInstaller is False at the start of
        ' passes 2 and 3, so a True shows that the pass itself set it. Only pass 1 and the forced
        ' case do so, while pass 3 reaches the server-local layout yet leaves the flag off.
        Touch(m_data.ActiveGIS.COBOL.AliasPath)
        AddInstallation("DEMO", True)
        AddInstallation("CLI", False)
        ' pass 1: clients, local sigle and the connector online
        WithConnectorOnline(Sub() Assert.True(FormHelper.UpdateMUIStatus()))
        Assert.Equal(e__GisLayout.Is_A_ServerLocalSite, m_data.ActiveGIS.GisLayout)
        Assert.True(m_data.Modes.UseLocalInstaller)
        ' pass 2: clients and local sigle, the connector off
        m_data.Modes.UseLocalInstaller = False
        Assert.True(FormHelper.UpdateMUIStatus())
        Assert.Equal(e__GisLayout.Is_A_OnlyClientsSite, m_data.ActiveGIS.GisLayout)
        Assert.False(m_data.Modes.UseLocalInstaller)
        ' pass 3: local sigle only and the connector online
        m_data.ActiveGIS.Installazioni.Remove("CLI")
        WithConnectorOnline(Sub() Assert.True(FormHelper.UpdateMUIStatus()))
        Assert.Equal(e__GisLayout.Is_A_ServerLocalSite, m_data.ActiveGIS.GisLayout)
        Assert.False(m_data.Modes.UseLocalInstaller)
        ' forced local installer
        m_data.Modes.MUIForceLocalInstaller = True
        ' A mixed layout is set by hand, so the result shows the forced flag replacing it with the
        ' server-local layout.
        m_data.ActiveGIS.GisLayout = e__GisLayout.Is_A_ClientServerLocalSite
        Assert.True(FormHelper.UpdateMUIStatus())
        Assert.Equal(e__GisLayout.Is_A_ServerLocalSite, m_data.ActiveGIS.GisLayout)
        Assert.True(m_data.Modes.UseLocalInstaller)
    End Sub

    <Fact>
    Public Sub DisabledWizard_ResetsTheModeAndTheSettings()
        ' With the wizard disabled, TryBestUIWizard(True) gives NoWizard whatever the earlier
        ' mode. It picks Rete for the server name choice, turns GistSettingsIsOn and the
        ' multi-installer off, and enables the computer combo, which holds one item at the time of
        ' the call.
        m_data.GistSettingsIsOn = True
        m_data.GistSettings.MultInstaller.IsOn = True
        m_data.UIforms.UIoptions.EnableWizard = False
        m_data.ActiveGIS.GisLayout = e__GisLayout.gl__CobRun
        m_data.Modes.UIWizardMode = e__UIWizardMode.WizardLocalOnly
        GlobalVars.gv_frmSelector.cbx_Computer.Items.Add("PC")
        Assert.True(FormHelper.TryBestUIWizard(True))
        Assert.Equal(e__UIWizardMode.NoWizard, m_data.Modes.UIWizardMode)
        Assert.Equal(e__TipoSelectNomeIPserver.Rete, m_data.UIforms.TipoSelectNomeIPserver)
        Assert.False(m_data.GistSettingsIsOn)
        Assert.False(m_data.GistSettings.MultInstaller.IsOn)
        Assert.True(GlobalVars.gv_frmSelector.cbx_Computer.Enabled)
    End Sub

End Class

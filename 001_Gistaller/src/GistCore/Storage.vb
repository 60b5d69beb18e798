Imports System.IO
Imports GisTypeLib.Enums

Namespace Global.GistCore

    ''' <summary>
    ''' The installer's stored data: the GISTALLERSYS settings file, the product and pack lists,
    ''' the GistSettings and the histories.
    ''' </summary>
    Public Module Storage

        Public Const m_CreaNuovaSigla As String = "Crea Nuova Sigla"
        Public Const m_DllMod_GistServer As String = "GistServer"
        Public Const m_DllMod_GistClientW As String = "GistClientW"
        Public Const m_DllMod_GistAppli As String = "GistAppli"
        Public Const m_DllMod_GisFileSer As String = "GisFileSer"
        Public Const m_LastInstalledName As String = "GIST_LASTINSTALLED"

        Private Const c_SysSection As String = "GISTALLERSYS"

        ''' <summary>
        ''' Reads the settings file that the environment variable GISTALLERSYS names. Relative
        ''' folders in it are taken from the settings file's folder. False when there is none.
        ''' </summary>
        Public Function Get_GISTALLERSYS(ByVal p_GlobalData As GlobalData) As Boolean
            Dim sysPath As String = Environment.GetEnvironmentVariable("GISTALLERSYS")
            If String.IsNullOrEmpty(sysPath) OrElse Not File.Exists(sysPath) Then Return False
            Dim baseDir As String = Path.GetDirectoryName(Path.GetFullPath(sysPath))
            With p_GlobalData.gv_GSYS.GetGistallerSysData
                .GISTEMP = SysFolder(sysPath, baseDir, "GISTEMP")
                .GISTALLERDIR = SysFolder(sysPath, baseDir, "GISTALLERDIR")
                .GIDESKDIR = SysFolder(sysPath, baseDir, "GIDESKDIR")
                .GISERVERDIR = SysFolder(sysPath, baseDir, "GISERVERDIR")
                .AcuHostIPName = SysValue(sysPath, "AcuHostIPName", "LOCALHOST")
                .AthinDefaultPort = CInt(SysValue(sysPath, "AthinDefaultPort", "5632"))
                .DebugLevel = CType(CInt(SysValue(sysPath, "DebugLevel", "0")), e__DebugLevel)
                .GISELCOBOLMODE = CType([Enum].Parse(GetType(e__SelCobolMode), SysValue(sysPath, "GISELCOBOLMODE", "Default"), True), e__SelCobolMode)
                Terminate.DebugLevel = .DebugLevel
            End With
            Return True
        End Function

        Private Function SysValue(ByVal p_file As String, ByVal p_entry As String, ByVal p_default As String) As String
            Dim tf As New GisIniFile.GetPut
            tf.FileName = p_file
            tf.SectionName = c_SysSection
            tf.EntryName = p_entry
            tf.DefaultValue = p_default
            Return tf.GetValue
        End Function

        Private Function SysFolder(ByVal p_file As String, ByVal p_baseDir As String, ByVal p_entry As String) As String
            Return Path.GetFullPath(Path.Combine(p_baseDir, SysValue(p_file, p_entry, String.Empty)))
        End Function

        Public Function Get_EleProdIni(ByVal p_GlobalData As GlobalData, ByVal p_flag As Boolean) As Boolean
            Throw New NotImplementedException("issue 3: Start-up data and wizard routing")
        End Function

        Public Function Get_GistSettings(ByVal p_GlobalData As GlobalData) As Boolean
            Throw New NotImplementedException("issue 3: Start-up data and wizard routing")
        End Function

        Public Function Get_ProductPacks(ByVal p_flag As Boolean, ByVal p_path As String, ByVal p_GlobalData As GlobalData) As Boolean
            Throw New NotImplementedException("issue 3: Start-up data and wizard routing")
        End Function

        Public Sub Set_ActiveCOBOL(ByVal p_GlobalData As GlobalData, ByVal p_SetLine As String, ByVal p_Logger As StreamWriter, ByVal p_flag As Boolean)
            Throw New NotImplementedException("issue 3: Start-up data and wizard routing")
        End Sub

        Public Sub Set_LastrunCOBOL(ByVal p_GlobalData As GlobalData, ByVal p_SetLine As String, ByVal p_Logger As StreamWriter)
            Throw New NotImplementedException("issue 3: Start-up data and wizard routing")
        End Sub

        Public Function Get_PreAppli(ByVal p_GlobalData As GlobalData) As Boolean
            Throw New NotImplementedException("issue 4: Server, sigle and the package list")
        End Function

        Public Function Get_gisrootini(ByVal p_GlobalData As GlobalData, ByVal p_path As String) As Boolean
            Throw New NotImplementedException("issue 4: Server, sigle and the package list")
        End Function

        Public Function Update_ServerNamesHistory(ByVal p_GlobalData As GlobalData) As Boolean
            Throw New NotImplementedException("issue 4: Server, sigle and the package list")
        End Function

        Public Function Set_Pre(ByVal p_GlobalData As GlobalData) As Boolean
            Throw New NotImplementedException("issue 5: Installation")
        End Function

        Public Function Update_GISTALLERSYS_MUI(ByVal p_GlobalData As GlobalData) As Boolean
            Throw New NotImplementedException("issue 5: Installation")
        End Function

        Public Function Update_GistSettingsMultiList(ByVal p_GlobalData As GlobalData) As Boolean
            Throw New NotImplementedException("issue 5: Installation")
        End Function

        Public Function Update_GistSettingsMultiIni(ByVal p_GlobalData As GlobalData) As Boolean
            Throw New NotImplementedException("issue 5: Installation")
        End Function

    End Module

End Namespace

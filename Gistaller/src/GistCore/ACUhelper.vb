Imports System.IO
Imports GisTypeLib.Enums

Namespace Global.GistCore

    ''' <summary>The ACU runtime and connector of this PC.</summary>
    Public Module ACUhelper

        ''' <summary>
        ''' Reads gisacu.ini, when it is there: sections GISacuini (AcuHost, PortaAthin), GISini
        ''' (OS) and gisrootini (GisAppliRootPath). A missing entry keeps its value.
        ''' </summary>
        Public Sub Get_GisAcuini(ByVal p_GlobalData As GlobalData, ByVal p_iniPath As String)
            Logging.Writelog("Get_GisAcuini: " & p_iniPath)
            If Not File.Exists(p_iniPath) Then Return
            With p_GlobalData.Ini
                .GISacuini.AcuHost = Storage.IniValue(p_iniPath, "GISacuini", "AcuHost", .GISacuini.AcuHost)
                .GISacuini.PortaAthin = CInt(Storage.IniValue(p_iniPath, "GISacuini", "PortaAthin", .GISacuini.PortaAthin.ToString))
                .GISini.OS = CType([Enum].Parse(GetType(e__eGisOSes), Storage.IniValue(p_iniPath, "GISini", "OS", .GISini.OS.ToString), True), e__eGisOSes)
                .gisrootini.GisAppliRootPath = Storage.IniValue(p_iniPath, "gisrootini", "GisAppliRootPath", .gisrootini.GisAppliRootPath)
            End With
        End Sub

        ''' <summary>
        ''' The state of the ACU connector on this PC, from its files and processes: its alias file,
        ''' the runtime, gisacu.ini, its folder (this PC serves GIS data) and a running acuserve.
        ''' </summary>
        Public Sub Get_AcuConnectStatus(ByVal p_GlobalData As GlobalData, ByRef p_AcuconnectExist As Boolean, ByRef p_AcurunExist As Boolean,
                                        ByRef p_AcuiniExist As Boolean, ByRef p_IsServer As Boolean, ByRef p_IsOnline As Boolean)
            With p_GlobalData.ActiveGIS.COBOL
                p_AcuconnectExist = File.Exists(.AliasPath)
                p_AcurunExist = File.Exists(.AcuRunExePath)
                p_AcuiniExist = File.Exists(p_GlobalData.Paths.GisAcuiniPath)
                p_IsServer = Directory.Exists(.AcuConnectDir)
            End With
            p_IsOnline = New OServices().GetActiveInstanceCount(p_GlobalData, "acuserve") > 0
            Logging.Writelog("Get_AcuConnectStatus: acuconnect " & p_AcuconnectExist.ToString & ", acurun " & p_AcurunExist.ToString &
                             ", acuini " & p_AcuiniExist.ToString & ", server " & p_IsServer.ToString & ", online " & p_IsOnline.ToString)
        End Sub

    End Module

End Namespace

Imports System.IO
Imports GisTypeLib.Enums
Imports GisTypeLib.Structures

Namespace Global.GistCore

    ''' <summary>The GIS installations of this PC.</summary>
    Public Module InstalledInfos

        ''' <summary>
        ''' Reads installazioni.ini in the GiDesk folder: one section a sigla, with GisRootPath
        ''' (from the GiDesk folder), GiDeskVersion and Server (empty for a local sigla, else the
        ''' server that holds its data). The first local sigla is the one GIS updates go to; with no
        ''' client, this PC stands as the selected server.
        ''' </summary>
        Public Function GetInstallationInfo(ByVal p_GlobalData As GlobalData) As Boolean
            Dim listPath As String = InstallationsList(p_GlobalData)
            Logging.Writelog("GetInstallationInfo: " & listPath)
            With p_GlobalData.ActiveGIS
                .Installazioni.Clear()
                .LocalCount = 0
                .SelectedServersNames.Clear()
                .TerminalServiceType = e__TerminalServices.None
                .InfoSiglaToInstallGisUpdates = Nothing
                For Each sigla As String In Storage.IniSections(listPath)
                    Dim inst As New s__Installation_SiglaIni
                    inst.Sigla = sigla
                    inst.GiSLocal.GisRootPath = Path.GetFullPath(Path.Combine(p_GlobalData.Paths.GiDesk_P.GiDeskDir, Storage.IniValue(listPath, sigla, "GisRootPath", sigla)))
                    inst.GiDesk.Version = GisHelperFx.CommonFX.CFX_String2Ver(Storage.IniValue(listPath, sigla, "GiDeskVersion", String.Empty))
                    .Installazioni(sigla) = inst
                    Dim server As String = Storage.IniValue(listPath, sigla, "Server", String.Empty)
                    If server = String.Empty Then
                        .LocalCount += 1
                        If .InfoSiglaToInstallGisUpdates.Nome Is Nothing Then
                            .InfoSiglaToInstallGisUpdates = New s__InfoSiglaInstallazione With {.Nome = sigla, .RootPath = inst.GiSLocal.GisRootPath, .V_Installata = inst.GiDesk.Version}
                        End If
                    ElseIf Not .SelectedServersNames.Contains(server) Then
                        .SelectedServersNames.Add(server)
                    End If
                    Logging.Writelog("installation: " & sigla & ", server: " & server & ", root: " & inst.GiSLocal.GisRootPath)
                Next
                If .SelectedServersNames.Count = 0 Then .SelectedServersNames.Add(Environment.MachineName)
                .SelectedServersCount = .SelectedServersNames.Count
                Logging.Writelog("installations: " & .Installazioni.Count.ToString & ", local: " & .LocalCount.ToString)
            End With
            Return True
        End Function

        ''' <summary>The local installations of this PC (those with no Server), in file order.</summary>
        Friend Function LocalInstallations(ByVal p_GlobalData As GlobalData) As List(Of s__Installation_SiglaIni)
            Dim listPath As String = InstallationsList(p_GlobalData)
            Dim result As New List(Of s__Installation_SiglaIni)
            For Each sigla As String In Storage.IniSections(listPath)
                If Storage.IniValue(listPath, sigla, "Server", String.Empty) = String.Empty AndAlso p_GlobalData.ActiveGIS.Installazioni.ContainsKey(sigla) Then
                    result.Add(CType(p_GlobalData.ActiveGIS.Installazioni(sigla), s__Installation_SiglaIni))
                End If
            Next
            Return result
        End Function

        Private Function InstallationsList(ByVal p_GlobalData As GlobalData) As String
            Return Path.Combine(p_GlobalData.Paths.GiDesk_P.GiDeskDir, "installazioni.ini")
        End Function

    End Module

End Namespace

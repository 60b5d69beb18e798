Imports System.IO
Imports GisTypeLib.Enums

Namespace Global.GistCore

    Public Module CoreSupportFx

        ''' <summary>
        ''' Whether a pack's auto item is shown. An empty condition holds; otherwise each term of
        ''' "Name=Value &amp; Name&lt;&gt;Value ..." must hold. Name is GistallerType, GistallerProduct,
        ''' ProcessorArchitecture (enum names or numbers, any case), BTECHISLOCAL or
        ''' UseLocalInstaller (True / False); a term with another name does not hold.
        ''' </summary>
        Public Function EvaluateCondition(ByVal p_GlobalData As GlobalData, ByVal p_condition As String) As Boolean
            ' Nothing, empty or blank text holds, so an item with no condition is always shown.
            If String.IsNullOrWhiteSpace(p_condition) Then Return True
            ' Terms are joined by AND, and every term must hold. A stray or trailing & leaves a
            ' blank term with no = or <>, which fails the whole condition.
            For Each term As String In p_condition.Split("&"c)
                Dim negate As Boolean = term.Contains("<>")
                ' With at most two parts, only the first <> or = splits the term, so "A=B=C" gives
                ' the name A and the value "B=C".
                Dim parts As String() = term.Split(New String() {"<>", "="}, 2, StringSplitOptions.None)
                If parts.Length <> 2 Then Return False
                Dim value As String = parts(1).Trim()
                Dim holds As Boolean
                ' Names match in any case and with spaces around them. An enum value that
                ' Enum.Parse can't read, or a Boolean other than True or False, throws out of this
                ' function.
                Select Case parts(0).Trim().ToUpperInvariant()
                    Case "GISTALLERTYPE"
                        holds = p_GlobalData.Modes.GistallerType = CType([Enum].Parse(GetType(e__GistallerType), value, True), e__GistallerType)
                    Case "GISTALLERPRODUCT"
                        holds = p_GlobalData.Product.GistallerProduct = CType([Enum].Parse(GetType(e__GistallerProduct), value, True), e__GistallerProduct)
                    Case "PROCESSORARCHITECTURE"
                        holds = p_GlobalData.SetupInfos.OSinfo.ProcessorArchitecture = CType([Enum].Parse(GetType(e__OSpa), value, True), e__OSpa)
                    Case "BTECHISLOCAL"
                        holds = p_GlobalData.SetupInfos.BTECHISLOCAL = Boolean.Parse(value)
                    Case "USELOCALINSTALLER"
                        holds = p_GlobalData.Modes.UseLocalInstaller = Boolean.Parse(value)
                    Case Else
                        Logging.Writelog("EvaluateCondition, unknown name: " & parts(0))
                        Return False
                End Select
                ' For =, a term fails when holds is False; for <>, it fails when holds is True.
                ' "UseLocalInstaller<>True" with UseLocalInstaller True gives holds True = negate
                ' True, so the condition is False.
                If holds = negate Then Return False
            Next
            Return True
        End Function

        ''' <summary>The GIS servers (RemoteExecute), by name: "name@address" each.</summary>
        Public Function GetPCList(ByVal p_GlobalData As GlobalData) As SortedList
            Dim servers As New SortedList
            Dim serversDir As String = p_GlobalData.gv_GSYS.GetGistallerSysData.SERVERSDIR
            ' With no servers folder, the list comes back empty and nothing is thrown.
            If Directory.Exists(serversDir) Then
                For Each folder As String In Directory.GetDirectories(serversDir)
                    Dim name As String = Path.GetFileName(folder)
                    ' Keys are the folder names, kept sorted by the SortedList. A server.ini with
                    ' no Address gives "name@", since String.Empty is the default passed.
                    servers(name) = name & "@" & Storage.IniValue(Path.Combine(folder, "server.ini"), "Server", "Address", String.Empty)
                Next
            End If
            Logging.Writelog("GetPCList: " & servers.Count.ToString)
            Return servers
        End Function

    End Module

End Namespace

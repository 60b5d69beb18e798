' Handles the options form's change events by copying each new value into the shared
' gv_GlobalData.UIforms.UIoptions and logging it, builds an admin text report from gv_GlobalData
' and the environment, checks that the selector form's product list has a checked row, and
' supplies an IComparer that sorts that list by column. Report building and the check bracket
' their work in Logging.PushLog and Logging.PopLog, logging the result just before the pop. Every
' method catches exceptions and hands them to Terminate.AbEnd with eAbendStatus.ProgramError, then
' returns a neutral value (empty string, False or 0) if control comes back.
Option Strict Off
Option Explicit On

Imports Microsoft.VisualBasic
Imports System
Imports Microsoft.Win32
Imports System.Drawing
Imports System.Windows.Forms
Imports GistCore
Imports GisTypeLib.Const
Imports GisTypeLib.Enums
Imports GisTypeLib.Structures
Imports GistCore.NOTIFY

Partial Friend Module FormHelper

#Region " Handles eventi Form "
    ''' <summary>
    ''' Gestione evento: Set_EnableWizard
    ''' </summary>
    Private Sub m_frmOptions_Set_EnableWizard(ByVal p_newvalue As Boolean) Handles m_frmOptions.Set_EnableWizard
        ' The value raised by the options form is stored as is, with no check, and the same value
        ' is then written to the log so changes can be traced.
        Try
            '-----------------------------------------------------------------
            'scrive in .OptionsCollection il flag scelto
            gv_GlobalData.UIforms.UIoptions.EnableWizard = p_newvalue
            Logging.Writelog("Nuovo valore .EnableWizard: " & p_newvalue.ToString)
        Catch ex As Exception
            Terminate.AbEnd(gv_GlobalData, eAbendStatus.ProgramError, Nothing, Terminate.GetTraceInfos(ex), ex.Message, Nothing)
        End Try
    End Sub
    ''' <summary>
    ''' Gestione evento: Set_ForceShowNew
    ''' </summary>
    Private Sub m_frmOptions_Set_ForceShowNew(ByVal p_newvalue As Boolean) Handles m_frmOptions.Set_ForceShowNew
        Try
            '-----------------------------------------------------------------
            'scrive in .OptionsCollection il flag scelto
            gv_GlobalData.UIforms.UIoptions.ForceShowNew = p_newvalue
            Logging.Writelog("Nuovo valore .ForceShowNew: " & p_newvalue.ToString)
        Catch ex As Exception
            Terminate.AbEnd(gv_GlobalData, eAbendStatus.ProgramError, Nothing, Terminate.GetTraceInfos(ex), ex.Message, Nothing)
        End Try
    End Sub
    ''' <summary>
    ''' Gestione evento: Set_EnableSigSelection
    ''' </summary>
    Private Sub m_frmOptions_Set_EnableSigSelection(ByVal p_newvalue As Boolean) Handles m_frmOptions.Set_EnableSigSelection
        Try
            '-----------------------------------------------------------------
            'scrive in .OptionsCollection il flag scelto
            gv_GlobalData.UIforms.UIoptions.EnableSigSelection = p_newvalue
            Logging.Writelog("Nuovo valore .EnableSigSelection: " & p_newvalue.ToString)
        Catch ex As Exception
            Terminate.AbEnd(gv_GlobalData, eAbendStatus.ProgramError, Nothing, Terminate.GetTraceInfos(ex), ex.Message, Nothing)
        End Try
    End Sub
    ''' <summary>
    ''' Gestione evento: Set_UserSettings
    ''' </summary>
    Private Sub m_frmOptions_Set_UserSettings(ByVal p_newvalue As e__UserSettings) Handles m_frmOptions.Set_UserSettings
        Try
            '-----------------------------------------------------------------
            'scrive in .OptionsCollection il flag scelto
            gv_GlobalData.UIforms.UIoptions.UserSettings = p_newvalue
            ' ToString on an enum logs the member name, or the bare number when the value matches
            ' no named member.
            Logging.Writelog("Nuovo valore .UserSettings: " & p_newvalue.ToString)
        Catch ex As Exception
            Terminate.AbEnd(gv_GlobalData, eAbendStatus.ProgramError, Nothing, Terminate.GetTraceInfos(ex), ex.Message, Nothing)
        End Try
    End Sub
#End Region

    ''' <summary>
    ''' Compone il testo del report
    ''' </summary>
    Public Function Set_AdminReport() As String
        ' On success the log level pushed here is popped before returning; the catch path calls
        ' AbEnd and then returns an empty string in case AbEnd returns.
        Try
            '--------------------------------------------------------------------------------------------------------------------------------------------------
            Logging.PushLog()
            Logging.Writelog("Get_SeetingReport")
            '--------------------------------------------------------------------------------------------------------------------------------------------------
            Dim x_report As String = String.Empty

            x_report &= "________________________________________________________________________________________________________" & vbCrLf
            ' Each label is padded with dots to 48 characters, then a space, so values start in
            ' column 50; "Prodotto" (8 characters) gets 40 dots. PadRight leaves a label longer
            ' than 48 unchanged, which would push its value right.
            x_report &= "Prodotto".PadRight(48, "."c) & " " & gv_GlobalData.Product.InfoProdottoAttivo.Nome & vbCrLf
            x_report &= "Tipo installazione".PadRight(48, "."c) & " " & gv_GlobalData.Modes.GistallerType.ToString & vbCrLf
            x_report &= "Livello debug".PadRight(48, "."c) & " " & gv_GlobalData.gv_GSYS.GetGistallerSysData.DebugLevel.ToString & vbCrLf
            x_report &= "Wizard".PadRight(48, "."c) & " " & gv_GlobalData.Modes.UIWizardMode.ToString & vbCrLf
            x_report &= "Installazione locale".PadRight(48, "."c) & " " & gv_GlobalData.Modes.UseLocalInstaller.ToString & vbCrLf
            x_report &= "Sigle presenti".PadRight(48, "."c) & " " & gv_GlobalData.ActiveGIS.Installazioni.Count.ToString & vbCrLf
            x_report &= " - di cui locali".PadRight(48, "."c) & " " & gv_GlobalData.ActiveGIS.LocalCount.ToString & vbCrLf
            x_report &= "Server selezionati".PadRight(48, "."c) & " " & gv_GlobalData.ActiveGIS.SelectedServersCount.ToString & vbCrLf

            ' One indented line per selected server; with a count of zero the loop body never
            ' runs. SelectedServersNames must hold at least SelectedServersCount entries or the
            ' indexer fails and AbEnd is reached.
            For i = 0 To (gv_GlobalData.ActiveGIS.SelectedServersCount - 1)
                x_report &= "      - IP/Nome".PadRight(48, "."c) & " " & gv_GlobalData.ActiveGIS.SelectedServersNames(i) & vbCrLf
            Next

            x_report &= "COBOL attivo".PadRight(48, "."c) & " " & gv_GlobalData.ActiveGIS.COBOL.Version.ToString & vbCrLf
            x_report &= "COBOL aggiornamento".PadRight(48, "."c) & " " & gv_GlobalData.UpdatingCOBOL.Version.ToString & vbCrLf
            x_report &= "Terminal Services".PadRight(48, "."c) & " " & gv_GlobalData.ActiveGIS.TerminalServiceType.ToString & vbCrLf
            x_report &= "Layout utilizzato".PadRight(48, "."c) & " " & gv_GlobalData.ActiveGIS.GisLayout.ToString & vbCrLf
            x_report &= "MachineName".PadRight(48, "."c) & " " & System.Environment.MachineName & vbCrLf
            x_report &= "UserDomainName".PadRight(48, "."c) & " " & System.Environment.UserDomainName & vbCrLf
            x_report &= "UserName".PadRight(48, "."c) & " " & System.Environment.UserName & vbCrLf
            Dim strDOTNET As String = String.Empty
            ' The runtime version is written as its four numeric parts joined by dots: Major,
            ' Minor, Build and Revision.
            With System.Environment.Version
                strDOTNET &= .Major.ToString & "."
                strDOTNET &= .Minor.ToString & "."
                strDOTNET &= .Build.ToString & "."
                strDOTNET &= .Revision.ToString
            End With
            x_report &= "DOTNET".PadRight(48, "."c) & " " & strDOTNET & vbCrLf
            x_report &= "OS.ProcessorArchitecture".PadRight(48, "."c) & " " & gv_GlobalData.SetupInfos.OSinfo.ProcessorArchitecture.ToString & vbCrLf
            x_report &= "OS.Product".PadRight(48, "."c) & " " & gv_GlobalData.SetupInfos.OSinfo.Product.ToString & vbCrLf
            x_report &= "OS.ServicePack".PadRight(48, "."c) & " " & gv_GlobalData.SetupInfos.OSinfo.ServicePack.ToString & vbCrLf
            x_report &= "OS.szOSlabel".PadRight(48, "."c) & " " & gv_GlobalData.SetupInfos.OSinfo.szOSlabel & vbCrLf
            x_report &= "________________________________________________________________________________________________________" & vbCrLf & vbCrLf

            x_report &= "PreRequisiti".PadRight(48, "."c) & " " & gv_GlobalData.SetupInfos.PreReqMode.ToString & vbCrLf
            x_report &= "________________________________________________________________________________________________________" & vbCrLf & vbCrLf

            ' Logs the outcome as True before popping the level opened at the start.
            Logging.Writelog(True)
            Logging.PopLog()
            Return x_report
        Catch ex As Exception
            Terminate.AbEnd(gv_GlobalData, eAbendStatus.ProgramError, Nothing, Terminate.GetTraceInfos(ex), ex.Message, Nothing)
            Return String.Empty
        End Try
    End Function

    ''' <summary>
    ''' Verifica che sia stato selezionato almeno un modulo da installare
    ''' </summary>
    Public Function CanStartInstaller() As Boolean
        ' Scans the rows in list order and returns True at the first checked one, so later rows
        ' are never examined; an empty list falls straight through to the message and False.
        Try
            '--------------------------------------------------------------------------------------------------------------------------------------------------
            Logging.PushLog()
            Logging.Writelog("CanStartInstaller")
            '--------------------------------------------------------------------------------------------------------------------------------------------------
            For i = 0 To (gv_frmSelector.lvw_Products.Items.Count - 1)
                If gv_frmSelector.lvw_Products.Items(i).Checked Then
                    Logging.Writelog(True)
                    Logging.PopLog()
                    Return True
                End If
            Next
            ' The user is told here, so a caller that gets False does not need to show its own
            ' message.
            MsgBox("Non è stato selezionato nessun modulo da installare", MsgBoxStyle.Information)
            Logging.Writelog(False)
            Logging.PopLog()
            Return False
        Catch ex As Exception
            Terminate.AbEnd(gv_GlobalData, eAbendStatus.ProgramError, Nothing, Terminate.GetTraceInfos(ex), ex.Message, Nothing)
            Return False
        End Try
    End Function

#Region " Gestione ordinamento lvw_Product "
    ''' <summary>
    ''' Struttura con chiave, item della listview e informazioni di packaging di un prodotto
    ''' </summary>
    Private Structure m_rtnAddItem
        Dim x_key As String
        Dim x_item As ListViewItem
        Dim x_pack As s__ProductPacking
    End Structure

    ''' <summary>
    ''' Param_SortMode
    ''' </summary>
    Public Enum e__SortMode As Byte
        ''' <summary>
        ''' Az keeps a comparison's sign (ascending) and Za flips it (descending). A mode of 0, the
        ''' type's default, matches neither case in the comparers, so they return 0 and every pair
        ''' looks equal.
        ''' </summary>
        Az = 1
        Za = 2
    End Enum

    ''' <summary>
    ''' Comparer per l'ordinamento della lvw_Products
    ''' </summary>
    Public Class lvwProductComparer
        Implements System.Collections.IComparer
        ''' <summary>
        ''' col is both the selector for the comparison kind in Compare and the SubItems index whose
        ''' text is read, so it must be a valid subitem index for every row being sorted.
        ''' </summary>
        Private col As Integer
        Private sortmode As e__SortMode
        ''' <summary>
        ''' Defaults to the first column, ascending.
        ''' </summary>
        Sub New()
            Try
                col = 0
                sortmode = e__SortMode.Az
            Catch ex As Exception
                Terminate.AbEnd(gv_GlobalData, eAbendStatus.ProgramError, Nothing, Terminate.GetTraceInfos(ex), ex.Message, Nothing)
            End Try
        End Sub
        Sub New(ByVal p_column As Integer, ByVal p_sortmode As e__SortMode)
            Try
                col = p_column
                sortmode = p_sortmode
                ' Column 0 always sorts ascending, whatever mode was passed in.
                If col = 0 Then
                    sortmode = e__SortMode.Az
                End If
            Catch ex As Exception
                Terminate.AbEnd(gv_GlobalData, eAbendStatus.ProgramError, Nothing, Terminate.GetTraceInfos(ex), ex.Message, Nothing)
            End Try
        End Sub
        ''' <summary>
        ''' Picks the comparison for the column. Column 0, the name, is compared as text.
        ''' </summary>
        Public Function Compare(ByVal x As Object, ByVal y As Object) As Integer Implements IComparer.Compare
            Try
                ' Columns 1 and 2 are compared as dotted versions, column 3 as dates, and 0 or any
                ' other index as text.
                Select Case col
                    Case 0 'nome 
                        Return Compare_String(x, y)
                    Case 1 'ver attuale
                        Return Compare_Version(x, y)
                    Case 2 'ver disp
                        Return Compare_Version(x, y)
                    Case 3 'data disp
                        Return Compare_Date(x, y)
                    Case Else
                        Return Compare_String(x, y)
                End Select
            Catch ex As Exception
                ' If AbEnd returns, the function ends without a Return and yields 0, the Integer
                ' default.
                Terminate.AbEnd(gv_GlobalData, eAbendStatus.ProgramError, Nothing, Terminate.GetTraceInfos(ex), ex.Message, Nothing)
            End Try
        End Function
        Private Function Compare_Version(ByVal x As Object, ByVal y As Object) As Integer
            Dim x_ret As Integer
            Try
                ' The text must split into at least four dot-separated parts, each parseable by
                ' Convert.ToInt64; fewer parts or non-numeric text throws and ends in AbEnd with a
                ' result of 0. Parts after the fourth are ignored.
                Dim x_value() As String = CType(x, ListViewItem).SubItems(col).Text.Split("."c)
                Dim y_value() As String = CType(y, ListViewItem).SubItems(col).Text.Split("."c)

                Dim x_val As Int64 = 0
                Dim y_val As Int64 = 0

                x_val += CLng(Convert.ToInt64(x_value(0)) * (1000.0 * 1000 * 1000 * 1000))
                x_val += CLng(Convert.ToInt64(x_value(1)) * (1000.0 * 1000 * 100))
                x_val += CLng(Convert.ToInt64(x_value(2)) * (1000.0 * 10))
                x_val += CLng(Convert.ToInt64(x_value(3)) * (1.0))
                y_val += CLng(Convert.ToInt64(y_value(0)) * (1000.0 * 1000 * 1000 * 1000))
                y_val += CLng(Convert.ToInt64(y_value(1)) * (1000.0 * 1000 * 100))
                y_val += CLng(Convert.ToInt64(y_value(2)) * (1000.0 * 10))
                y_val += CLng(Convert.ToInt64(y_value(3)) * (1.0))

                Logging.Writelog("confronta: " & x.ToString & " " & y.ToString)

                ' Reduces the comparison to -1, 0 or 1 so the descending branch can flip it.
                Dim difference As Integer
                If x_val > y_val Then
                    difference = 1
                ElseIf x_val < y_val Then
                    difference = -1
                Else
                    difference = 0
                End If
                ' Za swaps -1 and 1 and keeps 0, so equal versions stay equal in both directions.
                Select Case sortmode
                    Case e__SortMode.Az
                        x_ret = difference
                    Case e__SortMode.Za
                        If difference < 0 Then
                            x_ret = 1
                        ElseIf difference > 0 Then
                            x_ret = -1
                        Else
                            x_ret = difference
                        End If
                End Select
            Catch ex As Exception
                Terminate.AbEnd(gv_GlobalData, eAbendStatus.ProgramError, Nothing, Terminate.GetTraceInfos(ex), ex.Message, Nothing)
            End Try
            Return x_ret
        End Function
        Private Function Compare_String(ByVal x As Object, ByVal y As Object) As Integer
            Dim x_res As Integer, x_ret As Integer
            Try
                ' Passing False makes the comparison case-sensitive; it uses the current culture's
                ' rules, so the order can vary with the machine's locale.
                x_res = [String].Compare(CType(x, ListViewItem).SubItems(col).Text, _
                                         CType(y, ListViewItem).SubItems(col).Text, False)
                Select Case sortmode
                    Case e__SortMode.Az
                        x_ret = x_res
                    Case e__SortMode.Za
                        If x_res < 0 Then
                            x_ret = 1
                        ElseIf x_res > 0 Then
                            x_ret = -1
                        Else
                            x_ret = x_res
                        End If
                End Select
            Catch ex As Exception
                Terminate.AbEnd(gv_GlobalData, eAbendStatus.ProgramError, Nothing, Terminate.GetTraceInfos(ex), ex.Message, Nothing)
            End Try
            Return x_ret
        End Function
        Private Function Compare_Date(ByVal x As Object, ByVal y As Object) As Integer
            Dim x_res As Integer, x_ret As Integer
            Try
                ' Convert.ToDateTime parses with the current culture, so the subitem text must be
                ' in a format that culture accepts; text it cannot parse throws and the pair
                ' compares as 0 after AbEnd.
                Dim dt1 As DateTime = Convert.ToDateTime(CType(x, ListViewItem).SubItems(col).Text)
                Dim dt2 As DateTime = Convert.ToDateTime(CType(y, ListViewItem).SubItems(col).Text)

                ' DateTime.Compare orders by ticks, giving a negative value when dt1 is earlier,
                ' zero when equal, positive when later.
                x_res = DateTime.Compare(dt1, dt2)
                Select Case sortmode
                    Case e__SortMode.Az
                        x_ret = x_res
                    Case e__SortMode.Za
                        If x_res < 0 Then
                            x_ret = 1
                        ElseIf x_res > 0 Then
                            x_ret = -1
                        Else
                            x_ret = x_res
                        End If
                End Select
            Catch ex As Exception
                Terminate.AbEnd(gv_GlobalData, eAbendStatus.ProgramError, Nothing, Terminate.GetTraceInfos(ex), ex.Message, Nothing)
            End Try
            Return x_ret
        End Function
    End Class
#End Region

End Module

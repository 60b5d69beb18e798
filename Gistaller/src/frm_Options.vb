' A settings dialog turns four public fields, set by the caller before showing it, into combo box
' selections when it loads, and reports each later selection change by raising the matching Set_
' event with the new value. The form never writes the fields back, so the caller learns of changes
' only through these events. Any exception in a handler goes to AbEnd as a program error. Closing
' with OK applies nothing further.
Imports GisTypeLib.Enums
Imports GisTypeLib.Structures
Imports GistCore.Terminate

Public Class frm_Options

    Public Event Set_ForceShowNew(ByVal p_newvalue As Boolean)
    ''' <summary>
    ''' Read only in frm_Options_Load, so it must be assigned before the form is shown; a selection
    ''' change leaves it as it was.
    ''' </summary>
    Public ForceShowNew As Boolean

    Public Event Set_EnableWizard(ByVal p_newvalue As Boolean)
    Public EnableWizard As Boolean

    Public Event Set_EnableReleaseAutocontrol(ByVal p_newvalue As Boolean)


    Public Event Set_EnableSigSelection(ByVal p_newvalue As Boolean)
    Public EnableSigSelection As Boolean
    <CLSCompliant(False)> _
    Public Event Set_UserSettings(ByVal p_newvalue As e__UserSettings)
    <CLSCompliant(False)> _
    Public UserSettings As e__UserSettings


    ''' <summary>
    ''' Setting SelectedIndex here fires the SelectedIndexChanged handlers below whenever the index
    ''' actually changes, so loading can raise the Set_ events with the values just read.
    ''' </summary>
    Sub frm_Options_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            If Me.ForceShowNew = True Then
                Me.cbx_NuovaSigla.SelectedIndex = 0
            Else
                Me.cbx_NuovaSigla.SelectedIndex = 1
            End If

            If Me.EnableWizard = True Then
                Me.cbx_EnableWizard.SelectedIndex = 0
            Else
                Me.cbx_EnableWizard.SelectedIndex = 1
            End If

            ' This mapping is the reverse of the two above: True selects index 1, not 0.
            If Me.EnableSigSelection = True Then
                Me.cbx_SelezioneSigle.SelectedIndex = 1
            Else
                Me.cbx_SelezioneSigle.SelectedIndex = 0
            End If

            ' Any other value leaves cbx_UserSettings at its current index.
            Select Case Me.UserSettings
                Case e__UserSettings.THIS_USER
                    Me.cbx_UserSettings.SelectedIndex = 0

                Case e__UserSettings.ALL_USERS
                    Me.cbx_UserSettings.SelectedIndex = 1

            End Select

        Catch exception As Exception
            ' Hands the exception's message and trace details to AbEnd instead of letting it
            ' escape the Load event.
            AbEnd(gv_GlobalData, GistCore.eAbendStatus.ProgramError, Nothing, GetTraceInfos(exception), exception.Message, Nothing)
        End Try


    End Sub

    Private Sub but_OK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles but_OK.Click
        ' Nothing is applied here, because every change was already raised as an event when the
        ' selection changed.
        Me.Close()
    End Sub

    Private Sub cbx_EnableWizard_SelectedIndexChanged1(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cbx_EnableWizard.SelectedIndexChanged
        Try
            ' Index 0 means True and every other index means False, including -1 when nothing is
            ' selected.
            If (Me.cbx_EnableWizard.SelectedIndex = 0) Then
                RaiseEvent Set_EnableWizard(True)
            Else
                RaiseEvent Set_EnableWizard(False)
            End If
        Catch exception As Exception
            AbEnd(gv_GlobalData, GistCore.eAbendStatus.ProgramError, Nothing, GetTraceInfos(exception), exception.Message, Nothing)
        End Try

    End Sub

    Private Sub cbx_NuovaSigla_SelectedIndexChanged1(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cbx_NuovaSigla.SelectedIndexChanged
        Try
            If (Me.cbx_NuovaSigla.SelectedIndex = 0) Then
                RaiseEvent Set_ForceShowNew(True)
            Else
                RaiseEvent Set_ForceShowNew(False)
            End If
        Catch exception As Exception
            AbEnd(gv_GlobalData, GistCore.eAbendStatus.ProgramError, Nothing, GetTraceInfos(exception), exception.Message, Nothing)
        End Try

    End Sub

    Private Sub cbx_UserSettings_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cbx_UserSettings.SelectedIndexChanged
        Try
            ' Only indexes 0 and 1 are handled, so -1 or any added entry raises no event.
            Select Case Me.cbx_UserSettings.SelectedIndex
                Case 0
                    RaiseEvent Set_UserSettings(e__UserSettings.THIS_USER)
                Case 1
                    RaiseEvent Set_UserSettings(e__UserSettings.ALL_USERS)
            End Select
        Catch exception As Exception
            AbEnd(gv_GlobalData, GistCore.eAbendStatus.ProgramError, Nothing, GetTraceInfos(exception), exception.Message, Nothing)
        End Try
    End Sub

    Private Sub cbx_SelezioneSigle_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cbx_SelezioneSigle.SelectedIndexChanged
        Try
            ' Only index 1 means True, matching the reversed mapping used in frm_Options_Load.
            If (Me.cbx_SelezioneSigle.SelectedIndex = 1) Then
                RaiseEvent Set_EnableSigSelection(True)
            Else
                RaiseEvent Set_EnableSigSelection(False)
            End If
        Catch exception As Exception
            AbEnd(gv_GlobalData, GistCore.eAbendStatus.ProgramError, Nothing, GetTraceInfos(exception), exception.Message, Nothing)
        End Try


    End Sub
End Class

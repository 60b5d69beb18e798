Option Explicit On


''' <summary>
''' Dialog that writes the chosen server to GlobalVars.gv_frmSelector.m_SelectedServer; set
''' FormTitle before showing it.
''' </summary>
Public Class frm_ServerList

  Public FormTitle As String = String.Empty

  ''' <summary>
  ''' FormClosing cancels every close until a button sets this, so the title bar alone cannot
  ''' dismiss the dialog.
  ''' </summary>
  Private bCanClose As Boolean = False


  Private Sub frm_ServerList_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

    Try

      ' The caption is copied only once, at load, so changing FormTitle later does not retitle an
      ' open dialog.
      Me.Text = Me.FormTitle

      If GlobalVars.gv_frmSelector.m_SelectedServer.Trim.Length = 0 Then

        Me.txt_ServerIP.Text = String.Empty
        Me.txt_ServerName.Text = String.Empty

      ElseIf IsNumeric(Strings.Left(GlobalVars.gv_frmSelector.m_SelectedServer, 2)) Then

        Me.txt_ServerIP.Text = GlobalVars.gv_frmSelector.m_SelectedServer

      Else

        Me.txt_ServerName.Text = GlobalVars.gv_frmSelector.m_SelectedServer

      End If

    Catch ex As Exception

      ' Every handler in this form sends any exception to AbEnd with ProgramError status, the
      ' trace information and the exception message.
      GistCore.Terminate.AbEnd(GlobalVars.gv_GlobalData, GistCore.eAbendStatus.ProgramError, Nothing, GistCore.Terminate.GetTraceInfos(ex), ex.Message, Nothing)

    End Try

  End Sub

  Private Sub frm_ServerList_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing

    Try

      If Not Me.bCanClose Then
        e.Cancel = True
      End If

    Catch ex As Exception

      GistCore.Terminate.AbEnd(GlobalVars.gv_GlobalData, GistCore.eAbendStatus.ProgramError, Nothing, GistCore.Terminate.GetTraceInfos(ex), ex.Message, Nothing)

    End Try

  End Sub

  Private Sub but_Exit_Click(ByVal sender As Object, ByVal e As EventArgs) Handles but_Exit.Click

    Try

      ' The flag must be set before Close, or FormClosing cancels it; Exit leaves m_SelectedServer
      ' as it was.
      Me.bCanClose = True
      Me.Close()

    Catch ex As Exception

      GistCore.Terminate.AbEnd(GlobalVars.gv_GlobalData, GistCore.eAbendStatus.ProgramError, Nothing, GistCore.Terminate.GetTraceInfos(ex), ex.Message, Nothing)

    End Try

  End Sub

  Private Sub but_ServerIP_Click(ByVal sender As Object, ByVal e As EventArgs) Handles but_ServerIP.Click

    Try

      ' A blank entry shows a warning and returns with the dialog still open.
      If Me.txt_ServerIP.Text.Trim.Length = 0 Then

        MsgBox("Non hai indicato l'IP del server", vbExclamation)

        Return

      End If

      ' Stored trimmed; the blank check above keeps an empty entry from replacing the current
      ' server.
      GlobalVars.gv_frmSelector.m_SelectedServer = Me.txt_ServerIP.Text.Trim
      Me.bCanClose = True
      Me.Close()

    Catch ex As Exception

      GistCore.Terminate.AbEnd(GlobalVars.gv_GlobalData, GistCore.eAbendStatus.ProgramError, Nothing, GistCore.Terminate.GetTraceInfos(ex), ex.Message, Nothing)

    End Try

  End Sub

  Private Sub but_ServerName_Click(ByVal sender As Object, ByVal e As EventArgs) Handles but_ServerName.Click

    Try

      If Me.txt_ServerName.Text.Trim.Length = 0 Then

        MsgBox("Non hai indicato il nome del server", vbExclamation)

        Return

      End If

      ' Only the box behind the pressed button is stored, whatever the other box holds.
      GlobalVars.gv_frmSelector.m_SelectedServer = Me.txt_ServerName.Text.Trim
      Me.bCanClose = True
      Me.Close()

    Catch ex As Exception

      GistCore.Terminate.AbEnd(GlobalVars.gv_GlobalData, GistCore.eAbendStatus.ProgramError, Nothing, GistCore.Terminate.GetTraceInfos(ex), ex.Message, Nothing)

    End Try

  End Sub

  Private Sub lbx_ServerList_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles lbx_ServerList.SelectedIndexChanged

    Try

      ' SelectedItem is Nothing when the selection is cleared, so there is nothing to split.
      If Me.lbx_ServerList.SelectedItem Is Nothing Then
        Return
      End If

      Dim arr_tmp() As String = (Me.lbx_ServerList.SelectedItem.ToString.Split(" ".ToCharArray, StringSplitOptions.RemoveEmptyEntries))

      Me.txt_ServerName.Text = arr_tmp(0)
      ' Picking a list item only fills the boxes; a button still has to be pressed to store a
      ' server.
      Me.txt_ServerIP.Text = arr_tmp(1)

    Catch ex As Exception

      GistCore.Terminate.AbEnd(GlobalVars.gv_GlobalData, GistCore.eAbendStatus.ProgramError, Nothing, GistCore.Terminate.GetTraceInfos(ex), ex.Message, Nothing)

    End Try

  End Sub

End Class

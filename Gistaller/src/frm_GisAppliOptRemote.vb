' Collects the server name or IP, the port and the new installation's sigla name, then hands them
' to the shared gv_GlobalData for a remote install. The caller may set NomeIPServer, AcuPort and
' GisAppliRootPath before showing the form, and Load copies them into the text boxes. Each text
' box is checked in its Validating handler as focus leaves it. Forward stores the values and sets
' GistallerCanInstall to True. Backward sets it to False and raises bNoValidation so the checks
' cannot block the close. Unexpected errors go to Terminate.AbEnd.
#Region " Imports "

Imports System.IO
Imports System.Runtime.InteropServices

Imports Microsoft.Win32

Imports GisHelper
Imports GistCore
Imports GisTypeLib
Imports GisTypeLib.Structures
Imports GisTypeLib.Enums

#End Region

Partial Public Class frm_GisAppliOptRemote

	Public Sub New()
		MyBase.New()

		'This call is required by the Windows Form Designer.
		InitializeComponent()

		'Add any initialization after the InitializeComponent() call

	End Sub

#Region " form-global vars "

    ''' <summary>
    ''' The upper-case sentinel "LOCALHOST" is replaced by the machine name at Load; any other value
    ''' is shown unchanged.
    ''' </summary>
    Public NomeIPServer As String = "LOCALHOST"
    Public AcuPort As String = "16001"
    Public IsWindowServer As Boolean = False
    Public GisAppliRootPath As String = String.Empty
    <CLSCompliant(False)> Public TipoGistaller As e__GistallerProduct = 0
    ''' <summary>
    ''' True only after Backward is pressed, so the three Validating handlers return at once and the
    ''' form can close. Load resets it to False.
    ''' </summary>
    Dim bNoValidation As Boolean = False

#End Region

#Region " Form Events "

	Private Sub frm_GisAppliOptRemote_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

		Try

            ' The comparison is case-sensitive, so "localhost" in lower case is kept as typed.
            If NomeIPServer = "LOCALHOST" Then NomeIPServer = System.Environment.MachineName

            txt_NomeIPServer.Text = NomeIPServer
            txt_gisRootPath.Text = GisAppliRootPath
            txt_AcuPortNo.Text = AcuPort
            bNoValidation = False

		Catch ex As Exception

			Terminate.AbEnd(gv_GlobalData, eAbendStatus.ProgramError, Nothing, Terminate.GetTraceInfos(ex), ex.Message, Nothing)

		End Try

	End Sub

    Private Sub but_Backward_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles but_Backward.Click

        Try
            gv_GlobalData.UIforms.GistallerCanInstall = False
            gv_GlobalData.ActiveGIS.InfoSiglaToInstall.Nome = "Crea Nuova Sigla"
            ' Set before Close so the Validating handlers skip their checks, letting the user go
            ' back even when a field holds an invalid value. Load clears it.
            bNoValidation = True
            Me.Close()
        Catch ex As Exception
            Terminate.AbEnd(gv_GlobalData, eAbendStatus.ProgramError, Nothing, Terminate.GetTraceInfos(ex), ex.Message, Nothing)
        End Try

    End Sub

    Private Sub but_Forward_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles but_Forward.Click

        Try
            ' The server name goes to both UIforms.NomeIpServer and the ini AcuHost. The port text
            ' is parsed again here, so a non-numeric value raises and ends in AbEnd rather than a
            ' message box.
            gv_GlobalData.ActiveGIS.InfoSiglaToInstall.Nome = txt_Sigla.Text.Trim
            gv_GlobalData.UIforms.NomeIpServer = txt_NomeIPServer.Text.Trim
            gv_GlobalData.Ini.GISacuini.AcuHost = txt_NomeIPServer.Text.Trim
            gv_GlobalData.Ini.GISacuini.PortaAthin = Convert.ToInt32(txt_AcuPortNo.Text.Trim)

            gv_GlobalData.Paths.NewRootPath = String.Empty
            gv_GlobalData.UIforms.GistallerCanInstall = True

            Me.Close()
        Catch ex As Exception
            Terminate.AbEnd(gv_GlobalData, eAbendStatus.ProgramError, Nothing, Terminate.GetTraceInfos(ex), ex.Message, Nothing)
        End Try

    End Sub

#End Region

#Region " Controls Events "

    ''' <summary>
    ''' Accepts ports from 1025 to 65534. For example, 1024 and 65535 are rejected and 16001 passes.
    ''' PortaAthin is written before the range test, so a rejected number stays stored until the
    ''' field is corrected.
    ''' </summary>
    Private Sub txt_AcuPortNo_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles txt_AcuPortNo.Validating

        Try
            If bNoValidation Then Exit Sub

            gv_GlobalData.Ini.GISacuini.PortaAthin = Convert.ToInt32(txt_AcuPortNo.Text.Trim)

            If gv_GlobalData.Ini.GISacuini.PortaAthin <= 1024 Or gv_GlobalData.Ini.GISacuini.PortaAthin >= 65535 Then
                MsgBox("Numero porta errato", MsgBoxStyle.Exclamation, "GIS")
                e.Cancel = True
                txt_AcuPortNo.Text = "16001"
            Else
                e.Cancel = False
            End If
        Catch ex As Exception
            ' Non-numeric or Int32-overflowing text lands here and gets the same message and reset
            ' as an out-of-range port.
            MsgBox("Numero porta errato", MsgBoxStyle.Exclamation, "GIS")
            e.Cancel = True
            txt_AcuPortNo.Text = "16001"
        End Try

    End Sub

    ''' <summary>
    ''' The text is trimmed before the checks, so surrounding spaces are allowed but inner ones are
    ''' not.
    ''' </summary>
    Private Sub txt_NomeIPServer_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles txt_NomeIPServer.Validating
        Try
            If bNoValidation Then Exit Sub

            gv_GlobalData.UIforms.NomeIpServer = txt_NomeIPServer.Text.Trim

            ' An empty name cancels without restoring any text, so the user must type a value.
            If gv_GlobalData.UIforms.NomeIpServer.Length = 0 Then
                MsgBox("Nome/IP server non specificato", MsgBoxStyle.Exclamation, "GIS")
                e.Cancel = True
                Exit Sub
            End If

            If gv_GlobalData.UIforms.NomeIpServer.IndexOfAny(" <>".ToCharArray) >= 0 Then
                MsgBox("Nome/IP server errato", MsgBoxStyle.Exclamation, "GIS")
                e.Cancel = True
                ' A name holding a space, '<' or '>' is replaced with the value shown at Load.
                txt_NomeIPServer.Text = NomeIPServer
                Exit Sub
            Else
                e.Cancel = False
            End If
        Catch ex As Exception
            Terminate.AbEnd(gv_GlobalData, eAbendStatus.ProgramError, Nothing, Terminate.GetTraceInfos(ex), ex.Message, Nothing)
        End Try
    End Sub

    Private Sub txt_Sigla_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles txt_Sigla.Validating
        Try

            ' This log line comes before the bNoValidation test, so it is written even while
            ' Backward closes the form.
            Logging.Writelog("txt_Sigla_Validating")
            If bNoValidation Then Exit Sub

            ' The checks run in order: minimum length, forbidden characters, 20-char limit,
            ' optional 15-char limit, reserved names, then uniqueness. Each failure puts the
            ' prompt text back in the box and cancels the focus change.
            txt_Sigla.Text = txt_Sigla.Text.Trim

            ' "AB" (2 chars) is rejected; "ABC" is the shortest accepted name.
            If txt_Sigla.Text.Length <= 2 Then
                MsgBox("Il nome della sigla deve contenere almeno tre caratteri", MsgBoxStyle.Critical)
                txt_Sigla.Text = "<Indicare il nome della nuova sigla>"
                txt_Sigla.Refresh()
                e.Cancel = True
                Exit Sub
            End If

            ' Besides invalid path characters, space, apostrophe, '@' and '_' are refused. The
            ' prompt text itself contains spaces and angle brackets, so leaving it in place fails
            ' here.
            If txt_Sigla.Text.IndexOfAny(System.IO.Path.GetInvalidPathChars) >= 0 Or txt_Sigla.Text.IndexOfAny(" '@_".ToCharArray) >= 0 Then
                MsgBox("Il nome della sigla contiene caratteri non validi", MsgBoxStyle.Critical)
                txt_Sigla.Text = "<Indicare il nome della nuova sigla>"
                txt_Sigla.Refresh()
                e.Cancel = True
                Exit Sub
            End If

            If txt_Sigla.Text.Length > 20 Then
                MsgBox("Il nome della sigla non può superare i 20 caratteri", MsgBoxStyle.Critical)
                txt_Sigla.Text = "<Indicare il nome della nuova sigla>"
                txt_Sigla.Refresh()
                e.Cancel = True
                Exit Sub
            End If

            ' The tighter 15-char limit applies only when LimitSiglaName15 is set, so a
            ' 16-to-20-char name passes otherwise.
            If gv_GlobalData.UIforms.LimitSiglaName15 And txt_Sigla.Text.Length > 15 Then
                MsgBox("Il nome della sigla non può superare i 15 caratteri (per GISfile)", MsgBoxStyle.Critical)
                txt_Sigla.Text = "<Indicare il nome della nuova sigla>"
                txt_Sigla.Refresh()
                e.Cancel = True
                Exit Sub
            End If

            For I As Integer = 0 To Konstants.k__IllegalDirs.Length - 1
                ' The upper-cased text is compared by equality, so only entries stored in upper
                ' case in k__IllegalDirs can ever match.
                If txt_Sigla.Text.ToUpper = Konstants.k__IllegalDirs(I) Then

                    MsgBox("Nome sigla non ammesso: " & Konstants.k__IllegalDirs(I), MsgBoxStyle.Critical)

                    txt_Sigla.Text = "<Indicare il nome della nuova sigla>"
                    txt_Sigla.Refresh()

                    e.Cancel = True
                    Exit Sub

                End If
            Next

            ' Installazioni is walked as a dictionary, and each Value is read as an
            ' s__Installation_SiglaIni.
            Dim t_enum As System.Collections.IDictionaryEnumerator = gv_GlobalData.ActiveGIS.Installazioni.GetEnumerator
            Dim installation As s__Installation_SiglaIni

            While t_enum.MoveNext

                installation = t_enum.Value
                Logging.Writelog("checking: " & installation.Sigla.ToUpper)

                ' Both sides are upper-cased, so "abc" clashes with an existing "ABC".
                If txt_Sigla.Text.ToUpper = installation.Sigla.ToUpper Then
                    MsgBox("Sigla già presente", MsgBoxStyle.Critical)
                    txt_Sigla.Text = "<Indicare il nome della nuova sigla>"
                    txt_Sigla.Refresh()
                    e.Cancel = True
                    Exit Sub
                End If

            End While

            ' Reached only when every check above has passed.
            e.Cancel = False

        Catch ex As Exception

            Terminate.AbEnd(gv_GlobalData, eAbendStatus.ProgramError, Nothing, Terminate.GetTraceInfos(ex), ex.Message, Nothing)

        End Try

    End Sub

#End Region

End Class

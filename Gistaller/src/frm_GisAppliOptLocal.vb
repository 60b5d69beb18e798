' Collects the name of a new local installation and its target folder, checks each box as the user
' leaves it, and passes both to the shared GlobalVars.gv_GlobalData. Load fills the folder box
' from DefaultFolder and stops the splash screen's refresh timer, and Closing restarts that timer
' however the form is closed. but_Avanti_Click publishes the name, machine name and folder and
' sets GistallerCanInstall, while but_Backward_Click clears that flag and resets the name. Both
' Validating handlers read bNoValidation, so going back must set it before Close. Every handler
' sends exceptions to AbEnd.
Imports GistCore
Imports GisTypeLib.Structures
Imports GisTypeLib.Konstants
Imports System.Collections

Public Class frm_GisAppliOptLocal

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

    End Sub

    ''' <summary>
    ''' The caller sets this before showing the form, because Load copies it into txt_AppDirectory;
    ''' a Nothing value leaves the box empty.
    ''' </summary>
    Public DefaultFolder As String
    ' Set by but_Backward before Close, which validates the boxes too, so that their checks let
    ' the user go back; Load clears it.
    Dim bNoValidation As Boolean = False

    ''' <summary>
    ''' Fills the folder box from a folder dialog rooted at the desktop; cancelling, or a Nothing
    ''' path, leaves the box as it was. A chosen path is still checked by
    ''' txt_AppDirectory_Validating when focus leaves the box.
    ''' </summary>
    Private Sub but_FolderBrowser_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles but_FolderBrowser.Click

        Dim directoryOut As String

        Try

            With fbd_Directory
                .RootFolder = System.Environment.SpecialFolder.DesktopDirectory
                .ShowNewFolderButton = True
                .Description = "Selezionare il folder per l'installazione locale"
            End With

            If fbd_Directory.ShowDialog() <> DialogResult.OK Then
                Exit Sub
            End If

            directoryOut = fbd_Directory.SelectedPath

            If directoryOut Is Nothing Then
                Exit Sub
            End If

            txt_AppDirectory.Text = directoryOut
            txt_AppDirectory.Refresh()


        Catch ex As Exception

            AbEnd(GlobalVars.gv_GlobalData, eAbendStatus.ProgramError, Nothing, GetTraceInfos(ex), ex.Message, Nothing)

        End Try

    End Sub

    ''' <summary>
    ''' Publishes the name and folder without checking them again, so it depends on the Validating
    ''' handlers having already accepted both boxes.
    ''' </summary>
    Private Sub but_Avanti_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles but_Avanti.Click
        Try


            'set only the name
            GlobalVars.gv_GlobalData.ActiveGIS.InfoSiglaToInstall.Nome = txt_SiglaInstallazione.Text.Trim
            'specify the computer...
            GlobalVars.gv_GlobalData.UIforms.NomeIpServer = System.Environment.MachineName

            'define the directory
            GlobalVars.gv_GlobalData.Paths.gisrootLocalpath = txt_AppDirectory.Text

            Logging.Writelog("[>>>MOD<<<].gisrootLocalpath: " & GlobalVars.gv_GlobalData.Paths.gisrootLocalpath)

            ' This flag, set here and cleared by but_Backward_Click, records which way the form
            ' was closed.
            GlobalVars.gv_GlobalData.UIforms.GistallerCanInstall = True
            Me.Close()

        Catch ex As Exception

            AbEnd(GlobalVars.gv_GlobalData, eAbendStatus.ProgramError, Nothing, GetTraceInfos(ex), ex.Message, Nothing)

        End Try
    End Sub

    Private Sub but_Backward_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles but_Backward.Click
        Try

            'resettings
            GlobalVars.gv_GlobalData.UIforms.GistallerCanInstall = False
            GlobalVars.gv_GlobalData.ActiveGIS.InfoSiglaToInstall.Nome = "Crea Nuova Sigla"
            bNoValidation = True
            Me.Close()


        Catch ex As Exception

            AbEnd(GlobalVars.gv_GlobalData, eAbendStatus.ProgramError, Nothing, GetTraceInfos(ex), ex.Message, Nothing)

        End Try
    End Sub

    Private Sub frm_GisAppliOptLocal_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            txt_AppDirectory.Text = DefaultFolder
            ' Reset on every Load so that a form reused after a previous back validates again.
            bNoValidation = False
            ' The splash timer stays off while this form is open; Closing turns it back on.
            GlobalVars.gv_SplashScreen.tmr_Refresh.Enabled = False

        Catch ex As Exception

            AbEnd(GlobalVars.gv_GlobalData, eAbendStatus.ProgramError, Nothing, GetTraceInfos(ex), ex.Message, Nothing)

        End Try
    End Sub

    ''' <summary>
    ''' Runs the checks in order, and the first one that fails shows a message, replaces the text
    ''' with a prompt and cancels so focus stays in the box. For example, "  ab " trims to "ab",
    ''' whose length 2 fails the three-character minimum.
    ''' </summary>
    Private Sub txt_SiglaInstallazione_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles txt_SiglaInstallazione.Validating
        Try

            ' Logged before the bNoValidation test, so the entry appears even when going back.
            Writelog("txt_SiglaInstallazione_Validating")
            If bNoValidation Then Exit Sub
            txt_SiglaInstallazione.Text = txt_SiglaInstallazione.Text.Trim

            If txt_SiglaInstallazione.Text.Length <= 2 Then
                MsgBox("Il nome della sigla deve contenere almeno tre caratteri", MsgBoxStyle.Critical)
                ' The prompt is longer than 20 characters and contains spaces, so if the user
                ' leaves it in place it fails the later checks instead of being accepted.
                txt_SiglaInstallazione.Text = "<Indicare il nome della nuova sigla>"
                txt_SiglaInstallazione.Refresh()
                e.Cancel = True
                Exit Sub
            End If

            'first main check
            If txt_SiglaInstallazione.Text.IndexOfAny(System.IO.Path.GetInvalidPathChars) >= 0 Or txt_SiglaInstallazione.Text.IndexOfAny(" @_".ToCharArray) >= 0 Then
                MsgBox("Il nome della sigla contiene caratteri non validi", MsgBoxStyle.Critical)
                txt_SiglaInstallazione.Text = "<Indicare il nome della nuova sigla>"
                txt_SiglaInstallazione.Refresh()
                e.Cancel = True
                Exit Sub
            End If

            'windows max 20 char
            If txt_SiglaInstallazione.Text.Length > 20 Then
                MsgBox("Il nome della sigla non può superare i 20 caratteri", MsgBoxStyle.Critical)
                txt_SiglaInstallazione.Text = "<Indicare il nome della nuova sigla>"
                txt_SiglaInstallazione.Refresh()
                e.Cancel = True
                Exit Sub
            End If

            ' The 15-character limit applies only when LimitSiglaName15 is set; otherwise an
            ' 18-character name passes.
            If GlobalVars.gv_GlobalData.UIforms.LimitSiglaName15 Then
                If txt_SiglaInstallazione.Text.Length > 15 Then
                    MsgBox("Il nome della sigla non può superare i 15 caratteri (per GISfile)", MsgBoxStyle.Critical)
                    txt_SiglaInstallazione.Text = "<Indicare il nome della nuova sigla>"
                    txt_SiglaInstallazione.Refresh()
                    e.Cancel = True
                    Exit Sub
                End If
            End If

            ' The comparison is exact against the upper-cased name, so a name matches only an
            ' entry stored in upper case.
            For i As Integer = 0 To k__IllegalDirs.Length - 1
                If txt_SiglaInstallazione.Text.ToUpper = k__IllegalDirs(i) Then
                    MsgBox("Nome sigla non ammesso: " & k__IllegalDirs(i), MsgBoxStyle.Critical)
                    txt_SiglaInstallazione.Text = "<Indicare il nome della nuova sigla>"
                    txt_SiglaInstallazione.Refresh()
                    e.Cancel = True
                    Exit Sub
                End If
            Next


            ' Walks the installations already known to ActiveGIS and compares upper-cased names,
            ' so "abc" is rejected when "ABC" exists. A value of another type makes the CType
            ' throw, which goes to AbEnd.
            Dim myDict As IDictionaryEnumerator = GlobalVars.gv_GlobalData.ActiveGIS.Installazioni.GetEnumerator

            Dim mySIG As s__Installation_SiglaIni

            While myDict.MoveNext

                mySIG = CType(myDict.Value, s__Installation_SiglaIni)

                Logging.Writelog("checking: " & mySIG.Sigla.ToUpper)

                If txt_SiglaInstallazione.Text.ToUpper = mySIG.Sigla.ToUpper Then
                    MsgBox("Sigla già presente", MsgBoxStyle.Critical)
                    txt_SiglaInstallazione.Text = "<Indicare il nome della nuova sigla>"
                    txt_SiglaInstallazione.Refresh()
                    e.Cancel = True
                    Exit Sub
                End If

            End While

            ' Reached only when every check above has passed.
            e.Cancel = False

        Catch ex As Exception

            AbEnd(GlobalVars.gv_GlobalData, eAbendStatus.ProgramError, Nothing, GetTraceInfos(ex), ex.Message, Nothing)

        End Try
    End Sub

    ''' <summary>
    ''' Follows the same pattern as the name check, but a failure clears the box, or strips the
    ''' forbidden word, instead of writing a prompt. For example, "C:\a" has length 4 and is
    ''' rejected as too short.
    ''' </summary>
    Private Sub txt_AppDirectory_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles txt_AppDirectory.Validating
        Try

            If bNoValidation Then Exit Sub
            ' main check
            txt_AppDirectory.Text = txt_AppDirectory.Text.Trim

            If txt_AppDirectory.Text.Length <= 4 Then
                MsgBox("Nome della directory non valido, troppo corto", MsgBoxStyle.Critical)
                txt_AppDirectory.Text = String.Empty
                txt_AppDirectory.Refresh()
                e.Cancel = True
                Exit Sub
            End If


            ' Spaces and underscores are rejected along with invalid path characters, so any
            ' folder whose path contains a space fails here.
            If txt_AppDirectory.Text.IndexOfAny(System.IO.Path.GetInvalidPathChars) >= 0 Or txt_AppDirectory.Text.IndexOfAny(" @_".ToCharArray) >= 0 Then
                MsgBox("Il nome della directory contiene caratteri non validi", MsgBoxStyle.Critical)
                txt_AppDirectory.Text = String.Empty
                txt_AppDirectory.Refresh()
                e.Cancel = True
                Exit Sub
            End If

            ' The search runs on the upper-cased text, but Replace removes only the exact
            ' upper-case spelling, so "C:\GisPaghe" is reported and left as typed.
            If txt_AppDirectory.Text.ToUpper.IndexOf("GISPAGHE") >= 0 Then
                MsgBox("Il nome della directory non può contenere 'GISPAGHE'", MsgBoxStyle.Critical)
                txt_AppDirectory.Text = txt_AppDirectory.Text.Replace("GISPAGHE", String.Empty)
                txt_AppDirectory.Refresh()
                e.Cancel = True
                Exit Sub
            End If

            If txt_AppDirectory.Text.ToUpper.IndexOf("GISAGGIORNA") >= 0 Then
                MsgBox("Il nome della directory non può contenere 'GISAGGIORNA'", MsgBoxStyle.Critical)
                txt_AppDirectory.Text = txt_AppDirectory.Text.Replace("GISAGGIORNA", String.Empty)
                txt_AppDirectory.Refresh()
                e.Cancel = True
                Exit Sub
            End If

            If txt_AppDirectory.Text.ToUpper.IndexOf("GISTORICO") >= 0 Then
                MsgBox("Il nome della directory non può contenere 'GISTORICO'", MsgBoxStyle.Critical)
                txt_AppDirectory.Text = txt_AppDirectory.Text.Replace("GISTORICO", String.Empty)
                txt_AppDirectory.Refresh()
                e.Cancel = True
                Exit Sub
            End If


            e.Cancel = False

        Catch ex As Exception

            AbEnd(GlobalVars.gv_GlobalData, eAbendStatus.ProgramError, Nothing, GetTraceInfos(ex), ex.Message, Nothing)

        End Try
    End Sub

    Private Sub frm_GisAppliOptLocal_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        Try
            ' Runs on every close, whether through Avanti or back, so the timer stopped in Load is
            ' always restarted.
            GlobalVars.gv_SplashScreen.tmr_Refresh.Enabled = True

        Catch ex As Exception
            AbEnd(GlobalVars.gv_GlobalData, eAbendStatus.ProgramError, Nothing, GetTraceInfos(ex), ex.Message, Nothing)
        End Try
    End Sub
End Class

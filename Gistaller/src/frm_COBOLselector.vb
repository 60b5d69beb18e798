' Dialog that turns the checked radio button into a COBOL version enum plus a matching folder
' string, then writes that pair into three shared records of the global data and closes. If no
' option is checked, a warning is shown and the form stays open. Any exception ends the run
' through the common abnormal-end routine.
Imports System.Windows.Forms
Imports GisTypeLib.Enums
Imports GisTypeLib.Structures
Imports GistCore

Public Class frm_COBOLselector

    Public Sub New()
        MyBase.New()
        InitializeComponent()
    End Sub

    Private Sub but_OK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles but_OK.Click
        Try
            Dim _version As e__COBOL = Nothing
            ' The If blocks below run in order, so a later checked button overrides an earlier
            ' one; "000" survives only when nothing matched, and that case exits below.
            Dim _stringVersion As String = "000"

            ' impostiamo il default inline

            If rdb_7032.Checked Then
                _version = e__COBOL.MICROFOCUS_7032
                _stringVersion = "700"
            End If
            If rdb_8032.Checked Then
                _version = e__COBOL.MICROFOCUS_8032
                _stringVersion = "800"
            End If
            If rdb_9032.Checked Then
                _version = e__COBOL.MICROFOCUS_9032
                _stringVersion = "900"
            End If
            If rdb_9232.Checked Then
                _version = e__COBOL.MICROFOCUS_9232
                _stringVersion = "920"
            End If
            If rdb_1032.Checked Then
                _version = e__COBOL.MICROFOCUS_10032
                _stringVersion = "1000"
            End If
            ' Nothing compares as the enum's default value here, which is how the no-selection
            ' case is caught.
            If _version = Nothing Then
                MsgBox("Selezionare la piattaforma COBOL", MsgBoxStyle.Exclamation)
                Exit Sub
            End If

            ' All three records receive the identical pair, so ActiveGIS, GistallerCOBOL and
            ' UpdatingCOBOL agree once the dialog closes.
            With Gistaller.GlobalVars.gv_GlobalData.ActiveGIS
                .COBOL.Version = _version
                .COBOL.VersionFolder = _stringVersion
            End With

            With Gistaller.GlobalVars.gv_GlobalData.GistallerCOBOL
                .Version = _version
                .VersionFolder = _stringVersion
            End With

            With Gistaller.GlobalVars.gv_GlobalData.UpdatingCOBOL
                .Version = _version
                .VersionFolder = _stringVersion
            End With

            Me.Close()
        Catch ex As Exception
            GistCore.Terminate.AbEnd(Gistaller.GlobalVars.gv_GlobalData, E_GIS_ERROR.UnNamedException, Nothing, Terminate.GetTraceInfos(ex), ex.Message, Nothing)
        End Try
    End Sub

End Class

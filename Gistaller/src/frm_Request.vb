' Modal challenge dialog: on load it shows a random number in the text box, and it refuses to
' close until the user enters the number GetKey derives from that challenge. GetKey combines the
' current challenge q with two factors from funargX and funargY. Each factor comes from a fixed
' string-comparison loop plus a public bias. A wrong entry counts a failure and shows a new
' challenge, and reaching k_MaxRetry failures calls Terminate.AbEnd.
Imports GistCore
Imports GisTypeLib.Enums

Public Class frm_Request

    Public Sub New()
        MyBase.New()

        'Chiamata richiesta da Progettazione Windows Form.
        InitializeComponent()

        'Aggiungere le eventuali istruzioni di inizializzazione dopo la chiamata a InitializeComponent()

    End Sub

    ' questi potranno essere resi variabili
    ' in modo da poter aggiornare in caso di necessità gli schemi
    ' di calcolo
    Public xBias As Integer = 43
    ''' <summary>
    ''' Both biases are public, so a caller can shift the two factors, and with them the expected
    ''' answer, before the user validates.
    ''' </summary>
    Public yBias As Integer = 95

    Private Const k_MinRnd As Integer = 100000
    Private Const k_MaxRnd As Integer = 11483860
    Private Const k_MaxRetry As Integer = 3


    ''' <summary>
    ''' The seed mixes the day of year, scaled by k_MinRnd, with the time parts when the form is
    ''' created, so the challenge sequence changes with that moment.
    ''' </summary>
    Private ReadOnly s As Integer = (DateTime.Now.DayOfYear + 1) * k_MinRnd + _
        DateTime.Now.TimeOfDay.Milliseconds + 15 + _
        DateTime.Now.TimeOfDay.Seconds + 1 + _
        DateTime.Now.TimeOfDay.Minutes + 1 + _
        DateTime.Now.TimeOfDay.Hours + 1
    Private r As New Random(s)
    ''' <summary>
    ''' Holds the challenge currently shown; it stays -1 until Load runs.
    ''' </summary>
    Private q As Integer = -1

    Private CanExit As Boolean = False
    ''' <summary>
    ''' Counts wrong answers for this form instance only.
    ''' </summary>
    Private c As Integer = 0

    Private Sub frm_Request_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            ' Random.Next(max) returns 0 to max-1, so the challenge lies between 100000 and
            ' 11583859.
            q = k_MinRnd + r.Next(k_MaxRnd)
            txt_Cod.Text = q.ToString

        Catch ex As Exception
            Terminate.AbEnd(Nothing, E_GIS_ERROR.UnNamedException, Nothing, Terminate.GetTraceInfos(ex), ex.Message, Nothing)
        End Try
    End Sub

    Private Sub but_Validate_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles but_Valdate.Click
        Try
            ' se c'è il flag di abilitazione lo sblocco
            Dim _input As String = System.Text.RegularExpressions.Regex.Replace("0" & txt_Cod.Text.Trim, "[^0-9]", String.Empty)
            If CInt(_input) = GetKey() Then
                CanExit = True
                Close()
            Else
                c += 1
                ' Reaching k_MaxRetry (3) failures ends the run with a fixed message and no trace.
                If c >= k_MaxRetry Then
                    Terminate.AbEnd(Nothing, E_GIS_ERROR.UnNamedException, Nothing, Nothing, "Troppi tentativi.", Nothing)
                End If

                ' The old challenge is replaced, so an answer to the previous number no longer
                ' matches.
                q = k_MinRnd + r.Next(k_MaxRnd)
                txt_Cod.Text = q.ToString

                Refresh()
                Exit Sub
            End If

        Catch ex As Exception
            Terminate.AbEnd(Nothing, E_GIS_ERROR.UnNamedException, Nothing, Terminate.GetTraceInfos(ex), ex.Message, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Closing is cancelled unless a correct validation set CanExit, so the window's close button
    ''' cannot dismiss the dialog.
    ''' </summary>
    Private Sub frm_Request_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles Me.Closing
        Try
            If CanExit Then
                e.Cancel = False
            Else
                e.Cancel = True
            End If

        Catch ex As Exception
            Terminate.AbEnd(Nothing, E_GIS_ERROR.UnNamedException, Nothing, Terminate.GetTraceInfos(ex), ex.Message, Nothing)
        End Try
    End Sub

    Private Function GetKey() As Integer
        Dim _risultato As Integer
        Try
            Dim zx As Integer    'funargX
            Dim zy As Integer    ' funargY

            zx = funargX()

            ' The step below computes sqrt(zy*((q+1)*zx+1)), adds pi, raises the result to 1.9 and
            ' rounds it. Mod 1000000 then keeps the last six digits. Both factors are recomputed
            ' on each validation, which costs two loops of 2097152 passes.
            zy = funargY()

            ' ricavo un valore compreso tra [0..999999]
            _risultato = CInt((Math.Sqrt((q * zx + zx) * zy + zy) + Math.PI) ^ 1.9) Mod 1000000

        Catch ex As Exception
            Terminate.AbEnd(Nothing, E_GIS_ERROR.UnNamedException, Nothing, Terminate.GetTraceInfos(ex), ex.Message, Nothing)
        End Try
        Return _risultato
    End Function

    Private Function funargX() As Integer
        Dim _risultato As Integer
        Dim p As Integer
        Dim acc As Integer = 0
        Try
            Dim s As String = "StringaPerNonRendereEvidentissimoIlCalcoloDiX"
            Dim t As String = "EvidentissimoIlCalcoloDiXStringaPerNonRendere"
            Dim l As Integer = s.Length
            Dim i As Integer = 0

            ' Each pass compares the suffixes of s and t that start at i Mod l and moves acc by -1
            ' or +1. The strings are constants, so acc is the same on every call.
            For i = 1 To 2097152 ' 1024 * 2048 e passa...
                p = i Mod l
                ' String >= follows the project's Option Compare setting, so switching it can
                ' change acc.
                If s.Substring(p) >= t.Substring(p) Then
                    acc = acc - 1
                Else
                    acc = acc + 1
                End If
            Next

            ' acc is divided by 7312, shifted by 44 and divided by 10, with CInt rounding at each
            ' step, before xBias is added.
            p = CInt((CInt(acc / 7312) - 44) / 10) + xBias
            _risultato = p
        Catch ex As Exception
            Terminate.AbEnd(Nothing, E_GIS_ERROR.UnNamedException, Nothing, Terminate.GetTraceInfos(ex), ex.Message, Nothing)
        End Try
        Return _risultato
    End Function

    Private Function funargY() As Integer
        Dim _risultato As Integer
        Dim p As Integer
        Dim acc As Integer = 0
        Try
            Dim s As String = "AltraStringaPerNonRendereOvvioIlCalcoloDiYAltraStringaPerNonRendereOvvioIlCalcoloDiY"
            Dim t As String = "OvvioIlCalcoloDiYAltraStringaPerNonRendereOvvioIlCalcoloDiYAltraStringaPerNonRendere"

            Dim l As Integer = s.Length
            Dim i As Integer = 0

            ' Uses the same scheme as funargX with a longer string pair, so its acc differs; yBias
            ' takes the place of xBias.
            For i = 1 To 2097152 ' 1024 * 2048 e passa...
                p = i Mod l
                If s.Substring(p) >= t.Substring(p) Then
                    acc = acc - 1
                Else
                    acc = acc + 1
                End If
            Next
            p = CInt((CInt(acc / 7312) - 44) / 10) + yBias
            _risultato = p
        Catch ex As Exception
            Terminate.AbEnd(Nothing, E_GIS_ERROR.UnNamedException, Nothing, Terminate.GetTraceInfos(ex), ex.Message, Nothing)
        End Try
        Return _risultato
    End Function

End Class

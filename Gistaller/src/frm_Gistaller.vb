Imports System

Imports GisTypeLib
Imports GisTypeLib.Enums
Imports GisTypeLib.Structures

Imports GistCore
Imports GistApplicativo

Partial Public Class frm_Gistaller
    Inherits System.Windows.Forms.Form

    ' /*------------------------------------------------------------------------------------*/
    ' /* Variabili locali del programma, relative a questa form, eventuali variabili        */
    ' /* di istanza del programma in uso vanno messi nella classe Globalvars                */
    ' /*------------------------------------------------------------------------------------*/

#Region "SWOSS GistallerGUI xeq"


    ''' <summary>
    ''' Hidden host form: the whole run happens inside Load. It shows no window of its own and
    ''' hands the user interface to the splash, starting and selector forms.
    ''' </summary>
    Private Sub frm_Gistaller_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        Try
            ' Visual styles are turned on before any other form is shown, so the splash,
            ' starting and selector forms all draw with them.
            Application.EnableVisualStyles()
            Application.DoEvents()
            ' The designer starts the form minimized and out of the taskbar. Hiding it keeps
            ' it out of view for the whole run.
            Me.Hide()
            If Terminate.DebugLevel = e__DebugLevel.DebugBreakPoints Then MsgBox("[DebugPause], frm_Gistaller_Load", MsgBoxStyle.Exclamation)

            ' PreSettings returns True on its success path. It gives back False only after its
            ' Catch has called AbEnd and AbEnd has returned. Exit code 2 matches the storage
            ' and log failures inside PreSettings.
            If PreSettings() = False Then Environment.Exit(2)

            ' /* ================================================================================================================================================ */
            ' /* ================================================================================================================================================ */
            ' /* ---------------- [26.01a] -- Caricamento multiplo oltre la modalità Selector ----------------------------------------------------------------- */

            ' /*-------------------------------------------------------------------------------------*/
            ' /* Ciclo di Gistaller , l'uso di quest'cile dovrebbe evitare errori di OverFlow        */
            ' /* anche su i processi Wizard lunghi, eliminando il ricorso all'avvio concatenato      */
            ' /* Cioè il processo avvia una nuova form richiamando una sub di Gistaller, tramite     */
            ' /* un'evento. che a sua volta può richiamare una nuova form. Nei processi automatici   */
            ' /* questo dovrebbe eliminare i processi in background, visto che l'avvio del processo  */
            ' /* dipende dallalla risoluzione dell'evento che lo ha richiamato.                      */
            ' /* Con questo ciclo dovrebbero essere eliminate le procedure andate in background.    */
            ' /* In pratica non produce più overflows                                                */
            ' /*-------------------------------------------------------------------------------------*/

            Application.DoEvents()

            ' The mode is logged on entry and on every pass, so the log shows each mode change
            ' between passes.
            Logging.Writelog("(frm_Gistaller_Load).Entering cycle, wizmode is: " & gv_GlobalData.Modes.UIWizardMode.ToString)
            ' Each pass reads UIWizardMode again, so a starter can change the mode for the
            ' next pass. The loop replaces chained starts between forms: a starter returns
            ' True to ask for another dispatch and False to stop.
            Do

                Application.DoEvents()
                Logging.Writelog("(frm_Gistaller_Load).gistaller cycle, wizmode is: " & gv_GlobalData.Modes.UIWizardMode.ToString)

                ' /*----------------------------------------------------------*/
                ' /* Eliminazione dei prodotti caricati in fase di evidenza   */
                ' /* Per consentire il recupero dell'elenco dei file da        */
                ' /* gestire in modalità Gistaller                            */
                ' /*----------------------------------------------------------*/

                gv_frmSelector.lvw_Products.Items.Clear()

                ' /* ================================================================================================================================================ */
                ' /* ================================================================================================================================================ */
                ' /* ---------------- [26.01] -- Selezione del tipo di Gistaller da lanciare --------------------------------------------------------------------- */

                Select Case gv_GlobalData.Modes.UIWizardMode
                    ' A False result from any starter leaves the loop and always ends in the
                    ' abnormal-exit report below. There is no other way out of the loop except
                    ' an exception.
                    Case e__UIWizardMode.NoWizard
                        If GoGist.Starting_NoWiz = True Then
                            Continue Do
                        Else
                            Exit Do
                        End If

                    Case e__UIWizardMode.WizardLocalOnly
                        If GoGist.Starting_WizardLocalOnly(gv_GlobalData) = True Then
                            Continue Do
                        Else
                            Exit Do
                        End If

                    Case e__UIWizardMode.WizardServerOnly
                        If GoGist.Starting_WizardServerOnly(gv_GlobalData) = True Then
                            Continue Do
                        Else
                            Exit Do
                        End If


                        ' /*------------------------------------------------------------*/
                        ' /* Caricamento multiplo oltre la modalità Selector            */
                        ' /* Caricamento multiplo da Download o Server                  */
                        ' /*------------------------------------------------------------*/

                    Case e__UIWizardMode.WizardMultInstallerFirst
                        If GoGist.Starting_WizardMultInstallerFirst(gv_GlobalData) = True Then
                            Continue Do
                        Else
                            Exit Do
                        End If

                    Case e__UIWizardMode.WizardMultInstallerNext

                        If GoGist.Starting_WizardMultInstallerNext(gv_GlobalData) = True Then
                            Continue Do
                        Else
                            Exit Do
                        End If

                    Case Else
                        ' Unknown mode: the message box blocks until the user dismisses it,
                        ' and only then is AbEnd called with code 1.
                        MsgBox("Tipo avvio wizard non definito: " & gv_GlobalData.Modes.UIWizardMode.ToString,
                               MsgBoxStyle.Critical)
                        Terminate.AbEnd(gv_GlobalData, eAbendStatus.ProgramError, Nothing, Nothing, Nothing, Nothing) ' /* Exit Now */

                End Select

            Loop
            ' /* ================================================================================================================================================ */
            ' /* ================================================================================================================================================ */
            ' /* ---------------- [26.01c] -- Fine del ciclo ------------------------------------------------------------------------------------------------ */


            Application.DoEvents()
            ' Reached only through Exit Do, which means a starter returned False. The mode
            ' logged here is the one that was being run.
            Logging.Writelog("Error!! Exited cycle, wizmode is: " & gv_GlobalData.Modes.UIWizardMode.ToString)

            Terminate.AbEnd(gv_GlobalData, eAbendStatus.ProgramError, Nothing, Nothing, Nothing, "Chiusura anomala dell'installatore")

        Catch ex As Exception

            ' Any exception from the starters or from the loop ends with code 1, with the
            ' trace info and message passed to AbEnd.
            Terminate.AbEnd(gv_GlobalData, eAbendStatus.ProgramError, Nothing, Terminate.GetTraceInfos(ex), ex.Message, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Order matters here. Defaults come first, then the storage read, then ReAssignGlobalVars.
    ''' The log path depends on GISTEMP from the storage data, and nothing can be logged before
    ''' StartLog succeeds.
    ''' </summary>
    Private Function PreSettings() As Boolean

        Try

            ' /*------------------------------------------------------------*/
            ' /* Operazioni preliminari                                    */
            ' /*------------------------------------------------------------*/

            ' /* Determina il titolo di Gistaller in base al titolo dell'installatore   */
            ' /* Per poter memorizzare su gistaller.log informazioni per verificare    */
            ' /* Quale aggiornamento è stato fatto. Attributo presente solo           */
            ' /* in questo progetto                                                   */

            GistCoreGlobal.GistallerTitle = Application.ProductName
            ' Title and version come from the assembly attributes. They are stored so the
            ' installation log can show which installer produced the run.
            GistCoreGlobal.GistallerVersion = Application.ProductVersion

            ' /* ------------------------------------------------------------------------------------------------------------------ */
            ' /* Variabili relative alle form Termine e Avvio, e form comuni di tutti i moduli                                        */
            ' /* Skinner, Splasscreen, e le form relative al progress singolo e multiplo                                           */
            ' /* Qui vengono associate alle variabili pub_SplashScreen, pub_frmStarting e tutte quelle delle form progress          */
            ' /* Il Programma che richiama gistaller, dovrà provvedere a popolare le variabili globali di istanza associate          */
            ' /* Seguendo la procedura su sno illustrata.                                                                           */

            ' /* Sistema il file di configurazione di gistaller con le variabili che contengono i dati relativi alle form principali */
            ' /* Queste variabili sono utlizzate nella parte standard del modulo, non nella parte integrata con l'installatore    */
            ' /* ---------------------------------------------------------------------------------------------------------------    */

            gv_GlobalData.AssignDefaultGlobalValues()

            ' /* ================================================================================================================================================ */
            ' /* ================================================================================================================================================ */
            ' /* ---------------- [00.01] -- Determinazione delle variabili relative alla Storage GISTALLERSYS ------------------------------------------------- */

            ' /* Lettura della Sys istorage, relativa allo storage per l'aggiornamento che è gistallersys                 */
            ' /* Nella lettura della sys vengono inizializzate: .GISTAPPLICATIVO (apppath), .GISTALLERSYS (filesys),      */
            ' /* get_GSYS.GetGistallerSysData.Gistemp e get_GSYS.GetGistallerSysData.GistTarget                           */
            ' /*-----------------------------------------------------------------------------------------------------------*/
            If Storage.Get_GISTALLERSYS(gv_GlobalData) = False Then
                ' The storage read failed before the log exists, so no log entry is possible.
                ' The windows are closed first, and then Environment.Exit ends the process at
                ' once with code 2.
                gv_SplashScreen.Close()
                gv_frmStarting.Close()
                Environment.Exit(2)
            End If
            ' /* ================================================================================================================================================ */


            ' /* ================================================================================================================================================ */
            ' /* ================================================================================================================================================ */
            ' /* ---------------- [00.05] -- Avvio delle form standard Splash, Welcome, e PreLoading -------------------------------------------------------- */

            If Terminate.DebugLevel = e__DebugLevel.DebugBreakPoints Then MsgBox("[DebugPause], PreSettings::after Storage.Get_GISTALLERSYS", MsgBoxStyle.Exclamation)

            With gv_SplashScreen
                .Show()
                .Activate()
                .Refresh()
            End With

            With gv_frmStarting
                .lbl_Infos.Text = "Avvio installazione ..."
                .Show()
                .Activate()
                .Refresh()
            End With
            ' /* ================================================================================================================================================ */

            ' /* ================================================================================================================================================ */
            ' /* ================================================================================================================================================ */
            ' /* ---------------- [03] -- Assegnazione delle variabili della classe Global ------------------------------------------------------------------ */

            ' /* --------------------------------------------------------------------- */
            ' /* Assegnazione delle variabili di default della gistclass globale      */
            ' /* --------------------------------------------------------------------- */
            gv_GlobalData.ReAssignGlobalVars()
            ' GISTEMP is only set by the storage read and ReAssignGlobalVars above. This path
            ' must be assigned before StartLog, which opens the log in the
            ' Gistaller.logs\logclient folder under GISTEMP.
            Logging.GistallerLogFilePath = gv_GlobalData.gv_GSYS.GetGistallerSysData.GISTEMP & Konstants.k__dsp &
                                            "Gistaller.logs\logclient\Gistaller.log"

            ' /*------------------------------------------------------------*/
            ' /* Lancio registrazione log                                   */
            ' /*------------------------------------------------------------*/

            If Logging.StartLog("default") = False Then
                ' Same exit as a storage failure: close both windows and end with code 2,
                ' because there is still no log to write the failure to.
                gv_SplashScreen.Close()
                gv_frmStarting.Close()
                Environment.Exit(2)
            End If

            ' These are the first log entries, written only after StartLog has succeeded.
            Logging.Writelog("PreSettings")
            Logging.Writelog("frm_Gistaller_PreLoad")

            ' /* ------------------------------------------------------------ */
            ' /* Inizializza le variabili necessarie al programma             */
            ' /* ------------------------------------------------------------ */

            If Initialize.InitGistaller() = False Then
                ' From this point the log is running, so failures go through AbEnd with code 1
                ' instead of Environment.Exit.
                Terminate.AbEnd(gv_GlobalData, eAbendStatus.ProgramError, Nothing, Nothing, Nothing, Nothing)
            End If

            ' /*------------------------------------------------------------*/
            ' /* Termine delle procedure di caricamento iniziale gistaller */
            ' /*------------------------------------------------------------*/

            gv_frmStarting.Close()
            ' Only the starting window closes here. The splash stays up, brought to the front
            ' and repainted.
            With gv_SplashScreen
                .Activate()
                .Refresh()
            End With

            ' With the VuErrException debug level, every run is forced through the
            ' abnormal-exit path with code 255 and the message "Programmed Exception".
            If Terminate.DebugLevel = e__DebugLevel.VuErrException Then Terminate.AbEnd(gv_GlobalData, 255, Nothing, Nothing, "Programmed Exception", Nothing)


            ' The selector is shown only when GistSettingsIsOn is False. The loop in Load
            ' still clears its product list on every pass, whether or not it was shown.
            If gv_GlobalData.GistSettingsIsOn = False Then

                ' /*------------------------------------------------------------*/
                ' /* Address della form principale                              */
                ' /*------------------------------------------------------------*/
                Logging.Writelog("Show frm_selector")

                With gv_frmSelector
                    .Show()
                    .Activate()
                    .Refresh()
                End With


            End If
            Return True

        Catch ex As Exception
            ' If AbEnd returns, execution reaches the end of the function and it returns the
            ' default False. Load then exits with code 2.
            Terminate.AbEnd(gv_GlobalData, eAbendStatus.ProgramError, Nothing, Terminate.GetTraceInfos(ex), ex.Message, Nothing)
        End Try


    End Function

#End Region

    ' /*====================================================================================================================================*/
    ' /*====================================================================================================================================*/
    ' /* Procedure ; end of GISTALLER                                                                                                  ;   */


End Class


' /*====================================================================================================================================*/
' /*====================================================================================================================================*/

' Runs the installer's start-up sequence. InitGistaller first stops if related programs are still
' running and writes a lock file. It then reads the command line, the boot ini file and gist.ini
' into the shared gv_GlobalData, and goes on to prepare COBOL settings, server temporary
' directories, product lists and the wizard selector. Each step either returns True or leads to
' Terminate.AbEnd, and most results go into gv_GlobalData rather than being returned, so later
' steps read what earlier ones stored. Order matters: ParseStarter sets StartingMode,
' Get_GistIniParms sets GistallerType, and ResetCOBOLDefs branches on that type.
' InitGistallerPostSelect is the separate later step that pushes the user's selection into the
' settings through Storage.Set_Pre.
Imports System.Threading
Imports System.Reflection

Imports System.IO
Imports GisTypeLib.Structures
Imports GisTypeLib.Enums
Imports GistCore

Module Initialize


    ''' <summary>
    ''' Each step below signals failure by returning False, and every False becomes an AbEnd with
    ''' its own message, so the only explicit return is True. An exception anywhere in the body goes
    ''' to the Catch, which abends with the stack trace instead.
    ''' </summary>
    Public Function InitGistaller() As Boolean
        Try

            ' Processes pending window messages before the checks below, several of which open
            ' message boxes.
            Application.DoEvents()

            '_______________________________________________________________________________________
            '
            ' PUSH LOG
            '_______________________________________________________________________________________
            Logging.PushLog()
            ' Every method in this module wraps its body in PushLog and PopLog, logs its own name
            ' first and True or False last, so the log reads as nested blocks.
            Logging.Writelog("InitGistaller")
            '_______________________________________________________________________________________
            '
            ' SHOW ASSEMBLY NELLA ROUTINE DI ENTRY POINT
            '_______________________________________________________________________________________
            If Not ShowAssembly() Then
                ' ShowAssembly returns False only from its Catch, after its own AbEnd call.
                Terminate.AbEnd(gv_GlobalData, eAbendStatus.ProgramError, Nothing, Nothing, Nothing, "Impossibile accedere all'elenco degli assembly attivi")
            End If
            '_______________________________________________________________________________________
            '
            ' ENSURE GISTALLER RUNNING SINGLE INSTANCE
            '_______________________________________________________________________________________
            If IstanzeMenuGIStaller() Then
                ' IstanzeMenuGIStaller reports a conflict only when more than one process is
                ' counted under the installer's name; the checks below react to any count above
                ' zero.
                Terminate.AbEnd(gv_GlobalData, eAbendStatus.ProgramError, Nothing, Nothing, Nothing, "E' in esecuzione un'altra installazione di GIS")
            End If

            ' IstanzeMenuGIS handles a running menu itself with a Yes/No retry prompt, and
            ' answering No abends from inside it.
            If IstanzeMenuGIS() Then
                Terminate.AbEnd(gv_GlobalData, eAbendStatus.ProgramError, Nothing, Nothing, Nothing, "E' in esecuzione il menu di GIS")
            End If

            ' With a non-empty message, IstanzeXretry keeps asking the user to close the named
            ' program and retry while any instance is counted; answering No abends inside the call
            ' with that message.
            If IstanzeXretry("acuthin", "E' in esecuzione AcuThin.") Then
                Terminate.AbEnd(gv_GlobalData, eAbendStatus.ProgramError, Nothing, Nothing, Nothing, "E' in esecuzione un'instanza di Acuthin")
            End If
            If IstanzeXretry("wrun32", "E' in esecuzione il runtime AcuCobol.") Then
                Terminate.AbEnd(gv_GlobalData, eAbendStatus.ProgramError, Nothing, Nothing, Nothing, "E' in esecuzione un'instanza del runtime AcuCobol")
            End If
            If IstanzeXretry("sview", "E' in esecuzione il visualizzatore delle stampe.") Then
                Terminate.AbEnd(gv_GlobalData, eAbendStatus.ProgramError, Nothing, Nothing, Nothing, "E' in esecuzione un'instanza di SwiftView")
            End If

            ' Same process name as the IstanzeMenuGIS check above, here through the generic retry
            ' routine.
            If IstanzeXretry("GiDeskMenu", "E' in esecuzione il Menu di GIS.") Then
                Terminate.AbEnd(gv_GlobalData, eAbendStatus.ProgramError, Nothing, Nothing, Nothing, "E' in esecuzione il Menu di GIS")
            End If

            '______________________________________________________________________________________
            '
            ' GISTALLER LOCKER
            '_______________________________________________________________________________________
            If Not Set_GistallerLock() Then
                ' Set_GistallerLock runs only after every instance check above has been passed, so
                ' the lock is written once the retry prompts are over.
                Terminate.AbEnd(gv_GlobalData, eAbendStatus.ProgramError, Nothing, Nothing, Nothing, "Impossibile cancellare i files temporanei")
            End If

            ' An empty message selects the kill path of IstanzeXretry: any process whose name
            ' contains this text is killed without asking. The result is ignored because that path
            ' leaves the loop and returns False.
            IstanzeXretry("GisAssist", String.Empty)

            '______________________________________________________________________________________
            '
            ' defaults UIgistoptions
            ' sono poi modificabili nel wizard
            ' sono delle opzioni di interfaccia e non devono confluire nel file xml GistSettings.xml
            '_______________________________________________________________________________________

            With gv_GlobalData.UIforms.UIoptions
                .EnableWizard = True
                .ForceShowNew = False
                .EnableSigSelection = False
                ' A SortedList with initial capacity 256 that grows if more entries are added; it
                ' is replaced on every start, so no selection from an earlier run carries over.
                .SelectedSigs = New SortedList(256) ' per consentire aggiunta/rimozione di siglazioni al volo
            End With
            '
            gv_GlobalData.Modes.MustRebootAtEnd = False
            ' Chooses how user settings are held from the terminal-services mode already in
            ' ActiveGIS: Disabled gives FixedOnExe, and any other value gives UserDefined.
            If gv_GlobalData.ActiveGIS.TerminalServiceType = e__TerminalServices.Disabled Then
                gv_GlobalData.UIforms.UIoptions.UserSettings = e__UserSettings.FixedOnExe '20/11/2018   LINEAGIST-001-140
            Else
                gv_GlobalData.UIforms.UIoptions.UserSettings = e__UserSettings.UserDefined ' 20/11/2018   LINEAGIST-001-140
            End If
            '
            '_______________________________________________________________________________________
            '
            ' ANALISI COMMAND LINE PARAMETERS
            '_______________________________________________________________________________________
            If Not Get_CommandParms() Then
                ' Must run before the ini readers. It exits the process when there are no
                ' arguments, and it sets StartingMode through ParseStarter and GiSrunningDir from
                ' the current directory.
                Terminate.AbEnd(gv_GlobalData, eAbendStatus.ProgramError, Nothing, Nothing, Nothing, "Errore in elaborazione parametri di avvio")
            End If
            '_______________________________________________________________________________________
            '
            ' ANALISI GISBOOT.INI
            '_______________________________________________________________________________________
            If Not Get_BootParms() Then
                ' Get_BootParms also returns True when the boot ini file is absent, and then keeps
                ' the defaults it set.
                Terminate.AbEnd(gv_GlobalData, eAbendStatus.ProgramError, Nothing, Nothing, Nothing, "Errore in elaborazione di 'gisboot.ini'")
            End If
            '_______________________________________________________________________________________
            '
            ' ANALISI GIST.INI
            '_______________________________________________________________________________________
            If Not Get_GistIniParms() Then
                ' Sets Modes.GistallerType, which ResetCOBOLDefs below branches on, so these two
                ' calls must stay in this order.
                Terminate.AbEnd(gv_GlobalData, eAbendStatus.ProgramError, Nothing, Nothing, Nothing, "Errore in elaborazione di 'gist.ini'")
            End If
            '_______________________________________________________________________________________
            '
            ' RESETTA VAR PER TIPO INSTALLAZIONE
            ' può richiedere la definizione del tipo COBOL in uso,
            ' da prelevare sul computer mirror (base)
            '_______________________________________________________________________________________
            If Not ResetCOBOLDefs() Then
                ' For the four ini-derived types this writes the active COBOL definition, and with
                ' the Dialog selection mode it opens the COBOL selector here, before any directory
                ' or product-list work.
                Terminate.AbEnd(gv_GlobalData, eAbendStatus.ProgramError, Nothing, Nothing, Nothing, "Errore in reimpostazione tipo COBOL")
            End If
            '_______________________________________________________________________________________
            '
            ' Gistaller, crea le directory sul server
            ' superfluo in fase di db, 
            ' \gisprogettinfo\$colserver%\tmp USARE GlobalVars.TmpInfoserverDir
            ' \gisprogettinfo\$colserver%\tmp\infoServer%
            ' \gisprogettinfo\$colserver%\tmp\logServer%
            ' necessaria in fase di cambio versione
            '_______________________________________________________________________________________
            If Not MakeDirs() Then
                ' MakeDirs deletes and recreates the two temporary server directories, so anything
                ' a previous run left in them is gone after this call.
                Terminate.AbEnd(gv_GlobalData, eAbendStatus.ProgramError, Nothing, Nothing, Nothing, "Errore in creazione directory")
            End If

            '
            '_______________________________________________________________________________________
            '
            ' GetInstallationInfo - aggiungi a tocco INSTALLERS
            ' installations() mancano
            '_______________________________________________________________________________________
            If Not InstalledInfos.GetInstallationInfo(gv_GlobalData) Then
                ' Runs after the temporary directories exist and before the product and settings
                ' files are read.
                Terminate.AbEnd(gv_GlobalData, eAbendStatus.ProgramError, Nothing, Nothing, Nothing, "Errore in elaborazioni informazioni di installazione")
            End If

            ' copia centrale
            If Not Storage.Get_EleProdIni(gv_GlobalData, False) Then
                Terminate.AbEnd(gv_GlobalData, eAbendStatus.ProgramError, Nothing, Nothing, Nothing, "Errore in elaborazione di 'elencoprodotti.ini'")
            End If
            ' Every accepted argument must be a /STARTER option, so the StartingMode logged here
            ' is the one ParseStarter stored.
            Logging.Writelog("gv_GlobalData.Modes.StartingMode: " & gv_GlobalData.Modes.StartingMode.ToString)
            '
            ' ROUTINE CENTRALIZZATA STORAGE
            '
            If Not Storage.Get_GistSettings(gv_GlobalData) Then
                Terminate.AbEnd(gv_GlobalData, eAbendStatus.ProgramError, Nothing, Nothing, Nothing, "Errore in elaborazione di 'GistSettings.ini'")
            End If

            ' se in gist tools, va eseguita in modo particolare gistlproappli.ini
            If File.Exists(gv_GlobalData.Paths.Gistaller_P.GistAppliProLstPath) Then
                ' When the appli product list file exists, it is read instead of the base list,
                ' never both; only the file's presence decides which one.
                If Not Storage.Get_ProductPacks(True, gv_GlobalData.Paths.Gistaller_P.GistAppliProLstPath, gv_GlobalData) Then
                    ' The abend message names whichever list path was tried.
                    Terminate.AbEnd(gv_GlobalData, eAbendStatus.ProgramError, Nothing, Nothing, Nothing, "Errore in elaborazione di: " & gv_GlobalData.Paths.Gistaller_P.GistAppliProLstPath)
                End If
                'in installaz. pull di aggiornamento moduli, va eseguita in modo standard
            Else
                If Not Storage.Get_ProductPacks(True, gv_GlobalData.Paths.Gistaller_P.GistBaseProLstPath, gv_GlobalData) Then
                    Terminate.AbEnd(gv_GlobalData, eAbendStatus.ProgramError, Nothing, Nothing, Nothing, "Errore in elaborazione di: " & gv_GlobalData.Paths.Gistaller_P.GistBaseProLstPath)
                End If
            End If

            '
            ' DEFAULTS PER PREPARAZIONI WIZARD
            '
            gv_GlobalData.UIforms.GistPhase = e__GisPhaser.Pre
            '
            '
            gv_GlobalData.Ini.GISacuini.AcuHost = gv_GlobalData.gv_GSYS.GetGistallerSysData.AcuHostIPName
            ' Host and port are filled from the system data before TryBestUIWizard runs, and the
            ' log lines below record them as they stand at that moment.
            gv_GlobalData.Ini.GISacuini.PortaAthin = gv_GlobalData.gv_GSYS.GetGistallerSysData.AthinDefaultPort

            Logging.Writelog("Some defaults before FormHelper.TryBestUIWizard()")
            Logging.Writelog("gv_GlobalData.UIforms.GistPhase.......: " & gv_GlobalData.UIforms.GistPhase.ToString)
            Logging.Writelog("gv_GlobalData.Ini.GISacuini.AcuHost...: " & gv_GlobalData.Ini.GISacuini.AcuHost)
            Logging.Writelog("gv_GlobalData.Ini.GISacuini.PortaAthin: " & gv_GlobalData.Ini.GISacuini.PortaAthin.ToString)
            '_______________________________________________________________________________________
            '
            ' Nel main di Select gestito l'unwindig della logica condizionale a struttura mista 
            '_______________________________________________________________________________________
            If Not FormHelper.TryBestUIWizard(False) Then
                Terminate.AbEnd(gv_GlobalData, eAbendStatus.ProgramError, Nothing, Nothing, Nothing, "Errore in determinazione tipo wizard")
            End If
            ' InitSelector runs only after the wizard type has been determined without error.
            If Not FormHelper.InitSelector() Then
                Terminate.AbEnd(gv_GlobalData, eAbendStatus.ProgramError, Nothing, Nothing, Nothing, "Errore in inizializzazione from di selezione")
            End If
            Logging.Writelog(Boolean.TrueString)
            '_______________________________________________________________________________________
            '
            ' POPLOG
            '_______________________________________________________________________________________
            Logging.PopLog()
            '_______________________________________________________________________________________
            '
            ' RETURN
            '_______________________________________________________________________________________
            Return True
        Catch ex As Exception
            ' Abends with the stack trace and exception message; if AbEnd hands control back, the
            ' function ends without a Return and yields False.
            Terminate.AbEnd(gv_GlobalData, eAbendStatus.ProgramError, Nothing, Terminate.GetTraceInfos(ex), ex.Message, Nothing)
        End Try


    End Function
    '
    '__________________________________________________________________________________
    Public Function InitGistallerPostSelect() As Boolean

        '_______________________________________________________________________________________
        '
        ' PUSH LOG
        '_______________________________________________________________________________________
        Try
            ' Copies the selected sigla name and the server name chosen in the UI into
            ' GistSettings.MultInstaller, then lets Storage.Set_Pre act on them. Unlike
            ' InitGistaller, a Set_Pre failure goes back to the caller as False instead of
            ' abending. It reads ActiveGIS.InfoSiglaToInstall and UIforms.NomeIpServer, so it
            ' belongs after the selection step.
            Logging.PushLog()
            Logging.Writelog("InitGistallerPostSelect")
            '
            gv_GlobalData.GistSettings.MultInstaller.Sigla = gv_GlobalData.ActiveGIS.InfoSiglaToInstall.Nome
            gv_GlobalData.GistSettings.MultInstaller.NomeIpServer = gv_GlobalData.UIforms.NomeIpServer ' 15/11/2018   LINEAGIST-001-023

            '15/11/2018   LINEAGIST-001 da select
            If Not Storage.Set_Pre(gv_GlobalData) Then
                ' PopLog before every early return keeps the log nesting balanced.
                Logging.Writelog(Boolean.FalseString)
                Logging.PopLog()
                Return False
            End If

            Logging.Writelog(Boolean.TrueString)
            Logging.PopLog()
            '
            Return True
        Catch ex As Exception
            Terminate.AbEnd(gv_GlobalData, eAbendStatus.ProgramError, Nothing, Terminate.GetTraceInfos(ex), ex.Message, Nothing)
        End Try
        '
    End Function


    ''' <summary>
    ''' Validates the command line and records its effects in gv_GlobalData. No arguments shows the
    ''' title and version and ends the process with code 0, more than five abends, and each argument
    ''' must be a /STARTER option handled by ParseStarter. Element 0 of GetCommandLineArgs is the
    ''' program itself, so GetUpperBound(0) equals the number of real arguments; 'Gistaller.exe
    ''' /STARTER:SETUP,P1,S1' gives 1.
    ''' </summary>
    Private Function Get_CommandParms() As Boolean
        ' Never reassigned, so the comparison in the loop below is True exactly when an argument
        ' starts with '/STARTER:'.
        Dim isStarter As Boolean = True
        '
        Try
            '_______________________________________________________________________________________
            '
            ' PUSH LOG
            '_______________________________________________________________________________________
            Logging.PushLog()
            Logging.Writelog("Get_CommandParms")
            '
            '__________________________________________________________________________________
            ' OPZIONI TESTATE (tutto su gv_..Modes)
            ' No parameters - module to management
            '__________________________________________________________________________________
            Dim ii As Int32
            Dim cmdSeq As String = String.Empty
            Dim strbuff As String = String.Empty
            Dim myFullPath As String = String.Empty
            '________________________________________________________________________________
            '
            ' checks su numero argomenti
            '________________________________________________________________________________
            ii = Environment.GetCommandLineArgs.GetUpperBound(0)
            ' Environment.Exit ends the process here, so nothing after it runs on this path, not
            ' even PopLog.
            If Environment.GetCommandLineArgs.GetUpperBound(0) = 0 Then
                ' aggiorna il numero dell'ultimo valore
                MsgBox("(C) 2005 - 2017 Example Soft srl" & vbCrLf & GistCoreGlobal.GistallerTitle & vbCrLf & GistCoreGlobal.GistallerVersion)
                ' 
                System.Environment.Exit(0)
            End If

            ' Any count above five shows two critical message boxes, the second listing every
            ' argument, and then abends.
            If Environment.GetCommandLineArgs.GetUpperBound(0) > 5 Then
                MsgBox("Numero di argomenti errato ", MsgBoxStyle.Critical + MsgBoxStyle.SystemModal, GistCoreGlobal.GistallerTitle)
                cmdSeq = String.Empty
                ' Joins arguments 1 onward as ' - a - b - ...' for the message; ii is reused by
                ' the loop below.
                For ii = 1 To Environment.GetCommandLineArgs.GetUpperBound(0)
                    cmdSeq = cmdSeq + " - " + Environment.GetCommandLineArgs(ii)
                Next
                MsgBox("Parametri: " & cmdSeq, MsgBoxStyle.Critical + MsgBoxStyle.SystemModal, GistCoreGlobal.GistallerTitle)
                Terminate.AbEnd(gv_GlobalData, eAbendStatus.ProgramError, Nothing, Nothing, Nothing, Nothing)

            End If
            '________________________________________________________________________________
            '
            ' check se starter in linea comando
            '________________________________________________________________________________
            For ii = 1 To Environment.GetCommandLineArgs.GetUpperBound(0)
                ' StartsWith is case-sensitive, so a lowercase '/starter:' falls to the
                ' unknown-option branch. Several /STARTER arguments are parsed in turn, and the
                ' last one leaves its StartingMode.
                If isStarter = Environment.GetCommandLineArgs(ii).StartsWith("/STARTER:") Then
                    '________________________________________________________________________________
                    '
                    ' is starter, parse its content
                    '________________________________________________________________________________
                    If Not ParseStarter(Environment.GetCommandLineArgs(ii)) Then
                        Logging.Writelog(Boolean.FalseString)
                        Logging.PopLog()
                        Return False
                    End If
                Else
                    ' No option other than /STARTER is recognized; any other argument stops the
                    ' installer.
                    MsgBox("Opzione di avvio sconosciuta: " + Environment.GetCommandLineArgs(ii), MsgBoxStyle.Critical + MsgBoxStyle.SystemModal, GistCoreGlobal.GistallerTitle)
                    Terminate.AbEnd(gv_GlobalData, eAbendStatus.ProgramError, Nothing, Nothing, Nothing, Nothing)
                End If
            Next
            '________________________________________________________________________________
            ' leggi subito "Directory corrente per esclusioni script"
            ' C:\gisvar70\gistall70\gistaller\bin
            ' C:\gisvar70\gistall70
            strbuff = Environment.CurrentDirectory
            ' Replace is case-sensitive and removes 'Gistaller\bin' wherever it occurs.
            ' 'C:\gisvar70\gistall70\Gistaller\bin' becomes 'C:\gisvar70\gistall70\', and the
            ' TrimEnd below drops the trailing separator to give 'C:\gisvar70\gistall70'. If the
            ' text is not found, the current directory is kept as it is.
            gv_GlobalData.Paths.Gistaller_P.GiSrunningDir = strbuff.Replace(Path.Combine("Gistaller", "bin"), String.Empty)
            gv_GlobalData.Paths.Gistaller_P.GiSrunningDir = gv_GlobalData.Paths.Gistaller_P.GiSrunningDir.TrimEnd(Path.DirectorySeparatorChar)
            '
            'Log
            '________________________________________________________________________________
            '
            Logging.Writelog(Boolean.TrueString)
            '_______________________________________________________________________________________
            '
            ' POPLOG
            '_______________________________________________________________________________________
            Logging.PopLog()
            '_______________________________________________________________________________________
            '
            ' RETURN
            '_______________________________________________________________________________________
            Return True

        Catch ex As Exception
            ' Shows the raw command line before abending, so the message identifies the arguments
            ' being processed when the exception occurred.
            MsgBox("Linea comando: " & Environment.CommandLine, MsgBoxStyle.Critical)
            Terminate.AbEnd(gv_GlobalData, eAbendStatus.ProgramError, Nothing, Terminate.GetTraceInfos(ex), ex.Message, Nothing)
            ' As in every Catch of this module, Return Nothing yields False for a Boolean and is
            ' reached only if AbEnd hands control back.
            Return Nothing
        End Try

    End Function
    '
    '___________________________________________________________________________________________
    '
    Private Function ParseStarter(ByVal p_cmdline As String) As Boolean
        ' Splits '/STARTER:NAME,Pn,Sn' first on ':' and then its second part on ',', so
        ' '/STARTER:SETUP,P1,S1' gives SETUP, P1, S1. Only these forms are accepted: SETUP with
        ' P1,S1 sets FromStarterS1ex, and GISETUPPRE with P1,S0 or P2,S0 sets FromStarterS0.
        ' Anything else shows the option and abends.
        Dim myDvdiniPath As String
        Try
            '_______________________________________________________________________________________
            '
            ' PUSH LOG
            '_______________________________________________________________________________________
            Logging.PushLog()
            Logging.Writelog("ParseStarter")
            '_______________________________________________________________________________________
            Dim starter As String() = p_cmdline.Split(":"c)
            ' Text after a second ':' is ignored because only starter(1) is used. A value with
            ' fewer than three comma parts throws when starterParms(1) or (2) is indexed, since
            ' And evaluates both sides, and the Catch turns that into an AbEnd.
            Dim starterParms As String() = starter(1).Split(","c)

            ' ToUpper makes keywords and flags case-insensitive: 'setup,p1,s1' is accepted like
            ' 'SETUP,P1,S1'.
            Select Case starterParms(0).ToUpper
                Case "SETUP"
                    '__________________________________________________________________________________
                    ' fase 2 setup 
                    ' /STARTER:SETUP,P1,S1
                    '_____________________________________________________________________________________
                    If starterParms(1).ToUpper = "P1" And starterParms(2).ToUpper = "S1" Then
                        '
                        gv_GlobalData.Modes.StartingMode = e__StartingMode.FromStarterS1ex
                        '
                        Logging.Writelog(Boolean.TrueString)
                        Logging.PopLog()
                        Return True
                    Else
                        MsgBox("Opzione di avvio sconosciuta: " + p_cmdline, MsgBoxStyle.Critical + MsgBoxStyle.SystemModal, GistCoreGlobal.GistallerTitle)
                        Terminate.AbEnd(gv_GlobalData, eAbendStatus.ProgramError, Nothing, Nothing, Nothing, Nothing)
                    End If
                    '_______________________________________________________________________________________
                    '
                    ' fase 1 dvd, post selezione sigle con flag
                    ' /STARTER:GISETUPPRE,P1,S0
                    ' 17/08/2007 modificata diversa interpretazione del tipo P1 parmpre1  
                    ' P1 da FASE DVD può aprire abitualmente le selezioni,
                    ' P1 da FASE 2 setup in caso di installazione server (non si supera la fase gistsetup post da gist70)
                    ' P1 da FASE 2 setup in caso di installazione wkst eliminando il passo 
                    ' - selezione della macchina server (gistboot unico server in rete)
                Case "GISETUPPRE"
                    '
                    myDvdiniPath = Path.Combine(gv_GlobalData.Paths.giserver_P.giserverVerDir, "dvd.ini")
                    '
                    If starterParms(1).ToUpper = "P1" And starterParms(2).ToUpper = "S0" Then
                        '
                        gv_GlobalData.Modes.StartingMode = e__StartingMode.FromStarterS0
                        '
                        Logging.Writelog(Boolean.TrueString)
                        Logging.PopLog()
                        Return True
                    ElseIf starterParms(1).ToUpper = "P2" And starterParms(2).ToUpper = "S0" Then
                        ' Whether or not dvd.ini exists in the server version directory, this
                        ' branch sets FromStarterS0, so P2 ends with the same mode as P1.
                        If File.Exists(myDvdiniPath) Then
                            ' 17/08/2007
                            ' modificate le azioni nel caso di wkst
                            ' se in NETWORK va in instnetw altrimenti wizard 
                            ' se in LOCAL ----------------------------------------------
                            gv_GlobalData.Modes.StartingMode = e__StartingMode.FromStarterS0
                        Else
                            gv_GlobalData.Modes.StartingMode = e__StartingMode.FromStarterS0
                        End If
                        ' ---------------------------------------------------------------------------
                        Logging.Writelog(Boolean.TrueString)
                        Logging.PopLog()
                        Return True
                    Else
                        MsgBox("Opzione di avvio sconosciuta: " + p_cmdline, MsgBoxStyle.Critical + MsgBoxStyle.SystemModal, GistCoreGlobal.GistallerTitle)
                        Terminate.AbEnd(gv_GlobalData, eAbendStatus.ProgramError, Nothing, Nothing, Nothing, Nothing)
                    End If
                    '_______________________________________________________________________________________
                    '
                Case Else
                    ' default parms
                    MsgBox("Opzione di avvio sconosciuta: " + p_cmdline, MsgBoxStyle.Critical + MsgBoxStyle.SystemModal, GistCoreGlobal.GistallerTitle)
                    Terminate.AbEnd(gv_GlobalData, eAbendStatus.ProgramError, Nothing, Nothing, Nothing, Nothing)
            End Select
            ' Reached only when a branch above called AbEnd and control came back; the value
            ' returned is False.
            Return Nothing

        Catch ex As Exception
            Terminate.AbEnd(gv_GlobalData, eAbendStatus.ProgramError, Nothing, Terminate.GetTraceInfos(ex), ex.Message, Nothing)
            Return Nothing

        End Try
    End Function
    '
    '__________________________________________________________________________________
    '
    '___________________________________________________________________________________________
    '
    Private Function IstanzeMenuGIStaller() As Boolean ' sostituita da una più generica come sotto, in modo da aggredere GiDeskMenu
        '-----------------------------------------------------------------------------------
        '
        '  PUSH-LOG > IstanzeGIStaller
        '
        '-----------------------------------------------------------------------------------
        '
        '
        Try
            ' Returns True when OServices counts more than one active instance under 'Gistaller'.
            ' A count of exactly one, which can be the running installer itself, is not treated as
            ' a conflict.
            Logging.PushLog()
            Logging.Writelog("IstanzeMenuGIStaller")

            Dim os As New OServices()
            If os.GetActiveInstanceCount(gv_GlobalData, "Gistaller") > 1 Then
                Logging.Writelog(Boolean.TrueString)
                Logging.PopLog()
                Return True
            Else
                Logging.Writelog(Boolean.FalseString)
                Logging.PopLog()
                Return False
            End If
            '
            '
        Catch ex As Exception
            Terminate.AbEnd(gv_GlobalData, eAbendStatus.ProgramError, Nothing, Terminate.GetTraceInfos(ex), ex.Message, Nothing)
            Return Nothing
        End Try
    End Function

    '___________________________________________________________________________________________
    '
    Private Function IstanzeXretry(p_exename As String, p_msg As String) As Boolean
        '-----------------------------------------------------------------------------------
        '
        '  PUSH-LOG > IstanzeXretry  
        '
        '-----------------------------------------------------------------------------------
        Dim t_serviceon As Boolean
        Dim t_loop As Boolean
        '
        Try
            ' Loops while at least one process is counted under p_exename. With a message, it asks
            ' the user to close the programs and retry: Yes counts again, and No abends with the
            ' message. With an empty message, it kills matching processes once and leaves the
            ' loop. Both exits return False, so a running program is dealt with inside the loop
            ' rather than through the return value.
            Logging.PushLog()
            Logging.Writelog("IstanzeXretry")
            Logging.Writelog("exename: " & p_exename)
            '
            ' <<xretry>>      --
            '
            t_loop = True
            t_serviceon = False
            Do While t_loop
                ' A new OServices is made on every pass, so each retry counts afresh after the
                ' user has had time to close programs.
                Dim os As New OServices
                If os.GetActiveInstanceCount(gv_GlobalData, p_exename) > 0 Then
                    t_serviceon = True
                Else
                    t_serviceon = False
                End If
                Logging.Writelog("t_serviceon: " & t_serviceon.ToString)
                If t_serviceon Then
                    If p_msg = String.Empty Then
                        '
                        ' 13/09/2007 
                        ' su win vista impossibile killare un qualsiasi serviceon da programma elevato (terminate)
                        ' tentativo di kill fallisce e codice oltre tenta di proseguire senza successo.
                        ' tentativo di tirarlo via senza deassumere
                        '
                        Try
                            Logging.Writelog("try killing: " & p_exename)
                            Dim t_ProcessList As Process() = Process.GetProcesses()
                            For i As Int32 = 0 To t_ProcessList.GetUpperBound(0)
                                ' Matching is a case-insensitive substring test on the process
                                ' name, so 'GisAssist' also matches any process whose name merely
                                ' contains it; each match is killed in turn.
                                If t_ProcessList(i).ProcessName.ToLower.IndexOf(p_exename.ToLower) >= 0 Then
                                    Logging.Writelog("kill !!")
                                    t_ProcessList(i).Kill()
                                End If
                            Next
                        Catch ex2 As Exception
                            ' The Try wraps the whole For, so the first Kill that throws stops the
                            ' remaining kills; the exception is only logged and the routine
                            ' carries on.
                            Logging.Writelog("ex2 on killing: " & ex2.Message)
                        End Try
                        ' Leaves after one kill attempt without counting again, so a process that
                        ' survived is not reported to the caller.
                        Exit Do
                    Else
                        ' Yes lets the loop count again; there is no limit on the number of
                        ' retries.
                        Dim response As MsgBoxResult = MsgBox(p_msg & vbCrLf & "Attendere chiusura manuale applicativi e ripetere ?", MsgBoxStyle.Question + MsgBoxStyle.YesNo)
                        If response = MsgBoxResult.No Then
                            Terminate.AbEnd(gv_GlobalData, eAbendStatus.ProgramError, Nothing, Nothing, Nothing, p_msg)
                        End If
                    End If
                Else
                    Exit Do
                End If
            Loop
            Logging.Writelog(Boolean.FalseString)
            Logging.PopLog()
            Return False
        Catch ex As Exception
            Terminate.AbEnd(gv_GlobalData, eAbendStatus.ProgramError, Nothing, Terminate.GetTraceInfos(ex), ex.Message, Nothing)
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Same retry loop as IstanzeXretry with a message, fixed to the 'GiDeskMenu' name. While any
    ''' instance is counted the user is asked to close it, No abends, and once none is counted it
    ''' returns False.
    ''' </summary>
    Private Function IstanzeMenuGIS() As Boolean
        '-----------------------------------------------------------------------------------
        '
        '  PUSH-LOG > IstanzeMenuGIS
        '
        '-----------------------------------------------------------------------------------
        Dim t_serviceon As Boolean
        Dim t_loop As Boolean
        '  
        '
        '
        Try
            Logging.PushLog()
            Logging.Writelog("IstanzeMenuGIS")
            '
            ' <<xretry>>      --
            '
            t_loop = True
            t_serviceon = False
            Do While t_loop


                Dim os As New OServices()
                If os.GetActiveInstanceCount(gv_GlobalData, "GiDeskMenu") > 0 Then
                    t_serviceon = True
                Else
                    t_serviceon = False
                End If
                If t_serviceon Then
                    Dim response As MsgBoxResult = MsgBox("E' in esecuzione il menu di GIS." & vbCrLf & "Attendere chiusura manuale applicativi e ripetere ?", MsgBoxStyle.Question + MsgBoxStyle.YesNo)
                    If response = MsgBoxResult.No Then
                        Terminate.AbEnd(gv_GlobalData, eAbendStatus.ProgramError, Nothing, Nothing, Nothing, "E' in esecuzione il menu di GIS.")
                    End If
                Else
                    Exit Do
                End If
            Loop
            Logging.Writelog(Boolean.FalseString)
            Logging.PopLog()
            Return False

            '
        Catch ex As Exception
            Terminate.AbEnd(gv_GlobalData, eAbendStatus.ProgramError, Nothing, Terminate.GetTraceInfos(ex), ex.Message, Nothing)
            Return Nothing
        End Try
    End Function
    '
    '__________________________________________________________________________________
    '
    Private Function Get_BootParms() As Boolean

        ' Sets defaults first and then, if the boot ini file exists, overrides them line by line.
        ' Each line is tested against every key with IndexOf, so a key may appear anywhere on a
        ' line, and a later line with the same key overwrites an earlier one. A missing file is
        ' not an error and returns True with the defaults.
        Try
            '_______________________________________________________________________________________
            '
            ' PUSH LOG
            '_______________________________________________________________________________________
            Logging.PushLog()
            Logging.Writelog("Get_BootParms: " & (gv_GlobalData.Paths.Gistaller_P.gistbootinipath))
            '
            ' set defaults
            '
            gv_GlobalData.SetupInfos.BTECHISLOCAL = False
            ' The undef members and '<undef>' mark OS information that the boot file did not
            ' supply.
            With gv_GlobalData.SetupInfos.OSinfo
                .ProcessorArchitecture = e__OSpa.undef
                .Product = e__OSproduct.undef
                .ServicePack = e__OSsp.undef
                .szOSlabel = "<undef>"
            End With
            gv_GlobalData.SetupInfos.PreReqMode = e__PreReqMode.undef
            gv_GlobalData.Modes.GisUserAddType = e__GisUserAddType.noset ' 1 add local | 2 add domain

            '________________________________________________________________________
            'path valido, provo a leggere gisboot.ini dopo 'gistaller.lock' - casomai ci fosse da controllare
            'l'entita' del primo input da gisboot.INI
            '
            'gisboot.ini viene eliminato in GistCore.Terminate.vb:244
            'il file viene creato
            '1 - utility/setupgistaller o utility/setupgistmulti - imbustamento
            '2 - gistall70/Global.vb:199
            '    gistall70/DataBaseFunc.vb:5967
            '
            If Not File.Exists(gv_GlobalData.Paths.Gistaller_P.gistbootinipath) Then
                ' Returning here also skips the assignment of Terminate.FullpackDir at the end of
                ' the method.
                Logging.Writelog(Boolean.TrueString)
                Logging.PopLog()
                Return True
            End If
            Logging.Writelog("read bootparms...")
            ' Using closes the reader even when a conversion below throws and the Catch abends.
            Using t_bootParms As New System.IO.StreamReader(gv_GlobalData.Paths.Gistaller_P.gistbootinipath)
            Do While True
                Dim RecSeqString As String = t_bootParms.ReadLine()
                If RecSeqString Is Nothing Then
                    Exit Do
                End If
                ' Each raw line is logged before matching, so the log shows the boot file exactly
                ' as it was read.
                Logging.Writelog(">>line: " & RecSeqString)
                If RecSeqString.IndexOf("$_HomeDir=") >= 0 Then
                    ' Only the text between the first and second '=' is kept: '$_HomeDir=D:\gis'
                    ' gives 'D:\gis', and a line ending in '=' gives an empty string.
                    Dim arrInput() As String = RecSeqString.Split("="c)
                    gv_GlobalData.Paths.HomeDir = arrInput(1)
                    Logging.Writelog("HomeDir: " & gv_GlobalData.Paths.HomeDir)
                End If
                If RecSeqString.IndexOf("$_FullpackDir=") >= 0 Then
                    Dim arrInput() As String = RecSeqString.Split("="c)
                    gv_GlobalData.Paths.FullpackDir = arrInput(1)
                    Logging.Writelog("FullpackDir: " & gv_GlobalData.Paths.FullpackDir)
                End If
                If RecSeqString.IndexOf("$_GisUserAddType=") >= 0 Then
                    Dim arrInput() As String = RecSeqString.Split("="c)
                    ' CType converts the text to Int32 and then casts it to the enum without
                    ' checking that the number is a defined member: '2' becomes the member with
                    ' value 2, and text such as 'x' throws into the Catch.
                    gv_GlobalData.Modes.GisUserAddType = CType(CType(arrInput(1), Int32), e__GisUserAddType)
                    Logging.Writelog("GisUserAddType: " & gv_GlobalData.Modes.GisUserAddType.ToString)
                End If
                If RecSeqString.IndexOf("$_PREREQmode=") >= 0 Then
                    Dim arrInput() As String = RecSeqString.Split("="c)
                    gv_GlobalData.SetupInfos.PreReqMode = CType(CType(arrInput(1), Int32), e__PreReqMode)
                    Logging.Writelog("PreReqMode: " & gv_GlobalData.SetupInfos.PreReqMode.ToString)
                End If
                ' The marker alone is enough and no value is read. If both markers appear, the
                ' later one wins, and on a single line the network marker, tested second, wins.
                If RecSeqString.IndexOf("$bool$_BTECHISLOCAL") >= 0 Then
                    gv_GlobalData.SetupInfos.BTECHISLOCAL = True
                    Logging.Writelog("BTECHISLOCAL, True")
                End If
                If RecSeqString.IndexOf("$bool$_BTECHISNETWORK") >= 0 Then
                    gv_GlobalData.SetupInfos.BTECHISLOCAL = False
                    Logging.Writelog("BTECHISLOCAL, False")
                End If
                '
                If RecSeqString.IndexOf("$_OSinfo=") >= 0 Then
                    ' Expects one '=' and four '|'-separated fields in the form label:value, for
                    ' example '$_OSinfo=a:9|b:1|c:2|d:text'. Fields are taken by position, not by
                    ' label, and each keeps only the text between its first and second ':'.
                    Dim arrInput() As String = RecSeqString.Split("=")
                    Dim oo As Int32
                    ' A wrong count abends instead of skipping the line.
                    If arrInput.Length <> 2 Then
                        Terminate.AbEnd(gv_GlobalData, eAbendStatus.ProgramError, Nothing, Nothing, Nothing, "Invalid Boot Line")
                    End If
                    Dim OSinfoFields() As String = arrInput(1).Split("|"c)
                    If OSinfoFields.Length <> 4 Then
                        Terminate.AbEnd(gv_GlobalData, eAbendStatus.ProgramError, Nothing, Nothing, Nothing, "Invalid Boot Line")
                    End If
                    ' Position 0 is processor architecture, 1 the product and 2 the service pack,
                    ' each cast from an integer; position 3 is kept as label text.
                    For oo = 0 To 3
                        Dim fieldData As String() = OSinfoFields(oo).Split(":"c)
                        Select Case oo
                            Case 0
                                gv_GlobalData.SetupInfos.OSinfo.ProcessorArchitecture = CType(CType(fieldData(1), Int32), e__OSpa)
                            Case 1
                                gv_GlobalData.SetupInfos.OSinfo.Product = CType(CType(fieldData(1), Int32), e__OSproduct)
                            Case 2
                                gv_GlobalData.SetupInfos.OSinfo.ServicePack = CType(CType(fieldData(1), Int32), e__OSsp)
                            Case 3
                                gv_GlobalData.SetupInfos.OSinfo.szOSlabel = fieldData(1)
                        End Select
                    Next
                    With gv_GlobalData.SetupInfos.OSinfo
                        Logging.Writelog("gv_GlobalData.OSinfos")
                        Logging.Writelog(".ProcessorArchitecture:" & .ProcessorArchitecture.ToString)
                        Logging.Writelog(".Product..............:" & .Product.ToString)
                        Logging.Writelog(".ServicePack..........:" & .ServicePack.ToString)
                        Logging.Writelog(".szOSlabel............:" & .szOSlabel)
                    End With
                End If
            Loop
            '________________________________________________________________________
            ' termination functionality
            ' eliminata path del file gisboot.ini e copiato alla reboot
            ' gistpack$ti, gv_GlobalData.Paths.FullpackDir
            End Using
            ' Runs only when the boot file existed, and keeps the earlier FullpackDir value if no
            ' $_FullpackDir line was read.
            Terminate.FullpackDir = gv_GlobalData.Paths.FullpackDir
            '
            Logging.Writelog(Boolean.TrueString)
            Logging.PopLog()
            '_______________________________________________________________________________________
            '
            ' RETURN
            '_______________________________________________________________________________________
            Return True
        Catch ex As Exception
            Terminate.AbEnd(gv_GlobalData, eAbendStatus.ProgramError, Nothing, Terminate.GetTraceInfos(ex), ex.Message, Nothing)
            Return Nothing
        End Try
    End Function

    '
    '     
    Private Function Get_GistIniParms() As Boolean

        ' Reads entry gTipoGist of section GIST from gist.ini and maps it, ignoring case, to
        ' GistallerType: 'ba' BaseTest, 'bc' BaseCert, 'pa' ProgettoTest, 'pc' ProgettoCert. A
        ' missing file or any other value abends.
        Try
            Logging.PushLog()
            Logging.Writelog("Get_GistIniParms")
            Logging.Writelog("Inipath: " & gv_GlobalData.Paths.Gistaller_P.GistIniPath)
            '
            If Not File.Exists(gv_GlobalData.Paths.Gistaller_P.GistIniPath) Then
                Terminate.AbEnd(gv_GlobalData, eAbendStatus.ProgramError, Nothing, Nothing, Nothing, "Impossibile accedere al file: " & gv_GlobalData.Paths.Gistaller_P.GistIniPath)
            End If
            ' gist.ini: dichiara tipo di base
            '
            ' visto che i parametri stati invertiti (gist azzera le var
            ' e gistaller assegna il valore anzichè ricevere come accadeva prima. commentando tutto salta 
            ' le analisi successive bloccando il processo di ristrutturazione
            '
            Dim tf As New GisIniFile.GetPut
            tf.FileName = gv_GlobalData.Paths.Gistaller_P.GistIniPath
            tf.SectionName = "GIST"
            tf.EntryName = "gTipoGist"
            tf.DefaultValue = String.Empty
            Dim GisTipoTmp As String = tf.GetValue   'e.g. PA
            Select Case GisTipoTmp.ToLower
                Case "ba"
                    gv_GlobalData.Modes.GistallerType = e__GistallerType.BaseTest
                Case "bc"
                    gv_GlobalData.Modes.GistallerType = e__GistallerType.BaseCert
                Case "pa"
                    gv_GlobalData.Modes.GistallerType = e__GistallerType.ProgettoTest
                Case "pc"
                    gv_GlobalData.Modes.GistallerType = e__GistallerType.ProgettoCert
                Case Else
                    '
                    Terminate.AbEnd(gv_GlobalData, eAbendStatus.ProgramError, Nothing, Nothing, Nothing, "gTipoGist sconosciuto: " & GisTipoTmp)
                    '
            End Select
            Logging.Writelog("gv_GlobalData.Modes.GistallerType: " & gv_GlobalData.Modes.GistallerType.ToString)
            '
            Logging.Writelog(Boolean.TrueString)
            Logging.PopLog()
            Return True

        Catch ex As Exception
            Terminate.AbEnd(gv_GlobalData, eAbendStatus.ProgramError, Nothing, Terminate.GetTraceInfos(ex), ex.Message, Nothing)
            Return Nothing
        End Try

    End Function

    '___________________________________________________________________________________________
    '

    Private Function Set_GistallerLock() As Boolean

        ' Creates or overwrites the lock file with the single line 'gistaller', then sets xBias
        ' and yBias in gv_GlobalData. An I/O failure opening or writing the file goes to the Catch
        ' and abends, so the False that InitGistaller checks can come only from that path.
        Dim FStr As StreamWriter
        Try
            Logging.PushLog()
            Logging.Writelog("Set_GistallerLock")
            FStr = New StreamWriter(gv_GlobalData.Paths.Gistaller_P.gistlocker)
            FStr.WriteLine("gistaller")
            FStr.Close()
            '
            '    xBias hxCoord  - componente x del token ritornato da getbias per esecuz. comandi sist. operativo
            '    yBias hxCoord  - componente y del token ritornato da getbias per esecuz. comandi sist. operativo
            '
            gv_GlobalData.xBias = 1111111111
            gv_GlobalData.yBias = 1111111111
            '
            Logging.Writelog(Boolean.TrueString)
            Logging.PopLog()
            Return True

        Catch ex As Exception
            Terminate.AbEnd(gv_GlobalData, eAbendStatus.ProgramError, Nothing, Terminate.GetTraceInfos(ex), ex.Message, Nothing)
            Return Nothing
        End Try
    End Function

    '___________________________________________________________________________________________
    '

    Private Function ResetCOBOLDefs() As Boolean
        '___________________________________________________________________________________________
        '
        '  Variabili Globali personalizzabili per superamento linkati statici
        '  Inizializzabili a run-time per uso alternativo (svs): 
        '
        'lastrun    As String
        'ActiveCOBOL        As String - collegato a gv_GlobalData.Modes.GistallerType, e GiStNoLasCobDefsTdr
        'active As String
        'userLevel            As String   - collegato a gv_GlobalData.Modes.GistallerType, gisManagementLevel,
        'update          As String
        'next          As String
        '___________________________________________________________________________________________
        '
        '  Denominazioni attuali:
        '___________________________________________________________________________________________
        '
        '  gv_GlobalData.Modes.GistallerType
        '
        '  Il sovrascrivilento della libreria/licenza di default (in funzione del tipo di sistema,
        '  viene eseguito a livello di avvio del compilatore.
        '
        '  gisManagementLevel nei Launch di CDOR modifica i livelli di utente (custom gist60) e 
        '  versione linguaggio
        '     User Level
        '    
        '   0101  \
        '   0102    >  \ \ general
        '   0103  /
        '
        '   0201  \
        '   0202    >  \ \ tdr
        '   0203  /
        '
        '   0301  \
        '   0302    >  \ \ custom
        '   0303  /
        '
        '   0306  oem
        '
        '   Languages versions
        '
        '  l460 - 46
        '  l470 - 47
        '  l500 - 48
        '  lwv5 - wv5
        '  lv10 - v10
        '
        ' dalla gistall60
        ' se tdr svuota gv_GlobalData.GISCHOICEDdPATHS dalle var COBDD* (user level varia so far, cobdd* and gist path)
        '

        Try
            ' Requires GistallerType from Get_GistIniParms. The first Select picks the COBOL
            ' writer: pullingActiveCobol writes the last-run COBOL from UpdatingCOBOL, the four
            ' base and project types write the active COBOL from ActiveGIS, and any other type
            ' abends. The second Select, for every type except pullingActiveCobol, reads
            ' GISELCOBOLMODE: Default and AutoBase change nothing, Dialog asks the user and then
            ' reassigns the global variables, and any other mode abends.
            Logging.PushLog()
            Logging.Writelog("ResetCOBOLDefs")
            Logging.Writelog("gv_GlobalData.Modes.GistallerType: " & gv_GlobalData.Modes.GistallerType.ToString)
            '
            Select Case gv_GlobalData.Modes.GistallerType
                Case e__GistallerType.pullingActiveCobol
                    Logging.Writelog("check for WV5 + 200xx")
                    Storage.Set_LastrunCOBOL(gv_GlobalData, gv_GlobalData.UpdatingCOBOL.SetLine, Logging.GistallerLogFile)
                Case e__GistallerType.BaseTest
                    Storage.Set_ActiveCOBOL(gv_GlobalData, gv_GlobalData.ActiveGIS.COBOL.SetLine, Logging.GistallerLogFile, False)
                Case e__GistallerType.BaseCert
                    Storage.Set_ActiveCOBOL(gv_GlobalData, gv_GlobalData.ActiveGIS.COBOL.SetLine, Logging.GistallerLogFile, False)
                Case e__GistallerType.ProgettoTest
                    Storage.Set_ActiveCOBOL(gv_GlobalData, gv_GlobalData.ActiveGIS.COBOL.SetLine, Logging.GistallerLogFile, False)
                Case e__GistallerType.ProgettoCert
                    Storage.Set_ActiveCOBOL(gv_GlobalData, gv_GlobalData.ActiveGIS.COBOL.SetLine, Logging.GistallerLogFile, False)
                Case Else
                    Terminate.AbEnd(gv_GlobalData, eAbendStatus.ProgramError, Nothing, Nothing, "Tipo installatore non definito", Nothing)
            End Select
            '
            Select Case gv_GlobalData.Modes.GistallerType
                ' Case Is <> compares against the selector, so this single case covers every type
                ' except pullingActiveCobol, which skips the COBOL mode check entirely.
                Case Is <> e__GistallerType.pullingActiveCobol
                    Logging.Writelog("Check For SelCobolMode gv_GlobalData.gv_GSYS.GetGistallerSysData.GISELCOBOLMODE: " & gv_GlobalData.gv_GSYS.GetGistallerSysData.GISELCOBOLMODE.ToString)
                    Select Case gv_GlobalData.gv_GSYS.GetGistallerSysData.GISELCOBOLMODE
                        Case e__SelCobolMode.Default
                            '
                        Case e__SelCobolMode.AutoBase
                            Logging.Writelog("Not Implemented yet, assume autobase")
                            '
                        Case e__SelCobolMode.Dialog
                            RequestCobolFromUser()
                            ' Runs after the dialog has closed, whatever the user did in it; the
                            ' result of RequestCobolFromUser is not checked.
                            gv_GlobalData.ReAssignGlobalVars()
                        Case Else
                            Terminate.AbEnd(gv_GlobalData, eAbendStatus.ProgramError, Nothing, Nothing, "Tipo SelCobolMode non definito", Nothing)
                    End Select
            End Select
            '
            Logging.Writelog(Boolean.TrueString)
            Logging.PopLog()
            Return True

        Catch ex As Exception
            Terminate.AbEnd(gv_GlobalData, eAbendStatus.ProgramError, Nothing, Terminate.GetTraceInfos(ex), ex.Message, Nothing)
            Return Nothing
        End Try

    End Function
    '
    '__________________________________________________________________________________
    '

    Private Function MakeDirs() As Boolean

        ' Deletes the two temporary server directories recursively if present and recreates them,
        ' so both start empty on each run. CreateDirectory also creates missing parent folders,
        ' and a locked file inside either directory makes Delete throw, which the Catch turns into
        ' an AbEnd.
        Try
            Logging.PushLog()
            Logging.Writelog("MakeDirs")
            If Directory.Exists(gv_GlobalData.Paths.GisTmpInfoserverDir) Then
                Directory.Delete(gv_GlobalData.Paths.GisTmpInfoserverDir, True)
            End If
            If Directory.Exists(gv_GlobalData.Paths.GisTmpLogserverDir) Then
                Directory.Delete(gv_GlobalData.Paths.GisTmpLogserverDir, True)
            End If
            '
            Directory.CreateDirectory(gv_GlobalData.Paths.GisTmpInfoserverDir)
            Directory.CreateDirectory(gv_GlobalData.Paths.GisTmpLogserverDir)
            Logging.Writelog(Boolean.TrueString)
            Logging.PopLog()
            Return True

        Catch ex As Exception
            Terminate.AbEnd(gv_GlobalData, eAbendStatus.ProgramError, Nothing, Terminate.GetTraceInfos(ex), ex.Message, Nothing)
            Return Nothing
        End Try

    End Function


    '
    Private Function ShowAssembly() As Boolean

        ' Logs one line per loaded assembly: the name padded with dots to 32 characters, then ': '
        ' and the version. PadRight does not shorten longer names, so those lines are simply
        ' wider.
        Try
            Logging.PushLog()
            Logging.Writelog(">>>>>___________________________________________________________________________________________________")
            Logging.Writelog("Assemblies attivi")
            ' Only assemblies already loaded in the current application domain at this moment are
            ' listed; ones loaded later by the steps after ShowAssembly do not appear.
            Dim assemblies() As [Assembly] = Thread.GetDomain().GetAssemblies()
            Dim ixAss As Int32
            '
            '
            For ixAss = 0 To assemblies.Length - 1
                Logging.Writelog(assemblies(ixAss).GetName().Name.PadRight(32, "."c) & ": " & assemblies(ixAss).GetName().Version.ToString())
            Next
            Logging.Writelog(Boolean.TrueString)
            Logging.Writelog("<<<<<___________________________________________________________________________________________________")
            Logging.PopLog()
            Return True

        Catch ex As Exception
            Terminate.AbEnd(gv_GlobalData, eAbendStatus.ProgramError, Nothing, Terminate.GetTraceInfos(ex), ex.Message, Nothing)
            Return Nothing
        End Try

    End Function
    '
    '__________________________________________________________________________________
    '
    Private Function RequestCobolFromUser() As Boolean

        ' Shows frm_COBOLselector modally and waits for it to close. The dialog result is not read
        ' here, so any effect of the user's choice comes from the form itself.
        Try
            Logging.PushLog()
            Logging.Writelog("RequestCobolFromUser()")
            Dim frm As New frm_COBOLselector
            ' ShowDialog requires a top-level form, so this is set before the dialog is shown.
            frm.TopLevel = True
            frm.ShowDialog()
            frm.Dispose() ' Disposed here: under Mono a dialog left to the finalizer ends the process.
            '
            Logging.Writelog(Boolean.TrueString)
            Logging.PopLog()
            Return True

        Catch ex As Exception
            Terminate.AbEnd(gv_GlobalData, eAbendStatus.ProgramError, Nothing, Terminate.GetTraceInfos(ex), ex.Message, Nothing)
            Return Nothing
        End Try

    End Function

End Module

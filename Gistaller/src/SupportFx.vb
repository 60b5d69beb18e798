' Two installer helpers: a recursive directory copy that can keep only files whose paths contain
' certain extensions, and a check that compares an installed version with a pack's release and
' minimum versions to decide whether the pack should be installed. Both open a log level with
' PushLog, pop it before a normal return, and on any exception call Terminate.AbEnd with the
' shared gv_GlobalData. The install check also appends reasons to a ByRef text and updates a ByRef
' counter, so callers checking several packs in turn must pass the same variables each time.
Imports System.IO
Public Module SupportFx

	''' <summary>
	''' Copy an entire directory and all its contents 
	''' to a new location.
	''' </summary>
	Public Function Fx_CopyDir(ByVal p_sourcedir As String, _
							   ByVal p_destdir As String, _
							   Optional ByVal p_over As Boolean = True, _
							   Optional ByVal p_usafiltro As Boolean = False) As Boolean

		Try
			GistCore.Logging.PushLog()
			GistCore.Logging.Writelog("Fx_CopyDir")
			GistCore.Logging.Writelog(p_sourcedir)
			GistCore.Logging.Writelog(p_destdir)

			' DoEvents lets the Windows Forms message loop handle pending messages, so the window
			' keeps responding during long copies; it is repeated around each recursive call and
			' each file copy.
			System.Windows.Forms.Application.DoEvents()

			' Get the subdirectories for the specified directory.
			'
			Dim lpv_destdir As String = p_destdir
			If Not lpv_destdir.EndsWith(Path.DirectorySeparatorChar.ToString()) Then
				lpv_destdir &= Path.DirectorySeparatorChar
			End If

			' CreateDirectory also creates any missing parent folders, so a destination several
			' levels deep works in one call.
			If Not Directory.Exists(lpv_destdir) Then
				Directory.CreateDirectory(lpv_destdir)
			End If

			' GetFileSystemEntries returns full paths of both files and subdirectories, and each
			' entry is then sorted by Directory.Exists.
			Dim lpv_fileEntries As String() = Directory.GetFileSystemEntries(p_sourcedir)
         Dim lpv_filefull As String
			Dim lpv_filename As String

         ' copia i il file nella directory
			For Each lpv_filefull In lpv_fileEntries

				lpv_filename = lpv_destdir & Path.GetFileName(lpv_filefull)

				' For a subdirectory, GetFileName yields its last path segment, so the subtree is
				' rebuilt under the destination with the same overwrite and filter settings.
				If Directory.Exists(lpv_filefull) Then

					System.Windows.Forms.Application.DoEvents()
					' Recursive call for each subdirectory.
					Fx_CopyDir(lpv_filefull, lpv_filename, p_over, p_usafiltro)
					System.Windows.Forms.Application.DoEvents()

				Else

					' Copy the file
					Dim lpv_usafile As Boolean
					' The filter looks for each extension anywhere after the first character of
					' the lowercased full path, not only at its end, so "app.exe.config" and
					' "setup.ini.bak" are also copied.
					lpv_usafile = False
					If p_usafiltro Then
						lpv_usafile = lpv_usafile Or lpv_filefull.ToLower.IndexOf(".dll") > 0
						lpv_usafile = lpv_usafile Or lpv_filefull.ToLower.IndexOf(".exe") > 0
						lpv_usafile = lpv_usafile Or lpv_filefull.ToLower.IndexOf(".manifest") > 0
						lpv_usafile = lpv_usafile Or lpv_filefull.ToLower.IndexOf(".ini") > 0
						lpv_usafile = lpv_usafile Or lpv_filefull.ToLower.IndexOf(".sh") > 0
						lpv_usafile = lpv_usafile Or lpv_filefull.ToLower.IndexOf(".lst") > 0
						lpv_usafile = lpv_usafile Or lpv_filefull.ToLower.IndexOf(".def") > 0
						lpv_usafile = lpv_usafile Or lpv_filefull.ToLower.IndexOf(".mnu") > 0
						lpv_usafile = lpv_usafile Or lpv_filefull.ToLower.IndexOf(".zip") > 0
						lpv_usafile = lpv_usafile Or lpv_filefull.ToLower.IndexOf(".acu") > 0
					Else
						' Without the filter, every file is copied.
						lpv_usafile = True
					End If

					System.Windows.Forms.Application.DoEvents()
					If lpv_usafile Then
						' With p_over False, File.Copy throws an IOException when the target
						' already exists, which ends in the Catch below.
						File.Copy(lpv_filefull, lpv_filename, p_over)
					End If
					System.Windows.Forms.Application.DoEvents()

				End If

			Next

			GistCore.Logging.Writelog(Boolean.TrueString)
			GistCore.Logging.PopLog()
			Return True

		Catch ex As Exception

			' Any exception, from any level of the recursion, is reported as a program error with
			' its trace information and message.
			GistCore.Terminate.AbEnd(GlobalVars.gv_GlobalData, _
											 GistCore.eAbendStatus.ProgramError, , _
											 GistCore.Terminate.GetTraceInfos(ex), ex.Message)

		End Try


	End Function


	''' <summary>
	''' Decides whether a product pack should be installed over the installed version. It appends
	''' Italian reasons to p_explain without clearing it, and it may increment
	''' p_ProdottoCompletoCkCount, which carries state from one call to the next.
	''' </summary>
	<CLSCompliant(False)>
	Public Function Fx_IsInstallRequired(ByVal p_vinstallata As GisTypeLib.Structures.s__Version, _
													  ByVal p_propack As GisTypeLib.Structures.s__ProductPacking, _
													  ByRef p_ProdottoCompletoCkCount As Integer, _
													  ByRef p_explain As String) As Boolean

		Dim lpv_versProd As New GisTypeLib.Structures.s__Version
		Dim lpv_vminima As New GisTypeLib.Structures.s__Version
		Dim lpv_installata As Integer
		Dim lpv_vrelease As Integer
		Dim lpv_vminimum As Integer
		Try
			GistCore.Logging.PushLog()
			GistCore.Logging.Writelog("Fx_IsInstallRequired")

         ' When the running installer is InstallerAz or InstAz2, a pack marked ForceApplInstaller
         ' is required no matter which versions are involved.
         If gv_GlobalData.Modes.GistallerType = GisTypeLib.Enums.e__GistallerType.InstallerAz OrElse _
            gv_GlobalData.Modes.GistallerType = GisTypeLib.Enums.e__GistallerType.InstAz2 Then
				If p_propack.ForceApplInstaller Then
					GistCore.Logging.Writelog("Installatore Applicativo con opzione 'ForceApplInstaller' ")
					p_explain &= "Prodotto con opzione 'ForzaInstallazione', deve essere installato." & vbCrLf
					GistCore.Logging.Writelog(Boolean.TrueString)
					GistCore.Logging.PopLog()
					Return True
				End If
			End If

			lpv_versProd = GisHelperFx.CommonFX.CFX_String2Ver(p_propack.V_product)
			lpv_vminima = GisHelperFx.CommonFX.CFX_String2Ver(p_propack.V_Minime)

			' Verifica se la versione installata è minore della release.
			' In caso affermativo la connsigliamo 
         ' Verifica se la versione installata è uguale alla release e minore della minima.
         ' In caso affermativo la connsigliamo 
			lpv_installata = 0
			lpv_vrelease = 0
			lpv_vminimum = 0
			lpv_installata = p_vinstallata.Major * 1000000
			lpv_installata = lpv_installata + p_vinstallata.Minor * 10000
         lpv_installata = lpv_installata + p_vinstallata.BuildNumber * 100
         lpv_installata = lpv_installata + p_vinstallata.Revision * 1

			lpv_vrelease = lpv_versProd.Major * 1000000
			lpv_vrelease = lpv_vrelease + lpv_versProd.Minor * 10000
         lpv_vrelease = lpv_vrelease + lpv_versProd.BuildNumber * 100
         lpv_vrelease = lpv_vrelease + lpv_versProd.Revision * 1

			lpv_vminimum = lpv_vminima.Major * 1000000
			lpv_vminimum = lpv_vminimum + lpv_vminima.Minor * 10000
         lpv_vminimum = lpv_vminimum + lpv_vminima.BuildNumber * 100
         lpv_vminimum = lpv_vminimum + lpv_vminima.Revision * 1

			GistCore.Logging.Writelog("gistallertype: " & gv_GlobalData.Modes.GistallerType.ToString())
			GistCore.Logging.Writelog("ProdoccoCompletoCkCount: " & p_ProdottoCompletoCkCount.ToString())

			' These shortcuts depend on the running installer's type, not on the pack's type. An
			' installed value of 0 means every part of the installed version is zero.
			Select Case gv_GlobalData.Modes.GistallerType
				Case GisTypeLib.Enums.e__GistallerType.CoreUpD
					If lpv_installata = 0 Then
						GistCore.Logging.Writelog("installata=0, deve installare")
						p_explain &= "La BaseTech Aggiornamento può essere installata." & vbCrLf
						GistCore.Logging.Writelog(Boolean.TrueString)
						GistCore.Logging.PopLog()
						Return True
					End If

				Case GisTypeLib.Enums.e__GistallerType.CoreComplete
					If lpv_installata = 0 Then
						GistCore.Logging.Writelog("installata=0, deve installare")
						p_explain &= "La BaseTech Completa può essere installata." & vbCrLf
						GistCore.Logging.Writelog(Boolean.TrueString)
						GistCore.Logging.PopLog()
						Return True
					End If

				Case GisTypeLib.Enums.e__GistallerType.ProdottoCompleto
					If lpv_installata = 0 And p_ProdottoCompletoCkCount = 0 Then
						p_ProdottoCompletoCkCount += 1
						GistCore.Logging.Writelog("installata=0, deve installare")
						p_explain &= "Prodotto completo senza altre installazioni, può essere installato." & vbCrLf
						GistCore.Logging.Writelog(Boolean.TrueString)
						GistCore.Logging.PopLog()
						Return True
					End If

			End Select

			' Once any complete product has been counted, every later pack that reaches this point
			' is rejected.
			If p_ProdottoCompletoCkCount > 0 Then
				GistCore.Logging.Writelog("Almeno un prodotto completo checked, non deve installare altri packs")
				p_explain &= "E' stato selezionato almeno un prodotto completo, non è necessario fare altri controlli." & vbCrLf
				GistCore.Logging.Writelog(Boolean.FalseString)
				GistCore.Logging.PopLog()
				Return False
			End If

			GistCore.Logging.Writelog("Confronta installata,release: " & lpv_installata.ToString & "," & lpv_vrelease.ToString)
			p_explain &= "Confronta installata (" & lpv_installata.ToString & ") con la release (" & lpv_vrelease.ToString & ")" & vbCrLf
			' controlli di compatibilità tra i pacchetti
			If lpv_installata > lpv_vrelease Then
				GistCore.Logging.Writelog("non deve installare")
				p_explain &= "Il rilascio (" & lpv_vrelease.ToString & ") è minore di quello installato (" & lpv_installata.ToString & "), non può essere selezionato." & vbCrLf
				GistCore.Logging.Writelog(Boolean.FalseString)
				GistCore.Logging.PopLog()
				Return False
			End If

			' A release equal to the installed version is also rejected, so the same version is
			' never selected again.
			If lpv_installata = lpv_vrelease Then
				GistCore.Logging.Writelog("non deve installare")
				p_explain &= "Il rilascio (" & lpv_vrelease.ToString & ") è uguale a quello installato (" & lpv_installata.ToString & "), non può essere selezionato." & vbCrLf
				GistCore.Logging.Writelog(Boolean.FalseString)
				GistCore.Logging.PopLog()
				Return False
			End If

			GistCore.Logging.Writelog("Confronta installata,minima: " & lpv_installata.ToString & "," & lpv_vminimum.ToString)
			If lpv_installata < lpv_vminimum Then
				GistCore.Logging.Writelog("non deve installare")
				p_explain &= "Il rilascio (" & lpv_vrelease.ToString & ") richiede una versione minima (" & lpv_vminimum.ToString & ") maggiore o uguale a quella installata (" & lpv_installata.ToString & "), non può essere selezionato." & vbCrLf
				GistCore.Logging.Writelog(Boolean.FalseString)
				GistCore.Logging.PopLog()
				Return False
			End If

			If p_propack.Gistallertype = GisTypeLib.Enums.e__GistallerType.ProdottoCompleto Then
				p_ProdottoCompletoCkCount += 1
				GistCore.Logging.Writelog("aggiornato prodoccoCompletoCkCount: " & p_ProdottoCompletoCkCount.ToString())
			End If
			p_explain &= "La release " & lpv_vrelease.ToString & " può essere installata e verrà selezionata automaticamente." & vbCrLf
			GistCore.Logging.Writelog("deve installare")
			GistCore.Logging.Writelog(Boolean.TrueString)
			GistCore.Logging.PopLog()
			Return True

      Catch ex As Exception
			' Exceptions, for example from parsing the version strings, end in an abend reported
			' as a program error.
			GistCore.Terminate.AbEnd(GlobalVars.gv_GlobalData, _
											 GistCore.eAbendStatus.ProgramError, , _
											 GistCore.Terminate.GetTraceInfos(ex), ex.Message)
      End Try

	End Function

End Module

Imports System.Collections.Specialized
Imports TORSALIN

Partial Module ModDraw3D

	''' <summary>
	''' Checks online for a newer Draw3D version and reports it. clickControlla is True when the
	''' user asked for the check: only then are errors and the "already up to date" dialog shown. On
	''' a startup check (False) a new version is also written to the command history.
	''' </summary>
	Public Sub ControllaAggiornamenti(clickControlla As Boolean)
		Dim Strsql As String
		Dim RispWebText As String
		Dim ProgCorr As String
		Dim UltimaProg As String
		Dim VersCorr As String
		Dim UltimaMajor As Integer
		Dim UltimaMinor As Integer
		Dim UltimaRevision As Integer
		Dim ActCorr As Integer
		Dim ActMajor As Integer
		Dim ActMinor As Integer
		Dim ActRevision As Integer
		Dim DataPub As String
		Dim Aggiornamenti As String
		Dim MsgAgg As String
		Dim MsgNoAgg As String
		Dim NuovaVers As Boolean

		' DoEvents lets the wait cursor appear before the blocking HTTP call below freezes the UI
		' thread.
		Cursor.Current = Cursors.WaitCursor
		Windows.Forms.Application.DoEvents()

		Try

			' Nome del Software
			ProgCorr = "Draw3D"
			UltimaProg = "Draw3D"
			VersCorr = My.Application.Info.Description

			' Leggo la Versione Corrente della Procedura
			ActMajor = My.Application.Info.Version.Major
			ActMinor = My.Application.Info.Version.Minor
			' The local third number is the assembly Build component, and it is compared with the
			' server's Revision field.
			ActRevision = My.Application.Info.Version.Build

			' Azzero Variabili
			RispWebText = ""
			UltimaMajor = 0
			UltimaMinor = 0
			UltimaRevision = 0
			DataPub = ""
			Aggiornamenti = ""
			NuovaVers = False
			MsgAgg = ""
			MsgNoAgg = ""

			' The only value inserted into the query is the constant ProgCorr, so it always asks
			' for the Draw3D row.
			Strsql = $"SELECT * FROM mz_LastVersion WHERE CodSoftware='{ProgCorr}'"

			' URL senza query string
			Dim baseUrl = My.Settings.URL_Aggiornamenti

			' Passa l'intera SQL come singolo parametro
			Dim requestUrl = baseUrl & "?strQuery=" & Uri.EscapeDataString(Strsql)

			' User-Agent consigliato
			If Not NetClient.Http.DefaultRequestHeaders.UserAgent.Any() Then
				' NetClient.Http is shared across calls, so the User-Agent is added only once;
				' calling ParseAdd on every check would pile up duplicate entries.
				NetClient.Http.DefaultRequestHeaders.UserAgent.ParseAdd("Draw3D-Updater/1.0")
			End If

			' The async calls are blocked on synchronously from the UI thread;
			' ConfigureAwait(False) keeps the continuation off the UI context, so GetResult does
			' not deadlock waiting for that thread.
			Dim resp = NetClient.Http.GetAsync(requestUrl).ConfigureAwait(False).GetAwaiter().GetResult()
			' A non-success status raises HttpRequestException, which the first Catch handles like
			' a connection failure.
			resp.EnsureSuccessStatusCode()
			RispWebText = resp.Content.ReadAsStringAsync().ConfigureAwait(False).GetAwaiter().GetResult()

			If RispWebText <> "" Then
				' The response is read as text containing "|Key=value" markers; each field is
				' pulled out by its marker, and the numeric ones are assigned to Integer
				' variables.
				UltimaMajor = Estrai_Valore("|Major=", RispWebText)
				UltimaMinor = Estrai_Valore("|Minor=", RispWebText)
				UltimaRevision = Estrai_Valore("|Revision=", RispWebText)
				DataPub = Estrai_Valore("|Data=", RispWebText)
				Aggiornamenti = Estrai_Valore("|Aggiornamenti=", RispWebText).Replace("Â", "").Replace("§", "Vers.ne")

				' Verifica se è disponibile una nuova versione
				If UltimaMajor > ActMajor OrElse
					(UltimaMajor = ActMajor AndAlso UltimaMinor > ActMinor) OrElse
					(UltimaMajor = ActMajor AndAlso UltimaMinor = ActMinor AndAlso UltimaRevision > ActRevision) Then

					' Versions are compared field by field, starting with Major. For example,
					' local 2.3.5 against server 2.4.0 is newer (same Major, higher Minor), and
					' against 2.3.5 it is not newer. Against 1.9.9 it is also not newer, because a
					' lower Major wins even though Minor and Revision are higher.
					NuovaVers = True

				End If

			End If

			If NuovaVers = True Then
				' The dialog appears if the user clicked, or on startup if the "check at startup"
				' setting is on. With the setting off, a startup check only leaves the history
				' line below.
				If clickControlla = True OrElse My.Settings.ControllaAggiornamenti = True Then
					MsgAgg = "Ti ringraziamo per utilizzare " & Chr(13) & Chr(10) & Chr(34) & UltimaProg & Chr(34) & Chr(13) & Chr(10) & VersCorr & Chr(13) & Chr(10) & Chr(13) & Chr(10) &
						"La versione in tuo possesso è la          " & $"{ActMajor}.{ActMinor}.{ActRevision}" & Chr(13) & Chr(10) &
						"Disponibile online la nuova versione   " & $"{UltimaMajor}.{UltimaMinor}.{UltimaRevision}" & Chr(13) & Chr(10) &
						"Pubblicata in data " & DataPub & Chr(13) & Chr(10)
					If Aggiornamenti <> "" Then
						MsgAgg = MsgAgg & Chr(13) & Chr(10) & "AGGIORNAMENTI:" & Chr(13) & Chr(10) & Aggiornamenti
					End If

					FrmMsg.Label1.Text = "Controlla gli Aggiornamenti"
					FrmMsg.Label2.Text = MsgAgg
					FrmMsg.Label3.Text = "Scaricare Nuova Versione?"
					FrmMsg.CheckBox1.Visible = True
					FrmMsg.CheckBox1.Text = "Controlla all'Avvio"
					FrmMsg.CheckBox1.Checked = My.Settings.ControllaAggiornamenti

					FrmMsg.ShowDialog()

				End If

				' A startup check logs the new version to the history whether or not the dialog
				' was shown.
				If clickControlla = False Then
					ScriviComandoStorico(Chr(13) & Chr(10) & $"Disponibile online la nuova versione {UltimaMajor}.{UltimaMinor}.{UltimaRevision}  pubblicata in data {DataPub}",)
				End If

			Else

				' When no newer version is found, a startup check stays silent; only a
				' user-requested check reports it.
				If clickControlla = True Then
					MsgNoAgg = "La versione in tuo possesso di " & Chr(13) & Chr(10) & Chr(34) & UltimaProg & Chr(34) & Chr(13) & Chr(10) & "è aggiornata." & Chr(13) & Chr(10) &
						Chr(13) & Chr(10) &
						"Versione in tuo possesso . . . .   " & $"{ActMajor}.{ActMinor}.{ActRevision}" & Chr(13) & Chr(10)

					' An empty response also reaches this branch, because NuovaVers stays False.
					' In that case the online version is shown as not found instead of 0.0.0.
					If RispWebText <> "" Then
						MsgNoAgg = MsgNoAgg & "Versione disponibile online        " & $"{UltimaMajor}.{UltimaMinor}.{UltimaRevision}" & Chr(13) & Chr(10) &
						"Pubblicata in data " & DataPub & Chr(13) & Chr(10)
					Else
						MsgNoAgg = MsgNoAgg & "Versione disponibile online        Non individuata" & Chr(13) & Chr(10)
					End If

					FrmMsg.Label1.Text = "Controlla gli Aggiornamenti"
					FrmMsg.Label2.Text = MsgNoAgg
					FrmMsg.Label3.Text = ""
					FrmMsg.CheckBox1.Visible = True
					FrmMsg.CheckBox1.Text = "Controlla all'Avvio"
					FrmMsg.CheckBox1.Checked = My.Settings.ControllaAggiornamenti
					' The download button is hidden and the other button becomes "Esci", because
					' there is nothing to download.
					FrmMsg.Button1.Visible = False
					FrmMsg.Button2.Text = "Esci"

					FrmMsg.ShowDialog()

				End If

			End If

		Catch Httpex As Net.Http.HttpRequestException
			' Raised by connection failures and by EnsureSuccessStatusCode on an error status.
			If clickControlla = True Then
				MsgBox("Impossibile connettersi al Server." & Chr(13) & Chr(10) & Chr(13) & Chr(10) & Httpex.Message & Chr(13) & Chr(10) & Chr(13) & Chr(10) & "Assicurarsi di essere connessi a Internet oppure riprovare più tardi.", MsgBoxStyle.Critical + MsgBoxStyle.OkOnly, "Controlla gli Aggiornamenti")
			End If
		Catch tex As Threading.Tasks.TaskCanceledException
			' HttpClient reports a timeout as TaskCanceledException. This Catch must stay ahead of
			' the general Exception handler to get its own message.
			If clickControlla = True Then
				MsgBox("Connessione al server scaduta (timeout)." & Chr(13) & Chr(10) & "Riprovare più tardi.", MsgBoxStyle.OkOnly + MsgBoxStyle.Exclamation, "Controlla gli Aggiornamenti")
			End If
		Catch ex As Exception
			' Covers anything else, such as a field value that cannot be converted to Integer.
			If clickControlla = True Then
				MsgBox("Errore durante il controllo aggiornamenti:" & Chr(13) & Chr(10) &
				   ex.Message, vbOKOnly + vbCritical, "Controlla gli Aggiornamenti")
			End If
		End Try

		' Every Catch swallows its exception, so the cursor is always restored here.
		Cursor.Current = Cursors.Default
		Windows.Forms.Application.DoEvents()

	End Sub

	''' <summary>
	''' Refreshes only the forms that are actually open. Checking OpenForms first avoids touching a
	''' default form instance that is not currently shown.
	''' </summary>
	Public Sub refreshDraw()
		Dim _FrmDB As FrmDB
		Dim _FrmDraw As FrmDraw
		' Aggiorno i Dati dello Storico in DB
		If Windows.Forms.Application.OpenForms().OfType(Of FrmDB).Any Then
			' An empty NomeProgetto means no project is loaded, so the DB form is closed instead
			' of being refreshed.
			If NomeProgetto <> "" Then
				FrmDB.RefreshTabellaCorrente()
			Else
				FrmDB.Close()
			End If
		End If

		If Windows.Forms.Application.OpenForms().OfType(Of FrmDraw).Any Then
			' The flag is set before Invalidate so it is already in place when the repaint that
			' Invalidate triggers runs.
			Redraw = True
			FrmDraw.PictureBox1.Invalidate()
		End If
	End Sub

	''' <summary>
	''' Lets the user pick a Draw3D file and imports it as a composite object, passing
	''' ComandoDisegno.Punto1 to the import. Cancelling the dialog only logs that no object was
	''' chosen.
	''' </summary>
	Public Sub ImportOC()
		Dim NomeOggetto As String

		'Mostro il Dialog
		FrmDraw.OpenFileDialog1.Title = "Apri Progetto Draw3D"
		FrmDraw.OpenFileDialog1.InitialDirectory = DirLav
		FrmDraw.OpenFileDialog1.FileName = ""
		FrmDraw.OpenFileDialog1.FilterIndex = 0
		If FrmDraw.OpenFileDialog1.ShowDialog = System.Windows.Forms.DialogResult.OK Then
			Cursor.Current = Cursors.WaitCursor
			Windows.Forms.Application.DoEvents()
			Try
				NomeOggetto = FrmDraw.OpenFileDialog1.FileName
				ImportaOggettoComposto(NomeOggetto, ComandoDisegno.Punto1)
				ScriviComandoStorico("Nome Oggetto:  " & NomeOggetto & Chr(13),)
				'Aggiorno refresh
				refreshDraw()
			Catch
				' Err.Description is filled from the exception caught by this bare Catch.
				MsgBox("Errore nella lettura del File/Progetto Draw3D:" & Chr(13) & Chr(10) &
					FrmDraw.OpenFileDialog1.FileName & Chr(13) & Chr(10) &
					Err.Description, vbOKOnly + vbCritical, "Importa Progetto Draw3D")
			Finally
				' The Finally block restores the cursor on both success and failure.
				Cursor.Current = Cursors.Default
				Windows.Forms.Application.DoEvents()
			End Try
		Else
			ScriviComandoStorico("Nome Oggetto:  Non specificato" & Chr(13),)
		End If

	End Sub
	''' <summary>
	''' Cancels any pending command, asks for a new project file, and builds and loads an empty
	''' project database in it. The result is logged and recorded in the recent-files list.
	''' </summary>
	Public Sub CreaNuovoProgetto(SFDialog As SaveFileDialog)
		Dim TestoCmd As String

		If ComandoDisegno.Descr <> "" Then
			'Annullo il Comando
			TestoCmd = Space(15) & "Comando Annullato" & Chr(13)
			ScriviComandoStorico(TestoCmd,)
			CancellaComando()
		End If
		ScriviComandoStorico(Chr(13) & "Comando:       Crea Nuovo Progetto Draw3D" & Chr(13),)

		'Mostro il Dialog
		SFDialog.Title = "Crea Nuovo Progetto Draw3D"
		SFDialog.InitialDirectory = DirLav
		SFDialog.FileName = ""
		SFDialog.FilterIndex = 0
		If SFDialog.ShowDialog = System.Windows.Forms.DialogResult.OK Then

			' When the chosen file is the project already open, its connection is closed first.
			' The forced collection and finalizer wait let objects still holding the file finish,
			' so the delete below can go ahead.
			If NomeProgetto = SFDialog.FileName Then
				If cnn IsNot Nothing Then
					cnn.Close()
					cnn.Dispose()
					cnn = Nothing
				End If
				GC.Collect()
				GC.WaitForPendingFinalizers()
				NomeProgetto = ""
				SvuotaOggetti()
				refreshDraw()
			End If
			Cursor.Current = Cursors.WaitCursor
			Try
				NomeProgetto = SFDialog.FileName
				' An existing file at that path is deleted, so CreaDatabaseProgetto always starts
				' from a fresh file.
				If IO.File.Exists(NomeProgetto) Then
					IO.File.Delete(NomeProgetto)
				End If
				CreaDatabaseProgetto()
				' Lettura dei Dati e Disegno
				LeggiFile()
				AggiornaUltimiFile()
				refreshDraw()
				AggiornaDirLavDaProgettoCorrente()
			Catch
				MsgBox("Errore nella creazione del Nuovo Progetto Draw3D:" & Chr(13) & Chr(10) &
					SFDialog.FileName & Chr(13) & Chr(10) &
					Err.Description, vbOKOnly + vbCritical, "Crea Nuovo Progetto Draw3D")
			End Try
			Cursor.Current = Cursors.Default
		End If
		If NomeProgetto <> "" Then
			ScriviComandoStorico("Nome File:     " & NomeProgetto & Chr(13),)
		Else
			ScriviComandoStorico("Nome File:     Non specificato" & Chr(13),)
		End If
		If ComandoDisegno.Descr <> "" Then
			CancellaComando()
		End If
		' Calling this again is harmless. The current name is removed before it is re-added, so
		' the list never holds it twice.
		AggiornaUltimiFile()

	End Sub
	''' <summary>
	''' Keeps at most 10 recent projects, with the newest at the end and the oldest at index 0.
	''' Names are compared without regard to case. Example: with 10 entries that do not include the
	''' current project, the oldest one is dropped and the current one is appended, leaving 10. If
	''' the current project is already listed, it is only moved to the end.
	''' </summary>
	Public Sub AggiornaUltimiFile()
		Dim applist As StringCollection
		Dim i As Integer
		' Gestione cronologia ultimi file
		If String.IsNullOrEmpty(NomeProgetto) Then Exit Sub
		If My.Settings.UltimiFile Is Nothing Then My.Settings.UltimiFile = New StringCollection()
		applist = My.Settings.UltimiFile
		' Rimuove, se esiste, il corrente per poi accodarlo in testa
		For i = applist.Count - 1 To 0 Step -1
			If String.Equals(applist.Item(i), NomeProgetto, StringComparison.OrdinalIgnoreCase) Then
				applist.RemoveAt(i)
				Exit For
			End If
		Next
		Do Until applist.Count < 10
			applist.RemoveAt(0)
		Loop
		applist.Add(NomeProgetto)
		My.Settings.Save()
	End Sub
	''' <summary>
	''' Opens an existing project chosen by the user, loads and logs it, and updates the
	''' recent-files list and the working folder. On failure it returns to the no-project state.
	''' </summary>
	Public Sub ApriFileProgetto(OFDialog As OpenFileDialog)
		Dim TestoCmd As String

		If ComandoDisegno.Descr <> "" Then
			'Annullo il Comando
			TestoCmd = Space(15) & "Comando Annullato" & Chr(13)
			ScriviComandoStorico(TestoCmd,)
			CancellaComando()
		End If
		ScriviComandoStorico(Chr(13) & "Comando:       Apri Progetto Draw3D" & Chr(13),)

		'Mostro il Dialog
		OFDialog.Title = "Apri Progetto Draw3D"
		OFDialog.InitialDirectory = DirLav
		OFDialog.FileName = ""
		OFDialog.FilterIndex = 0
		If OFDialog.ShowDialog = System.Windows.Forms.DialogResult.OK Then
			Cursor.Current = Cursors.WaitCursor
			Try
				NomeProgetto = OFDialog.FileName
				' Lettura dei Dati e Disegno
				LeggiFile()
				ScriviComandoStorico("Nome File:     " & NomeProgetto & Chr(13),)
				' Any message left in MsgErr after reading is added to the history.
				If MsgErr <> "" Then
					ScriviComandoStorico(MsgErr,)
				End If
				AggiornaUltimiFile()
				refreshDraw()
				AggiornaDirLavDaProgettoCorrente()
			Catch
				MsgBox("Errore nella lettura del File/Progetto Draw3D:" & Chr(13) & Chr(10) &
					OFDialog.FileName & Chr(13) & Chr(10) &
					Err.Description, vbOKOnly + vbCritical, "Apri Progetto Draw3D")
				' Clearing the name and objects and closing the connection makes sure no
				' half-loaded project remains.
				NomeProgetto = ""
				SvuotaOggetti()
				If cnn IsNot Nothing Then
					cnn.Close()
					cnn.Dispose()
					cnn = Nothing
				End If
				' NomeProgetto is empty here, so this line shows only the error text.
				ScriviComandoStorico("Nome File:     " & NomeProgetto & Err.Description & Chr(13),)
			End Try
			Cursor.Current = Cursors.Default
		Else
			ScriviComandoStorico("Nome File:     Non specificato" & Chr(13),)
		End If

		If ComandoDisegno.Descr <> "" Then
			CancellaComando()
		End If

		' This also runs after a cancel; it does nothing unless a project is open.
		AggiornaUltimiFile()
	End Sub
	''' <summary>
	''' Saves a snapshot of the viewport as a PNG named after the project, for example Casa.db
	''' becomes Casa.png in DirFileImage. Any failure, including a zero-size viewport that Bitmap
	''' rejects, is silently ignored.
	''' </summary>
	Public Sub SalvaPreviewProgetto(viewport As PictureBox)
		If NomeProgetto <> "" Then
			Try
				Dim imagePath As String = System.IO.Path.Combine(DirFileImage, System.IO.Path.GetFileNameWithoutExtension(NomeProgetto) & ".png")

				Using bmp As New Bitmap(viewport.Width, viewport.Height)
					' DrawToBitmap renders the control's painted content at its current size.
					viewport.DrawToBitmap(bmp, New Rectangle(Point.Empty, viewport.Size))
					bmp.Save(imagePath, Imaging.ImageFormat.Png)
				End Using
			Catch
			End Try
		End If
	End Sub
	''' <summary>
	''' Makes the current project's folder the working folder and saves it in the settings, so the
	''' next file dialogs open there.
	''' </summary>
	Public Sub AggiornaDirLavDaProgettoCorrente()
		Dim pathFile As String
		Dim folder As String

		If String.IsNullOrWhiteSpace(NomeProgetto) Then Exit Sub

		pathFile = NomeProgetto

		If String.IsNullOrWhiteSpace(pathFile) Then Exit Sub

		folder = IO.Path.GetDirectoryName(pathFile)

		If String.IsNullOrWhiteSpace(folder) Then Exit Sub
		' A folder that no longer exists leaves DirLav unchanged.
		If Not IO.Directory.Exists(folder) Then Exit Sub

		DirLav = folder
		My.Settings.DirLav = DirLav
		My.Settings.Save()
	End Sub


End Module

Imports TORSALIN

Partial Module ModDraw3D

	' Attivazione del Software (menu "Attiva Software"): chiede il Codice di Licenza e lo invia al
	' Server delle Licenze (My.Settings.URL_Licenza). Il codice viene salvato in My.Settings.Licenza
	' solo se il Server lo accetta; altrimenti Licenza resta com'era.
	Public Sub AttivaSoftware()
		Dim Codice As String
		Dim Msg As String = ""
		Dim Accettata As Boolean

		Codice = Trim(InputBox("Inserire il Codice di Licenza di Draw3D:", "Attiva Software", ""))
		' Annullato o vuoto: nessuna richiesta
		If Codice = "" Then Exit Sub

		Cursor.Current = Cursors.WaitCursor
		Windows.Forms.Application.DoEvents()

		Accettata = VerificaLicenza(Codice, Msg)

		Cursor.Current = Cursors.Default
		Windows.Forms.Application.DoEvents()

		If Accettata = True Then
			My.Settings.Licenza = Codice
			My.Settings.Save()
			MsgBox("Codice di Licenza accettato." & Chr(13) & Chr(10) & Chr(13) & Chr(10) & "Draw3D è stato attivato.", MsgBoxStyle.Information + MsgBoxStyle.OkOnly, "Attiva Software")
		Else
			MsgBox(Msg, MsgBoxStyle.Critical + MsgBoxStyle.OkOnly, "Attiva Software")
		End If

	End Sub

	' Chiede al Server delle Licenze se il codice è valido, senza interfaccia.
	' Richiesta:  GET <URL_Licenza>?CodSoftware=Draw3D&Licenza=<codice>
	' Risposta:   "|Esito=OK|" codice accettato; "|Esito=KO|Messaggio=...|" codice rifiutato.
	' Restituisce True solo con Esito=OK; altrimenti False e in msg il testo da mostrare
	' (rifiuto del Server, Server che non risponde, errore).
	Public Function VerificaLicenza(codice As String, ByRef msg As String) As Boolean
		Dim RispWebText As String
		Dim Esito As String
		Dim Messaggio As String

		msg = ""

		Try
			' Parametri nella query string
			Dim baseUrl = My.Settings.URL_Licenza
			Dim requestUrl = baseUrl & If(baseUrl.Contains("?"), "&", "?") &
				"CodSoftware=" & Uri.EscapeDataString("Draw3D") & "&Licenza=" & Uri.EscapeDataString(codice)

			' User-Agent consigliato
			If Not NetClient.Http.DefaultRequestHeaders.UserAgent.Any() Then
				NetClient.Http.DefaultRequestHeaders.UserAgent.ParseAdd("Draw3D-Updater/1.0")
			End If

			Dim resp = NetClient.Http.GetAsync(requestUrl).ConfigureAwait(False).GetAwaiter().GetResult()
			resp.EnsureSuccessStatusCode()
			RispWebText = resp.Content.ReadAsStringAsync().ConfigureAwait(False).GetAwaiter().GetResult()

			Esito = CStr(Estrai_Valore("|Esito=", RispWebText))
			If Esito = "OK" Then
				Return True
			End If

			Messaggio = CStr(Estrai_Valore("|Messaggio=", RispWebText))
			msg = "Il Codice di Licenza non è stato accettato dal Server."
			If Messaggio <> "" Then
				msg = msg & Chr(13) & Chr(10) & Chr(13) & Chr(10) & Messaggio
			End If

		Catch Httpex As Net.Http.HttpRequestException
			msg = "Impossibile connettersi al Server." & Chr(13) & Chr(10) & Chr(13) & Chr(10) & Httpex.Message & Chr(13) & Chr(10) & Chr(13) & Chr(10) & "Assicurarsi di essere connessi a Internet oppure riprovare più tardi."
		Catch tex As Threading.Tasks.TaskCanceledException
			msg = "Connessione al server scaduta (timeout)." & Chr(13) & Chr(10) & "Riprovare più tardi."
		Catch ex As Exception
			msg = "Errore durante l'attivazione del software:" & Chr(13) & Chr(10) & ex.Message
		End Try

		Return False

	End Function

End Module

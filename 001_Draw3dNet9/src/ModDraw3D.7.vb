Option Explicit On
Option Infer Off
Imports TORSALIN
Imports TORSALIN.ModD3d25

Partial Module ModDraw3D

	''' <summary>
	''' Runs on every mouse move. Builds the cursor point from object snap, ortho or grid, shows
	''' live coordinates and updates the preview points of the active command. With no command
	''' active, a drag pans the view, and a Shift or Ctrl drag rotates it.
	''' </summary>
	Public Sub MouseSposta(X As Single, Y As Single, pic As PictureBox, dc As DrawContext, Optional scriviCoord As Boolean = False)

		' Copies of X and Y, because ortho may overwrite one of them. The view rotation below
		' still uses the raw X and Y.
		Dim xx As Single = X            ' Per lo SNAP (altrimenti non funziona)
		Dim yy As Single = Y            ' 24/02/2024

		Dim IntersectionPoint As Point3D = Nothing


		Dim Punto3D As Point3D = Nothing   ' Punto in coordinate reali

		' ------------------rev 0.09, converti coodinate schermo->mondo con OSNAP ------------------------
		Dim snapRisultatoTratteggioNone As New ModOsnap.RisultatoOsnap With {.Ok = False}
		Dim bestSnap As New ModOsnap.RisultatoOsnap
		' Starts as not Ok, so that when osnap is off the ortho and grid path below always runs.
		bestSnap = snapRisultatoTratteggioNone

		' ✅ L'osnap è disponibile SOLO se:
		'    1. Lista osnapEnabled non vuota
		'    2. Shift NON premuto
		'    3. dc è DCglobale (Model Space) - NO in PaperSpace
		'    4. C'è un comando di disegno attivo (Disegna* o Distanza)

		ModOsnap.osnapAttivo = (ModOsnap.osnapEnabled IsNot Nothing AndAlso
						   ModOsnap.osnapEnabled.Count > 0 AndAlso
						   Not My.Computer.Keyboard.ShiftKeyDown AndAlso
						   Object.ReferenceEquals(dc, ModD3d25.DCglobale) AndAlso
						   (ModD3d25.ComandoDisegno.Descr.StartsWith("Disegna") OrElse
							ModD3d25.ComandoDisegno.Descr.Contains("2Fase") OrElse
							ModD3d25.ComandoDisegno.Descr = "Distanza/Angolo" OrElse
							(ModD3d25.ComandoDisegno.Descr = "Sposta" OrElse ModD3d25.ComandoDisegno.Descr = "Copia" OrElse ModD3d25.ComandoDisegno.Descr = "Estrudi") AndAlso
							SetPointCardCmd <> ""))
		If ModOsnap.osnapAttivo Then

			' ✅ Assicurati che gli oggetti su grid siano registrati prima di cercare snap
			ModOsnap.EnsureOggettiPerSnap()

			bestSnap = ModOsnap.TrovaPuntoOsnap(xx, yy)
			' Stored even when nothing was found, so any reader of UltimoSnap sees the result of
			' this move and not an older one.
			ModOsnap.UltimoSnap = bestSnap

			If bestSnap.Ok Then
				' 1) metti la "matita" sul punto snappato ===SNAP POINT====
				dc.posCursore = bestSnap.Punto2D       ' usa il punto 2D dello snap come PCorr (screen) - così il resto della logica non cambia
				' 2) e estrai subito il punto 3D reale per agganciarlo dopo
				Punto3D = bestSnap.Punto3D
			End If
		Else
			' ⚠️ Osnap NON disponibile: resetta stato snap
			Dim snapReset As New ModOsnap.RisultatoOsnap With {.Ok = False}
			' Cleared so a snap marker from an earlier move is not kept once snapping is
			' unavailable.
			ModOsnap.UltimoSnap = snapReset
		End If
		' ------------------rev 0.09, converti coodinate schermo->mondo senza OSNAP ------------------------
		If Not bestSnap.Ok Then
			Dim descrComando As String = ModD3d25.ComandoDisegno.Descr
			If descrComando.StartsWith("Disegna") OrElse
				 descrComando.StartsWith("Importa") OrElse descrComando.Contains("2Fase") OrElse descrComando = "Distanza/Angolo" OrElse
				 SetPointCardCmd <> "" Then    ' disegna e nuova is che parte da punto esistente quota

				' Only after the first click, because ComandoDisegno.Punto1 is the anchor.
				' Example: anchor on screen at (100,100), cursor at (140,110): DifX 40 >= DifY 10,
				' so the cursor becomes (140,100). A tie is treated as horizontal.
				If dc.Ortho AndAlso Not dc.isDragging AndAlso clickSin > 0 Then
					'-  Se è attivo l'Ortogonale forzo i 2 punti: ortoRuotato e Pcorr ad essere verticali o orizzontali
					'-   In base alla distanza maggiore tra  quella ortoRuotato-Pcorr rispetto a 0
					Dim ortoRuotato As System.Drawing.PointF = Proietta(Ruota3Dglobale(ComandoDisegno.Punto1, dc), dc)

					Dim DifX As Single = Math.Abs(xx - ortoRuotato.X)
					Dim DifY As Single = Math.Abs(yy - ortoRuotato.Y)

					If DifX >= DifY Then ' Orizzontale
						yy = ortoRuotato.Y
					Else ' Verticale
						xx = ortoRuotato.X
					End If
				End If
				' ------------------------------------------------------------------------------
				If dc.MuoviOnGrid AndAlso Not dc.isDragging Then
					dc.posCursore = SnapToGrid(xx, yy)         ' 0.08
				Else
					dc.posCursore = New System.Drawing.PointF(xx, yy)
				End If
			Else
				' Other commands take the raw cursor, with no ortho or grid.
				dc.posCursore = New System.Drawing.PointF(xx, yy)
			End If

		End If


		If bestSnap.Ok Then
			' A snap hit supplies its own 3D point, which is used directly instead of deriving one
			' from the 2D cursor.
			If Punto3D IsNot Nothing Then
				IntersectionPoint = Punto3D
			Else
				IntersectionPoint = ModD3d25.InvertiCoordinate(dc.posCursore.X, dc.posCursore.Y)
			End If
		Else
			IntersectionPoint = ModD3d25.InvertiCoordinate(dc.posCursore.X, dc.posCursore.Y)
		End If
		pic.Invalidate()

		If scriviCoord Then
			' Cleared first, so fields do not keep old values when no point is found.
			FrmDraw.TxtX.Text = ""
			FrmDraw.TxtY.Text = ""
			FrmDraw.TxtZ.Text = ""
			FrmDraw.TxtL.Text = ""
			FrmDraw.TxtDX.Text = ""
			FrmDraw.TxtDY.Text = ""

			If IntersectionPoint IsNot Nothing Then
				FrmDraw.TxtX.Text = Format(IntersectionPoint.X, "0.00")
				FrmDraw.TxtY.Text = Format(IntersectionPoint.Y, "0.00")
				FrmDraw.TxtZ.Text = Format(IntersectionPoint.Z, "0.00")

				If ModD3d25.ComandoDisegno.Descr <> "" Then
					' Length and deltas need Punto1, which exists only after the first click.
					' Example: Punto1 (0,0,0) and cursor (3,4,0) give L "5.00", DX "3.00" and DY
					' "4.00".
					If clickSin > 0 Then
						FrmDraw.TxtL.Text = Format(ModD3d25.Distanza(ModD3d25.ComandoDisegno.Punto1, IntersectionPoint), "0.00")
						FrmDraw.TxtDX.Text = Format(IntersectionPoint.X - ModD3d25.ComandoDisegno.Punto1.X, "0.00")        ' Qua va Punto1 nuova ed esistente, anche nel caso Estrudi il ComandoDisegno.Punto1 è il punto di partenza  
						FrmDraw.TxtDY.Text = Format(IntersectionPoint.Y - ModD3d25.ComandoDisegno.Punto1.Y, "0.00")
					End If
				End If
			End If
		End If

		If ModD3d25.ComandoDisegno.Descr <> "" And ModD3d25.ComandoDisegno.Descr <> "Evidenzia" Then
			' Qua aggiorna coordinate in Sposta, Estendi, Taglia, Estrudi
			If ModD3d25.ComandoDisegno.Descr = "Specchio2Fase" AndAlso clickSin = 2 OrElse ModD3d25.ComandoDisegno.Descr = "Proprietà2Fase" Then
				Exit Sub
			Else
				If IntersectionPoint IsNot Nothing Then
					FrmDraw.TxtComando.Text = Format(IntersectionPoint.X, "0.00") & ";" & Format(IntersectionPoint.Y, "0.00") & ";" & Format(IntersectionPoint.Z, "0.00")
				End If

			End If

		End If


		'qui ha già  ModD3d25.ComandoDisegno.Punto1
		Select Case ModD3d25.ComandoDisegno.Descr


			Case "", "Evidenzia"
				If dc.isDragging Then
					' Shift rotates about dc.X0 and dc.Y0, Ctrl about the picture centre. The
					' plain drag passes False to RuotaSistema.
					Dim anglePan As New System.Nullable(Of Single)
					Dim centerPan As New System.Nullable(Of Single)
					Dim centerEye As New PointF(FrmDraw.PictureBox1.Width / 2, FrmDraw.PictureBox1.Height / 2)

					If dc.shiftPressed Then
						anglePan = dc.X0
						centerPan = dc.Y0
						RuotaSistema(X, Y, anglePan, centerPan, dc)
					ElseIf dc.ctrlPressed Then
						anglePan = centerEye.X
						centerPan = centerEye.Y
						RuotaSistema(X, Y, anglePan, centerPan, dc)
					Else
						anglePan = centerEye.X
						centerPan = centerEye.Y
						RuotaSistema(X, Y, anglePan, centerPan, dc, False)
					End If
				End If


			Case "Zoom Area", "Disegna Linea", "Disegna Polilinea", "Disegna Superficie", "Disegna Cerchio",
			 "Disegna Arco", "Disegna Cubo",
			 "Disegna Sfera", "Disegna Cilindro", "Disegna Piramide",
			 "Disegna Cono", "Disegna Parallelepipedo", "Distanza/Angolo",
				 "Disegna Quota"    ' 0.20

				If clickSin >= 1 Then
					If IntersectionPoint IsNot Nothing Then

						If ModD3d25.ComandoDisegno.Descr = "Disegna Arco" Then   'serve ad impedire che l'arco si deformi
							' The first click fixes Punto2, and later moves only change Punto3, so
							' points already picked stay put.
							If clickSin = 1 Then
								ModD3d25.ComandoDisegno.Punto2 = IntersectionPoint
							Else
								ModD3d25.ComandoDisegno.Punto3 = IntersectionPoint
							End If
						Else
							ModD3d25.ComandoDisegno.Punto2 = IntersectionPoint
							If ModD3d25.ComandoDisegno.Descr = "Disegna Cerchio" OrElse ModD3d25.ComandoDisegno.Descr = "Disegna Sfera" OrElse
									ModD3d25.ComandoDisegno.Descr = "Disegna Cilindro" OrElse ModD3d25.ComandoDisegno.Descr = "Disegna Piramide" OrElse
										ModD3d25.ComandoDisegno.Descr = "Disegna Cono" OrElse ModD3d25.ComandoDisegno.Descr = "Disegna Parallelepipedo" Then   '0.24

								' Shows the Punto1 to Punto2 distance as the live value for these
								' solids.
								FrmDraw.TxtComando.Text = Format(ModD3d25.Distanza(ModD3d25.ComandoDisegno.Punto1, ModD3d25.ComandoDisegno.Punto2), "0.00")
							End If
						End If
						pic.Invalidate()

					End If
				End If


			Case "Sposta", "Copia", "Estrudi"

				'   1-                        Qui aggiorna il punto2, quando il prgramma mi chiede..Punto2...
				If IntersectionPoint Is Nothing OrElse (clickSin <> 1 AndAlso SetPointCardCmd <> "1" AndAlso SetPointCardCmd <> "2") Then Exit Select
				ComandoDisegno.Punto2 = IntersectionPoint

				'0.24

				If SetPointCardCmd = "2" AndAlso CardCmd.TabControl1.SelectedIndex = 1 Then

					' A field that is not numeric counts as 0.
					Dim punto1X As Single = If(IsNumeric(CardCmd.TxtX1.Text), CSng(CardCmd.TxtX1.Text), 0)
					Dim punto1Y As Single = If(IsNumeric(CardCmd.TxtY1.Text), CSng(CardCmd.TxtY1.Text), 0)
					Dim punto1Z As Single = If(IsNumeric(CardCmd.TxtZ1.Text), CSng(CardCmd.TxtZ1.Text), 0)
					ComandoDisegno.Punto1 = New Point3D(punto1X, punto1Y, punto1Z)
					Redraw = True  ' <--- perche dimentica il punto 1
					' The "2Fase" name lasts only during the DoEvents repaint. It is set back
					' below whenever SetPointCardCmd is "2".
					ComandoDisegno.Descr = CardCmd.lblCmd.Text & "2Fase"
				End If

				pic.Invalidate()
				' Lets the pending repaint run now, while Descr still carries the temporary name.
				Application.DoEvents()    ' qui CardCmd è visibile
				If SetPointCardCmd = "2" Then
					ComandoDisegno.Descr = CardCmd.lblCmd.Text
				End If

			Case "Disegna Poliedro", "Cancella", "Ruota", "Specchio", "Stira", "Scala", "Estendi", "Taglia", "Proprietà", "Esplodi" _
								, "Copia Negli Appunti", "Specchio2Fase", "Stira2Fase", "Porta Avanti",
								"Porta Indietro", "Porta in Primo Piano", "Porta in Secondo Piano", "Porta a Piano 0", "Nascondi", "Mostra Intersezioni"
				If clickSin = 1 Then
					If IntersectionPoint Is Nothing Then Exit Select
					ModD3d25.ComandoDisegno.Punto2 = IntersectionPoint

					' Only the second phase of these commands requests a full redraw.
					If (ModD3d25.ComandoDisegno.Descr.Contains("2Fase")) Then Redraw = True

					pic.Invalidate()

				End If
			Case "Incolla Dagli Appunti"
				If clickSin = 1 Then							  'tasto sx premuto
					If IntersectionPoint Is Nothing Then Exit Select
					' Paste moves Punto1, the insertion point, with the cursor.
					ModD3d25.ComandoDisegno.Punto1 = IntersectionPoint
					Redraw = True
					pic.Invalidate()
				End If
			Case "Disegna OggettoComposto"		 ' 0.21
				If clickSin = 2 Then							  'tasto sx premuto  ' 0.2
					If IntersectionPoint Is Nothing Then Exit Select
					ModD3d25.ComandoDisegno.Punto3 = IntersectionPoint
					Redraw = True

					pic.Invalidate()
				End If
			Case "Scala2Fase"
				If clickSin = 1 Then                            'click sinistro premuto
					If IntersectionPoint Is Nothing Then Exit Select
					ModD3d25.ComandoDisegno.Punto2 = IntersectionPoint
					FrmDraw.TxtComando.Text = Format(ModD3d25.Distanza(ModD3d25.ComandoDisegno.Punto1, ModD3d25.ComandoDisegno.Punto2), "0.00")
					Redraw = True

					pic.Invalidate()
				End If
			Case "Estendi2Fase", "Taglia2Fase"
				If clickSin = 1 Then
					If IntersectionPoint Is Nothing Then Exit Select

					' The preview is recomputed only when the point has changed, not on every
					' mouse move.
					If ModD3d25.ComandoDisegno.Punto2 <> IntersectionPoint Then

						' Sono nella 2a fase e il punto è cambiato
						ModD3d25.ComandoDisegno.Punto2 = IntersectionPoint

						If ModD3d25.ComandoDisegno.Descr = "Estendi2Fase" Then
							ModEstendiTaglia.AggiornaPreviewEstendiFinestra(dc)
						Else
							ModEstendiTaglia.AggiornaPreviewTagliaFinestra(dc)
						End If
						Redraw = True
						pic.Invalidate()
					End If
				End If

			Case "Ruota2Fase"
				If clickSin = 1 Then
					If IntersectionPoint IsNot Nothing Then

						ModD3d25.ComandoDisegno.Punto2 = IntersectionPoint   ' propongo angolo A Punto3  per Ruota3Punti
						' in Descrizione angolo rispetto Asse in Rad

						Dim Descrizione As String = ""
						Dim angoloCWrad As Double
						angoloCWrad = ModD3d25.DetAngoloRadP1P2eAsse(ModD3d25.ComandoDisegno.Punto1, ModD3d25.ComandoDisegno.Punto2, Descrizione)

						' Radians to degrees. Example: π/2 shows "90.00".
						FrmDraw.TxtComando.Text = Format(angoloCWrad * 180 / Math.PI, "0.00")       ' 0.25 angoloDEG angolo visualizzato >>> angoloCWrad* 180 / Math.Pi


						Redraw = True
						pic.Invalidate()
					End If
				End If

		End Select


	End Sub


End Module

' Draws a hover info box for the 3D object under the last recorded mouse position.
' DisegnaRiquadroInfo hit-tests the projected faces in FacceVisibili and climbs from the hit
' face's source object to its topmost composite parent. It projects that object's points through
' DCglobale to decide whether a vertex or an edge lies under the cursor, then builds type-specific
' text lines. EvidenziaHoverInfo draws the highlight, and a semi-transparent box is laid out near
' the cursor and kept inside the drawing area. GetVerticiOggetto supplies the key points per type,
' while VerticiEsterniOggetto returns deduplicated outline points.
Partial Public Module ModD3d25
#Region "Filo di Ariana"
	''' <summary>
	''' Reads lastPosInfo, DCglobale and FacceVisibili and draws on DCglobale.Output, so it must run
	''' after the visible faces have been projected into Punti2D for the current view.
	''' </summary>
	Private Sub DisegnaRiquadroInfo()
		' A NaN coordinate means no mouse position is recorded, so nothing is drawn.
		If Single.IsNaN(lastPosInfo.X) OrElse Single.IsNaN(lastPosInfo.Y) Then Return
		With DCglobale
			' The clip rectangle starts at the origin and has the size of the drawing area; every
			' later placement of the box is clamped against it.
			Dim g As Graphics = .Output, clipRect As New Rectangle(0, 0, .area.Width, .area.Height)
			Dim mousePos As PointF = lastPosInfo, objInfo As Faccia3D = Nothing
			' Pick tolerances in pixels; both are compared as squares, so 2 px becomes a threshold
			' of 4.
			Dim selVertPx As Single = 2.0F, selBordoPx As Single = 2.0F
			' The first face in FacceVisibili order whose outline touches the hit square wins, so
			' list order decides between overlapping faces.
			For Each f As Faccia3D In FacceVisibili
				If f IsNot Nothing AndAlso f.Punti2D IsNot Nothing AndAlso f.OggettoOrigine IsNot Nothing AndAlso f.Punti2D.Length >= 2 Then
					' Lines, polylines and transparent arcs are tested as open paths, so the
					' segment from the last point back to the first does not count as a hit.
					Dim closed As Boolean = True
					Select Case True
						Case TypeOf f.OggettoOrigine Is Linea
							closed = False
						Case TypeOf f.OggettoOrigine Is Polilinea
							closed = False
						Case TypeOf f.OggettoOrigine Is Arco AndAlso f.Campitura = "Trasparente"
							closed = False
					End Select
					' Hit square of 10 x 10 px centred on the cursor, e.g. mouse (100, 50) gives
					' (95, 45)-(105, 55).
					Dim hitRectF As RectangleF = RectangleF.FromLTRB(mousePos.X - 5.0F, mousePos.Y - 5.0F, mousePos.X + 5.0F, mousePos.Y + 5.0F)
					If PoligonoIntersecaRettangolo(f.Punti2D, hitRectF, closed) Then
						objInfo = f
						Exit For
					End If
				End If
			Next
			If objInfo IsNot Nothing Then
				Dim root As IOggettoDraw = objInfo.OggettoOrigine
				If root Is Nothing Then Return
				' Follows IdOggettoPadre upward until -1, so the info describes the outermost
				' composite rather than the part that was hit.
				Dim baseObj As IOggettoDraw = root, parentId As Integer = baseObj.IdOggettoPadre, depth As Integer = 0
				Do While parentId <> -1
					depth += 1
					' The 100-step cap ends the climb if the parent chain loops.
					If depth >= 100 Then Exit Do
					Dim p As IOggettoDraw = TrovaOggettoPerTipoEId("OggettiComposti", parentId)
					' A parent id that resolves to nothing stops the climb at the last object
					' found.
					If p Is Nothing Then Exit Do
					baseObj = p
					parentId = p.IdOggettoPadre
				Loop
				' Points come from the top object, so for a composite this is only its Centro; an
				' empty list draws neither highlight nor box.
				Dim vertici3D As List(Of Point3D) = GetVerticiOggetto(baseObj)
				If vertici3D Is Nothing OrElse vertici3D.Count = 0 Then Return
				Dim vert2D As New List(Of PointF)(vertici3D.Count)
				For Each v3 As Point3D In vertici3D
					' Each point gets the global rotation and then projection, so it lands in the
					' same pixel space as mousePos.
					vert2D.Add(Proietta(Ruota3Dglobale(v3, DCglobale), DCglobale))
				Next
				Dim isVertSel As Boolean = False, isBordoSel As Boolean = False
				Dim idx1 As Integer = -1, idx2 As Integer = -1
				For i As Integer = 0 To vert2D.Count - 1
					Dim dxV As Single = mousePos.X - vert2D(i).X, dyV As Single = mousePos.Y - vert2D(i).Y
					' Squared distance avoids a square root, e.g. vertex (101, 51) against mouse
					' (100, 50) gives 1+1=2 ≤ 4 and is selected; the first vertex in list order
					' within range wins.
					If dxV * dxV + dyV * dyV <= (selVertPx * selVertPx) Then
						isVertSel = True
						idx1 = i
						Exit For
					End If
				Next
				If Not isVertSel Then
					' Every pair i<j is tested, not only consecutive points, so a segment between
					' non-adjacent vertices can also be picked; the result of
					' DistanzaPuntoSegmento is compared against the squared threshold.
					Dim soglia As Single = selBordoPx * selBordoPx, bestDistSq As Single = Single.MaxValue
					Dim bestIdx1 As Integer = -1, bestIdx2 As Integer = -1
					For i As Integer = 0 To vert2D.Count - 2
						For j As Integer = i + 1 To vert2D.Count - 1
							Dim dx As Single = vert2D(j).X - vert2D(i).X, dy As Single = vert2D(j).Y - vert2D(i).Y
							' Pairs that project onto the same pixel have no usable segment and
							' are skipped.
							If dx * dx + dy * dy < 0.000001F Then Continue For
							Dim distSq As Single = DistanzaPuntoSegmento(mousePos, vert2D(i), vert2D(j))
							If distSq < bestDistSq Then
								bestDistSq = distSq : bestIdx1 = i : bestIdx2 = j
								' The search stops at the first pair within the threshold, which
								' is not necessarily the nearest pair overall.
								If bestDistSq <= soglia Then Exit For
							End If
						Next
						If bestDistSq <= soglia Then Exit For
					Next
					If bestDistSq <= soglia Then
						isBordoSel = True
						idx1 = bestIdx1 : idx2 = bestIdx2
					End If
				End If
				Dim infoLines As New List(Of String), tipo As String = baseObj.GetType().Name, id As Integer = baseObj.ID
				infoLines.Add($"{tipo} #{id}")
				' Coordinates are formatted to two decimals and separated by semicolons.
				Dim formatPointInfo As Func(Of Point3D, String) = Function(p As Point3D) $"({p.X:0.00}; {p.Y:0.00}; {p.Z:0.00})"
				Dim originePos As Single = 0.0F
				' Cerchio, Sfera and Cilindro always show their own properties; every other type
				' shows the selected vertex, the selected edge, or a vertex list.
				Select Case True
					Case TypeOf baseObj Is Cerchio
						With CType(baseObj, Cerchio)
							infoLines.Add($"Centro: {formatPointInfo(.Centro)}")
							infoLines.Add("Raggio: " & .Raggio.ToString("0.00"))
							infoLines.Add("Alfa:   " & .Alfa.ToString("0.00"))
							infoLines.Add("Beta:   " & .Beta.ToString("0.00"))
							infoLines.Add("Gamma:  " & .Gamma.ToString("0.00"))
							infoLines.Add("---- Piano/Order: " & .ZOrder.ToString())
							infoLines.Add("---- Bordi")
							infoLines.Add("Colore:      " & ColorToString(.ColoreLinea))
							infoLines.Add("Spessore:    " & .SpessoreLinea.ToString())
							infoLines.Add("TipoLinea:   " & .TipoLinea)
							infoLines.Add("---- Riempimento")
							infoLines.Add("Campitura:   " & .Campitura)
							If .Campitura = "Opaco" Then infoLines.Add("Colore:      " & ColorToString(.ColoreRifObj))
							If .Campitura = "Immagine" Then infoLines.Add("Immagine:    " & .Immagine)
						End With
					Case TypeOf baseObj Is Sfera
						With CType(baseObj, Sfera)
							infoLines.Add($"Centro: {formatPointInfo(.Centro)}")
							infoLines.Add("Raggio: " & .Raggio.ToString("0.00"))
							infoLines.Add("---- Piano/Order: " & .ZOrder.ToString())
							infoLines.Add("---- Riempimento")
							infoLines.Add("Campitura:   " & .Campitura)
							If .Campitura = "Opaco" Then infoLines.Add("Colore:      " & ColorToString(.ColoreRifObj))
							If .Campitura = "Immagine" Then infoLines.Add("Immagine:    " & .Immagine)
						End With
					Case TypeOf baseObj Is Cilindro
						With CType(baseObj, Cilindro)
							infoLines.Add($"P1: {formatPointInfo(.Punto1)}")
							infoLines.Add($"P2: {formatPointInfo(.Punto2)}")
							infoLines.Add("Raggio: " & .Raggio.ToString("0.00"))
							infoLines.Add("---- Piano/Order: " & .ZOrder.ToString())
							infoLines.Add("---- Basi")
							infoLines.Add("Colore Inf: " & ColorToString(.ColoreBaseInferiore))
							infoLines.Add("Colore Sup: " & ColorToString(.ColoreBaseSuperiore))
							infoLines.Add("---- Lati")
							infoLines.Add("Colore:     " & ColorToString(.ColoreRifObj))
							infoLines.Add("---- Riempimento")
							infoLines.Add("Campitura:  " & .Campitura)
							If .Campitura = "Immagine" Then infoLines.Add("Immagine:   " & .Immagine)
						End With
					Case Else
						' A selected vertex shows only its 3D coordinates, numbered from 1.
						If isVertSel AndAlso idx1 >= 0 Then
							infoLines.Add($"P{idx1 + 1}: {formatPointInfo(vertici3D(idx1))}")
						ElseIf isBordoSel AndAlso idx1 >= 0 AndAlso idx2 >= 0 AndAlso idx1 < vertici3D.Count AndAlso idx2 < vertici3D.Count Then
							infoLines.Add($"P{idx1 + 1}: {formatPointInfo(vertici3D(idx1))}")
							infoLines.Add($"P{idx2 + 1}: {formatPointInfo(vertici3D(idx2))}")
							infoLines.Add("----")
							infoLines.Add("Piano/Order: " & objInfo.ZOrder.ToString())
							infoLines.Add("Lunghezza:   " & Distanza(vertici3D(idx1), vertici3D(idx2)).ToString("0.00"))
							originePos = DetAngoloRadP1P2eAsse(vertici3D(idx1), vertici3D(idx2), "")
							infoLines.Add("Angolo:      " & (originePos * 180 / Math.PI).ToString("0.00") & "°")
							infoLines.Add("----")
							infoLines.Add("Colore:      " & ColorToString(objInfo.ColBordo))
							infoLines.Add("Spessore:    " & objInfo.Spessore.ToString())
							infoLines.Add("TipoLinea:   " & objInfo.TipoTratteggio)
						Else
							' The list is limited to roughly half the area height. E.g. height 600
							' gives 300, and a line spacing of 14 gives floor(288/14)=20. With 50
							' vertices an ellipsis is needed, so 18 points plus "..." are listed.
							Using fontContaVertici As New Font("Courier New", 9.0F, FontStyle.Regular)
								Dim paddingInfo As Integer = 6, lineSpacingInfo As Single = g.MeasureString("Ag", fontContaVertici).Height
								Dim maxInfoHeight As Integer = Math.Max(40, CInt(clipRect.Height * 0.5F))
								Dim maxVertsInfo As Integer = CInt(Math.Floor((maxInfoHeight - 2 * paddingInfo) / lineSpacingInfo))
								' When fewer than two lines fit, the estimate falls back to 10.
								If maxVertsInfo < 2 Then maxVertsInfo = 10
								Dim tn As Integer = vertici3D.Count, needsEllipsis As Boolean = (tn > maxVertsInfo - 1), maxPointsActual As Integer = maxVertsInfo - 1 - If(needsEllipsis, 1, 0)
								If maxPointsActual < 1 Then maxPointsActual = 1
								Dim numPointsToDraw As Integer = Math.Min(tn, maxPointsActual)
								For i As Integer = 0 To numPointsToDraw - 1
									infoLines.Add($"P{i + 1}: {formatPointInfo(vertici3D(i))}")
								Next
								If tn > numPointsToDraw Then infoLines.Add("...")
							End Using
						End If
						' With nothing selected, lines and polylines get length and stroke details
						' and other types get border and fill details, all read from the hovered
						' face.
						If Not isVertSel AndAlso Not isBordoSel Then
							If TypeOf baseObj Is Linea OrElse TypeOf baseObj Is Polilinea Then
								infoLines.Add("----")
								infoLines.Add("Piano/Order: " & objInfo.ZOrder.ToString())
								If TypeOf baseObj Is Linea Then
									' GetVerticiOggetto always returns two points for a Linea, so
									' indices 0 and 1 exist.
									infoLines.Add("Lunghezza:   " & Distanza(vertici3D(0), vertici3D(1)).ToString("0.00"))
									originePos = DetAngoloRadP1P2eAsse(vertici3D(0), vertici3D(1), "")
									infoLines.Add("Angolo:      " & (originePos * 180 / Math.PI).ToString("0.00") & "°")
								ElseIf TypeOf baseObj Is Polilinea Then
									Dim totLenPoly As Single = 0
									' Sums consecutive segments with no closing segment, e.g.
									' (0,0,0),(3,0,0),(3,4,0) gives 3+4=7.
									For k As Integer = 0 To vertici3D.Count - 2
										totLenPoly += Distanza(vertici3D(k), vertici3D(k + 1))
									Next
									infoLines.Add("Lunghezza:   " & totLenPoly.ToString("0.00"))
								End If
								infoLines.Add("----")
								infoLines.Add("Colore:      " & ColorToString(objInfo.ColBordo))
								infoLines.Add("Spessore:    " & objInfo.Spessore.ToString())
								infoLines.Add("TipoLinea:   " & objInfo.TipoTratteggio)
							Else
								infoLines.Add("---- Piano/Order: " & objInfo.ZOrder.ToString())
								infoLines.Add("---- Bordi")
								infoLines.Add("Colore:      " & ColorToString(objInfo.ColBordo))
								infoLines.Add("Spessore:    " & objInfo.Spessore.ToString())
								infoLines.Add("TipoLinea:   " & objInfo.TipoTratteggio)
								infoLines.Add("---- Riempimento")
								infoLines.Add("Campitura:   " & objInfo.Campitura)
								' The fill colour is listed only for "Opaco" and the image file
								' only for "Immagine".
								If objInfo.Campitura = "Opaco" Then infoLines.Add("Colore:      " & ColorToString(objInfo.Colore))
								If objInfo.Campitura = "Immagine" Then infoLines.Add("Immagine:    " & objInfo.fileImmagine)
							End If
						End If
				End Select
				' The highlight is drawn before the box, so the box paints over any part of it
				' that overlaps.
				EvidenziaHoverInfo(baseObj, isVertSel, idx1, isBordoSel, idx2, vert2D)
				Using fontTesto As New Font("Courier New", 9.0F, FontStyle.Regular)
					' The box sits 14 px from the cursor and has 6 px of inner padding; the line
					' height is measured from "Ag" in the body font.
					Dim padding As Integer = 6, offset As Integer = 14, lineSpacing As Single = g.MeasureString("Ag", fontTesto).Height, maxLineWidth As Single = 0.0F
					For Each rigaInfo As String In infoLines
						Dim sz As SizeF = g.MeasureString(rigaInfo, fontTesto)
						If sz.Width > maxLineWidth Then maxLineWidth = sz.Width
					Next
					' Width follows the widest text line plus padding, with a minimum of 120 px.
					Dim infoW As Integer = CInt(Math.Ceiling(maxLineWidth)) + 2 * padding
					If infoW < 120 Then infoW = 120
					' Height is capped at half the area height but never below 40 px.
					Dim maxInfoH As Integer = Math.Max(40, CInt(clipRect.Height * 0.5F))
					Dim workH As Integer = CInt(Math.Ceiling(infoLines.Count * lineSpacing)) + 2 * padding
					If workH > maxInfoH Then workH = maxInfoH
					Dim mouseXi As Integer = CInt(mousePos.X), mouseYi As Integer = CInt(mousePos.Y)
					' Free space below and above the cursor, after the offset and a 2 px margin,
					' clamped to zero.
					Dim spazioBassoMouse As Integer = clipRect.Bottom - 2 - (mouseYi + offset)
					Dim spazioAltoMouse As Integer = mouseYi - offset - (clipRect.Top + 2)
					If spazioBassoMouse < 0 Then spazioBassoMouse = 0
					If spazioAltoMouse < 0 Then spazioAltoMouse = 0
					Dim drawBelowMouse As Boolean = True
					' The box moves above only when it does not fit below and there is more room
					' above.
					If spazioBassoMouse < workH AndAlso spazioAltoMouse > spazioBassoMouse Then drawBelowMouse = False
					Dim usableH As Integer = workH
					If drawBelowMouse Then
						usableH = Math.Min(usableH, Math.Min(maxInfoH, spazioBassoMouse))
						' If the chosen side leaves under 40 px and the other side is larger, the
						' box switches sides.
						If usableH < 40 AndAlso spazioAltoMouse > spazioBassoMouse Then
							drawBelowMouse = False
							usableH = Math.Min(Math.Min(maxInfoH, CInt(clipRect.Height * 0.5F)), spazioAltoMouse)
							If usableH < 40 Then usableH = Math.Min(workH, maxInfoH)
						End If
					Else
						usableH = Math.Min(usableH, Math.Min(maxInfoH, spazioAltoMouse))
						If usableH < 40 AndAlso spazioBassoMouse > spazioAltoMouse Then
							drawBelowMouse = True
							usableH = Math.Min(Math.Min(maxInfoH, CInt(clipRect.Height * 0.5F)), spazioBassoMouse)
							If usableH < 40 Then usableH = Math.Min(workH, maxInfoH)
						End If
					End If
					' The usable height ends up between 40 px and maxInfoH.
					If usableH < 40 Then usableH = 40
					If usableH > maxInfoH Then usableH = maxInfoH
					' At least two lines are kept, so the heading and an ellipsis always fit.
					Dim maxVertsToShow As Integer = CInt(Math.Floor((usableH - 2 * padding) / lineSpacing))
					If maxVertsToShow < 2 Then maxVertsToShow = 2
					Dim linesForActualDraw As New List(Of String)
					If infoLines.Count <= maxVertsToShow Then
						linesForActualDraw.AddRange(infoLines)
					Else
						linesForActualDraw.Add(infoLines(0))
						If maxVertsToShow = 2 Then
							linesForActualDraw.Add("...")
						Else
							For i As Integer = 1 To Math.Min(infoLines.Count - 1, maxVertsToShow - 2)
								linesForActualDraw.Add(infoLines(i))
							Next
							linesForActualDraw.Add("...")
						End If
					End If
					Dim finalInfoH As Integer = CInt(Math.Ceiling(linesForActualDraw.Count * lineSpacing)) + 2 * padding
					If finalInfoH > maxInfoH Then finalInfoH = maxInfoH
					' The box starts to the right of the cursor and flips to the left if it would
					' cross the right margin.
					Dim x As Integer = mouseXi + offset, y As Integer
					If drawBelowMouse Then
						y = mouseYi + offset
						' If the box does not fit below, it is placed above the cursor.
						If y + finalInfoH > clipRect.Bottom - 2 Then y = mouseYi - offset - finalInfoH
					Else
						y = mouseYi - offset - finalInfoH
						If y < clipRect.Top + 2 Then y = mouseYi + offset
					End If
					If x + infoW > clipRect.Right - 2 Then x = mouseXi - offset - infoW
					' The final clamps keep the box inside a 2 px margin; right and bottom run
					' last, so they decide the position when the box is larger than the area.
					If x < clipRect.Left + 2 Then x = clipRect.Left + 2
					If y < clipRect.Top + 2 Then y = clipRect.Top + 2
					If x + infoW > clipRect.Right - 2 Then x = clipRect.Right - infoW - 2
					If y + finalInfoH > clipRect.Bottom - 2 Then y = clipRect.Bottom - finalInfoH - 2
					Dim infoRect As New Rectangle(x, y, infoW, finalInfoH)
					' Alpha 150 keeps the drawing visible under the box.
					Using bg As New SolidBrush(Color.FromArgb(150, Color.LightGoldenrodYellow))
						g.FillRectangle(bg, infoRect)
					End Using
					g.DrawRectangle(Pens.Black, infoRect)
					' The header strip is one line plus half the padding, limited to the box
					' interior.
					Dim obbligoH As Integer = CInt(Math.Ceiling(lineSpacing)) + (padding \ 2)
					If obbligoH > infoRect.Height - 2 Then obbligoH = infoRect.Height - 2
					Dim obbligoRect As Rectangle = New Rectangle(infoRect.X + 1, infoRect.Y + 1, infoRect.Width - 2, obbligoH)
					Using obbligoBg As New SolidBrush(Color.LightBlue)
						g.FillRectangle(obbligoBg, obbligoRect)
					End Using
					Dim currentY As Single = infoRect.Y + padding
					For j As Integer = 0 To linesForActualDraw.Count - 1
						' Because finalInfoH may be capped, lines that would cross the bottom
						' padding are not drawn.
						If currentY + lineSpacing > infoRect.Bottom - padding Then Exit For
						If j = 0 Then
							' Only the heading uses Segoe UI, drawn over the blue strip.
							Using fontIntestazione As New Font("Segoe UI", 9.0F, FontStyle.Regular)
								g.DrawString(linesForActualDraw(j), fontIntestazione, Brushes.Black, infoRect.X + padding, currentY)
							End Using
						Else
							g.DrawString(linesForActualDraw(j), fontTesto, Brushes.Black, infoRect.X + padding, currentY)
						End If
						currentY += lineSpacing
					Next
				End Using
			End If
		End With
	End Sub

	''' <summary>
	''' Returns key points per type: endpoints, polyline points, surface and solid corners, centres
	''' for circles, spheres and composites, arc centre/start/end, cylinder axis ends, and cone base
	''' centre with apex. Curva and unmatched types yield an empty list, and the first Case whose
	''' TypeOf matches wins.
	''' </summary>
	Public Function GetVerticiOggetto(obj As IOggettoDraw) As List(Of Point3D)
		Dim vertices As New List(Of Point3D)
		Select Case True
			Case TypeOf obj Is Linea : Dim l As Linea = CType(obj, Linea) : vertices.Add(l.Punto1) : vertices.Add(l.Punto2)
			Case TypeOf obj Is Polilinea : Dim pl As Polilinea = CType(obj, Polilinea) : If pl.Punti IsNot Nothing Then vertices.AddRange(pl.Punti)
			Case TypeOf obj Is Curva
			Case TypeOf obj Is Superficie : Dim superf As Superficie = CType(obj, Superficie) : vertices.AddRange(superf.Vertici)
			Case TypeOf obj Is Cerchio : Dim c As Cerchio = CType(obj, Cerchio) : vertices.Add(c.Centro)
			Case TypeOf obj Is Arco : Dim arc As Arco = CType(obj, Arco) : vertices.Add(arc.Centro) : vertices.Add(arc.PuntoInizio) : vertices.Add(arc.PuntoFine)
			Case TypeOf obj Is Cubo : Dim cuboObj As Cubo = CType(obj, Cubo) : vertices.AddRange(cuboObj.Vertici())
			Case TypeOf obj Is Sfera : Dim s As Sfera = CType(obj, Sfera) : vertices.Add(s.Centro)
			Case TypeOf obj Is Cilindro : Dim cil As Cilindro = CType(obj, Cilindro) : vertices.Add(cil.Punto1) : vertices.Add(cil.Punto2)
			Case TypeOf obj Is Piramide : Dim pir As Piramide = CType(obj, Piramide) : vertices.AddRange(pir.CalcolaVertici())
			Case TypeOf obj Is Cono : Dim conoObj As Cono = CType(obj, Cono) : vertices.Add(conoObj.CentroBase) : vertices.Add(conoObj.Vertice)
			Case TypeOf obj Is Parallelepipedo : Dim par As Parallelepipedo = CType(obj, Parallelepipedo) : vertices.AddRange(par.Vertici())
			Case TypeOf obj Is Poliedro : Dim pol As Poliedro = CType(obj, Poliedro) : vertices.AddRange(pol.Vertici)
			Case TypeOf obj Is OggettoComposto : Dim oc As OggettoComposto = CType(obj, OggettoComposto) : vertices.Add(oc.Centro)
		End Select
		Return vertices
	End Function

	''' <summary>
	''' Returns outline points; arcs and circles use Perimetro3D(-1). fallbackToCenter adds a point
	''' only for OggettoComposto, so a cylinder, cone, sphere or unmatched type yields an empty
	''' list.
	''' </summary>
	Private Function VerticiEsterniOggetto(obj As IOggettoDraw) As List(Of Point3D)
		Dim vertices As New List(Of Point3D)
		If obj Is Nothing Then Return vertices
		Dim fallbackToCenter As Action = Sub()
											 If TypeOf obj Is OggettoComposto Then
												 Dim oc As OggettoComposto = CType(obj, OggettoComposto)
												 vertices.Add(oc.Centro)
											 End If
										 End Sub
		Select Case True
			Case TypeOf obj Is Linea : Dim l As Linea = CType(obj, Linea) : vertices.Add(l.Punto1) : vertices.Add(l.Punto2)
			Case TypeOf obj Is Polilinea : Dim pl As Polilinea = CType(obj, Polilinea) : If pl.Punti IsNot Nothing Then vertices.AddRange(pl.Punti)
			Case TypeOf obj Is Arco : Dim perimeterPts As Point3D() = CType(obj, Arco).Perimetro3D(-1) : If perimeterPts IsNot Nothing AndAlso perimeterPts.Length > 0 Then vertices.AddRange(perimeterPts)
			Case TypeOf obj Is Superficie : Dim superf As Superficie = CType(obj, Superficie) : If superf.Vertici IsNot Nothing Then vertices.AddRange(superf.Vertici)
			Case TypeOf obj Is Cerchio : Dim perimeterPts As Point3D() = CType(obj, Cerchio).Perimetro3D(-1) : If perimeterPts IsNot Nothing AndAlso perimeterPts.Length > 0 Then vertices.AddRange(perimeterPts)
			Case TypeOf obj Is Cubo : Dim cuboObj As Cubo = CType(obj, Cubo) : If cuboObj.Vertici() IsNot Nothing Then vertices.AddRange(cuboObj.Vertici()) Else fallbackToCenter()
			Case TypeOf obj Is Parallelepipedo : Dim par As Parallelepipedo = CType(obj, Parallelepipedo) : If par.Vertici() IsNot Nothing Then vertices.AddRange(par.Vertici()) Else fallbackToCenter()
			Case TypeOf obj Is Poliedro : Dim pol As Poliedro = CType(obj, Poliedro) : If pol.Vertici IsNot Nothing Then vertices.AddRange(pol.Vertici) Else fallbackToCenter()
			Case TypeOf obj Is Cilindro : fallbackToCenter()
			Case TypeOf obj Is Cono : fallbackToCenter()
			Case TypeOf obj Is Piramide
				Dim vPir As List(Of Point3D) = CType(obj, Piramide).CalcolaVertici()
				If vPir IsNot Nothing Then vertices.AddRange(vPir) Else fallbackToCenter()
			Case TypeOf obj Is Sfera : fallbackToCenter()
			' The centre is added by the fallback and again explicitly; the Distinct step below
			' collapses the two entries.
			Case TypeOf obj Is OggettoComposto
				fallbackToCenter()
				Dim oc As OggettoComposto = CType(obj, OggettoComposto) : vertices.Add(oc.Centro)
			Case Else : fallbackToCenter()
		End Select
		' Duplicate points, as judged by Point3DComparer, are removed, e.g. a perimeter whose last
		' point repeats the first.
		vertices = vertices.Distinct(New ModEstendiTaglia.Point3DComparer()).ToList()
		Return vertices
	End Function

	''' <summary>
	''' Draws a vertex marker, an edge stroke, or the outline of the whole object, in that order of
	''' priority, with indices checked against vert2D.
	''' </summary>
	Private Sub EvidenziaHoverInfo(root As IOggettoDraw, isVertSel As Boolean, idx1 As Integer, isBordoSel As Boolean, idx2 As Integer, vert2D As List(Of PointF))
		Dim g As Graphics = DCglobale.Output
		If isVertSel AndAlso idx1 >= 0 AndAlso idx1 < vert2D.Count Then
			Dim ptSel As PointF = vert2D(idx1)
			Using br As New SolidBrush(Color.OrangeRed)
				' The 10 px disc centred on the vertex is much larger than the 2 px pick radius,
				' so the marker stays visible.
				g.FillEllipse(br, ptSel.X - 5.0F, ptSel.Y - 5.0F, 10.0F, 10.0F)
			End Using
			Using penna As New Pen(Color.Goldenrod, 2.0F)
				g.DrawEllipse(penna, ptSel.X - 5.0F, ptSel.Y - 5.0F, 10.0F, 10.0F)
			End Using
		ElseIf isBordoSel AndAlso idx1 >= 0 AndAlso idx2 >= 0 AndAlso idx1 < vert2D.Count AndAlso idx2 < vert2D.Count Then
			Using penna As New Pen(Color.Goldenrod, 2.0F)
				' Round caps extend the stroke slightly past both endpoints.
				penna.EndCap = Drawing2D.LineCap.Round : penna.StartCap = Drawing2D.LineCap.Round
				g.DrawLine(penna, vert2D(idx1), vert2D(idx2))
			End Using
		Else
			' Only faces whose OggettoOrigine is this exact object instance are outlined.
			Dim targetFaces As List(Of Faccia3D) = FacceVisibili.Where(Function(f2) f2.OggettoOrigine Is root).ToList()
			If targetFaces.Count = 0 Then Return
			Using penna As New Pen(Color.Goldenrod, 1.0F)
				penna.LineJoin = Drawing2D.LineJoin.Round
				For Each targetFace In targetFaces
					Dim pts As PointF() = targetFace.Punti2D
					If pts Is Nothing OrElse pts.Length < 2 Then Continue For
					If pts.Length = 2 Then
						g.DrawLine(penna, pts(0), pts(1))
					Else
						' The outline is drawn open; every type except polylines is also filled
						' with goldenrod at alpha 180.
						g.DrawLines(penna, pts)
						If Not TypeOf root Is Polilinea Then
							Using hatch As New SolidBrush(Color.FromArgb(180, Color.Goldenrod))
								g.FillPolygon(hatch, pts)
							End Using
						End If
					End If
				Next
			End Using
		End If
	End Sub
#End Region
End Module

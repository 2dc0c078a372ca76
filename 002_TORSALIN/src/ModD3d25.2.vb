' Builds the gold preview drawn while a two-phase edit command is in progress, choosing the branch
' by the text in ComandoDisegno.Descr. Each branch reads a source set (OggettiSelezionati,
' VerticiSelezionati, FacceVisibili or OggettiAppunti) and builds transformed Faccia3D faces in
' one local list. It projects each 3D point through Ruota3Dglobale and then Proietta, and stores
' the point averages in MediaX/MediaY/MediaZ. A final pass draws that list sorted by MediaZ in
' descending order, so those averages set the drawing order. ComandoDisegno's Descr, Punto1,
' Punto2, nRepeat and the curve fields must be set before the call.
Imports System.Drawing.Drawing2D


Partial Public Module ModD3d25
#Region "3. CORE ENGINE"

#Region "Helper Functions"



    ' -----------------------------------------------------------
    ' C3. DISEGNI
    ' -----------------------------------------------------------


#Region "C2d. --- Sotto Moduli di anteprima---"

    ''' <summary>
    ''' Draws the preview for the current ComandoDisegno into dc. clipRect is used only to skip
    ''' faces of three or more points whose 2D bounding box falls outside it. When Descr matches no
    ''' branch, or is "Estendi2Fase", the list stays empty and nothing is drawn.
    ''' </summary>
    Public Sub DisegnaSceneAnteprima(dc As DrawContext, clipRect As RectangleF)
        ' Collects every preview face from whichever branch runs, so that all of them can be
        ' depth-sorted together in the single drawing loop at the end.
        Dim FacceSfalsate As New List(Of Faccia3D)

        ' Comandi di trasformazione in seconda fase (Sposta/Copia/Estrudi)
        Dim drwStato As Boolean = ComandoDisegno.Descr = "Sposta2Fase" OrElse
                                  ComandoDisegno.Descr = "Copia2Fase" OrElse
                                  ComandoDisegno.Descr = "Estrudi2Fase"

        ' Sposta, Copia and Estrudi share one path: each first builds a list of translation
        ' vectors, then applies every vector to every face of every selected object.
        If drwStato Then
            ' ================================================================
            ' Sposta2Fase/Copia2Fase/Estrudi2Fase non toccano attiva=false.
            ' Muove solo gli oggetti SELEZIONATI usando il vettore Punta1->Punta2.
            ' Non crea copie in oggetti[] durante la preview.
            ' ================================================================

            Dim nC As Integer = If(ComandoDisegno.nRepeat > 1, ComandoDisegno.nRepeat, 1)
            ' Holds one offset per preview stage. Copia and Estrudi add one per repeat, Sposta
            ' adds a single one, and an empty list makes the loops below add no faces.
            Dim vettoreList As New List(Of Point3D)

            ' ---- Gestione Input: Da Curva ----
            If ComandoDisegno.CurvaEnabled Then
                ' The curve input adds vectors only when DS is positive. With DS zero or negative,
                ' vettoreList stays empty and the selection gets no moved faces.
                If ComandoDisegno.DS > 0 Then
                    Dim dsC As Double = ComandoDisegno.DS
                    Dim s0C As Double = ComandoDisegno.S0

                    ' Punto della curva indicato corrisponde all'inizio della copia
                    Dim exC As Double = ComandoDisegno.Ex
                    Dim eyC As Double = ComandoDisegno.Ey
                    Dim ezC As Double = ComandoDisegno.Ez
                    ' Returns the point (Ex, Ey, Ez) for whatever s it receives, and baseC below
                    ' is taken from it at s0.
                    Dim CurvaPtC = Function(s As Double) As Point3D
                                       Return (New Point3D(exC, eyC, ezC))
                                   End Function

                    ' Every curve vector is measured from this base point, so the offsets are
                    ' relative to the curve position at s0.
                    Dim baseC = CurvaPtC(s0C)
                    If ComandoDisegno.Descr = "Copia2Fase" Then
                        ' Copiamo tutto sulla curva partendo da s0
                        For rC = 1 To nC
                            Dim pC = CurvaPtC(s0C + rC * dsC)
                            ' Stage rC is sampled at s0 + rC·DS. For example, with s0 = 0, DS = 5
                            ' and nC = 3, the curve is evaluated at 5, 10 and 15.
                            vettoreList.Add(New Point3D(CSng(pC.X - baseC.X), CSng(pC.Y - baseC.Y), CSng(pC.Z - baseC.Z)))
                        Next
                    ElseIf ComandoDisegno.Descr = "Sposta2Fase" Then
                        ' Spostiamo solo la fine oltre l'ultimo repeat
                        Dim pC = CurvaPtC(s0C + nC * dsC)
                        ' Sposta produces one vector that jumps straight to the last repeat, at s0
                        ' + nC·DS, with no intermediate stages.
                        vettoreList.Add(New Point3D(CSng(pC.X - baseC.X), CSng(pC.Y - baseC.Y), CSng(pC.Z - baseC.Z)))
                    ElseIf ComandoDisegno.Descr = "Estrudi2Fase" Then
                        ' Estrudiamo la curva
                        For rC = 1 To nC
                            Dim pC = CurvaPtC(s0C + rC * dsC)
                            ' Estrudi takes the same per-repeat vectors as Copia, so each stage
                            ' gets its own connecting edges in the extrusion block below.
                            vettoreList.Add(New Point3D(CSng(pC.X - baseC.X), CSng(pC.Y - baseC.Y), CSng(pC.Z - baseC.Z)))
                        Next
                    End If
                End If

            Else
                ' ---- Gestione Input: Da Vettore Punta1->Punta2 ----

                Dim dx0 As Double = ComandoDisegno.Punto2.X - ComandoDisegno.Punto1.X
                ' The base step is Punto2 minus Punto1, kept as Double until it is scaled by the
                ' repeat count.
                Dim dy0 As Double = ComandoDisegno.Punto2.Y - ComandoDisegno.Punto1.Y
                Dim dz0 As Double = ComandoDisegno.Punto2.Z - ComandoDisegno.Punto1.Z

                ' Copia builds one vector per repeat. For example, Punto1 = (0,0,0), Punto2 =
                ' (10,0,0) and nRepeat = 3 give (10,0,0), (20,0,0) and (30,0,0). An nRepeat of 0
                ' or 1 gives nC = 1 and a single copy.
                If ComandoDisegno.Descr = "Copia2Fase" Then
                    For r1 = 1 To nC
                        ' Each multiplied component is converted to Single, because Point3D is
                        ' built from Single values here.
                        vettoreList.Add(New Point3D(CSng(r1 * dx0), CSng(r1 * dy0), CSng(r1 * dz0)))
                    Next
                Else
                    ' Sposta2Fase/Estrudi2Fase: una sola tappa
                    vettoreList.Add(New Point3D(CSng(nC * dx0), CSng(nC * dy0), CSng(nC * dz0)))
                End If
            End If

            ' ---- DrawPoly : genera polilinee sulle passanti per i punti target ----
            If ComandoDisegno.DrawPoly <> "" AndAlso ComandoDisegno.DS > 0 Then
                ' Draws an extra guide path for each selected object. The path starts at the
                ' object's anchor and passes through the anchor moved by every vector. It is drawn
                ' only when DrawPoly is non-empty and DS is positive.
                For Each OgS In OggettiSelezionati
                    If vettoreList IsNot Nothing AndAlso vettoreList.Count > 0 Then
                        ' AnchorOggetto supplies the start point, so the guide path begins at the
                        ' object itself and not at Punto1.
                        Dim anchor As Point3D = AnchorOggetto(OgS)
                        Dim ctrl As New List(Of Point3D)
                        ctrl.Add(New Point3D(anchor.X, anchor.Y, anchor.Z))
                        For Each vL In vettoreList
                            ctrl.Add(New Point3D(anchor.X + vL.X, anchor.Y + vL.Y, anchor.Z + vL.Z))
                        Next
                        ' This check holds whenever vettoreList has at least one vector, since the
                        ' anchor is always the first control point.
                        If ctrl.Count >= 2 Then
                            ' Selezione campionatore (case-insensitive, accetta anche simboli/segni diversi)
                            Dim t As String = ComandoDisegno.TipoPoly.Trim().ToLowerInvariant()
                            ' Linear types use DS as the step unchanged. Curved types use a
                            ' quarter of DS with a floor of 0.1, so DS = 2 gives 0.5 and DS = 0.2
                            ' gives 0.1.
                            Dim [step] As Single = CSng(ComandoDisegno.DS)

                            If t <> "polilinea" AndAlso t <> "lineare" Then
                                [step] = CSng(Math.Max(0.1F, ComandoDisegno.DS / 4)) ' più denso
                            End If

                            Dim sampled As List(Of Point3D)
                            Select Case t
                                ' The type text has already been trimmed and lower-cased, so
                                ' "Bezier " and "BEZIER" match the same case. Unknown names fall
                                ' back to the raw control points.
                                Case "polilinea", "lineare" : sampled = ctrl
                                Case "bezier", "bézier" : sampled = SampleBezierPassante(ctrl, [step])
                                Case "catmull", "catmullrom", "catmull-rom" : sampled = SampleCatmullPassante(ctrl, [step])
                                Case "spline", "bspline", "b-spline" : sampled = SampleBSplineClamped(ctrl, [step])
                                Case Else : sampled = ctrl
                            End Select

                            ' Polilinea si disegna
                            Dim fc0 As New Faccia3D With {
                                .IdOggetto = -1,
                                .OggettoOrigine = New Polilinea(),
                                .Punti3D = sampled.ToArray(),
                                .Campitura = "Opaco",
                                .ColBordo = Color.Gold,
                                .TipoTratteggio = "Continua",
                                .Spessore = 0,
                                .mostraNascoste = True,
                                .Visibile = True
                            }
                            ' OggettoOrigine is a new Polilinea, so the final loop draws this path
                            ' open and unfilled. With only two sampled points it goes through
                            ' DisegnaLinea instead.
                            fc0.Punti2D = fc0.Punti3D.Select(Function(p) Proietta(Ruota3Dglobale(p, dc), dc)).ToArray()
                            ' The averages computed here set where this path lands in the MediaZ
                            ' sort of the drawing loop.
                            fc0.MediaX = CSng(fc0.Punti3D.Average(Function(p) p.X))
                            fc0.MediaY = CSng(fc0.Punti3D.Average(Function(p) p.Y))
                            fc0.MediaZ = CSng(fc0.Punti3D.Average(Function(p) p.Z))
                            FacceSfalsate.Add(fc0)
                        End If
                    End If
                Next
            End If

            ' ---- Logica di disegno/estrusione della preview ----
            For Each OgS In OggettiSelezionati
                ' The loop nesting is object, then vector, then face. For example, two selected
                ' objects with three faces each and three Copia vectors produce eighteen moved
                ' faces.
                For Each vLns In vettoreList

                    For Each fc In OgS.GeneraFacce(-1)
                        ' Faces with fewer than two 3D points are not moved. For Estrudi they
                        ' still reach the extrusion block below.
                        If fc.Punti3D IsNot Nothing AndAlso fc.Punti3D.Length >= 2 Then

                            ' Sposta / Copia
                            Dim ptsRaw() As Point3D = fc.Punti3D.Select(Function(p) New Point3D(p.X + vLns.X, p.Y + vLns.Y, p.Z + vLns.Z)).ToArray()
                            ' Screen coordinates are computed now for the moved points, because
                            ' the drawing loop uses Punti2D as it is and does not project again.
                            Dim pts2D(ptsRaw.Length - 1) As PointF
                            For i1 = 0 To ptsRaw.Length - 1
                                Dim pRot = Ruota3Dglobale(ptsRaw(i1), dc)
                                pts2D(i1) = Proietta(pRot, dc)
                            Next

                            ' OggettoOrigine is left unset, so the drawing loop closes and fills
                            ' any face of three or more points with Colore Gold at alpha 150.
                            Dim fcP As New Faccia3D With {.Punti3D = ptsRaw, .Punti2D = pts2D, .Campitura = "Opaco"}
                            fcP.MediaX = CSng(ptsRaw.Average(Function(px) px.X))
                            fcP.MediaY = CSng(ptsRaw.Average(Function(py) py.Y))
                            fcP.MediaZ = CSng(ptsRaw.Average(Function(pz) pz.Z))
                            fcP.Colore = Color.Gold
                            fcP.Visibile = True
                            fcP.mostraNascoste = True
                            FacceSfalsate.Add(fcP)
                        End If

                        ' Estrudi2Fase – ESTRUSIONE: colleghi dai segmenti dell'oggetto lungo il vettore
                        If ComandoDisegno.Descr = "Estrudi2Fase" Then
                            ' Collects the extrusion edges for this object and vector. They are
                            ' projected and styled together before joining FacceSfalsate.
                            Dim estrusa As New List(Of Faccia3D)
                            ' Colleghi dai SEGMENTI dell'oggetto originale
                            Dim AggiungiSegEx = Sub(pA1 As Point3D, pA2 As Point3D, cA As Color, sA As Single, tA As String)
                                                    ' Guards the closure against a missing target list,
                                                    ' so the lambda adds nothing in that case.
                                                    If estrusa Is Nothing Then Return
                                                    estrusa.Add(New Faccia3D() With {.OggettoOrigine = New Polilinea() With {.Punti = New List(Of Point3D)({pA1, pA2}), .ClasseHighLight = cA}, .Punti3D = {New Point3D(pA1.X, pA1.Y, pA1.Z), New Point3D(pA2.X, pA2.Y, pA2.Z)}, .mostraNascoste = True, .Visibile = True, .Spessore = sA, .TipoTratteggio = tA})
                                                    ' Spigoli di collegamento lungo il vettore di estrusione
                                                    For Each pE In {pA1, pA2}
                                                        Dim pT As New Point3D(pE.X + vLns.X, pE.Y + vLns.Y, pE.Z + vLns.Z)
                                                        estrusa.Add(New Faccia3D() With {.OggettoOrigine = New Polilinea() With {.Punti = New List(Of Point3D)({pE, pT}), .ClasseHighLight = cA}, .Punti3D = {New Point3D(pE.X, pE.Y, pE.Z), pT}, .mostraNascoste = True, .Visibile = True, .Spessore = sA, .TipoTratteggio = tA})
                                                    Next
                                                End Sub

                            If TypeOf OgS Is Linea Then
                                ' A Linea contributes one segment, between Punto1 and Punto2.
                                With CType(OgS, Linea) : AggiungiSegEx(.Punto1, .Punto2, .ColoreRifObj, .Spessore, .TipoTratteggio) : End With

                            ElseIf TypeOf OgS Is Polilinea Then
                                With CType(OgS, Polilinea)
                                    Dim pa = .Punti
                                    ' A Polilinea with n points gives n-1 segments and stays open.
                                    ' Lists with fewer than two points add nothing.
                                    If pa IsNot Nothing AndAlso pa.Count >= 2 Then
                                        For i = 0 To pa.Count - 2 : AggiungiSegEx(pa(i), pa(i + 1), .ColoreRifObj, .Spessore, .TipoTratteggio) : Next
                                    End If
                                End With

                            ElseIf TypeOf OgS Is Superficie Then
                                With CType(OgS, Superficie)
                                    ' --- VERTICI ESTERNI ---
                                    Dim pa = .Vertici
                                    If pa IsNot Nothing AndAlso pa.Count >= 2 Then
                                        ' The outer boundary of the Superficie is walked point to
                                        ' point, using the fill colour and line settings of the
                                        ' Superficie.
                                        For i = 0 To pa.Count - 2 : AggiungiSegEx(pa(i), pa(i + 1), .ColoreRiempimento, .SpessoreLinea, .TipoLinea) : Next
                                        ' This extra segment from the last vertex back to the
                                        ' first closes the loop. Without it, the extrusion would
                                        ' miss one side of the outline.
                                        AggiungiSegEx(pa(pa.Count - 1), pa(0), .ColoreRiempimento, .SpessoreLinea, .TipoLinea) ' Chiude il contorno principale
                                    End If
                                    ' --- VERTICI INTERNI ---
                                    Dim paInt = .VerticiInt
                                    If paInt IsNot Nothing AndAlso paInt.Count >= 2 Then
                                        For i = 0 To paInt.Count - 2 : AggiungiSegEx(paInt(i), paInt(i + 1), .ColoreRiempimento, .SpessoreLinea, .TipoLinea) : Next
                                        ' The inner contour is closed the same way, so the hole
                                        ' gets its own connectors along the vector.
                                        AggiungiSegEx(paInt(paInt.Count - 1), paInt(0), .ColoreRiempimento, .SpessoreLinea, .TipoLinea) ' Chiude il foro
                                    End If
                                End With

                            ElseIf TypeOf OgS Is Cerchio Then
                                With CType(OgS, Cerchio)
                                    ' The circle is sampled by Perimetro3D with argument 20, and
                                    ' consecutive samples are joined. No closing segment is added
                                    ' here.
                                    Dim pc = .Perimetro3D(20)
                                    If pc IsNot Nothing AndAlso pc.Length >= 2 Then
                                        For i = 0 To pc.Length - 2 : AggiungiSegEx(pc(i), pc(i + 1), .ColoreRifObj, .SpessoreLinea, .TipoLinea) : Next
                                    End If
                                End With

                            ElseIf TypeOf OgS Is Arco Then
                                With CType(OgS, Arco)
                                    Dim pc = .Perimetro3D(20)
                                    If pc IsNot Nothing AndAlso pc.Length >= 2 Then
                                        For i = 0 To pc.Length - 2 : AggiungiSegEx(pc(i), pc(i + 1), .ColoreRifObj, .SpessoreLinea, .TipoLinea) : Next
                                    End If
                                    ' Besides the sampled arc, the two radii from Centro to the
                                    ' start and end points are extruded, so the sector edges
                                    ' appear in the preview.
                                    AggiungiSegEx(.Centro, .PuntoInizio, .ColoreRifObj, .SpessoreLinea, .TipoLinea)
                                    AggiungiSegEx(.Centro, .PuntoFine, .ColoreRifObj, .SpessoreLinea, .TipoLinea)
                                End With

                            ElseIf TypeOf OgS Is Curva Then
                                With CType(OgS, Curva)
                                    ' A Curva uses the points returned by Vertici(), joined in
                                    ' order and left open.
                                    Dim pv = .Vertici()
                                    If pv IsNot Nothing AndAlso pv.Count >= 2 Then
                                        For i = 0 To pv.Count - 2 : AggiungiSegEx(pv(i), pv(i + 1), .ColoreRifObj, .SpessoreLinea, .TipoLinea) : Next
                                    End If
                                End With
                            End If
                            ' --- COPIA TRASLATA DELLA SORGENTE ---
                            If ComandoDisegno.SourceEstrude = "Copy" OrElse ComandoDisegno.SourceEstrude = "Move" Then
                                ' Crea una copia del solo oggetto sorgente traslata del vettore
                                Dim oCopySrc As IOggettoDraw = OgS.CopiaTraslata(CSng(vLns.X), CSng(vLns.Y), CSng(vLns.Z), Nothing, Nothing)
                                ' Genera le facce del solo oggetto sorgente traslato
                                For Each fN In oCopySrc.GeneraFacce(-1)
                                    estrusa.Add(fN)
                                Next
                            End If
                            ' --- PROIEZIONE E COLORE ---
                            If estrusa.Count > 0 Then
                                For Each fHL In estrusa
                                    ' Every extrusion face gets its own 2D points and averages
                                    ' here. Faces added by AggiungiSegEx come without Punti2D.
                                    Dim pts2D(fHL.Punti3D.Length - 1) As PointF
                                    For k1 = 0 To fHL.Punti3D.Length - 1
                                        Dim pRot = Ruota3Dglobale(fHL.Punti3D(k1), dc)
                                        pts2D(k1) = Proietta(pRot, dc)
                                    Next
                                    fHL.Punti2D = pts2D
                                    fHL.Campitura = "Opaco"
                                    ' All extrusion faces are forced to a gold border and visible
                                    ' state, whatever their source styling was.
                                    fHL.ColBordo = Color.Gold
                                    fHL.mostraNascoste = True
                                    fHL.Visibile = True
                                    fHL.MediaX = CSng(fHL.Punti3D.Average(Function(px) px.X))
                                    fHL.MediaY = CSng(fHL.Punti3D.Average(Function(py) py.Y))
                                    fHL.MediaZ = CSng(fHL.Punti3D.Average(Function(pz) pz.Z))
                                    FacceSfalsate.Add(fHL)
                                Next
                            End If
                        End If
                    Next

                Next
            Next

        ElseIf ComandoDisegno.Descr = "Ruota2Fase" Then
            Dim asse As String = ""
            ' DetAngoloRadP1P2eAsse returns the angle from Punto1 and Punto2. asse starts empty
            ' and is then passed, with that angle, to RuotaAng for every point.
            Dim ang As Double = DetAngoloRadP1P2eAsse(ComandoDisegno.Punto1, ComandoDisegno.Punto2, asse)
            For Each OgS In OggettiSelezionati
                ' --- Vero Oggetto ---
                For Each fc In OgS.GeneraFacce(-1)
                    If fc.Punti3D IsNot Nothing AndAlso fc.Punti3D.Length >= 2 Then
                        ' Each point is rotated about Punto1 through RuotaAng, and the result is
                        ' projected the same way as the moved faces.
                        Dim ptsRaw() As Point3D = fc.Punti3D.Select(Function(p) RuotaAng(p, ComandoDisegno.Punto1, asse, ang)).ToArray()
                        Dim pts2D(ptsRaw.Length - 1) As PointF
                        For i1 = 0 To ptsRaw.Length - 1
                            Dim pRot = Ruota3Dglobale(ptsRaw(i1), dc)
                            pts2D(i1) = Proietta(pRot, dc)
                        Next
                        ' OggettoOrigine is left unset here too, so rotated faces of three or more
                        ' points are closed and filled in the drawing loop.
                        Dim fcP As New Faccia3D With {.Punti3D = ptsRaw, .Punti2D = pts2D, .Campitura = "Opaco"}
                        fcP.MediaX = CSng(ptsRaw.Average(Function(px) px.X))
                        fcP.MediaY = CSng(ptsRaw.Average(Function(py) py.Y))
                        fcP.MediaZ = CSng(ptsRaw.Average(Function(pz) pz.Z))
                        fcP.Colore = Color.Gold
                        fcP.Visibile = True
                        fcP.mostraNascoste = True
                        FacceSfalsate.Add(fcP)
                    End If
                Next
            Next

        ElseIf ComandoDisegno.Descr = "Specchio2Fase" Then
            ' ─── SPECCHIO: per ogni oggetto selezionato, proietta i vertici specchiati ──────
            ' Genero facce di preview in memoria senza toccare la lista globale.
            For Each og0 In OggettiSelezionati
                ' Faces come from GeneraFacce for each selected object. Each point is reflected by
                ' SpecchiaPunto using Punto1 and Punto2.
                For Each fc In og0.GeneraFacce(-1)
                    ' Only a missing point array is skipped here. A face with a single point
                    ' produces no visible result, because the drawing loop needs two 3D points or
                    ' three 2D points.
                    If fc.Punti3D IsNot Nothing Then
                        Dim ptsSpec() As Point3D =
                    fc.Punti3D.Select(Function(p) SpecchiaPunto(p, ComandoDisegno.Punto1, ComandoDisegno.Punto2)).ToArray()
                        Dim pts2D(ptsSpec.Length - 1) As PointF
                        For k = 0 To ptsSpec.Length - 1
                            Dim pRot = Ruota3Dglobale(ptsSpec(k), dc)
                            pts2D(k) = Proietta(pRot, dc)
                        Next
                        ' The mirrored faces follow the same styling as the moved and rotated
                        ' previews: gold colour, no OggettoOrigine, opaque fill.
                        Dim fcSpec As New Faccia3D With {.Punti3D = ptsSpec, .Punti2D = pts2D, .Campitura = "Opaco"}
                        fcSpec.MediaX = CSng(ptsSpec.Average(Function(px) px.X))
                        fcSpec.MediaY = CSng(ptsSpec.Average(Function(py) py.Y))
                        fcSpec.MediaZ = CSng(ptsSpec.Average(Function(pz) pz.Z))
                        fcSpec.Visibile = True
                        fcSpec.Colore = Color.Gold
                        fcSpec.mostraNascoste = True
                        FacceSfalsate.Add(fcSpec)
                    End If
                Next
            Next

        ElseIf ComandoDisegno.Descr = "Stira2Fase" Then
            ' ─── ALLUNGA / ACCORCIA (Stira2Fase) ─────────────────────────────
            ' Regola applicata:
            '   - Se tra gli oggetti selezionati ne esiste uno con VerticiSelezionati
            '     ALLORA si sposta solo quel vertice di quell'oggetto.
            '   - Altrimenti tutto l'oggetto viene traslato (come Sposta2Fase).
            ' Richiesto: l'utente puo' cliccare sia un vertice sia l'intero oggetto.

            ' 1) Indice rapido: ogni elemento in "VerticiSelezionati" indica (oggetto, indice vertice)
            Dim verticiPerOggetto As New Dictionary(Of Integer, HashSet(Of Integer))
            ' Groups the selected vertices by object ID. The HashSet drops duplicates, so picking
            ' the same vertex twice still moves it once.
            For Each selV In VerticiSelezionati
                Dim setV As HashSet(Of Integer) = Nothing
                ' TryGetValue fills setV when the ID is already present. Otherwise a new set is
                ' created and stored, so later vertices of the same object join it.
                If Not verticiPerOggetto.TryGetValue(selV.Oggetto.ID, setV) Then
                    setV = New HashSet(Of Integer)()
                    verticiPerOggetto(selV.Oggetto.ID) = setV
                End If
                setV.Add(selV.Indice)
            Next

            ' 2) Vettore di spostamento Punta1 -> Punta2
            Dim dX As Double = ComandoDisegno.Punto2.X - ComandoDisegno.Punto1.X
            ' Stira uses the raw vector Punto2 minus Punto1, with no repeat factor.
            Dim dY As Double = ComandoDisegno.Punto2.Y - ComandoDisegno.Punto1.Y
            Dim dZ As Double = ComandoDisegno.Punto2.Z - ComandoDisegno.Punto1.Z

            For Each og0 In OggettiSelezionati
                Dim verts As HashSet(Of Integer) = Nothing
                ' An object counts as vertex-stretched only if it has at least one selected index.
                ' Otherwise the whole object is translated, as in Sposta.
                Dim haVertici As Boolean = verticiPerOggetto.TryGetValue(og0.ID, verts) AndAlso verts IsNot Nothing AndAlso verts.Count > 0

                ' Facce originali
                Dim facceOriginal As List(Of Faccia3D)

                ' Generazione FacceOriginali dagli oggetti
                If TypeOf og0 Is Superficie Then
                    ' Caso speciale per le Superfici: devono poter stirare elementi interni (Buchi)
                    Dim sIdea As Superficie = CType(og0, Superficie)


                    ' Lista dei vertici per la faccia esterna
                    Dim verticiPrincipali As New List(Of Point3D)
                    ' Lista dei vertici per il foro interno
                    Dim verticiForo As New List(Of Point3D)

                    ' Offset per identificare quali vertici interni vanno ad allungarsi
                    Dim offsetBuchi As Integer = If(sIdea.Vertici IsNot Nothing, sIdea.Vertici.Count, 0)
                    ' For a Superficie, selected indices number the outer vertices first and the
                    ' hole vertices after them. For example, with 4 outer vertices, index 5 picks
                    ' the second hole vertex.
                    If haVertici Then
                        '' CASO A: L'utente ha cliccato su un vertice specifico -
                        '' Iteriamo sulla principale
                        If sIdea.Vertici IsNot Nothing Then
                            For ip As Integer = 0 To sIdea.Vertici.Count - 1
                                Dim p1 = sIdea.Vertici(ip)
                                If verts.Contains(ip) Then
                                    verticiPrincipali.Add(New Point3D(p1.X + dX, p1.Y + dY, p1.Z + dZ))
                                Else
                                    verticiPrincipali.Add(p1)
                                End If
                            Next
                        End If
                        '' Iteriamo sui Buchi interni (Vertici secondari)
                        If sIdea.VerticiInt IsNot Nothing Then
                            For iP1 As Integer = 0 To sIdea.VerticiInt.Count - 1
                                Dim p1 As Point3D = sIdea.VerticiInt(iP1)
                                Dim indiceGlobale = offsetBuchi + iP1
                                ' The hole index is shifted by offsetBuchi before the lookup,
                                ' matching the combined numbering used for the surface's vertices.
                                If verts.Contains(indiceGlobale) Then
                                    verticiForo.Add(New Point3D(p1.X + dX, p1.Y + dY, p1.Z + dZ))
                                Else
                                    verticiForo.Add(p1)
                                End If
                            Next
                        End If

                    Else
                        '' CASO B: Nessun vertice specifico selezionato, traslazione totale dell'oggetto
                        If sIdea.Vertici IsNot Nothing Then
                            ' Without selected vertices every outer and inner point moves by the
                            ' same vector, so the surface keeps its shape.
                            For Each p1 In sIdea.Vertici
                                verticiPrincipali.Add(New Point3D(p1.X + dX, p1.Y + dY, p1.Z + dZ))
                            Next
                        End If
                        If sIdea.VerticiInt IsNot Nothing Then
                            For Each p1 In sIdea.VerticiInt
                                verticiForo.Add(New Point3D(p1.X + dX, p1.Y + dY, p1.Z + dZ))
                            Next
                        End If
                    End If

                    '' Genera e aggiunge il bordo esterno allungato a FacceSfalsate
                    If verticiPrincipali.Count >= 3 Then
                        ' OggettoOrigine is the Superficie itself, so the drawing loop closes and
                        ' fills this face in gold. The hole attached below is then cut out of the
                        ' fill.
                        Dim fcSupZ As New Faccia3D With {.IdOggetto = sIdea.ID, .OggettoOrigine = sIdea, .Spessore = sIdea.SpessoreLinea, .Campitura = sIdea.Campitura, .ColBordo = sIdea.ColoreRifObj, .TipoTratteggio = sIdea.TipoLinea, .mostraNascoste = True, .Visibile = True, .Colore = Color.Gold, .Punti3D = verticiPrincipali.ToArray()}
                        ' Aggiunge il buco solo se ha almeno 3 punti per restare un vero poligono
                        If verticiForo IsNot Nothing AndAlso verticiForo.Count >= 3 Then
                            ' A hole needs at least three points to be attached. With fewer, the
                            ' outer face is filled with no cut-out.
                            fcSupZ.Buchi = New List(Of Point3D())() From {verticiForo.ToArray()}
                        End If
                        Dim pts2DZ(verticiPrincipali.Count - 1) As PointF
                        Dim sX As Double = 0, sY As Double = 0, sZ As Double = 0
                        For k As Integer = 0 To verticiPrincipali.Count - 1
                            ' These faces are projected through DCglobale, while the sums for the
                            ' averages are kept in Double.
                            Dim pRot = Ruota3Dglobale(verticiPrincipali(k), DCglobale)
                            pts2DZ(k) = Proietta(pRot, DCglobale)
                            sX += verticiPrincipali(k).X : sY += verticiPrincipali(k).Y : sZ += verticiPrincipali(k).Z
                        Next
                        fcSupZ.Punti2D = pts2DZ
                        fcSupZ.MediaX = CSng(sX / verticiPrincipali.Count)
                        fcSupZ.MediaY = CSng(sY / verticiPrincipali.Count)
                        fcSupZ.MediaZ = CSng(sZ / verticiPrincipali.Count)

                        'Visualizza le facce Stirate
                        FacceSfalsate.Add(fcSupZ)
                    End If
                    ''Genera e aggiunge il bordo Interno allungato a FacceSfalsate
                    If verticiForo IsNot Nothing AndAlso verticiForo.Count >= 2 Then
                        ' Il contorno del foro si chiude ripetendo il primo punto e resta senza riempimento
                        If verticiForo.Count >= 3 Then verticiForo.Add(verticiForo(0))
                        ' The hole outline is a separate face with a new Polilinea as
                        ' OggettoOrigine. The drawing loop therefore draws it open and unfilled,
                        ' and repeating the first point closes the outline.
                        Dim fcSupIntZ As New Faccia3D With {
                        .IdOggetto = sIdea.ID,
                        .OggettoOrigine = New Polilinea(),
                        .Spessore = sIdea.SpessoreLinea,
                        .Campitura = "Trasparente",
                        .ColBordo = Color.Gold,
                        .TipoTratteggio = "Continua",
                        .mostraNascoste = True,
                        .Visibile = True,
                        .Colore = Color.Gold,
                        .Punti3D = verticiForo.ToArray()
                    }
                        ' The projected array is sized after the closing point is appended, so the
                        ' repeated first point is projected too.
                        Dim pts2DIntZ(verticiForo.Count - 1) As PointF
                        Dim sX As Double = 0, sY As Double = 0, sZ As Double = 0
                        For k As Integer = 0 To verticiForo.Count - 1
                            Dim pRot = Ruota3Dglobale(verticiForo(k), DCglobale)
                            pts2DIntZ(k) = Proietta(pRot, DCglobale)
                            sX += verticiForo(k).X : sY += verticiForo(k).Y : sZ += verticiForo(k).Z

                        Next
                        fcSupIntZ.Punti2D = pts2DIntZ
                        fcSupIntZ.MediaX = CSng(sX / verticiForo.Count)
                        fcSupIntZ.MediaY = CSng(sY / verticiForo.Count)
                        fcSupIntZ.MediaZ = CSng(sZ / verticiForo.Count)
                        'Visualizza le facce Stirate
                        FacceSfalsate.Add(fcSupIntZ)
                    End If

                Else
                    ' Oggetto Generico (Linea, Cerchio, ecc.) -> usa questo metodo generico
                    facceOriginal = og0.GeneraFacce(-1)

                    ' Generazione FacceSfalsate dalle FacceOriginal
                    For Each fc0 In facceOriginal
                        If fc0.Punti3D IsNot Nothing Then
                            Dim ptsRaw0() As Point3D = fc0.Punti3D
                            Dim ptsSf(ptsRaw0.Length - 1) As Point3D
                            If haVertici Then
                                For i0 = 0 To ptsRaw0.Length - 1
                                    ' Only points whose position is in the selected set move. For
                                    ' example, with selected index 1 on a two-point line face,
                                    ' only the second endpoint shifts by (dX, dY, dZ).
                                    If verts.Contains(i0) Then
                                        ptsSf(i0) = New Point3D(ptsRaw0(i0).X + dX, ptsRaw0(i0).Y + dY, ptsRaw0(i0).Z + dZ)
                                    Else
                                        ptsSf(i0) = ptsRaw0(i0)
                                    End If
                                Next
                            Else
                                For i0 = 0 To ptsRaw0.Length - 1
                                    ptsSf(i0) = New Point3D(ptsRaw0(i0).X + dX, ptsRaw0(i0).Y + dY, ptsRaw0(i0).Z + dZ)
                                Next
                            End If

                            ' Source styling and OggettoOrigine are copied from the original face,
                            ' so the drawing loop's open or closed choice follows the source
                            ' object type.
                            Dim fcSf As New Faccia3D With {
                       .IdOggetto = fc0.IdOggetto,
                       .OggettoOrigine = fc0.OggettoOrigine,
                       .Spessore = fc0.Spessore,
                       .Campitura = fc0.Campitura,
                       .ColBordo = fc0.ColBordo,
                       .TipoTratteggio = fc0.TipoTratteggio,
                       .mostraNascoste = True,
                       .Visibile = True,
                       .Colore = Color.Gold,
                       .Punti3D = ptsSf
                   }
                            Dim pts2DSf(ptsSf.Length - 1) As PointF
                            Dim sX As Double = 0, sY As Double = 0, sZ As Double = 0
                            For k As Integer = 0 To ptsSf.Length - 1
                                ' Projection uses DCglobale, and the coordinate sums feed the
                                ' averages that order this face in the final draw.
                                Dim pRot = Ruota3Dglobale(ptsSf(k), DCglobale)
                                pts2DSf(k) = Proietta(pRot, DCglobale)
                                sX += ptsSf(k).X : sY += ptsSf(k).Y : sZ += ptsSf(k).Z
                            Next
                            fcSf.Punti2D = pts2DSf
                            fcSf.MediaX = CSng(sX / ptsSf.Length)
                            fcSf.MediaY = CSng(sY / ptsSf.Length)
                            fcSf.MediaZ = CSng(sZ / ptsSf.Length)
                            'Visualizza le facce Stirate
                            FacceSfalsate.Add(fcSf)
                        End If
                    Next


                End If
            Next


        ElseIf ComandoDisegno.Descr = "Estendi2Fase" Then
            ' Nessuna anteprima

        ElseIf ComandoDisegno.Descr = "Scala2Fase" Then
            ' Scala2Fase: ogni faccia visibile degli oggetti selezionati viene deformata in FacceSfalsate,
            ' la faccia originale rimane in FacceVisibili.

            ' 1) Riferimenti base
            Dim dPt = Distanza(ComandoDisegno.Punto1, ComandoDisegno.Punto2)
            ' Punto1 is used below as the reference point for every deformed vertex.
            Dim P1 = ComandoDisegno.Punto1

            ' A visible face is deformed only when its own object is selected or has a selected
            ' vertex.
            For Each pf1 In FacceVisibili
                ' Scala reads FacceVisibili and not GeneraFacce, so only faces already in that
                ' list are previewed.
                If pf1.Punti3D Is Nothing Then Continue For

                ' 2) Se l'oggetto o un suo vertice e' selezionato, applica la deformazione su FacceSfalsate
                If OggettiSelezionati.Any(Function(x) x.ID = pf1.IdOggetto) OrElse VerticiSelezionati.Any(Function(v) v.Oggetto.ID = pf1.IdOggetto) Then

                    ' Crea la faccia di anteprima
                    Dim pfEx As New Faccia3D With {.IdOggetto = pf1.IdOggetto, .OggettoOrigine = pf1.OggettoOrigine, .Spessore = pf1.Spessore, .mostraNascoste = True}

                    ' Deforma ogni vertice
                    pfEx.Punti3D = pf1.Punti3D.Select(Function(p) DeformaPuntoVs2(p, P1, ComandoDisegno.Punto2, P1, 1 / 1)).ToArray()

                    ' Proietta la faccia deformata
                    Dim pts2D(pfEx.Punti3D.Length - 1) As PointF
                    For i1 = 0 To pfEx.Punti3D.Length - 1
                        Dim pRot = Ruota3Dglobale(pfEx.Punti3D(i1), dc)
                        pts2D(i1) = Proietta(pRot, dc)
                    Next
                    ' No Colore is set on the scaled face, so its fill uses whatever default the
                    ' Faccia3D object holds.
                    pfEx.Punti2D = pts2D
                    pfEx.MediaX = CSng(pfEx.Punti3D.Average(Function(px) px.X))
                    pfEx.MediaY = CSng(pfEx.Punti3D.Average(Function(py) py.Y))
                    pfEx.MediaZ = CSng(pfEx.Punti3D.Average(Function(pz) pz.Z))

                    ' Aggiunge la faccia deformata a FacceSfalsate
                    FacceSfalsate.Add(pfEx)
                End If
            Next

        ElseIf ComandoDisegno.Descr = "Incolla Dagli Appunti" Then
            ' Impostazioni parametri statici
            Dim vTx = ComandoDisegno.Punto1.X
            Dim vTy = ComandoDisegno.Punto1.Y
            Dim vTz = ComandoDisegno.Punto1.Z

            ' Generazione FacceOriginali dagli OggettiCopiati
            For Each OgC In OggettiAppunti

                ' Pasted objects come from OggettiAppunti, not from the selection, and every point
                ' goes through PunteggiatoP3D with the coordinates of Punto1.
                For Each fc In OgC.GeneraFacce(-1)
                    If fc.Punti3D IsNot Nothing AndAlso fc.Punti3D.Length >= 2 Then
                        Dim ptsRaw() As Point3D = fc.Punti3D.Select(Function(p) PunteggiatoP3D(p, vTx, vTy, vTz)).ToArray()
                        ' The shifted points are written back into the face returned by
                        ' GeneraFacce, and that same face is then added to the preview.
                        fc.Punti3D = ptsRaw

                        Dim pts2FC(ptsRaw.Length - 1) As PointF

                        ' Proiezione dei punti traslati
                        For i1 = 0 To ptsRaw.Length - 1
                            Dim pRot = Ruota3Dglobale(ptsRaw(i1), dc)
                            pts2FC(i1) = Proietta(pRot, dc)
                        Next
                        fc.Punti2D = pts2FC
                        ' calcola media
                        fc.MediaX = CSng(ptsRaw.Average(Function(px) px.X))
                        fc.MediaY = CSng(ptsRaw.Average(Function(py) py.Y))
                        fc.MediaZ = CSng(ptsRaw.Average(Function(pz) pz.Z))

                        fc.Visibile = True
                        fc.mostraNascoste = True

                        FacceSfalsate.Add(fc)
                    End If
                Next
            Next

        End If

        ' Faces are drawn from highest to lowest MediaZ, so a face's place in the paint order
        ' depends only on that average.
        For Each fc1 In FacceSfalsate.OrderByDescending(Function(fx) fx.MediaZ)
            ' Caso A: Linea/Polilinea
            If fc1.Punti3D IsNot Nothing AndAlso fc1.Punti3D.Length = 2 Then
                ' Any face with exactly two 3D points is drawn as a single segment by
                ' DisegnaLinea. This happens without the clipRect test, whatever Punti2D holds.
                DisegnaLinea(fc1, Color.Gold, dc, 0F, 0F)
                ' Caso B: Facce (superfici/cerchi) con Punti2D
            ElseIf fc1.Punti2D IsNot Nothing AndAlso fc1.Punti2D.Length >= 3 Then
                ' Faces whose 2D bounding box does not touch clipRect are skipped entirely.
                If BoundingBox(fc1.Punti2D).IntersectsWith(clipRect) Then
                    dc.Output.DrawLines(ModD3d25.PenGold, fc1.Punti2D)
                    ' Linea, Polilinea and Curva sources stay open and unfilled. Any other source,
                    ' including an unset OggettoOrigine, gets a closing segment and a fill.
                    If Not TypeOf (fc1.OggettoOrigine) Is Linea AndAlso Not TypeOf (fc1.OggettoOrigine) Is Polilinea AndAlso Not TypeOf (fc1.OggettoOrigine) Is Curva Then
                        dc.Output.DrawLine(ModD3d25.PenGold, fc1.Punti2D(0), fc1.Punti2D(fc1.Punti2D.Length - 1))
                        ' The fill uses the face colour at alpha 150 out of 255, so the geometry
                        ' underneath stays partly visible.
                        Using brushfc As New SolidBrush(Color.FromArgb(150, fc1.Colore))
                            If fc1.Buchi Is Nothing OrElse fc1.Buchi.Count = 0 Then
                                ' Poligono pieno semplice
                                dc.Output.FillPolygon(brushfc, fc1.Punti2D.ToArray())
                            Else
                                ' Preproietta i buchi in 2D
                                Dim buchi2D As List(Of PointF()) = Nothing
                                If fc1.Buchi IsNot Nothing AndAlso fc1.Buchi.Count > 0 Then
                                    buchi2D = New List(Of PointF())
                                    For Each buco3D In fc1.Buchi
                                        ' Holes with fewer than three points cannot form a
                                        ' polygon, so they are skipped before projection.
                                        If buco3D Is Nothing OrElse buco3D.Length < 3 Then Continue For
                                        Dim buco2D(buco3D.Length - 1) As PointF
                                        For i As Integer = 0 To buco3D.Length - 1
                                            Dim pRot As Point3D = Ruota3Dglobale(buco3D(i), dc)
                                            buco2D(i) = Proietta(pRot, dc)
                                        Next
                                        buchi2D.Add(buco2D)
                                    Next
                                End If
                                ' Poligono con foro tramite GraphicsPath (OddEven)
                                Using gp As New GraphicsPath(FillMode.Alternate)
                                    ' Alternate fill mode leaves the inside of each added hole
                                    ' polygon unfilled, which cuts the holes out of the outer
                                    ' face.
                                    gp.AddPolygon(fc1.Punti2D)
                                    For Each buco2D In buchi2D
                                        gp.AddPolygon(buco2D)
                                    Next
                                    dc.Output.FillPath(brushfc, gp)
                                End Using
                            End If
                        End Using
                    End If
                End If
            End If
        Next

    End Sub

#End Region

#End Region

#End Region


End Module

Imports System.Math
Imports System.Runtime.InteropServices
Imports TORSALIN.ModD3d25

Partial Public Module ModEstendiTaglia

#Region "Funzioni Taglia e Differenza"


    ''' <summary>
    ''' Builds the cut preview for one planar face and appends one entry to ObjPreview. It returns
    ''' without adding anything when the face has fewer than 3 vertices, when there are fewer than 2
    ''' cuts on a non-arc face, or when no edges, loops or qualifying loop remain.
    ''' </summary>
    Private Sub AggiornaPreviewTagliaFacciaPlanare(cluster As IOggettoDraw,
                                                    vertCluster As List(Of Point3D),
                                                    cutsBordo As List(Of CutInfo),
                                                    cutsIntersezioni As List(Of CutInfo),
                                                    cutsInterni As List(Of CutInfo),
                                                    CentroTaglioF As PointF,
                                                    dc As DrawContext)

        ' Costruisci allCuts (boundary + intersezioni + interni)

        If cluster Is Nothing OrElse vertCluster Is Nothing OrElse vertCluster.Count < 3 Then Exit Sub

        Dim nBordoCluster = If(cutsBordo Is Nothing, 0, cutsBordo.Count)
        Dim nInterCluster = If(cutsIntersezioni Is Nothing, 0, cutsIntersezioni.Count)
        Dim nInNCluster = If(cutsInterni Is Nothing, 0, cutsInterni.Count)
        Dim NumTagli = nBordoCluster + nInterCluster + nInNCluster

        ' un arco puo' essere tagliato con meno tagli
        If NumTagli < 2 AndAlso Not TypeOf cluster Is Arco Then Exit Sub

        ' ── Costruisci la lista di TUTTI i tagli (bordo + intersezioni + interni) ────

        Dim allCuts As New List(Of CutInfo)

        ' Vertici originali della faccia (ciascuno funge da "taglio" invisibile)
        For k As Integer = 0 To vertCluster.Count - 1
            ' Face vertices go in as pseudo-cuts with idxTargetSeg -1, so within a group of the
            ' same target they sort ahead of the real cuts.
            allCuts.Add(New CutInfo With {
                .P = vertCluster(k), .Target = cluster,
                .idxSeg = k, .tSeg = 0.0F,
                .idxTargetSeg = -1, .tTarget = 0, ' tTarget = 0 non ci interessa e' solo un punto
                .idxClusterEdge = -1, .tCluster = -1
            })
        Next

        Dim outerLoopEdges As New List(Of CutInfo)()
        outerLoopEdges.AddRange(allCuts)
        If cutsBordo IsNot Nothing Then outerLoopEdges.AddRange(cutsBordo)
        If cutsIntersezioni IsNot Nothing Then outerLoopEdges.AddRange(cutsIntersezioni)
        If cutsInterni IsNot Nothing Then outerLoopEdges.AddRange(cutsInterni)

        ' Any border cut makes this an edge cut. Only intersection or interior cuts make it a
        ' hole.
        Dim isFilo = (cutsBordo IsNot Nothing AndAlso cutsBordo.Count > 0)
        Dim isForo = Not isFilo

        ' ── Sotto-segmentazione bordo cluster originale ───────────────────────────────
        ' Inserisce il punto d'intersezione nel loop del bordo cluster,

        Dim sotto As New List(Of (P1 As Point3D, P2 As Point3D))
        Dim clusterVsCnt = vertCluster.Count

        For iE As Integer = 0 To clusterVsCnt - 1

            Dim vInizio As Point3D = vertCluster(iE)
            ' The Mod wraps the last vertex back to the first, so the outline is closed.
            Dim vFine As Point3D = vertCluster((iE + 1) Mod clusterVsCnt)

            ' punti d'intersezione sul lato iE
            Dim segPts = (From p In If(cutsBordo, New List(Of CutInfo))
                          Where p.idxClusterEdge = iE).
                          OrderBy(Function(ci) ci.tCluster).ToList

            ' sotto-segmenta il lato con i punti trovati
            Dim lSubs As New List(Of Point3D)
            lSubs.Add(vInizio)
            For Each pI As CutInfo In segPts : lSubs.Add(pI.P) : Next ' inserisco il punto intersezione di taglio
            lSubs.Add(vFine)

            ' aggiungi nella lista "sotto" i segmenti generati
            For k = 0 To lSubs.Count - 2
                ' Drops zero-length pieces, which appear when a cut falls on a vertex or two cuts
                ' coincide within 1e-5.
                If Distanza(lSubs(k), lSubs(k + 1)) > 0.00001F Then
                    sotto.Add((lSubs(k), lSubs(k + 1)))
                End If
            Next

        Next

        ' ── LOOP PRINCIPALE: per ogni target, genera i segmenti di taglio ─────────────

        ' colleziona forma dei tagli
        ' ── tagli nell’orientamento della REGIONE (P1->P2) ma con
        '    Target = ORIGINALE (segmento che taglia il raggio) ───────────────────────

        Dim cutsTargetOriented As New List(Of (P1 As Point3D, P2 As Point3D))

        Dim SegmentiTarget = outerLoopEdges.Where(Function(p) CutSuTargetOriginale(p, Lista1D3DH)).
                                            GroupBy(Function(ci) ci.Target)

        ' punti di taglio sul bordo del cluster
        Dim puntiBordo As New HashSet(Of String)
        If cutsBordo IsNot Nothing Then
            For Each cb In cutsBordo
                ' Coordinates rounded to 6 decimals become the key, so points computed separately
                ' still match. For example, 1.0000004 and 0.9999996 both give 1.000000.
                puntiBordo.Add($"{cb.P.X:F6}|{cb.P.Y:F6}|{cb.P.Z:F6}")
            Next
        End If

        Dim IsAtTaglio = Function(pt As Point3D) As Boolean
                             Return puntiBordo.Contains($"{pt.X:F6}|{pt.Y:F6}|{pt.Z:F6}")
                         End Function

        For Each tGrouped In SegmentiTarget

            Dim targetIsObj = tGrouped.Key

            Dim punTo = (From c In tGrouped Order By c.idxTargetSeg,
                                              c.tTarget Select c).ToList

            ' AndAlso binds tighter than OrElse. A group with fewer than 2 points is skipped only
            ' when the face is not an arc.
            If punTo Is Nothing OrElse punTo.Count < 2 AndAlso Not TypeOf cluster Is Arco Then Continue For

            Dim Facce = targetIsObj.GeneraFacce(-1)
            If Facce Is Nothing Then Facce = New List(Of Faccia3D)()

            If punTo.Count = 2 Then
                ' una solo coppia taglio
                Dim segStart As Point3D = punTo(0).P
                Dim segEndQ As Point3D = punTo(1).P
                ' Continue For here also skips the closing segment for this target.
                If Distanza(segStart, segEndQ) <= 0.00001F Then Continue For
                cutsTargetOriented.Add((segStart, segEndQ))
            Else
                For I As Integer = 0 To punTo.Count - 2
                    Dim segsStart = punTo(I).P
                    Dim segEndQ = punTo(I + 1).P
                    If Distanza(segsStart, segEndQ) <= 0.00001F Then Continue For
                    ' A segment is kept if any one of these conditions holds. It is dropped only
                    ' when it joins two border cut points of a non-1D target that has faces, and
                    ' lies neither on the face outline nor on the target's own outline.
                    If Not IsAtTaglio(segsStart) OrElse Not IsAtTaglio(segEndQ) OrElse
                        IsObj1D(punTo(I).Target) OrElse IsObj1D(punTo(I + 1).Target) OrElse
                        SegmentoSuBordoSup(segsStart, segEndQ, vertCluster) OrElse
                        Facce.Count <= 0 OrElse SegmentoSuBordoOggetto(segsStart, segEndQ, Facce) Then
                        cutsTargetOriented.Add((segsStart, segEndQ))
                    End If
                Next
            End If

            ' aggiungi Ultimo segmento di chiusura tra tagli successivi
            ' bisogna ignorare obj 1D
            If Not IsObj1D(targetIsObj) Then

                Dim segStartL = punTo(0).P
                Dim segEndL = punTo.Last.P
                ' For a single-point group (arcs only), start and end coincide, so no closing
                ' segment is added.
                If Distanza(segStartL, segEndL) <= 0.00001F Then Continue For
                If Not IsAtTaglio(segStartL) OrElse Not IsAtTaglio(segEndL) OrElse
                    IsObj1D(punTo(0).Target) OrElse IsObj1D(punTo.Last.Target) OrElse
                    SegmentoSuBordoSup(segStartL, segEndL, vertCluster) OrElse
                    Facce.Count <= 0 OrElse SegmentoSuBordoOggetto(segStartL, segEndL, Facce) Then
                    ' The closing segment is added reversed, from last to first. With exactly two
                    ' points it duplicates the pair; the duplicate is removed in step 5.
                    cutsTargetOriented.Add((segEndL, segStartL))
                End If
            End If

        Next

        ' unisci i segmenti del bordo con quelli dei tagli
        sotto.AddRange(cutsTargetOriented)
        If sotto.Count = 0 Then Exit Sub

        ' ── Step 5: Mesh unificato degli edge (come GeneraRegioniDifferenza_Mesh) ─────

        ' Step unificazione (stesso codice di GeneraRegioniDifferenza_Mesh step 5) ─
        Dim seenEdgesPrev As New HashSet(Of String)
        Dim uniqueEdgesForPreview As New List(Of (P1 As Point3D, P2 As Point3D))
        For Each se In sotto
            If Distanza(se.P1, se.P2) < 0.00001F Then Continue For
            Dim kk As String
            ' Orders the endpoints by X, then Y, then Z, so both directions of an edge produce the
            ' same key. The first occurrence is kept.
            If se.P1.X < se.P2.X OrElse (se.P1.X = se.P2.X AndAlso se.P1.Y < se.P2.Y) OrElse
                        (se.P1.X = se.P2.X AndAlso se.P1.Y = se.P2.Y AndAlso se.P1.Z <= se.P2.Z) Then
                kk = $"{se.P1.X:F6},{se.P1.Y:F6},{se.P1.Z:F6}|{se.P2.X:F6},{se.P2.Y:F6},{se.P2.Z:F6}"
            Else
                kk = $"{se.P2.X:F6},{se.P2.Y:F6},{se.P2.Z:F6}|{se.P1.X:F6},{se.P1.Y:F6},{se.P1.Z:F6}"
            End If
            If seenEdgesPrev.Add(kk) Then uniqueEdgesForPreview.Add(se)
        Next
        sotto = uniqueEdgesForPreview

        If sotto.Count = 0 Then Exit Sub

        ' ── Step 6: Costruisci mesh element con twin, ordina per angolo ──────────────
        Dim hesPrev As New List(Of HE)
        Dim heByStartPrev As New Dictionary(Of Point3D, List(Of HE))(New Point3DComparer)

        For Each se In sotto
            Dim heP1toP2 As New HE With {.FromP = se.P1, .ToP = se.P2}
            Dim heP2toP1 As New HE With {.FromP = se.P2, .ToP = se.P1}
            ' Each edge becomes two opposite half-edges linked as twins, and the loop walk below
            ' relies on these links.
            heP1toP2.Twin = heP2toP1 : heP2toP1.Twin = heP1toP2

            ' Flag bordo: questo heP1toP2 itinera lungo il bordo originario del cluster?
            Dim b = SegmentoSuBordoSup(se.P1, se.P2, vertCluster)
            heP1toP2.IsBordo = b
            heP2toP1.IsBordo = b

            hesPrev.Add(heP1toP2) : hesPrev.Add(heP2toP1)

            If Not heByStartPrev.ContainsKey(heP1toP2.FromP) Then
                heByStartPrev(heP1toP2.FromP) = New List(Of HE)
            End If
            If Not heByStartPrev.ContainsKey(heP2toP1.FromP) Then
                heByStartPrev(heP2toP1.FromP) = New List(Of HE)
            End If
            heByStartPrev(heP1toP2.FromP).Add(heP1toP2)
            heByStartPrev(heP2toP1.FromP).Add(heP2toP1)
        Next

        ' Ordina i raggi attorno a ogni vertice per angolo crescente
        For Each kvp In heByStartPrev
            Dim rays = kvp.Value
            If rays Is Nothing OrElse rays.Count = 0 Then Continue For

            For Each Ray In rays
                ' Angles are measured after rotation and projection with dc, so the order of rays
                ' follows the current view.
                Dim sPA = Proietta(Ruota3Dglobale(Ray.FromP, dc), dc)
                Dim sPB = Proietta(Ruota3Dglobale(Ray.ToP, dc), dc)
                Ray.Angle = Math.Atan2(sPB.Y - sPA.Y, sPB.X - sPA.X)
            Next

            rays.Sort(AddressOf CompareHeByAngle)
        Next

        '------------------------------------------------------------------------------------

        Dim PI_2_T As Double = 2 * Math.PI
        Dim NextAngleT = Function(aT As Double) (aT + PI_2_T) Mod PI_2_T

        Dim EpsAngleT As Double = 0.000000001

        ' avanza lungo il next piu' vicino
        Dim NextHeT = Function(rays As List(Of HE), incIdx As Integer) As Integer

                          ' With only one ray there is no other way out of the vertex, so the walk
                          ' stops there.
                          If rays.Count < 2 Then Return -1

                          ' circolare con la vertice di partenza
                          Dim nextIndexT As Integer = (incIdx + 1 + rays.Count) Mod rays.Count

                          Return nextIndexT

                      End Function

        ' --- Estrai tutte le facce minime dal PUNTO mesh (loop per il piu' vicino) ---
        ' es attraverso gli angoli dei macro vertici si cerca la scorciatoia piu' vicina
        ' dirigendosi sempre al raggio piu' vicino
        Dim allLoops As New List(Of List(Of Point3D))
        For Each ray In hesPrev
            ' Each half-edge is used at most once, so it belongs to at most one loop. Because both
            ' directions exist, the outer boundary is traced as a loop as well.
            If ray.Used Then Continue For

            Dim LoopCurrent As New List(Of Point3D)
            Dim inc = ray
            Do
                inc.Used = True
                LoopCurrent.Add(inc.FromP)

                ' ordinati per angolo crescente dal piu' piccolo al piu' grande
                Dim ordRayPrev As List(Of HE) = Nothing

                If Not heByStartPrev.TryGetValue(inc.ToP, ordRayPrev) OrElse ordRayPrev Is Nothing OrElse ordRayPrev.Count = 0 Then Exit Do
                Dim iCur As Integer = ordRayPrev.IndexOf(inc.Twin)
                If iCur < 0 Then Exit Do

                ' next ray
                Dim iT As Integer = NextHeT(ordRayPrev, iCur)

                ' se -1 non esiste un modo per tornare indietro al punto di partenza
                If iT < 0 Then Exit Do
                inc = ordRayPrev(iT)

            Loop While Not ReferenceEquals(inc, ray) AndAlso LoopCurrent.Count < 5000

            ' Sbagliato se non ha trovato loop valido (deve ricostruire loop
            ' abbastanza grande (>=3).
            If LoopCurrent.Count >= 3 Then allLoops.Add(LoopCurrent)

        Next

        If allLoops.Count = 0 Then Exit Sub

        '------------------------------------------------------------------------------------

        ' Creiamo prima il poligono piu' grande sapendo che dovrebbe
        ' comprendere tutti gli altri poligoni che siano ancora piu' piccoli. Tranne volute eccezzioni.
        Dim IsLoopSuBordoSup = Function(Loop_ As List(Of Point3D)) As Boolean

                                   ' verifica che non sia un loop che si affaccia sul bordo
                                   ' e' possibile scartare un poligono perche' il foro unisce
                                   ' due punti vicini. In questo modo intercetto buchi all'interno di intaccature
                                   ' nel bordo e' il buco non tocca direttamente il bordo

                                   If SegmentoSuBordoSup(Loop_(0), Loop_(1), vertCluster) Then Return True
                                   ' Only the first edge and the closing edge are tested against
                                   ' the face outline.
                                   If SegmentoSuBordoSup(Loop_(Loop_.Count - 1), Loop_(0), vertCluster) Then Return True

                                   Return False

                               End Function

        Dim clusterLoop As List(Of Point3D) = Nothing
        Dim minArea As Double = Double.MaxValue

        For Each Loop_ In allLoops

            ' Cerco loop_ valido

            If Loop_ Is Nothing OrElse Loop_.Count < 3 Then Continue For
            ' loops piani 3D
            Dim Loop2DF = Loop_.Select(Function(p) Proietta(Ruota3Dglobale(p, dc), dc)).ToArray

            ' controlla se e' un foro o filo
            If isForo OrElse PointInPolygon2D(CentroTaglioF, Loop2DF, 0.00001F) Then

                If isFilo Then
                    ' per i fili il loop deve avere almeno un lato sul bordo del cluster
                    Dim toccaBordo As Boolean = False
                    For I As Integer = 0 To Loop_.Count - 1
                        If SegmentoSuBordoSup(Loop_(I), Loop_((I + 1) Mod Loop_.Count), vertCluster) Then
                            toccaBordo = True
                            Exit For
                        End If
                    Next
                    If Not toccaBordo Then Continue For
                Else
                    ' per i fori, se il loop tocca i vertici del cluster, non E' VALIDO
                    If vertCluster.Any(Function(p) Loop_.Contains(p)) Then Continue For
                End If

                ' For edge cuts, loops whose first or closing edge lies on the outline are
                ' dropped. The border edge required above must therefore be somewhere else in the
                ' loop.
                If isForo OrElse Not IsLoopSuBordoSup(Loop_) Then

                    ' Calcola area
                    Dim areaEsteso = Math.Abs(AreaPoligono2D(Loop2DF))

                    ' tiene il loop con l'area piu' piccola
                    If areaEsteso > 0.00001F AndAlso areaEsteso < minArea Then
                        minArea = areaEsteso
                        clusterLoop = Loop_
                    End If

                End If

            End If

        Next

        ' Il poligono deve entrare esattamente nel buco se e' un foro oppure
        ' estenderlo per tagliare il filo.

        If clusterLoop Is Nothing Then Exit Sub

        Dim Loop2DF2 = clusterLoop.Select(Function(p) Proietta(Ruota3Dglobale(p, dc), dc)).ToArray
        ' For edge cuts the chosen loop already contains the centre, so this is always 0 and the
        ' complementary regions are always built. For holes it can be 1, and RegioniComplementari
        ' stays Nothing.
        Dim undoSettings = If(Not PointInPolygon2D(CentroTaglioF, Loop2DF2, 0.00001F), 1, 0)

        ' -------------------------------------------------------------
        ' --- REGIONI COMPLEMENTARI (se loop ha spigoli in comune) ---
        ' -------------------------------------------------------------
        Dim regioniComplementari As List(Of List(Of Point3D)) = Nothing

        If Not isForo AndAlso undoSettings = 0 Then

            ' loop che hanno spigoli in comune con clusterLoop, 
            ' es. segmenti che si ripercorrono
            regioniComplementari = New List(Of List(Of Point3D))
            For Each loop2 In allLoops

                ' e' lo stesso loop facciamo un controllo inutile
                If ReferenceEquals(loop2, clusterLoop) OrElse StessoLoop(loop2, clusterLoop, 0.00001F) Then Continue For
                If IsLoopSuBordoSup(loop2) Then Continue For
                Dim faccia As New Faccia3D With {.Punti3D = loop2.ToArray}
                Dim haSpigoliComuni = False
                For I As Integer = 0 To clusterLoop.Count - 1
                    Dim p1 = clusterLoop(I)
                    Dim p2 = clusterLoop((I + 1) Mod clusterLoop.Count)
                    ' loop2 is kept when any vertex or edge midpoint of the selected loop is not
                    ' inside it.
                    Dim cdm = 0.5F * (p1 + p2)
                    ' se almeno un punto non e' dentro la faccia, ha spigoli in comune
                    If Not PuntoDentroFaccia(p1, faccia) OrElse Not PuntoDentroFaccia(p2, faccia) OrElse
                        Not PuntoDentroFaccia(cdm, faccia) Then
                        haSpigoliComuni = True
                        Exit For
                    End If
                Next
                If haSpigoliComuni Then regioniComplementari.Add(loop2)
            Next

            ' se NON unioFilo carico solo il poligoni piu' piccoli (attorno)
            ' perche' significa che oltre ad avere il punto centrale e' riuscito a 
            ' togliersi dal buco che lo tratteneva nel foro.

            If regioniComplementari.Count > 1 Then

                Dim unioFilo As Boolean = True
                ' Merges any two regions that share an edge, in either direction, and restarts the
                ' scan after each merge. Every merge lowers the count by one, so the loop ends.
                While unioFilo
                    unioFilo = False
                    For I As Integer = 0 To regioniComplementari.Count - 2
                        For J As Integer = I + 1 To regioniComplementari.Count - 1
                            Dim loopA = regioniComplementari(I)
                            Dim loopB = regioniComplementari(J)
                            ' I loopA/loopB sono coppie di cut. Poligoni orientati
                            Dim perimetroA As New List(Of (P1 As Point3D, P2 As Point3D))
                            Dim perimetroB As New List(Of (P1 As Point3D, P2 As Point3D))

                            For K As Integer = 0 To loopA.Count - 1
                                Dim p1 = loopA(K)
                                Dim p2 = loopA((K + 1) Mod loopA.Count)
                                If Distanza(p1, p2) > 0.00001F Then perimetroA.Add((p1, p2))
                            Next
                            For K As Integer = 0 To loopB.Count - 1
                                Dim p1 = loopB(K)
                                Dim p2 = loopB((K + 1) Mod loopB.Count)
                                If Distanza(p1, p2) > 0.00001F Then perimetroB.Add((p1, p2))
                            Next
                            ' cerca e rimuovi segmenti uguali (in ordine opposto)
                            Dim hasUnioFilo As Boolean = False
                            ' Walking backwards keeps the remaining indices valid after RemoveAt.
                            For K As Integer = perimetroA.Count - 1 To 0 Step -1
                                Dim startA As Point3D = perimetroA(K).Item1
                                Dim endA As Point3D = perimetroA(K).Item2
                                For J1 As Integer = perimetroB.Count - 1 To 0 Step -1
                                    Dim startB As Point3D = perimetroB(J1).Item1
                                    Dim endB As Point3D = perimetroB(J1).Item2
                                    If (startA = startB AndAlso endA = endB) OrElse
                                        (startA = endB AndAlso endA = startB) Then
                                        perimetroA.RemoveAt(K)
                                        perimetroB.RemoveAt(J1)
                                        hasUnioFilo = True
                                        Exit For
                                    End If
                                Next
                            Next
                            If hasUnioFilo Then
                                Dim perimetroC As New List(Of (P1 As Point3D, P2 As Point3D))
                                perimetroC.AddRange(perimetroA)
                                perimetroC.AddRange(perimetroB)
                                ' If no loop can be rebuilt, the pair stays unmerged and the scan
                                ' moves on.
                                Dim listaLoop As List(Of List(Of Point3D)) = RicostruisciLoopsDaSegmenti(perimetroC)
                                If listaLoop IsNot Nothing AndAlso listaLoop.Count > 0 Then
                                    ' aggiorna la lista
                                    regioniComplementari.RemoveAt(J)
                                    regioniComplementari.RemoveAt(I)
                                    ' Only the first rebuilt loop is kept. Any further loops from
                                    ' the union are discarded.
                                    regioniComplementari.Add(listaLoop(0))
                                    unioFilo = True
                                    Exit For
                                End If
                            End If
                        Next
                        If unioFilo Then Exit For
                    Next
                End While

            End If

        End If

        ' ObjPreview is never created here, so it must already be assigned.
        ObjPreview.Add(New ObjPreviewInfo With {
                 .Cluster = cluster,
                 .IsTaglio = True,
                 .IsForo = isForo,
                 .TagliareDa = undoSettings,
                 .LoopSelezionato = clusterLoop,
                 .RegioniComplementari = regioniComplementari
                 })

    End Sub


#End Region

End Module

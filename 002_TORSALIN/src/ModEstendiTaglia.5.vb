Imports System.Drawing

Partial Public Module ModEstendiTaglia

    Private Sub AggiornaPreviewTagliaObj3D(cluster As IOggettoDraw, dc As DrawContext)

        Dim bCluster = cluster.GetBox3D()
        If Not bCluster.IsValid() Then Exit Sub

        ' 1. Raccogli target
        Dim targetList As New List(Of IOggettoDraw)
        For Each trg In OggettiSelezionati
            If trg Is Nothing Then Continue For
            Dim bTarget = trg.GetBox3D()
            If bTarget.IsValid() AndAlso ClusterIntersecaTarget(bCluster, bTarget, 0.000001) Then
                targetList.Add(trg)
            End If
        Next

        If targetList.Count = 0 Then Exit Sub

        ' The cluster must be in the list so its intersections with the targets are computed.
        ' Contains prevents a duplicate when the cluster is itself among the selected objects.
        If Not targetList.Contains(cluster) Then targetList.Add(cluster)
        DeterminaIntersezioni(targetList)
        If SegmentiIntersezione Is Nothing OrElse SegmentiIntersezione.Count = 0 Then Exit Sub

        Dim numTargets2D As Integer = ContaTargets2D(cluster, targetList)
        Dim segDaUsare As List(Of SegmentoIntersezione) = Nothing

        If numTargets2D >= 1 Then
            ' -------------------------------------------------
            ' Caso 2D o 2D+1D:
            ' usiamo SegmentiIntersezionePreview (inclusi nastri virtuali)
            ' e NON tocchiamo SegmentiIntersezione "vero".
            ' -------------------------------------------------
            If SegmentiIntersezionePreview Is Nothing Then
                SegmentiIntersezionePreview = New List(Of SegmentoIntersezione)()
            End If
            ' Clearing first keeps previews from earlier calls from piling up.
            ' SegmentiIntersezione is copied in, never modified.
            SegmentiIntersezionePreview.Clear()

            ' partiamo dalla lista "vera" come richiesto,
            ' e arricchiamo con i dati visuali (nastri)
            SegmentiIntersezionePreview.AddRange(SegmentiIntersezione)

            AggiungiBuiltEdgesObj3DObj2D(cluster, targetList)

            If SegmentiIntersezionePreview.Count = 0 Then Exit Sub

            segDaUsare = SegmentiIntersezionePreview

        Else
            ' -------------------------------------------------
            ' Caso 0D o sola 1D:
            ' usiamo SOLO SegmentiIntersezione (veri punti/segmenti)
            ' → niente nastri virtuali, niente centroidi finti,
            '   niente buchi/raccordi/forme strane.
            ' -------------------------------------------------
            segDaUsare = SegmentiIntersezione
        End If

        ' --- caso 2D "puro": riservato alla preview osso
        If numTargets2D = 1 Then
            Dim loop2D = RicavaLoopIntersezioneOverlay(cluster, segDaUsare)
            If loop2D IsNot Nothing AndAlso loop2D.Count >= 3 Then
                loop2D = NormalizzaLoopCCW(loop2D, dc)
                Dim gestioneTagliare = CalcolaTagliareDaObj3D(cluster, dc)
                If gestioneTagliare <> -1 Then
                    Dim objTrg As IOggettoDraw = Nothing
                    For Each t2D In targetList
                        If t2D Is Nothing OrElse t2D Is cluster Then Continue For
                        If IsObj2D(t2D) Then
                            objTrg = t2D
                            Exit For
                        End If
                    Next
                    If objTrg IsNot Nothing Then
                        ObjPreview.Add(New ObjPreviewInfo With {
                            .Cluster = cluster,
                            .Target = objTrg,
                            .IsTaglio = True,
                            .IsForo = False,
                            .TagliareDa = gestioneTagliare,
                            .LoopSelezionato = loop2D,
                            .RegioniComplementari = Nothing
                        })
                        ' Leaving here skips the generic grouping below. If no loop, no valid
                        ' TagliareDa or no 2D target is found, execution falls through to the
                        ' generic path instead.
                        Exit Sub
                    End If
                End If
            End If
        End If

        ' --- Caso generico con possibile 2D + 1D
        Dim segs = segDaUsare.Where(Function(s) s.ObjA IsNot Nothing AndAlso s.ObjB IsNot Nothing) _
                 .GroupBy(Function(s)
                              Dim k1 = s.ObjA.GetType().Name & "#" & CStr(s.ObjA.ID)
                              Dim k2 = s.ObjB.GetType().Name & "#" & CStr(s.ObjB.ID)
                              ' Ordinal ordering makes the key independent of which object is
                              ' ObjA. A Linea with ID 3 and a Cubo with ID 7 give "Cubo#7|Linea#3"
                              ' either way. The type name keeps equal IDs of different types from
                              ' merging.
                              Return If(String.CompareOrdinal(k1, k2) <= 0,
                                        k1 & "|" & k2,
                                        k2 & "|" & k1)
                          End Function) _
                 .ToList()

        For Each pairGroup In segs
            Dim pts As New List(Of Point3D)()
            Dim listSeg As New List(Of SegmentoIntersezione)(pairGroup)

            ' Groups that involve a 1D object produce no preview entry in this path.
            Dim hasTarget1D As Boolean = listSeg.Any(Function(s) IsObj1D(s.ObjA) OrElse IsObj1D(s.ObjB))

            For Each seg In listSeg
                If seg.A Is Nothing OrElse seg.B Is Nothing Then Continue For
                ' Segments shorter than 0.00001 are skipped so they add no near-coincident points.
                If Distanza(seg.A, seg.B) < 0.00001F Then Continue For
                pts.Add(seg.A)
                pts.Add(seg.B)
            Next
            pts = pts.Distinct().ToList()

            ' At least 3 distinct points are needed to form a hull.
            If Not hasTarget1D AndAlso pts.Count >= 3 Then
                ' All segments in a group share the same unordered pair, so the first one is
                ' enough to find the object that is not the cluster.
                Dim objTarget As IOggettoDraw = If(listSeg(0).ObjA Is cluster, listSeg(0).ObjB, listSeg(0).ObjA)

                ' calcolo del TagliareDa nel normale percorso Obj3D–Obj2D
                Dim ptsInSegs = listSeg.SelectMany(Function(s) New Point3D() {s.A, s.B}).ToList()
                ' The centre averages every segment endpoint, repeats and very short segments
                ' included, so shared endpoints weigh more than in pts. Segments (0,0,0)-(2,0,0)
                ' and (2,0,0)-(2,2,0) give centre (1.5, 0.5, 0).
                Dim centro As New Point3D(
                ptsInSegs.Average(Function(p) p.X),
                ptsInSegs.Average(Function(p) p.Y),
                ptsInSegs.Average(Function(p) p.Z)
            )
                Dim pp = Proietta(Ruota3Dglobale(centro, dc), dc)
                Dim tagliareDa As Integer = 1
                Dim ptss = pts.Select(Function(p) Proietta(Ruota3Dglobale(p, dc), dc)).ToArray()
                Dim polyPts = ConvexHull2D(ptss.ToList())
                ' TagliareDa stays 1 when the projected points give no hull of at least 3
                ' vertices, for example when they are collinear on screen. It becomes 0 only when
                ' the projected centre lies inside the hull, with tolerance 0.00001.
                If polyPts IsNot Nothing AndAlso polyPts.Count >= 3 Then
                    If PointInPolygon2D(pp, polyPts.ToArray(), 0.00001F) Then
                        tagliareDa = 0
                    Else
                        tagliareDa = 1
                    End If
                End If

                ' LoopSelezionato stores the distinct 3D points, not the screen hull.
                ObjPreview.Add(New ObjPreviewInfo With {
                    .Cluster = cluster,
                    .Target = objTarget,
                    .IsTaglio = True,
                    .IsForo = False,
                    .TagliareDa = tagliareDa,
                    .LoopSelezionato = pts,
                    .RegioniComplementari = Nothing
                })
            End If
        Next

    End Sub

    Public Sub ApplicaTagliaDaPreview(ByRef msgErr As String, dc As DrawContext)

        If Not ObjPreviewAttivo OrElse ObjPreview Is Nothing OrElse ObjPreview.Count = 0 Then Return
        If FacceTarget Is Nothing OrElse FacceTarget.Count = 0 Then Return

        ' Inflate widens the screen area by 2 on every side, so faces touching the border still
        ' count.
        Dim areaOverlay As New RectangleF(0, 0, dc.area.Width, dc.area.Height)
        areaOverlay.Inflate(2, 2)

        ' 1) Proietto punto1/punto2 della primitiva comando in 2D schermo
        Dim pDisegnoAbsP1 = Proietta(Ruota3Dglobale(ComandoDisegno.Punto1, dc), dc)
        Dim pDisegnoAbsP2 = Proietta(Ruota3Dglobale(ComandoDisegno.Punto2, dc), dc)
        ' Coincident points would give a zero-size selection rectangle. Nudging P2 by 0.01 turns
        ' (100,50)-(100,50) into (100,50)-(100.01,50.01).
        If pDisegnoAbsP1 = pDisegnoAbsP2 Then
            pDisegnoAbsP2.X += 0.01F : pDisegnoAbsP2.Y += 0.01F
        End If

        ' 2) Rettangolo di selezione (sempre utile, lo calcolo una volta)
        Dim rectSelezione As RectangleF = RectangleF.FromLTRB(
        Math.Min(pDisegnoAbsP1.X, pDisegnoAbsP2.X),
        Math.Min(pDisegnoAbsP1.Y, pDisegnoAbsP2.Y),
        Math.Max(pDisegnoAbsP1.X, pDisegnoAbsP2.X),
        Math.Max(pDisegnoAbsP1.Y, pDisegnoAbsP2.Y)
    )

        ' 3) Raccolgo gli oggetti delle facce visibili nell'area di overlay
        Dim oggettiTmp = FacceVisibili.
        Where(Function(f) f IsNot Nothing AndAlso f.Punti2D IsNot Nothing AndAlso f.Punti2D.Length > 0).
        Where(Function(f) OverlapRect(areaOverlay, Pts2D_BoxFaccia(f))).
        Select(Function(f) f.OggettoOrigine).Distinct()

        ' Selected objects act as cutters and are never treated as targets.
        Dim targetList As List(Of IOggettoDraw) = oggettiTmp.
        Where(Function(o) Not OggettiSelezionati.Contains(o)).
        ToList()

        ' 4) SOLO a questo punto scorro SIA target SIA cluster preview (tutti here)
        For Each trg In targetList
            If trg Is Nothing Then Continue For

            ' ✅ primo controllo: se nessuna porzione è nel rettangolo → salto questo target
            If Not OggettoIntersecaRettangolo(trg, rectSelezione, dc) Then Continue For

            ' The first matching case wins, so an object counted as 1D is never tested as 2D or
            ' 3D.
            Select Case True
                ' --- Caso 1) target 1D
                Case IsObj1D(trg)
                    ' For a 1D target only its own preview entries are applied, so another 1D
                    ' object in the window does not cut it twice. Only Linea, Polilinea and Arco
                    ' clusters are handled, and others are skipped.
                    For Each entry In ObjPreview
                        If entry.Cluster Is Nothing OrElse entry.Cluster IsNot trg Then Continue For

                        Select Case True
                            Case TypeOf entry.Cluster Is Linea
                                ApplicaTagliaLinea(CType(entry.Cluster, Linea), entry)
                            Case TypeOf entry.Cluster Is Polilinea
                                ApplicaTagliaPolilinea(CType(entry.Cluster, Polilinea), entry)
                            Case TypeOf entry.Cluster Is Arco
                                ApplicaTagliaArco(CType(entry.Cluster, Arco), entry)
                        End Select
                    Next
                    Continue For

                ' --- Caso 2) target 2D
                Case IsObj2D(trg)
                    For Each entry In ObjPreview
                        If entry.LoopSelezionato Is Nothing OrElse entry.LoopSelezionato.Count = 0 Then Continue For
                        ApplicaTagliaFacciaPlanare(
                        entry.Cluster,
                        entry.LoopSelezionato,
                        entry.RegioniComplementari,
                        entry.TagliareDa,
                        entry.IsForo
                    )
                    Next
                    Continue For

                ' --- Caso 3) target 3D
                Case TypeOf trg Is Cubo _
                     OrElse TypeOf trg Is Sfera _
                     OrElse TypeOf trg Is Cilindro _
                     OrElse TypeOf trg Is Cono _
                     OrElse TypeOf trg Is Piramide _
                     OrElse TypeOf trg Is Parallelepipedo _
                     OrElse TypeOf trg Is Poliedro
                    ApplicaTagliaObj3D(trg, dc)

                Case Else
                    ' msgErr is reassigned, not appended, so it holds the message for the last
                    ' unsupported object.
                    msgErr = "Taglia non gestito per l'oggetto: " & trg.GetType().Name & vbCrLf
            End Select
        Next

        ' The preview is consumed once. A second call returns immediately until a new preview is
        ' built.
        ObjPreview.Clear()
        ObjPreviewAttivo = False
    End Sub

    Private Sub ApplicaTagliaLinea(ln As Linea, info As ObjPreviewInfo)

        If ln Is Nothing OrElse info.Tratti1D Is Nothing OrElse info.Tratti1D.Count = 0 Then Return

        ' Convenzione: in TagliaLinea il primo tratto è quello da rimuovere.
        Dim rem1D = info.Tratti1D(0)
        If rem1D.Count < 2 Then Return

        Dim pRemStart = rem1D.First()
        Dim pRemEnd = rem1D.Last()

        Dim pL1 = ln.Punto1
        Dim pL2 = ln.Punto2

        ' Caso A) rimuove tutta la linea
        If (pRemStart = pL1 AndAlso pRemEnd = pL2) OrElse
       (pRemStart = pL2 AndAlso pRemEnd = pL1) Then

            Linee.Remove(ln)
            DB_EliminaLinea(ln.ID, Nothing)

            Exit Sub
        End If


        ' Caso B) rimozione all'estremo Punto1: sposto Punto1
        If pRemStart = pL1 Then
            ' The line now starts where the removed stretch ends.
            ln.Punto1 = pRemEnd
            DB_ModificaLinea(ln, Nothing)
            Exit Sub
        End If

        ' Caso C) rimozione all'estremo Punto2: sposto Punto2
        If pRemEnd = pL2 Then
            ln.Punto2 = pRemStart
            DB_ModificaLinea(ln, Nothing)
            Exit Sub
        End If

        ' Caso D) rimozione interna: taglio la linea in due pezzi
        ' Parte originale: Punto1 -> pRemStart
        ln.Punto2 = pRemStart
        DB_ModificaLinea(ln, Nothing)

        ' Nuova linea: pRemEnd -> Punto2
        Dim lnNew As New Linea With {
                .ColoreRifObj = ln.ColoreRifObj,
                .Spessore = ln.Spessore,
                .TipoTratteggio = ln.TipoTratteggio,
                .Punto1 = pRemEnd,
                .Punto2 = pL2
            }

        Linee.Add(lnNew)
        DB_AggiungiLinea(lnNew, -1, Nothing)

    End Sub

    Private Sub ApplicaTagliaPolilinea(pl As Polilinea, info As ObjPreviewInfo)
        If pl Is Nothing OrElse info.Tratti1D Is Nothing OrElse info.Tratti1D.Count = 0 Then Return

        ' Convenzione: nella generazione del tratto il primo elemento è quello da eliminare.
        Dim rem1D = info.Tratti1D(0)
        If rem1D.Count < 2 Then Return

        Dim pRemStart = rem1D.First()
        Dim pRemEnd = rem1D.Last()

        Dim pts = pl.Punti
        If pts Is Nothing OrElse pts.Count < 2 Then Return

        ' CASO A: il tratto corrisponde a tutta la polilinea
        If (Distanza(pRemStart, pts.First()) < 0.00001F AndAlso Distanza(pRemEnd, pts.Last()) < 0.00001F) OrElse
       (Distanza(pRemEnd, pts.First()) < 0.00001F AndAlso Distanza(pRemStart, pts.Last()) < 0.00001F) Then

            Polilinee.Remove(pl)
            DB_EliminaPolilinea(pl.ID, Nothing)
            Exit Sub
        End If

        ' Trova gli indici dei segmenti polilinea che contengono pRemStart e pRemEnd
        ' (tolleranza piccola, ma coerente col resto del modulo)
        Dim idxStart As Integer = TrovaIndiceSegmento(pts, pRemStart)
        Dim idxEnd As Integer = TrovaIndiceSegmento(pts, pRemEnd)

        ' If either point lies on no segment, the polyline is left unchanged.
        If idxStart < 0 OrElse idxEnd < 0 Then Return

        ' Assicura ordine crescente lungo la polilinea
        If idxStart > idxEnd Then
            Dim tmpIdx As Integer = idxStart
            idxStart = idxEnd
            idxEnd = tmpIdx

            Dim tmpP As Point3D = pRemStart
            pRemStart = pRemEnd
            pRemEnd = tmpP
        End If

        ' Costruisci le porzioni rimanenti:
        ' - parte 1: pts(0..idxStart) + pRemStart
        ' - parte 2: pRemEnd + pts(idxEnd+1..)
        Dim part1 As New List(Of Point3D)()
        Dim part2 As New List(Of Point3D)()

        ' With 5 points, idxStart 1 and idxEnd 2, part1 is p0, p1, pRemStart and part2 is pRemEnd,
        ' p3, p4.
        For i As Integer = 0 To idxStart
            part1.Add(pts(i))
        Next
        ' The cut point is not added when it coincides with the last kept vertex, which would
        ' create a zero-length segment.
        If Distanza(part1.Last(), pRemStart) > 0.00001F Then
            part1.Add(pRemStart)
        End If

        If Distanza(pRemEnd, pts(idxEnd + 1)) > 0.00001F Then
            part2.Add(pRemEnd)
        End If
        For i As Integer = idxEnd + 1 To pts.Count - 1
            part2.Add(pts(i))
        Next

        ' A part with fewer than 2 points is discarded. When both are discarded the polyline is
        ' deleted below.
        Dim bPart1 As Boolean = (part1.Count >= 2)
        Dim bPart2 As Boolean = (part2.Count >= 2)

        ' Caso B) rimane una sola pezzo aperto → aggiorna la polilinea esistente
        If bPart1 AndAlso Not bPart2 Then
            pl.Punti = part1
            DB_ModificaPolilinea(pl, Nothing)
            Exit Sub
        End If

        If bPart2 AndAlso Not bPart1 Then
            pl.Punti = part2
            DB_ModificaPolilinea(pl, Nothing)
            Exit Sub
        End If

        ' CASO C) due pezzi aperti separati → modifica la prima, crea una nuova polilinea per la seconda
        If bPart1 AndAlso bPart2 Then
            pl.Punti = part1
            DB_ModificaPolilinea(pl, Nothing)

            ' The new polyline copies style and Raccordo but gets its own record.
            Dim plNew As New Polilinea With {
            .ColoreRifObj = pl.ColoreRifObj,
            .Spessore = pl.Spessore,
            .TipoTratteggio = pl.TipoTratteggio,
            .Raccordo = pl.Raccordo,
            .Punti = part2
        }
            Polilinee.Add(plNew)
            DB_AggiungiPolilinea(plNew, -1, Nothing)
            Exit Sub
        End If

        ' Nessuna parte aperta valida → elimina la polilinea
        Polilinee.Remove(pl)
        DB_EliminaPolilinea(pl.ID, Nothing)

    End Sub

    Private Sub ApplicaTagliaArco(arc As Arco, info As ObjPreviewInfo)

        If arc Is Nothing OrElse info.Tratti1D Is Nothing OrElse info.Tratti1D.Count = 0 Then Return

        ' Convenzione: nella generazione tratti 1D il primo elemento è quello da rimuovere.
        Dim rem1D = info.Tratti1D(0)
        If rem1D.Count < 2 Then Return

        Dim pRemStart = rem1D.First()
        Dim pRemEnd = rem1D.Last()

        Dim pArcStart = arc.PuntoInizio
        Dim pArcEnd = arc.PuntoFine

        ' CASO A) intero arco
        If (pRemStart = pArcStart AndAlso pRemEnd = pArcEnd) OrElse
       (pRemStart = pArcEnd AndAlso pRemEnd = pArcStart) Then

            Archi.Remove(arc)
            DB_EliminaArco(arc.ID, Nothing)
            Exit Sub
        End If

        ' CASO B) rimozione all'estremo PuntoInizio
        If pRemStart = pArcStart Then
            ' Only the start point moves. Centro is kept as it is.
            arc.PuntoInizio = pRemEnd
            DB_ModificaArco(arc, Nothing)
            Exit Sub
        End If

        ' CASO C) rimozione all'estremo PuntoFine
        If pRemEnd = pArcEnd Then
            arc.PuntoFine = pRemStart
            DB_ModificaArco(arc, Nothing)
            Exit Sub
        End If

        ' CASO D) rimozione interna: spezzo l'arco in due archi

        ' Parte originale: PuntoInizio -> pRemStart
        arc.PuntoFine = pRemStart
        DB_ModificaArco(arc, Nothing)

        ' Nuovo arco: pRemEnd -> PuntoFine
        Dim arcNew As New Arco With {
        .Centro = arc.Centro,
        .PuntoInizio = pRemEnd,
        .PuntoFine = pArcEnd,
        .ColoreLinea = arc.ColoreLinea,
        .SpessoreLinea = arc.SpessoreLinea,
        .TipoLinea = arc.TipoLinea,
        .Campitura = arc.Campitura,
        .ColoreRifObj = arc.ColoreRifObj,
        .Immagine = arc.Immagine
    }

        Archi.Add(arcNew)
        DB_AggiungiArco(arcNew, -1, Nothing)

    End Sub

End Module

Imports System.Drawing

Partial Public Module ModEstendiTaglia


    ''' <summary>
    ''' Splits the line at its crossings with FacceTarget and appends to ObjPreview the piece
    ''' nearest CentroTaglio, preferring visible pieces. It adds nothing when there are no
    ''' crossings.
    ''' </summary>
    Private Sub AggiornaPreviewTagliaLinea(ln As Linea,
                                       rett As RectangleF,
                                       dc As DrawContext)

        If ln Is Nothing OrElse FacceTarget Is Nothing OrElse FacceTarget.Count = 0 Then Exit Sub

        Dim tagliA As Point3D = ln.Punto1
        Dim tagliB As Point3D = ln.Punto2

        ' =========================================================
        '        TROVO INTERSEZIONI DEL TAGLIO CON LE FACCE TARGET
        ' =========================================================
        Dim cutPts As New List(Of Point3D)

        For Each f As Faccia3D In FacceTarget
            If f Is Nothing OrElse f.Punti3D Is Nothing Then Continue For

            Dim arr() As Point3D = f.Punti3D
            Dim n As Integer = arr.Length

            ' 1) EDGE-BASED (per POLY/ARCO salto l'edge di chiusura)
            For i As Integer = 0 To n - 1
                ' Polyline and arc faces are open outlines, so the edge from the last vertex back
                ' to the first is not real and is skipped.
                If TypeOf f.OggettoOrigine Is Polilinea OrElse TypeOf f.OggettoOrigine Is Arco Then
                    If i = n - 1 Then Continue For  ' salta ultimo edge
                End If
                Dim p1 As Point3D = arr(i)
                ' Mod n wraps the last edge back to vertex 0; for open outlines that edge is
                ' already skipped above.
                Dim p2 As Point3D = arr(CInt((i + 1) Mod n))
                Dim tMin As Single = 0
                Dim pInt As Point3D = Nothing

                If IntersectSegmentWithSegment3D(tagliA, tagliB, p1, p2, tMin, pInt) Then
                    ' Adjacent edges share a vertex, so a crossing there is found twice; points
                    ' within PuntoPrecisione are kept once to avoid zero-length pieces.
                    If Not cutPts.Any(Function(q) q.IsSame(pInt, PuntoPrecisione)) Then
                        cutPts.Add(pInt)
                    End If
                End If
            Next

            ' 2) FACE-BASED SOLO SE 3D
            If IsObj1D(f.OggettoOrigine) = False Then
                Dim tMin As Single = Single.PositiveInfinity
                Dim p3D As Point3D = Nothing

                Dim dirTaglio As Vector3D = VectorFromPoints(tagliA, tagliB)
                If IntersectRayFacciaPoligonale(tagliA, dirTaglio, f, tMin, p3D) AndAlso
                   p3D.DistanzaQuadrata(tagliA) <= tagliB.DistanzaQuadrata(tagliA) Then
                    cutPts.Add(p3D)
                End If
            End If

        Next

        ' se non c’è nessuna intersezione, non creo preview
        If cutPts.Count = 0 Then Exit Sub


        ' =========================================================
        '                   CREO I TRATTI CANDIDATI
        ' =========================================================
        cutPts = cutPts.OrderBy(Function(p) p.DistanzaQuadrata(tagliA)).ToList()
        ' k cut points give k+1 pieces, so the loop runs 0 To k; e.g. 2 cuts give A-c0, c0-c1,
        ' c1-B. This relies on cutPts being sorted by distance from tagliA.
        Dim k As Integer = cutPts.Count
        Dim bestTratto As TrattoCandidato = Nothing
        ' MaxValue start lets the first scored candidate always win.
        Dim bestScore As Single = Single.MaxValue
        Dim bestVisibilita As Boolean = False

        For w As Integer = 0 To k
            Dim t As New TrattoCandidato
            If w = 0 Then
                ' Tratto come spezzato: tagliA + cut[0]
                t.Punti3D.Add(tagliA)
                t.Punti3D.Add(cutPts(0))
            ElseIf w = k Then
                ' Tratto come spezzato: cut[k-1] + tagliB
                t.Punti3D.Add(cutPts(k - 1))
                t.Punti3D.Add(tagliB)
            Else
                ' Tratto come spezzato: cut[i-1] + cut[i]
                t.Punti3D.Add(cutPts(w - 1))
                t.Punti3D.Add(cutPts(w))
            End If

            Dim bVisibile As Boolean = False
            Dim sc As Single = ValutaTratto(t.Punti3D, rett, CentroTaglio, dc, bVisibile)

            ' PRIORITÀ:
            ' 1) se un candidato è visibile e uno no -> vince quello visibile
            ' 2) se sono dello stesso tipo -> vince lo score più basso
            If (bVisibile AndAlso (Not bestVisibilita OrElse sc < bestScore)) OrElse
               (Not bVisibile AndAlso (Not bestVisibilita AndAlso sc < bestScore)) Then

                ' A visible candidate replaces an invisible best whatever its score. Once a
                ' visible best exists, invisible candidates can never win, and among the same kind
                ' the lower score wins.
                bestVisibilita = bVisibile
                bestScore = sc
                bestTratto = t
            End If
        Next

        ' =========================================================
        '           CREO IL TRATTO PIÙ VICINO AL MOUSE
        '       e lo salvo in Preview.Punti3D per il disegno
        ' =========================================================
        If bestTratto IsNot Nothing Then
            Dim ptsChosen As New List(Of Point3D)(bestTratto.Punti3D)

            Dim pvInfo As New ObjPreviewInfo() With {
                .Cluster = ln,
                .IsTaglio = True,
                .Tratti1D = New List(Of List(Of Point3D))() From {ptsChosen}
            }

            ' Appends without clearing, so ObjPreview must already exist.
            ObjPreview.Add(pvInfo)
        End If
    End Sub

    ''' <summary>
    ''' Polyline version of the line trim: cuts are located by segment index and parameter, and each
    ''' piece keeps the original vertices between its cuts.
    ''' </summary>
    Private Sub AggiornaPreviewTagliaObjLin(Cluster As IOggettoDraw,
                                         pts As List(Of Point3D),
                                         rett As RectangleF,
                                         dc As DrawContext)

        ' At least two points are needed to form a segment.
        If Cluster Is Nothing OrElse pts Is Nothing OrElse pts.Count < 2 Then Exit Sub

        Dim box As Box3D = Cluster.GetBox3D()
        If box.IsValid() = False Then Exit Sub

        ' ============================================================
        ' 1) Filtra facce target
        '    Escludo le facce che coincidono con le facce dell'oggetto cluster
        '    Ammetto solo facce Z-coerenti con i piani di taglio
        ' ============================================================
        Dim facceValid As List(Of Faccia3D) = FacceTarget.
        Where(Function(f As Faccia3D)
                  Dim cl As IOggettoDraw = f.OggettoOrigine
                  ' Faces built from the cluster itself are dropped so the object does not cut
                  ' itself; faces with no source object are kept.
                  Return cl Is Nothing OrElse cl IsNot Cluster
              End Function).
        Where(Function(f As Faccia3D)
                  ' Both cut-plane bounds are inclusive.
                  Return f.Z >= CutPlane1 AndAlso f.Z <= CutPlane2
              End Function).
        ToList()

        If facceValid.Count = 0 Then Exit Sub

        ' ============================================================
        ' 2) Calcola segmento target<->perpendicolare alle facce (per ognuno)
        ' ============================================================
        Dim targets As List(Of SegmentoTargetRidotto) = CalcolaSegmentiIntersezioneTarget(pts, facceValid)


        ' ============================================================
        ' 3) Calcola tagli singoli con FULL PRECISION (edge-based 3D)
        ' ============================================================
        Dim cuts As List(Of CutInfo) = IntersectClusterWithTargets(pts, Cluster, targets, dc)

        If cuts Is Nothing OrElse cuts.Count = 0 Then Exit Sub

        ' ordina i tagli in ordine di apparizione sulla polilinea
        cuts = cuts.OrderBy(Function(c) c.idxSeg).ThenBy(Function(c) c.tSeg).ToList

        ' ============================================================
        ' 3) Creo tratti candidati
        ' ============================================================
        Dim nPunti As Integer = pts.Count
        ' Pieces below assume cuts ordered by idxSeg then tSeg, so consecutive cuts bound
        ' consecutive pieces along the polyline.
        Dim nCuts As Integer = cuts.Count

        Dim bestTratto As TrattoCandidato = Nothing
        Dim bestScore As Single = Single.MaxValue
        Dim bestVisibilita As Boolean = False   ' TRUE = tratto visibile

        For i As Integer = 0 To nCuts

            Dim t As New TrattoCandidato

            ' ---------- Tratto iniziale ----------
            If i = 0 Then
                ' A cut on segment idxSeg lies between pts(idxSeg) and pts(idxSeg+1); e.g. idxSeg
                ' = 2 gives pts 0, 1, 2 and then the cut point.
                For w As Integer = 0 To cuts(0).idxSeg
                    t.Punti3D.Add(pts(w))

                Next
                t.Punti3D.Add(cuts(0).P)


            ElseIf i = nCuts Then

                ' Tratto finale
                t.Punti3D.Add(cuts(nCuts - 1).P)
                ' Starts after the cut's segment start vertex, which lies before the cut.
                For w As Integer = cuts(nCuts - 1).idxSeg + 1 To nPunti - 1
                    t.Punti3D.Add(pts(w))
                Next

            Else

                ' Tratti intermedi
                t.Punti3D.Add(cuts(i - 1).P)
                ' When both cuts are on the same segment this loop is empty and the piece is just
                ' the two cut points.
                For w As Integer = cuts(i - 1).idxSeg + 1 To cuts(i).idxSeg
                    t.Punti3D.Add(pts(w))
                Next
                t.Punti3D.Add(cuts(i).P)

            End If
            ' ============================================================
            '  VALUTAZIONE: visibilità + lunghezza + distanza dal click
            ' ============================================================
            Dim bVisibile As Boolean = False
            Dim score As Single = ValutaTratto(t.Punti3D, rett, CentroTaglio, dc, bVisibile)
            ' PRIORITÀ:
            ' 1) se un candidato è visibile e uno no -> vince quello visibile
            ' 2) se sono dello stesso tipo -> vince lo score più basso
            If (bVisibile AndAlso (Not bestVisibilita OrElse score < bestScore)) OrElse
               (Not bVisibile AndAlso (Not bestVisibilita AndAlso score < bestScore)) Then

                bestVisibilita = bVisibile
                bestScore = score
                bestTratto = t
            End If

        Next

        ' ============================================================
        ' 4) Crea preview finale
        ' ============================================================
        If bestTratto IsNot Nothing Then

            Try
                Dim ptsChosen As New List(Of Point3D)(bestTratto.Punti3D)

                Dim pvInfo As New ObjPreviewInfo() With {
                    .Cluster = Cluster,
                    .IsTaglio = True,
                    .Tratti1D = New List(Of List(Of Point3D))() From {ptsChosen}
                }

                ObjPreview.Add(pvInfo)
            Catch
            End Try

        End If

    End Sub
End Module

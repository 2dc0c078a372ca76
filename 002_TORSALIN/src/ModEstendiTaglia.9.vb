' Builds derived surfaces from intersection and cut geometry. It makes quad walls from the built
' edges in the shared ModIntersect.SegmentiIntersezionePreview list, and it makes a trimmed
' surface by splitting a face's perimeter at two cut points and keeping one side.
' CreaSuperficieDaFacciaTagliata reduces the cut points to two endpoints, gets both perimeter
' chains from CreaCamminiFacciaTagliata, and picks one with TieniLoopPerTagliareDa. The remaining
' routines are geometric helpers: 2D point-to-segment distance, face planarity, shared target
' endpoints inside the cluster polygon, preview segments touching a face, and picking a projection
' plane from a normal.
Imports System.Drawing
Imports TORSALIN.ModD3d25
Imports TORSALIN.ModIntersect

Partial Public Module ModEstendiTaglia
    ''' <summary>
    ''' Appends one four-vertex Superficie to superficiDerivate for each consecutive pair of A and B
    ''' endpoints in each ShapeKey group of built edges. Each new surface copies its fill, colours,
    ''' line width and line type from faceRef. Nothing is removed from the list, and when there is
    ''' no usable data the method adds nothing.
    ''' </summary>
    Private Sub CreaParetiDaBuiltEdges(cluster As IOggettoDraw, superficiDerivate As List(Of IOggettoDraw), faceRef As Faccia3D)

        If cluster Is Nothing Then Exit Sub
        If superficiDerivate Is Nothing Then Exit Sub
        If faceRef Is Nothing Then Exit Sub

        ' The preview list is shared module state, so this method only produces walls after the
        ' intersection preview has been filled.
        If ModIntersect.SegmentiIntersezionePreview Is Nothing OrElse ModIntersect.SegmentiIntersezionePreview.Count = 0 Then Exit Sub

        ' -----------------------------------------------------------------
        ' 1) carico BuiltEdges rilevanti (contatto dipartimento/dipartimento)
        ' -----------------------------------------------------------------
        Dim builtEdges As List(Of SegmentoIntersezione) =
            ModIntersect.SegmentiIntersezionePreview _
                .Where(Function(s) s.IsBuiltEdge _
                                AndAlso s.ObjA IsNot Nothing _
                                AndAlso s.ObjB IsNot Nothing _
                                AndAlso s.A IsNot Nothing _
                                AndAlso s.B IsNot Nothing _
                                AndAlso Distanza(s.A, s.B) > 0.00001F) _
                .ToList()

        If builtEdges.Count = 0 Then Exit Sub

        ' -----------------------------------------------------------------
        ' 2) deduplica per chiave endpoint (01|11 <-> 11|01)
        '    Qui il merge può ancora fare bene: raccorda i pezzi angolari
        '    del frame che descrivono lo stesso spigolo condiviso.
        ' -----------------------------------------------------------------
        Dim tolQP As Integer = 6

        Dim mapBuilt As New Dictionary(Of String, SegmentoIntersezione)(StringComparer.Ordinal)

        For Each s In builtEdges

            ' QP at precision 6 quantises each endpoint into a string key, so endpoints that
            ' differ only below that precision share a key.
            Dim k1 As String = ModIntersect.QP(s.A, tolQP)
            Dim k2 As String = ModIntersect.QP(s.B, tolQP)

            Dim key As String
            ' The two endpoint keys are sorted before joining, so a segment and its reversed copy
            ' (A,B) and (B,A) produce the same key.
            If String.CompareOrdinal(k1, k2) <= 0 Then
                key = k1 & "|" & k2
            Else
                key = k2 & "|" & k1
            End If

            ' On a duplicate key the first segment wins and later ones are dropped, so which copy
            ' survives depends on the order of the preview list.
            If Not mapBuilt.ContainsKey(key) Then
                mapBuilt.Add(key, s)
            End If

        Next

        ' Dictionary.Values carries no ordering guarantee, so grouping and the contiguity sort
        ' below must not rely on the original list order.
        builtEdges = mapBuilt.Values.ToList()
        If builtEdges.Count = 0 Then Exit Sub

        ' -----------------------------------------------------------------
        ' 3) partiziono per "frame/poligono di provenienza"
        '    Usiamo ShapeKey, non "slotA->slotB" del cluster corrente.
        ' -----------------------------------------------------------------
        Dim groupsByFrame As List(Of IGrouping(Of String, SegmentoIntersezione)) =
            builtEdges _
                .GroupBy(Function(s) s.ShapeKey) _
                .Where(Function(g) Not String.IsNullOrWhiteSpace(g.Key)) _
                .ToList()

        ' Segments whose ShapeKey is null, empty or whitespace were filtered out with their
        ' groups, so they never produce walls.
        If groupsByFrame.Count = 0 Then Exit Sub

        For Each group In groupsByFrame

            Dim segsFrame As List(Of SegmentoIntersezione) = group.ToList()
            ' A single segment cannot form a trapezoid, because each wall needs two consecutive A
            ' points and two consecutive B points.
            If segsFrame.Count < 2 Then Continue For

            ' -----------------------------------------------------------------
            ' A) costruisco una catena ordinata di spigoli interni
            '    SENZA merge geometrico del cluster.
            ' -----------------------------------------------------------------
            Dim segs As New List(Of (A As Point3D, B As Point3D))
            For Each s In segsFrame
                segs.Add((s.A, s.B))
            Next

            ' qui mi aspetto spigoli già ben collegati dal matcher.
            ' Se il frame è concavo, avrò N spigoli in catena ordinata.
            segs = OrdinaSegmentiPerContiguita(segs)

            ' piccola pulizia geometrica minima
            segs = SnapUnificaEstremiSegmenti(segs, 0.0001F)
            ' If snapping collapses every segment, the group is skipped. Otherwise the code below
            ' reads segs(0) without a further check.
            If segs.Count = 0 Then Continue For

            ' -----------------------------------------------------------------
            ' B) ricostruisco i vertici di tutta la catena
            ' -----------------------------------------------------------------
            Dim poly3D As New List(Of Point3D)
            Dim vert3D As New List(Of Point3D)

            poly3D.Add(segs(0).A)
            ' poly3D collects the A ends and vert3D the B ends, seeded from the first segment. The
            ' loop then appends later ends only when they move more than 0.00001 from the previous
            ' one, so the first segment is not added twice.
            vert3D.Add(segs(0).B)

            For Each s In segs

                Dim P1 As Point3D = s.A
                Dim P2 As Point3D = s.B

                If Distanza(poly3D.Last(), P1) > 0.00001F Then
                    poly3D.Add(P1)
                End If

                If Distanza(vert3D.Last(), P2) > 0.00001F Then
                    vert3D.Add(P2)
                End If

            Next

            If poly3D.Count < 2 OrElse vert3D.Count < 2 Then Continue For
            ' The two chains are paired index by index, so a near-duplicate dropped from only one
            ' side would misalign every later pair; such a group is skipped instead.
            If poly3D.Count <> vert3D.Count Then Continue For

            ' -----------------------------------------------------------------
            ' C) spezzo in trapezi contigui, ma SENZA fonderli in base al cluster
            ' -----------------------------------------------------------------
            For i As Integer = 0 To poly3D.Count - 2

                ' Vertex order P1, P2, V1, V2 walks around the quad. For example, with poly3D =
                ' [a0,a1,a2] and vert3D = [b0,b1,b2], step i=0 gives (a0,a1,b1,b0) and step i=1
                ' gives (a1,a2,b2,b1), so adjacent trapezoids share an edge.
                Dim P1 As Point3D = poly3D(i)
                Dim P2 As Point3D = poly3D(i + 1)
                Dim V1 As Point3D = vert3D(i + 1)
                Dim V2 As Point3D = vert3D(i)

                ' A zero-length side on either chain would give a degenerate quad, so that step is
                ' skipped while the remaining trapezoids are still created.
                If Distanza(P1, P2) <= 0.00001F Then Continue For
                If Distanza(V2, V1) <= 0.00001F Then Continue For

                ' Each vertex is a new Point3D, so later edits to the surface do not move the
                ' chain points.
                Dim faccia As New Superficie With {
                    .Campitura = faceRef.Campitura,
                    .ColoreRiempimento = faceRef.Colore,
                    .ColoreRifObj = faceRef.ColBordo,
                    .SpessoreLinea = faceRef.Spessore,
                    .TipoLinea = faceRef.TipoTratteggio,
                    .Vertici = New List(Of Point3D) From {
                        New Point3D(P1.X, P1.Y, P1.Z),
                        New Point3D(P2.X, P2.Y, P2.Z),
                        New Point3D(V1.X, V1.Y, V1.Z),
                        New Point3D(V2.X, V2.Y, V2.Z)
                    }
                }

                superficiDerivate.Add(faccia)

            Next

        Next

    End Sub
    ''' <summary>
    ''' Counts the selected objects that are not the same instance as cluster, compared by
    ''' reference. An object listed twice counts twice, and a null list or null cluster gives 0.
    ''' </summary>
    Public Function ContaTargets2D(cluster As IOggettoDraw,
                              oggettiSel As List(Of IOggettoDraw)) As Integer
        If cluster Is Nothing OrElse oggettiSel Is Nothing Then Return 0
        Return oggettiSel.Where(Function(obj) Not ReferenceEquals(obj, cluster)).Count
    End Function
    ''' <summary>
    ''' Example: square [v0,v1,v2,v3] with A3 on edge v0-v1 and B3 on edge v2-v3 becomes
    ''' [v0,A3,v1,v2,B3,v3]. The forward chain is A3,v1,v2,B3,A3 and the backward chain is
    ''' A3,v0,v3,B3,A3. The result can be an empty list rather than Nothing when both chains are too
    ''' short.
    ''' </summary>
    Private Function CreaCamminiFacciaTagliata(fC As Faccia3D,
                                          A3 As Point3D,
                                          B3 As Point3D) As List(Of List(Of Point3D))
        ' Restituisce le catene lungo il perimetro da A3 a B3
        ' (una per verso di percorrenza), richiuse su A3.

        If fC Is Nothing OrElse fC.Punti3D Is Nothing OrElse fC.Punti3D.Length < 3 Then Return Nothing
        If A3 Is Nothing OrElse B3 Is Nothing Then Return Nothing

        If Distanza(A3, B3) <= 0.00001F Then Return Nothing

        Dim verts As List(Of Point3D) = fC.Punti3D.Select(Function(p) New Point3D(p.X, p.Y, p.Z)).ToList()

        ' A closing vertex equal to the first is dropped so that the modular index walks below do
        ' not visit the same corner twice.
        If verts.Count >= 2 AndAlso Distanza(verts(0), verts.Last()) < 0.00001F Then
            verts.RemoveAt(verts.Count - 1)
        End If

        If verts.Count < 3 Then Return Nothing

        ' Both cut points are inserted into the vertex ring before indexing, so they can be
        ' located as ring vertices. Consecutive duplicates are removed afterwards, because a cut
        ' point lying on an existing corner would otherwise appear twice.
        verts = InserisciPuntoSuBordoPoligono(verts, A3)
        verts = InserisciPuntoSuBordoPoligono(verts, B3)
        verts = RimuoviDuplicatiConsecutivi(verts)

        Dim idxA3 As Integer = TrovaIndicePuntoSuLista(verts, A3)
        Dim idxB3 As Integer = TrovaIndicePuntoSuLista(verts, B3)

        ' When the cut points cannot be found, or both resolve to the same vertex, there is no way
        ' to split the perimeter in two.
        If idxA3 < 0 OrElse idxB3 < 0 OrElse idxA3 = idxB3 Then Return Nothing

        ' ==========================================================
        ' percorso 1 : da A3 a B3 seguendo orientamento originale
        ' ==========================================================
        Dim camminoDaA3Aidx As New List(Of Point3D)
        Dim i1 As Integer = idxA3

        Do
            camminoDaA3Aidx.Add(New Point3D(verts(i1).X, verts(i1).Y, verts(i1).Z))
            If i1 = idxB3 Then Exit Do
            ' Stepping forward modulo the count wraps from the last vertex to index 0. The loop
            ' always ends because idxB3 lies in the ring.
            i1 = (i1 + 1) Mod verts.Count
        Loop

        ' ==========================================================
        ' percorso 2 : da A3 a B3 seguendo orientamento opposto
        ' ==========================================================
        Dim camminoDaA3Bidx As New List(Of Point3D)
        Dim i2 As Integer = idxA3

        Do
            camminoDaA3Bidx.Add(New Point3D(verts(i2).X, verts(i2).Y, verts(i2).Z))
            If i2 = idxB3 Then Exit Do
            ' Adding verts.Count before Mod keeps the index non-negative when stepping back from
            ' 0.
            i2 = (i2 - 1 + verts.Count) Mod verts.Count
        Loop

        If camminoDaA3Aidx.Count < 2 OrElse camminoDaA3Bidx.Count < 2 Then
            Return Nothing
        End If

        Dim c1 As New List(Of Point3D)(camminoDaA3Aidx)
        ' Closing each chain back on A3 turns it into a loop that ends where it started, made of
        ' one side of the perimeter plus the cut line B3 to A3.
        If Distanza(c1.Last(), A3) > 0.00001F Then c1.Add(New Point3D(A3.X, A3.Y, A3.Z))

        Dim c2 As New List(Of Point3D)(camminoDaA3Bidx)
        If Distanza(c2.Last(), A3) > 0.00001F Then c2.Add(New Point3D(A3.X, A3.Y, A3.Z))

        c1 = RimuoviDuplicatiConsecutivi(c1)
        c2 = RimuoviDuplicatiConsecutivi(c2)

        Dim risultato As New List(Of List(Of Point3D))

        ' A closed chain needs at least three distinct points to enclose an area, so each chain is
        ' checked for that before it is returned.
        If c1.Count >= 3 Then risultato.Add(c1)
        If c2.Count >= 3 Then risultato.Add(c2)

        Return risultato
    End Function
    Private Function CreaSuperficieDaFacciaTagliata(fC As Faccia3D,
                                               segsTaglio As List(Of Point3D),
                                               loopTaglio3D As List(Of Point3D),
                                               TagliareDa As Integer,
                                               dc As DrawContext) As Superficie

        ' ============================================================
        ' VALIDAZIONI BASE
        ' ============================================================
        If fC Is Nothing OrElse fC.Punti3D Is Nothing OrElse fC.Punti3D.Length < 3 Then Return Nothing
        If segsTaglio Is Nothing OrElse segsTaglio.Count < 2 Then Return Nothing
        If loopTaglio3D Is Nothing OrElse loopTaglio3D.Count < 3 Then Return Nothing
        If TagliareDa <> 1 AndAlso TagliareDa <> 2 Then Return Nothing

        ' ============================================================
        ' RICAVO I DUE ESTREMI DEL SEGMENTO DI TAGLIO
        ' ============================================================
        Dim estremi As List(Of Point3D) = segsTaglio _
            .Where(Function(p) p IsNot Nothing) _
            .GroupBy(Function(p) String.Format("{0:F6}|{1:F6}|{2:F6}", p.X, p.Y, p.Z)) _
            .Select(Function(g) g.First()) _
            .ToList()

        If estremi.Count < 2 Then Return Nothing

        ' piccola protezione:
        ' se per caso avanzano più punti, prendo la coppia più distante
        Dim A3 As Point3D
        Dim B3 As Point3D

        ' With more than two distinct points, every pair is compared and the farthest pair becomes
        ' the cut endpoints. For example, among (0,0,0), (1,0,0) and (5,0,0), the pair
        ' (0,0,0)-(5,0,0) is chosen.
        If estremi.Count > 2 Then
            Dim bestD As Single = -1.0F
            Dim bestI As Integer = -1
            Dim bestJ As Integer = -1

            For i As Integer = 0 To estremi.Count - 2
                For j As Integer = i + 1 To estremi.Count - 1
                    Dim ds As Double = Distanza(estremi(i), estremi(j))
                    If ds > bestD Then
                        bestD = CSng(ds)
                        bestI = i
                        bestJ = j
                    End If
                Next
            Next

            A3 = estremi(bestI)
            B3 = estremi(bestJ)
        Else
            A3 = estremi(0)
            B3 = estremi(1)
        End If

        If Distanza(A3, B3) <= 0.00001F Then Return Nothing

        ' ============================================================
        ' RICAVO LE DUE CATENE LUNGO IL PERIMETRO
        ' ============================================================
        Dim percorsi As List(Of List(Of Point3D)) = CreaCamminiFacciaTagliata(fC, A3, B3)
        If percorsi Is Nothing OrElse percorsi.Count = 0 Then
            Return Nothing
        End If

        ' ============================================================
        ' TENGO SOLO QUELLA CATENA CHE STA LATO INTERNO / CLUSTER
        ' ============================================================
        Dim percorsoFinale As List(Of Point3D) = Nothing
        For Each P As List(Of Point3D) In percorsi
            If P Is Nothing OrElse P.Count < 3 Then Continue For

            ' The first chain that TieniLoopPerTagliareDa accepts for the given side (1 or 2) is
            ' chosen, and the order of the chains decides ties.
            If TieniLoopPerTagliareDa(P, loopTaglio3D, TagliareDa) Then
                percorsoFinale = P
                Exit For
            End If
        Next

        ' fallback minimo: se proprio non determina...
        If percorsoFinale Is Nothing Then
            percorsoFinale = percorsi _
            .FirstOrDefault(Function(lp) lp IsNot Nothing AndAlso lp.Count >= 3)
        End If

        If percorsoFinale Is Nothing OrElse percorsoFinale.Count < 3 Then
            Return Nothing
        End If

        ' ============================================================
        ' COSTRUISCO LA NUOVA SUPERFICIE
        ' ============================================================
        Dim nuova As Superficie = CreaSuperficieDaFaccia(fC)
        If nuova Is Nothing Then Return Nothing

        Dim stile As Superficie = CopiaStileSuperficie(nuova)

        stile.Vertici = percorsoFinale _
            .Select(Function(p) New Point3D(p.X, p.Y, p.Z)) _
            .ToList()

        ' VerticiInt is cleared so that no data from the uncut face stays paired with the new
        ' vertices.
        stile.VerticiInt = Nothing

        Return stile
    End Function
    Private Function DistanzaPuntoSegmento2D(P As PointF,
                                         A As PointF,
                                         B As PointF) As Single
        ' The projection of P onto the line through A and B has parameter c1/c2. Example: A(0,0),
        ' B(10,0), P(4,3) gives c1=40 and c2=100, so t=0.4, the foot is (4,0) and the distance is
        ' 3.
        Dim dx As Single = B.X - A.X
        Dim dy As Single = B.Y - A.Y
        Dim wx As Single = P.X - A.X
        Dim wy As Single = P.Y - A.Y

        Dim c1 As Single = dx * wx + dy * wy
        ' When c1 is at most 0, P projects before A, so the distance to A is returned. This also
        ' covers a zero-length segment, where c1 is 0.
        If c1 <= 0.0F Then
            Return Dist2D(P, A)
        End If

        Dim c2 As Single = dx * dx + dy * dy
        ' When c1 is at least c2, P projects past B. For example, P(12,1) gives c1=120 against
        ' c2=100, so the distance to B is returned.
        If c2 <= c1 Then
            Return Dist2D(P, B)
        End If

        Dim t2D As Single = c1 / c2
        Dim px As Single = A.X + t2D * dx
        Dim py As Single = A.Y + t2D * dy

        Return Dist2D(P.X, P.Y, px, py)
    End Function
    ''' <summary>
    ''' Returns a CutInfo for each point inside VertC where endpoints of at least two different
    ''' target segments meet. Only the point, target, target-segment index and end parameter are
    ''' filled, and the cluster-edge fields are set to -1.
    ''' </summary>
    Private Function EstremiTargetInterniCluster(VertC As List(Of Point3D),
                                             Cluster As IOggettoDraw,
                                             SegmentiTarget As List(Of SegmentoTargetRidotto),
                                             dc As DrawContext) As List(Of CutInfo)

        Dim candidati As New List(Of (P As Point3D, Target As SegmentoTargetRidotto, t As Single))

        For Each s In SegmentiTarget
            ' The parameter t records which end lies inside the polygon: 0 for A and 1 for B.
            If PointInPolygon3D(s.A, VertC) Then
                candidati.Add((s.A, s, 0.0F))
            End If

            If PointInPolygon3D(s.B, VertC) Then
                candidati.Add((s.B, s, 1.0F))
            End If
        Next


        ' superficie parziale su composizioni tra slot
        Dim out As New List(Of CutInfo)

        ' Coordinates are rounded on a 0.00001 grid, so endpoints that coincide within that step
        ' fall into the same group.
        Dim groups =
        candidati.GroupBy(Function(c) New With {
            Key .x = Math.Round(c.P.X / 0.00001F),
            Key .y = Math.Round(c.P.Y / 0.00001F),
            Key .z = Math.Round(c.P.Z / 0.00001F)
            })

        For Each g In groups
            Dim distinctSeg = g.Select(Function(c) c.Target).Distinct()

            ' A point reached by only one segment end is dropped. Only junctions where two or more
            ' distinct segments meet become cut points, and the first candidate of the group
            ' supplies the data.
            If distinctSeg.Count >= 2 Then
                Dim c = g.First()
                out.Add(New CutInfo With {
                    .P = c.P,
                    .Target = c.Target.Target,
                    .idxSeg = -1,
                    .tSeg = -1.0F,
                    .idxClusterEdge = -1,
                    .tCluster = -1.0,
                    .idxTargetSeg = c.Target.idxTargetSeg,
                    .tTarget = c.t
                })

            End If
        Next

        Return out
    End Function
    ''' <summary>
    ''' A null face or null point array gives False. Three or fewer points always count as planar.
    ''' </summary>
    Public Function FacciaIsPlanare(f As Faccia3D, Optional tol As Double = 0.0005) As Boolean
        If f?.Punti3D Is Nothing Then Return False
        Dim p = f.Punti3D
        If p.Length <= 3 Then Return True
        Dim p0 = p(0)

        Dim bi = -1, ci = -1
        ' The search looks for the first pair of points that spans a non-degenerate triangle with
        ' p0, which gives a reliable normal. If every pair is nearly collinear, the face is
        ' reported as not planar.
        For i = 1 To p.Length - 2
            For j = i + 1 To p.Length - 1
                Dim v1 As New Vector3D(p(i).X - p0.X, p(i).Y - p0.Y, p(i).Z - p0.Z)
                Dim v2 As New Vector3D(p(j).X - p0.X, p(j).Y - p0.Y, p(j).Z - p0.Z)
                If Vector3D.Cross(v1, v2).Length() > 0.00001F Then
                    bi = i : ci = j : Exit For
                End If
            Next
            If bi <> -1 Then Exit For
        Next
        If bi = -1 Then Return False ' tutti quasi collineari

        Dim e1 = p(bi), e2 = p(ci)
        Dim n As Vector3D = Vector3D.Cross(
            New Vector3D(e1.X - p0.X, e1.Y - p0.Y, e1.Z - p0.Z),
            New Vector3D(e2.X - p0.X, e2.Y - p0.Y, e2.Z - p0.Z)
        ).Normalize()

        For Each a In p
            ' Each point's signed distance from the plane through p0 along the unit normal must
            ' stay within tol. tol is an absolute length in model units, not a relative tolerance.
            If Math.Abs(Vector3D.Dot(New Vector3D(a.X - p0.X, a.Y - p0.Y, a.Z - p0.Z), n)) > tol Then Return False
        Next
        Return True
    End Function
    ''' <summary>
    ''' Returns True as soon as any valid preview segment involving cluster, as either object A or
    ''' object B, has an endpoint or its midpoint inside the face. Checking the midpoint also
    ''' catches segments that cross the face while both ends lie outside it.
    ''' </summary>
    Private Function FacciaClusterCoinvoltaDaPreview(fC As Faccia3D,
                                                     cluster As IOggettoDraw) As Boolean

        If fC Is Nothing Then Return False
        If fC.Punti3D Is Nothing OrElse fC.Punti3D.Length < 3 Then Return False
        If cluster Is Nothing Then Return False
        If ModIntersect.SegmentiIntersezionePreview Is Nothing OrElse
   ModIntersect.SegmentiIntersezionePreview.Count = 0 Then
            Return False
        End If

        For Each s In ModIntersect.SegmentiIntersezionePreview
            If s.ObjA Is Nothing OrElse s.ObjB Is Nothing Then Continue For

            If ReferenceEquals(s.ObjA, cluster) OrElse ReferenceEquals(s.ObjB, cluster) Then
                If s.A Is Nothing OrElse s.B Is Nothing Then Continue For
                If Distanza(s.A, s.B) <= 0.00001F Then Continue For

                Dim mid As Point3D = 0.5F * (s.A + s.B)

                If PuntoDentroFaccia(s.A, fC) OrElse
               PuntoDentroFaccia(s.B, fC) OrElse
               PuntoDentroFaccia(mid, fC) Then
                    Return True
                End If
            End If
        Next

        Return False
    End Function
    ''' <summary>
    ''' Picks the projection plane that drops the largest component of the normal, which keeps the
    ''' projected polygon least distorted. For example, N=(0.2,0.9,0.3) gives XZ.
    ''' </summary>
    Private Function GetDominantPlane(N As Vector3D) As Piano2D
        If N.Length < 1.0E-10 Then
            Return Piano2D.XY
        End If

        Dim ax As Double = Math.Abs(N.X)
        Dim ay As Double = Math.Abs(N.Y)
        Dim az As Double = Math.Abs(N.Z)

        ' Ties are resolved in favour of XY and then XZ, and a near-zero normal also falls back to
        ' XY.
        If az >= ax AndAlso az >= ay Then Return Piano2D.XY
        If ay >= ax AndAlso ay >= az Then Return Piano2D.XZ

        Return Piano2D.YZ
    End Function
End Module

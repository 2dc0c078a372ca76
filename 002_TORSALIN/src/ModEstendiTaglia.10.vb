Imports System.Drawing

Partial Public Module ModEstendiTaglia

    ''' <summary>
    ''' Finds where each edge of the cluster outline crosses any reduced target segment. It returns
    ''' one CutInfo per crossing, holding the point and its parameter on both the cluster edge and
    ''' the target segment. A Nothing or empty segment list gives an empty list.
    ''' </summary>
    Private Function IntersectClusterWithTargets(
        VertCluster As List(Of Point3D),
        Cluster As IOggettoDraw,
        Segmenti As List(Of SegmentoTargetRidotto),
        dc As DrawContext
    ) As List(Of CutInfo)

        Dim Cuts As New List(Of CutInfo)

        If Segmenti Is Nothing OrElse Segmenti.Count = 0 Then Return Cuts

        ' Numero di segmenti cluster
        Dim countSeg As Integer = If((Not TypeOf Cluster Is Linea AndAlso
                             Not TypeOf Cluster Is Polilinea AndAlso
                             Not TypeOf Cluster Is Arco), VertCluster.Count,
                             VertCluster.Count - 1)

        ' Lines, polylines and arcs are open, so they have Count-1 edges. Every other cluster type
        ' is treated as closed and gets Count edges, the last one running from the final vertex
        ' back to vertex 0 through the Mod below. Example: a closed shape with 4 vertices gives
        ' edges 0-1, 1-2, 2-3 and 3-0.
        For i As Integer = 0 To countSeg - 1

            Dim A3 = VertCluster(i)
            Dim B3 = VertCluster((i + 1) Mod VertCluster.Count)

            For Each S In Segmenti

                Dim tA As Single
                Dim P As Point3D = Nothing

                If IntersectSegmentWithSegment3D(A3, B3, S.A, S.B, tA, P) Then

                    ' tClu is recomputed by projecting P back onto the cluster edge. The ±0.00001
                    ' slack keeps crossings that fall exactly on an edge end despite float
                    ' rounding. The tA value from the intersection routine is still stored as
                    ' tSeg.
                    Dim tClu As Double = ParamOnSegment3D(A3, B3, P)

                    If tClu >= -0.00001 AndAlso tClu <= 1.00001 Then

                        ' tTarget is the position along the target segment (0 at S.A, 1 at S.B),
                        ' found the same way by projection.
                        Dim tTar As Double = ParamOnSegment3D(S.A, S.B, P)

                        Cuts.Add(New CutInfo With {
                        .P = P,
                        .Target = S.Target,
                        .idxSeg = i,
                        .tSeg = tA,
                        .idxClusterEdge = i,
                        .tCluster = tClu,
                        .idxTargetSeg = S.idxTargetSeg,
                        .tTarget = tTar
                    })

                    End If
                End If
            Next
        Next

        ' Crossings are merged when their points match to six decimals on the same cluster edge
        ' and the same target segment, and the first one found is kept. A point shared by two
        ' adjacent edges stays twice, once for each edge index.
        Cuts = (
            From c In Cuts
            Group By
                Key = (Math.Round(c.P.X, 6),
                       Math.Round(c.P.Y, 6),
                       Math.Round(c.P.Z, 6),
                       c.idxClusterEdge,
                       c.idxTargetSeg)
            Into g = Group
            Select g.First()
        ).ToList()

        Return Cuts

    End Function

    ''' <summary>
    ''' Finds crossings between target segments of different objects that fall inside the cluster
    ''' outline. Each crossing is recorded once for each of the two objects, so both can be cut
    ''' there. Fewer than two segments give an empty list.
    ''' </summary>
    Private Function IntersectTargetInternoCluster(
    VertCluster As List(Of Point3D),
    Cluster As IOggettoDraw,
    SegmentiTarget As List(Of SegmentoTargetRidotto),
    dc As DrawContext
) As List(Of CutInfo)

        Dim Cuts As New List(Of CutInfo)

        If SegmentiTarget Is Nothing OrElse SegmentiTarget.Count < 2 Then Return Cuts

        ' Numero di segmenti target
        Dim Nt As Integer = SegmentiTarget.Count

        ' ---- Intersezione target–target all’interno del cluster
        For i As Integer = 0 To Nt - 2

            Dim T0 = SegmentiTarget(i)

            ' Each unordered pair is visited once because j starts at i+1.
            For j As Integer = i + 1 To Nt - 1

                Dim T1 = SegmentiTarget(j)

                ' Non intersecare segmenti dello stesso oggetto
                If T0.Target Is T1.Target Then Continue For

                ' Because of the same-object skip above, consecutive segments of one object never
                ' produce a cut at the vertex they share.
                Dim tA As Single
                Dim P As Point3D = Nothing

                If IntersectSegmentWithSegment3D(T0.A, T0.B, T1.A, T1.B, tA, P) Then

                    ' il punto deve stare davvero dentro il cluster
                    If PointInPolygon3D(P, VertCluster) Then

                        ' il taglio deve valere per ENTRAMBI gli oggetti (bidirezionale)
                        Cuts.Add(New CutInfo With {
                        .P = P,
                        .Target = T0.Target,
                        .idxSeg = -1,
                        .tSeg = 0,
                        .idxClusterEdge = -1,
                        .tCluster = -1,
                        .idxTargetSeg = T0.idxTargetSeg,
                        .tTarget = ParamOnSegment3D(T0.A, T0.B, P)
                    })

                        ' The cluster fields are -1 in both entries because the point lies inside
                        ' the cluster, not on one of its edges. tTarget is measured on each
                        ' object's own segment.
                        Cuts.Add(New CutInfo With {
                        .P = P,
                        .Target = T1.Target,
                        .idxSeg = -1,
                        .tSeg = 0,
                        .idxClusterEdge = -1,
                        .tCluster = -1,
                        .idxTargetSeg = T1.idxTargetSeg,
                        .tTarget = ParamOnSegment3D(T1.A, T1.B, P)
                    })
                    End If
                End If
            Next
        Next

        ' ---- Merge fisico dei tagli (evita duplicati)
        Cuts = (
        From c In Cuts
        Group By
            ' The merge key is the point rounded to six decimals plus the Target object. So when
            ' three or more objects cross at one point, each object still gets exactly one cut
            ' there.
            Key = (Math.Round(c.P.X, 6),
                   Math.Round(c.P.Y, 6),
                   Math.Round(c.P.Z, 6),
                   c.Target)      ' obiettivo del taglio (useremo tutti gli oggetti!)
        Into g = Group
        Select g.First()
    ).ToList()

        Return Cuts

    End Function

    ''' <summary>
    ''' Finds the closest points of the two lines through the segments using the dot products a to
    ''' e. X is the parameter on Pa→Pb and Y on Pc→Pd, each accepted in [0,1] with 0.00001 slack.
    ''' The hit counts only if the two closest points are within 0.001. Example: Pa=(0,0,0),
    ''' Pb=(2,0,0), Pc=(1,-1,0), Pd=(1,1,0) give a=4, b=0, c=4, d=-2, e=2, denom=16, X=0.5, Y=0.5,
    ''' P=(1,0,0) and tA=0.5.
    ''' </summary>
    Public Function IntersectSegmentWithSegment3D(Pa As Point3D, Pb As Point3D, Pc As Point3D, Pd As Point3D, ByRef tA As Single, ByRef P As Point3D) As Boolean

        ' Vettori dei segmenti
        Dim dA As New Vector3D(Pb.X - Pa.X, Pb.Y - Pa.Y, Pb.Z - Pa.Z)
        Dim dC As New Vector3D(Pd.X - Pc.X, Pd.Y - Pc.Y, Pd.Z - Pc.Z)
        Dim r As New Vector3D(Pa.X - Pc.X, Pa.Y - Pc.Y, Pa.Z - Pc.Z)

        Dim a = Vector3D.Dot(dA, dA)
        Dim b = Vector3D.Dot(dA, dC)
        Dim c = Vector3D.Dot(dC, dC)
        Dim d = Vector3D.Dot(dA, r)
        Dim e = Vector3D.Dot(dC, r)

        ' caso degenere: segmento A a segmento B
        If Distanza(Pa, Pb) < 0.00001F AndAlso Distanza(Pc, Pd) < 0.00001F Then
            ' When both segments have collapsed to points, they intersect only if the two points
            ' coincide within 0.00001.
            If Distanza(Pa, Pc) < 0.00001F Then
                tA = 0 : P = Pa : Return True
            End If
            Return False
        End If

        ' A è un punto
        If Distanza(Pa, Pb) < 0.00001F Then
            If c < 0.00001F Then Return False
            ' Projects Pa onto line CD (r = Pa-Pc), so t is Pa's position along CD. Pa must lie
            ' within 0.00001 of that foot point.
            Dim t = Vector3D.Dot(r, dC) / c
            If t < 0 OrElse t > 1 Then Return False
            Dim ipC = Pc + dC * t
            If Distanza(ipC, Pa) > 0.00001F Then Return False
            tA = 0 : P = Pa : Return True
        End If

        ' C è un punto
        If Distanza(Pc, Pd) < 0.00001F Then
            Dim r2 As New Vector3D(Pc.X - Pa.X, Pc.Y - Pa.Y, Pc.Z - Pa.Z)
            If a < 0.00001F Then Return False
            ' Mirror case: Pc is projected onto AB, and the returned tA is its parameter along AB.
            Dim t = Vector3D.Dot(r2, dA) / a
            If t < 0 OrElse t > 1 Then Return False
            Dim ip = Pa + dA * t
            If Distanza(ip, Pc) > 0.00001F Then Return False
            tA = t : P = ip : Return True
        End If

        ' caso normale segmento–segmento
        Dim denom = (a * c - b * b)
        ' A zero denominator means the segments are parallel, so collinear overlapping segments
        ' report no intersection. Only an exact zero is rejected here; near-parallel pairs go on
        ' to the range and distance checks.
        If Math.Abs(denom) = 0 Then Return False

        Dim X = (b * e - c * d) / denom
        Dim Y = (a * e - b * d) / denom

        If X < -0.00001F OrElse X > 1.00001F Then Return False
        If Y < -0.00001F OrElse Y > 1.00001F Then Return False

        Dim ip1 = Pa + dA * X
        Dim ip2 = Pc + dC * Y

        ' In 3D, skew segments have closest points that don't touch, and this 0.001 gap check
        ' rejects them.
        If Distanza(ip1, ip2) > 0.001 Then Return False

        tA = X
        P = ip1
        Return True

    End Function


    ''' <summary>
    ''' Intersects a ray with the plane through A, B and C. The normal n is ab×ac, and t is
    ''' ((A-orig)·n)/(dir·n), measured in multiples of dir. It returns False for rays nearly
    ''' parallel to the plane (|dir·n| &lt; 0.00001) and for hits at or behind the origin (t ≤
    ''' 0.00001). Since n is not normalised, the parallel threshold scales with the size of the
    ''' triangle.
    ''' </summary>
    Private Function IntersectRayPlane(orig As Point3D, dir As Vector3D, A As Point3D, B As Point3D, C As Point3D,
                                   ByRef t As Single, ByRef P As Point3D) As Boolean
        Dim ab = New Vector3D(B.X - A.X, B.Y - A.Y, B.Z - A.Z)
        Dim ac = New Vector3D(C.X - A.X, C.Y - A.Y, C.Z - A.Z)
        Dim n = Vector3D.Cross(ab, ac)
        Dim denom As Single = Vector3D.Dot(dir, n)
        If Math.Abs(denom) < 0.00001F Then Return False

        Dim ao = New Vector3D(A.X - orig.X, A.Y - orig.Y, A.Z - orig.Z)
        Dim tTmp As Single = Vector3D.Dot(ao, n) / denom
        If tTmp <= 0.00001F Then Return False
        t = tTmp

        P = New Point3D(orig.X + dir.X * t, orig.Y + dir.Y * t, orig.Z + dir.Z * t)
        Return True
    End Function

    ''' <summary>
    ''' Uses the same closest-point formula as the segment–segment test. Here t is only bounded
    ''' below, so the ray goes forward, and u must lie in [0,1]. bestT works as an accumulator:
    ''' bestT and bestPoint change, and True is returned, only when this hit is nearer than the
    ''' value passed in. Calling it over many segments with bestT preset high therefore keeps the
    ''' nearest hit.
    ''' </summary>
    Private Function IntersectRayWithSegment3D(P0 As Point3D, D As Vector3D, A As Point3D, B As Point3D, ByRef bestT As Single, ByRef bestPoint As Point3D) As Boolean

        ' raggio: P(t) = P0 + t*D
        ' segmento: Q(u) = A + u*(B - A)

        Dim AB = New Vector3D(B.X - A.X, B.Y - A.Y, B.Z - A.Z)
        If AB.Magnitude < 0.00001F Then Return False ' segmento degenerato

        Dim w0 = New Vector3D(P0.X - A.X, P0.Y - A.Y, P0.Z - A.Z)

        Dim aa As Single = Vector3D.Dot(D, D)          ' |D|^2
        Dim bb As Single = Vector3D.Dot(D, AB)         ' D · AB
        Dim cc As Single = Vector3D.Dot(AB, AB)        ' |AB|^2
        Dim dd As Single = Vector3D.Dot(D, w0)         ' D · w0
        Dim ee As Single = Vector3D.Dot(AB, w0)        ' AB · w0

        Dim denom As Single = aa * cc - bb * bb
        If Math.Abs(denom) < 0.00001F Then Return False ' raggio e segmento paralleli/coincidenti

        Dim t As Single = (bb * ee - cc * dd) / denom   ' parametro sul raggio
        Dim u As Single = (aa * ee - bb * dd) / denom   ' parametro sul segmento

        ' vincoli: raggio in avanti? segmento colpito?
        If t <= 0.00001F OrElse u < -0.00001F OrElse u > 1.00001F Then
            Return False
        End If

        ' punto d'impatto
        Dim x As Single = P0.X + D.X * t
        Dim y As Single = P0.Y + D.Y * t
        Dim z As Single = P0.Z + D.Z * t

        ' Rejects rays that pass the segment at more than 0.001, which happens when they are skew
        ' in 3D.
        If Distanza(New Point3D(x, y, z), New Point3D(A.X + AB.X * u, A.Y + AB.Y * u, A.Z + AB.Z * u)) > 0.001 Then Return False

        If t < bestT Then
            bestT = t
            bestPoint = New Point3D(x, y, z)
            Return True
        End If

        Return False

    End Function

    ''' <summary>
    ''' Returns True when the face has at least two points and its origin object is one of the
    ''' listed types. A face without an origin object gives False.
    ''' </summary>
    Public Function IsFaceNot3D(f As Faccia3D) As Boolean
        If f Is Nothing Then Return False
        If f.Punti3D Is Nothing OrElse f.Punti3D.Length < 2 Then Return False

        Dim o As IOggettoDraw = f.OggettoOrigine
        If o Is Nothing Then Return False

        Return (TypeOf o Is Linea OrElse
                TypeOf o Is Polilinea OrElse
                TypeOf o Is Curva OrElse
                TypeOf o Is Superficie OrElse
                TypeOf o Is Cerchio OrElse
                TypeOf o Is Arco OrElse
                TypeOf o Is Testo OrElse
                TypeOf o Is Immagine)
    End Function

    ''' <summary>
    ''' Tests a ray against a flat polygon. The face plane is built from vertex 0 and the first
    ''' following pair not collinear with it, and the ray hits that plane. Containment is then
    ''' checked in 2D after projecting the outline and the hit point onto the plane that
    ''' GetDominantPlane picks from the normal. Like the ray–segment test, it updates bestT and
    ''' bestPoint and returns True only for a nearer hit.
    ''' </summary>
    Private Function IntersectRayFacciaPoligonale(P0 As Point3D, D As Vector3D, f As Faccia3D, ByRef bestT As Single, ByRef bestPoint As Point3D) As Boolean

        Dim pts = f.Punti3D
        If pts Is Nothing Then Return False

        Dim p0f As Point3D = pts(0)
        Dim p1f As Point3D = Nothing
        Dim p2f As Point3D = Nothing

        ' trova tre punti non allineati per il piano
        Dim planeOk As Boolean = False
        ' With fewer than three points the loop doesn't run and planeOk stays False.
        For i = 1 To pts.Length - 2
            p1f = pts(i)
            p2f = pts(i + 1)
            Dim v1 = New Vector3D(p1f.X - p0f.X, p1f.Y - p0f.Y, p1f.Z - p0f.Z)
            Dim v2 = New Vector3D(p2f.X - p0f.X, p2f.Y - p0f.Y, p2f.Z - p0f.Z)
            If Vector3D.Cross(v1, v2).Magnitude > 0.00001F Then
                planeOk = True
                Exit For
            End If
        Next
        If Not planeOk Then Return False

        ' intersezione del raggio col piano
        Dim Pint As New Point3D(0, 0, 0)
        Dim tHit As Single
        If Not IntersectRayPlane(P0, D, p0f, p1f, p2f, tHit, Pint) Then
            Return False
        End If

        ' scegli piano dominante
        Dim v1n = New Vector3D(p1f.X - p0f.X, p1f.Y - p0f.Y, p1f.Z - p0f.Z)
        Dim v2n = New Vector3D(p2f.X - p0f.X, p2f.Y - p0f.Y, p2f.Z - p0f.Z)
        Dim n = Vector3D.Cross(v1n, v2n)
        Dim plane As Piano2D = GetDominantPlane(n)

        ' bordo proiettato in 2D
        Dim poly2D(pts.Length - 1) As PointF
        For i = 0 To pts.Length - 1
            poly2D(i) = ProiettaSuPiano(pts(i), plane)
        Next

        ' proietta anche il punto d'impatto
        Dim P2D As PointF = ProiettaSuPiano(Pint, plane)

        ' test di inclusione nel poligono
        If Not PointInPolygon2D(P2D, poly2D, 0.00001F) Then
            Return False
        End If

        ' update del parametro minimo
        If tHit < bestT Then
            bestT = tHit
            bestPoint = Pint
            Return True
        End If

        Return False

    End Function

    ''' <summary>
    ''' Returns the outline with p inserted after vertex a of every edge a→b it lies on, including
    ''' the closing edge from the last vertex to the first. The input list comes back unchanged when
    ''' it is Nothing, has fewer than two points, p is Nothing, or a vertex already matches p.
    ''' Otherwise a new list of copied points is built.
    ''' </summary>
    Private Function InserisciPuntoSuBordoPoligono(
        bordo As List(Of Point3D),
        p As Point3D
    ) As List(Of Point3D)

        If bordo Is Nothing OrElse bordo.Count < 2 OrElse p Is Nothing Then
            Return bordo
        End If

        ' Se il punto è già presente, non lo duplico
        If bordo.Any(Function(bp) BreakDistanzaPunti3D(bp, p, 0.00001) Is Nothing) Then
            Return bordo
        End If

        Dim nuovo As New List(Of Point3D)

        For i As Integer = 0 To bordo.Count - 1
            Dim a = bordo(i)
            Dim b = bordo((i + 1) Mod bordo.Count)

            nuovo.Add(New Point3D(a.X, a.Y, a.Z))

            ' Se il punto giace sul segmento a-b, lo inserisco subito dopo il vertice 'a'
            If PuntoSuSegmento3D(p, a, b) Then
                nuovo.Add(New Point3D(p.X, p.Y, p.Z))
            End If
        Next

        ' Rimuovo eventuali duplicati consecutivi
        nuovo = RimuoviDuplicatiConsecutivi(nuovo)

        Return nuovo
    End Function

    ''' <summary>
    ''' Treats pts as an open polyline with no closing segment and returns the smallest
    ''' point-to-segment distance. Fewer than two points give Single.MaxValue, which loses any
    ''' minimum comparison.
    ''' </summary>
    Private Function MinDist2Polyline(pts As List(Of PointF), P As PointF) As Single
        If pts Is Nothing OrElse pts.Count < 2 Then Return Single.MaxValue
        Dim best As Single = Single.MaxValue
        For i = 0 To pts.Count - 2
            Dim d = DistanzaPuntoSegmento2D(P, pts(i), pts(i + 1))
            If d < best Then best = d
        Next
        Return best
    End Function

    ''' <summary>
    ''' Returns the unit normal from the first three consecutive points whose edge vectors aren't
    ''' parallel, with its sign set by the winding of those points. It returns Nothing for fewer
    ''' than three points or when every consecutive triple is collinear.
    ''' </summary>
    Public Function Normale(loop3D As List(Of Point3D)) As Vector3D
        If loop3D Is Nothing OrElse loop3D.Count < 3 Then Return Nothing
        For i = 0 To loop3D.Count - 3
            Dim p0 = loop3D(i)
            Dim p1 = loop3D(i + 1)
            Dim p2 = loop3D(i + 2)
            Dim v1 As New Vector3D(p1.X - p0.X, p1.Y - p0.Y, p1.Z - p0.Z)
            Dim v2 As New Vector3D(p2.X - p0.X, p2.Y - p0.Y, p2.Z - p0.Z)
            Dim n = Vector3D.Cross(v1, v2)
            If n IsNot Nothing AndAlso n.Length() > 0.00001F Then
                Return n.Normalize()
            End If
        Next
        Return Nothing
    End Function

    ''' <summary>
    ''' Relies on the Point3D = and &lt;&gt; operators, so "duplicate" means whatever equality that
    ''' type defines. Example: [A, A, B, C, A] becomes [A, B, C, A] after step 1 and [A, B, C] after
    ''' step 2. Nothing or empty input gives a new empty list.
    ''' </summary>
    Public Function NormalizzaLoop(loopIn As List(Of Point3D)) As List(Of Point3D)

        If loopIn Is Nothing OrElse loopIn.Count = 0 Then
            Return New List(Of Point3D)
        End If

        ' 1) Rimuove duplicati consecutivi
        Dim loop1 As New List(Of Point3D)
        For Each P In loopIn
            If loop1.Count = 0 OrElse P <> loop1.Last Then
                loop1.Add(P)
            End If
        Next

        ' 2) Rimuove la duplicazione iniziale/finale se presente
        If loop1.Count >= 2 AndAlso loop1(0) = loop1.Last Then
            loop1.RemoveAt(loop1.Count - 1)
        End If

        Return loop1
    End Function

    ''' <summary>
    ''' Screen-space pick test: each face from GeneraFacce(-1) is mapped through dc.WorldToScreen,
    ''' and its bounding box is compared with rett. The first overlapping face returns True. Because
    ''' the test is box against box, an object counts when its box overlaps rett even if its outline
    ''' doesn't.
    ''' </summary>
    Private Function OggettoIntersecaRettangolo(o As IOggettoDraw, rett As RectangleF, dc As DrawContext) As Boolean
        If o Is Nothing Then Return False

        Dim facce = o.GeneraFacce(-1)
        If facce Is Nothing OrElse facce.Count = 0 Then Return False

        For Each f In facce
            If f Is Nothing OrElse f.Punti3D Is Nothing OrElse f.Punti3D.Length = 0 Then Continue For

            Dim poly = f.Punti3D.Select(Function(p) dc.WorldToScreen(p)).ToList()

            Dim minX = poly.Min(Function(p) p.X)
            Dim maxX = poly.Max(Function(p) p.X)
            Dim minY = poly.Min(Function(p) p.Y)
            Dim maxY = poly.Max(Function(p) p.Y)

            Dim bb As New RectangleF(minX, minY, maxX - minX, maxY - minY)

            If rett.IntersectsWith(bb) Then Return True

            ' fallback estremo: se il centro taglio cade nel bounding
            If bb.Contains(CentroTaglio) Then Return True
        Next

        Return False

    End Function

    ''' <summary>
    ''' Reorders segments into chains where each segment's end meets the next one's start within
    ''' 0.00005, flipping segments as needed. Each step appends the unused segment whose nearer
    ''' endpoint touches the current chain end. When none touches, it tries to prepend one that
    ''' touches the chain's first point; if that fails too, the next unused segment starts a new
    ''' chain. It returns a new list and leaves the input list unchanged.
    ''' </summary>
    Public Function OrdinaSegmentiPerContiguita(segsIn As List(Of (Point3D, Point3D))) As List(Of (Point3D, Point3D))

        If segsIn Is Nothing Then Return New List(Of (Point3D, Point3D))
        If segsIn.Count <= 1 Then Return segsIn.ToList()

        Dim source = segsIn.ToList()

        ' Partiamo con il primo segmento
        Dim path As New List(Of (Point3D, Point3D))
        path.Add(source(0))
        source.RemoveAt(0)
        ' Indice in path del primo segmento della catena in costruzione
        Dim inizio As Integer = 0

        While source.Count > 0

            ' Example: [(B,C),(A,B),(C,D)]. First (C,D) is appended after (B,C). Then nothing
            ' touches D, so (A,B), whose end matches the head B, is inserted at index inizio,
            ' giving [(A,B),(B,C),(C,D)].
            Dim currentEnd As Point3D = path.Last.Item2

            ' Trova il segmento successivo con estremo più vicino
            Dim bestIndex As Integer = -1
            Dim bestReversed As Boolean = False
            Dim bestDist As Double = Double.MaxValue

            For i As Integer = 0 To source.Count - 1
                Dim s = source(i)

                Dim d1 = Distanza(currentEnd, s.Item1)
                Dim d2 = Distanza(currentEnd, s.Item2)

                ' Both endpoints are tested, and a winning d2 means the segment must be reversed
                ' to continue the chain. On a tie the earlier candidate stays, since only a
                ' strictly smaller distance replaces it.
                If d1 < bestDist Then
                    bestDist = d1 : bestIndex = i : bestReversed = False
                End If
                If d2 < bestDist Then
                    bestDist = d2 : bestIndex = i : bestReversed = True
                End If
            Next

            ' Nessuno contiguo alla fine → si cerca un segmento contiguo all'inizio della catena
            ' (il primo segmento può stare a metà); se manca anche lì, il salto apre una catena nuova
            If bestIndex < 0 OrElse bestDist > 0.00005F Then
                Dim capo As Point3D = path(inizio).Item1
                Dim iPrima As Integer = source.FindIndex(Function(s) Distanza(capo, s.Item1) <= 0.00005F OrElse Distanza(capo, s.Item2) <= 0.00005F)
                If iPrima < 0 Then
                    ' inizio moves to the new chain's first index, so later prepends attach to
                    ' this chain and not to earlier ones.
                    inizio = path.Count
                    path.Add(source(0))
                    source.RemoveAt(0)
                Else
                    Dim sp = source(iPrima)
                    source.RemoveAt(iPrima)
                    ' If the candidate touches the head with its first point instead, it is
                    ' flipped so that its second point meets the head.
                    path.Insert(inizio, If(Distanza(capo, sp.Item2) <= 0.00005F, sp, (sp.Item2, sp.Item1)))
                End If
                Continue While
            End If

            Dim seg = source(bestIndex)
            source.RemoveAt(bestIndex)

            If bestReversed Then
                path.Add((seg.Item2, seg.Item1)) ' rovescio il segmento
            Else
                path.Add(seg)
            End If
        End While

        ' Ritorniamo solo se abbiamo effettivamente ricostruito un percorso
        If path.Count > 0 Then
            segsIn = path
        End If

        Return segsIn
    End Function

    ''' <summary>
    ''' Rebuilds the module-level FacceTarget list from scratch using the faces of every selected
    ''' object, so faces from an earlier selection never remain. Objects with no faces and faces
    ''' with fewer than two points are skipped. Any other face is kept, whatever its origin type.
    ''' </summary>
    Public Sub PreparaFacceTarget()

        FacceTarget.Clear()

        For Each o In OggettiSelezionati

            If o Is Nothing Then Continue For

            Dim facce = o.GeneraFacce(-1)

            If facce Is Nothing Then Continue For

            For Each f In facce

                ' Non accettiamo facce nulle o mal formate
                If f Is Nothing OrElse f.Punti3D Is Nothing OrElse f.Punti3D.Length < 2 Then Continue For

                ' QUI CI POSSONO ESSERE FACCE VERE (NO FACCE DEBOLI) E FACCE DEBOLI 
                ' NEL CASO FACCE VERE CERCASSIMO ANCHE LE INTERSEZIONI CON LE FACCE DEBOLI 
                ' IL BUCO E DA RITAGLIARE/COLORARE/AGGIUNGERE PUNTI E SEGMENTI PERCHE 
                ' L'UTENTE TAGLIA ANCHE LE FACCE DEBOLI INTERNE (TIPO UN CERCHIO)
                FacceTarget.Add(f)

            Next
        Next

    End Sub

    ''' <summary> Ritorna il parametro 't' della proiezione del punto P sulla retta CD. P deve essere vicino a CD oppure la funzione non ha senso </summary>
    Public Function ParamOnSegment3D(C As Point3D, D As Point3D, P As Point3D) As Double

        ' Example: C=(0,0,0), D=(4,0,0), P=(1,3,0) give lenSq=16 and a dot product of 4, so
        ' t=0.25, and the perpendicular offset of 3 is ignored. A segment shorter than about 0.003
        ' (lenSq < 0.00001) returns 0.
        Dim dx = D.X - C.X
        Dim dy = D.Y - C.Y
        Dim dz = D.Z - C.Z

        Dim rx = P.X - C.X
        Dim ry = P.Y - C.Y
        Dim rz = P.Z - C.Z

        Dim lenSq = dx * dx + dy * dy + dz * dz
        If lenSq < 0.00001F Then Return 0

        Return (rx * dx + ry * dy + rz * dz) / lenSq

    End Function

    ''' <summary>
    ''' Returns True when p is within 0.00001 of either endpoint, or lies within about 0.00001 of
    ''' line ab with its projection falling between a and b. The collinearity test compares |ap×ab|²
    ''' with 1e-10·|ab|², which amounts to comparing the squared perpendicular distance with 1e-10.
    ''' </summary>
    Public Function PuntoSuSegmento3D(p As Point3D, a As Point3D, b As Point3D) As Boolean
        ' se il punto coincide con A o B è già un vertice
        If Distanza(p, a) < 0.00001F OrElse Distanza(p, b) < 0.00001F Then
            Return True
        End If

        ' vettore dei segmento
        Dim abx = b.X - a.X
        Dim aby = b.Y - a.Y
        Dim abz = b.Z - a.Z

        Dim lenSq = abx * abx + aby * aby + abz * abz
        If lenSq < 0.0000000001F Then
            Return False ' segmento degenerato
        End If

        ' vettore da A a P
        Dim apx = p.X - a.X
        Dim apy = p.Y - a.Y
        Dim apz = p.Z - a.Z

        ' distanza perpendicolare dalla retta ab -> deve essere ~0
        Dim crossX = apy * abz - apz * aby
        Dim crossY = apz * abx - apx * abz
        Dim crossZ = apx * aby - apy * abx
        Dim crossLenSq = crossX * crossX + crossY * crossY + crossZ * crossZ
        If crossLenSq > 0.0000000001F * lenSq Then
            Return False ' non sulla retta
        End If

        ' proiezione relativa sul segmento
        Dim t = (apx * abx + apy * aby + apz * abz)
        If t < -0.00001F OrElse t > lenSq + 0.00001F Then
            Return False
        End If

        Return True
    End Function

    ''' <summary>
    ''' Splits the face into a fan of triangles (vertex 0, I, I+1) and returns True as soon as
    ''' PuntoDentroTriangolo accepts P in any of them. Faces with fewer than three points give
    ''' False.
    ''' </summary>
    Public Function PuntoDentroFaccia(P As Point3D, f As Faccia3D) As Boolean

        If f Is Nothing OrElse f.Punti3D Is Nothing OrElse f.Punti3D.Length < 3 Then Return False

        Dim A = f.Punti3D(0)

        For I As Integer = 1 To f.Punti3D.Length - 2
            Dim B = f.Punti3D(I)
            Dim C = f.Punti3D(I + 1)

            If PuntoDentroTriangolo(P, A, B, C) Then
                Return True
            End If
        Next

        Return False

    End Function

End Module

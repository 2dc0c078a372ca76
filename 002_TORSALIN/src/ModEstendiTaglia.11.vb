' Geometric helpers for extending and cutting drawn objects. They cover point-in-triangle and
' point-in-polygon tests done in a local plane basis, 2D segment and rectangle tests, box
' containment for cubes and parallelepipeds, and the rebuilding of closed loops from unordered
' segments. Segments usually go through SnapUnificaEstremiSegmenti first, so that close endpoints
' become the same point, and then into RicostruisciLoopsDaSegmenti. The resulting loops can be
' compared with StessoLoop or classified by side of a reference plane with TieniLoopPerTagliareDa.
' TrovaPuntoEstensione reads the module-level FacceTarget, which must be filled before it is
' called.
Imports System.Math
Imports System.Drawing

Partial Public Module ModEstendiTaglia


    ''' <summary>
    ''' Ritorna TRUE se il punto P sta all'interno (o sul bordo) del triangolo ABC nello spazio 3D.
    ''' </summary>
    Private Function PuntoDentroTriangolo(P As Point3D,
                                            A As Point3D, B As Point3D, C As Point3D) As Boolean

        ' Calcola sistema baricentrico in 3D (projetto su piano normale del triangolo)
        ' N = (AB x AC)
        Dim AC As New Vector3D(C.X - A.X, C.Y - A.Y, C.Z - A.Z)
        Dim AB As New Vector3D(B.X - A.X, B.Y - A.Y, B.Z - A.Z)
        Dim AP As New Vector3D(P.X - A.X, P.Y - A.Y, P.Z - A.Z)

        ' Normale piano triangolo
        Dim N As Vector3D = Vector3D.Cross(AB, AC)
        ' den is the length of AB x AC, which is twice the triangle's area, so a value near zero
        ' means the three vertices are collinear.
        Dim den As Double = N.Length

        ' Triangolo degenerato
        If den < 0.00001F Then Return False
        ' After normalising, the dot product in the next check is the true distance of P from the
        ' plane, so the 1e-5 tolerance is in length units.
        N /= den

        ' Vedi se P è sul piano del triangolo
        If Abs(Vector3D.Dot(AP, N)) > 0.00001F Then Return False

        ' Baricentriche 2D: uso le coordinate proiettate sul piano (usando N come riferimento)
        Dim dot00 = Vector3D.Dot(AC, AC)
        ' The solve works directly in 3D on edge dot products, which is valid because P has
        ' already been shown to lie on the plane.
        Dim dot01 = Vector3D.Dot(AC, AB)
        Dim dot11 = Vector3D.Dot(AB, AB)
        Dim dotP0 = Vector3D.Dot(AP, AC)
        Dim dotP1 = Vector3D.Dot(AP, AB)

        ' denom is |AC|²|AB|² - (AC·AB)², which equals the squared length of AB x AC.
        Dim denom = dot00 * dot11 - dot01 * dot01
        If Abs(denom) < 0.00001F Then Return False

        ' U is the weight along AC and V the weight along AB, so P = A + U·AC + V·AB. For
        ' A=(0,0,0), B=(1,0,0), C=(0,1,0) and P=(0.25,0.25,0), the dot products give 1, 0, 1, 0.25
        ' and 0.25, so U=V=0.25, 1-U-V=0.5 and P is inside.
        Dim U = (dot11 * dotP0 - dot01 * dotP1) / denom
        Dim V = (dot00 * dotP1 - dot01 * dotP0) / denom

        ' Se uno fra U,V,(1-U-V) < 0 => fuori
        Return (1.0 - U - V >= -0.00001F AndAlso U >= -0.00001F AndAlso V >= -0.00001F)
    End Function

    ''' <summary>
    ''' Builds an orthonormal basis in the polygon's plane, rejects P if it lies off that plane,
    ''' then maps P and every vertex to 2D coordinates for PointInPolygon2D. Fewer than three
    ''' vertices, all-coincident vertices or all-collinear vertices return False.
    ''' </summary>
    Public Function PointInPolygon3D(P As Point3D, VertC As List(Of Point3D)) As Boolean
        If VertC Is Nothing OrElse VertC.Count < 3 Then Return False

        ' O is the first vertex and the origin of the local frame, and U is the first edge from O
        ' whose length exceeds 1e-5.
        Dim O As Point3D = VertC(0), U As Vector3D = Nothing, V As Vector3D = Nothing
        For i = 1 To VertC.Count - 1
            Dim d = New Vector3D(VertC(i).X - O.X, VertC(i).Y - O.Y, VertC(i).Z - O.Z)
            If d.Length > 0.00001F Then U = d : Exit For
        Next
        If U Is Nothing OrElse U.Length < 0.00001F Then Return False

        ' cerca un secondo vettore non collineare
        For i = 2 To VertC.Count - 1
            ' V ends as the first vector from O that is not parallel to U; if none is found, the
            ' last tried vector remains and the check below rejects it.
            V = New Vector3D(VertC(i).X - O.X, VertC(i).Y - O.Y, VertC(i).Z - O.Z)
            If Vector3D.Cross(U, V).Length > 0.00001F Then Exit For
        Next
        If V Is Nothing OrElse Vector3D.Cross(U, V).Length < 0.00001F Then Return False

        ' base ortonormale sul piano del poligono
        Dim nrm As Vector3D = Vector3D.Cross(U, V).Normalize()
        Dim e1 As Vector3D = U.Normalize()
        Dim e2 As Vector3D = Vector3D.Cross(nrm, e1).Normalize()

        ' controllo complanarità (tollerante come il resto del codice)
        If Abs((P.X - O.X) * nrm.X + (P.Y - O.Y) * nrm.Y + (P.Z - O.Z) * nrm.Z) > 0.00001F Then Return False

        ' proietta P e i vertici sul piano locale e fai il test 2D
        Dim w As New Vector3D(P.X - O.X, P.Y - O.Y, P.Z - O.Z)
        ' The local coordinates are the projections on e1 and e2, so O maps to (0,0) and distances
        ' in the plane are preserved.
        Dim p2 As New PointF(Vector3D.Dot(w, e1), Vector3D.Dot(w, e2))

        ' The array has one slot per vertex, and the vertices are projected in order so the 2D
        ' polygon keeps the same winding.
        Dim poly2(VertC.Count - 1) As PointF
        For i = 0 To VertC.Count - 1
            Dim vi = New Vector3D(VertC(i).X - O.X, VertC(i).Y - O.Y, VertC(i).Z - O.Z)
            poly2(i) = New PointF(Vector3D.Dot(vi, e1), Vector3D.Dot(vi, e2))
        Next

        Return PointInPolygon2D(p2, poly2, 0.00001F)   ' punto su perimetro incluso
    End Function


    ''' <summary>
    ''' Drops one coordinate to flatten a point onto an axis plane; any unlisted Piano2D value falls
    ''' back to XY.
    ''' </summary>
    Private Function ProiettaSuPiano(p As Point3D, plane As Piano2D) As PointF
        Select Case plane
            Case Piano2D.XY : Return New PointF(CSng(p.X), CSng(p.Y))
            Case Piano2D.XZ : Return New PointF(CSng(p.X), CSng(p.Z))
            Case Piano2D.YZ : Return New PointF(CSng(p.Y), CSng(p.Z))
            Case Else : Return New PointF(CSng(p.X), CSng(p.Y))
        End Select
    End Function

    ''' <summary>
    ''' Returns True when p is within eps of either endpoint, or when p is within eps of the line
    ''' through a and b and its projection falls inside the segment.
    ''' </summary>
    Public Function PointOnSegment2D(p As PointF, a As PointF, b As PointF, eps As Single) As Boolean
        ' estremi coincidenti
        If Dist2D(p, a) < eps OrElse Dist2D(p, b) < eps Then Return True

        Dim dx As Single = b.X - a.X
        Dim dy As Single = b.Y - a.Y
        ' len2 is the squared length. The perpendicular distance is |cross|/sqrt(len2), so the
        ' line test compares the cross product with eps·sqrt(len2) and avoids a division.
        Dim len2 As Single = dx * dx + dy * dy
        ' segmento degenere
        If len2 < eps * eps Then Return False

        ' distanza dalla retta
        If Abs((p.Y - a.Y) * dx - (p.X - a.X) * dy) > eps * Sqrt(len2) Then Return False

        ' proiezione entro il segmento
        Dim t As Single = (p.X - a.X) * dx + (p.Y - a.Y) * dy
        ' t is the unnormalised projection, running from 0 at a to len2 at b. For a=(0,0),
        ' b=(2,0), p=(1,0.000001) and eps=1e-5, the cross value is 2e-6, under 2e-5, and t=2 lies
        ' within [0,4], so the result is True.
        If t < -eps OrElse t > len2 + eps Then Return False
        Return True
    End Function

    ''' <summary>
    ''' Tests containment only for Cubo and Parallelepipedo; any other object type returns False.
    ''' </summary>
    Public Function PuntoDentroOggetto(p As Point3D, obj As IOggettoDraw) As Boolean
        Const eps As Single = 0.00001F

        ' Select Case True runs the first branch whose TypeOf test holds.
        Select Case True
            Case TypeOf obj Is Cubo
                Dim c = DirectCast(obj, Cubo)
                ' porta p nel frame locale del cubo (senza spostamento)
                Dim o = Ruota3Dlocale(New Point3D(p.X - c.Posizione.X, p.Y - c.Posizione.Y, p.Z - c.Posizione.Z), -c.Alfa, -c.Beta, -c.Gamma)
                ' In the local frame the cube spans 0 to Lato on every axis, so Posizione is a
                ' corner rather than the centre, and the ±eps margin counts surface points as
                ' inside.
                Return o.X >= -eps AndAlso o.X <= c.Lato + eps AndAlso
                   o.Y >= -eps AndAlso o.Y <= c.Lato + eps AndAlso
                   o.Z >= -eps AndAlso o.Z <= c.Lato + eps

            Case TypeOf obj Is Parallelepipedo
                Dim p3 = DirectCast(obj, Parallelepipedo)
                Dim o = Ruota3Dlocale(New Point3D(p.X - p3.Posizione.X, p.Y - p3.Posizione.Y, p.Z - p3.Posizione.Z), -p3.Alfa, -p3.Beta, -p3.Gamma)
                ' Lunghezza bounds local X, Larghezza bounds local Y and Altezza bounds local Z.
                Return o.X >= -eps AndAlso o.X <= p3.Lunghezza + eps AndAlso
                   o.Y >= -eps AndAlso o.Y <= p3.Larghezza + eps AndAlso
                   o.Z >= -eps AndAlso o.Z <= p3.Altezza + eps

            Case Else
                Return False
        End Select
    End Function

    ''' <summary>
    ''' Works in three passes: it builds a vertex adjacency map, builds a set of undirected edge
    ''' keys, then walks from each unused segment, consuming edges, to collect chains. An empty or
    ''' Nothing input gives an empty list.
    ''' </summary>
    Public Function RicostruisciLoopsDaSegmenti(ByVal segmenti As List(Of (Point3D, Point3D))) As List(Of List(Of Point3D))
        Dim loops As New List(Of List(Of Point3D))
        If segmenti Is Nothing OrElse segmenti.Count = 0 Then Return loops

        ' 1. Mappa: punto → lista punti adiacenti
        Dim adj As New Dictionary(Of Point3D, List(Of Point3D))(New Point3DComparer)
        For Each seg In segmenti
            If Distanza(seg.Item1, seg.Item2) < 0.00001F Then Continue For
            If Not adj.ContainsKey(seg.Item1) Then adj(seg.Item1) = New List(Of Point3D)
            If Not adj.ContainsKey(seg.Item2) Then adj(seg.Item2) = New List(Of Point3D)
            adj(seg.Item1).Add(seg.Item2)
            adj(seg.Item2).Add(seg.Item1)
        Next

        ' 2. Insieme dei segmenti disponibili (pointA→pointB e pointB→pointA sono la stessa chiave)
        Dim segDaUsare As New HashSet(Of String)
        ' Each key orders the two endpoints by X, then Y, then Z and formats them to six decimals,
        ' so A→B and B→A give one key and repeated segments collapse into a single entry.
        For Each seg In segmenti
            Dim s1, s2 As Point3D
            ' AndAlso binds tighter than OrElse, so the parenthesised part reads as (X equal and Y
            ' smaller) or (X and Y equal and Z not larger).
            If seg.Item1.X < seg.Item2.X OrElse (seg.Item1.X = seg.Item2.X AndAlso seg.Item1.Y < seg.Item2.Y OrElse seg.Item1.X = seg.Item2.X AndAlso seg.Item1.Y = seg.Item2.Y AndAlso seg.Item1.Z <= seg.Item2.Z) Then
                s1 = seg.Item1 : s2 = seg.Item2
            Else
                s1 = seg.Item2 : s2 = seg.Item1
            End If
            Dim key = $"{s1.X:F6},{s1.Y:F6},{s1.Z:F6}|{s2.X:F6},{s2.Y:F6},{s2.Z:F6}"
            segDaUsare.Add(key)
        Next

        ' 3. Trova tutti loop chiusi semplici
        For Each seg In segmenti
            If Distanza(seg.Item1, seg.Item2) < 0.00001F Then Continue For
            Dim s1, s2 As Point3D
            If seg.Item1.X < seg.Item2.X OrElse (seg.Item1.X = seg.Item2.X AndAlso seg.Item1.Y < seg.Item2.Y OrElse seg.Item1.X = seg.Item2.X AndAlso seg.Item1.Y = seg.Item2.Y AndAlso seg.Item1.Z <= seg.Item2.Z) Then
                s1 = seg.Item1 : s2 = seg.Item2
            Else
                s1 = seg.Item2 : s2 = seg.Item1
            End If
            Dim key = $"{s1.X:F6},{s1.Y:F6},{s1.Z:F6}|{s2.X:F6},{s2.Y:F6},{s2.Z:F6}"
            ' Keys removed by an earlier walk mean this segment already belongs to a collected
            ' chain.
            If Not segDaUsare.Contains(key) Then Continue For

            ' Walk da seg.Item1, solo se ancora presente
            Dim loop1 As New List(Of Point3D)
            ' The seed segment is not removed in advance, so the walk leaves p0 along the first
            ' available edge in adj(p0), which need not be the seed.
            Dim p0 = seg.Item1
            Dim pPrev As Point3D = Nothing
            Dim pCurr = p0
            loop1.Add(pCurr)

            Do
                ' Trova UNA delle adiacenze uscenti ancora disponibili e non la precedente
                Dim nextP As Point3D = Nothing
                ' Each step takes the first neighbour whose edge key is still available and that
                ' is not the previous vertex, and removes that key so no later walk can reuse the
                ' edge.
                For Each vic In adj(pCurr)
                    ' verifica ancora lato DISPONIBILE non già usato!
                    Dim a = pCurr, b = vic
                    Dim s1x As Point3D, s2x As Point3D
                    If a.X < b.X OrElse (a.X = b.X AndAlso a.Y < b.Y OrElse a.X = b.X AndAlso a.Y = b.Y AndAlso a.Z <= b.Z) Then
                        s1x = a : s2x = b
                    Else
                        s1x = b : s2x = a
                    End If
                    Dim keyadj = $"{s1x.X:F6},{s1x.Y:F6},{s1x.Z:F6}|{s2x.X:F6},{s2x.Y:F6},{s2x.Z:F6}"
                    If segDaUsare.Contains(keyadj) Then
                        If pPrev Is Nothing OrElse Distanza(vic, pPrev) > 0.00001F Then
                            nextP = vic

                            ' elimina il segmento dalla lista dei disponibili (non riusarlo!)
                            segDaUsare.Remove(keyadj)
                            Exit For
                        End If
                    End If
                Next
                ' No usable edge means a dead end, and the walk stops with an open chain.
                If nextP Is Nothing Then Exit Do
                pPrev = pCurr
                pCurr = nextP
                ' se chiuso
                If Distanza(pCurr, p0) < 0.00001F Then Exit Do
                ' p0 is not appended again on closure, so loops are stored without a repeated last
                ' vertex.
                loop1.Add(pCurr)
            Loop While loop1.Count < 10000

            ' Any chain of at least three vertices is kept, whether it closed on p0 or stopped
            ' early. For the unit square's four edges, the first seed yields
            ' (0,0),(1,0),(1,1),(0,1) and the other three seeds find their keys already removed.
            If loop1.Count >= 3 Then loops.Add(loop1)

        Next

        Return loops
    End Function
    ''' <summary>
    ''' Compares each point with the last kept point, so a run of points within 1e-4 collapses to
    ''' its first. Nothing or an empty list is returned as the same instance.
    ''' </summary>
    Private Function RimuoviDuplicatiConsecutivi(lista As List(Of Point3D)) As List(Of Point3D)
        If lista Is Nothing OrElse lista.Count = 0 Then Return lista
        Dim out As New List(Of Point3D)
        out.Add(lista(0))
        For i = 1 To lista.Count - 1
            If Distanza(out.Last, lista(i)) > 0.0001F Then out.Add(lista(i))
        Next
        ' Rimuove l'ultimo punto se coincide con il primo
        If out.Count >= 2 AndAlso Distanza(out(0), out.Last) <= 0.0001F Then out.RemoveAt(out.Count - 1)
        Return out
    End Function


    ''' <summary>
    ''' Returns True when both P and Q lie on the same edge of polygon V, including the edge from
    ''' the last vertex back to the first. V must not be Nothing, and an empty V gives False.
    ''' </summary>
    Public Function SegmentoSuBordoSup(P As Point3D, Q As Point3D, V As List(Of Point3D)) As Boolean
        Dim n = V.Count
        For i = 0 To n - 1
            Dim a = V(i), b = V((i + 1) Mod n)
            Dim ab = New Vector3D(b.X - a.X, b.Y - a.Y, b.Z - a.Z)
            Dim ap = New Vector3D(P.X - a.X, P.Y - a.Y, P.Z - a.Z)
            Dim aq = New Vector3D(Q.X - a.X, Q.Y - a.Y, Q.Z - a.Z)
            Dim d = ab.X * ab.X + ab.Y * ab.Y + ab.Z * ab.Z
            ' Edges whose squared length is below 0.001 are skipped.
            If d < 0.001 Then Continue For
            Dim tP = (ap.X * ab.X + ap.Y * ab.Y + ap.Z * ab.Z) / d
            Dim tQ = (aq.X * ab.X + aq.Y * ab.Y + aq.Z * ab.Z) / d
            ' tP and tQ are the positions of P and Q along the edge, with 0 at a and 1 at b, and a
            ' 0.001 slack at both ends.
            If tP < -0.001 OrElse tP > 1.001 OrElse tQ < -0.001 OrElse tQ > 1.001 Then Continue For
            Dim Pproj = New Point3D(a.X + tP * ab.X, a.Y + tP * ab.Y, a.Z + tP * ab.Z)
            Dim Qproj = New Point3D(a.X + tQ * ab.X, a.Y + tQ * ab.Y, a.Z + tQ * ab.Z)
            ' For a=(0,0,0), b=(10,0,0), P=(2,0,0) and Q=(5,0,0), d=100 gives tP=0.2 and tQ=0.5,
            ' and both projections coincide with the points, so the result is True.
            If Distanza(P, Pproj) < 0.001 AndAlso Distanza(Q, Qproj) < 0.001 Then Return True
        Next
        Return False
    End Function

    Public Function SegmentoSuBordoOggetto(pA As Point3D, pB As Point3D, facceT As List(Of Faccia3D)) As Boolean
        If facceT Is Nothing OrElse facceT.Count = 0 Then Return False

        ' ---- tutti i lati delle facce ----
        For Each fac In facceT
            If fac Is Nothing OrElse fac.Punti3D Is Nothing OrElse fac.Punti3D.Length < 3 Then Continue For
            Dim vLoop = fac.Punti3D.ToList()
            ' Se il loop è chiuso (ultimo = primo), lo apro
            If vLoop.Count >= 2 AndAlso vLoop(0) = vLoop.Last Then vLoop.RemoveAt(vLoop.Count - 1)
            If vLoop.Count < 3 Then Continue For
            ' Test di colinearità su tutti i lati del poligono della faccia
            If SegmentoSuBordoSup(pA, pB, vLoop) Then Return True
        Next

        Return False
    End Function
    Public Function SegmentoSuBordoObj3D(pA As Point3D, pB As Point3D, objT As IOggettoDraw) As Boolean
        ' A Nothing object gives False; otherwise the faces generated by GeneraFacce(-1) are
        ' searched.
        Return If(objT Is Nothing, False, SegmentoSuBordoOggetto(pA, pB, objT.GeneraFacce(-1)))
    End Function

    ''' <summary>
    ''' Normalises both loops with NormalizzaLoop, then reports a match if B equals A under some
    ''' cyclic rotation, read either forwards or backwards. Point comparison uses the Point3D
    ''' &lt;&gt; operator.
    ''' </summary>
    Private Function StessoLoop(loopA As List(Of Point3D), loopB As List(Of Point3D),
                Optional eps As Double = 0.00001F) As Boolean

        ' Controllo base
        If loopA Is Nothing OrElse loopB Is Nothing Then Return False

        ' Normalizza entrambi i loop
        Dim A = NormalizzaLoop(loopA)
        Dim B = NormalizzaLoop(loopB)

        If A.Count <> B.Count Then Return False
        If A.Count < 3 Then Return False

        Dim n = A.Count

        ' Cerco un "offset" k da cui A(0) coincide con B(k):
        For k = 0 To n - 1
            ' Only offsets where B(k) equals A(0) are worth trying as alignments.
            If A(0) <> B(k) Then Continue For

            Dim match = True
            For i = 0 To n - 1
                If A(i) <> B((k + i) Mod n) Then
                    match = False
                    Exit For
                End If
            Next
            If match Then Return True

            ' Prova con lo stesso loop percorso inverso partendo da k:
            match = True
            For i = 0 To n - 1
                ' (k - i + n) Mod n walks B backwards from k without a negative index. For
                ' A=[p,q,r] and B=[r,q,p], the forward pass from k=2 fails, but the reverse pass
                ' matches q with B(1) and r with B(0).
                If A(i) <> B((k - i + n) Mod n) Then
                    match = False
                    Exit For
                End If
            Next
            If match Then Return True
        Next

        Return False
    End Function

    ' Supporto: segmenti che si intersecano in 2D
    Private Function SegmentiSiIntersecano2D(A As PointF, B As PointF, C As PointF, D As PointF) As Boolean
        ' denom is the cross product of the two directions, so parallel or collinear pairs return
        ' False even when they overlap.
        Dim denom = (B.X - A.X) * (D.Y - C.Y) - (B.Y - A.Y) * (D.X - C.X)
        If Math.Abs(denom) < 0.00001F Then Return False
        Dim t = ((C.X - A.X) * (D.Y - C.Y) - (C.Y - A.Y) * (D.X - C.X)) / denom
        Dim u = ((C.X - A.X) * (B.Y - A.Y) - (C.Y - A.Y) * (B.X - A.X)) / denom
        ' t locates the crossing on AB and u locates it on CD, with endpoints included. For
        ' A=(0,0), B=(2,0), C=(1,-1), D=(1,1), denom=4 and t=u=0.5, so the result is True.
        Return t >= 0 AndAlso t <= 1 AndAlso u >= 0 AndAlso u <= 1
    End Function

    ''' <summary>
    ''' Both endpoints must be within 5e-5 of the plane through the first three face points. Then
    ''' the two ends and the midpoint must each pass PuntoDentroFaccia.
    ''' </summary>
    Public Function SegmentoSuFaccia(s As ModIntersect.SegmentoIntersezione, f As Faccia3D) As Boolean
        If s.A Is Nothing OrElse s.B Is Nothing Then Return False
        If f Is Nothing OrElse f.Punti3D Is Nothing OrElse f.Punti3D.Length < 3 Then Return False

        ' --- 1. Trova la normale della faccia (uso i primi 3 punti) ---
        Dim pt0 = f.Punti3D(0)
        Dim pt1 = f.Punti3D(1)
        Dim pt2 = f.Punti3D(2)
        Dim v1 = New Vector3D(pt1.X - pt0.X, pt1.Y - pt0.Y, pt1.Z - pt0.Z)
        Dim v2 = New Vector3D(pt2.X - pt0.X, pt2.Y - pt0.Y, pt2.Z - pt0.Z)
        Dim normaleFac = Vector3D.Cross(v1, v2)
        Dim nmod = normaleFac.Length()
        ' If the first three points are collinear the face is rejected, even when later points
        ' would define a plane.
        If nmod < 0.00001F Then Return False
        normaleFac /= nmod

        ' --- 2. Verifica complanarità del segmento ---
        Dim diffA = Math.Abs(Vector3D.Dot(New Vector3D(s.A.X - pt0.X, s.A.Y - pt0.Y, s.A.Z - pt0.Z), normaleFac))
        Dim diffB = Math.Abs(Vector3D.Dot(New Vector3D(s.B.X - pt0.X, s.B.Y - pt0.Y, s.B.Z - pt0.Z), normaleFac))
        If diffA > 0.00005F OrElse diffB > 0.00005F Then Return False

        ' --- 3. Test estremi e punto medio sulla faccia ---
        Dim midPoint = 0.5F * (s.A + s.B)
        ' Only three sample points are tested, so containment of the whole segment is inferred
        ' from the ends and the middle.
        Return PuntoDentroFaccia(s.A, f) AndAlso PuntoDentroFaccia(s.B, f) AndAlso PuntoDentroFaccia(midPoint, f)

    End Function

    ''' <summary>
    ''' Moves each endpoint to a representative point found through a grid of cell size epsSnap,
    ''' then drops segments that have collapsed. The result depends on input order, and points close
    ''' to each other across a cell boundary stay separate. epsSnap must be positive, because with
    ''' zero the grid index becomes infinite and CLng overflows.
    ''' </summary>
    Public Function SnapUnificaEstremiSegmenti(
        segsIn As List(Of (Point3D, Point3D)),
        epsSnap As Double) As List(Of (Point3D, Point3D))

        If segsIn Is Nothing OrElse segsIn.Count = 0 Then Return segsIn

        ' Bucket: chiave coarse -> lista di punti originali che ricadono nel micro-cluster
        Dim dict As New Dictionary(Of String, List(Of Point3D))(StringComparer.Ordinal)

        ' Chiave canonica (coarse) del punto su una griglia di passo epsSnap
        Dim kfun As Func(Of Point3D, String) =
                Function(p As Point3D) As String
                    Dim inv As Double = 1.0 / epsSnap
                    ' For epsSnap=0.01, X values 1.2341 and 1.2338 both round to cell 123, while
                    ' 1.236 rounds to 124.
                    Return $"{CLng(Math.Round(p.X * inv))},{CLng(Math.Round(p.Y * inv))},{CLng(Math.Round(p.Z * inv))}"
                End Function

        ' Riporta un punto al rappresentante del suo micro-cluster
        ' (l'ultimo punto del bucket, se entro epsSnap).
        Dim canonize As Func(Of Point3D, Point3D) =
            Function(p As Point3D) As Point3D
                Dim key = kfun(p)
                Dim bucket As List(Of Point3D) = Nothing
                If dict.TryGetValue(key, bucket) AndAlso bucket.Count > 0 Then
                    ' Controlla la distanza col "fine" (ultimo) inserito nel bucket
                    Dim chosen As Point3D = bucket(bucket.Count - 1)
                    ' Only the most recent point in the cell is compared, so a point near an older
                    ' entry, but farther than epsSnap from the newest one, becomes a new
                    ' representative.
                    If Distanza(chosen, p) <= epsSnap Then
                        Return chosen ' merge su rappresentante già presente
                    Else
                        ' stesso bucket coarse ma lontano > epsSnap: crea un nuovo fine-point
                        dict(key).Add(p)
                        Return p
                    End If
                Else
                    ' The first point to land in a cell becomes that cell's representative.
                    dict(key) = New List(Of Point3D) From {p}
                    Return p
                End If
            End Function

        ' Applica canonize agli estremi dei segmenti
        Dim outSegs As New List(Of (Point3D, Point3D))
        For Each sg In segsIn
            Dim p1 = canonize(sg.Item1)
            Dim p2 = canonize(sg.Item2)
            ' Segments whose ends snapped to the same point are discarded.
            If Distanza(p1, p2) > 0.00001F Then
                outSegs.Add((p1, p2))
            End If
        Next

        Return outSegs
    End Function

    ' Ritorna il "segno" = (P-PuntoOrigine)·Normale della faccia/loop (solo il loop3D è sufficiente)
    ' Segno > 0: P davanti al piano
    ' Segno < 0: P dietro, = : sul piano
    Private Function SegnoPuntoRispettoLoop(ByVal P As Point3D, loop3D As List(Of Point3D)) As Single
        ' A loop with fewer than three points or a near-zero normal gives 0, which callers treat
        ' as lying on the plane.
        If loop3D Is Nothing OrElse loop3D.Count < 3 Then Return 0.0F
        Dim nrm = Normale(loop3D)
        If nrm Is Nothing OrElse nrm.Length <= 0.00001F Then Return 0.0F
        Dim p0 = loop3D(0)
        Dim v = New Vector3D(P.X - p0.X, P.Y - p0.Y, P.Z - p0.Z)
        ' Which side counts as positive follows the direction of the vector returned by Normale
        ' for this loop.
        Return CSng(Vector3D.Dot(v, nrm))
    End Function

    ' Trova l'edge (tra pts(i) e pts(i+1)) in cui giace il punto p
    Private Function TrovaIndiceSegmento(pts As List(Of Point3D), p As Point3D) As Integer
        ' Only the open edges pts(i)–pts(i+1) are tested, without a wrap-around edge. A point on a
        ' shared vertex returns the lower index, and no match returns -1.
        For i = 0 To pts.Count - 2
            If PuntoSuSegmento3D(p, pts(i), pts(i + 1)) Then Return i
        Next
        Return -1 ' non trovato (non dovrebbe succedere)
    End Function

    Private Function TrattoIntersecaRettangolo(lista2D As IList(Of PointF), rett As RectangleF) As Boolean
        If lista2D Is Nothing OrElse lista2D.Count < 2 Then Return False

        ' a) Vert DENTRO
        For Each p In lista2D
            ' RectangleF.Contains excludes the right and bottom edges, so vertices exactly on
            ' those edges fall through to the edge tests.
            If rett.Contains(p) Then Return True
        Next

        ' b) Interseca un lato
        Dim P0 = New PointF(rett.Left, rett.Top)
        Dim P1 = New PointF(rett.Right, rett.Top)
        Dim P2 = New PointF(rett.Right, rett.Bottom)
        Dim P3 = New PointF(rett.Left, rett.Bottom)

        ' The edge tests catch a segment that crosses the rectangle with both ends outside it.
        For i = 0 To lista2D.Count - 2
            Dim a = lista2D(i), b = lista2D(i + 1)

            ' scarta il tratto se la sua bounding box non tocca il rettangolo
            If Math.Max(a.X, b.X) < rett.Left OrElse
               Math.Min(a.X, b.X) > rett.Right OrElse
               Math.Max(a.Y, b.Y) < rett.Top OrElse
               Math.Min(a.Y, b.Y) > rett.Bottom Then Continue For

            ' A segment lying collinear along a rectangle side is not reported here, because
            ' SegmentiSiIntersecano2D returns False for parallel lines.
            If SegmentiSiIntersecano2D(a, b, P0, P1) OrElse
               SegmentiSiIntersecano2D(a, b, P1, P2) OrElse
               SegmentiSiIntersecano2D(a, b, P2, P3) OrElse
               SegmentiSiIntersecano2D(a, b, P3, P0) Then Return True
        Next
        Return False
    End Function


    Public Class PointFComparer
        Implements IEqualityComparer(Of PointF)

        ''' <summary>
        ''' inv does not affect the result. Equals uses a fixed 0.00001 whatever eps is, so GetHashCode returns one value for all points.
        ''' </summary>
        Private ReadOnly inv As Double

        Public Sub New(eps As Double)
            inv = 1.0 / eps
        End Sub

        Public Overloads Function Equals(a As PointF, b As PointF) As Boolean Implements IEqualityComparer(Of PointF).Equals
            ' Points count as equal when they are within 1e-5 on each axis separately, which is a
            ' square window rather than a distance.
            Return Math.Abs(a.X - b.X) < 0.00001F AndAlso Math.Abs(a.Y - b.Y) < 0.00001F
        End Function

        Public Overloads Function GetHashCode(p As PointF) As Integer Implements IEqualityComparer(Of PointF).GetHashCode
            Return 0
        End Function
    End Class

    Public Class ObjPreviewInfo
        Public Cluster As IOggettoDraw, Target As IOggettoDraw
        Public SegmentiTC As List(Of SegmentoTargetRidotto)
        ''' <summary>
        ''' The values 1 and 2 match the cases handled in TieniPerTagliareDa.
        ''' </summary>
        Public TagliareDa As Integer                   ' 1 = Tieni Sx, 2 = Tieni Dx
        Public IsTaglio As Boolean
        Public IsForo As Boolean
        Public Tratti1D As List(Of List(Of Point3D))
        Public LoopSelezionato As List(Of Point3D)
        Public RegioniComplementari As List(Of List(Of Point3D))
        Public Patch3D As List(Of List(Of Point3D))

    End Class


#Region "old - obsoleta"


    ''' <summary>
    ''' Casts a ray from P0 through P1 against FacceTarget and keeps the nearest hit at or beyond
    ''' P1, since t is measured in units of vRay and t=1 is P1. Faces of oggettoDaEscludere are
    ''' skipped. bestPoint is written only when a hit is found.
    ''' </summary>
    Public Function TrovaPuntoEstensione(P0 As Point3D, P1 As Point3D, oggettoDaEscludere As IOggettoDraw, ByRef bestPoint As Point3D) As Boolean
        If FacceTarget Is Nothing Then Return False
        Dim vRay = New Vector3D(P1.X - P0.X, P1.Y - P0.Y, P1.Z - P0.Z)
        If vRay.Magnitude < 0.00001F Then Return False

        Dim tMin = Single.PositiveInfinity
        Dim found = False

        For Each f In FacceTarget
            If f Is Nothing OrElse f.Punti3D Is Nothing OrElse f.Punti3D.Length < 2 Then Continue For
            If oggettoDaEscludere IsNot Nothing AndAlso f.OggettoOrigine Is oggettoDaEscludere Then Continue For

            Dim ptsFast = f.Punti3D
            Dim oggOrigine = f.OggettoOrigine

            ' --- SEGMENTO/POLILINEA "APERTA" ---
            If IsFaceNot3D(f) Then
                Dim handled As Boolean = False
                ' For objects that are not lines or polylines and have more than two points, an
                ' open face is first tried as a polygon, and a hit exactly at P1 is refused.
                If TypeOf oggOrigine IsNot Linea AndAlso
                   TypeOf oggOrigine IsNot Polilinea AndAlso
                   ptsFast.Length > 2 Then
                    ' Prova: trattala come faccia poligonale solida anche se "aperta"
                    Dim tMin3D = Single.PositiveInfinity
                    Dim pIntPoly As Point3D = Nothing
                    If IntersectRayFacciaPoligonale(P0, vRay, f, tMin3D, pIntPoly) Then
                        If tMin3D >= 0.99999F AndAlso tMin3D < tMin AndAlso pIntPoly <> P1 Then
                            tMin = tMin3D : bestPoint = pIntPoly : found = True : handled = True
                        End If
                    End If
                End If

                If Not handled Then
                    ' Se l'oggetto non è una linea o una polilinea,
                    ' controlla anche il segmento di "chiusura" tra l'ultimo e il primo punto.
                    Dim numSegmenti As Integer = ptsFast.Length - 1
                    ' Closed outlines gain the segment from the last point back to the first;
                    ' Linea and Polilinea stay open.
                    If TypeOf oggOrigine IsNot Linea AndAlso TypeOf oggOrigine IsNot Polilinea Then
                        numSegmenti += 1 ' Aggiungi il segmento di chiusura
                    End If

                    For i = 0 To numSegmenti - 1
                        Dim pA As Point3D = ptsFast(i)
                        Dim pB As Point3D = ptsFast(If(i = ptsFast.Length - 1, 0, i + 1)) ' dopo l'ultimo punto si torna al primo

                        Dim tCurrent As Single = Single.PositiveInfinity
                        Dim pIntCurrent As Point3D = Nothing

                        If IntersectRayWithSegment3D(P0, vRay, pA, pB, tCurrent, pIntCurrent) Then
                            If tCurrent >= 0.99999F AndAlso tCurrent < tMin Then
                                ' A hit exactly at P1 is the start point itself, so the segment is
                                ' cast again from 0.0001 beyond P1 along the ray.
                                If pIntCurrent = P1 Then
                                    Dim eps As Vector3D = vRay.Normalize() : Dim P0b = New Point3D(P1.X + eps.X * 0.0001F, P1.Y + eps.Y * 0.0001F, P1.Z + eps.Z * 0.0001F)
                                    Dim tBis = Single.PositiveInfinity : Dim pInt2 As Point3D = Nothing
                                    Dim hit2 = IntersectRayWithSegment3D(P0b, vRay, pA, pB, tBis, pInt2)
                                    ' The restarted ray begins at t = 1 + 0.0001/|vRay| on the
                                    ' original ray, so that offset converts tBis back; with
                                    ' |vRay|=10 the offset is 1.00001.
                                    If hit2 Then tBis += 1.0F + CSng(0.0001F / vRay.Magnitude)
                                    If hit2 AndAlso tBis >= 0.99999F AndAlso tBis < tMin Then
                                        If pInt2 <> P1 Then tMin = tBis : bestPoint = pInt2 : found = True
                                    End If
                                Else
                                    tMin = tCurrent : bestPoint = pIntCurrent : found = True
                                End If
                            End If
                        End If
                    Next
                End If
            Else
                ' FACCIA POLIGONALE CHIUSA
                Dim tMin3D = Single.PositiveInfinity : Dim pIntPoly As Point3D = Nothing
                ' Closed faces use only the polygon intersection and keep its nearest hit at t ≥
                ' 0.99999.
                If IntersectRayFacciaPoligonale(P0, vRay, f, tMin3D, pIntPoly) Then
                    If tMin3D >= 0.99999F AndAlso tMin3D < tMin Then tMin = tMin3D : bestPoint = pIntPoly : found = True
                End If
            End If
        Next

        Return found
    End Function
    ''' <summary>
    ''' True se tieni il punto P (cioè la parte che TagliareDa indica)
    ''' </summary>
    Private Function TieniPerTagliareDa(ByVal P As Point3D, loop3D As List(Of Point3D), TagliareDa As Integer) As Boolean
        ' Case 1 keeps points on the plane or behind it, and case 2 keeps points on the plane or
        ' in front of it. Points on the plane are kept by both, and any other TagliareDa keeps
        ' nothing.
        Dim s As Single = SegnoPuntoRispettoLoop(P, loop3D)
        Select Case TagliareDa
            Case 1 : Return s <= 0.00001F    ' sx: sul piano o dietro
            Case 2 : Return s >= -0.00001F   ' dx: sul piano o davanti
            Case Else : Return False
        End Select
    End Function

    Private Function TieniLoopPerTagliareDa(lp As List(Of Point3D), loop3DRef As List(Of Point3D), TagliareDa As Integer) As Boolean
        If lp Is Nothing OrElse lp.Count < 3 Then Return False
        ' The whole loop goes with the side of its centroid, even if some of its vertices lie
        ' across the plane.
        Dim bary As Point3D = BaricentroPunti(lp)
        Return TieniPerTagliareDa(bary, loop3DRef, TagliareDa)
    End Function
    Private Function TrovaIndicePuntoSuLista(lista As List(Of Point3D), p As Point3D) As Integer
        If lista Is Nothing OrElse p Is Nothing Then Return -1
        For i = 0 To lista.Count - 1
            ' Returns the first index within 1e-4, so among near-duplicates the earliest wins.
            If Distanza(lista(i), p) <= 0.0001F Then Return i
        Next
        Return -1
    End Function

    Private Function VectorFromPoints(a As Point3D, b As Point3D) As Vector3D
        ' The vector points from a to b.
        Return New Vector3D(b.X - a.X, b.Y - a.Y, b.Z - a.Z)
    End Function


    Private Function ValutaTratto(punti3D As List(Of Point3D), rett As RectangleF,
                              CentroTaglio As PointF, dc As DrawContext,
                              ByRef interseca As Boolean) As Single
        Dim pts2D As New List(Of PointF)
        For Each p3 In punti3D
            ' Each 3D point is rotated by Ruota3Dglobale and projected with Proietta using the
            ' same DrawContext, so the rectangle and CentroTaglio must be in those projected
            ' coordinates.
            pts2D.Add(Proietta(Ruota3Dglobale(p3, dc), dc))
        Next
        interseca = TrattoIntersecaRettangolo(pts2D, rett)
        ' interseca reports whether the projected path touches rett, and the returned value is the
        ' distance from CentroTaglio computed by MinDist2Polyline.
        Return MinDist2Polyline(pts2D, CentroTaglio)
    End Function
#End Region

End Module

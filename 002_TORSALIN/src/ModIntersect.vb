' Computes intersection segments between selected drawing objects and stores them in the
' module-level list SegmentiIntersezione; Built Edge previews go to SegmentiIntersezionePreview.
' DeterminaIntersezioni is the entry point. It caches each object's faces, then handles each
' object pair by one of four routes: face-face clipping (IntersecaFacciaFaccia, then Smart, then
' Standard, built on LineIntervalInPolygon3D), coplanar overlap splitting, 1D segment crossings,
' or clipping a 1D object to a face. It then adds face edges that end inside the other object, and
' segments joining separate intersection loops. Every insertion shares one HashSet of undirected
' endpoint keys from QP and KeyUndirectedPts, so a segment found by two routes is stored once.
' AggiungiBuiltEdgesObj3DObj2D reads the list that DeterminaIntersezioni fills, so it finds
' nothing before that call.
Imports System.Drawing
Imports System.Globalization

Public Module ModIntersect
    ''' <summary>
    ''' Decimals used by KeyUndirectedPts for the keys in the shared seen set. Endpoints that agree
    ''' after rounding to 4 decimals count as the same point; for example, x = 1.00001 and x =
    ''' 1.00004 both key as 1.0000.
    ''' </summary>
    Public Const DEC_KEY As Integer = 4   ' decimali per le chiavi
    ''' <summary>
    ''' Decimals used for the QP keys that put A before B, for the linear duplicate scans over the
    ''' stored list, and for the 2D snap grid (10^6) in the coplanar routines. This is finer than
    ''' DEC_KEY, so a scan can see two points as distinct while seen still merges them.
    ''' </summary>
    Public Const DEC_2D As Integer = 6    ' decimali per le chiavi 2D

    ' Tolleranze principali
    Private ReadOnly EPSD As Double = 1.0E-05F   ' tolleranza assoluta per punti/piani
    ''' <summary>
    ''' EPSD is a Single literal widened to Double, so it is about 1e-5 rather than exactly that.
    ''' TOL_T, about 5e-6, is the slack allowed on segment parameters t outside [0,1] and the gap
    ''' below which two cut parameters merge.
    ''' </summary>
    Private ReadOnly TOL_T As Double = Math.Max(EPSD * 0.5, 1.0E-9) ' tolleranza sui parametri t∈[0,1]
    ''' <summary>
    ''' Minimum chord length along the intersection line (about 2e-5). A clipped interval or overlap
    ''' no longer than this is treated as no chord, or as a single touching point.
    ''' </summary>
    Private ReadOnly TOL_LEN As Double = Math.Max(EPSD * 2.0, 1.0E-9) ' lunghezza minima intervallo
    ''' <summary>
    ''' 2D tolerance (about 5e-5), stored as Single because it is compared with PointF coordinates
    ''' in the plane projections and the point-on-edge tests.
    ''' </summary>
    Private ReadOnly TOL_2D As Single = CSng(Math.Max(EPSD * 5.0, 0.000001))  ' tolleranza 2D (applicata in PointF)

    ' ------------------------------------------------------------------
    ' Punto 1) Struttura che memorizza un singolo segmento/linea di
    '          intersezione fra due Facce Planari con info utili
    ' ------------------------------------------------------------------
    Public Structure SegmentoIntersezione
        ''' <summary>
        ''' Endpoints of the segment, equal when IsDegenerato is set. The coplanar markers returned
        ''' by IntersecaFacciaFacciaSmart leave both Nothing. Every routine that inserts into the
        ''' lists orders them so that A's QP key sorts before B's.
        ''' </summary>
        Public A As Point3D
        Public B As Point3D
        '
        Public ObjA As IOggettoDraw    ' Oggetto origine della FacciaA
        Public ObjB As IOggettoDraw    ' Oggetto origine della FacciaB
        ''' <summary>
        ''' Face references are compared by reference (Is) and by RuntimeHelpers identity hash,
        ''' never by value, in the grouping and loop-extraction code.
        ''' </summary>
        Public FaceA As Faccia3D       ' Faccia che ha originato questa intersezione
        Public FaceB As Faccia3D       ' Faccia che ha originato questa intersezione
        '
        Public IsDegenerato As Boolean   ' Vero se è un punto
        ''' <summary>
        ''' Set for coplanar markers, for pieces from AggiungiIntersezioniCoplanari and for
        ''' 1D-in-face pieces. Such segments are left out of the loop-connection grouping.
        ''' </summary>
        Public IsCoplanare As Boolean    ' True se i piani sono quasi paralleli (dot≈±1)
        ''' <summary>
        ''' Set by IntersecaFacciaFacciaStandard when an endpoint projects onto an edge of that face
        ''' within TOL_2D. The other routines set it by construction.
        ''' </summary>
        Public IsSuBordoA As Boolean     ' Flag: true se il segmento giace sul bordo della faccia A
        Public IsSuBordoB As Boolean     ' Flag: true se il segmento giace sul bordo della faccia B
        '
        Public idxEdgeA As Integer   ' Indice dello spigolo di FacciaA su cui sta il punto di Intersezione
        Public idxEdgeB As Integer   ' Indice dello spigolo di FacciaB su cui sta il punto di Intersezione
        '
        Public IsExtraEdge As Boolean   ' Vero se è stato aggiunto in un momento successivo all'oggetto
        ''' <summary>
        ''' Set only by CreaSegmentoBuiltEdge; in this module those segments go only to
        ''' SegmentiIntersezionePreview.
        ''' </summary>
        Public IsBuiltEdge As Boolean   ' Vero se è stato prolungato con il comando Built Edges
        '
    End Structure

    ' Contenitore per salvare i segmenti di intersezione tra oggetti e facce
    Public SegmentiIntersezione As List(Of SegmentoIntersezione) = New List(Of SegmentoIntersezione)
    '
    ' Segmenti di intersezione aggiuntivi generati per gli oggetti 2D
    ' visualizzati come Built Edges ma non inseriti in SegmentiIntersezione
    Public SegmentiIntersezionePreview As List(Of SegmentoIntersezione) = New List(Of SegmentoIntersezione)

    ' ------------------------------------------------------------------
    ' Punto 2) Helper di classificazione Obj 1D/2D
    ' ------------------------------------------------------------------
    Public Function IsObj1D(o As IOggettoDraw) As Boolean
        ' Linea, Polilinea and Arco are 1D; any other type, and Nothing, is not. A Cerchio counts
        ' as 2D, so a circle goes through the 2D routes rather than segment sampling.
        If o Is Nothing Then Return False
        If TypeOf o Is Linea Then Return True
        If TypeOf o Is Polilinea Then Return True
        If TypeOf o Is Arco Then Return True
        Return False
    End Function

    Public Function IsObj2D(o As IOggettoDraw) As Boolean
        ' Superficie and Cerchio are the only 2D types. Objects that are neither 1D nor 2D still
        ' take the face-face route in DeterminaIntersezioni when both objects of the pair produce
        ' faces.
        If o Is Nothing Then Return False
        If TypeOf o Is Superficie Then Return True
        If TypeOf o Is Cerchio Then Return True
        Return False
    End Function

    ' ------------------------------------------------------------------
    ' Punto 3) Intersezione Faccia-Faccia (INTERFACCIA PUBBLICA)
    '          - se i piani sono coplanari -> segmento marcato come coplanare
    '          - se sono non-paralleli -> interval clipping sui due poligoni
    ' ------------------------------------------------------------------
    Public Function IntersecaFacciaFaccia( _
            fA As Faccia3D, _
            fB As Faccia3D, _
            ByRef segOut As SegmentoIntersezione) As Boolean

        ' default out
        segOut = New SegmentoIntersezione With {.idxEdgeA = -1, .idxEdgeB = -1}

        ' Fewer than three vertices cannot span a plane; segOut is then left at its reset value,
        ' with no endpoints and edge indices -1.
        If fA Is Nothing OrElse fA.Punti3D Is Nothing OrElse fA.Punti3D.Length < 3 Then
            Return False
        End If
        If fB Is Nothing OrElse fB.Punti3D Is Nothing OrElse fB.Punti3D.Length < 3 Then
            Return False
        End If

        ' 1) Determina i piani delle due Facce
        Dim OA As Point3D = Nothing, OB As Point3D = Nothing
        Dim NA As Vector3D = Nothing, NB As Vector3D = Nothing

        ' The plane origin is the face centroid and the normal is the Newell normal, both taken
        ' from the polygon after duplicate removal. A face whose points are all collinear fails
        ' here.
        If Not GetPlaneOfFace(fA, OA, NA) Then Return False
        If Not GetPlaneOfFace(fB, OB, NB) Then Return False

        ' 2) Chiama la SmartIntersection con i piani normalizzati
        Return IntersecaFacciaFacciaSmart(fA, OA, NA, fB, OB, NB, segOut)
    End Function
    '
    ' --- SmartIntersection che NON ricalcola i piani ---
    Public Function IntersecaFacciaFacciaSmart( _
            fA As Faccia3D, OA As Point3D, NA As Vector3D, _
            fB As Faccia3D, OB As Point3D, NB As Vector3D, _
            ByRef segOut As SegmentoIntersezione) As Boolean

        ' Reset first so that every False return hands back a segment with no endpoints and edge
        ' indices -1.
        segOut = New SegmentoIntersezione With {.idxEdgeA = -1, .idxEdgeB = -1}

        If fA Is Nothing OrElse fA.Punti3D Is Nothing OrElse fA.Punti3D.Length < 3 Then Return False
        If fB Is Nothing OrElse fB.Punti3D Is Nothing OrElse fB.Punti3D.Length < 3 Then Return False
        ' OA, OB, NA and NB can come straight from a caller, so they are checked again; a normal
        ' shorter than EPSD has no usable direction.
        If OA Is Nothing OrElse OB Is Nothing Then Return False
        If NA Is Nothing OrElse NB Is Nothing Then Return False
        If NA.Length() < EPSD OrElse NB.Length() < EPSD Then Return False

        ' With unit normals, |nA × nB| is the sine of the angle between the planes, so planes
        ' within about 1e-5 rad of parallel go to the parallel branch below.
        Dim nAn As Vector3D = NA.Normalize()
        Dim nBn As Vector3D = NB.Normalize()

        ' Se i piani risultano paralleli
        If Vector3D.Cross(nAn, nBn).Length() < EPSD Then
            ' Verifica aggiuntiva: il piano B coincide con il piano A ?
            If Math.Abs(SignedDistPointPlane(OB, OA, nAn)) <= EPSD Then
                ' Planes coincide within EPSD: return a coplanar marker with no endpoints. The
                ' test only checks whether OB lies on plane A, not whether the polygons overlap.
                ' DeterminaIntersezioni records fB and later passes the pair to
                ' AggiungiIntersezioniCoplanari, which finds the actual overlap.
                segOut = New SegmentoIntersezione With {
                    .A = Nothing, .B = Nothing,
                    .ObjA = fA.OggettoOrigine, .ObjB = fB.OggettoOrigine,
                    .FaceA = fA, .FaceB = fB,
                    .IsCoplanare = True, .IsDegenerato = False,
                    .IsSuBordoA = False, .IsSuBordoB = False,
                    .idxEdgeA = -1, .idxEdgeB = -1
                    }
                Return True
            Else
                ' Parallel but offset planes never meet.
                Return False
            End If
        Else
            ' Non sono coplanari -> procedura standard
            Return IntersecaFacciaFacciaStandard(fA, OA, nAn, fB, OB, nBn, segOut)
        End If
    End Function

    ' --- Intersezione standard tra piani non paralleli ---
    Public Function IntersecaFacciaFacciaStandard(fA As Faccia3D, OA As Point3D, NA As Vector3D, _
                                                  fB As Faccia3D, OB As Point3D, NB As Vector3D, _
                                                  ByRef segOut As SegmentoIntersezione) As Boolean
        ' Can be called directly, so it repeats the input checks of the Smart variant before using
        ' the normals.
        segOut = New SegmentoIntersezione With {.idxEdgeA = -1, .idxEdgeB = -1}

        If fA Is Nothing OrElse fA.Punti3D Is Nothing OrElse fA.Punti3D.Length < 3 Then Return False
        If fB Is Nothing OrElse fB.Punti3D Is Nothing OrElse fB.Punti3D.Length < 3 Then Return False
        If OA Is Nothing OrElse OB Is Nothing Then Return False
        If NA Is Nothing OrElse NB Is Nothing Then Return False
        If NA.Length() < EPSD OrElse NB.Length() < EPSD Then Return False

        Dim nAn As Vector3D = NA.Normalize()
        Dim nBn As Vector3D = NB.Normalize()
        ' dvec, the direction of the intersection line, is perpendicular to both normals. It is
        ' normalized so that every t below is a distance along the line.
        Dim dvec As Vector3D = Vector3D.Cross(nAn, nBn)
        If dvec.Length() < EPSD Then Return False
        dvec = dvec.Normalize()

        Dim P0 As Point3D = Nothing
        ' P0 is one point of the intersection line. Both intervals below are measured from this
        ' same P0 along the same unit dvec, which is what makes tMinA/tMaxA comparable with
        ' tMinB/tMaxB.
        If Not PuntoSuIntersezionePiani(OA, nAn, OB, nBn, P0) Then Return False

        ' intervalli sulle due poligonali 3D (clipping a piano)
        Dim tMinA As Double, tMaxA As Double
        Dim tMinB As Double, tMaxB As Double
        Dim pMinA As Point3D = Nothing, pMaxA As Point3D = Nothing
        Dim pMinB As Point3D = Nothing, pMaxB As Point3D = Nothing

        ' Each face clips the infinite line to its own polygon. If the line misses either face, or
        ' a chord is no longer than TOL_LEN, there is no intersection.
        If Not LineIntervalInPolygon3D(P0, dvec, fA.Punti3D, nAn, tMinA, tMaxA, pMinA, pMaxA, True) Then Return False
        If Not LineIntervalInPolygon3D(P0, dvec, fB.Punti3D, nBn, tMinB, tMaxB, pMinB, pMaxB, True) Then Return False

        ' intervallo in comune lungo la retta di intersezione
        Dim tStart As Double = Math.Max(tMinA, tMinB)
        ' The shared part of both chords runs from the larger start to the smaller end. For
        ' example, if face A gives [0,2] and face B gives [1.5,4], the segment runs from t = 1.5
        ' to t = 2.
        Dim tEnd As Double = Math.Min(tMaxA, tMaxB)
        ' Chords that miss each other by up to EPSD still pass. tEnd is then slightly below
        ' tStart, and the degeneracy test turns the result into a single point.
        If tEnd < tStart - EPSD Then Return False

        Dim a As Point3D = New Point3D(P0.X + dvec.X * tStart, P0.Y + dvec.Y * tStart, P0.Z + dvec.Z * tStart)
        Dim b As Point3D = New Point3D(P0.X + dvec.X * tEnd, P0.Y + dvec.Y * tEnd, P0.Z + dvec.Z * tEnd)

        ' An overlap no longer than TOL_LEN, or with endpoints within EPSD, becomes a touching
        ' point with B set equal to A.
        Dim degenerato As Boolean = (tEnd - tStart <= TOL_LEN) OrElse (ModD3d25.Distanza(a, b) <= EPSD)
        If degenerato Then b = a

        segOut = New SegmentoIntersezione With {
            .A = a, .B = b,
            .ObjA = fA.OggettoOrigine, .ObjB = fB.OggettoOrigine,
            .FaceA = fA, .FaceB = fB,
            .IsCoplanare = False,
            .IsDegenerato = degenerato,
            .IsSuBordoA = False, .IsSuBordoB = False,
            .idxEdgeA = -1, .idxEdgeB = -1
                    }

        ' --- segnala se gli estremi stanno su spigoli ---
        Dim U As Vector3D = Nothing, V As Vector3D = Nothing, U2 As Vector3D = Nothing, V2 As Vector3D = Nothing
        ' Each face gets its own in-plane basis with the face centroid as origin, so the endpoints
        ' can be tested against that face's edges in 2D coordinates.
        BuildPlaneBasis(nAn, U, V)
        BuildPlaneBasis(nBn, U2, V2)

        Dim iEdgeA As Integer = -1, iEdgeB As Integer = -1
        Dim ptOnA As Boolean
        Dim ptOnB As Boolean
        ' A single point needs only one test per face.
        If degenerato Then
            ptOnA = PointOnFaceEdge2D(segOut.A, fA.Punti3D, OA, U, V, iEdgeA)
            ptOnB = PointOnFaceEdge2D(segOut.A, fB.Punti3D, OB, U2, V2, iEdgeB)
        Else
            ' OrElse short-circuits. If endpoint A lies on an edge of the face, endpoint B is not
            ' tested and the edge index is the one under A; otherwise the index comes from B's
            ' test.
            ptOnA = PointOnFaceEdge2D(segOut.A, fA.Punti3D, OA, U, V, iEdgeA) OrElse
                    PointOnFaceEdge2D(segOut.B, fA.Punti3D, OA, U, V, iEdgeA)
            ptOnB = PointOnFaceEdge2D(segOut.A, fB.Punti3D, OB, U2, V2, iEdgeB) OrElse
                    PointOnFaceEdge2D(segOut.B, fB.Punti3D, OB, U2, V2, iEdgeB)
        End If
        '
        segOut.IsSuBordoA = ptOnA
        segOut.IsSuBordoB = ptOnB
        ' Edge indices stay -1 unless the matching flag was set.
        If ptOnA Then segOut.idxEdgeA = iEdgeA
        If ptOnB Then segOut.idxEdgeB = iEdgeB

        ' A lone touching point is kept only when it lies on the border of at least one face; a
        ' point contact strictly inside both faces is dropped.
        If segOut.IsDegenerato AndAlso Not segOut.IsSuBordoA AndAlso Not segOut.IsSuBordoB Then Return False
        '
        Return True
    End Function

    ''' <summary>
    ''' Clips the line P0 + t·D against the polygon. Each edge defines a half-plane within the face
    ''' plane, bounded by the edge and holding the centroid; the result is the t range inside all of
    ''' them. Example: square (0,0,0)-(2,0,0)-(2,2,0)-(0,2,0) with P0 = (0,1,0) and D = (1,0,0). The
    ''' right edge gives tMax = 2, the left edge gives tMin = 0, and the bottom and top edges are
    ''' parallel with P0 inside. The interval is [0,2].
    ''' </summary>
    Private Function LineIntervalInPolygon3D(P0 As Point3D, D As Vector3D, poly3D As Point3D(), Nface As Vector3D, _
                                             ByRef tMin As Double, ByRef tMax As Double, _
                                             ByRef pMin As Point3D, ByRef pMax As Point3D, Optional doSnap As Boolean = True) As Boolean

        ' Start unbounded. Each edge can only shrink the range, and a side still infinite at the
        ' end means no edge bounded it, which is rejected.
        tMin = Double.NegativeInfinity : tMax = Double.PositiveInfinity
        pMin = Nothing : pMax = Nothing

        ' Closing duplicates and repeated vertices are removed first, so no zero-length edge
        ' yields a meaningless half-plane and no repeated vertex weights the centroid.
        Dim poly As List(Of Point3D) = NormalizePoly(poly3D)
        If poly Is Nothing OrElse poly.Count < 3 Then Return False
        If P0 Is Nothing Then Return False
        If Nface Is Nothing OrElse Nface.Length() < EPSD Then Return False
        If D Is Nothing OrElse D.Length() < EPSD Then Return False

        Dim N As Vector3D = Nface.Normalize()
        Dim U As Vector3D = D.Normalize()

        ' Prodotto scalare tra h e il vettore (pX - pO)
        Dim DotSub As Func(Of Vector3D, Point3D, Point3D, Double) = Function(h, pX, pO) (pX.X - pO.X) * h.X + (pX.Y - pO.Y) * h.Y + (pX.Z - pO.Z) * h.Z

        ' Centroide - usato solo per orientare gli half-plane "verso l'interno"
        Dim cx As Double = 0, cy As Double = 0, cz As Double = 0
        ' Average of the vertices; it is used only to decide which side of each edge is inside.
        For Each p In poly
            cx += p.X : cy += p.Y : cz += p.Z
        Next
        Dim C As Point3D = New Point3D(cx / poly.Count, cy / poly.Count, cz / poly.Count)

        ' Clipping con un unico half-plane verticale per edge
        For i As Integer = 0 To poly.Count - 1
            ' Edge i runs to vertex i+1, and the last vertex wraps back to the first.
            Dim P1 As Point3D = poly(i)
            Dim P2 As Point3D = poly((i + 1) Mod poly.Count)

            Dim Eseg As Vector3D = New Vector3D(P2.X - P1.X, P2.Y - P1.Y, P2.Z - P1.Z)
            ' Zero-length edges add no constraint.
            If Eseg.Length() < EPSD Then Continue For

            ' N × edge lies in the face plane and is perpendicular to the edge, so it is the
            ' normal of the edge's bounding line within that plane.
            Dim HN As Vector3D = Vector3D.Cross(N, Eseg)
            If HN.Length() < EPSD Then Continue For
            ' After normalizing, the next step flips HN when it points towards the centroid. HN
            ' then points outward, and a point X is inside when (X − P1)·HN ≤ 0.
            HN = HN.Normalize()

            ' orienta l'half-plane rispetto all'interno del poligono
            If DotSub(HN, C, P1) > 0 Then HN = New Vector3D(-HN.X, -HN.Y, -HN.Z)

            ' denom is how fast the outward distance changes per unit of t, and num is P0's
            ' current outward distance. The point P0 + tU is inside while num + t·denom ≤ 0.
            Dim denom As Double = U.X * HN.X + U.Y * HN.Y + U.Z * HN.Z
            Dim num As Double = (P0.X - P1.X) * HN.X + (P0.Y - P1.Y) * HN.Y + (P0.Z - P1.Z) * HN.Z

            ' The line is parallel to this edge, so the constraint does not depend on t. It either
            ' excludes the whole line (P0 more than EPSD outside) or excludes nothing.
            If Math.Abs(denom) < EPSD Then
                ' raggio parallelo al confine
                If num > EPSD Then Return False ' esterno
                Continue For      ' interno: non vincola
            End If

            ' tHit solves num + t·denom = 0. If t grows outward (denom > 0) it bounds the range
            ' from above; if t grows inward it bounds it from below.
            Dim tHit As Double = -num / denom
            If denom > 0.0 Then
                If tHit < tMax Then tMax = tHit
            Else
                If tHit > tMin Then tMin = tHit
            End If

            ' Stop as soon as the range is empty by more than EPSD.
            If tMin > tMax + EPSD Then Return False
        Next

        ' An unbounded side means no edge cut the line on that side, for example when every edge
        ' is parallel to the line.
        If Double.IsInfinity(tMin) OrElse Double.IsInfinity(tMax) Then Return False
        ' A chord no longer than TOL_LEN counts as no intersection.
        If (tMax - tMin) <= TOL_LEN Then Return False

        ' Punti 3D iniziali
        Dim a As Point3D = New Point3D(P0.X + U.X * tMin, P0.Y + U.Y * tMin, P0.Z + U.Z * tMin)
        Dim b As Point3D = New Point3D(P0.X + U.X * tMax, P0.Y + U.Y * tMax, P0.Z + U.Z * tMax)
        pMin = a : pMax = b

        ' Each end is moved onto a polygon vertex within EPSD, or onto an edge, and then projected
        ' back onto the line. This keeps rounding noise from leaving ends a hair off the face
        ' outline.
        If doSnap Then
            ' Snap ai vertici/lati del poligono
            SnapPointToPolygon3D(pMin, poly)
            SnapPointToPolygon3D(pMax, poly)

            ' ricalcola t con i punti "snappati" proiettandoli di nuovo sulla retta in P0
            Dim vMin As Vector3D = New Vector3D(pMin.X - P0.X, pMin.Y - P0.Y, pMin.Z - P0.Z)
            Dim vMax As Vector3D = New Vector3D(pMax.X - P0.X, pMax.Y - P0.Y, pMax.Z - P0.Z)
            Dim tMin2 As Double = vMin.X * U.X + vMin.Y * U.Y + vMin.Z * U.Z
            Dim tMax2 As Double = vMax.X * U.X + vMax.Y * U.Y + vMax.Z * U.Z

            ' aggiorna i punti e tMin/tMax
            pMin = New Point3D(P0.X + U.X * tMin2, P0.Y + U.Y * tMin2, P0.Z + U.Z * tMin2)
            pMax = New Point3D(P0.X + U.X * tMax2, P0.Y + U.Y * tMax2, P0.Z + U.Z * tMax2)
            tMin = tMin2 : tMax = tMax2

            ' se si sono ribaltati, rimetti in ordine (e scambia i punti)
            If tMin > tMax Then
                Dim tmp As Double = tMin : tMin = tMax : tMax = tmp
                Dim p3 As Point3D = pMin : pMin = pMax : pMax = p3
            End If

            ' ricontrolla validità dopo snap (potrebbero coincidere)
            If (tMax - tMin) <= TOL_LEN Then Return False
        End If

        Return True
    End Function

    ' forza i punti dell'intervallo sul vertice più vicino del poly (o sul lato)
    Private Sub SnapPointToPolygon3D(ByRef P As Point3D, poly As List(Of Point3D))
        ' P is replaced in place (ByRef). If no vertex or edge is close enough, it is left
        ' unchanged.
        If P Is Nothing OrElse poly Is Nothing OrElse poly.Count < 2 Then Return

        ' 1) vertice esplicito
        For Each q In poly
            ' Vertices are tried first, so a point near a corner takes that vertex's own object
            ' rather than an edge projection.
            If Distanza(P, q) <= EPSD Then
                P = q : Return
            End If
        Next

        ' 2) (fallback) proiezione tollerante sui lati
        For i As Integer = 0 To poly.Count - 1
            Dim P1 As Point3D = poly(i)
            Dim P2 As Point3D = poly((i + 1) Mod poly.Count)
            ' The first edge that PuntoSuSegmento3D accepts wins. t is clamped to [0,1] so the
            ' result never leaves that edge.
            If ModEstendiTaglia.PuntoSuSegmento3D(P, P1, P2) Then
                Dim t As Double = ModEstendiTaglia.ParamOnSegment3D(P1, P2, P)
                If t < 0.0 Then t = 0.0
                If t > 1.0 Then t = 1.0
                P = New Point3D(P1.X + (P2.X - P1.X) * t, P1.Y + (P2.Y - P1.Y) * t, P1.Z + (P2.Z - P1.Z) * t)
                Return
            End If
        Next
    End Sub

    ''' <summary>
    ''' Builds an orthonormal in-plane pair U, V with U × V = N. The helper axis is X unless the
    ''' normal is close to X (|Nx| ≥ 0.9); then Y is used, so the cross product never collapses. For
    ''' N = (0,0,1): U = X × N = (0,−1,0) and V = N × U = (1,0,0).
    ''' </summary>
    Private Function BuildPlaneBasis(N As Vector3D, ByRef U As Vector3D, ByRef V As Vector3D) As Boolean
        If N Is Nothing OrElse N.Length() < EPSD Then Return False
        Dim NN As Vector3D = N.Normalize()
        Dim helper As Vector3D = If(Math.Abs(NN.X) < 0.9, New Vector3D(1.0, 0.0, 0.0), New Vector3D(0.0, 1.0, 0.0))
        U = Vector3D.Cross(helper, NN)
        If U.Length() < EPSD Then Return False
        U = U.Normalize()
        V = Vector3D.Cross(NN, U).Normalize()
        Return True
    End Function

    ''' <summary>
    ''' Solves n1·P = d1 and n2·P = d2 with P = (d1(n2 × u) + d2(u × n1)) / |u|². This gives the
    ''' point of the line nearest the origin, since P·u = 0. Example: plane z = 2 (n1 = (0,0,1)) and
    ''' plane x = 3 (n2 = (1,0,0)) give u = (0,1,0), d1 = 2, d2 = 3, so P0 = 2·(0,0,1) + 3·(1,0,0) =
    ''' (3,0,2).
    ''' </summary>
    Private Function PuntoSuIntersezionePiani(OA As Point3D, NA As Vector3D, OB As Point3D, NB As Vector3D, ByRef P0 As Point3D) As Boolean
        P0 = Nothing
        ' Restituisce un punto della retta di intersezione tra due piani di cui si conoscono
        ' la normale (NA, NB) e un punto per cui passa ciascuno (OA, OB)
        If OA Is Nothing OrElse OB Is Nothing Then Return False
        If NA Is Nothing OrElse NB Is Nothing Then Return False
        If NA.Length() < EPSD OrElse NB.Length() < EPSD Then Return False
        '
        Dim n1 As Vector3D = NA.Normalize() ' normale normalizzata della Faccia A
        Dim n2 As Vector3D = NB.Normalize() ' normale normalizzata della Faccia B
        Dim u As Vector3D = Vector3D.Cross(n1, n2) ' direzione della retta di intersezione
        Dim denom As Double = Vector3D.Dot(u, u)  ' |u|^2
        ' |u|² below EPSD² means |u| below EPSD, the same parallel threshold that the callers use.
        If denom < EPSD * EPSD Then Return False ' Escludi Piani paralleli
        '
        Dim d1 As Double = n1.X * OA.X + n1.Y * OA.Y + n1.Z * OA.Z
        Dim d2 As Double = n2.X * OB.X + n2.Y * OB.Y + n2.Z * OB.Z

        Dim cN1 As Vector3D = Vector3D.Cross(n2, u)
        Dim cN2 As Vector3D = Vector3D.Cross(u, n1)

        Dim px As Double = (d1 * cN1.X + d2 * cN2.X) / denom
        Dim py As Double = (d1 * cN1.Y + d2 * cN2.Y) / denom
        Dim pz As Double = (d1 * cN1.Z + d2 * cN2.Z) / denom

        P0 = New Point3D(px, py, pz)
        Return True
    End Function

    ' --- Normalizza un Polygon 3D: elimina duplicati consecutivi e chiusura finale ripetuta ---
    Private Function NormalizePoly(poly As IEnumerable(Of Point3D)) As List(Of Point3D)
        ' --- Caso base: sequenza nulla -> lista vuota ---
        If poly Is Nothing Then Return New List(Of Point3D)()

        ' Duplicates are decided by Point3D's = operator. The closing vertex is dropped both
        ' before and after collapsing consecutive repeats, because collapsing can expose a new
        ' first/last match. Trace: A,B,B,A,A becomes A,B,B,A, then A,B,A, then A,B.
        Dim L As List(Of Point3D) = poly.ToList()

        ' --- Rimuove chiusura finale se ripetuta (es. poly(0) == poly(last)) ---
        If L.Count >= 2 AndAlso L(0) = L(L.Count - 1) Then L.RemoveAt(L.Count - 1)

        ' --- Elimina duplicati consecutivi ---
        Dim N As New List(Of Point3D)()
        For i As Integer = 0 To L.Count - 1
            If N.Count = 0 OrElse Not (L(i) = N(N.Count - 1)) Then N.Add(L(i))
        Next

        ' --- Rimuove chiusura finale se ripetuta (es. poly(0) == poly(last)) ---
        If N.Count >= 2 AndAlso N(0) = N(N.Count - 1) Then N.RemoveAt(N.Count - 1)
        '
        Return N
    End Function

    ' --- Piano di una Faccia: origine nel centroide, normale di Newell ---
    Public Function GetPlaneOfFace(f As Faccia3D, ByRef O As Point3D, ByRef N As Vector3D) As Boolean
        ' On failure O is Nothing and N is the zero vector, so callers must check the return
        ' value.
        O = Nothing
        N = New Vector3D(0.0, 0.0, 0.0)
        If f Is Nothing OrElse f.Punti3D Is Nothing OrElse f.Punti3D.Length < 3 Then Return False

        ' Works on the normalized polygon, so a repeated closing vertex neither shifts the
        ' centroid nor adds a zero edge to the Newell sum.
        Dim pts As List(Of Point3D) = NormalizePoly(f.Punti3D)
        If pts.Count < 3 Then Return False

        ' Centroide
        Dim cx As Double = 0.0
        Dim cy As Double = 0.0
        Dim cz As Double = 0.0
        For Each p As Point3D In pts
            cx += p.X
            cy += p.Y
            cz += p.Z
        Next
        cx /= pts.Count
        cy /= pts.Count
        cz /= pts.Count
        ' The origin is the vertex average, which lies on the plane when the polygon is planar.
        O = New Point3D(cx, cy, cz)

        ' Normale di Newell
        Dim nx As Double = 0.0
        Dim ny As Double = 0.0
        Dim nz As Double = 0.0
        ' Newell's method: summing (qy−ry)(qz+rz) and its cyclic variants over all edges gives a
        ' normal twice the polygon area long, pointing the way from which the vertices run
        ' counterclockwise. For the square (0,0),(2,0),(2,2),(0,2) at z = 0 the sum is (0,0,8),
        ' normalized to (0,0,1).
        For i As Integer = 0 To pts.Count - 1
            Dim q As Point3D = pts(i)
            Dim r As Point3D = pts((i + 1) Mod pts.Count)
            nx += (q.Y - r.Y) * (q.Z + r.Z)
            ny += (q.Z - r.Z) * (q.X + r.X)
            nz += (q.X - r.X) * (q.Y + r.Y)
        Next
        N = New Vector3D(nx, ny, nz)
        ' A zero-area loop (collinear or self-cancelling) falls through to the fallback.
        If N.Length() > EPSD Then
            N = N.Normalize()
            Return True
        End If

        ' Fallback: primo terna di vertici non allineati
        Dim P0 As Point3D = pts(0)
        ' Fallback: the first consecutive vertex pair that forms a non-degenerate triangle with
        ' vertex 0. The origin then becomes vertex 0 instead of the centroid. If all points are
        ' collinear the function returns False.
        For i As Integer = 1 To pts.Count - 2
            Dim q1 As Point3D = pts(i)
            Dim q2 As Point3D = pts(i + 1)
            Dim e1 As Vector3D = New Vector3D(q1.X - P0.X, q1.Y - P0.Y, q1.Z - P0.Z)
            Dim e2 As Vector3D = New Vector3D(q2.X - P0.X, q2.Y - P0.Y, q2.Z - P0.Z)
            Dim cr As Vector3D = Vector3D.Cross(e1, e2)
            If cr.Length() > EPSD Then
                N = cr.Normalize()
                O = P0
                Return True
            End If
        Next
        Return False
    End Function

    ' --- Distanza Punto-->Piano con segno (algebrica) ---
    Private Function SignedDistPointPlane(P As Point3D, O As Point3D, Nunit As Vector3D) As Double
        ' This is a true distance only if Nunit has unit length. It is positive on the side the
        ' normal points to.
        Return (P.X - O.X) * Nunit.X + _
               (P.Y - O.Y) * Nunit.Y + _
               (P.Z - O.Z) * Nunit.Z
    End Function

    ' --- Helper: verifica se P3 giace su un edge della Faccia3D ---
    ' ------------------------------------------------------------------
    Private Function PointOnFaceEdge2D(P3 As Point3D, poly3D As Point3D(), O As Point3D, _
                                       U As Vector3D, V As Vector3D, ByRef idxEdge As Integer) As Boolean

        ' Reset so that a False return never reports a stale edge.
        idxEdge = -1 ' reset out

        If P3 Is Nothing OrElse poly3D Is Nothing OrElse poly3D.Length < 2 Then Return False

        ' Normalizza il poligono (rimuove chiusure/duplicati)
        Dim L As List(Of Point3D) = NormalizePoly(poly3D)
        ' The point and vertices are projected into the basis (U,V) with origin O and converted to
        ' Single to match PointF. The point's offset from the plane is discarded, so only its
        ' in-plane position is tested.
        If L.Count < 2 Then Return False

        ' Proietta il Punto su coordinate 2D del piano
        Dim ptR As New PointF(CSng((P3.X - O.X) * U.X + (P3.Y - O.Y) * U.Y + (P3.Z - O.Z) * U.Z),
                              CSng((P3.X - O.X) * V.X + (P3.Y - O.Y) * V.Y + (P3.Z - O.Z) * V.Z))

        ' Proietta i vertici del poligono
        Dim polyR(L.Count - 1) As PointF
        ' The vertices use the same origin and basis, so edge index i here is edge i of the
        ' normalized polygon.
        For i As Integer = 0 To L.Count - 1
            polyR(i) = New PointF(CSng((L(i).X - O.X) * U.X + (L(i).Y - O.Y) * U.Y + (L(i).Z - O.Z) * U.Z),
                                  CSng((L(i).X - O.X) * V.X + (L(i).Y - O.Y) * V.Y + (L(i).Z - O.Z) * V.Z))
        Next

        ' True se il punto giace lungo uno dei lati del loop
        Return PointOnPolygonEdge2D_Idx(ptR, polyR, idxEdge, TOL_2D)

    End Function

    ' --- Ritorna True se il punto 'pt' è su un edge del 'poly' alla tolleranza 'eps', e restituisce idxEdge ---
    ' ------------------------------------------------------------------
    Private Function PointOnPolygonEdge2D_Idx(pt As PointF, poly As PointF(), ByRef idxEdge As Integer, Optional eps As Single = 1.0E-05F) As Boolean
        ' Returns the first edge, in index order, that holds pt within eps. A vertex lies on two
        ' edges, so vertex 0 reports edge 0 and any vertex i > 0 reports edge i−1.
        idxEdge = -1
        If poly Is Nothing OrElse poly.Length < 2 Then Return False
        Dim n As Integer = poly.Length
        For i As Integer = 0 To n - 1
            Dim p As PointF = poly(i)
            Dim q As PointF = poly((i + 1) Mod n)
            If ModEstendiTaglia.PointOnSegment2D(pt, p, q, eps) Then
                idxEdge = i : Return True
            End If
        Next
        Return False
    End Function

    ' ------------------------------------------------------------------
    ' --- Funzione Principale per CREARE la Lista dei segmenti di intersezione ---
    ' ------------------------------------------------------------------
    Public Sub DeterminaIntersezioni(oggettiSel As List(Of IOggettoDraw))

        ' Pulizia memoria
        SegmentiIntersezione.Clear()

        ' Controllo minimo: servono almeno due oggetti per le intersezioni
        If oggettiSel Is Nothing OrElse oggettiSel.Count < 2 Then Exit Sub

        ' Cache locale delle facce per oggetto
        Dim cacheFacce As New Dictionary(Of IOggettoDraw, List(Of Faccia3D))()
        '
        For Each o As IOggettoDraw In oggettiSel
            ' Faces are generated once per object and copied into a new list, so the planarity
            ' filter below can remove entries without touching the list the object returned.
            If o Is Nothing Then Continue For
            Dim lf As List(Of Faccia3D) = o.GeneraFacce(-1)
            cacheFacce(o) = If(lf Is Nothing, New List(Of Faccia3D)(), lf.ToList())
        Next

        ' --- FILTRO SICUREZZA: scarta le facce NON planari presenti nella cache ---
        If ComandoDisegno.Descr = "Mostra Intersezioni" Then
            ' Runs only when the current command description matches the string compared above.
            ' Faces with fewer than three points, or failing FacciaIsPlanare at tolerance 0.0005,
            ' are removed and reported in the command history. An object left without faces loses
            ' its cache entry, so it gets no face-face or complementary-phase segments. The loop
            ' works on a snapshot of the keys and walks indices backwards because entries are
            ' removed as it goes.
            For Each k As IOggettoDraw In cacheFacce.Keys.ToList()
                Dim listaFaccex As List(Of Faccia3D) = Nothing
                If cacheFacce.TryGetValue(k, listaFaccex) AndAlso listaFaccex IsNot Nothing Then
                    For i As Integer = listaFaccex.Count - 1 To 0 Step -1
                        Dim f As Faccia3D = listaFaccex(i)
                        If f Is Nothing OrElse f.Punti3D Is Nothing OrElse f.Punti3D.Length < 3 Then
                            listaFaccex.RemoveAt(i)
                        Else
                            If Not ModEstendiTaglia.FacciaIsPlanare(f, 0.0005) Then
                                ScriviComandoStorico(Space(15) & $"[ATTENZIONE] Faccia NON planare: {f.OggettoOrigine.GetType().Name} #{f.IdOggetto} → Impossibile determinare Intersezioni con questa faccia" & vbCrLf, Nothing)
                                listaFaccex.RemoveAt(i)
                            End If
                        End If
                    Next
                    ' Oggetto senza piu' facce valide: togli la voce
                    If listaFaccex.Count = 0 Then cacheFacce.Remove(k)
                End If
            Next
        End If

        ' --- Set locale per evitare doppioni di segmenti ---
        Dim seen As New System.Collections.Generic.HashSet(Of String)(StringComparer.Ordinal)
        '
        ' --- ciclo globale sugli oggetti selezionati ---
        For i As Integer = 0 To oggettiSel.Count - 2
            ' seen, created just above, is shared by every insertion route in this call. Its keys
            ' are KeyUndirectedPts at DEC_KEY, so each undirected segment or point enters
            ' SegmentiIntersezione at most once. Each pair is visited once, with i < j.
            Dim objA As IOggettoDraw = oggettiSel(i)
            If objA Is Nothing Then Continue For

            Dim facceA As List(Of Faccia3D) = Nothing
            ' TryGetValue leaves facceA as Nothing for an object removed by the planarity filter
            ' or one that was Nothing.
            cacheFacce.TryGetValue(objA, facceA)

            For j As Integer = i + 1 To oggettiSel.Count - 1
                Dim objB As IOggettoDraw = oggettiSel(j)
                If objB Is Nothing Then Continue For

                Dim facceB As List(Of Faccia3D) = Nothing
                cacheFacce.TryGetValue(objB, facceB)

                ' --- Caso 2D vs 1D: delega la gestione della coplanarità ad un metodo dedicato 1D/2D ---
                If (IsObj2D(objA) AndAlso IsObj1D(objB)) OrElse (IsObj2D(objB) AndAlso IsObj1D(objA)) Then
                    ' 2D against 1D is tested first, so a surface or circle paired with a line,
                    ' polyline or arc never reaches face-face clipping. Only the 1D pieces lying
                    ' in the 2D face's plane are recorded.
                    Dim obj2D As IOggettoDraw = If(IsObj2D(objA), objA, objB)
                    Dim obj1D As IOggettoDraw = If(IsObj2D(objA), objB, objA)

                    Dim facceObj2D As List(Of Faccia3D) = Nothing
                    cacheFacce.TryGetValue(obj2D, facceObj2D)

                    ' The reference face is the first valid face whose Campitura is set and
                    ' differs from the compared string; failing that, the first valid face. Only
                    ' this one face of the 2D object is used.
                    If facceObj2D IsNot Nothing AndAlso facceObj2D.Count > 0 Then
                        ' 1) Scegli una faccia "non trasparente" dell'oggetto 2D come riferimento
                        Dim faceRef As Faccia3D = facceObj2D.FirstOrDefault(Function(ff)
                                                                                ' Deve esistere ed avere Punti validi
                                                                                If ff Is Nothing OrElse ff.Punti3D Is Nothing OrElse ff.Punti3D.Length < 3 Then
                                                                                    Return False
                                                                                End If
                                                                                ' Se la Faccia è Trasparente va scartata
                                                                                Return ff.Campitura IsNot Nothing AndAlso ff.Campitura <> "Trasparente"
                                                                            End Function)
                        ' Se non ce ne sono, prendi la prima faccia valida
                        If faceRef Is Nothing Then faceRef = facceObj2D.FirstOrDefault(Function(ff) ff IsNot Nothing AndAlso ff.Punti3D IsNot Nothing AndAlso ff.Punti3D.Length >= 3)

                        If faceRef IsNot Nothing Then
                            ' 2) Segmenti 1D: usa GetSegmentiOggetto1D(obj1D) e delega a Interseca2Dcon1D
                            Dim allSegs As List(Of (A As Point3D, B As Point3D)) = GetSegmentiOggetto1D(obj1D)
                            If allSegs IsNot Nothing AndAlso allSegs.Count > 0 Then
                                ' O2 and N2 start as Nothing, so Interseca2Dcon1D_Coplanare
                                ' computes the plane of faceRef itself.
                                Dim O2 As Point3D = Nothing
                                Dim N2 As Vector3D = Nothing
                                Interseca2Dcon1D_Coplanare(faceRef, obj1D, _
                                                           allSegs, O2, N2, seen)
                            End If
                        End If
                    End If

                ElseIf IsObj1D(objA) AndAlso IsObj1D(objB) Then
                    ' --- Caso 1D vs 1D: ogni incrocio è un punto (segmento degenere, A = B) ---
                    For Each sA In GetSegmentiOggetto1D(objA)
                        ' 1D against 1D: every segment pair is tested. A crossing becomes a
                        ' degenerate segment with A = B and FaceA/FaceB left Nothing. seen keys it
                        ' as P|P, so a crossing found again from neighbouring sample segments is
                        ' stored once.
                        For Each sB In GetSegmentiOggetto1D(objB)
                            Dim tA As Single, P As Point3D = Nothing
                            If ModEstendiTaglia.IntersectSegmentWithSegment3D(sA.A, sA.B, sB.A, sB.B, tA, P) AndAlso seen.Add(KeyUndirectedPts(P, P, DEC_KEY)) Then
                                SegmentiIntersezione.Add(New SegmentoIntersezione With {.A = P, .B = P, .ObjA = objA, .ObjB = objB, .IsDegenerato = True, .idxEdgeA = -1, .idxEdgeB = -1})
                            End If
                        Next
                    Next

                ElseIf facceA IsNot Nothing AndAlso facceA.Count > 0 AndAlso facceB IsNot Nothing AndAlso facceB.Count > 0 Then
                    ' --- Caso 2D vs 2D: intersezione faccia-faccia ---
                    For Each fA As Faccia3D In facceA
                        ' Face against face: each face of A meets each face of B. Coplanar
                        ' partners of fA are collected during the inner loop and handled after it.
                        If fA Is Nothing OrElse fA.Punti3D Is Nothing OrElse fA.Punti3D.Length < 3 Then Continue For
                        '
                        Dim coplanari_single_face As List(Of Faccia3D) = New List(Of Faccia3D)()
                        '
                        ' --- CORE FACCIA-FACCIA: ogni faccia dell'oggetto A vs. ogni faccia dell'oggetto B ---
                        Dim seenFfaces As New System.Collections.Generic.HashSet(Of String)(StringComparer.Ordinal)
                        For Each fB As Faccia3D In facceB
                            If fB Is Nothing OrElse fB.Punti3D Is Nothing OrElse fB.Punti3D.Length < 3 Then Continue For
                            '
                            Dim segI As New SegmentoIntersezione()
                            ' IntersecaFacciaFaccia recomputes both planes on every call.
                            If IntersecaFacciaFaccia(fA, fB, segI) Then
                                '
                                If segI.IsCoplanare Then
                                    ' Caso COPLANARITÀ: memorizza la faccia una sola volta
                                    Dim key As String = System.Runtime.CompilerServices.RuntimeHelpers.GetHashCode(fB).ToString()
                                    ' Each coplanar partner is stored once per fA, keyed by
                                    ' identity hash.
                                    If seenFfaces.Add(key) Then
                                        coplanari_single_face.Add(fB)
                                    End If
                                ElseIf segI.A IsNot Nothing AndAlso segI.B IsNot Nothing Then
                                    ' Caso STANDARD (non coplanari)
                                    If (Not segI.IsDegenerato OrElse segI.IsSuBordoA OrElse segI.IsSuBordoB) Then
                                        ' Degenerate results carry B = A, so this distance test
                                        ' drops them; only segments longer than EPSD go on.
                                        If Not (Distanza(segI.A, segI.B) <= EPSD) Then
                                            ' Punto medio fra A e B: deve stare dentro entrambe le facce
                                            Dim P0 As Point3D = 0.5F * (segI.A + segI.B)
                                            ' The midpoint must also lie inside both faces
                                            ' according to PuntoDentroFaccia, an extra test on the
                                            ' clipped chord.
                                            If ModEstendiTaglia.PuntoDentroFaccia(P0, fA) AndAlso ModEstendiTaglia.PuntoDentroFaccia(P0, fB) Then
                                                ' A is put before B by the ordinal order of their
                                                ' DEC_2D keys, so a stored segment has the same
                                                ' direction whichever face pair produced it.
                                                Dim kA As String = QP(segI.A, DEC_2D), kB As String = QP(segI.B, DEC_2D)
                                                If String.CompareOrdinal(kA, kB) > 0 Then
                                                    Dim tmp As Point3D = segI.A : segI.A = segI.B : segI.B = tmp
                                                End If
                                                ' Duplicates are rejected on the coarser,
                                                ' direction-free DEC_KEY key.
                                                Dim kk As String = KeyUndirectedPts(segI.A, segI.B, DEC_KEY)
                                                If seen.Add(kk) Then SegmentiIntersezione.Add(segI)
                                            End If
                                        End If
                                    End If
                                End If
                                '
                            End If
                            '
                        Next
                        '
                        ' Se una o più Facce Coplanari allora aggiungi eventuali sconfinamenti
                        If coplanari_single_face.Count > 0 Then
                            ' OA and NA start as Nothing and are passed ByRef. The first
                            ' AggiungiIntersezioniCoplanari call writes fA's plane into them, and
                            ' later calls for the same fA reuse it.
                            Dim OA As Point3D = Nothing
                            Dim NA As Vector3D = Nothing
                            '
                            For Each item As Faccia3D In coplanari_single_face
                                AggiungiIntersezioniCoplanari(fA, item, OA, NA, seen)
                            Next
                        End If
                        '
                    Next
                End If
                '
            Next
            '
        Next
        ' --- FASE COMPLEMENTARE: spigoli di una faccia che terminano dentro un altro oggetto ---
        ' ------------------------------------------------------
        For i As Integer = 0 To oggettiSel.Count - 2
            ' Complementary phase, run after all pairwise intersections so its duplicate scans see
            ' them. For each pair it adds the edges of A's faces that have an end inside B, then
            ' the edges of B's faces that have an end inside A.
            Dim objA As IOggettoDraw = oggettiSel(i)
            If objA Is Nothing Then Continue For
            '
            For j As Integer = i + 1 To oggettiSel.Count - 1
                Dim objB As IOggettoDraw = oggettiSel(j)
                If objB Is Nothing Then Continue For

                Dim facceA As List(Of Faccia3D) = Nothing
                Dim facceB As List(Of Faccia3D) = Nothing

                ' Objects without cached faces, such as plain 1D objects or faces removed by the
                ' filter, contribute no edges here.
                If cacheFacce.TryGetValue(objA, facceA) AndAlso facceA IsNot Nothing AndAlso facceA.Count > 0 Then
                    AddSpigoliInterniDiFacce(objA, objB, facceA, seen)
                End If

                If cacheFacce.TryGetValue(objB, facceB) AndAlso facceB IsNot Nothing AndAlso facceB.Count > 0 Then
                    AddSpigoliInterniDiFacce(objB, objA, facceB, seen)
                End If
            Next
        Next

        ' If nothing was found, the loop-connection phase and the debug print are skipped.
        If SegmentiIntersezione.Count = 0 Then Exit Sub

        ' === CONNESSIONI TRA I LOOP COINCIDENTI ===
        '
        ' Raggruppa tutte le intersezioni per coppia di oggetti
        Dim groups = SegmentiIntersezione _
                          .Where(Function(s) Not s.IsCoplanare AndAlso s.FaceA IsNot Nothing AndAlso s.FaceB IsNot Nothing AndAlso Not s.IsExtraEdge) _
                          .GroupBy(Function(s)
                                       ' chiave ORDINATA sugli OGGETTI
                                       Dim kObj1 As String = s.ObjA.GetType().Name & "#" & CStr(s.ObjA.ID)
                                       ' The object-pair key is built from type name and ID and
                                       ' ordered, so (A,B) and (B,A) share a group. Only face-face
                                       ' segments with both faces set, not coplanar and not extra,
                                       ' take part.
                                       Dim kObj2 As String = s.ObjB.GetType().Name & "#" & CStr(s.ObjB.ID)
                                       Return If(String.CompareOrdinal(kObj1, kObj2) <= 0, kObj1 & "|" & kObj2, kObj2 & "|" & kObj1)
                                   End Function) _
                          .ToList()

        If groups.Count = 0 Then Exit Sub

        ' Per ogni coppia di oggetti...
        For Each grpObj In groups

            ' ...raggruppa per coppia di FACCE
            Dim pairsByFaces = grpObj _
                .GroupBy(Function(s)
                             ' chiave ORDINATA sugli hash di identità delle FacceA e FacceB
                             Dim hf1 As Integer = System.Runtime.CompilerServices.RuntimeHelpers.GetHashCode(s.FaceA)
                             ' The face-pair key uses identity hashes, ordered so that the pair is
                             ' unordered.
                             Dim hf2 As Integer = System.Runtime.CompilerServices.RuntimeHelpers.GetHashCode(s.FaceB)
                             Return If(hf1 <= hf2, hf1.ToString() & "|" & hf2.ToString(), hf2.ToString() & "|" & hf1.ToString())
                         End Function _
                ).ToList()
            '
            ' Servono almeno due coppie di facce
            If pairsByFaces.Count < 2 Then
                ' A single face pair gives only one loop, so there is nothing to connect.
                Continue For
            End If

            ' Lista dei Loops di tutte le coppie di FacceAB dei due Oggetti
            Dim loops As New List(Of (Pts As List(Of Point3D), FA As Faccia3D, FB As Faccia3D))()
            '
            For Each pFaces In pairsByFaces

                Dim listaSegmenti = pFaces.ToList()
                Dim ptsA As New List(Of Point3D)()
                For Each sg In listaSegmenti
                    ptsA.Add(sg.A)
                    ptsA.Add(sg.B)
                Next

                ' All endpoints of the face pair's segments, passed through NormalizzaLoop and
                ' then Distinct (Point3D equality), form one point loop. The loop is tagged with
                ' the faces of its first segment.
                ptsA = ModEstendiTaglia.NormalizzaLoop(ptsA).Distinct().ToList()

                If ptsA.Count >= 2 Then
                    loops.Add((ptsA, listaSegmenti(0).FaceA, listaSegmenti(0).FaceB))
                End If
            Next
            '
            ' Servono almeno due loop
            If loops.Count < 2 Then
                Continue For
            End If
            '
            For k As Integer = 0 To loops.Count - 2
                ' Every pair of loops within the same object pair is connected, using the faces of
                ' the first loop of the pair.
                For kk As Integer = k + 1 To loops.Count - 1
                    AggiungiConnessioniTraLoop_FaceBorders(loops(k).Pts, loops(kk).Pts, loops(k).FA, loops(k).FB, seen)
                Next
            Next
        Next

        ' ------------------------------------------------------------------
        ' Sezione Stampa dei segmenti trovati
        If ModD3d25.DCglobale.ShowDebug AndAlso ComandoDisegno.Descr = "Mostra Intersezioni" Then
            ' Scrive nel comandoStorico
            ScriviComandoStorico(vbCrLf & "Segmenti Intersezione Faccia-Faccia" & vbCrLf, Nothing)
            ' Debug summary. BASE counts segments that are neither coplanar, extra nor built; the
            ' other counters overlap, so they need not add up to TOT.
            Dim totSeg As Integer = SegmentiIntersezione.Count
            Dim baseCount As Integer = SegmentiIntersezione.Where(Function(seg) (Not seg.IsCoplanare AndAlso Not seg.IsExtraEdge AndAlso Not seg.IsBuiltEdge)).Count()
            Dim copCount As Integer = SegmentiIntersezione.Where(Function(seg) seg.IsCoplanare).Count()
            Dim extraCount As Integer = SegmentiIntersezione.Where(Function(seg) (seg.IsExtraEdge)).Count()
            Dim builtCount As Integer = SegmentiIntersezione.Where(Function(seg) (seg.IsBuiltEdge)).Count()
            Dim faceACount As Integer = SegmentiIntersezione.Where(Function(seg) (seg.FaceA IsNot Nothing)).Count()
            Dim faceBCount As Integer = SegmentiIntersezione.Where(Function(seg) (seg.FaceB IsNot Nothing)).Count()
            Dim anyCount As Integer = SegmentiIntersezione.Where(Function(seg) (seg.FaceA IsNot Nothing OrElse seg.FaceB IsNot Nothing)).Count()
            '
            ScriviComandoStorico($"TOT={totSeg}  BASE={baseCount}  COP={copCount}  EXTRA={extraCount}  BUILT={builtCount}  FaceA={faceACount}  FaceB={faceBCount}  Any={anyCount}" & vbCrLf, Nothing)
            '
            For p2 As Integer = 0 To SegmentiIntersezione.Count - 1
                Dim sgP As SegmentoIntersezione = SegmentiIntersezione(p2)
                ScriviComandoStorico("Segmento N." & p2.ToString("00") & ")  A(" & _
                        QP(sgP.A, DEC_2D) & ")  B(" & _
                        QP(sgP.B, DEC_2D) & ") Is Coplanare =" & _
                        sgP.IsCoplanare & " Is ExtraEdge =" & _
                        sgP.IsExtraEdge & " Is BuiltEdge =" & _
                        sgP.IsBuiltEdge & " Is Degenerato =" & _
                        sgP.IsDegenerato & vbCrLf, Nothing)
            Next
        End If
    End Sub


    ' --- Aggiunge i segmenti degli spigoli di objA che terminano dentro objB ---
    Private Sub AddSpigoliInterniDiFacce(objA As IOggettoDraw, objB As IOggettoDraw, _
                                         facceA As List(Of Faccia3D), seen As HashSet(Of String))
        '
        If objA Is Nothing OrElse objB Is Nothing OrElse facceA Is Nothing OrElse facceA.Count = 0 OrElse seen Is Nothing Then Exit Sub
        '
        For Each fA As Faccia3D In facceA
            ' For each face of objA, each edge with at least one end inside objB
            ' (PuntoDentroOggetto) gives the part of that edge inside objB. It is stored as an
            ' extra edge of fA with idxEdgeA set and FaceB Nothing.
            If fA Is Nothing OrElse fA.Punti3D Is Nothing OrElse fA.Punti3D.Length < 3 Then Continue For

            ' Loop SENZA duplicati finali
            Dim ptsA As List(Of Point3D) = fA.Punti3D.ToList()
            ' Only a repeated closing vertex is removed here, not other duplicates; zero-length
            ' edges are skipped further on instead.
            If ptsA.Count >= 2 AndAlso ptsA(0) = ptsA.Last() Then ptsA.RemoveAt(ptsA.Count - 1)
            If ptsA.Count < 3 Then Continue For

            For idxEdge As Integer = 0 To ptsA.Count - 1
                Dim PA As Point3D = ptsA(idxEdge)
                Dim PB As Point3D = ptsA((idxEdge + 1) Mod ptsA.Count)

                If PA Is Nothing OrElse PB Is Nothing Then Continue For
                If Distanza(PA, PB) <= EPSD Then Continue For

                ' Classificazione degli estremi rispetto a objB
                Dim aIn As Boolean = ModEstendiTaglia.PuntoDentroOggetto(PA, objB)
                Dim bIn As Boolean = ModEstendiTaglia.PuntoDentroOggetto(PB, objB)

                If aIn OrElse bIn Then
                    Dim pStart As Point3D = PA
                    Dim pEnd As Point3D = PB

                    ' Both ends inside: the whole edge is taken, and bisection is skipped by
                    ' OrElse. One end inside: ClipSegmentInsideByBisection moves pStart to the
                    ' inside end and pEnd to the boundary crossing. A result within EPSD is
                    ' dropped.
                    If (aIn AndAlso bIn) OrElse
                       (ClipSegmentInsideByBisection(objB, pStart, pEnd) AndAlso Not (Distanza(pStart, pEnd) <= EPSD)) Then

                        ' Crea il segmento interno
                        Dim seg As New SegmentoIntersezione With {
                        .A = pStart, .B = pEnd,
                        .ObjA = objA, .ObjB = objB,
                        .FaceA = fA, .FaceB = Nothing,
                        .IsExtraEdge = True, .IsCoplanare = False,
                        .IsDegenerato = False, .IsBuiltEdge = False,
                        .IsSuBordoA = True, .IsSuBordoB = False,
                        .idxEdgeA = idxEdge, .idxEdgeB = -1
                        }
                        If seg.A Is Nothing OrElse seg.B Is Nothing OrElse Distanza(seg.A, seg.B) <= EPSD Then Continue For

                        ' Metti chiave ordinata
                        Dim kPA As String = QP(seg.A, DEC_2D), kPB As String = QP(seg.B, DEC_2D)
                        If String.CompareOrdinal(kPA, kPB) > 0 Then
                            Dim tmp As Point3D = seg.A : seg.A = seg.B : seg.B = tmp
                        End If
                        '
                        ' Controllo rapido contro SegmentiIntersezione esistente
                        Dim dupGlobal As Boolean = False
                        ' Linear scan over every stored segment at DEC_2D, in both orientations,
                        ' so each insertion costs time proportional to the list size.
                        For Each segG As SegmentoIntersezione In SegmentiIntersezione
                            Dim ga As String = QP(segG.A, DEC_2D)
                            Dim gb As String = QP(segG.B, DEC_2D)
                            If (ga = kPA AndAlso gb = kPB) OrElse (ga = kPB AndAlso gb = kPA) Then
                                dupGlobal = True : Exit For
                            End If
                        Next
                        If Not dupGlobal Then
                            ' After the exact DEC_2D scan, the coarser DEC_KEY set can still
                            ' reject a near-duplicate.
                            Dim k As String = KeyUndirectedPts(seg.A, seg.B, DEC_KEY)
                            If seen.Add(k) Then SegmentiIntersezione.Add(seg)
                        End If
                        '
                    End If
                End If
            Next
        Next
    End Sub

    ' --- Restringe il segmento [a,b] al sotto-segmento dentro objB tramite bisezione
    ' - Restituisce True se trova un segmento interno
    ' - a,b vengono aggiornati agli estremi dell'intervallo interno
    ' -----------------------------------------------------------------------------------------
    Private Function ClipSegmentInsideByBisection(objB As IOggettoDraw, ByRef a As Point3D, ByRef b As Point3D) As Boolean

        ' Either end may be the inside one. After the swap below, a is the inside end; since a and
        ' b are ByRef, the caller's points swap too.
        Dim aIn As Boolean = ModEstendiTaglia.PuntoDentroOggetto(a, objB)
        Dim bIn As Boolean = ModEstendiTaglia.PuntoDentroOggetto(b, objB)

        ' entrambi dentro -> accetto sempre
        If aIn = True AndAlso bIn = True Then
            Return True
        End If

        ' entrambi fuori -> scarto
        If aIn = False AndAlso bIn = False Then
            Return False
        End If

        ' normalizza a "a interno, b esterno"
        If aIn = False Then
            Dim tswap As Point3D = a : a = b : b = tswap
            aIn = True : bIn = False
        End If
        '
        ' Bisezione standard
        Dim lo As Double = 0.0, hi As Double = 1.0
        ' Invariant: Lerp(a,b,lo) is inside and Lerp(a,b,hi) is outside. The loop stops after at
        ' most 41 halvings, or once the bracket spans EPSD or less. A 10-unit edge needs hi−lo ≤
        ' 1e-6, which takes 20 halvings.
        For it As Integer = 0 To 40
            Dim t As Double = (lo + hi) * 0.5
            If ModEstendiTaglia.PuntoDentroOggetto(Lerp(a, b, t), objB) Then
                lo = t                  ' mid dentro
            Else
                hi = t                  ' mid fuori
            End If
            If (hi - lo) * Distanza(a, b) <= EPSD Then Exit For
        Next
        '
        ' Il nuovo estremo b è il limite dell'intervallo interno
        Dim pLimit As Point3D = Lerp(a, b, lo)
        ' b becomes the last point known to be inside, so the result reaches the boundary only up
        ' to the bracket width.
        b = pLimit
        Return True
    End Function

    ' --- Interpolazione lineare 3D ---
    ' ---------------------------------
    Private Function Lerp(p0 As Point3D, p1 As Point3D, t As Double) As Point3D
        ' t = 0 gives p0 and t = 1 gives p1; t is not clamped.
        Return New Point3D(p0.X + (p1.X - p0.X) * t, p0.Y + (p1.Y - p0.Y) * t, p0.Z + (p1.Z - p0.Z) * t)
    End Function

    ' ------------------------------------------------------------------
    ' --- Connessioni tra due loop lungo i bordi delle facce ---
    ' ------------------------------------------------------------------
    Private Sub AggiungiConnessioniTraLoop_FaceBorders( _
            lpA As List(Of Point3D), _
            lpB As List(Of Point3D), _
            fA As Faccia3D, _
            fB As Faccia3D, _
            seen As HashSet(Of String))

        ' Greedy matching. Each point of lpA, in order, takes the nearest unused point of lpB such
        ' that the joining segment lies on a border of fA or fB (SegmentoSuBordoSup). Matched lpB
        ' indices are never reused, so each lpB point gets at most one connection.
        lpA = ModEstendiTaglia.NormalizzaLoop(lpA)
        lpB = ModEstendiTaglia.NormalizzaLoop(lpB)
        ' Se i loop non sono validi esce
        If lpA Is Nothing OrElse lpB Is Nothing OrElse lpA.Count < 2 OrElse lpB.Count < 2 Then Exit Sub

        ' ===============================
        ' STEP 1: bordi delle Facce normalizzati
        ' ===============================
        Dim bordoFaceA As List(Of Point3D) = ModEstendiTaglia.NormalizzaLoop(fA.Punti3D.ToList())
        Dim bordoFaceB As List(Of Point3D) = ModEstendiTaglia.NormalizzaLoop(fB.Punti3D.ToList())

        ' Face outlines are normalized the same way as the loops; a face with fewer than three
        ' distinct points has no borders to test.
        If bordoFaceA.Count < 3 OrElse bordoFaceB.Count < 3 Then
            Exit Sub
        End If

        ' ======================================================
        ' STEP 2: MATCHING E COSTRUZIONE SEGMENTI NECESSARI
        ' ======================================================
        ' Indici dei punti del secondo Loop (lpB) già utilizzati
        Dim usedB As New HashSet(Of Integer)()

        ' Itera su ogni punto del primo loop (lpA) per trovare il corrispondente in lpB
        For idxA As Integer = 0 To lpA.Count - 1
            ' Points are handled in list order, so earlier lpA points get first choice of the lpB
            ' points.
            Dim ptA As Point3D = lpA(idxA)

            Dim bestJ As Integer = -1
            Dim bestD As Double = Double.MaxValue
            Dim onEdgeA As Boolean = False, onEdgeB As Boolean = False

            ' Cerca il punto più vicino in lpB il cui segmento giace su un bordo delle facce
            For j As Integer = 0 To lpB.Count - 1
                If usedB.Contains(j) Then Continue For

                Dim ptB As Point3D = lpB(j)

                Dim onA As Boolean = ModEstendiTaglia.SegmentoSuBordoSup(ptA, ptB, bordoFaceA)
                Dim onB As Boolean = ModEstendiTaglia.SegmentoSuBordoSup(ptA, ptB, bordoFaceB)

                ' Only border candidates count. The shortest connection among them wins, and the
                ' code records which face border it lay on.
                If onA OrElse onB Then
                    Dim d As Double = Distanza(ptA, ptB)
                    If d < bestD Then
                        bestD = d : bestJ = j
                        onEdgeA = onA : onEdgeB = onB
                    End If
                End If
            Next

            ' Se trova un corrispondente adeguato, crea il nuovo segmento e lo salva
            If bestJ >= 0 Then
                ' The lpB point stays reserved even when the connection is then dropped for being
                ' shorter than TOL_LEN.
                usedB.Add(bestJ)
                Dim ptB As Point3D = lpB(bestJ)

                If Not (Distanza(ptA, ptB) < TOL_LEN) Then
                    Dim s As New SegmentoIntersezione With {
                        .A = ptA, .B = ptB,
                        .ObjA = fA.OggettoOrigine, .ObjB = fB.OggettoOrigine,
                        .FaceA = fA, .FaceB = fB,
                        .IsCoplanare = False, .IsDegenerato = False,
                        .IsSuBordoA = onEdgeA, .IsSuBordoB = onEdgeB,
                        .idxEdgeA = -1, .idxEdgeB = -1
                    }

                    ' ===========================
                    ' PASSAGGIO: inserimento sicuro
                    ' ===========================
                    If s.A Is Nothing OrElse s.B Is Nothing OrElse Distanza(s.A, s.B) <= EPSD Then
                        ' Continue For here moves to the next idxA, because the inner j loop has
                        ' already finished.
                        Continue For
                    End If

                    ' Chiave ordinata
                    Dim kA As String = QP(s.A, DEC_2D), kB As String = QP(s.B, DEC_2D)
                    ' Oriented by DEC_2D keys before the global scan, as in the other insertion
                    ' routes.
                    If String.CompareOrdinal(kA, kB) > 0 Then
                        Dim tmp As Point3D = s.A : s.A = s.B : s.B = tmp
                    End If
                    ' 1° Controllo: segmento uguale o rovesciato nella lista globale
                    Dim dupGlobal As Boolean = False
                    ' Linear scan for the same segment in either direction among the stored ones.
                    For Each segG As SegmentoIntersezione In SegmentiIntersezione
                        Dim ga As String = QP(segG.A, DEC_2D)
                        Dim gb As String = QP(segG.B, DEC_2D)
                        If (ga = kA AndAlso gb = kB) OrElse (ga = kB AndAlso gb = kA) Then
                            dupGlobal = True : Exit For
                        End If
                    Next
                    '
                    If Not dupGlobal Then
                        ' 2° Controllo: chiave non orientata nel set <seen>
                        Dim keyUnd As String = KeyUndirectedPts(s.A, s.B, DEC_KEY)
                        ' The final gate is the shared DEC_KEY set, so a connection matching an
                        ' existing segment to 4 decimals is not added.
                        If seen.Add(keyUnd) Then
                            SegmentiIntersezione.Add(s)
                        End If
                    End If
                    '
                End If
            End If
        Next
    End Sub

    ''' <summary>
    ''' Either endpoint order gives the same key. For example, (1,2,3) and (0,0,0) at 4 decimals
    ''' both key as "0.0000;0.0000;0.0000|1.0000;2.0000;3.0000". A missing point gives one fixed
    ''' key, so all such segments would collapse to a single entry.
    ''' </summary>
    Private Function KeyUndirectedPts(a As Point3D, b As Point3D, dec As Integer) As String
        If a Is Nothing OrElse b Is Nothing Then Return "NULL"
        Dim ka As String = QP(a, dec)
        Dim kb As String = QP(b, dec)
        If String.CompareOrdinal(ka, kb) <= 0 Then
            Return ka & "|" & kb
        Else
            Return kb & "|" & ka
        End If
    End Function

    ' stampa punto con 'dec' decimali fissi (così le chiavi sono stabili)
    Public Function QP(p As Point3D, dec As Integer) As String
        ' Rounds each coordinate to dec decimals (Math.Round, midpoints to even) and prints
        ' exactly dec decimals in invariant culture, so keys do not depend on locale. (1.23456, 2,
        ' 3.5) at dec = 4 prints "1.2346;2.0000;3.5000". p is used without a null check.
        Dim factor As Double = Math.Pow(10, dec)
        Dim x As Double = Math.Round(p.X * factor) / factor
        Dim y As Double = Math.Round(p.Y * factor) / factor
        Dim z As Double = Math.Round(p.Z * factor) / factor
        Return x.ToString("0." & New String("0"c, dec), CultureInfo.InvariantCulture) & ";" & _
               y.ToString("0." & New String("0"c, dec), CultureInfo.InvariantCulture) & ";" & _
               z.ToString("0." & New String("0"c, dec), CultureInfo.InvariantCulture)
    End Function
    '
    ' ==================================================================
    ' --- Aggiunge SOLO i segmenti coplanari tra due facce (piano di A come riferimento) ---
    ' ------------------------------------------------------------------
    Private Sub AggiungiIntersezioniCoplanari(fA As Faccia3D, fB As Faccia3D, _
                                              ByRef OA As Point3D, ByRef NA As Vector3D, _
                                              seen As HashSet(Of String))
        ' Both polygons are projected into fA's plane and snapped to a 1e-6 grid. Each edge of
        ' each polygon is split at every contact with the other polygon, and pieces whose midpoint
        ' lies in or on the other polygon become coplanar segments. fB's distance from fA's plane
        ' is dropped by the projection; the caller passes only faces already found coplanar.
        If fA Is Nothing OrElse fB Is Nothing Then Exit Sub
        If fA.Punti3D Is Nothing OrElse fA.Punti3D.Length < 3 Then Exit Sub
        If fB.Punti3D Is Nothing OrElse fB.Punti3D.Length < 3 Then Exit Sub
        If seen Is Nothing Then Exit Sub

        ' Normalizza poligoni (senza doppioni)
        Dim polyA As List(Of Point3D) = NormalizePoly(fA.Punti3D)
        Dim polyB As List(Of Point3D) = NormalizePoly(fB.Punti3D)
        If polyA Is Nothing OrElse polyA.Count < 3 Then Exit Sub
        If polyB Is Nothing OrElse polyB.Count < 3 Then Exit Sub

        ' Calcola il piano di A se OA/NA non sono forniti o non validi
        If OA Is Nothing OrElse NA Is Nothing OrElse NA.Length() < EPSD Then
            Dim Otmp As Point3D = Nothing
            Dim Ntmp As Vector3D = Nothing
            ' The computed plane is written back through ByRef, so the caller can pass it on the
            ' next call for the same fA.
            If Not GetPlaneOfFace(fA, Otmp, Ntmp) Then Exit Sub
            OA = Otmp
            NA = Ntmp
        End If
        Dim nAn As Vector3D = NA.Normalize()

        ' --- costruisci base 2D del piano A (U,V) ---
        Dim U As Vector3D = Nothing, V As Vector3D = Nothing
        If Not BuildPlaneBasis(nAn, U, V) Then Exit Sub

        ' O is copied from OA because the lambdas below cannot use a ByRef parameter directly.
        Dim O As Point3D = OA

        ' --- proiezione 2D sul piano della faccia A ---
        Dim toP2A As Func(Of Point3D, PointF) = Function(p3 As Point3D)
                                                    Dim dx As Double = p3.X - O.X
                                                    Dim dy As Double = p3.Y - O.Y
                                                    Dim dz As Double = p3.Z - O.Z
                                                    Dim rx As Single = CSng(dx * U.X + dy * U.Y + dz * U.Z)
                                                    Dim ry As Single = CSng(dx * V.X + dy * V.Y + dz * V.Z)
                                                    Return New PointF(rx, ry)
                                                End Function

        ' fromP2A inverts toP2A for points in the plane: O + x·U + y·V.
        Dim fromP2A As Func(Of PointF, Point3D) = Function(q As PointF) New Point3D(
                                                      O.X + U.X * q.X + V.X * q.Y,
                                                      O.Y + U.Y * q.X + V.Y * q.Y,
                                                      O.Z + U.Z * q.X + V.Z * q.Y)

        ' --- Distanza 2D tra PointF ---
        Dim dist2D As Func(Of PointF, PointF, Double) = Function(pa As PointF, pb As PointF)
                                                            Dim dx As Double = CDbl(pa.X) - CDbl(pb.X)
                                                            Dim dy As Double = CDbl(pa.Y) - CDbl(pb.Y)
                                                            Return Math.Sqrt(dx * dx + dy * dy)
                                                        End Function

        ' --- punto a t lungo ab 2D ---
        Dim pPoint As Func(Of PointF, PointF, Double, PointF) = Function(pa As PointF, pb As PointF, t As Double) _
            New PointF(CSng(pa.X + (pb.X - pa.X) * t), CSng(pa.Y + (pb.Y - pa.Y) * t))

        ' --- Snap delle coordinate 2D ---
        Dim scale As Double = 10 ^ DEC_2D
        ' Rounds 2D coordinates to DEC_2D decimals, so vertices of both polygons that agree to
        ' 1e-6 get identical coordinates and matching parameters.
        Dim snapP2A As Func(Of PointF, PointF) = Function(pt As PointF)
                                                     Dim rx As Single = CSng(Math.Round(pt.X * scale) / scale)
                                                     Dim ry As Single = CSng(Math.Round(pt.Y * scale) / scale)
                                                     Return New PointF(rx, ry)
                                                 End Function

        ' --- punto su un lato del poligono 2D ---
        Dim pointOnPoly As Func(Of PointF, List(Of PointF), Boolean) = Function(pt As PointF, poly As List(Of PointF))
                                                                           If poly Is Nothing OrElse poly.Count < 2 Then Return False
                                                                           For i As Integer = 0 To poly.Count - 1
                                                                               Dim e1 As PointF = poly(i)
                                                                               Dim e2 As PointF = poly((i + 1) Mod poly.Count)
                                                                               If ModEstendiTaglia.PointOnSegment2D(pt, e1, e2, TOL_2D) Then Return True
                                                                           Next
                                                                           Return False
                                                                       End Function

        ' --- punto dentro il poligono 2D (even-odd rule), il bordo conta come "dentro" ---
        Dim pointInPoly As Func(Of PointF, List(Of PointF), Boolean) = Function(pt As PointF, poly As List(Of PointF))
                                                                           ' Boundary points count as inside; other points use
                                                                           ' even-odd ray casting towards +X. An edge is
                                                                           ' counted only when its ends lie on opposite sides
                                                                           ' of pt.Y, so horizontal edges are skipped and the
                                                                           ' division by pJ.Y − pI.Y never meets zero.
                                                                           If poly Is Nothing OrElse poly.Count < 3 Then
                                                                               Return False
                                                                           ElseIf pointOnPoly(pt, poly) Then
                                                                               Return True
                                                                           Else
                                                                               Dim inside As Boolean = False
                                                                               Dim jIdx As Integer = poly.Count - 1
                                                                               For i As Integer = 0 To poly.Count - 1
                                                                                   Dim pI As PointF = poly(i)
                                                                                   Dim pJ As PointF = poly(jIdx)
                                                                                   If (pI.Y > pt.Y) <> (pJ.Y > pt.Y) Then
                                                                                       Dim xCross As Single = CSng((pJ.X - pI.X) * (pt.Y - pI.Y) / (pJ.Y - pI.Y) + pI.X)
                                                                                       If pt.X < xCross Then inside = Not inside
                                                                                   End If
                                                                                   jIdx = i
                                                                               Next
                                                                               Return inside
                                                                           End If
                                                                       End Function

        ' --- intersezione parametrica tra segmenti 2D (t sul segmento a) ---
        Dim segmentIntersect2D As Func(Of PointF, PointF, PointF, PointF, (ok As Boolean, t As Double)) =
            Function(a0 As PointF, a1 As PointF, b0 As PointF, b1 As PointF)
                ' den is the 2D cross product r × s. |den| ≤ EPSD is treated as parallel or
                ' degenerate, a threshold that scales with both edge lengths. t and u are the
                ' crossing parameters on a and b, accepted up to TOL_T outside [0,1]. Example: a
                ' from (0,0) to (4,0) and b from (3,−1) to (3,1) give den = 8, t = 0.75, u = 0.5.
                Dim rx As Double = a1.X - a0.X
                Dim ry As Double = a1.Y - a0.Y
                Dim sx As Double = b1.X - b0.X
                Dim sy As Double = b1.Y - b0.Y
                Dim den As Double = rx * sy - ry * sx
                If Math.Abs(den) <= EPSD Then
                    ' paralleli o degeneri
                    Return (False, 0.0)
                End If
                Dim qpx As Double = b0.X - a0.X
                Dim qpy As Double = b0.Y - a0.Y
                Dim tParam As Double = (qpx * sy - qpy * sx) / den
                Dim uParam As Double = (qpx * ry - qpy * rx) / den
                ' con tolleranza per FP
                If tParam < -TOL_T OrElse tParam > 1.0 + TOL_T OrElse uParam < -TOL_T OrElse uParam > 1.0 + TOL_T Then
                    Return (False, 0.0)
                End If
                Return (True, tParam)
            End Function

        ' --- sovrapposizione collineare: intervallo [t0,t1] su a ---
        Dim overlapCollinear2D As Func(Of PointF, PointF, PointF, PointF, (ok As Boolean, t0 As Double, t1 As Double)) =
            Function(a0 As PointF, a1 As PointF, b0 As PointF, b1 As PointF)
                ' Collinear overlap. Both ends of b must lie within a cross product of 10·EPSD of
                ' a's line; their projections on a give parameters clamped to [0,1]. An overlap
                ' shorter than TOL_T is only a touch and is rejected. Example: a (0,0)-(4,0) and b
                ' (1,0)-(6,0) give 0.25 and 1.5, so the overlap is [0.25,1].
                Dim rx As Double = a1.X - a0.X
                Dim ry As Double = a1.Y - a0.Y
                Dim r2 As Double = rx * rx + ry * ry
                If r2 <= EPSD * EPSD Then
                    Return (False, 0.0, 0.0)
                End If
                Dim q0x As Double = b0.X - a0.X
                Dim q0y As Double = b0.Y - a0.Y
                Dim q1x As Double = b1.X - a0.X
                Dim q1y As Double = b1.Y - a0.Y
                Dim c0 As Double = rx * q0y - ry * q0x
                Dim c1 As Double = rx * q1y - ry * q1x
                ' non collineari
                If Math.Abs(c0) > EPSD * 10.0 OrElse Math.Abs(c1) > EPSD * 10.0 Then
                    Return (False, 0.0, 0.0)
                End If
                Dim tp0 As Double = (q0x * rx + q0y * ry) / r2
                Dim tp1 As Double = (q1x * rx + q1y * ry) / r2
                Dim sMin As Double = Math.Max(0.0, Math.Min(tp0, tp1))
                Dim sMax As Double = Math.Min(1.0, Math.Max(tp0, tp1))
                ' si toccano solo in un punto -> niente sovrapposizione
                If sMax < sMin + TOL_T Then
                    Return (False, 0.0, 0.0)
                End If
                Return (True, sMin, sMax)
            End Function

        ' --- divide ogni spigolo di polySrc nei punti di contatto con polyCut ---
        Dim splitEdges As Func(Of List(Of PointF), List(Of PointF), List(Of (p1 As PointF, p2 As PointF, idxEdge As Integer))) =
            Function(polySrc As List(Of PointF), polyCut As List(Of PointF))
                ' Each piece keeps the index of the source edge it came from, which later becomes
                ' idxEdgeA or idxEdgeB.
                Dim pieces As New List(Of (p1 As PointF, p2 As PointF, idxEdge As Integer))()
                If polySrc Is Nothing OrElse polyCut Is Nothing Then Return pieces
                If polySrc.Count < 2 OrElse polyCut.Count < 2 Then Return pieces

                For i As Integer = 0 To polySrc.Count - 1
                    Dim p1 As PointF = polySrc(i)
                    Dim p2 As PointF = polySrc((i + 1) Mod polySrc.Count)
                    If dist2D(p1, p2) <= TOL_2D Then Continue For

                    ' The edge ends are always included. A crossing adds one parameter, a
                    ' collinear overlap adds two.
                    Dim tList As New List(Of Double) From {0.0, 1.0}  ' estremi dello spigolo
                    For j As Integer = 0 To polyCut.Count - 1
                        Dim q1 As PointF = polyCut(j)
                        Dim q2 As PointF = polyCut((j + 1) Mod polyCut.Count)
                        If dist2D(q1, q2) <= TOL_2D Then Continue For

                        Dim hit As (ok As Boolean, t As Double) = segmentIntersect2D(p1, p2, q1, q2)
                        If hit.ok Then
                            tList.Add(hit.t)
                        Else
                            Dim ov As (ok As Boolean, t0 As Double, t1 As Double) = overlapCollinear2D(p1, p2, q1, q2)
                            If ov.ok Then
                                tList.Add(ov.t0)
                                tList.Add(ov.t1)
                            End If
                        End If
                    Next

                    ' Out-of-range values are dropped, then the rest are sorted and merged when
                    ' closer than TOL_T, so a contact at a vertex creates no zero-length piece.
                    tList = tList.Where(Function(tv) tv >= -TOL_T AndAlso tv <= 1.0 + TOL_T).ToList()
                    tList.Sort()

                    Dim tUnique As New List(Of Double)()
                    For Each tt As Double In tList
                        If tUnique.Count = 0 OrElse Math.Abs(tt - tUnique(tUnique.Count - 1)) > TOL_T Then
                            tUnique.Add(tt)
                        End If
                    Next

                    ' Example: source edge (0,0)-(4,0) against the square
                    ' (1,−1),(3,−1),(3,1),(1,1). The cuts at 0.25 and 0.75 give pieces [0,0.25],
                    ' [0.25,0.75] and [0.75,1]. Only the middle piece has its midpoint, (2,0),
                    ' inside the square.
                    For k As Integer = 0 To tUnique.Count - 2
                        Dim tA As Double = tUnique(k)
                        Dim tB As Double = tUnique(k + 1)
                        If tB - tA <= TOL_T Then Continue For
                        Dim ptA As PointF = snapP2A(pPoint(p1, p2, tA))
                        Dim ptB As PointF = snapP2A(pPoint(p1, p2, tB))
                        If dist2D(ptA, ptB) <= TOL_2D Then Continue For
                        pieces.Add((ptA, ptB, i))
                    Next
                Next
                Return pieces
            End Function

        ' --- proiezione dei due poligoni sul piano di A ---
        Dim polyA2D As New List(Of PointF)()
        ' Both polygons are projected and snapped with the same basis and origin, so their
        ' coordinates are directly comparable.
        For Each p As Point3D In polyA
            polyA2D.Add(snapP2A(toP2A(p)))
        Next
        Dim polyB2D As New List(Of PointF)()
        For Each p As Point3D In polyB
            polyB2D.Add(snapP2A(toP2A(p)))
        Next

        ' Splitting runs both ways so that overlapping outlines are covered from each face's side.
        Dim segsFromA As List(Of (p1 As PointF, p2 As PointF, idxEdge As Integer)) = splitEdges(polyA2D, polyB2D)
        Dim segsFromB As List(Of (p1 As PointF, p2 As PointF, idxEdge As Integer)) = splitEdges(polyB2D, polyA2D)

        ' --- pezzi degli spigoli di A che cadono dentro B ---
        For Each pc In segsFromA
            Dim mid As New PointF((pc.p1.X + pc.p2.X) * 0.5F, (pc.p1.Y + pc.p2.Y) * 0.5F)
            If Not pointInPoly(mid, polyB2D) Then Continue For
            Dim a3 As Point3D = fromP2A(pc.p1)
            Dim b3 As Point3D = fromP2A(pc.p2)
            If Distanza(a3, b3) <= EPSD Then Continue For

            Dim sg As New SegmentoIntersezione With {
                .A = a3, .B = b3,
                .ObjA = fA.OggettoOrigine, .ObjB = fB.OggettoOrigine,
                .FaceA = fA, .FaceB = fB,
                .IsCoplanare = True, .IsDegenerato = False,
                .IsSuBordoA = True,
                .IsSuBordoB = pointOnPoly(pc.p1, polyB2D) OrElse pointOnPoly(pc.p2, polyB2D),
                .idxEdgeA = pc.idxEdge, .idxEdgeB = -1,
                .IsExtraEdge = False, .IsBuiltEdge = False
            }
            If sg.A Is Nothing OrElse sg.B Is Nothing OrElse Distanza(sg.A, sg.B) <= EPSD Then Continue For

            Dim kA As String = QP(sg.A, DEC_2D), kB As String = QP(sg.B, DEC_2D)
            If String.CompareOrdinal(kA, kB) > 0 Then
                Dim tmp As Point3D = sg.A : sg.A = sg.B : sg.B = tmp
            End If
            ' Same linear DEC_2D duplicate scan as the other routes, followed by the shared seen
            ' set.
            Dim dupGlobal As Boolean = False
            For Each segG As SegmentoIntersezione In SegmentiIntersezione
                Dim ga As String = QP(segG.A, DEC_2D)
                Dim gb As String = QP(segG.B, DEC_2D)
                If (ga = kA AndAlso gb = kB) OrElse (ga = kB AndAlso gb = kA) Then
                    dupGlobal = True : Exit For
                End If
            Next
            If Not dupGlobal Then
                Dim key As String = KeyUndirectedPts(sg.A, sg.B, DEC_KEY)
                If seen.Add(key) Then SegmentiIntersezione.Add(sg)
            End If
        Next

        ' --- pezzi degli spigoli di B che cadono dentro A ---
        For Each pc In segsFromB
            ' Mirror pass for B's edges inside A. idxEdgeB holds the source edge, and FaceA/FaceB
            ' keep their roles.
            Dim mid As New PointF((pc.p1.X + pc.p2.X) * 0.5F, (pc.p1.Y + pc.p2.Y) * 0.5F)
            If Not pointInPoly(mid, polyA2D) Then Continue For
            Dim a3 As Point3D = fromP2A(pc.p1)
            Dim b3 As Point3D = fromP2A(pc.p2)
            If Distanza(a3, b3) <= EPSD Then Continue For

            Dim sg As New SegmentoIntersezione With {
                .A = a3, .B = b3,
                .ObjA = fA.OggettoOrigine, .ObjB = fB.OggettoOrigine,
                .FaceA = fA, .FaceB = fB,
                .IsCoplanare = True, .IsDegenerato = False,
                .IsSuBordoA = pointOnPoly(pc.p1, polyA2D) OrElse pointOnPoly(pc.p2, polyA2D),
                .IsSuBordoB = True,
                .idxEdgeA = -1, .idxEdgeB = pc.idxEdge,
                .IsExtraEdge = False, .IsBuiltEdge = False
            }
            If sg.A Is Nothing OrElse sg.B Is Nothing OrElse Distanza(sg.A, sg.B) <= EPSD Then Continue For

            Dim kA As String = QP(sg.A, DEC_2D), kB As String = QP(sg.B, DEC_2D)
            If String.CompareOrdinal(kA, kB) > 0 Then
                Dim tmp As Point3D = sg.A : sg.A = sg.B : sg.B = tmp
            End If
            ' Duplicate scan as in the pass above.
            Dim dupGlobal As Boolean = False
            For Each segG As SegmentoIntersezione In SegmentiIntersezione
                Dim ga As String = QP(segG.A, DEC_2D)
                Dim gb As String = QP(segG.B, DEC_2D)
                If (ga = kA AndAlso gb = kB) OrElse (ga = kB AndAlso gb = kA) Then
                    dupGlobal = True : Exit For
                End If
            Next
            If Not dupGlobal Then
                Dim key As String = KeyUndirectedPts(sg.A, sg.B, DEC_KEY)
                If seen.Add(key) Then SegmentiIntersezione.Add(sg)
            End If
        Next
    End Sub

    ' --- Builder: per 1D, costruisce una lista di segmenti (A,B) ---
    ' -----------------------------------------------------------
    Private Function GetSegmentiOggetto1D(obj As IOggettoDraw) As List(Of (A As Point3D, B As Point3D))

        ' Returns consecutive point pairs: one segment for a Linea, and open chains of samples for
        ' a Polilinea (CampionaPerDisegno) or an Arco (Perimetro3D(-1)). No closing segment from
        ' last to first is added. Any other type gives an empty list.
        Dim out As New List(Of (A As Point3D, B As Point3D))()
        If obj Is Nothing Then Return out
        '
        If TypeOf obj Is Linea Then
            Dim L As Linea = CType(obj, Linea)
            If L.Punto1 IsNot Nothing AndAlso L.Punto2 IsNot Nothing Then
                out.Add((L.Punto1, L.Punto2))
            End If
            Return out
        ElseIf TypeOf obj Is Polilinea Then
            Dim poly As List(Of Point3D) = CType(obj, Polilinea).CampionaPerDisegno()
            If poly Is Nothing OrElse poly.Count < 2 Then Return out
            For i As Integer = 0 To poly.Count - 2
                out.Add((poly(i), poly(i + 1)))
            Next
            Return out
        ElseIf TypeOf obj Is Arco Then
            Dim cam() As Point3D = CType(obj, Arco).Perimetro3D(-1)
            If cam Is Nothing OrElse cam.Length < 2 Then Return out
            For i As Integer = 0 To cam.Length - 2
                out.Add((cam(i), cam(i + 1)))
            Next
            Return out
        End If

        Return out
    End Function

    ' --- logica comune 1D-2D (solo per COPLANARITÀ): tratti dei segmenti 1D dentro la faccia 2D ---
    ' ------------------------------------------------------------------------------
    Private Sub Interseca2Dcon1D_Coplanare(f2D As Faccia3D, _
                                           obj1D As IOggettoDraw, _
                                           segs1D As List(Of (A As Point3D, B As Point3D)), _
                                           ByRef OA As Point3D, _
                                           ByRef NA As Vector3D, _
                                           seen As HashSet(Of String))

        ' Clips each 1D segment lying in f2D's plane to the face polygon. Cut parameters come from
        ' crossings with the polygon edges, and pieces whose midpoint is in or on the polygon are
        ' stored as coplanar extra edges with FaceB Nothing. Unlike AggiungiIntersezioniCoplanari,
        ' collinear overlaps with polygon edges add no cuts, and only seen guards against
        ' duplicates.
        If f2D Is Nothing OrElse f2D.Punti3D Is Nothing OrElse f2D.Punti3D.Length < 3 Then Exit Sub
        If obj1D Is Nothing OrElse segs1D Is Nothing OrElse segs1D.Count = 0 OrElse seen Is Nothing Then Exit Sub

        ' --- Piano = piano della face 2D ---
        If OA Is Nothing OrElse NA Is Nothing OrElse NA.Length() < EPSD Then
            Dim O2 As Point3D = Nothing
            Dim N2 As Vector3D = Nothing
            If Not GetPlaneOfFace(f2D, O2, N2) Then Exit Sub
            OA = O2
            NA = N2
        End If

        Dim nAn As Vector3D = NA.Normalize()
        Dim U As Vector3D = Nothing, V As Vector3D = Nothing
        If Not BuildPlaneBasis(nAn, U, V) Then Exit Sub

        Dim polyA As List(Of Point3D) = NormalizePoly(f2D.Punti3D)
        If polyA Is Nothing OrElse polyA.Count < 3 Then Exit Sub

        Dim scale As Double = 10 ^ DEC_2D
        Dim snapP2A As Func(Of PointF, PointF) = Function(pt As PointF)
                                                     Dim rx As Single = CSng(Math.Round(pt.X * scale) / scale)
                                                     Dim ry As Single = CSng(Math.Round(pt.Y * scale) / scale)
                                                     Return New PointF(rx, ry)
                                                 End Function

        ' O is copied from OA because the lambdas below cannot use a ByRef parameter directly.
        Dim O As Point3D = OA

        ' --- conversioni sullo stesso piano della face2D ---
        Dim toP2A As Func(Of Point3D, PointF) = Function(p3 As Point3D)
                                                    Dim dx As Double = p3.X - O.X
                                                    Dim dy As Double = p3.Y - O.Y
                                                    Dim dz As Double = p3.Z - O.Z
                                                    Dim rx As Single = CSng(dx * U.X + dy * U.Y + dz * U.Z)
                                                    Dim ry As Single = CSng(dx * V.X + dy * V.Y + dz * V.Z)
                                                    Return New PointF(rx, ry)
                                                End Function

        Dim fromP2A As Func(Of PointF, Point3D) = Function(q As PointF) New Point3D(
                                                      O.X + U.X * q.X + V.X * q.Y,
                                                      O.Y + U.Y * q.X + V.Y * q.Y,
                                                      O.Z + U.Z * q.X + V.Z * q.Y)

        Dim dist2D As Func(Of PointF, PointF, Double) = Function(pa As PointF, pb As PointF)
                                                            Dim dx As Double = CDbl(pa.X) - CDbl(pb.X)
                                                            Dim dy As Double = CDbl(pa.Y) - CDbl(pb.Y)
                                                            Return Math.Sqrt(dx * dx + dy * dy)
                                                        End Function

        Dim pPoint As Func(Of PointF, PointF, Double, PointF) = Function(pa As PointF, pb As PointF, t As Double) _
            New PointF(CSng(pa.X + (pb.X - pa.X) * t), CSng(pa.Y + (pb.Y - pa.Y) * t))

        ' --- punto su un lato del poligono 2D ---
        Dim pointOnPoly As Func(Of PointF, List(Of PointF), Boolean) = Function(pt As PointF, poly As List(Of PointF))
                                                                           ' No null or size check here; polyA2D always holds
                                                                           ' at least three points when this runs.
                                                                           For i As Integer = 0 To poly.Count - 1
                                                                               If ModEstendiTaglia.PointOnSegment2D(pt, poly(i), poly((i + 1) Mod poly.Count), TOL_2D) Then Return True
                                                                           Next
                                                                           Return False
                                                                       End Function

        ' --- ray-casting con punto su edge considerato "dentro" ---
        Dim pointInPoly As Func(Of PointF, List(Of PointF), Boolean) = Function(pt As PointF, poly As List(Of PointF))
                                                                           If pointOnPoly(pt, poly) Then
                                                                               Return True
                                                                           Else
                                                                               Dim inside As Boolean = False
                                                                               Dim jIdx As Integer = poly.Count - 1
                                                                               For i As Integer = 0 To poly.Count - 1
                                                                                   Dim pI As PointF = poly(i)
                                                                                   Dim pJ As PointF = poly(jIdx)
                                                                                   If (pI.Y > pt.Y) <> (pJ.Y > pt.Y) Then
                                                                                       Dim xCross As Single = CSng((pJ.X - pI.X) * (pt.Y - pI.Y) / (pJ.Y - pI.Y) + pI.X)
                                                                                       If pt.X < xCross Then inside = Not inside
                                                                                   End If
                                                                                   jIdx = i
                                                                               Next
                                                                               Return inside
                                                                           End If
                                                                       End Function

        ' --- intersezione parametrica tra segmenti 2D (t sul segmento a) ---
        Dim segmentIntersect2D As Func(Of PointF, PointF, PointF, PointF, (ok As Boolean, t As Double)) =
            Function(a0 As PointF, a1 As PointF, b0 As PointF, b1 As PointF)
                Dim rx As Double = a1.X - a0.X
                Dim ry As Double = a1.Y - a0.Y
                Dim sx As Double = b1.X - b0.X
                Dim sy As Double = b1.Y - b0.Y
                Dim den As Double = rx * sy - ry * sx
                If Math.Abs(den) <= EPSD Then Return (False, 0.0)

                Dim qpx As Double = b0.X - a0.X
                Dim qpy As Double = b0.Y - a0.Y
                Dim tParam As Double = (qpx * sy - qpy * sx) / den
                Dim uParam As Double = (qpx * ry - qpy * rx) / den
                If tParam < -TOL_T OrElse tParam > 1.0 + TOL_T OrElse uParam < -TOL_T OrElse uParam > 1.0 + TOL_T Then Return (False, 0.0)
                Return (True, tParam)
            End Function

        ' --- poligono della face2D proiettato sul suo piano ---
        Dim polyA2D As New List(Of PointF)()
        For Each p As Point3D In polyA
            polyA2D.Add(snapP2A(toP2A(p)))
        Next

        For Each s1 In segs1D
            Dim pA3 As Point3D = s1.A
            Dim pB3 As Point3D = s1.B
            If pA3 Is Nothing OrElse pB3 Is Nothing Then Continue For

            ' il segmento 1D deve giacere sul piano della faccia
            Dim dA As Double = SignedDistPointPlane(pA3, OA, nAn)
            Dim dB As Double = SignedDistPointPlane(pB3, OA, nAn)
            ' Both ends must be within 5·EPSD of the plane. A segment crossing the plane is
            ' skipped, so only in-plane pieces are handled.
            If Math.Abs(dA) > EPSD * 5.0 OrElse Math.Abs(dB) > EPSD * 5.0 Then Continue For

            Dim a2 As PointF = snapP2A(toP2A(pA3))
            Dim b2 As PointF = snapP2A(toP2A(pB3))
            If dist2D(a2, b2) <= TOL_2D Then Continue For

            ' --- Raccoglie i parametri di taglio lungo il segmento 1D ---
            Dim tCuts As New List(Of Double) From {0.0, 1.0}
            ' Example: a line from (−1,1) to (3,1) across the square (0,0),(2,0),(2,2),(0,2)
            ' crosses x = 0 at t = 0.25 and x = 2 at t = 0.75. Of the pieces [0,0.25], [0.25,0.75]
            ' and [0.75,1], only the middle one has its midpoint, (1,1), inside.
            For e As Integer = 0 To polyA2D.Count - 1
                Dim q1 As PointF = polyA2D(e)
                Dim q2 As PointF = polyA2D((e + 1) Mod polyA2D.Count)
                Dim hit As (ok As Boolean, t As Double) = segmentIntersect2D(a2, b2, q1, q2)
                If hit.ok Then tCuts.Add(hit.t)
            Next

            ' As in splitEdges: keep values in range, sort, and merge those closer than TOL_T.
            tCuts = tCuts.Where(Function(tv) tv >= -TOL_T AndAlso tv <= 1.0 + TOL_T).ToList()
            tCuts.Sort()

            Dim tUnique As New List(Of Double)()
            For Each tt As Double In tCuts
                If tUnique.Count = 0 OrElse Math.Abs(tt - tUnique(tUnique.Count - 1)) > TOL_T Then
                    tUnique.Add(tt)
                End If
            Next

            ' --- Tratti interni alla faccia 2D ---
            For k As Integer = 0 To tUnique.Count - 2
                Dim tA As Double = tUnique(k)
                Dim tB As Double = tUnique(k + 1)
                If tB - tA <= TOL_T Then Continue For

                Dim ptA As PointF = snapP2A(pPoint(a2, b2, tA))
                Dim ptB As PointF = snapP2A(pPoint(a2, b2, tB))
                If dist2D(ptA, ptB) <= TOL_2D Then Continue For

                ' A midpoint on the outline counts as inside, so a stretch running along a polygon
                ' edge is kept.
                Dim mid As New PointF((ptA.X + ptB.X) * 0.5F, (ptA.Y + ptB.Y) * 0.5F)
                If Not pointInPoly(mid, polyA2D) Then Continue For

                Dim a3 As Point3D = fromP2A(ptA)
                Dim b3 As Point3D = fromP2A(ptB)
                If Distanza(a3, b3) <= EPSD Then Continue For

                ' Marked both IsExtraEdge and IsCoplanare, so the loop-connection grouping ignores
                ' it.
                Dim sg As New SegmentoIntersezione With {
                    .A = a3, .B = b3,
                    .ObjA = f2D.OggettoOrigine, .ObjB = obj1D,
                    .FaceA = f2D, .FaceB = Nothing,
                    .IsCoplanare = True, .IsDegenerato = False,
                    .IsSuBordoA = False, .IsSuBordoB = False,
                    .idxEdgeA = -1, .idxEdgeB = -1,
                    .IsExtraEdge = True, .IsBuiltEdge = False
                }
                If sg.A Is Nothing OrElse sg.B Is Nothing OrElse Distanza(sg.A, sg.B) <= EPSD Then Continue For

                Dim kA As String = QP(sg.A, DEC_2D), kB As String = QP(sg.B, DEC_2D)
                If String.CompareOrdinal(kA, kB) > 0 Then
                    Dim tmp As Point3D = sg.A : sg.A = sg.B : sg.B = tmp
                End If
                Dim key As String = KeyUndirectedPts(sg.A, sg.B, DEC_KEY)
                If seen.Add(key) Then SegmentiIntersezione.Add(sg)
            Next
        Next
    End Sub

    ' --- Crea un segmento Built Edge tra due punti ---
    Private Function CreaSegmentoBuiltEdge(p1 As Point3D, p2 As Point3D, cluster As IOggettoDraw, target As IOggettoDraw) As SegmentoIntersezione
        ' The endpoints are rebuilt as new Point3D values from their coordinates. Faces are
        ' Nothing, the segment is flagged as a Built Edge, and it is degenerate when the points
        ' are within EPSD.
        Return New SegmentoIntersezione With {
            .A = New Point3D(p1.X, p1.Y, p1.Z), .B = New Point3D(p2.X, p2.Y, p2.Z),
            .ObjA = cluster, .ObjB = target,
            .FaceA = Nothing, .FaceB = Nothing,
            .IsDegenerato = Distanza(p1, p2) <= EPSD,
            .IsCoplanare = False,
            .IsSuBordoA = False, .IsSuBordoB = False,
            .idxEdgeA = -1, .idxEdgeB = -1,
            .IsExtraEdge = False, .IsBuiltEdge = True
        }
    End Function

    ' --- Estrae il loop (più lungo) di intersezione tra cluster e un oggetto 2D target ---
    Private Function EstraiLoopIntersezioneClusterTarget2D(cluster As IOggettoDraw, tgt As IOggettoDraw) As List(Of Point3D)
        If cluster Is Nothing OrElse tgt Is Nothing Then Return Nothing
        If SegmentiIntersezione Is Nothing OrElse SegmentiIntersezione.Count = 0 Then Return Nothing

        ' Faces are regenerated from tgt here rather than taken from DeterminaIntersezioni's
        ' cache. A segment belongs to face f when its FaceA or FaceB is that same instance, or
        ' when SegmentoSuFaccia accepts it.
        Dim facce As List(Of Faccia3D) = tgt.GeneraFacce(-1)
        If facce Is Nothing OrElse facce.Count = 0 Then Return Nothing

        For Each f As Faccia3D In facce
            If f Is Nothing OrElse f.Punti3D Is Nothing OrElse f.Punti3D.Length < 3 Then Continue For

            ' segmenti della coppia cluster/target che appartengono a questa faccia
            Dim segs As List(Of SegmentoIntersezione) = SegmentiIntersezione.Where(Function(s)
                                                                                       ' Only non-degenerate segments between this cluster
                                                                                       ' and tgt, in either role, are kept.
                                                                                       If s.ObjA Is Nothing OrElse s.ObjB Is Nothing Then Return False
                                                                                       If s.A Is Nothing OrElse s.B Is Nothing Then Return False
                                                                                       If Not ((s.ObjA Is tgt AndAlso s.ObjB Is cluster) OrElse (s.ObjB Is tgt AndAlso s.ObjA Is cluster)) Then Return False
                                                                                       If s.IsDegenerato Then Return False
                                                                                       Return s.FaceA Is f OrElse s.FaceB Is f OrElse ModEstendiTaglia.SegmentoSuFaccia(s, f)
                                                                                   End Function).ToList()
            ' At least two segments are needed to form a loop.
            If segs.Count < 2 Then Continue For

            Dim pairs As New List(Of (A As Point3D, B As Point3D))()
            For Each sg As SegmentoIntersezione In segs
                If sg.A IsNot Nothing AndAlso sg.B IsNot Nothing AndAlso Not (Distanza(sg.A, sg.B) <= EPSD) Then
                    pairs.Add((sg.A, sg.B))
                End If
            Next
            If pairs.Count < 2 Then Continue For

            ' Segments are ordered by contiguity, ends within 0.0001 are merged, and
            ' ModEstendiTaglia rebuilds them into point loops.
            pairs = ModEstendiTaglia.OrdinaSegmentiPerContiguita(pairs)
            pairs = ModEstendiTaglia.SnapUnificaEstremiSegmenti(pairs, 0.0001F)
            Dim loops As List(Of List(Of Point3D)) = ModEstendiTaglia.RicostruisciLoopsDaSegmenti(pairs)
            If loops Is Nothing OrElse loops.Count = 0 Then Continue For

            ' rimuove la chiusura ripetuta e scarta i loop troppo corti
            loops = loops.Select(Function(lp As List(Of Point3D))
                                     Dim lst As List(Of Point3D) = lp.ToList()
                                     If lst.Count >= 2 AndAlso Distanza(lst(0), lst.Last()) < EPSD Then lst.RemoveAt(lst.Count - 1)
                                     Return lst
                                 End Function).Where(Function(lp As List(Of Point3D)) lp IsNot Nothing AndAlso lp.Count >= 3).ToList()
            If loops.Count = 0 Then Continue For

            ' Returns from the first face that yields a loop of at least three points, choosing
            ' its loop with the most points; later faces are not examined.
            Return loops.OrderByDescending(Function(lp As List(Of Point3D)) lp.Count).First()
        Next

        Return Nothing
    End Function

    ' --- Allinea L2 a L1 (rotazione e verso) minimizzando la somma delle distanze ---
    Private Sub AllineaLoopBuiltEdges(ByRef L1 As List(Of Point3D), ByRef L2 As List(Of Point3D))
        ' Only equal-length loops of three or more points are aligned; otherwise L2 is left
        ' unchanged. Every cyclic shift is tried, pairing L1(k) with L2(k+shift), and the cheapest
        ' shift rotates L2 so that L2(k) pairs with L1(k). Cost grows with the square of the point
        ' count.
        If L1 Is Nothing OrElse L2 Is Nothing OrElse L1.Count < 3 OrElse L2.Count < 3 OrElse L1.Count <> L2.Count Then Exit Sub

        Dim bestShift As Integer = 0
        Dim bestSum As Single = Single.PositiveInfinity
        For shift As Integer = 0 To L2.Count - 1
            Dim sum As Single = 0.0F
            For k As Integer = 0 To L1.Count - 1
                sum += CSng(Distanza(L1(k), L2((k + shift) Mod L2.Count)))
            Next
            If sum < bestSum Then
                bestSum = sum
                bestShift = shift
            End If
        Next
        If bestShift <> 0 Then
            Dim rotated As New List(Of Point3D)()
            For n As Integer = 0 To L2.Count - 1
                rotated.Add(L2((n + bestShift) Mod L2.Count))
            Next
            L2 = rotated
        End If

        ' verifica il verso di percorrenza
        Dim sumDir As Single = 0.0F
        Dim sumRev As Single = 0.0F
        ' Compares the current pairing with reading L2 backwards while keeping L2(0) in place; for
        ' n = 4, L1(1) pairs with L2(3). If that is cheaper, L2 is reversed in place and the shift
        ' search runs again.
        For p As Integer = 0 To L1.Count - 1
            sumDir += CSng(Distanza(L1(p), L2(p)))
            sumRev += CSng(Distanza(L1(p), L2((L2.Count - p) Mod L2.Count)))
        Next

        If sumRev < sumDir Then
            L2.Reverse()
            bestShift = 0
            bestSum = Single.PositiveInfinity
            For shift As Integer = 0 To L2.Count - 1
                Dim sum As Single = 0.0F
                For k As Integer = 0 To L1.Count - 1
                    sum += CSng(Distanza(L1(k), L2((k + shift) Mod L2.Count)))
                Next
                If sum < bestSum Then
                    bestSum = sum
                    bestShift = shift
                End If
            Next
            If bestShift <> 0 Then
                Dim rotated As New List(Of Point3D)()
                For n As Integer = 0 To L2.Count - 1
                    rotated.Add(L2((n + bestShift) Mod L2.Count))
                Next
                L2 = rotated
            End If
        End If
    End Sub

    ' --- Genera i Built Edges (in preview) tra i loop di intersezione del cluster con gli oggetti 2D ---
    Public Sub AggiungiBuiltEdgesObj3DObj2D(cluster As IOggettoDraw, oggettiSel As List(Of IOggettoDraw))
        ' Works on SegmentiIntersezione as DeterminaIntersezioni left it, and appends to
        ' SegmentiIntersezionePreview without clearing it first.
        If cluster Is Nothing OrElse oggettiSel Is Nothing OrElse oggettiSel.Count = 0 OrElse SegmentiIntersezionePreview Is Nothing Then Exit Sub

        ' Targets are the selected 2D objects other than the cluster. Each gives at most one loop,
        ' taken from its first face that has a loop.
        Dim targets As List(Of IOggettoDraw) = oggettiSel.Where(Function(o) o IsNot Nothing AndAlso Not ReferenceEquals(o, cluster) AndAlso IsObj2D(o) AndAlso Not IsObj1D(o)).ToList()
        If targets.Count < 1 Then Exit Sub

        Dim loops As New List(Of (Obj As IOggettoDraw, Pts As List(Of Point3D)))()
        For Each tg As IOggettoDraw In targets
            Dim lp As List(Of Point3D) = EstraiLoopIntersezioneClusterTarget2D(cluster, tg)
            If lp IsNot Nothing AndAlso lp.Count >= 3 Then
                loops.Add((tg, lp))
            End If
        Next
        If loops.Count = 0 Then Exit Sub

        ' --- inserimento in preview senza doppioni ---
        Dim addPreview As Action(Of SegmentoIntersezione) =
            Sub(seg As SegmentoIntersezione)
                ' seg is a by-value copy here, so the swap orders the copy that gets stored.
                ' Duplicates are checked only against the preview list at DEC_2D, not against seen
                ' or SegmentiIntersezione.
                If seg.A Is Nothing OrElse seg.B Is Nothing OrElse Distanza(seg.A, seg.B) <= EPSD Then Return
                Dim kA As String = QP(seg.A, DEC_2D)
                Dim kB As String = QP(seg.B, DEC_2D)
                If String.CompareOrdinal(kA, kB) > 0 Then
                    Dim tmp As Point3D = seg.A : seg.A = seg.B : seg.B = tmp
                    kA = QP(seg.A, DEC_2D)
                    kB = QP(seg.B, DEC_2D)
                End If
                Dim dup As Boolean = False
                For Each sp As SegmentoIntersezione In SegmentiIntersezionePreview
                    Dim ga As String = QP(sp.A, DEC_2D)
                    Dim gb As String = QP(sp.B, DEC_2D)
                    If (ga = kA AndAlso gb = kB) OrElse (ga = kB AndAlso gb = kA) Then
                        dup = True : Exit For
                    End If
                Next
                If Not dup Then SegmentiIntersezionePreview.Add(seg)
            End Sub

        ' --- un solo loop: crea un secondo loop leggermente spostato lungo la normale ---
        If loops.Count = 1 Then
            ' With a single loop there is nothing to connect. A copy shifted 0.001 along the loop
            ' normal (ModEstendiTaglia.Normale) is added as a second loop, and its edges,
            ' including the closing edge, are previewed as Built Edges.
            Dim src As List(Of Point3D) = loops(0).Pts.Select(Function(p) New Point3D(p.X, p.Y, p.Z)).ToList()
            If src Is Nothing OrElse src.Count < 3 Then Exit Sub
            Dim tgtObj As IOggettoDraw = loops(0).Obj
            If tgtObj Is Nothing Then Exit Sub

            Dim nrm As Vector3D = ModEstendiTaglia.Normale(src)
            If nrm Is Nothing OrElse nrm.Length() <= EPSD Then Exit Sub
            nrm = nrm.Normalize()

            ' The offset is computed in Single, so the shifted points carry Single-precision
            ' offsets.
            Dim offs As Single = 0.001F
            Dim ox As Single = CSng(nrm.X * offs)
            Dim oy As Single = CSng(nrm.Y * offs)
            Dim oz As Single = CSng(nrm.Z * offs)
            Dim shifted As List(Of Point3D) = src.Select(Function(p) New Point3D(p.X + ox, p.Y + oy, p.Z + oz)).ToList()
            If shifted Is Nothing OrElse shifted.Count <> src.Count Then Exit Sub

            ' The shifted loop joins loops, so the connection pass below links each original point
            ' to its shifted copy.
            loops.Add((tgtObj, shifted))

            For r As Integer = 0 To shifted.Count - 1
                Dim s1 As Point3D = shifted(r)
                Dim s2 As Point3D = shifted((r + 1) Mod shifted.Count)
                If s1 Is Nothing OrElse s2 Is Nothing OrElse Distanza(s1, s2) <= EPSD Then Continue For
                Dim seg As SegmentoIntersezione = CreaSegmentoBuiltEdge(s1, s2, cluster, tgtObj)
                seg.IsBuiltEdge = True
                addPreview(seg)
            Next
        End If

        ' --- connessioni tra coppie di loop ---
        For x As Integer = 0 To loops.Count - 2
            For z As Integer = x + 1 To loops.Count - 1
                ' The loops are copied into new lists, so aligning them leaves the stored loops
                ' unchanged.
                Dim la As List(Of Point3D) = loops(x).Pts.Select(Function(p) New Point3D(p.X, p.Y, p.Z)).ToList()
                Dim lb As List(Of Point3D) = loops(z).Pts.Select(Function(p) New Point3D(p.X, p.Y, p.Z)).ToList()
                ' Only loops with the same point count are connected, because connections pair
                ' points by index.
                If la Is Nothing OrElse lb Is Nothing OrElse la.Count < 3 OrElse lb.Count < 3 OrElse la.Count <> lb.Count Then Continue For

                AllineaLoopBuiltEdges(la, lb)

                For ci As Integer = 0 To la.Count - 1
                    Dim pa As Point3D = la(ci)
                    Dim pb As Point3D = lb(ci)
                    If pa Is Nothing OrElse pb Is Nothing OrElse Distanza(pa, pb) <= EPSD Then Continue For
                    ' Each pair of aligned points becomes one Built Edge, tagged with the first
                    ' loop's target object.
                    Dim seg As SegmentoIntersezione = CreaSegmentoBuiltEdge(pa, pb, cluster, loops(x).Obj)
                    seg.IsBuiltEdge = True
                    addPreview(seg)
                Next
            Next
        Next
    End Sub

End Module

' Builds and applies the extend preview. AggiornaPreviewEstendiFinestra turns the two picked
' points into a screen rectangle and, for each distinct on-screen, unselected object, calls a
' line, polyline or cylinder helper. Each helper picks the end or ends to extend and asks
' TrovaPuntoEstensione where that end meets a target. It then stores the object in ObjPreview with
' the triple start, end, target. ApplicaEstendiDaPreview later moves the matching endpoint of each
' stored object to its target, saves it through ModFileDB and clears the preview, so it only acts
' after a preview call has filled ObjPreview.
Imports System.Linq
Imports System.Drawing
Imports System.Drawing.Drawing2D
Imports System.Numerics


Partial Public Module ModEstendiTaglia

#If False Then ' copia ridotta: si compila quella completa in ModEstendiTaglia.11.vb
    Public Class ObjPreviewInfo
        Public Cluster As Object
        Public IsTaglio As Boolean
        Public Tratti1D As List(Of List(Of Point3D))     'interseco solo obj lineari!
    End Class
#End If

    ''' <summary>
    ''' This is shared state: ObjPreview holds the entries of the last preview call,
    ''' ObjPreviewAttivo says whether it holds any, and FacceTarget holds the faces objects are
    ''' extended or trimmed against; an empty FacceTarget makes both preview routines exit at once.
    ''' </summary>
    Public ObjPreview As New List(Of ObjPreviewInfo)      'x Estendi
    Public ObjPreviewAttivo As Boolean = False
    Public FacceTarget As New List(Of Faccia3D)
    Public SegTarget As New List(Of (Point3D, Point3D))
    Public CentroTaglio As PointF = Nothing


    Public Sub AggiornaPreviewEstendiFinestra(dc As DrawContext)
        ObjPreview.Clear()
        ObjPreviewAttivo = False
        If FacceTarget Is Nothing OrElse FacceTarget.Count = 0 Then Exit Sub
        If ComandoDisegno.Punto1 Is Nothing OrElse ComandoDisegno.Punto2 Is Nothing Then Exit Sub
        If ComandoDisegno.Punto1.Equals(ComandoDisegno.Punto2) Then Exit Sub

        ' --- Rettangolo target in screen ---
        Dim p1s As PointF = Proietta(Ruota3Dglobale(ComandoDisegno.Punto1, dc), dc)
        Dim p2s As PointF = Proietta(Ruota3Dglobale(ComandoDisegno.Punto2, dc), dc)
        Dim rett As RectangleF = RectangleF.FromLTRB(
        Math.Min(p1s.X, p2s.X), Math.Min(p1s.Y, p2s.Y),
        Math.Max(p1s.X, p2s.X), Math.Max(p1s.Y, p2s.Y))
        ' A local of the same name is passed to the helpers; the module-level CentroTaglio is not
        ' changed by this routine.
        Dim CentroTaglio As New PointF((rett.Left + rett.Right) * 0.5F, (rett.Top + rett.Bottom) * 0.5F)

        ' Dedup oggetti anchor già analizzati
        Dim done As New HashSet(Of IOggettoDraw)

        '=================================================================
        ' --- Rettangolo schermo (unica volta) ---
        Dim screenRect As New RectangleF(0, 0, dc.area.Width, dc.area.Height)
        screenRect.Inflate(2, 2)

        ' --- TRACE: quante facce entrano nel precheck BB/BBOX ---
        Dim qFacce = ModD3d25.FacceVisibili _
    .Where(Function(f) f IsNot Nothing AndAlso f.Punti2D IsNot Nothing AndAlso f.Punti2D.Length > 0) _
    .Where(Function(f) ModD3d25.BoundingBox(f.Punti2D).IntersectsWith(screenRect)) _
    .Select(Function(f) f.OggettoOrigine) _
    .Distinct() _
    .Where(Function(o) Not ModD3d25.OggettiSelezionati.Contains(o)) _
    .ToList()

        For Each fA In ModD3d25.FacceVisibili
            Dim OggettoCluster As IOggettoDraw = fA.OggettoOrigine
            If OggettoCluster Is Nothing Then Continue For
            ' Faces whose 2D bounding box lies outside the grown viewport are skipped before the
            ' object is marked done, so a later on-screen face of the same object can still get it
            ' processed.
            If Not ModD3d25.BoundingBox(fA.Punti2D).IntersectsWith(screenRect) Then Continue For
            If Not done.Add(OggettoCluster) Then Continue For
            If ModD3d25.OggettiSelezionati.Contains(OggettoCluster) Then Continue For

            ' Only Linea, Polilinea and Cilindro are extended; other object types are ignored
            ' here.
            Select Case True
                Case TypeOf OggettoCluster Is Linea
                    AggiornaPreviewEstendiLinea(DirectCast(OggettoCluster, Linea), rett, CentroTaglio, dc)
                Case TypeOf OggettoCluster Is Polilinea
                    AggiornaPreviewEstendiPolilinea(DirectCast(OggettoCluster, Polilinea), rett, CentroTaglio, dc)
                Case TypeOf OggettoCluster Is Cilindro
                    AggiornaPreviewEstendiCilindro(DirectCast(OggettoCluster, Cilindro), rett, CentroTaglio, dc)
            End Select
        Next
        ObjPreviewAttivo = (ObjPreview.Count > 0)
    End Sub


    Private Sub AggiornaPreviewEstendiLinea(ln As Linea, rett As RectangleF, CentroTaglio As PointF, dc As DrawContext)
        ' Hidden objects and objects with a parent are never extended.
        If ln Is Nothing OrElse ln.Hide OrElse ln.IdOggettoPadre <> -1 Then Exit Sub

        ' Proietto a schermo e verifico intersezione col rettangolo
        Dim p2d() As PointF = {ln.Punto1, ln.Punto2}.Select(Function(p) ModD3d25.Proietta(ModD3d25.Ruota3Dglobale(p, dc), dc)).ToArray()

        If Not PoligonoIntersecaRettangolo(p2d, rett, False) Then Exit Sub

        ' Seleziona le estremità da considerare
        Dim estr As New List(Of Integer)
        If rett.Contains(p2d(0)) Then estr.Add(0)
        If rett.Contains(p2d(1)) Then estr.Add(1)
        If estr.Count = 0 Then
            Dim d0 As Double = (p2d(0).X - CentroTaglio.X) ^ 2 + (p2d(0).Y - CentroTaglio.Y) ^ 2
            Dim d1 As Double = (p2d(1).X - CentroTaglio.X) ^ 2 + (p2d(1).Y - CentroTaglio.Y) ^ 2
            estr.Add(If(d0 <= d1, 0, 1))
        End If

        ' Per ogni estremità candidata -> cerco la più vicina in FacceTarget lungo la direzione estrem-opposta
        For Each idx In estr
            ' pStart is the opposite endpoint, so the direction from pStart to pEnd points outward
            ' past the chosen end; that is the direction searched for a target.
            Dim pStart As Point3D, pEnd As Point3D
            If idx = 0 Then
                pEnd = ln.Punto1 : pStart = ln.Punto2
            Else
                pEnd = ln.Punto2 : pStart = ln.Punto1
            End If

            Dim pTarget As Point3D = Nothing
            If TrovaPuntoEstensione(pStart, pEnd, ln, pTarget) Then
                'se troiva un oggetto target dentro ObjPreview.add()
                Dim pts As New List(Of Point3D) From {pStart, pEnd, pTarget}
                ObjPreview.Add(New ObjPreviewInfo With {
                .Cluster = ln,
                .IsTaglio = False,
                .Tratti1D = New List(Of List(Of Point3D)) From {pts}
            })
            End If
        Next
    End Sub

    Private Sub AggiornaPreviewEstendiPolilinea(pl As Polilinea, rett As RectangleF, CentroTaglio As PointF, dc As DrawContext)
        If pl Is Nothing OrElse pl.Hide OrElse pl.IdOggettoPadre <> -1 OrElse pl.Punti Is Nothing OrElse pl.Punti.Count < 2 Then Exit Sub

        Dim pts3 = pl.Punti : Dim n = pts3.Count : If n < 2 Then Exit Sub

        ' Proietto tutti i punti e verifico intersezione
        Dim poly2d(n - 1) As PointF
        For i = 0 To n - 1
            poly2d(i) = ModD3d25.Proietta(ModD3d25.Ruota3Dglobale(pts3(i), dc), dc)
        Next

        If Not PoligonoIntersecaRettangolo(poly2d, rett, False) Then Exit Sub

        ' Estremità testa/coda (in u,v)
        Dim indHead = 0, indTail = n - 1
        ' Only the screen positions of the first and last vertex decide which end is extended;
        ' interior vertices take part only in the rectangle test.
        Dim A0 = poly2d(indHead), AN = poly2d(indTail)

        ' Scegli l’estremità da considerare
        Dim estr As New List(Of Integer)
        If rett.Contains(A0) Then estr.Add(indHead)
        If rett.Contains(AN) Then estr.Add(indTail)
        If estr.Count = 0 Then
            Dim dHead As Double = (A0.X - CentroTaglio.X) ^ 2 + (A0.Y - CentroTaglio.Y) ^ 2
            Dim dTail As Double = (AN.X - CentroTaglio.X) ^ 2 + (AN.Y - CentroTaglio.Y) ^ 2
            estr.Add(If(dHead <= dTail, indHead, indTail))
        End If

        ' Per ogni estremità candidata -> cerco la più vicina in FacceTarget lungo la direzione estrem-opposta
        For Each idx In estr
            Dim pStart As Point3D, pEnd As Point3D
            If idx = indHead Then
                ' The direction of extension comes from the end segment: for n = 4 and the tail,
                ' pEnd is vertex 3 and pStart is vertex 2, so the search runs along the direction
                ' from vertex 2 to vertex 3.
                pEnd = pts3(indHead) : pStart = pts3(indHead + 1)
            Else
                pEnd = pts3(indTail) : pStart = pts3(indTail - 1)
            End If

            Dim pTarget As Point3D = Nothing
            If TrovaPuntoEstensione(pStart, pEnd, pl, pTarget) Then
                'se troiva un oggetto target dentro ObjPreview.add()
                Dim pts As New List(Of Point3D) From {pStart, pEnd, pTarget}
                ObjPreview.Add(New ObjPreviewInfo With {
                .Cluster = pl,
                .IsTaglio = False,
                .Tratti1D = New List(Of List(Of Point3D)) From {pts}
            })
            End If
        Next
    End Sub


    Private Sub AggiornaPreviewEstendiCilindro(cil As Cilindro, rett As RectangleF, CentroTaglio As PointF, dc As DrawContext)
        If cil Is Nothing OrElse cil.Hide OrElse cil.IdOggettoPadre <> -1 Then Exit Sub

        '--- Proietto le cap-centres e verifico intersezione ------------------------------
        Dim p2d() As PointF = {cil.Punto1, cil.Punto2}.Select(Function(p) Proietta(Ruota3Dglobale(p, dc), dc)).ToArray()

        If Not PoligonoIntersecaRettangolo(p2d, rett, False) Then Exit Sub

        ' Scegli l'estremità da considerare in base alla selezione rubber-band
        ' scegli le due estremità da considerare
        Dim estr As New List(Of Integer)
        If rett.Contains(p2d(0)) Then estr.Add(0)
        If rett.Contains(p2d(1)) Then estr.Add(1)
        If estr.Count = 0 Then
            Dim d0 As Double = (p2d(0).X - CentroTaglio.X) ^ 2 + (p2d(0).Y - CentroTaglio.Y) ^ 2
            Dim d1 As Double = (p2d(1).X - CentroTaglio.X) ^ 2 + (p2d(1).Y - CentroTaglio.Y) ^ 2
            estr.Add(If(d0 <= d1, 0, 1))
        End If

        For Each idx In estr
            Dim pFar As Point3D, pNear As Point3D
            Dim pTarget As Point3D = Nothing

            If idx = 0 Then
                pNear = cil.Punto1
                pFar = cil.Punto2
            Else
                pNear = cil.Punto2
                pFar = cil.Punto1
            End If

            ' Direzione lungo l’asse dal punto "Far" al punto "Near"
            Dim d As New Vector3D(pNear.X - pFar.X, pNear.Y - pFar.Y, pNear.Z - pFar.Z)
            Dim mag As Single = CSng(d.Magnitude)
            ' An axis shorter than 0.00001 has no usable direction, so that end is skipped.
            If mag < 0.00001F Then Continue For
            Dim dN As Vector3D = d / CDbl(mag)

            ' A start point one unit behind pNear along the axis gives TrovaPuntoEstensione a
            ' unit-length segment pointing outward. For Punto1 (0,0,0), Punto2 (0,0,10) and idx 0,
            ' dN is (0,0,-1) and the start is (0,0,1). The stored triple uses pFar instead of that
            ' start, so pts(1) is still pNear.
            If TrovaPuntoEstensione(New Point3D(pNear.X - dN.X, pNear.Y - dN.Y, pNear.Z - dN.Z), pNear, cil, pTarget) Then
                Dim pts As New List(Of Point3D) From {pFar, pNear, pTarget}
                ObjPreview.Add(New ObjPreviewInfo With {
                .Cluster = cil,
                .IsTaglio = False,
                .Tratti1D = New List(Of List(Of Point3D)) From {pts}
            })
            End If

        Next

    End Sub

    Public Sub ApplicaEstendiDaPreview()
        If Not ObjPreviewAttivo OrElse ObjPreview.Count = 0 Then Exit Sub
        For Each info In ObjPreview
            If info.Cluster Is Nothing OrElse info.Tratti1D Is Nothing OrElse info.Tratti1D.Count = 0 Then Continue For
            Dim pts = info.Tratti1D(0)
            If pts Is Nothing OrElse pts.Count < 2 Then Continue For

            ' Il punto target è l'ultimo nella coppia aggiunta in ObjPreview
            '(in alcuni casi l'utilizzatore potrebbe voler una modificha piccola della porzione rimanente taglio
            Dim pTarget As Point3D = pts.Last

            ' pts(1) marks which endpoint was chosen during the preview, and comparing distances
            ' to it selects that same endpoint again on the live object. At preview time its
            ' distance to the chosen endpoint is zero. In a tie, lines move Punto2 and cylinders
            ' move Punto1.
            Select Case True
                Case TypeOf info.Cluster Is Linea
                    Dim l = DirectCast(info.Cluster, Linea)
                    If Distanza(l.Punto1, pts(1)) < Distanza(l.Punto2, pts(1)) Then
                        l.Punto1 = pTarget
                    Else
                        l.Punto2 = pTarget
                    End If
                    ModFileDB.DB_ModificaLinea(l, Nothing)

                Case TypeOf info.Cluster Is Polilinea
                    Dim pl = DirectCast(info.Cluster, Polilinea)
                    If pl.Punti IsNot Nothing AndAlso pl.Punti.Count >= 2 Then
                        Dim dHead = Distanza(pl.Punti.First, pts(1))
                        Dim dTail = Distanza(pl.Punti.Last, pts(1))
                        ' Only the first or last vertex is replaced, so the vertex count stays the
                        ' same.
                        If dHead < dTail Then pl.Punti(0) = pTarget Else pl.Punti(pl.Punti.Count - 1) = pTarget
                        ModFileDB.DB_ModificaPolilinea(pl, Nothing)
                    End If

                Case TypeOf info.Cluster Is Cilindro
                    Dim ci = DirectCast(info.Cluster, Cilindro)
                    Dim d1 = Distanza(ci.Punto1, pts(1))
                    Dim d2 = Distanza(ci.Punto2, pts(1))
                    If d1 <= d2 Then ci.Punto1 = pTarget Else ci.Punto2 = pTarget
                    ModFileDB.DB_ModificaCilindro(ci, Nothing)

            End Select
        Next
        ' Clearing afterwards means a second call without a new preview does nothing.
        ObjPreview.Clear()
        ObjPreviewAttivo = False
    End Sub


End Module

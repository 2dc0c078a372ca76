''' <summary>
''' Aggancio ad oggetto (osnap): estremi, punti medi, centri e intersezioni degli oggetti visibili,
''' cercati attorno al cursore entro SnapRadiusPx pixel.
''' </summary>
Public Module ModOsnap

    Public Enum TipoOsnap
        Nessuno
        InizioFine
        Medio
        Centro
        Intersezione
    End Enum

    Public Class RisultatoOsnap
        Public Ok As Boolean
        Public Punto2D As PointF
        Public Punto3D As Point3D
        Public Tipo As TipoOsnap
    End Class

    ''' <summary>Raggio di ricerca dello snap, in pixel.</summary>
    Public SnapRadiusPx As Single = 10

    Public osnapEnabled As New HashSet(Of TipoOsnap)
    Public osnapAttivo As Boolean
    Public UltimoSnap As New RisultatoOsnap
    Public OggettiPerSnapCorrenti As New List(Of IOggettoDraw)

    Private oggettiPerSnapDirty As Boolean = True
    Private firmaFacceSnap As Integer

    Public Sub SetOsnapEnabled(endp As Boolean, mid As Boolean, center As Boolean, inters As Boolean)
        osnapEnabled.Clear()
        If endp Then osnapEnabled.Add(TipoOsnap.InizioFine)
        If mid Then osnapEnabled.Add(TipoOsnap.Medio)
        If center Then osnapEnabled.Add(TipoOsnap.Centro)
        If inters Then osnapEnabled.Add(TipoOsnap.Intersezione)
    End Sub

    ''' <summary>Segna da ricostruire la lista degli oggetti agganciabili se le facce visibili sono cambiate.</summary>
    Public Sub MarkOggettiPerSnapDirtyIfChanged(facce As List(Of Faccia3D))
        ' The signature starts from the face count and folds in each origin ID as firma*31+ID,
        ' computed in Long and reduced mod Integer.MaxValue so it stays in range. For two faces
        ' with IDs 5 and 7: 2 → 67 → 2084. Faces without an origin only count toward the total.
        ' Two different face lists with equal signatures do not trigger a rebuild.
        Dim firma As Integer = facce.Count
        For Each f In facce
            If f.OggettoOrigine IsNot Nothing Then firma = CInt((firma * 31L + f.OggettoOrigine.ID) Mod Integer.MaxValue)
        Next
        ' This only raises the flag. The list is rebuilt later, by EnsureOggettiPerSnap.
        If firma <> firmaFacceSnap Then
            firmaFacceSnap = firma
            oggettiPerSnapDirty = True
        End If
    End Sub

    Public Sub EnsureOggettiPerSnap()
        ' The flag starts True, so the first call always builds the list. It is cleared only after
        ' a rebuild.
        If oggettiPerSnapDirty Then
            AggiornaOggettiPerSnapDaFacce()
            oggettiPerSnapDirty = False
        End If
    End Sub

    ''' <summary>Il punto agganciabile più vicino al cursore (x, y), tra i tipi abilitati.</summary>
    Public Function TrovaPuntoOsnap(x As Single, y As Single) As RisultatoOsnap
        Dim best As New RisultatoOsnap With {.Ok = False, .Tipo = TipoOsnap.Nessuno}
        ' Starting bestD at the radius means only points within SnapRadiusPx can win. Because the
        ' test is <=, a later candidate at the same distance replaces an earlier one.
        Dim bestD As Single = SnapRadiusPx
        Dim mouse As New PointF(x, y)

        ' The closure updates best and bestD in place. It skips disabled types before doing any
        ' projection work.
        Dim prova = Sub(p3 As Point3D, tipo As TipoOsnap)
                        If p3 Is Nothing OrElse Not osnapEnabled.Contains(tipo) Then Return
                        Dim p2 = Proietta(Ruota3Dglobale(p3, DCglobale), DCglobale)
                        Dim d = Dist2D(mouse, p2)
                        If d <= bestD Then
                            bestD = d
                            best = New RisultatoOsnap With {.Ok = True, .Punto2D = p2, .Punto3D = p3, .Tipo = tipo}
                        End If
                    End Sub

        For Each f In FacceVisibili
            If f Is Nothing OrElse f.Punti3D Is Nothing OrElse f.Punti3D.Length = 0 Then Continue For
            ' I punti del contorno di cerchi e archi non sono estremi: l'arco dà i suoi qui sotto
            If TypeOf f.OggettoOrigine Is Cerchio OrElse TypeOf f.OggettoOrigine Is Arco Then Continue For
            Dim n = f.Punti3D.Length
            For i As Integer = 0 To n - 1
                prova(f.Punti3D(i), TipoOsnap.InizioFine)
                ' With two points, only i = 0 gives a midpoint, so the single segment is not
                ' counted twice. With more than two points, the closing edge from the last point
                ' back to the first also gets a midpoint.
                If n > 1 AndAlso (i < n - 1 OrElse n > 2) Then
                    prova(0.5 * (f.Punti3D(i) + f.Punti3D((i + 1) Mod n)), TipoOsnap.Medio)
                End If
            Next
        Next

        ' Arcs supply their own preferred point via SnapPreferitoNelSettore. They are read from
        ' OggettiPerSnapCorrenti, so EnsureOggettiPerSnap must already have refreshed that list.
        For Each a In OggettiPerSnapCorrenti.OfType(Of Arco)()
            Dim sa = a.SnapPreferitoNelSettore(x, y, osnapEnabled)
            If sa.Trovato Then prova(sa.P, sa.Tipo)
        Next

        If osnapEnabled.Contains(TipoOsnap.Centro) Then
            For Each o In OggettiPerSnapCorrenti
                ' This uses reflection: any object with a Point3D property named Centro offers its
                ' centre as a snap point.
                Dim pc = o.GetType().GetProperty("Centro")
                If pc IsNot Nothing AndAlso pc.PropertyType Is GetType(Point3D) Then prova(CType(pc.GetValue(o), Point3D), TipoOsnap.Centro)
            Next
        End If

        If osnapEnabled.Contains(TipoOsnap.Intersezione) Then
            For Each s In ModIntersect.SegmentiIntersezione
                prova(s.A, TipoOsnap.Intersezione)
                prova(s.B, TipoOsnap.Intersezione)
            Next

            ' Incroci nello spazio tra i lati di oggetti diversi che passano vicino al cursore
            Dim lati As New List(Of (A As Point3D, B As Point3D, O As IOggettoDraw))
            For Each f In FacceVisibili
                If f Is Nothing OrElse f.Punti3D Is Nothing OrElse f.Punti3D.Length < 2 Then Continue For
                Dim n = f.Punti3D.Length
                ' For open faces, the closing edge from the last point to the first is left out.
                For i As Integer = 0 To If(IsFacciaAperta(f), n - 2, n - 1)
                    Dim a = f.Punti3D(i), b = f.Punti3D((i + 1) Mod n)
                    ' Only edges passing within the snap radius on screen are collected. This
                    ' keeps the quadratic pair loop below small.
                    If DistanzaPuntoSegmento(mouse, DCglobale.WorldToScreen(a), DCglobale.WorldToScreen(b)) <= SnapRadiusPx Then lati.Add((a, b, f.OggettoOrigine))
                Next
            Next
            For i As Integer = 0 To lati.Count - 2
                For j As Integer = i + 1 To lati.Count - 1
                    Dim t As Single, p As Point3D = Nothing
                    ' Pairs of edges from the same origin object are skipped, so an object's own
                    ' vertices are not reported again as intersections.
                    If lati(i).O IsNot lati(j).O AndAlso IntersectSegmentWithSegment3D(lati(i).A, lati(i).B, lati(j).A, lati(j).B, t, p) Then prova(p, TipoOsnap.Intersezione)
                Next
            Next
        End If

        Return best
    End Function

    ''' <summary>Disegna il simbolo dello snap trovato: quadrato estremo, triangolo medio, cerchio centro, X intersezione.</summary>
    Public Sub DisegnaMarkerOsnap(p As PointF, tipo As TipoOsnap, dc As DrawContext)
        ' r is the marker's half-size in pixels.
        Dim r As Single = 6
        Using pen As New Pen(Color.Orange, 2)
            Select Case tipo
                Case TipoOsnap.InizioFine
                    dc.Output.DrawRectangle(pen, p.X - r, p.Y - r, 2 * r, 2 * r)
                Case TipoOsnap.Medio
                    dc.Output.DrawPolygon(pen, {New PointF(p.X, p.Y - r), New PointF(p.X + r, p.Y + r), New PointF(p.X - r, p.Y + r)})
                Case TipoOsnap.Centro
                    dc.Output.DrawEllipse(pen, p.X - r, p.Y - r, 2 * r, 2 * r)
                Case TipoOsnap.Intersezione
                    dc.Output.DrawLine(pen, p.X - r, p.Y - r, p.X + r, p.Y + r)
                    dc.Output.DrawLine(pen, p.X - r, p.Y + r, p.X + r, p.Y - r)
            End Select
        End Using
    End Sub

    Public Function Dist2D(a As PointF, b As PointF) As Single
        Return Dist2D(a.X, a.Y, b.X, b.Y)
    End Function

    Public Function Dist2D(x1 As Single, y1 As Single, x2 As Single, y2 As Single) As Single
        Return CSng(Math.Sqrt((x2 - x1) * (x2 - x1) + (y2 - y1) * (y2 - y1)))
    End Function

    ''' <summary>Distanza in pixel del punto p dal segmento a-b.</summary>
    Public Function DistanzaPuntoSegmento(p As PointF, a As PointF, b As PointF) As Single
        Dim dx = b.X - a.X, dy = b.Y - a.Y
        Dim l2 = dx * dx + dy * dy
        ' A zero-length segment reduces to the distance from its single point.
        If l2 = 0 Then Return Dist2D(p, a)
        ' The projection parameter is clamped to [0,1], so the nearest point always lies on the
        ' segment. For example, with a=(0,0), b=(10,0) and p=(15,3), t is 1.5 and clamps to 1. The
        ' distance is then measured to (10,0) and comes out as √34 ≈ 5.83.
        Dim t = Math.Max(0, Math.Min(1, ((p.X - a.X) * dx + (p.Y - a.Y) * dy) / l2))
        Return Dist2D(p.X, p.Y, CSng(a.X + t * dx), CSng(a.Y + t * dy))
    End Function

End Module

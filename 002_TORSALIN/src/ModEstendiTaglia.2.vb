' Builds the trim preview for the current window. The two picked points of ComandoDisegno become a
' screen rectangle, and each on-screen, unselected object touched by it goes to a routine for its
' kind, which fills ObjPreview. One-dimensional objects go through AggiornaPreviewTagliaObj1D,
' which collects their 3D points and hands them to the line or polyline/arc routine. Planar
' objects are cut face by face against the faces in FacceTarget, and anything else goes to the
' solid routine. ObjPreview is emptied first and ObjPreviewAttivo is set from its final count, so
' callers can read the flag after each call.
Imports System.Linq
Imports System.Drawing
Imports System.Drawing.Drawing2D
Imports System.Numerics

Partial Public Module ModEstendiTaglia

    Public Sub AggiornaPreviewTagliaFinestra(dc As DrawContext)
        ' Clearing before the guards means an early exit leaves an empty preview with the flag
        ' false, so a preview from an earlier window is not kept.
        ObjPreview.Clear() : ObjPreviewAttivo = False
        If FacceTarget Is Nothing OrElse FacceTarget.Count = 0 Then Exit Sub
        If ComandoDisegno.Punto1 Is Nothing OrElse ComandoDisegno.Punto2 Is Nothing Then Exit Sub
        If ComandoDisegno.Punto1 = ComandoDisegno.Punto2 Then Exit Sub

        ' --- Rettangolo target in screen ---
        Dim p1s As PointF = Proietta(Ruota3Dglobale(ComandoDisegno.Punto1, dc), dc)
        Dim p2s As PointF = Proietta(Ruota3Dglobale(ComandoDisegno.Punto2, dc), dc)
        ' When both points project to the same pixel, the second is nudged by 0.01 so the
        ' rectangle has a nonzero width and height instead of collapsing to a point.
        If p1s = p2s Then p2s.X += 0.01F : p2s.Y += 0.01F
        Dim rett As RectangleF = RectangleF.FromLTRB(Math.Min(p1s.X, p2s.X), Math.Min(p1s.Y, p2s.Y), Math.Max(p1s.X, p2s.X), Math.Max(p1s.Y, p2s.Y))
        ' This is stored in the module-level CentroTaglio, so the routines called below see the
        ' centre of this rectangle.
        CentroTaglio = New PointF((rett.Left + rett.Right) * 0.5F, (rett.Top + rett.Bottom) * 0.5F)  'il centro x estendere all'indietro

        Dim screenRect As New RectangleF(0, 0, dc.area.Width, dc.area.Height)
        ' Growing the screen rectangle by 2 pixels on each side keeps faces whose bounding box
        ' just touches the viewport edge.
        screenRect.Inflate(2, 2)
        ' Distinct reduces the many faces of one object to a single candidate, so each object is
        ' previewed at most once per call; objects in OggettiSelezionati are left out.
        Dim qFacce = ModD3d25.FacceVisibili _
        .Where(Function(f) f IsNot Nothing AndAlso f.Punti2D IsNot Nothing AndAlso f.Punti2D.Length > 0) _
        .Where(Function(f) ModD3d25.BoundingBox(f.Punti2D).IntersectsWith(screenRect)) _
        .Select(Function(f) f.OggettoOrigine) _
        .Distinct() _
        .Where(Function(o) Not ModD3d25.OggettiSelezionati.Contains(o)) _
        .ToList()
        For Each q As IOggettoDraw In qFacce
            If q IsNot Nothing AndAlso OggettoIntersecaRettangolo(q, rett, dc) Then
                ' Select Case True takes the first test that holds: IsObj1D is checked before
                ' IsObj2D, and everything else is treated as a solid.
                Select Case True
                    Case ModIntersect.IsObj1D(q)
                        AggiornaPreviewTagliaObj1D(q, rett, dc)
                    Case ModIntersect.IsObj2D(q)
                        Dim boxCluster As Box3D = q.GetBox3D()
                        If boxCluster.IsValid() Then
                            ' Targets are the owning objects of the faces in FacceTarget, with q
                            ' itself removed so a planar object is never cut by its own faces.
                            Dim oggTarget As List(Of IOggettoDraw) = FacceTarget _
                            .Where(Function(f) f IsNot Nothing AndAlso f.OggettoOrigine IsNot Nothing) _
                            .Select(Function(f) f.OggettoOrigine) _
                            .Distinct() _
                            .Where(Function(o) o IsNot q) _
                            .ToList()
                            If oggTarget.Count <> 0 Then
                                Dim facceTgt As New List(Of Faccia3D)
                                Dim mappaFacce As New Dictionary(Of IOggettoDraw, List(Of Faccia3D))
                                For Each t As IOggettoDraw In oggTarget
                                    Dim boxT As Box3D = t.GetBox3D()
                                    ' A 3D box overlap test with a 1e-6 tolerance filters targets
                                    ' before their faces are generated; only targets that pass
                                    ' contribute faces to facceTgt.
                                    If boxT.IsValid() AndAlso ClusterIntersecaTarget(boxCluster, boxT, 0.000001) Then
                                        Dim facceT As List(Of Faccia3D) = t.GeneraFacce(-1)
                                        If facceT IsNot Nothing AndAlso facceT.Count <> 0 Then
                                            facceTgt.AddRange(facceT)
                                            mappaFacce(t) = facceT
                                        End If
                                    End If
                                Next
                                ' If no target passed the box test, facceTgt is empty and the
                                ' faces of q are not even generated.
                                If facceTgt.Count <> 0 Then
                                    Dim facceCluster As List(Of Faccia3D) = q.GeneraFacce(-1)
                                    If facceCluster IsNot Nothing AndAlso facceCluster.Count <> 0 Then
                                        mappaFacce(q) = facceCluster
                                        For Each fc As Faccia3D In facceCluster
                                            Dim poly3D As List(Of Point3D) = fc.Punti3D.ToList()
                                            ' Each face of q is tested against the target faces,
                                            ' which are reduced to segments meeting this face's
                                            ' polygon; a face with no such segment produces no
                                            ' preview.
                                            Dim segTgt As List(Of SegmentoTargetRidotto) = CalcolaSegmentiIntersezioneTarget(poly3D, facceTgt)
                                            If segTgt IsNot Nothing AndAlso segTgt.Count <> 0 Then
                                                Dim tagli As List(Of CutInfo) = IntersectClusterWithTargets(poly3D, q, segTgt, dc)
                                                ' Sorting by idxSeg and then by tSeg puts the cuts
                                                ' in increasing idxSeg order and, within one idxSeg,
                                                ' in increasing tSeg order, which is the order
                                                ' AggiornaPreviewTagliaFacciaPlanare receives.
                                                tagli = tagli.OrderBy(Function(c) c.idxSeg).ThenBy(Function(c) c.tSeg).ToList()
                                                Dim tagliInterni As List(Of CutInfo) = IntersectTargetInternoCluster(poly3D, q, segTgt, dc)
                                                Dim estremiInterni As List(Of CutInfo) = EstremiTargetInterniCluster(poly3D, q, segTgt, dc)
                                                AggiornaPreviewTagliaFacciaPlanare(q, poly3D, tagli, tagliInterni, estremiInterni, CentroTaglio, dc)
                                            End If
                                        Next
                                    End If
                                End If
                            End If
                        End If
                    Case Else
                        AggiornaPreviewTagliaObj3D(q, dc)
                End Select
            End If
        Next
        ObjPreviewAttivo = (ObjPreview.Count > 0)
    End Sub


    Private Sub AggiornaPreviewTagliaObj1D(Cluster As IOggettoDraw, rett As RectangleF, dc As DrawContext)
        ' Only top-level objects, those with IdOggettoPadre = -1, are trimmed here; children are
        ' skipped.
        If Cluster Is Nothing OrElse Cluster.IdOggettoPadre <> -1 Then Exit Sub
        Dim pts As List(Of Point3D) = Nothing
        ' Linea gives its two endpoints, Polilinea its vertex list and Arco a sampled perimeter;
        ' any other type leaves pts as Nothing and the routine exits.
        Select Case True
            Case TypeOf Cluster Is Linea
                Dim l = DirectCast(Cluster, Linea) : pts = New List(Of Point3D) From {l.Punto1, l.Punto2}
            Case TypeOf Cluster Is Polilinea
                pts = DirectCast(Cluster, Polilinea).Punti
            Case TypeOf Cluster Is Arco
                pts = DirectCast(Cluster, Arco).Perimetro3D(-1).ToList
        End Select
        If pts Is Nothing OrElse pts.Count < 0 Then Exit Sub
        Dim p2d As New List(Of PointF)
        For Each pt In pts
            Dim p2 = ModD3d25.Proietta(ModD3d25.Ruota3Dglobale(pt, dc), dc)
            p2d.Add(p2)
        Next
        ' The same 3D point list that was just projected is passed on to the polyline/arc routine.
        If PoligonoIntersecaRettangolo(p2d.ToArray, rett, False) Then
            Select Case True
                Case TypeOf Cluster Is Linea
                    AggiornaPreviewTagliaLinea(DirectCast(Cluster, Linea), rett, dc)
                Case TypeOf Cluster Is Polilinea, TypeOf Cluster Is Arco
                    AggiornaPreviewTagliaObjLin(Cluster, pts, rett, dc)
            End Select
        End If
    End Sub


End Module

' Draws the on-screen overlays for intersection and cut previews. Intersection segments are
' grouped, optionally filled as a translucent hull and stroked, and in debug mode they are also
' labelled with indices and coordinates. Every 3D point passes through Ruota3Dglobale and then
' Proietta with the same DrawContext before it reaches dc.Output. DisegnaOverlayTaglia handles the
' cut preview held in ObjPreview: it hides the pieces of each 1D cluster by over-drawing them in
' the background colour, then the first entry's cluster chooses between the 2D fill and the 3D
' routine. The routines read shared module state and return early when that state is empty.
Imports System.Drawing
Imports System.Drawing.Drawing2D

Partial Public Module ModD3d25

    ''' <summary>
    ''' A non-empty preview list takes precedence, so the stored intersections are not drawn while a
    ''' preview exists. evidenziaLoop enables the hull fill. cluster only matters in cut mode, where
    ''' it keeps just the segments that touch that object.
    ''' </summary>
    Private Sub DisegnaOverlayIntersezioni(dc As DrawContext, Optional evidenziaLoop As Boolean = True, Optional cluster As IOggettoDraw = Nothing)
        Dim listaSegmenti As List(Of SegmentoIntersezione) = Nothing

        If SegmentiIntersezionePreview IsNot Nothing AndAlso SegmentiIntersezionePreview.Count > 0 Then
            ' Caso anteprima
            listaSegmenti = SegmentiIntersezionePreview
        ElseIf SegmentiIntersezione IsNot Nothing AndAlso SegmentiIntersezione.Count > 0 Then
            ' Caso intersezioni reali
            listaSegmenti = SegmentiIntersezione
        Else
            ' Nessuna intersezione da disegnare
            Exit Sub
        End If

        ' Cut mode is recognised from the current command's description text. A missing
        ' description means normal mode.
        Dim isTaglia As Boolean
        If ComandoDisegno.Descr Is Nothing Then
            isTaglia = False
        Else
            isTaglia = ComandoDisegno.Descr.StartsWith("Taglia", StringComparison.OrdinalIgnoreCase)
        End If
        Dim raggioCerchio As Single = 2.0F

        Dim loopRaggruppati As New List(Of List(Of SegmentoIntersezione))

        ' In cut mode, all segments with both objects set form one group, so their points merge
        ' into a single hull instead of one hull per object pair.
        If isTaglia Then


            Dim segmentiValidi As List(Of SegmentoIntersezione)
            If cluster IsNot Nothing Then

                segmentiValidi = listaSegmenti.Where(Function(s) s.ObjA IsNot Nothing AndAlso
                                                                 s.ObjB IsNot Nothing).ToList().
                                                       Where(Function(s) s.ObjA Is cluster OrElse s.ObjB Is cluster).ToList
            Else
                segmentiValidi = listaSegmenti.Where(Function(s) s.ObjA IsNot Nothing AndAlso
                                                                 s.ObjB IsNot Nothing).ToList()

            End If
            ' An empty filtered list adds no group, so the loop below draws nothing.
            If segmentiValidi.Count > 0 Then
                loopRaggruppati.Add(segmentiValidi)
            End If
        Else


            loopRaggruppati = listaSegmenti.
        Where(Function(s) s.ObjA IsNot Nothing AndAlso s.ObjB IsNot Nothing).
        GroupBy(Function(s)
                    ' Ordering the two keys makes the group independent of which object is ObjA.
                    ' For Linea#5 with Arco#2, the ordinal compare puts "Arco#2" first, giving
                    ' "Arco#2|Linea#5" for either order.
                    Dim key1 = s.ObjA.GetType().Name & "#" & s.ObjA.ID
                    Dim key2 = s.ObjB.GetType().Name & "#" & s.ObjB.ID
                    If String.CompareOrdinal(key1, key2) <= 0 Then
                        Return key1 & "|" & key2
                    Else
                        Return key2 & "|" & key1
                    End If
                End Function).
        Select(Function(g) g.ToList()).ToList()
        End If

        For Each segLoop In loopRaggruppati


            Dim puntiLoop As New List(Of Point3D)()

            ' A group that touches any 1D object never gets the hull fill. 2D objects only affect
            ' the pen width below.
            Dim contieneOgg1D As Boolean = segLoop.Any(Function(s) IsObj1D(s.ObjA) OrElse IsObj1D(s.ObjB))
            Dim incuidereOgg2D As Boolean = segLoop.Any(Function(s) IsObj2D(s.ObjA) OrElse IsObj2D(s.ObjB))

            Dim puntiPoligono() As PointF 'punti spostati su piano schermo

            For Each seg In segLoop
                ' Segments shorter than 0.00001 are skipped here and in every drawing pass below,
                ' so degenerate segments add no points and no labels; a crossing of two 1D objects
                ' gets only its small circle.
                If Distanza(seg.A, seg.B) < 0.00001F Then Continue For
                puntiLoop.Add(seg.A)
                puntiLoop.Add(seg.B)
            Next

            ' Screen points follow puntiLoop order, two per segment, so shared endpoints appear
            ' more than once.
            puntiPoligono = puntiLoop.Select(Function(p)
                                                 Return Proietta(Ruota3Dglobale(p, dc), dc)
                                             End Function).ToArray

            Dim colorOgg As Color = Color.Goldenrod
            If evidenziaLoop AndAlso Not contieneOgg1D AndAlso puntiLoop.Count >= 3 _
            AndAlso puntiPoligono IsNot Nothing AndAlso puntiPoligono.Length > 2 Then
                ' The fill is the convex hull of the projected endpoints, so point order and
                ' duplicates do not matter, and a concave loop shows as its hull.
                Dim vertici2D As List(Of PointF) = ConvexHull2D(puntiPoligono.ToList)

                If vertici2D IsNot Nothing AndAlso vertici2D.Count >= 3 Then

                    ' colore
                    Dim coloreFill As Color = Color.FromArgb(200, SchiarisciColore(colorOgg, 0.97))


                    Using brushLoop As New SolidBrush(coloreFill)
                        'path temporaneo
                        Using tempPath As New GraphicsPath()
                            tempPath.AddPolygon(vertici2D.ToArray)
                            dc.Output.FillPath(brushLoop, tempPath)
                        End Using
                    End Using
                End If
            End If


            ' Disegna punti intersezione
            ' Disegna linea che collega i due punti del segmento

            Dim spessoreOgg As Single = 0.0

            ' Pen width comes from an object's thickness only when a 1D or 2D object is involved,
            ' and it is scaled by dc.percZoom.
            If contieneOgg1D OrElse incuidereOgg2D Then
                ' Select Case True takes the first matching case and looks only at the group's
                ' first segment. If neither of its objects is a Linea, Polilinea or Arco, the
                ' width stays 0.
                Select Case True

                    Case TypeOf segLoop(0).ObjA Is Linea : spessoreOgg = CType(segLoop(0).ObjA, Linea).Spessore
                    Case TypeOf segLoop(0).ObjB Is Linea : spessoreOgg = CType(segLoop(0).ObjB, Linea).Spessore
                    Case TypeOf segLoop(0).ObjA Is Polilinea : spessoreOgg = CType(segLoop(0).ObjA, Polilinea).Spessore
                    Case TypeOf segLoop(0).ObjB Is Polilinea : spessoreOgg = CType(segLoop(0).ObjB, Polilinea).Spessore
                    Case TypeOf segLoop(0).ObjA Is Arco : spessoreOgg = CType(segLoop(0).ObjA, Arco).SpessoreLinea
                    Case TypeOf segLoop(0).ObjB Is Arco : spessoreOgg = CType(segLoop(0).ObjB, Arco).SpessoreLinea

                End Select
                spessoreOgg = spessoreOgg * dc.percZoom
            End If


            ' A width of 0 gives the GDI+ one-pixel pen, which is used when the group has no 1D or
            ' 2D object.
            Using penInterSez As New Pen(ScurisciColore(colorOgg, 0.35), spessoreOgg)

                For Each seg In segLoop
                    ' L'incrocio di due oggetti 1D è un punto: lo segna un cerchietto
                    If seg.IsDegenerato Then
                        Dim pI As PointF = Proietta(Ruota3Dglobale(seg.A, dc), dc)
                        ' The circle is centred on A with radius 3 * raggioCerchio, which is 6
                        ' units for the value 2, so it is 12 across.
                        dc.Output.DrawEllipse(penInterSez, pI.X - 3 * raggioCerchio, pI.Y - 3 * raggioCerchio, 6 * raggioCerchio, 6 * raggioCerchio)
                    End If
                    If Distanza(seg.A, seg.B) < 0.00001F Then Continue For
                    ' Punti intersezione
                    Dim pt1W As PointF = Proietta(Ruota3Dglobale(seg.A, dc), dc)
                    Dim pt2W As PointF = Proietta(Ruota3Dglobale(seg.B, dc), dc)

                    dc.Output.DrawLine(penInterSez, pt1W, pt2W)
                Next
            End Using

            ' The debug layer adds blue endpoint dots, dashed segment lines, segment labels and,
            ' optionally, coordinates.
            If dc.ShowDebug Then
                Using brushInterSez As New SolidBrush(Color.Blue)
                    ' Evidenzia l'intersezione corrente:
                    For Each pt In puntiLoop
                        Dim pW = Proietta(Ruota3Dglobale(pt, dc), dc)
                        ' Each dot has radius raggioCerchio, so it is a third of the size of the
                        ' degenerate-crossing circle.
                        dc.Output.FillEllipse(brushInterSez, pW.X - raggioCerchio, pW.Y - raggioCerchio, 2 * raggioCerchio, 2 * raggioCerchio)
                    Next


                End Using
                'Disegna segmenti tra i punti, con dash
                Using dashPen As New Pen(Color.Black, 0)
                    dashPen.DashStyle = Drawing2D.DashStyle.Dash
                    For Each seg In segLoop
                        If seg.A Is Nothing OrElse seg.B Is Nothing Then Continue For
                        If Distanza(seg.A, seg.B) < 0.00001F Then Continue For
                        ' Punti intersezione
                        Dim pt1W As PointF = Proietta(Ruota3Dglobale(seg.A, dc), dc)
                        Dim pt2W As PointF = Proietta(Ruota3Dglobale(seg.B, dc), dc)

                        'if the segment is on 1D object draw it also with yellow color
                        If IsObj1D(seg.ObjA) OrElse IsObj1D(seg.ObjB) Then
                            Using penYellow As New Pen(Color.Yellow, 0)
                                dc.Output.DrawLine(penYellow, pt1W, pt2W)
                            End Using
                        End If

                        dc.Output.DrawLine(dashPen, pt1W, pt2W)
                    Next
                End Using

                'mostra coordinate tratti
                Dim cS As Single = dc.CarattereNvertici.Size * 1.75
                If dc.percZoom < 100 Then cS *= (dc.percZoom / 100)

                Using fontV As New Font("Arial", cS)
                    Dim spostX As Single = 2
                    Dim spostY As Single = 0

                    ' Each entry pairs a world point with its text position, so shared endpoints
                    ' are printed only once.
                    Dim listaPuntiLoopEseguiti As New List(Of (Point3D, PointF))
                    Dim contSegmLoop As Integer = 0
                    For i As Integer = 0 To segLoop.Count - 1
                        With segLoop(i)
                            If .A Is Nothing OrElse .B Is Nothing Then Continue For
                            If Distanza(.A, .B) < 0.00001F Then Continue For
                            'Disegna punto A
                            Dim Pa As PointF = Proietta(Ruota3Dglobale(.A, dc), dc)
                            Dim Pb As PointF = Proietta(Ruota3Dglobale(.B, dc), dc)

                            If dc.ScriviCoordVertici Then
                                Dim PtToStamp As New PointF(Pa.X + spostX, Pa.Y + spostY)
                                ' DoubNear treats nearby points as the same, so an endpoint shared
                                ' by consecutive segments is labelled at its first occurrence.
                                If Not listaPuntiLoopEseguiti.Any(Function(p) DoubNear(p.Item1, .A)) Then
                                    listaPuntiLoopEseguiti.Add((.A, PtToStamp))
                                End If

                                PtToStamp = New PointF(Pb.X + spostX, Pb.Y + spostY)
                                If Not listaPuntiLoopEseguiti.Any(Function(p) DoubNear(p.Item1, .B)) Then
                                    listaPuntiLoopEseguiti.Add((.B, PtToStamp))
                                End If
                            End If

                            'segmento
                            Dim pSeg As PointF = Proietta(Ruota3Dglobale(0.5 * (.A + .B), dc), dc)
                            ' contSegmLoop counts only segments that were not skipped, so labels
                            ' run S0, S1, S2 without gaps.
                            Dim Etichetta As String = $"S{contSegmLoop}"
                            dc.Output.DrawString(Etichetta, fontV, Brushes.Black, pSeg.X - 10, pSeg.Y - 5)
                            contSegmLoop += 1
                        End With
                    Next

                    'scrive coordinate dei punti finali
                    If dc.ScriviCoordVertici Then
                        For Each puntoTrovato As (Point3D, PointF) In listaPuntiLoopEseguiti
                            ' Coordinates are world values with two decimals, printed 2 units
                            ' right of the projected point.
                            dc.Output.DrawString($"({puntoTrovato.Item1.X:0.00}; {puntoTrovato.Item1.Y:0.00}; {puntoTrovato.Item1.Z:0.00})",
                               fontV, Brushes.Black, puntoTrovato.Item2.X, puntoTrovato.Item2.Y)

                        Next
                    End If


                End Using
            End If

        Next


    End Sub
    ''' <summary>
    ''' The 1D pieces of every entry are drawn first. After that, only the first entry decides which
    ''' area overlay is used.
    ''' </summary>
    Private Sub DisegnaOverlayTaglia(dc As DrawContext)
        If ObjPreview Is Nothing OrElse ObjPreview.Count = 0 Then Exit Sub

        For Each info As ObjPreviewInfo In ObjPreview
            If info.Cluster IsNot Nothing AndAlso IsObj1D(info.Cluster) Then
                DisegnaOverlayTaglia1D(info, dc)
            End If
        Next

        ' fa i 2D y 3D
        Dim cluster As IOggettoDraw = ObjPreview(0).Cluster
        If cluster Is Nothing Then Exit Sub

        If IsObj2D(cluster) Then
            DisegnaOverlayTaglia2D(dc)
        Else
            DisegnaOverlayTaglia3D(cluster, dc)
        End If

    End Sub
    ''' <summary>
    ''' Each group in Tratti1D is drawn as a polyline in the background colour at the object's
    ''' scaled thickness, which hides those pieces on screen.
    ''' </summary>
    Private Sub DisegnaOverlayTaglia1D(info As ObjPreviewInfo, dc As DrawContext)
        Dim spessoreOgg As Single = 0
        Dim clrFill As Color = dc.ColoreSfondo

        If IsObj1D(info.Cluster) Then
            Select Case True
                Case TypeOf info.Cluster Is Linea : spessoreOgg = CType(info.Cluster, Linea).Spessore
                Case TypeOf info.Cluster Is Polilinea : spessoreOgg = CType(info.Cluster, Polilinea).Spessore
                Case TypeOf info.Cluster Is Arco : spessoreOgg = CType(info.Cluster, Arco).SpessoreLinea
            End Select
            ' The width stays 0, which gives a one-pixel pen, for clusters that are not a Linea,
            ' Polilinea or Arco.
            spessoreOgg *= dc.percZoom
        End If

        For Each gruppo As List(Of Point3D) In info.Tratti1D
            ' A polyline needs at least two points, so shorter or missing groups are ignored.
            If gruppo Is Nothing OrElse gruppo.Count < 2 Then Continue For

            Dim pointsScreen As New List(Of PointF)
            For i = 0 To gruppo.Count - 1

                Dim ptWorld = Ruota3Dglobale(gruppo(i), dc)
                Dim ptScreen = Proietta(ptWorld, dc)
                pointsScreen.Add(ptScreen)

            Next

            If pointsScreen Is Nothing OrElse pointsScreen.Count <= 1 Then Continue For

            Using pen As New Pen(clrFill, spessoreOgg)
                dc.Output.DrawLines(pen, pointsScreen.ToArray())
            End Using

        Next

        ' The debug switch is read from DCglobale, not from the dc passed in.
        If DCglobale.ShowDebug Then
            DisegnaOverlayShowDebug(info, dc)

        End If


    End Sub
    ''' <summary>
    ''' The method fills each entry's selected loop with the first cluster's colour. When TagliareDa
    ''' is SX, it instead fills the object's region with that loop cut out as a hole.
    ''' </summary>
    Private Sub DisegnaOverlayTaglia2D(dc As DrawContext)
        If ObjPreview Is Nothing OrElse ObjPreview.Count = 0 Then Exit Sub

        'estrae tutti i loop da disegnare
        Dim poligoni As New List(Of List(Of Point3D))

        ' This first pass only determines whether any entry has a usable loop. The fill pass below
        ' rebuilds its own copies from LoopSelezionato.
        For Each info As ObjPreviewInfo In ObjPreview
            Dim pts3D As List(Of Point3D) = info.LoopSelezionato
            If pts3D Is Nothing OrElse pts3D.Count < 3 Then Continue For

            Dim copia As List(Of Point3D) = pts3D.ToList()
            ' A closing point equal to the first one is dropped. Four points with first = last
            ' become a three-vertex polygon, so the count is rechecked.
            If copia.Count >= 2 AndAlso copia.First = copia.Last Then
                copia.RemoveAt(copia.Count - 1)
            End If
            If copia.Count < 3 Then Continue For

            ' Assicura che il loop sia antiorario (ma solo per disegno)

            copia = NormalizzaLoopCCW(copia, dc)


            poligoni.Add(copia)
        Next

        If poligoni.Count = 0 Then Exit Sub

        ' Colour and alpha come from the first entry's cluster and apply to every loop filled
        ' below.
        Dim coloreBase As Color = ObjPreview(0).Cluster.ColoreRifObj
        Dim coloreFill As Color = Color.FromArgb(180, SchiarisciColore(coloreBase, 0.97))
        Dim TagliareDa As Integer = ObjPreview(0).TagliareDa
        Dim oggCluster As IOggettoDraw = ObjPreview(0).Cluster

        Using brushLoop As New SolidBrush(coloreFill)

            For Each info As ObjPreviewInfo In ObjPreview

                Dim pts3D As List(Of Point3D) = info.LoopSelezionato
                If pts3D Is Nothing OrElse pts3D.Count < 3 Then Continue For

                Dim copia As List(Of Point3D) = pts3D.ToList()
                If copia.Count >= 2 AndAlso copia.First = copia.Last Then
                    copia.RemoveAt(copia.Count - 1)
                End If
                If copia.Count < 3 Then Continue For

                Dim screenPts = copia.Select(Function(p) Proietta(Ruota3Dglobale(p, dc), dc)).ToArray()
                If screenPts.Length < 3 Then Continue For

                ' For SX, the filled area is the object minus the loop. Otherwise the loop itself
                ' is filled.
                If info.TagliareDa = TipoRefTaglia.SX Then
                    ' Buco

                    Dim tempRegion As Region = CreaRegion2DdaOggetto(info.Cluster, dc)

                    ' CreaRegion2DdaOggetto may return Nothing, and then this entry draws no fill.
                    ' When it returns a region, the Using block disposes it.
                    If tempRegion IsNot Nothing Then
                        Using tempRegion
                            Using tempPath As New GraphicsPath()
                                tempPath.AddPolygon(screenPts)
                                ' Excluding the projected loop from the object's screen region
                                ' leaves the hole unfilled.
                                tempRegion.Exclude(tempPath)
                            End Using
                            dc.Output.FillRegion(brushLoop, tempRegion)
                        End Using
                    End If

                Else
                    Using tempPath As New GraphicsPath()
                        tempPath.AddPolygon(screenPts)
                        dc.Output.FillPath(brushLoop, tempPath)
                    End Using

                End If

            Next

        End Using

        ' Debug details are drawn for every entry after all fills, so the fills do not cover them.
        If DCglobale.ShowDebug Then
            For Each info As ObjPreviewInfo In ObjPreview
                DisegnaOverlayShowDebug(info, dc)
            Next
        End If

    End Sub

End Module

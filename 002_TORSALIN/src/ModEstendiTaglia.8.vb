Option Strict On
Option Explicit On
Partial Public Module ModEstendiTaglia




    ''' <summary>
    ''' Signed shoelace area, positive for counter-clockwise points in a Y-up frame: the unit square
    ''' (0,0),(1,0),(1,1),(0,1) gives 1. Fewer than 3 points, or any NaN or infinite coordinate,
    ''' returns 0, the same as a degenerate polygon.
    ''' </summary>
    Public Function AreaPoligono2D(poly As PointF()) As Double
        If poly Is Nothing OrElse poly.Length < 3 Then Return 0.0
        If poly.Any(Function(p) Single.IsNaN(p.X) OrElse Single.IsNaN(p.Y) OrElse
                                Single.IsInfinity(p.X) OrElse Single.IsInfinity(p.Y)) Then
            Return 0.0
        End If

        Dim sum As Double = 0.0
        For i = 0 To poly.Length - 1
            ' Wrapping to index 0 closes the polygon; a repeated closing point adds a zero term,
            ' so both forms give the same area.
            Dim j = (i + 1) Mod poly.Length
            sum += (poly(i).X * poly(j).Y - poly(j).X * poly(i).Y)
        Next
        Return sum * 0.5
    End Function

    Private Function BaricentroPunti(lista As List(Of Point3D)) As Point3D
        If lista Is Nothing OrElse lista.Count = 0 Then Return Nothing
        Return New Point3D(CSng(lista.Average(Function(p) p.X)),
                           CSng(lista.Average(Function(p) p.Y)),
                           CSng(lista.Average(Function(p) p.Z)))
    End Function
    Public Function CalcolaSegmentiIntersezioneTarget(
    VertCluster As List(Of Point3D),
    FacceTargetValide As List(Of Faccia3D)) As List(Of SegmentoTargetRidotto)
        '……………………………………………………………………………………
        ' 1) Validazioni iniziali
        If VertCluster Is Nothing OrElse VertCluster.Count < 3 Then
            Return New List(Of SegmentoTargetRidotto)
        End If
        If FacceTargetValide Is Nothing OrElse FacceTargetValide.Count = 0 Then
            Return New List(Of SegmentoTargetRidotto)
        End If

        '……………………………………………………………………………………
        ' 2) Calcola centro e normale del cluster (Newell)
        Dim secondoVert As Point3D = VertCluster(0)
        Dim NormaleClu As Vector3D = Nothing

        Dim loopClu = VertCluster
        If loopClu.Count >= 2 AndAlso loopClu(0) = loopClu(loopClu.Count - 1) Then
            loopClu = loopClu.Take(loopClu.Count - 1).ToList()
            secondoVert = loopClu(0)
        End If

        ' Newell's method: the square (0,0,0),(1,0,0),(1,1,0),(0,1,0) gives (0, 0, 2), twice the
        ' area along +Z. The sign follows the winding of the cluster.
        Dim nx = 0.0
        Dim ny = 0.0
        Dim nz = 0.0
        For i = 0 To loopClu.Count - 1
            Dim c = loopClu(i)
            Dim n = loopClu((i + 1) Mod loopClu.Count)
            nx += (c.Y - n.Y) * (c.Z + n.Z)
            ny += (c.Z - n.Z) * (c.X + n.X)
            nz += (c.X - n.X) * (c.Y + n.Y)
        Next
        NormaleClu = New Vector3D(nx, ny, nz)
        ' Collinear or coincident cluster points give a near-zero normal, so no plane can be
        ' fixed; the result is an empty list, not Nothing.
        If NormaleClu.Length() < 0.00001F Then
            Return New List(Of SegmentoTargetRidotto)
        End If
        NormaleClu = NormaleClu.Normalize()


        '……………………………………………………………………………………
        ' 3) Prepara lista Target risultante e contatore indici
        Dim resultList As New List(Of SegmentoTargetRidotto)
        Dim idxTargetSeg As Integer = 0

        '……………………………………………………………………………………
        ' 4) Itera su ogni faccia del target per farci intersezione segmenti
        For Each FacciaT As Faccia3D In FacceTargetValide
            ' Faces with fewer than 2 points cannot form an edge and add nothing.
            If FacciaT Is Nothing OrElse FacciaT.Punti3D Is Nothing OrElse FacciaT.Punti3D.Length < 2 Then
                Continue For
            End If

            '——————————————————————————————————————————————————————————————
            ' Costruisci subito i vertici co-planari estesi al BBox
            '——————————————————————————————————————————————————————————————
            Dim pts As Point3D() = FacciaT.Punti3D
            Dim n As Integer = pts.Length

            ' (a) Estrai solo i punti giacenti nel piano dell'OggettoTarget
            Dim DistAbsCluster As Func(Of Point3D, Single) =
                    Function(pt As Point3D) As Single
                        ' NormaleClu is unit length, so this is the signed distance from the
                        ' cluster plane through secondoVert. Only the sign relation between two
                        ' points is used below, and |d| <= 1e-5 counts as on the plane.
                        Return CSng((NormaleClu * secondoVert) - (NormaleClu * pt))
                    End Function

            'gestione target FACCIA apertA:

            'se punti = linea/polilinea/Arco (superfici ARCO non mi ricordo se è inclusa x Arco -> non credo),
            'devono essere gestiti come segementi aperti e quindi prevedono più segmenenti

            'se punti = LoopChiuso (superficie) devono prevedere 1 segmento meno dei punti

            Dim IsChiuso As Boolean =
                    Not (TypeOf FacciaT.OggettoOrigine Is Linea) AndAlso
                    Not (TypeOf FacciaT.OggettoOrigine Is Polilinea) AndAlso
                    Not (TypeOf FacciaT.OggettoOrigine Is Arco)     ' se voleste includere gli archi

            ' Questo è il numero di segmenti reali da creare
            Dim countSeg As Integer = If(IsChiuso, n, n - 1)

            ' IsChiuso is True for every origin other than Linea, Polilinea and Arco. Those get
            ' countSeg = n edges, with the last one wrapping to pts(0); the three listed kinds get
            ' n - 1.
            Dim allPointsThisPlane As Boolean = True
            Dim dOnPts(n - 1) As Single
            For i As Integer = 0 To n - 1
                dOnPts(i) = DistAbsCluster(pts(i))
                ' se troppo distante dal piano del cluster, ci accorgiamo che NON siamo co‐planări
                If Math.Abs(dOnPts(i)) > 0.00001F Then
                    allPointsThisPlane = False
                End If
            Next

            ' (b) Se TUTTI i vertici target giacciono già sul piano del cluster, applichiamo un
            '     “taglio lame di lama singolo” usando esattamente la coppia di punti target
            If allPointsThisPlane Then
                ' I‐esimo segmento target è esattamente [ pts(i) → pts(i+1) ] (o [pts(i) → pts((i+1) Mod n)] se chiuso)
                For i As Integer = 0 To countSeg - 1
                    ' indice “next” a seconda che il target sia CHIUSO o APERTO
                    Dim j As Integer = If(IsChiuso, (i + 1) Mod n, i + 1)

                    'annulla il problema SCARTO i segmenti troppo Corti
                    If ModD3d25.Distanza(pts(i), pts(j)) > 0.00001F Then
                        'evita che asse -> target=Target.Objeccto
                        resultList.Add(New SegmentoTargetRidotto() With {
                            .Target = FacciaT.OggettoOrigine,
                            .A = pts(i),
                            .B = pts(j),
                            .idxTargetSeg = idxTargetSeg
                        })

                        ' Incrementa indice per il prossimo segmento target reale
                        idxTargetSeg += 1
                    End If


                Next

                ' A target lying wholly in the cluster plane contributes its own edges. Edges
                ' under 1e-5 long are skipped without using an index.
                Continue For
            End If
            ' ----------------------------------------------------------------------

            ' ——————————————————————————————————————————————————————————————
            '  Caso generico (segmento obliquo / intersezione in parte)
            ' ——————————————————————————————————————————————————————————————
            '
            ' (a) Costruisci le “tacche” (distanza_cumulativa, punto)
            Dim Tacche As New List(Of (Double, Point3D))()

            Dim Append As Action(Of Double, Point3D) =
            Sub(distanzaCum As Double, pt3 As Point3D)
                Tacche.Add((distanzaCum, pt3))
            End Sub

            ' (b) Precalcola lunghezze cumulative
            Dim Lcum(n - 1) As Double
            For i As Integer = 1 To n - 1
                Lcum(i) = Lcum(i - 1) + ModD3d25.Distanza(pts(i), pts(i - 1))
            Next

            ' (c) Itera su ogni segmento del target
            Dim vertCount As Integer
            ' If the last point repeats pts(0), or the origin is a Linea, Polilinea or Arco, edges
            ' run i = 0..n-2 and pts(n-1) is never a start point; otherwise i runs to n-1, and the
            ' edge from pts(n-1) back to pts(0) is also tested.
            If (pts(0) = pts(n - 1)) OrElse Not IsChiuso Then
                vertCount = n - 2
            Else
                vertCount = n - 1
            End If
            For i As Integer = 0 To vertCount
                Dim j As Integer = (i + 1) Mod n
                Dim pA As Point3D = pts(i)
                Dim pB As Point3D = pts(j)
                Dim dA As Single = dOnPts(i)
                Dim dB As Single = dOnPts(j)

                ' I(a) Se stesso segno rigoroso, salta
                If (dA * dB) > 0F AndAlso Math.Abs(dA) > 0.00001F AndAlso Math.Abs(dB) > 0.00001F Then
                    Continue For
                End If

                ' I(b) Segmento già giacente sul piano (entrambi i dist ≈ 0)
                If Math.Abs(dA) <= 0.00001F AndAlso Math.Abs(dB) <= 0.00001F Then
                    ' pB is recorded at Lcum(i) plus the edge length, so on the edge that wraps to
                    ' pts(0) it lies at the end of the target, not at its start.
                    Append(Lcum(i), pA)
                    Append(Lcum(i) + ModD3d25.Distanza(pA, pB), pB)
                    Continue For
                End If

                ' I(c) Uno dei vertici è ≈ zero (pA oppure pB quasi sul piano) → tacca a quel vertice
                Dim PuntoTacca As Point3D
                Dim t As Single

                ' A vertex on the plane is reached from both edges that meet at it, first as pB
                ' with t = 1 and then as pA with t = 0, so it is appended twice at the same
                ' distance.
                If Math.Abs(dA) <= 0.00001F Then
                    ' pA è già sul piano
                    PuntoTacca = pA
                    t = 0.0F

                ElseIf Math.Abs(dB) <= 0.00001F Then
                    ' pB è già sul piano
                    PuntoTacca = pB
                    t = 1.0F

                    ' caso generico: il segmento attraversa il piano (dA e dB hanno segni opposti)
                Else
                    ' [CALCOLO “t” PERCHÉ IL PIANO INTERSECA IL LATO]
                    Dim denom = dA - dB
                    If Math.Abs(denom) < 0.00001F Then
                        Continue For
                    End If

                    ' Distances change linearly along the edge, so the plane is crossed at t = dA
                    ' / (dA - dB); with dA = 2 and dB = -1, t = 2/3, two thirds of the way from pA
                    ' to pB.
                    t = dA / denom

                    ' The tolerance past 0 and 1 keeps crossings that rounding pushes just outside
                    ' the edge; t is not clamped.
                    If t < -0.00001F OrElse t > 1.00001F Then
                        Continue For
                    End If

                    Dim X As Double = pA.X + (pB.X - pA.X) * t
                    Dim Y As Double = pA.Y + (pB.Y - pA.Y) * t
                    Dim Z As Double = pA.Z + (pB.Z - pA.Z) * t
                    PuntoTacca = New Point3D(X, Y, Z)
                End If

                ' Calcola la distanza cumulativa sul target per questa TACCA
                Dim distLoc As Double = ModD3d25.Distanza(pA, pB) * t
                Dim distanzaCumTarget As Double = Lcum(i) + distLoc
                Append(distanzaCumTarget, PuntoTacca)
            Next

            ' (d) Ordiniamo l’elenco “Tacche” SOLO per distanza_cumulativa_sul_target
            If Tacche.Count >= 2 Then
                Tacche.Sort(Function(a, b) a.Item1.CompareTo(b.Item1))

                ' (e) Prendi le tacche a coppie e crea segmento [Tacche(seq) → Tacche(seq+1)] ecc.
                Dim seq As Integer = 0
                ' Sorted tacche are paired as (0,1), (2,3) and so on. A tacca left over when the
                ' count is odd is dropped, and a pair at equal distances gives a zero-length piece
                ' that the length check discards.
                While (seq + 1) < Tacche.Count
                    Dim pStart As Point3D = Tacche(seq).Item2       ' prima tacca
                    Dim pEnd As Point3D = Tacche(seq + 1).Item2  ' seconda tacca

                    '-------------------------------------------------------------------------------------------
                    If ModD3d25.Distanza(pStart, pEnd) > 0.00001F Then

                        ' [Qui generiamo il segmento ridotto “Tacche(seq) → Tacche(seq+1)”]
                        resultList.Add(New SegmentoTargetRidotto() With {
                            .Target = FacciaT.OggettoOrigine,
                            .A = pStart,
                            .B = pEnd,
                            .idxTargetSeg = idxTargetSeg
                        })

                        ' Incrementiamo l’indice del segmento “target”
                        idxTargetSeg += 1
                    End If

                    ' […e ora passiamo alla coppia successiva]
                    seq += 2
                End While
            End If
        Next

        '……………………………………………………………………………………
        ' 5) Rimozione di eventuali duplicati
        resultList = resultList _
        .GroupBy(Function(s)
                     ' Arrotonda a 6 decimali per tollerare rumore del floating point
                     Dim ax = Math.Round(s.A.X, 6)
                     Dim ay = Math.Round(s.A.Y, 6)
                     Dim az = Math.Round(s.A.Z, 6)

                     Dim bx = Math.Round(s.B.X, 6)
                     Dim by = Math.Round(s.B.Y, 6)
                     Dim bz = Math.Round(s.B.Z, 6)

                     ' Crea due stringhe univoche e ordinate “alfabeticamente”
                     Dim p1 = $"{ax},{ay},{az}"
                     Dim p2 = $"{bx},{by},{bz}"

                     ' Ordering the two endpoint strings gives A→B and B→A the same key, so a
                     ' segment found in both directions is kept once. GroupBy keeps the first
                     ' occurrence, which can leave gaps in idxTargetSeg.
                     If String.CompareOrdinal(p1, p2) <= 0 Then
                         Return $"{p1}|{p2}"
                     Else
                         Return $"{p2}|{p1}"
                     End If
                 End Function) _
        .Select(Function(g) g.First()) _
        .ToList()

        Return resultList
    End Function
    ''' <summary>
    ''' Box overlap on all three axes, widened by eps, so touching boxes count as intersecting. With
    ''' eps = 1e-6, a cluster ending at X = 1.0 still meets a target starting at X = 1.0000005. An
    ''' invalid box never intersects.
    ''' </summary>
    Public Function ClusterIntersecaTarget(
                       boxCluster As Box3D,
                       boxTarget As Box3D,
                       Optional eps As Double = 0.000001) As Boolean

        If Not boxCluster.IsValid OrElse Not boxTarget.IsValid Then
            Return False
        End If

        With boxCluster
            If .Max.X < boxTarget.Min.X - eps Then Return False
            If .Min.X > boxTarget.Max.X + eps Then Return False

            If .Max.Y < boxTarget.Min.Y - eps Then Return False
            If .Min.Y > boxTarget.Max.Y + eps Then Return False

            If .Max.Z < boxTarget.Min.Z - eps Then Return False
            If .Min.Z > boxTarget.Max.Z + eps Then Return False
        End With

        Return True
    End Function

    ''' <summary>
    ''' Returns -1 when no loop or hull can be built, 0 when the click is on the loop or inside the
    ''' hull, and 1 or 2 for the two sides of the loop. It reads CentroTaglio, OggettiSelezionati
    ''' and the ModIntersect segment lists, so these must be current before the call.
    ''' </summary>
    Public Function CalcolaTagliareDaObj3D(cluster As IOggettoDraw, ByVal dc As DrawContext) As Integer
        If cluster Is Nothing Then Return -1

        '…………………………………………………………………………………………………………………………………………
        ' 1) Bounding‐box del cluster (Box3D)
        '…………………………………………………………………………………………………………………………………………
        Dim boxCluster As Box3D = cluster.GetBox3D()
        If Not boxCluster.IsValid Then Return -1

        '…………………………………………………………………………………………………………………………………………
        ' 2) Costruiamo subito la lista dei target che intersecano boxCluster
        '…………………………………………………………………………………………………………………………………………
        Dim selObj As New List(Of IOggettoDraw)()

        For Each ogg In OggettiSelezionati
            If ogg Is Nothing Then Continue For
            Dim boxTarget As Box3D = ogg.GetBox3D()
            If Not boxTarget.IsValid Then Continue For

            ' ─────────────────────────────────────────────────────────────────────────────────────────────
            ' Vogliamo scartare subito i target la cui AABB non intersechi boxCluster.
            ' ClusterIntersecaTarget restituisce True se c'è intersezione (con un margine `eps`).
            ' ─────────────────────────────────────────────────────────────────────────────────────────────

            If ClusterIntersecaTarget(boxCluster, boxTarget) Then
                selObj.Add(ogg)
            End If
        Next

        ' Aggiungi sempre il cluster stesso, ma senza duplicarlo in parte
        If Not selObj.Contains(cluster) Then selObj.Add(cluster)

        ' Dopo aver filtrato, avremo selObj come lista “filtrata” dei target ammissibili
        Dim NumIntersect As Integer = ContaTargets2D(cluster, selObj)

        ' Preview segments are used only when ContaTargets2D finds at least one target; otherwise
        ' the stored SegmentiIntersezione are used. A count of 0 with stored segments goes to the
        ' hull branch, like any count above 1.
        Dim segs As List(Of ModIntersect.SegmentoIntersezione) = Nothing
        If NumIntersect >= 1 AndAlso
           ModIntersect.SegmentiIntersezionePreview IsNot Nothing AndAlso
           ModIntersect.SegmentiIntersezionePreview.Count > 0 Then
            segs = ModIntersect.SegmentiIntersezionePreview

        ElseIf ModIntersect.SegmentiIntersezione IsNot Nothing AndAlso
           ModIntersect.SegmentiIntersezione.Count > 0 Then
            segs = ModIntersect.SegmentiIntersezione

        Else
            Return -1
        End If


        ' ───────────────────────────────────────────────────────────────────────────────────────────────
        '   CASO NumIntersect == 1
        ' ───────────────────────────────────────────────────────────────────────────────────────────────
        If NumIntersect = 1 Then

            '-------------------------
            ' CREO IL CLUSTER LOOP
            '-------------------------
            Dim loopCluster As List(Of Point3D) = ModD3d25.RicavaLoopIntersezioneOverlay(cluster, segs)
            If loopCluster Is Nothing OrElse loopCluster.Count < 3 Then
                Return -1
            End If

            '-------------------------
            'rENDO ORIANAMENTO ANTI OARIO
            '-------------------------
            loopCluster = ModD3d25.NormalizzaLoopCCW(loopCluster, dc)


            '--------------------------------------
            ' rUOTO IL CLUSTER LOOP x i 2 PUNTI
            '--------------------------------------
            Dim val As Integer = ModD3d25.TrovaLatoClickRispettoLoop(loopCluster, dc, CentroTaglio)

            '--------------------------------------------------
            ' DETERMINO LATO SX/DX se il click è su linea
            '--------------------------------------------------
            If val = 0 Then
                ' 0 means the click lies on the loop; a positive value maps to 1 and a negative
                ' one to 2. The loop was made CCW just before, so the sign refers to a fixed
                ' direction.
                Return 0
            ElseIf val > 0 Then
                Return 1
            Else
                Return 2
            End If

        Else

            '-------------------------
            ' CREO IL CLUSTER LOOP
            '-------------------------
            Dim ptsProiettati As New List(Of PointF)
            ' Only segments involving the cluster itself feed the hull. Each gives two projected
            ' points, so a single segment is not enough and returns -1.
            For Each si In segs
                If si.ObjA Is Nothing OrElse si.ObjB Is Nothing Then Continue For
                If Not (si.ObjA Is cluster OrElse si.ObjB Is cluster) Then Continue For

                If si.A Is Nothing OrElse si.B Is Nothing Then Continue For
                If ModD3d25.Distanza(si.A, si.B) <= 0.00001F Then Continue For

                ptsProiettati.Add(ModD3d25.Proietta(ModD3d25.Ruota3Dglobale(si.A, dc), dc))
                ptsProiettati.Add(ModD3d25.Proietta(ModD3d25.Ruota3Dglobale(si.B, dc), dc))
            Next
            If ptsProiettati.Count < 3 Then Return -1

            Dim hull2D = ModD3d25.ConvexHull2D(ptsProiettati)
            If hull2D Is Nothing OrElse hull2D.Count < 3 Then Return -1

            '-----------------------------
            ' SE CLICK DENTRO IL CLUSTER =0
            '-----------------------------
            Dim poly() As PointF = hull2D.ToArray()
            Dim insidePoly As Boolean = ModD3d25.PointInPolygon2D(CentroTaglio, poly, 0.00001F)
            If insidePoly Then
                Return 0
            Else
                Return 1
            End If

        End If

    End Function

    'X FACCIA NON APERTA -> loop chiuso
    'Quindi è uguale anche per FACCIA APERTA se ricordo i punti uno in piu dell'originale
    Private Function CreaSuperficieDaFaccia(Face As Faccia3D) As Superficie

        '1) Estrai i vertici del loop da cui è costruita la faccia
        Dim Vertici3D As New List(Of Point3D)
        ' With Face Nothing, the surface gets no vertices, zero thickness and Nothing for the
        ' other style fields. The two colours keep the Superficie defaults, because
        ' .ColoreRiempimento and .ColoreRifObj inside the initializer read the new object's own
        ' values.
        If (Face IsNot Nothing) AndAlso (Face.Punti3D IsNot Nothing) Then

            ' Point3D is a reference type (it is tested with Is Nothing), so new points keep the
            ' surface from sharing vertex objects with the face.
            Vertici3D = Face.Punti3D.Select(Function(p) New Point3D(p.X, p.Y, p.Z)).ToList()

        End If

        '2) Costruisci la Superficie con lo stesso stile del loop padre
        Dim superficie As New Superficie With {
            .Campitura = If(Face?.Campitura, Nothing),
            .ColoreRiempimento = If(Face?.Colore, .ColoreRiempimento),
            .ColoreRifObj = If(Face?.ColBordo, .ColoreRifObj),
            .Immagine = If(Face?.fileImmagine, Nothing),
            .SpessoreLinea = If(Face Is Nothing, 0.0!, Face.Spessore),
            .TipoLinea = If(Face?.TipoTratteggio, Nothing),
            .Vertici = Vertici3D
        }

        Return superficie
    End Function

    ' === 2.a  Copia superficie-stile   ==========================================
    Private Function CopiaStileSuperficie(src As Superficie) As Superficie
        ' Style only: the copy has no vertices. src must not be Nothing.
        Return New Superficie With {
        .Campitura = src.Campitura,
        .ColoreRiempimento = src.ColoreRiempimento,
        .ColoreRifObj = src.ColoreRifObj,
        .Immagine = src.Immagine,
        .SpessoreLinea = src.SpessoreLinea,
        .TipoLinea = src.TipoLinea
    }
    End Function


    ''' <summary>
    ''' Returns the loops left when loopScelto is cut from loopFace, or Nothing on every failure
    ''' path, never an empty list. Edges shared by both loops are dropped, so the remaining face
    ''' pieces and the loopScelto edges that no face edge covers close into new loops.
    ''' </summary>
    Private Function CalcolaComplementariFaceDaLoopScelto(
             loopScelto As List(Of Point3D),
             loopFace As List(Of Point3D)) As List(Of List(Of Point3D))


        '------------------------------------------------------
        ' 1) Controlli iniziali
        '------------------------------------------------------
        If loopScelto Is Nothing OrElse loopFace Is Nothing Then Return Nothing
        If loopScelto.Count < 3 OrElse loopFace.Count < 3 Then Return Nothing

        'fantoccio
        Dim loopFaceSemplice As List(Of Point3D) = loopFace.ToList
        ' ToList copies both lists, so RemoveAt below never changes the caller's lists.
        Dim loopSceltoSemplice As List(Of Point3D) = loopScelto.ToList

        'loopscelto/loopface devono essere liberi da chiusura
        If loopSceltoSemplice.Count >= 2 AndAlso
           Distanza(loopSceltoSemplice(0), loopSceltoSemplice.Last()) < 0.00001F Then

            loopSceltoSemplice.RemoveAt(loopSceltoSemplice.Count - 1)
        End If

        If loopFaceSemplice.Count >= 2 AndAlso
           Distanza(loopFaceSemplice(0), loopFaceSemplice.Last()) < 0.00001F Then

            loopFaceSemplice.RemoveAt(loopFaceSemplice.Count - 1)

        End If

        ' Checked again after removing the closing point: a triangle passed closed has 4 points
        ' before this step and 3 after.
        If loopSceltoSemplice.Count < 3 OrElse loopFaceSemplice.Count < 3 Then Return Nothing
        '-------------------------------------------------------------------
        ' loopSceltoSemplice E loopFaceSemplice COINCIDENTE DA ESCLUDERE
        '-------------------------------------------------------------------
        If StessoLoop(loopSceltoSemplice, loopFaceSemplice, CSng(0.00001)) Then
            ' Identical loops leave nothing to complement.
            Return Nothing
        End If

        '------------------------------------------------------
        ' 2) segmentoDaFaceAggiunti / helper per coda
        '------------------------------------------------------
        'a questo punto ho loops SEMPLICI
        Dim segmentoDaFaceAggiunti As New List(Of (Point3D, Point3D))()
        Dim vrt2099Usati As New HashSet(Of String)(StringComparer.Ordinal)
        Dim AggiungiCoda As Action(Of Point3D, Point3D) = Sub(p As Point3D, q As Point3D) __Core_AggiungiCoda(p, q, segmentoDaFaceAggiunti, vrt2099Usati)

        '------------------------------------------------------
        ' 3) segmentoDaFaceAggiunti dalla Face che cadono dentro loopScelto
        '------------------------------------------------------
        For i = 0 To loopFaceSemplice.Count - 1


            ' 3.a) Coordinate del lato in esame
            Dim lA As Point3D = loopFaceSemplice(i)
            Dim lB As Point3D = loopFaceSemplice((i + 1) Mod loopFaceSemplice.Count)
            If Distanza(lA, lB) <= 0.00001F Then Continue For

            ' 3.b) Lista di punti “lista” (inizialmente solo lA e lB)
            ' Raccogli i vertici di loopSceltoSemplice su questo lato
            Dim lista As List(Of Point3D) = New List(Of Point3D) From {lA, lB}

            For Each vs In loopSceltoSemplice
                ' Vertices of loopScelto lying on this face edge split it. Points within 1e-5 of
                ' one already listed, lA and lB included, are not added twice.
                If PuntoSuSegmento3D(vs, lA, lB) _
                AndAlso Not lista.Any(Function(pc) Distanza(pc, vs) < 0.00001F) Then
                    lista.Add(vs)
                End If
            Next

            ' Ordina i punti raccolti sul lato in base alla distanza da lA
            Dim vDir = New Vector3D(lB.X - lA.X, lB.Y - lA.Y, lB.Z - lA.Z)
            Dim len2 = vDir.X * vDir.X + vDir.Y * vDir.Y + vDir.Z * vDir.Z
            ' len2 is the squared length, so this limit is stricter than the 1e-5 length check
            ' above: an edge 0.002 long has len2 = 0.000004 and is skipped here.
            If len2 <= 0.00001F Then Continue For
            ' Sorting on the dot product with the unnormalized direction orders the points from lA
            ' to lB; the scale does not change the order.
            lista = lista.OrderBy(Function(p) ((p.X - lA.X) * vDir.X +
                               (p.Y - lA.Y) * vDir.Y +
                               (p.Z - lA.Z) * vDir.Z)).ToList()



            ' 3.c) Genera i “Aggiungi…” per ogni coppia consecutiva su questo lato

            For k = 0 To lista.Count - 2

                ' n points on the edge give n - 1 consecutive pieces, so an edge split by two
                ' loopScelto vertices yields three.
                AggiungiCoda(lista(k), lista(k + 1))

            Next
        Next

        '------------------------------------------------------
        ' 4) segmentoDaFaceAggiunti dal loopScelto che cadono dentro loopFace (fp3Face)
        '------------------------------------------------------
        For i = 0 To loopSceltoSemplice.Count - 1

            Dim lPA As Point3D = loopSceltoSemplice(i)
            Dim lPB As Point3D = loopSceltoSemplice((i + 1) Mod loopSceltoSemplice.Count)
            If Distanza(lPA, lPB) <= 0.00001F Then Continue For

            ' An edge already emitted from a face edge lies on both loops, so every copy of it, in
            ' either direction, is removed before the coverage test.
            Dim faccPresente As Boolean = False


            ' Se già aggiunto (in ordine o invertito), lo escludiamo
            If segmentoDaFaceAggiunti.Contains((lPA, lPB)) OrElse segmentoDaFaceAggiunti.Contains((lPB, lPA)) Then
                'Scarta TUTTI gli elementi della lista che soddisfano il predicato “Rimuovi se…”.
                segmentoDaFaceAggiunti.RemoveAll(Function(seg) seg.Equals((lPA, lPB)) OrElse seg.Equals((lPB, lPA)))

                'mi assicuro se lato NON va tolto che non lo inserisco piu, 

            End If

            ' Per ogni lato della face, verifico se conteneva lPA–lPB
            For j = 0 To loopFaceSemplice.Count - 1
                Dim fA As Point3D = loopFaceSemplice(j)
                Dim fB As Point3D = loopFaceSemplice((j + 1) Mod loopFaceSemplice.Count)

                ' A loopScelto edge counts as covered when both ends of some face edge lie on it;
                ' covered edges are not added.
                If PuntoSuSegmento3D(fA, lPA, lPB) AndAlso PuntoSuSegmento3D(fB, lPA, lPB) Then
                    faccPresente = True
                    Exit For
                End If

            Next

            ' Se il lato loopScelto non appartiene a nessun lato della Face, allora lo aggiungiamo
            ' In questo senso raggruppiamo i segmenti che sono colineari e continui,
            ' poiché in seguito RicostruisciLoopsDaSegmenti potrebbe non farlo,
            ' dato che segmenti orientati in senso opposto potrebbero confondere il layer di riconoscimento.
            If Not faccPresente Then AggiungiCoda(lPA, lPB)

        Next

        '------------------------------------------------------
        ' 5)   Ricostruisci loops dagli segmentoDaFaceAggiunti
        '------------------------------------------------------
        Dim loopsFace As List(Of List(Of Point3D)) = RicostruisciLoopsDaSegmenti(segmentoDaFaceAggiunti)
        If loopsFace Is Nothing OrElse loopsFace.Count = 0 Then Return Nothing

        'esistono motivi (segmenti lineari...) x cui alcuni X>=3 e<3
        '6) Flat e clean: rimuovo il punto di chiusura duplicato e i loop con meno di 3 punti
        Dim loopsFaceFlat As List(Of List(Of Point3D)) =
                loopsFace.
                Select(Function(l)
                           Dim copia As List(Of Point3D) = l.ToList()
                           ' Any repeated end point is dropped, and loops with fewer than 3 points
                           ' are discarded.
                           If copia.Count >= 2 AndAlso Distanza(copia(0), copia.Last()) < 0.00001F Then
                               copia.RemoveAt(copia.Count - 1)
                           End If
                           Return copia
                       End Function).
                Where(Function(l) l IsNot Nothing AndAlso l.Count >= 3).
                ToList()
        If loopsFaceFlat.Count = 0 Then Return Nothing

        ' Only loops for which VertCoplanari returns False go on, and below only those for which
        ' CurvilineoLoop2D returns False. If none remain, the result is Nothing.
        Dim loopsVpCord As List(Of List(Of Point3D)) =
                loopsFaceFlat.
                Where(Function(lp) lp.Any AndAlso
                     Not VertCoplanari(lp, 0.00001F)).
                ToList()
        If loopsVpCord.Count = 0 Then Return Nothing

        Dim loopsCurvilinei As List(Of List(Of Point3D)) =
            loopsVpCord.
            Where(Function(lp) lp.Any AndAlso
             Not CurvilineoLoop2D(lp, 0.00001F)).
             ToList()
        If loopsCurvilinei.Count = 0 Then Return Nothing

        Return loopsCurvilinei

    End Function

End Module

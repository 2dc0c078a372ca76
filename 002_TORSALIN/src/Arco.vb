Imports System.Drawing
Imports System.Xml.Serialization
Imports System.Drawing.Drawing2D
Imports TORSALIN.ModD3d25
Imports TORSALIN.ModOsnap

''' <summary>
''' Arc from Centro through PuntoInizio to PuntoFine. The two radii may differ, and the radius is
''' interpolated along the sweep, so the outline can be a spiral piece rather than a circular arc.
''' </summary>
Public Class Arco
    Implements IOggettoDraw

    Public Property ID As Integer Implements IOggettoDraw.ID
    Public Property IdOggettoPadre As Integer = -1 Implements IOggettoDraw.IdOggettoPadre
    Public Property ZOrder As Integer = 0 Implements IOggettoDraw.ZOrder
    Public Property Centro As Point3D = New Point3D(0, 0, 0)
    Public Property PuntoInizio As Point3D = New Point3D(0, 0, 0)
    Public Property PuntoFine As Point3D = New Point3D(0, 0, 0)
    Public Property TipoLinea As String = DCglobale.TipoLineaArchi
    Public Property ColoreLinea As Color = DCglobale.ColoreLineaArchi
    Public Property SpessoreLinea As Single = DCglobale.SpessoreLineaArchi
    Public Property Campitura As String = DCglobale.CampituraOggetti  'Campitura dell'arco
    Public Property ColoreRifObj As Color = DCglobale.ColoreFacceSuperiori Implements IOggettoDraw.ColoreRifObj ' colore riempimento dell'arco
    ''' <summary>Colore di riempimento dell'arco: è lo stesso valore di ColoreRifObj.</summary>
    Public Property ColoreRiempimento As Color
        Get
            Return ColoreRifObj
        End Get
        Set(value As Color)
            ColoreRifObj = value
        End Set
    End Property
    Public Property Immagine As String = DCglobale.ImmagineOggetti ' immagine di riempimento dell'arco
    Public Property Hide As Boolean = False Implements IOggettoDraw.Hide ' Indica se l'oggetto è nascosto
    Public Function GetBox3D() As Box3D Implements IOggettoDraw.GetBox3D
        ' Using the larger radius on every axis gives a cube that holds the arc in whatever plane
        ' it lies. It is not a tight box.
        Dim R As Double = Math.Max(Distanza(Centro, PuntoInizio), Distanza(Centro, PuntoFine))
        Return New Box3D(New Point3D(Centro.X - R, Centro.Y - R, Centro.Z - R),
                         New Point3D(Centro.X + R, Centro.Y + R, Centro.Z + R))
    End Function
    Public ReadOnly Property NParc As Integer
        Get
            ' The larger radius sets the sampling density.
            Dim r As Double = Math.Max(Distanza(Centro, PuntoFine), Distanza(Centro, PuntoInizio))
            Return NSuddivisioni(DCglobale, r)
        End Get
    End Property

    ''' <summary>
    ''' Fills the plane basis (u, v), the start angle and the signed sweep. Returns False when
    ''' either endpoint sits on the center, and the ByRef outputs then keep the values they were
    ''' passed with.
    ''' </summary>
    Private Function CalcolaBaseEAngoli(ByRef u As Vector3D, ByRef v As Vector3D,
                                        ByRef ang1 As Double, ByRef delta As Double,
                                        ByRef r1 As Double, ByRef r2 As Double) As Boolean
        ' Vettori dal centro ai vertici
        Dim w1 = New Vector3D(PuntoInizio.X - Centro.X, PuntoInizio.Y - Centro.Y, PuntoInizio.Z - Centro.Z)
        Dim w2 = New Vector3D(PuntoFine.X - Centro.X, PuntoFine.Y - Centro.Y, PuntoFine.Z - Centro.Z)

        r1 = w1.Length()
        r2 = w2.Length()
        If r1 = 0 OrElse r2 = 0 Then Return False

        'Se i due raggi hanno una direzione diversa, prendo come direzione in cui calcolare gli angoli la normale al piano
        'altrimenti prendo un asse di riferimento
        Dim nrm As Vector3D = Vector3D.Cross(w1, w2)
        ' Radii on one line through the center (same or opposite direction) give a zero cross
        ' product. The test is exact, so nearly collinear radii still use their own normal.
        If nrm.Length() = 0 Then
            'Se nrm è 0 vuol dire che sono paralleli quindi prendo l'asse Z (o Y se w1 è quasi parallelo a Z)
            nrm = New Vector3D(0, 0, 1)
            ' Z is swapped for Y when w1 lies within about 8 degrees of Z (|cos| > 0.99).
            If Math.Abs(Vector3D.Dot(nrm, w1.Normalize())) > 0.99 Then
                nrm = New Vector3D(0, 1, 0)
            End If
            ' Keep only the part of the reference axis orthogonal to w1, so the plane contains the radii.
            nrm = Vector3D.Cross(w1, Vector3D.Cross(nrm, w1))
        End If
        nrm = nrm.Normalize()
        ' Base nel piano ortogonale all'asse (normal nrm)
        Dim tmp As Vector3D = If(Math.Abs(nrm.X) < 0.9, New Vector3D(1, 0, 0), New Vector3D(0, 1, 0))
        Dim u0 As Vector3D = Vector3D.Cross(nrm, tmp).Normalize()       ' asse X locale del piano
        ' v0 = nrm x u0 makes u0 x v0 = nrm, so Atan2 angles grow counterclockwise about nrm. For
        ' non-collinear radii, with nrm = w1 x w2, the step from a1 to a2 is then the short way,
        ' below pi.
        Dim v0 As Vector3D = Vector3D.Cross(nrm, u0).Normalize()
        ' Proiezioni dei vettori centro→inizio / centro→fine sulla base (u0,v0)
        Dim s_u As Double = Vector3D.Dot(w1, u0)
        Dim s_v As Double = Vector3D.Dot(w1, v0)
        Dim e_u As Double = Vector3D.Dot(w2, u0)
        Dim e_v As Double = Vector3D.Dot(w2, v0)
        ' Angoli polari nel piano tra asse locale u0 e vettore centro→inizio/fine
        Dim a1 As Double = Math.Atan2(s_v, s_u)
        Dim a2 As Double = Math.Atan2(e_v, e_u)
        ' sweep CCW da a1 a a2  Anticipo la normalizzazione in 0-2pi
        Dim delta0 As Double = (a2 - a1)
        ' Example: a1 = 3, a2 = 1 gives -2, then 2pi - 2, about 4.28.
        If delta0 < 0 Then delta0 = delta0 + (2 * Math.PI) 'normalizzazione in 0-2pi
        If Math.Abs(delta0) < Math.PI Then delta0 = delta0 + (2 * Math.PI)
        delta0 = delta0 Mod (2 * Math.PI)          'Arco non multiplo del giro
        ' When u0.Y is negative the sweep becomes the complementary clockwise one ending at the
        ' same angle, e.g. pi/2 becomes -3pi/2.
        If u0.Y < 0 Then delta0 = -((2 * Math.PI) - delta0)
        delta0 = delta0 Mod (2 * Math.PI)
        ' Equal angles, for example both radii pointing the same way, yield a full turn instead of
        ' an empty arc.
        If delta0 = 0 Then delta0 = delta0 + (2 * Math.PI)    'Arco mai nullo

        u = u0
        v = v0
        ang1 = a1
        delta = delta0
        Return True
    End Function
    ''' <summary>
    ''' Returns n + 1 points from start to end, and n of 1 or less means NParc. Returns an empty
    ''' array when an endpoint coincides with the center.
    ''' </summary>
    Public Function Perimetro3D(Optional n As Integer = -1) As Point3D()
        If n <= 1 Then n = NParc
        ' Base del piano dell’arco e angoli polari dei due estremi
        Dim u0 As New Vector3D(0, 0, 0)
        Dim v0 As New Vector3D(0, 0, 0)
        Dim a1 As Double, delta As Double, r1 As Double, r2 As Double
        If Not CalcolaBaseEAngoli(u0, v0, a1, delta, r1, r2) Then Return Array.Empty(Of Point3D)()

        Dim pts(n) As Point3D
        For i As Integer = 0 To n
            ' t runs from 0 to 1, so point 0 has angle a1 and radius r1, and point n has angle a1
            ' + delta and radius r2. Example: n = 4 and delta = pi/2 give steps of pi/8.
            Dim t As Double = i / n
            Dim ang As Double = a1 + t * delta
            Dim rr As Double = r1 + (r2 - r1) * t            ' interpolazione del raggio
            ' Punto a raggio rr e angolo ang
            Dim px As Double = rr * (Math.Cos(ang) * u0.X + Math.Sin(ang) * v0.X)
            Dim py As Double = rr * (Math.Cos(ang) * u0.Y + Math.Sin(ang) * v0.Y)
            Dim pz As Double = rr * (Math.Cos(ang) * u0.Z + Math.Sin(ang) * v0.Z)
            pts(i) = New Point3D(Centro.X + px, Centro.Y + py, Centro.Z + pz)
        Next

        Return pts
    End Function
    ''' <summary>
    ''' Projection always uses the global draw context.
    ''' </summary>
    Public Function Perimetro2D(Optional n As Integer = -1) As PointF()
        If n <= 1 Then n = NParc
        Dim P3d As Point3D() = Perimetro3D(n)
        If P3d Is Nothing OrElse P3d.Length = 0 Then Return Array.Empty(Of PointF)()

        Dim Out(P3d.Length - 1) As PointF
        For i As Integer = 0 To P3d.Length - 1
            Out(i) = Proietta(Ruota3Dglobale(P3d(i), DCglobale), DCglobale)
        Next
        Return Out
    End Function
    Public Function Centro2D() As PointF
        Return Proietta(Ruota3Dglobale(Centro, DCglobale), DCglobale)
    End Function
    Public Function MouseDentroOVicino(px As Single, py As Single) As Boolean
        Dim P2d() As PointF = Perimetro2D(NParc)
        ' Fewer than two points leaves no segment to test, which covers the degenerate arc.
        If P2d Is Nothing OrElse P2d.Length < 2 Then Return False

        ' Chiudo artificialmente con il centro come primo punto
        Dim pC As PointF = Centro2D()
        ' Center first, then the arc points; the polygon closes back to the center, forming the
        ' pie sector.
        Dim tri As New List(Of PointF)(P2d.Length + 1)
        tri.Add(pC)
        tri.AddRange(P2d)

        ' 1) PIP nel settore centro + perimetro dell’arco
        Dim p As New PointF(px, py)
        If PointInPolygon2D(p, tri.ToArray(), 0.00001F) Then Return True

        ' 2) oppure vicino al perimetro dell'arco
        For i As Integer = 0 To P2d.Length - 2
            If DistanzaPuntoSegmento(p, P2d(i), P2d(i + 1)) <= SnapRadiusPx Then Return True
        Next
        Return False
    End Function
    ''' <summary>
    ''' Picks the allowed point (center, start or end) nearest the mouse in pixels, with no maximum
    ''' distance. A Nothing set returns not found.
    ''' </summary>
    Public Function SnapPreferitoNelSettore(px As Single, py As Single,
                                        allowed As HashSet(Of TipoOsnap)) _
                                        As (P As Point3D, Tipo As TipoOsnap, Trovato As Boolean)

        Dim pMouse As New PointF(px, py)

        ' Centro, inizio, fine in 2D
        Dim cC As PointF = Centro2D()
        Dim cI As PointF = Proietta(Ruota3Dglobale(PuntoInizio, DCglobale), DCglobale)
        Dim cF As PointF = Proietta(Ruota3Dglobale(PuntoFine, DCglobale), DCglobale)

        ' Candidato migliore e sua distanza (pixel)
        Dim bestP3 As Point3D = Nothing
        Dim bestTipo As TipoOsnap = TipoOsnap.Nessuno
        Dim bestD As Single = Single.MaxValue

        If allowed IsNot Nothing Then
            ' Centro
            If allowed.Contains(TipoOsnap.Centro) Then
                Dim d = Dist2D(pMouse, cC)
                ' The comparison is strict, so on a tie the earlier candidate stays: center before
                ' start before end.
                If d < bestD Then
                    bestD = d
                    bestP3 = Centro
                    bestTipo = TipoOsnap.Centro
                End If
            End If

            ' Inizio / Fine (accettati come InizioFine)
            If allowed.Contains(TipoOsnap.InizioFine) Then
                Dim d1 = Dist2D(pMouse, cI)
                If d1 < bestD Then
                    bestD = d1
                    bestP3 = PuntoInizio
                    bestTipo = TipoOsnap.InizioFine
                End If

                Dim d2 = Dist2D(pMouse, cF)
                If d2 < bestD Then
                    bestD = d2
                    bestP3 = PuntoFine
                    bestTipo = TipoOsnap.InizioFine
                End If
            End If
        End If

        If bestTipo = TipoOsnap.Nessuno Then
            Return (Nothing, TipoOsnap.Nessuno, False)
        Else
            Return (bestP3, bestTipo, True)
        End If
    End Function
    ''' <summary>
    ''' Returns a fill face (unless Campitura is "Trasparente") followed by an outline face. The
    ''' list is empty when an endpoint is on the center. Here only np of 0 or less falls back to
    ''' NParc, so np = 1 draws a single chord.
    ''' </summary>
    Public Function GeneraFacce(Optional np As Integer = -1) As List(Of Faccia3D) Implements IOggettoDraw.GeneraFacce
        Dim OutF As New List(Of Faccia3D)

        'Calcolo Base segmento e angoli
        Dim u0 As New Vector3D(0, 0, 0)
        Dim v0 As New Vector3D(0, 0, 0)
        Dim ang1 As Double, deltaA As Double, r1 As Double, r2 As Double
        If Not CalcolaBaseEAngoli(u0, v0, ang1, deltaA, r1, r2) Then Return OutF
        'Suddivisioni nel caso np non sia indicato
        If np <= 0 Then np = NParc
        'np minimo per l'analisi delle intersezioni
        Dim MostraIntersez As Boolean = ComandoDisegno.Descr.StartsWith("Taglia") _
                                    Or ComandoDisegno.Descr = "Mostra Intersezioni"
        ' While a cut command or "Mostra Intersezioni" is active, a selected arc gets at least 30
        ' subdivisions.
        If MostraIntersez AndAlso np < 30 AndAlso OggettiSelezionati.Contains(Me) Then np = 30

        Dim p3() As Point3D
        ReDim p3(np)
        ' Same sampling as Perimetro3D. Both loops must stay in step for the drawn outline and the
        ' hit test to match.
        For i As Integer = 0 To np
            Dim Tang As Double = i / np
            Dim tang2 As Double = ang1 + Tang * deltaA
            Dim rr As Double = r1 + (r2 - r1) * Tang            ' interpolazione del raggio
            ' Punto a raggio rr e angolo tang2
            Dim px As Double = rr * (Math.Cos(tang2) * u0.X + Math.Sin(tang2) * v0.X)
            Dim py As Double = rr * (Math.Cos(tang2) * u0.Y + Math.Sin(tang2) * v0.Y)
            Dim pz As Double = rr * (Math.Cos(tang2) * u0.Z + Math.Sin(tang2) * v0.Z)
            p3(i) = New Point3D(Centro.X + px, Centro.Y + py, Centro.Z + pz)
        Next
        'Faccia a campiture sulla superficie interna dell'arco
        If Campitura <> "Trasparente" Then
            'Faccia interna
            Dim ptsCampitura As Point3D() = {Centro}
            ' The fill polygon starts at Centro, so it covers the pie sector, not the segment cut
            ' off by the chord.
            ptsCampitura = ptsCampitura.Concat(p3).ToArray
            ' Transparent border with zero width: the outline comes only from the second face.
            OutF.Add(New Faccia3D(ptsCampitura) With {.Colore = ColoreRifObj, .Campitura = Campitura, .fileImmagine = Immagine, .ColBordo = Color.Transparent, .TipoTratteggio = "", .Spessore = 0, .mostraNascoste = True, .OggettoOrigine = Me, .IdOggetto = ID})
        End If

        'FACCIA: LINEE
        Dim ptsLinee As Point3D() = p3
        ' The outline face is the open arc polyline with no fill.
        OutF.Add(New Faccia3D(ptsLinee) With {.Colore = Color.Transparent, .Campitura = "Trasparente", .fileImmagine = "", .ColBordo = ColoreLinea, .TipoTratteggio = TipoLinea, .Spessore = SpessoreLinea, .mostraNascoste = True, .OggettoOrigine = Me, .IdOggetto = ID})
        Return OutF
    End Function
    ''' <summary>
    ''' Point3D members are changed in place, so every holder of these instances sees the move.
    ''' </summary>
    Public Sub Trasla(dx As Single, dy As Single, dz As Single) Implements IOggettoDraw.Trasla
        Centro.X += dx
        Centro.Y += dy
        Centro.Z += dz
        PuntoInizio.X += dx
        PuntoInizio.Y += dy
        PuntoInizio.Z += dz
        PuntoFine.X += dx
        PuntoFine.Y += dy
        PuntoFine.Z += dz
    End Sub
    Public Function CopiaTraslata(dx As Single, dy As Single, dz As Single, ouNames As HashSet(Of String), ocNames As HashSet(Of String)) As IOggettoDraw Implements IOggettoDraw.CopiaTraslata
        ' New Point3D instances keep the copy apart from this arc's points, which Trasla changes
        ' in place. ID, IdOggettoPadre and Hide keep their defaults.
        Return New Arco With {.Centro = New Point3D(Centro.X + dx, Centro.Y + dy, Centro.Z + dz), .PuntoInizio = New Point3D(PuntoInizio.X + dx, PuntoInizio.Y + dy, PuntoInizio.Z + dz), .PuntoFine = New Point3D(PuntoFine.X + dx, PuntoFine.Y + dy, PuntoFine.Z + dz), .TipoLinea = TipoLinea, .ColoreLinea = ColoreLinea, .SpessoreLinea = SpessoreLinea, .Campitura = Campitura, .ColoreRifObj = ColoreRifObj, .Immagine = Immagine, .ZOrder = ZOrder}
    End Function
End Class

Imports System.Drawing
Imports System.Drawing.Drawing2D

Partial Public Module ModD3d25

    ' Converte un oggetto (facce 3D già proiettate in DrawContext) in una regione 2D.
    ' Le coordinate sono quelle dei punti proiettati dopo la rotazione con gli angoli di DrawContext.

    Public Function CreaRegion2DdaOggetto(oggetto As IOggettoDraw, dc As DrawContext) As Region
        If oggetto Is Nothing Then Return Nothing

        Dim vertici3D As List(Of Point3D) = VerticiEsterniOggetto(oggetto)
        If vertici3D Is Nothing OrElse vertici3D.Count < 3 Then Return Nothing

        ' Points are projected without rotation, so the outer vertices must already be in rotated
        ' coordinates.
        Dim punti2D As List(Of PointF) = vertici3D.Select(Function(p) Proietta(p, dc)).ToList()
        If punti2D.Count < 3 Then Return Nothing

        ' The region is the convex hull, so concave outlines are filled in.
        Dim hull As List(Of PointF) = ConvexHull2D(punti2D)
        If hull Is Nothing OrElse hull.Count < 3 Then Return Nothing

        Using gp As New GraphicsPath()
            gp.AddPolygon(hull.ToArray())
            Return New Region(gp)
        End Using

    End Function


    ' Riordina un loop in senso antiorario (CCW) usando l'area orientata 2D.
    Public Function NormalizzaLoopCCW(lp As List(Of Point3D), dc As DrawContext) As List(Of Point3D)
        If lp Is Nothing OrElse lp.Count < 3 Then Return lp
        ' Orientation is judged on the projected points, where Proietta negates Y, so the sense is
        ' mirrored relative to the input XY plane.
        Dim area2D As Double = AreaPoligono2D(lp.Select(Function(pt) Proietta(pt, dc)).ToArray)
        If area2D < 0 Then
            ' Only a reversed copy is new. Otherwise the same list instance is returned.
            Dim loopCW As List(Of Point3D) = lp.ToList
            loopCW.Reverse()
            Return loopCW
        End If
        Return lp
    End Function

    ''' <summary>
    ''' fattore 0 keeps the colour, 1 gives black, and alpha is kept. CInt rounds half to even: 201
    ''' at 0.5 gives 100.
    ''' </summary>
    Public Function ScurisciColore(c As Color, fattore As Double) As Color
        fattore = Math.Max(0, Math.Min(1, fattore))
        Dim r As Integer = CInt(c.R * (1 - fattore))
        Dim g As Integer = CInt(c.G * (1 - fattore))
        Dim b As Integer = CInt(c.B * (1 - fattore))
        Return Color.FromArgb(CInt(c.A), r, g, b)
    End Function

    ''' <summary>
    ''' Each channel moves toward 255. A channel of 100 at 0.5 gives 177.5, which rounds to 178.
    ''' </summary>
    Public Function SchiarisciColore(c As Color, fattore As Double) As Color
        ' Clamp fattore tra 0 e 1
        fattore = Math.Max(0, Math.Min(1, fattore))

        ' Calcola la componente schiarita rispetto al bianco
        Dim r As Integer = CInt(c.R + (255 - c.R) * fattore)
        Dim g As Integer = CInt(c.G + (255 - c.G) * fattore)
        Dim b As Integer = CInt(c.B + (255 - c.B) * fattore)

        ' Clamp per sicurezza
        r = Math.Min(255, r)
        g = Math.Min(255, g)
        b = Math.Min(255, b)

        Return Color.FromArgb(CInt(c.A), r, g, b)
    End Function


    ' Funzione per ruotare un punto 3D intorno al centro (notare ruotazione in senso antiorario)
    Public Function Ruota3Dglobale(p As Point3D, DC As DrawContext) As Point3D

        ' Converti angoli da gradi a radianti
        Dim radX = DC.angRotX * Math.PI / 180
        Dim radY = DC.angRotY * Math.PI / 180
        Dim radZ = DC.angRotZ * Math.PI / 180

        Return Ruota3Dzxy(p, radX, radY, radZ)

    End Function

    ''' <summary>
    ''' The order here is X, then Y, then Z, unlike the Z, X, Y order of Ruota3Dglobale. Rotations
    ''' do not commute, so swapping the two gives different points.
    ''' </summary>
    Public Function Ruota3Dlocale(p As Point3D, alfa As Double, beta As Double, gamma As Double) As Point3D
        ' Converti angoli da gradi a radianti
        Dim radX = alfa * Math.PI / 180
        Dim radY = beta * Math.PI / 180
        Dim radZ = gamma * Math.PI / 180
        Return Ruota3Dxyz(p, radX, radY, radZ)
    End Function

    ''' <summary>
    ''' Each axis rotation uses the output of the previous one. Any error is swallowed and gives
    ''' Nothing, which Proietta maps to (0, 0).
    ''' </summary>
    Public Function Ruota3Dzxy(p As Point3D, radX As Double, radY As Double, radZ As Double) As Point3D
        ' Calcolo della ruotazione asse Z (^ verticale schermo)
        If IsNothing(p) Then Return Nothing
        Try
            Dim x = p.X
            Dim y = p.Y
            Dim z = p.Z

            ' Rotazione attorno all'asse Z
            Dim x1 = x * Math.Cos(radZ) - y * Math.Sin(radZ)
            Dim y1 = x * Math.Sin(radZ) + y * Math.Cos(radZ)
            Dim z1 = z

            ' Rotazione attorno all'asse X (---> orizzontale schermo) 
            Dim x2 = x1
            Dim y2 = y1 * Math.Cos(radX) - z1 * Math.Sin(radX)
            Dim z2 = y1 * Math.Sin(radX) + z1 * Math.Cos(radX)

            ' Rotazione attorno all'asse Y 
            Dim x3 = x2 * Math.Cos(radY) + z2 * Math.Sin(radY)
            Dim y3 = y2
            Dim z3 = -x2 * Math.Sin(radY) + z2 * Math.Cos(radY)

            Return New Point3D(x3, y3, z3)
        Catch ex As Exception
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Unlike Ruota3Dzxy there is no Nothing check, so p must not be Nothing.
    ''' </summary>
    Public Function Ruota3Dxyz(p As Point3D, radX As Double, radY As Double, radZ As Double) As Point3D

        Dim x = p.X
        Dim y = p.Y
        Dim z = p.Z

        ' Rotazione attorno all'asse X (---> orizzontale schermo)
        Dim x1 = x
        Dim y1 = y * Math.Cos(radX) - z * Math.Sin(radX)
        Dim z1 = y * Math.Sin(radX) + z * Math.Cos(radX)

        ' Rotazione attorno all'asse Y 
        Dim x2 = x1 * Math.Cos(radY) + z1 * Math.Sin(radY)
        Dim y2 = y1
        Dim z2 = -x1 * Math.Sin(radY) + z1 * Math.Cos(radY)

        ' Rotazione attorno all'asse Z (^ verticale schermo)
        Dim x3 = x2 * Math.Cos(radZ) - y2 * Math.Sin(radZ)
        Dim y3 = x2 * Math.Sin(radZ) + y2 * Math.Cos(radZ)
        Dim z3 = z2

        Return New Point3D(x3, y3, z3)
    End Function


    ''' <summary>
    ''' This is an orthographic projection: Z is dropped and Y is negated because screen Y grows
    ''' downward. A Nothing point maps to the top-left corner, not to (X0, Y0).
    ''' </summary>
    Public Function Proietta(p As Point3D, DC As DrawContext) As PointF

        'Proietta il punto 3D sul piano 2D
        If IsNothing(p) Then Return New PointF(0, 0)

        ' With X0=400, Y0=300, percZoom 2 and p=(10,5,z), the result is (420, 290).
        Dim x = DC.X0 + p.X * DC.percZoom
        Dim y = DC.Y0 - p.Y * DC.percZoom

        Return New PointF(x, y)

    End Function


    Public Sub ProiettaFacce(lista As ICollection(Of Faccia3D), facce As IEnumerable(Of Faccia3D), DC As DrawContext)
        Dim direzioneLuce As Vector3D = New Vector3D(0, 0, 1) ' Direzione della luce

        For Each f As Faccia3D In facce

            ' Faces with no points are skipped and not added to lista.
            If f IsNot Nothing AndAlso f.Punti3D IsNot Nothing AndAlso f.Punti3D.Length <> 0 Then

                ' Ruota i punti della faccia
                Dim rotatedPoints() As Point3D = f.Punti3D.Select(Function(p) Ruota3Dglobale(p, DC)).ToArray()

                ' Proietta l'array di Point3D in PointF
                f.Punti2D = rotatedPoints.Select(Function(p) Proietta(p, DC)).ToArray()

                ' Calcola il centro della faccia (utile per il painter's algorithm)
                f.MediaX = rotatedPoints.Average(Function(p) p.X)
                f.MediaY = rotatedPoints.Average(Function(p) p.Y)
                f.MediaZ = rotatedPoints.Average(Function(p) p.Z)

                ' Calcola vettore normale alla faccia
                Dim Normale As Vector3D = CalcolaNormale(rotatedPoints)

                'Se oggetto è una linea o superficie o Poliedro e se i punti 3D non seguono il senso orario allora inverti la normale
                If TypeOf f.OggettoOrigine Is Linea _
                OrElse TypeOf f.OggettoOrigine Is Superficie _
                OrElse TypeOf f.OggettoOrigine Is Poliedro Then
                    ' IsOrario3D is evaluated on the unrotated Punti3D, while the normal comes
                    ' from the rotated points. The flip applies only to Linea, Superficie and
                    ' Poliedro faces.
                    If Not IsOrario3D(f.Punti3D) Then
                        Normale = -Normale
                    End If

                End If

                ' Calcola prodotto scalare con la direzione della luce: < 0 --->> VISIBILE, >0 ---> INVISIBILE
                f.Visibile = Vector3D.Dot(Normale, direzioneLuce) < 0

                ' Faces are added whether visible or not, so consumers must check Visibile. Faces
                ' are updated in place, and adding to a HashSet drops repeats of the same face.
                lista.Add(f)

            End If
        Next

    End Sub

    Public Sub DisegnaAssi(origine As Point3D, lAssi As Single, DC As DrawContext)
        ' VB bounds are inclusive, so this declares four elements, 0 to 3.
        Dim Assi(3) As Point3D
        Assi(0) = origine
        Assi(1) = New Point3D(origine.X + lAssi, origine.Y, origine.Z)
        Assi(2) = New Point3D(origine.X, origine.Y + lAssi, origine.Z)
        Assi(3) = New Point3D(origine.X, origine.Y, origine.Z + lAssi)


        ' Above zoom 5 the axis endpoints in Assi were already built from the full lAssi, so the
        ' cylinders keep full length. Only the radii, cones and labels use the third. With lAssi
        ' 30, a cylinder runs to 30 with radius 0.3 and its cone tip sits at 33.
        If DC.percZoom > 5 Then
            lAssi = lAssi / 3
            ' Spessori proporzionali
            Dim raggioCilindro As Single = 0.03 * lAssi
            Dim raggioCono As Single = 0.1 * lAssi

            ' Punti finali dei coni
            Dim ConoPts(2) As Point3D
            ConoPts(0) = New Point3D(Assi(1).X + 0.3 * lAssi, Assi(1).Y, Assi(1).Z)
            ConoPts(1) = New Point3D(Assi(2).X, Assi(2).Y + 0.3 * lAssi, Assi(2).Z)
            ConoPts(2) = New Point3D(Assi(3).X, Assi(3).Y, Assi(3).Z + 0.3 * lAssi)

            ' Raccolta delle facce
            Dim FacceSolide As New HashSet(Of Faccia3D)

            ' Cilindri (fuso centrale)
            Dim cilindri As New List(Of Cilindro) From {
                New Cilindro With {.Punto1 = Assi(0), .Punto2 = Assi(1), .Raggio = raggioCilindro, .ColoreBaseInferiore = Color.Black, .ColoreBaseSuperiore = Color.Red, .ColoreRifObj = Color.Red},
                New Cilindro With {.Punto1 = Assi(0), .Punto2 = Assi(2), .Raggio = raggioCilindro, .ColoreBaseInferiore = Color.Black, .ColoreBaseSuperiore = Color.Green, .ColoreRifObj = Color.Green},
                New Cilindro With {.Punto1 = Assi(0), .Punto2 = Assi(3), .Raggio = raggioCilindro, .ColoreBaseInferiore = Color.Black, .ColoreBaseSuperiore = Color.Blue, .ColoreRifObj = Color.Blue}
            }

            ' Every face is filled at alpha 100 without checking Visibile or sorting by depth, so
            ' hidden faces show through.
            Proiettafacce(FacceSolide, cilindri.SelectMany(Function(c) c.GeneraFacce(-1)), DC)

            ' Coni (punte)
            Dim coni As New List(Of Cono) From {
                New Cono With {.CentroBase = Assi(1), .Vertice = ConoPts(0), .Raggio = raggioCono, .ColoreBase = Color.Red, .ColoreRifObj = Color.Red},
                New Cono With {.CentroBase = Assi(2), .Vertice = ConoPts(1), .Raggio = raggioCono, .ColoreBase = Color.Green, .ColoreRifObj = Color.Green},
                New Cono With {.CentroBase = Assi(3), .Vertice = ConoPts(2), .Raggio = raggioCono, .ColoreBase = Color.Blue, .ColoreRifObj = Color.Blue}
            }

            Proiettafacce(FacceSolide, coni.SelectMany(Function(c) c.GeneraFacce(-1)), DC)

            ' === Visualizzazione riempita ===
            For Each face In FacceSolide
                Using br As New SolidBrush(Color.FromArgb(100, face.Colore))
                    DC.Output.FillPolygon(br, face.Punti2D)
                End Using
            Next

            ' === Etichette XYZ ===
            Dim ZoomFaktor As Single = DC.percZoom

            ' Font size is 3 * lAssi * zoom / 10. With lAssi 10 and zoom 20 that is 60, and zoom
            ' is capped at 80000.
            If DC.percZoom > 80000 Then ZoomFaktor = 80000

            ' Font throws for a non-positive or out-of-range size. The exception is swallowed, so
            ' the labels are simply not drawn.
            Try
                Using font = New Font("Arial", 3 * lAssi * ZoomFaktor / 10)
                    ' Tips end at 3.3 * the reduced lAssi, and labels at 3.5 sit just beyond them.
                    DC.Output.DrawString("X", font, Brushes.Red, Proietta(Ruota3Dglobale(New Point3D(origine.X + 3.5 * lAssi,
                                                                        origine.Y + 0.1 * lAssi,
                                                                        origine.Z + 0.1 * lAssi), DC), DC))
                    DC.Output.DrawString("Y", font, Brushes.Green, Proietta(Ruota3Dglobale(New Point3D(origine.X + 0.1 * lAssi,
                                                                        origine.Y + 3.5 * lAssi + 0.2,
                                                                        origine.Z + 0.1 * lAssi), DC), DC))
                    DC.Output.DrawString("Z", font, Brushes.Blue, Proietta(Ruota3Dglobale(New Point3D(origine.X + 0.1 * lAssi,
                                                                        origine.Y + 0.1 * lAssi,
                                                                        origine.Z + 3.5 * lAssi + 0.2), DC), DC))
                End Using

            Catch ex As Exception
            End Try
        Else
            ' zoom da 5 a 0.01 
            Dim Nero As Pen = Pens.Black
            ' Pens.Black is a shared system pen, so it is not wrapped in Using or disposed.
            DC.Output.DrawLine(Nero, Proietta(Ruota3Dglobale(origine, DC), DC), Proietta(Ruota3Dglobale(Assi(1), DC), DC))
            DC.Output.DrawLine(Nero, Proietta(Ruota3Dglobale(origine, DC), DC), Proietta(Ruota3Dglobale(Assi(2), DC), DC))
            DC.Output.DrawLine(Nero, Proietta(Ruota3Dglobale(origine, DC), DC), Proietta(Ruota3Dglobale(Assi(3), DC), DC))
        End If

    End Sub

    ' Disegna una griglia quadrata sul piano Z
    ' L'uso di decimal evita l'accumulo di errori floating-point:
    ' la griglia è disegnata a multipli numericamente precisi del passo,
    ' MAI valori come 2.9999998, 3.0000001, ecc.
    Public Sub DisegnaGrigliaPianoZ(DC As DrawContext)

        ' CDec throws OverflowException for NaN or values outside the Decimal range.
        Dim xMinD As Decimal = CDec(DC.xGridMin)
        Dim xMaxD As Decimal = CDec(DC.xGridMax)
        Dim yMinD As Decimal = CDec(DC.yGridMin)
        Dim yMaxD As Decimal = CDec(DC.yGridMax)
        Dim zGridD As Decimal = CDec(DC.zGrid)
        Dim passoD As Decimal = CDec(DC.passoGrid)

        If passoD <= 0 Then passoD = 1D

        ' Densità massima: se la griglia è troppo fitta (più di 200 passi sullo schermo)
        ' il passo raddoppia con precisione decimale.
        Dim larghezzaAttuale As Double = (DC.area.Width / (Convert.ToDouble(passoD) * Math.Max(DC.percZoom, 0.0001F)))
        Dim altezzaAttuale As Double = DC.area.Height / (Convert.ToDouble(passoD) * Math.Max(DC.percZoom, 0.0001F))
        If larghezzaAttuale > 200 OrElse altezzaAttuale > 200 Then
            Do
                passoD += passoD
                larghezzaAttuale = DC.area.Width / (Convert.ToDouble(passoD) * Math.Max(DC.percZoom, 0.0001F))
                altezzaAttuale = DC.area.Height / (Convert.ToDouble(passoD) * Math.Max(DC.percZoom, 0.0001F))
            Loop While (larghezzaAttuale > 200 OrElse altezzaAttuale > 200)
        End If

        ' snap ai multipli interi del passo in decimal (confronto esatto tra decimal)
        xMinD = Math.Floor(xMinD / passoD) * passoD
        yMinD = Math.Floor(yMinD / passoD) * passoD
        xMaxD = Math.Ceiling(xMaxD / passoD) * passoD
        yMaxD = Math.Ceiling(yMaxD / passoD) * passoD

        Dim visCpuBox As RectangleF = DC.Output.VisibleClipBounds
        ' An empty VisibleClipBounds falls back to the whole drawing area.
        If visCpuBox.IsEmpty Then visCpuBox = New RectangleF(0, 0, DC.area.Width, DC.area.Height)

        Using pen0 As New Pen(DC.Colore0Grid)
            Using pen1 As New Pen(DC.ColoreGrid)

                ' PASSO 1 - linee verticali
                Dim passoD2 As Double = Convert.ToDouble(passoD)
                Dim iMinV As Integer = CInt(Math.Ceiling(Convert.ToDouble(xMinD) / passoD2))
                Dim iMaxV As Integer = CInt(Math.Floor(Convert.ToDouble(xMaxD) / passoD2))
                For i As Integer = iMinV To iMaxV
                    ' Each x is i times the step rather than an accumulated sum, so the error does
                    ' not grow along the grid. Index 0 is the x=0 line and gets pen0.
                    Dim xV As Single = CSng(i * passoD2)
                    Dim p0 As PointF = Proietta(Ruota3Dglobale(New Point3D(xV, Convert.ToSingle(yMinD), Convert.ToSingle(zGridD)), DC), DC)
                    Dim p1 As PointF = Proietta(Ruota3Dglobale(New Point3D(xV, Convert.ToSingle(yMaxD), Convert.ToSingle(zGridD)), DC), DC)
                    If SegmentoIntersecaRettangolo(p0, p1, visCpuBox) Then
                        DC.Output.DrawLine(If(i = 0, pen0, pen1), p0, p1)
                    End If
                Next

                ' PASSO 2 - linee orizzontali
                Dim iMinO As Integer = CInt(Math.Ceiling(Convert.ToDouble(yMinD) / passoD2))
                Dim iMaxO As Integer = CInt(Math.Floor(Convert.ToDouble(yMaxD) / passoD2))
                For j As Integer = iMinO To iMaxO
                    Dim yH As Single = CSng(j * passoD2)
                    Dim p0 As PointF = Proietta(Ruota3Dglobale(New Point3D(Convert.ToSingle(xMinD), yH, Convert.ToSingle(zGridD)), DC), DC)
                    Dim p1 As PointF = Proietta(Ruota3Dglobale(New Point3D(Convert.ToSingle(xMaxD), yH, Convert.ToSingle(zGridD)), DC), DC)
                    If SegmentoIntersecaRettangolo(p0, p1, visCpuBox) Then
                        DC.Output.DrawLine(If(j = 0, pen0, pen1), p0, p1)
                    End If
                Next

            End Using
        End Using

        ' A small cross at the origin, ±0.1 world units, so its size on screen scales with zoom.
        Dim puntiCasual(5) As Point3D
        puntiCasual(0) = New Point3D(-0.1F, 0, Convert.ToSingle(zGridD))
        puntiCasual(1) = New Point3D(0.1F, 0, Convert.ToSingle(zGridD))
        puntiCasual(2) = New Point3D(0, 0.1F, Convert.ToSingle(zGridD))
        puntiCasual(3) = New Point3D(0, -0.1F, Convert.ToSingle(zGridD))

        ' Punti sopra e sotto la griglia per il segmento lungo Z
        puntiCasual(4) = New Point3D(0, 0, Convert.ToSingle(zGridD - 0.1D))
        puntiCasual(5) = New Point3D(0, 0, Convert.ToSingle(zGridD + 0.1D))

        Using pen As New Pen(Color.Black)
            ' Assi X, Y, Z
            Dim pAsseX1 As PointF = Proietta(Ruota3Dglobale(puntiCasual(0), DC), DC)
            Dim pAsseX2 As PointF = Proietta(Ruota3Dglobale(puntiCasual(1), DC), DC)
            Dim pAsseY1 As PointF = Proietta(Ruota3Dglobale(puntiCasual(2), DC), DC)
            Dim pAsseY2 As PointF = Proietta(Ruota3Dglobale(puntiCasual(3), DC), DC)
            Dim pAsseZ1 As PointF = Proietta(Ruota3Dglobale(puntiCasual(4), DC), DC)
            Dim pAsseZ2 As PointF = Proietta(Ruota3Dglobale(puntiCasual(5), DC), DC)

            DC.Output.DrawLine(pen, pAsseX1, pAsseX2)
            DC.Output.DrawLine(pen, pAsseY1, pAsseY2)
            DC.Output.DrawLine(pen, pAsseZ1, pAsseZ2)

        End Using

    End Sub

    ' Verifica se le coordinate di un PointF sono numeri reali finiti
    Private Function IsFinitePoint(p As PointF) As Boolean
        Return (Not Single.IsNaN(p.X)) AndAlso (Not Single.IsNaN(p.Y)) AndAlso
               (Not Single.IsInfinity(p.X)) AndAlso (Not Single.IsInfinity(p.Y))
    End Function

    ' Algoritmo Liang-Barsky: verifica se il segmento p0-p1 interseca il rettangolo r.
    ' Usato per scartare le linee della griglia che cadono interamente
    ' fuori dall'area visibile prima di chiamare DrawLine.
    Private Function SegmentoIntersecaRettangolo(p0 As PointF, p1 As PointF, r As RectangleF) As Boolean
        ' Check difensivo: scarta coordinate non finite (NaN/Infinity).
        If Not IsFinitePoint(p0) OrElse Not IsFinitePoint(p1) Then Return False
        Dim x0 As Single = p0.X, y0 As Single = p0.Y
        Dim x1 As Single = p1.X, y1 As Single = p1.Y
        Dim dx As Single = x1 - x0, dy As Single = y1 - y0

        ' Early-out: bounding box del segmento fuori dal rettangolo
        Dim minX As Single = Math.Min(x0, x1), maxX As Single = Math.Max(x0, x1)
        Dim minY As Single = Math.Min(y0, y1), maxY As Single = Math.Max(y0, y1)
        If maxX < r.Left OrElse minX > r.Right OrElse
           maxY < r.Top OrElse minY > r.Bottom Then Return False

        ' Liang-Barsky clip parametrico
        Dim p() As Single = {-dx, dx, -dy, dy}
        Dim q() As Single = {x0 - r.Left, r.Right - x0, y0 - r.Top, r.Bottom - y0}
        Dim t0 As Single = 0.0F, t1 As Single = 1.0F
        For i As Integer = 0 To 3
            If p(i) = 0.0F Then
                If q(i) < 0.0F Then Return False ' parallelo e fuori: scarta
            Else
                Dim tc As Single = q(i) / p(i)
                ' An entering edge raises t0 and a leaving edge lowers t1. The segment misses once
                ' t0 would pass t1.
                If p(i) < 0.0F Then
                    If tc > t1 Then Return False
                    If tc > t0 Then t0 = tc
                Else
                    If tc < t0 Then Return False
                    If tc < t1 Then t1 = tc
                End If
            End If
        Next
        ' A zero-length segment inside the rectangle also counts as intersecting.
        Return True
    End Function

    ''' <summary>
    ''' An unknown or Nothing tipoTratto gives a solid pen. The caller owns and disposes the pen.
    ''' </summary>
    Public Function CreaPen(colore As Color, spessore As Single, tipoTratto As String) As Pen

        Dim Pen As New Pen(colore, spessore)

        Select Case tipoTratto

            Case "Tratteggiata"
                Pen.DashStyle = Drawing2D.DashStyle.Dash ' Oppure puoi usare .Custom se vuoi un tratteggio specifico
            Case "Punteggiata"
                Pen.DashStyle = Drawing2D.DashStyle.Dot
            Case "Tratto-Punto"
                Pen.DashStyle = Drawing2D.DashStyle.DashDot
            Case "Semitrasparente"
                ' Semitrasparente uses alpha 100 of 255 and keeps a solid style.
                Pen.Color = Color.FromArgb(100, colore)


        End Select

        Return Pen

    End Function

    ''' <summary>
    ''' An empty array makes Min throw InvalidOperationException.
    ''' </summary>
    Public Function BoundingBox(punti() As PointF) As RectangleF

        Dim minX = punti.Min(Function(p) p.X)
        Dim maxX = punti.Max(Function(p) p.X)
        Dim minY = punti.Min(Function(p) p.Y)
        Dim maxY = punti.Max(Function(p) p.Y)

        Return RectangleF.FromLTRB(minX, minY, maxX, maxY)

    End Function

    ' Aggiorna gli oggetti selezionabili per snap
    ' leggendo direttamente dalle facce visibili
    Public Sub AggiornaOggettiPerSnapDaFacce()
        ' FacceVisibili must be assigned before this runs. Distinct keeps the first object of each
        ' group that ObjTipoIdComparer treats as equal.
        ModOsnap.OggettiPerSnapCorrenti =
            (From f In FacceVisibili
             Where f IsNot Nothing AndAlso f.OggettoOrigine IsNot Nothing
             Select f.OggettoOrigine).Distinct(ObjTipoIdComparer.Instance).ToList()
    End Sub

    ' Sposta un punto 3D di un vettore
    Public Function Trasla(p As Point3D, v As Vector3D) As Point3D
        Return New Point3D(p.X + v.X, p.Y + v.Y, p.Z + v.Z)
    End Function

    'Calcola media distanze
    Public Function CalcolaMediaDistanze(punti() As Point3D) As Single
        ' The loop is closed, so the last point links back to the first. A square of side 2 gives
        ' 8 / 4 = 2, and two points give d, since both directions are counted.
        If punti.Length < 2 Then Return 1 ' fallback arbitrario

        Dim somma = 0.0!
        For i = 0 To punti.Length - 1
            Dim p1 = punti(i)
            Dim p2 = punti((i + 1) Mod punti.Length) ' chiudi l'anello
            Dim d = CSng(Math.Sqrt((p2.X - p1.X) ^ 2 + (p2.Y - p1.Y) ^ 2 + (p2.Z - p1.Z) ^ 2))
            somma += d
        Next
        Return somma / punti.Length
    End Function


    ' Disegna un prisma 3D "virtuale" a partire da due punti e uno spessore.
    Public Sub DisegnaLinea(f As Faccia3D, coloreLinea As Color, DC As DrawContext, Optional SpostX As Single = 0, Optional SpostY As Single = 0)

        ' At least two points are required, and only the first two are used. With Spessore ≤ 0 the
        ' precomputed Punti2D is drawn and SpostX/SpostY are ignored.
        Dim p1 = f.Punti3D(0)
        Dim p2 = f.Punti3D(1)
        Dim Spessore As Single = f.Spessore

        If Spessore > 0 Then

            ' Vettore asse del prisma
            Dim AsseX As Double = p2.X - p1.X
            Dim AsseY As Double = p2.Y - p1.Y
            Dim AsseZ As Double = p2.Z - p1.Z
            Dim AssePrisma As New Vector3D(AsseX, AsseY, AsseZ)

            ' Vettore perpendicolare all'asse del segmento: prima i casi in cui
            ' l'asse giace in un piano coordinato, poi il prodotto vettoriale
            ' con l'asse Z globale (o X globale) per evitare facce degeneri.
            Dim vPerp As Vector3D

            If Math.Abs(AsseZ) < 0.0001 Then
                ' Segmento nel piano XY: perpendicolare nel piano XY
                vPerp = New Vector3D(-AssePrisma.Y, AssePrisma.X, 0)

            ElseIf Math.Abs(AsseX) < 0.0001 Then
                ' Segmento nel piano YZ: perpendicolare nel piano YZ
                vPerp = New Vector3D(0, -AssePrisma.Z, AssePrisma.Y)

            ElseIf Math.Abs(AsseY) < 0.0001 Then
                ' Segmento nel piano XZ: perpendicolare nel piano XZ
                vPerp = New Vector3D(-AssePrisma.Z, 0, AssePrisma.X)

            Else
                ' Caso generico: calcolo del prodotto vettoriale con Z globale (0,0,1)
                ' Se il risultato è nullo, fallback su X globale.
                vPerp = Vector3D.Cross(AssePrisma, New Vector3D(0, 0, 1))
                If vPerp.Magnitude < 1E-05 Then
                    ' Fallback: prodotto vettoriale con X globale
                    vPerp = Vector3D.Cross(AssePrisma, New Vector3D(1, 0, 0))
                End If
            End If


            ' Normalizza il vettore perpendicolare
            vPerp = vPerp.Normalize

            ' Calcola spostamenti ai vertici
            Dim v_offset As Vector3D = vPerp * (Spessore / 2)

            'Vertici base prisma (rotati)
            Dim LatoPoligono(3) As Point3D
            ' The order p1+, p2+, p2-, p1- keeps the quadrilateral from crossing itself.
            LatoPoligono(0) = Ruota3Dglobale(p1 + v_offset, DC)
            LatoPoligono(1) = Ruota3Dglobale(p2 + v_offset, DC)
            LatoPoligono(2) = Ruota3Dglobale(p2 - v_offset, DC)
            LatoPoligono(3) = Ruota3Dglobale(p1 - v_offset, DC)

            ' Prospettive 2D dei vertici
            Dim puntiProspettici(LatoPoligono.Length - 1) As PointF
            For i As Integer = 0 To puntiProspettici.Length - 1
                puntiProspettici(i) = Proietta(LatoPoligono(i), DC)
                ' The shift is applied in screen pixels after projection.
                puntiProspettici(i) = New PointF(puntiProspettici(i).X + SpostX, puntiProspettici(i).Y + SpostY)
            Next

            ' --- Disegna la superficie riempita ---
            Using fill As New SolidBrush(coloreLinea)
                DC.Output.FillPolygon(fill, puntiProspettici)
            End Using

            ' --- Disegna il bordo ---
            Using Pen = CreaPen(coloreLinea, 0, f.TipoTratteggio)
                DC.Output.DrawPolygon(Pen, puntiProspettici)
            End Using

        Else
            Using Pen = CreaPen(coloreLinea, 0, f.TipoTratteggio)
                DC.Output.DrawLine(Pen, f.Punti2D(0), f.Punti2D(1))
            End Using

        End If

    End Sub
End Module

' Draws a linear dimension between two 3D points and supplies helpers for the same viewport: curve
' subdivision count, a light position from view angles, screen-to-world picking, color brightness
' and darkness tests, and face winding. DisegnaQuota and InvertiCoordinate both use the view state
' carried by a DrawContext, namely the zoom, screen origin, rotation angles and view type.
' DisegnaQuota passes every 3D point through Ruota3Dglobale and then Proietta before drawing in
' pixels. InvertiCoordinate goes the other way, from a pixel to a world point, by rebuilding the
' rotation matrix from the global context's angles.
Imports System.Drawing
Imports System.Drawing.Imaging

Partial Module ModD3d25

    ''' <summary>
    ''' World units per font point, used to give dimension text a height in world space; the 8.25 pt
    ''' default font becomes 8.25 × 0.005 = 0.04125 world units tall.
    ''' </summary>
    Public Const K_WORLD_PER_POINT As Single = 0.005

    ' Font used for quotas that have no font of their own.
    Private ReadOnly FontQuotaPredefinito As New Font("Arial", 8.25)

    ''' <summary>
    ''' Builds every piece in world space, projects each one, and then draws in pixels. The pieces
    ''' are the dimension line with a gap for the text, a perpendicular tick at each end, a
    ''' terminator chosen by q.Stile, and the text rotated along the projected line. The Graphics
    ''' transform is restored before the method returns. A null quota, context or output surface
    ''' draws nothing.
    ''' </summary>
    Public Sub DisegnaQuota(q As Quota, DC As DrawContext, Optional evidenziaBordo As Boolean = False)
        If q Is Nothing OrElse DC Is Nothing OrElse DC.Output Is Nothing Then Exit Sub
        Dim g As Graphics = DC.Output

        Dim p1 As Point3D = q.Punto1
        Dim p2 As Point3D = q.Punto2
        Dim PP1 = Proietta(Ruota3Dglobale(p1, DC), DC)
        Dim PP2 = Proietta(Ruota3Dglobale(p2, DC), DC)
        ' Orders the endpoints so that p1 projects at or left of p2. The text angle worked out
        ' later from PP01→PP02 then has a non-negative X delta, which keeps the text from being
        ' drawn upside down.
        If PP2.X < PP1.X Then
            p1 = q.Punto2
            p2 = q.Punto1
        End If
        Dim dx As Single = p2.X - p1.X
        Dim dy As Single = p2.Y - p1.Y
        Dim dz As Single = p2.Z - p1.Z
        Dim len As Single = CSng(Math.Sqrt(dx * dx + dy * dy + dz * dz))
        ' Coincident endpoints have no direction, so nothing is drawn. The division by len below
        ' would otherwise blow up.
        If len < 0.0001F Then Exit Sub
        ' Direzione normalizzata da p1 a p2
        Dim ux As Single = dx / len
        Dim uy As Single = dy / len
        Dim uz As Single = dz / len

        ' Vettore perpendicolare nel piano XY (per offset delle estremità)
        Dim vx As Single = -uy
        ' Rotating (ux,uy) by 90° in XY gives the direction for the end ticks and arrow widths.
        ' For a line along Z both ux and uy are 0, so vLen is 0 and the fallback (0,1,0) is used.
        Dim vy As Single = ux
        Dim vz As Single = 0
        Dim vLen As Single = CSng(Math.Sqrt(vx * vx + vy * vy + vz * vz))
        If vLen < 0.0001F Then
            vx = 0 : vy = 1 : vz = 0
        Else
            vx /= vLen : vy /= vLen : vz /= vLen
        End If

        Dim c As Color = If(evidenziaBordo, Color.Gold, q.Colore)
        ' Spessore delle linee
        Dim lw As Single = 1.0F


        ' ---- Unità dei simboli: metà della Dimensione della quota (minimo 0.01)
        Dim U As Single = If(q.Dimensione > 0.01F, 0.5 * q.Dimensione, 0.01F)

        ' ---- Impostazioni per il testo
        Dim txt As String = q.TestoQuota
        ' A blank text or a numeric zero is replaced by the true 3D distance, formatted to two
        ' decimals in the current culture. For example, (0,0,0)–(3,4,0) gives "5.00".
        If String.IsNullOrWhiteSpace(txt) OrElse (IsNumeric(txt) AndAlso CDbl(txt) = 0) Then
            txt = Distanza(q.Punto1, q.Punto2).ToString("0.00")
        End If

        Dim f As Font = If(q.Carattere, FontQuotaPredefinito)
        ' PR is the text height in world units. The default font gives PR = 0.04125.
        Dim PR As Single = f.SizeInPoints * K_WORLD_PER_POINT  '  coeff conversioni dim font
        Dim sf As StringFormat = StringFormat.GenericTypographic
        Dim origSw As Single, origSh As Single
        ' Measures the text on a throwaway 1×1 bitmap, because the target Graphics may carry a
        ' transform. Only the width-to-height ratio is kept.
        Using bmp As New Bitmap(1, 1)
            Using g2 As Graphics = Graphics.FromImage(bmp)
                Dim sz0 As SizeF = g2.MeasureString(txt, f, 0, sf)
                origSw = sz0.Width : origSh = sz0.Height
            End Using
        End Using
        If origSh <= 0.001F Then Exit Sub
        ' Scales the measured box so that its height equals PR, keeping the aspect ratio. If the
        ' text measures 30×12, scW = 30 × 0.04125 / 12 ≈ 0.103 world units.
        Dim ratio As Single = PR / origSh
        Dim scW As Single = origSw * ratio

        ' U sizes every symbol: with Dimensione 2, U = 1, so the line overshoots each endpoint by
        ' 0.7 and each tick reaches 1 on either side.
        Dim ew0 As Single = 0.7F * U   ' parte extra iniziale
        Dim ew1 As Single = 1 * U   ' estensione delle extralinee dal lato positivo
        Dim ew2 As Single = 1 * U     ' estensione delle extralinee dal lato negativo

        ' ---- GET TESTO
        ' Offset dal punto di inserimento del testo con notevole aggiunta sempre per l'estetica
        Dim textHalfWidth As Single = 0.5F * scW + 0.05
        ' The text gap is centred on the 3D midpoint and is half the scaled text width plus 0.05
        ' wide on each side.
        Dim pM As New Point3D((p1.X + p2.X) / 2, (p1.Y + p2.Y) / 2, (p1.Z + p2.Z) / 2)

        ' These points sit ew0 beyond each endpoint along the axis, so the dimension line runs a
        ' little past both ends.
        Dim pT01 As Point3D = New Point3D(p1.X - ux * EW0, p1.Y - uy * EW0, p1.Z - uz * EW0)
        Dim pT02 As Point3D = New Point3D(p2.X + ux * EW0, p2.Y + uy * EW0, p2.Z + uz * EW0)

        ' These are the edges of the gap left for the text. The line is drawn from pT01 to pI1_1
        ' and from pI1_2 to pT02.
        Dim pI1_1 As Point3D = New Point3D(pM.X - ux * textHalfWidth, pM.Y - uy * textHalfWidth, pM.Z - uz * textHalfWidth)
        Dim pI1_2 As Point3D = New Point3D(pM.X + ux * textHalfWidth, pM.Y + uy * textHalfWidth, pM.Z + uz * textHalfWidth)


        ' Offset perpendicolare: EW2 da un lato, EW1 dall'altro
        Dim pT21 As Point3D = New Point3D(p1.X - vx * EW2, p1.Y - vy * EW2, p1.Z - vz * EW2)
        Dim pT22 As Point3D = New Point3D(p1.X + vx * EW1, p1.Y + vy * EW1, p1.Z + vz * EW1)

        ' The end ticks run across the axis through each endpoint, from −ew2 to +ew1 along v.
        Dim pj1 As Point3D = New Point3D(p2.X - vx * EW2, p2.Y - vy * EW2, p2.Z - vz * EW2)
        Dim pj2 As Point3D = New Point3D(p2.X + vx * EW1, p2.Y + vy * EW1, p2.Z + vz * EW1)


        Dim PI01 = proietta(Ruota3Dglobale(pT01, dc), dc)
        Dim PI02 = proietta(Ruota3Dglobale(pT02, dc), dc)

        Dim PI11 = proietta(Ruota3Dglobale(pi1_1, dc), dc)
        Dim PI12 = proietta(Ruota3Dglobale(Pi1_2, dc), dc)

        Dim PI21 = proietta(Ruota3Dglobale(pT21, dc), dc)
        Dim PI22 = proietta(Ruota3Dglobale(pT22, dc), dc)

        Dim Pj11 = proietta(Ruota3Dglobale(pj1, dc), dc)
        Dim Pj12 = proietta(Ruota3Dglobale(Pj2, dc), dc)

        Dim PP01 = proietta(Ruota3Dglobale(p1, dc), dc)
        Dim PP02 = proietta(Ruota3Dglobale(p2, dc), dc)

        Using pLine As New Pen(c, lw)
            ' These are two dimension-line segments, split by the text gap.
            g.DrawLine(pLine, PI01, PI11)
            g.DrawLine(pLine, PI12, PI02)
            ' The next two lines are the perpendicular ticks at p1 and at p2.
            g.DrawLine(pLine, PI21, PI22)   ' Linea perpendicolare per pI2 aa
            g.DrawLine(pLine, Pj11, Pj12)

            Select Case q.Stile
                ' Filled triangles with the tip on each endpoint. The base lies U inward along the
                ' axis and has a half-width of 0.45U, so the two heads point outward toward the
                ' ends.
                Case "Freccia Chiusa"
                    ' Freccia Chiusa
                    Dim he As Single = U
                    Dim hw As Single = 0.45! * U


                    ' Offset lungo l'asse (ux,uy,uz) e perpendicolare (vx,vy,vz)
                    Dim pArrow1 As New Point3D(p1.X + ux * he + vx * hw, p1.Y + uy * he + vy * hw, p1.Z + uz * he + vz * hw)
                    Dim pArrow2 As New Point3D(p1.X + ux * he - vx * hw, p1.Y + uy * he - vy * hw, p1.Z + uz * he - vz * hw)
                    Dim pArrow3 As New Point3D(p2.X - ux * he + vx * hw, p2.Y - uy * he + vy * hw, p2.Z - uz * he + vz * hw)
                    Dim pArrow4 As New Point3D(p2.X - ux * he - vx * hw, p2.Y - uy * he - vy * hw, p2.Z - uz * he - vz * hw)

                    ' Proietta i vertici della freccia
                    Dim PA1 = Proietta(Ruota3Dglobale(pArrow1, DC), DC)
                    Dim PA2 = Proietta(Ruota3Dglobale(pArrow2, DC), DC)
                    Dim PA3 = Proietta(Ruota3Dglobale(pArrow3, DC), DC)
                    Dim PA4 = Proietta(Ruota3Dglobale(pArrow4, DC), DC)

                    ' Disegna le due freccia piene
                    Using bHead As New SolidBrush(c)
                        g.FillPolygon(bHead, {PP01, PA1, PA2})
                        g.FillPolygon(bHead, {PP02, PA3, PA4})
                    End Using

                ' Same geometry as the closed arrow, but only the two sides from the tip are
                ' stroked. No base is drawn and nothing is filled.
                Case "Freccia Aperta"
                    ' Freccia Aperta (triangolo vuoto)
                    Dim he As Single = U
                    Dim hw As Single = 0.45! * U

                    Dim pArrow1 As New Point3D(p1.X + ux * he + vx * hw, p1.Y + uy * he + vy * hw, p1.Z + uz * he + vz * hw)
                    Dim pArrow2 As New Point3D(p1.X + ux * he - vx * hw, p1.Y + uy * he - vy * hw, p1.Z + uz * he - vz * hw)
                    Dim pArrow3 As New Point3D(p2.X - ux * he + vx * hw, p2.Y - uy * he + vy * hw, p2.Z - uz * he + vz * hw)
                    Dim pArrow4 As New Point3D(p2.X - ux * he - vx * hw, p2.Y - uy * he - vy * hw, p2.Z - uz * he - vz * hw)

                    Dim PA1 = Proietta(Ruota3Dglobale(pArrow1, DC), DC)
                    Dim PA2 = Proietta(Ruota3Dglobale(pArrow2, DC), DC)
                    Dim PA3 = Proietta(Ruota3Dglobale(pArrow3, DC), DC)
                    Dim PA4 = Proietta(Ruota3Dglobale(pArrow4, DC), DC)

                    g.DrawLine(pLine, PP01, PA1)
                    g.DrawLine(pLine, PP01, PA2)
                    g.DrawLine(pLine, PP02, PA3)
                    g.DrawLine(pLine, PP02, PA4)

                ' A filled disc of radius 0.22U at each endpoint, approximated by 24 projected
                ' vertices. The disc lies in the plane spanned by v and u, so it foreshortens with
                ' the view like the rest of the dimension.
                Case "Anello"
                    Dim rdot As Single = 0.22F * U

                    Dim ptsStart As New List(Of PointF)()
                    Dim ptsEnd As New List(Of PointF)()
                    ' Steps of 360/24 = 15°. Index 0 is at +v and index 6 is at +u.
                    For iangga As Integer = 0 To 23
                        Dim angle As Double = 2 * Math.PI * iangga / 24
                        Dim cosA As Single = CSng(Math.Cos(angle))
                        Dim sinA As Single = CSng(Math.Sin(angle))

                        Dim pDotStart As New Point3D(p1.X + vx * rdot * cosA + ux * rdot * sinA, p1.Y + vy * rdot * cosA + uy * rdot * sinA, p1.Z + vz * rdot * cosA + uz * rdot * sinA)
                        Dim pDotEnd As New Point3D(p2.X + vx * rdot * cosA + ux * rdot * sinA, p2.Y + vy * rdot * cosA + uy * rdot * sinA, p2.Z + vz * rdot * cosA + uz * rdot * sinA)

                        ptsStart.Add(Proietta(Ruota3Dglobale(pDotStart, DC), DC))
                        ptsEnd.Add(Proietta(Ruota3Dglobale(pDotEnd, DC), DC))
                    Next

                    Using brush As New SolidBrush(c)
                        g.FillPolygon(brush, ptsStart.ToArray())
                        g.FillPolygon(brush, ptsEnd.ToArray())
                    End Using

                ' A slash through each endpoint, running from −(0.6U·v + 0.4U·u) to +(0.6U·v +
                ' 0.4U·u). It is tilted toward the axis instead of lying at right angles to it.
                Case "Obliquo"
                    ' Tratto parallelo 
                    Dim lenLine As Single = 0.6! * U
                    Dim hw As Single = 0.4F * U

                    Dim pArrow1 As New Point3D(p1.X - vx * lenLine - ux * hw, p1.Y - vy * lenLine - uy * hw, p1.Z - vz * lenLine - uz * hw)
                    Dim pArrow2 As New Point3D(p1.X + vx * lenLine + ux * hw, p1.Y + vy * lenLine + uy * hw, p1.Z + vz * lenLine + uz * hw)
                    Dim pArrow3 As New Point3D(p2.X - vx * lenLine - ux * hw, p2.Y - vy * lenLine - uy * hw, p2.Z - vz * lenLine - uz * hw)
                    Dim pArrow4 As New Point3D(p2.X + vx * lenLine + ux * hw, p2.Y + vy * lenLine + uy * hw, p2.Z + vz * lenLine + uz * hw)

                    ' Disegna segmenti indipendenti
                    Dim PA1 = Proietta(Ruota3Dglobale(pArrow1, DC), DC)
                    Dim PA2 = Proietta(Ruota3Dglobale(pArrow2, DC), DC)
                    Dim PA3 = Proietta(Ruota3Dglobale(pArrow3, DC), DC)
                    Dim PA4 = Proietta(Ruota3Dglobale(pArrow4, DC), DC)

                    g.DrawLine(pLine, PA1, PA2)

                    g.DrawLine(pLine, PA3, PA4)


                ' Any style string not matched above, including empty, is drawn exactly like
                ' "Obliquo".
                Case Else
                    ' Obliquo

                    ' Tratto parallelo 
                    Dim lenLine As Single = 0.6! * U
                    Dim hw As Single = 0.4F * U

                    Dim pArrow1 As New Point3D(p1.X - vx * lenLine - ux * hw, p1.Y - vy * lenLine - uy * hw, p1.Z - vz * lenLine - uz * hw)
                    Dim pArrow2 As New Point3D(p1.X + vx * lenLine + ux * hw, p1.Y + vy * lenLine + uy * hw, p1.Z + vz * lenLine + uz * hw)
                    Dim pArrow3 As New Point3D(p2.X - vx * lenLine - ux * hw, p2.Y - vy * lenLine - uy * hw, p2.Z - vz * lenLine - uz * hw)
                    Dim pArrow4 As New Point3D(p2.X + vx * lenLine + ux * hw, p2.Y + vy * lenLine + uy * hw, p2.Z + vz * lenLine + uz * hw)

                    ' Disegna segmenti indipendenti
                    Dim PA1 = Proietta(Ruota3Dglobale(pArrow1, DC), DC)
                    Dim PA2 = Proietta(Ruota3Dglobale(pArrow2, DC), DC)
                    Dim PA3 = Proietta(Ruota3Dglobale(pArrow3, DC), DC)
                    Dim PA4 = Proietta(Ruota3Dglobale(pArrow4, DC), DC)

                    g.DrawLine(pLine, PA1, PA2)  ' Linea 1 (freccia "indipendente" #1)
                    g.DrawLine(pLine, PA3, PA4)  ' Linea 2 (freccia "indipendente" #2)

            End Select

        End Using


        ' ==== TESTO QUOTA (proiettato e ruotato come lo sfondo) ====
        ' 1. Proietta il punto medio nella view
        Dim PM2 = Proietta(Ruota3Dglobale(New Point3D((p1.X + p2.X) / 2, (p1.Y + p2.Y) / 2, (p1.Z + p2.Z) / 2), DC), DC)

        ' --- Calcola angolo in DEGREE direttamente dalle due proiezioni ---
        Dim dxT As Single = PP02.X - PP01.X
        Dim dyT As Single = PP02.Y - PP01.Y
        ' The angle of the projected line in screen degrees, minus the quota's own Angolo. Because
        ' of the earlier swap it falls between −90° and 90° before that subtraction.
        Dim angDeg As Single = CSng(Math.Atan2(dyT, dxT) * 180 / Math.PI) - q.Angolo

        ' Fattore di proiezione: zoom
        Dim screenFontSizePix As Single = PR * DC.percZoom
        ' PR times zoom gives the wanted on-screen text height in pixels. Axonometric and manual
        ' views shrink it to 60%.
        If DC.TipoVista.StartsWith("Assonometria") OrElse DC.TipoVista = "Manuale" Then
            screenFontSizePix *= 0.6F
        End If

        ' Ridimensiona il font in base alla dimensione a schermo
        Dim rectHpix As Single
        Using bmp2 As New Bitmap(1, 1)
            Using g3 As Graphics = Graphics.FromImage(bmp2)
                Dim sz As SizeF = g3.MeasureString(txt, f, 0, sf)
                rectHpix = sz.Height
            End Using
        End Using
        If rectHpix < 0.001F Then Exit Sub
        ' Assumes the measured height grows linearly with point size and picks the size that makes
        ' it match screenFontSizePix. For example, 8.25 pt measuring 12.6 px at zoom 100 gives
        ' 8.25 × 4.125 / 12.6 ≈ 2.70 pt. The result is floored at 0.1 pt.
        Dim scaleAdj As Single = Math.Max(0.1F, f.SizeInPoints * screenFontSizePix / rectHpix)
        Using fScreen As New Font(f.FontFamily, scaleAdj, f.Style, GraphicsUnit.Point)
            Dim hsz As SizeF
            Using bmp As New Bitmap(1, 1)
                Using g4 As Graphics = Graphics.FromImage(bmp)
                    hsz = g4.MeasureString(txt, fScreen, 0, sf)
                End Using
            End Using
            ' The text is re-measured at its screen size so it can be centred exactly on the
            ' projected midpoint.
            Dim PMx = PM2.X
            Dim PMy = PM2.Y
            ' ==== Trasformazione e disegno ====
            Dim gs As Drawing2D.GraphicsState = g.Save()
            Try
                g.TranslateTransform(PMx, PMy)
                g.RotateTransform(angDeg)
                Using bText As New SolidBrush(If(evidenziaBordo, Color.Gold, q.Colore))
                    g.DrawString(txt, fScreen, bText, -hsz.Width / 2, -hsz.Height / 2)
                End Using

                ' When highlighted, the gold frame uses the same rotated origin, so it wraps the
                ' text at its angle.
                If evidenziaBordo Then
                    Using pGold As New Pen(Color.Gold, 1)
                        g.DrawRectangle(pGold, -hsz.Width / 2, -hsz.Height / 2, hsz.Width, hsz.Height)
                    End Using
                End If
            Finally
                g.Restore(gs)
            End Try
        End Using
    End Sub

    ' Ritorna il numero di segmenti in cui suddividere le curve/cerchi
    Function NSuddivisioni(dc As DrawContext, Optional ByVal Fact As Single = 1) As Integer
        ' The count grows with zoom and is held between 3 and 60. With zoom 50 and Fact 1 it gives
        ' 25; at zoom 4 it gives 3, the floor.
        Dim NumSegmenti As Integer = CInt(0.5 * Fact * dc.percZoom)
        If NumSegmenti > 60 Then NumSegmenti = 60
        If NumSegmenti < 3 Then NumSegmenti = 3
        Return NumSegmenti
    End Function

    ''' <summary>
    ''' Turns three view angles in degrees into a light position by summing a sine or cosine term
    ''' for each axis, scaled by the given distances. The depth component is negated on return.
    ''' </summary>
    Public Function CalcolaPosizioneLuceDallaVista(angX As Single, angY As Single, angZ As Single, Optional distanzaX As Single = 100,
                           Optional distanzaY As Single = 100, Optional distanzaZ As Single = 100) As Point3D

        angX = angX * (Math.PI / 180)
        angY = angY * (Math.PI / 180)
        angZ = angZ * (Math.PI / 180)

        ' === Angolo intorno a X ===
        Dim sY As Single = Math.Sin(angX)
        Dim cY As Single = Math.Cos(angX)
        ' Each sign is +1 only for radians from π/2 to 3π/2 (90°–270°). Angles are not wrapped, so
        ' −90° gets −1 while 270° gets +1.
        Dim signY As Integer = If(angX >= Math.PI / 2 And angX <= 4.71238898038469, +1, -1)

        ' === Angolo intorno a Y (negato per coerenza con griglia) ===
        Dim sP As Single = Math.Sin(angY)
        Dim cP As Single = Math.Cos(angY)
        Dim signP As Integer = If(angY >= Math.PI / 2 And angY <= 4.71238898038469, +1, -1)

        ' === Angolo di rotazione Z ===
        Dim sR As Single = Math.Sin(angZ)
        Dim cR As Single = Math.Cos(angZ)
        Dim signZ As Integer = If(angZ >= Math.PI / 2 And angZ <= 4.71238898038469, +1, -1)

        Dim lx As Single
        Dim ly As Single
        ' Depth gets a cosine from the X and Y angles; vertical gets a sine from the X and Z
        ' angles; horizontal gets a sine of Y and a cosine of Z.
        Dim ld As Single = signY * cY * distanzaX
        ly = -signY * sY * distanzaY
        lx = -signP * sP * distanzaX
        ld = ld + signP * cP * distanzaZ
        lx = lx + signZ * cR * distanzaX
        ly = ly + -signZ * sR * distanzaY
        ' With all angles 0 every sign is −1, so ld = −200, lx = −100 and ly = 0, and the result
        ' is (−100, 0, 200).
        Return New Point3D(lx, ly, -ld)

    End Function

    ''' <summary>
    ''' Maps a screen pixel to the world point on the plane z = zg, which defaults to the grid
    ''' height. It uses the global draw context. Only the first two rows of the rotation apply, so
    ''' screen depth is not used.
    ''' </summary>
    Public Function InvertiCoordinate(px As Double, py As Double, Optional zg As Single? = Nothing) As Point3D
        Dim xg As Single, yg As Single, zgG As Single
        Dim DC = DCglobale
        If Not zg.HasValue Then zg = DC.zGrid

        ' ==== Coefficienti rotazioni globali ====
        Dim thetaX As Double = DC.angRotX * Math.PI / 180
        Dim thetaY As Double = DC.angRotY * Math.PI / 180
        Dim thetaZ As Double = DC.angRotZ * Math.PI / 180

        Dim cosX As Double = Math.Cos(thetaX), sinX As Double = Math.Sin(thetaX)
        Dim cosY As Double = Math.Cos(thetaY), sinY As Double = Math.Sin(thetaY)
        Dim cosZ As Double = Math.Cos(thetaZ), sinZ As Double = Math.Sin(thetaZ)

        Dim RotZ(2, 2) As Double
        RotZ(0, 0) = cosZ : RotZ(0, 1) = -sinZ : RotZ(0, 2) = 0
        RotZ(1, 0) = sinZ : RotZ(1, 1) = cosZ : RotZ(1, 2) = 0
        RotZ(2, 0) = 0 : RotZ(2, 1) = 0 : RotZ(2, 2) = 1

        Dim Rotx(2, 2) As Double
        Rotx(0, 0) = 1 : Rotx(0, 1) = 0 : Rotx(0, 2) = 0
        Rotx(1, 0) = 0 : Rotx(1, 1) = cosX : Rotx(1, 2) = -sinX
        Rotx(2, 0) = 0 : Rotx(2, 1) = sinX : Rotx(2, 2) = cosX

        Dim RotY(2, 2) As Double
        RotY(0, 0) = cosY : RotY(0, 1) = 0 : RotY(0, 2) = sinY
        RotY(1, 0) = 0 : RotY(1, 1) = 1 : RotY(1, 2) = 0
        RotY(2, 0) = -sinY : RotY(2, 1) = 0 : RotY(2, 2) = cosY

        Dim RZx(2, 2) As Double
        ' The nested loops form Mtot = RotY · RotX · RotZ as a plain 3×3 product. The two steps
        ' must stay in this order, because the product depends on it.
        For i As Integer = 0 To 2
            For j As Integer = 0 To 2
                RZx(i, j) = 0
                For k As Integer = 0 To 2
                    RZx(i, j) += Rotx(i, k) * RotZ(k, j)
                Next
            Next
        Next

        Dim Mtot(2, 2) As Double
        For i As Integer = 0 To 2
            For j As Integer = 0 To 2
                Mtot(i, j) = 0
                For k As Integer = 0 To 2
                    Mtot(i, j) += RotY(i, k) * RZx(k, j)
                Next
            Next
        Next
        ' Inverti la proiezione sullo schermo (togliendo solo offset e zoom, NON rotazione!)
        Dim u As Double = (px - dc.X0) / dc.percZoom
        Dim v As Double = (dc.Y0 - py) / dc.percZoom

        ' Risolvi x, y globali dalla griglia
        ' u = M(0,0)x + M(0,1)y + M(0,2)*zg
        ' v = M(1,0)x + M(1,1)y + M(1,2)*zg
        Dim uG As Double? = u - Mtot(0, 2) * zg
        Dim vG As Double? = v - Mtot(1, 2) * zg

        ' Mtot's upper-left 2×2 block maps world x,y onto screen u,v. When it is singular, the
        ' view sees the z = zg plane edge-on and x,y cannot be solved.
        Dim det As Double = Mtot(0, 0) * Mtot(1, 1) - Mtot(0, 1) * Mtot(1, 0)
        ' In that case each named orthogonal view maps the screen axes straight onto its own
        ' plane, ignoring zg. For example, "Fronte" reads horizontal as x and vertical as z.
        ' Unknown views return the origin.
        If Math.Abs(det) < 1e-12 Then
            Select Case dc.TipoVista
                Case "Alto"
                    xg = Format((px - dc.X0) / dc.percZoom, "0.000")
                    yg = Format((dc.Y0 - py) / dc.percZoom, "0.000")
                    zgG = 0
                Case "Basso"
                    xg = Format((px - dc.X0) / dc.percZoom, "0.000")
                    yg = Format(-((dc.Y0 - py) / dc.percZoom), "0.000")
                    zgG = 0
                Case "Fronte"
                    xg = Format((px - dc.X0) / dc.percZoom, "0.000")
                    yg = 0
                    zgG = Format((dc.Y0 - py) / dc.percZoom, "0.000")
                Case "Retro"
                    xg = Format(-(px - dc.X0) / dc.percZoom, "0.000")
                    yg = 0
                    zgG = Format((dc.Y0 - py) / dc.percZoom, "0.000")
                Case "FacciaDX"
                    xg = 0
                    yg = Format((px - dc.X0) / dc.percZoom, "0.000")
                    zgG = Format((dc.Y0 - py) / dc.percZoom, "0.000")
                Case "FacciaSX"
                    xg = 0
                    yg = Format(-(px - dc.X0) / dc.percZoom, "0.000")
                    zgG = Format((dc.Y0 - py) / dc.percZoom, "0.000")
                Case Else
                    Return New Point3D(0, 0, 0)
            End Select
        Else
            ' Cramer's rule on the 2×2 system. With all angles 0, Mtot is the identity, so a pixel
            ' at X0+100, Y0−50 at zoom 10 gives x = 10 and y = 5.
            xg = (uG * Mtot(1, 1) - vG * Mtot(0, 1)) / det
            yg = (vG * Mtot(0, 0) - uG * Mtot(1, 0)) / det
            zgG = zg.Value
        End If

        ' Every coordinate is rounded to three decimals via a formatted string, so picking snaps
        ' to 0.001 units.
        Return New Point3D(CDbl(Format(xg, "0.000")), CDbl(Format(yg, "0.000")), CDbl(Format(zgG, "0.000")))
    End Function

    ''' <summary>
    ''' Multiplies R, G and B by the factor, clamps each to 0–255 and keeps alpha unchanged. For
    ''' example, (200,100,50) × 1.5 gives (255,150,75).
    ''' </summary>
    Function ModificaLuminositaColore(colore As Color, percentuale As Single) As Color
        Dim r = Math.Min(Math.Max(CInt(colore.R * percentuale), 0), 255)
        Dim g = Math.Min(Math.Max(CInt(colore.G * percentuale), 0), 255)
        Dim b = Math.Min(Math.Max(CInt(colore.B * percentuale), 0), 255)
        Return Color.FromArgb(colore.A, r, g, b)
    End Function

    ''' <summary>
    ''' Uses luma weights of 0.299/0.587/0.114. Pure red scores about 76 and counts as dark; pure
    ''' green scores about 150 and does not.
    ''' </summary>
    Public Function IsColorDark(c As Color) As Boolean
        Return (0.299 * c.R + 0.587 * c.G + 0.114 * c.B) < 128
    End Function

    ''' <summary>
    ''' Verifica se una FACCIA è orientata in senso ORARIO, guardandola rispetto alla sua normale.
    ''' - Proietta la faccia lungo la normale (scarta la coordinata dominante).
    ''' - Chiama IsOrario2D e interpreta il risultato come "normale verso l'osservatore".
    ''' </summary>
    Function IsOrario3D(punti3D As Point3D()) As Boolean
        ' Fewer than three points cannot form a face, so the result is False.
        If punti3D.Length < 3 Then Return False
        ' Calcolo normale faccia (vettore 3D)
        Dim n = CalcolaNormale(punti3D)
        ' Proietta lungo la normale (scarta il componente dominante)
        Dim punti2D As PointF()
        Dim ax = Math.Abs(n.X), ay = Math.Abs(n.Y), az = Math.Abs(n.Z)
        ' Drops the axis with the largest normal component so the 2D outline keeps as much area as
        ' possible. Ties go to X first, then Y.
        If ax >= ay AndAlso ax >= az Then
            punti2D = punti3D.Select(Function(p) New PointF(p.Y, p.Z)).ToArray()
        ElseIf ay >= az Then
            punti2D = punti3D.Select(Function(p) New PointF(p.X, p.Z)).ToArray()
        Else
            punti2D = punti3D.Select(Function(p) New PointF(p.X, p.Y)).ToArray()
        End If
        ' Ritorna true se normale verso osservatore
        Return IsOrario2D(punti2D)
    End Function


End Module

' Supports the drawing canvas with four jobs: finding a drawable object by its type name and Id,
' picking one reference point from an object, reading a value from a pipe-delimited specification
' string, and re-framing the view. ZoomArea and ZoomTutto share the DrawContext fields percZoom,
' X0 and Y0, falling back to DCglobale when no context is passed. Their formulas treat screen X as
' X0 + worldX·percZoom and screen Y as Y0 − worldY·percZoom. ZoomTutto also needs
' AggiornaXYZ_MinMax to fill the context's axis bounds before it projects them.
Imports System.Drawing
Imports System.Drawing.Drawing2D

Partial Public Module ModD3d25


    ''' <summary>
    ''' Accepts the singular or the plural type name and returns the first object in that collection
    ''' whose Id matches. It returns Nothing for an unknown name or a missing Id. "Quota" has no
    ''' case here, although PrimoPuntoFiglio handles it.
    ''' </summary>
    Public Function TrovaOggettoPerTipoEId(ByVal tipo As String, ByVal id As Integer) As IOggettoDraw
        Select Case tipo
            Case "Linea", "Linee"
                Return Linee.FirstOrDefault(Function(q) q.Id = id)
            Case "Polilinea", "Polilinee"
                Return Polilinee.FirstOrDefault(Function(q) q.Id = id)
            Case "Curva", "Curve"
                Return Curve.FirstOrDefault(Function(q) q.Id = id)
            Case "Superficie", "Superfici"
                Return Superfici.FirstOrDefault(Function(q) q.Id = id)
            Case "Cerchio", "Cerchi"
                Return Cerchi.FirstOrDefault(Function(q) q.Id = id)
            Case "Arco", "Archi"
                Return Archi.FirstOrDefault(Function(q) q.Id = id)
            Case "Testo", "Testi"
                Return Testi.FirstOrDefault(Function(q) q.Id = id)
            Case "Immagine", "Immagini"
                Return Immagini.FirstOrDefault(Function(q) q.Id = id)
            Case "Cubo", "Cubi"
                Return Cubi.FirstOrDefault(Function(q) q.Id = id)
            Case "Sfera", "Sfere"
                Return Sfere.FirstOrDefault(Function(q) q.Id = id)
            Case "Cilindro", "Cilindri"
                Return Cilindri.FirstOrDefault(Function(q) q.Id = id)
            Case "Piramide", "Piramidi"
                Return Piramidi.FirstOrDefault(Function(q) q.Id = id)
            Case "Parallelepipedo", "Parallelepipedi"
                Return Parallelepipedi.FirstOrDefault(Function(q) q.Id = id)
            Case "Cono", "Coni"
                Return Coni.FirstOrDefault(Function(q) q.Id = id)
            Case "Poliedro", "Poliedri"
                Return Poliedri.FirstOrDefault(Function(q) q.Id = id)
            Case "OggettoComposto", "OggettiComposti"
                Return OggettiComposti.FirstOrDefault(Function(q) q.Id = id)
            Case Else
                Return Nothing
        End Select
    End Function

    ''' <summary>
    ''' Returns one reference point for an object: a start point, centre, position or first vertex,
    ''' depending on its type.
    ''' </summary>
    Public Function PrimoPuntoFiglio(ByVal f As IOggettoDraw) As Point3D
        If f Is Nothing Then Return Nothing
        ' Select Case True tests the TypeOf cases in the order listed, and the first match wins.
        Select Case True
            Case TypeOf f Is Linea : Return DirectCast(f, Linea).Punto1
            Case TypeOf f Is Polilinea
                Dim pl = DirectCast(f, Polilinea)
                If pl.Punti IsNot Nothing AndAlso pl.Punti.Count > 0 Then Return pl.Punti(0)
            Case TypeOf f Is Curva
                Dim cv = DirectCast(f, Curva) : If cv.Ancora IsNot Nothing Then Return cv.Ancora
            Case TypeOf f Is Superficie
                Dim sf = DirectCast(f, Superficie) : If sf.Vertici IsNot Nothing AndAlso sf.Vertici.Count > 0 Then Return sf.Vertici(0)
            Case TypeOf f Is Cerchio : Return DirectCast(f, Cerchio).Centro
            Case TypeOf f Is Arco : Return DirectCast(f, Arco).PuntoInizio
            Case TypeOf f Is Testo : Return DirectCast(f, Testo).Posizione
            Case TypeOf f Is Immagine : Return DirectCast(f, Immagine).Posizione
            Case TypeOf f Is Quota : Return DirectCast(f, Quota).Punto1
            Case TypeOf f Is Cubo : Return DirectCast(f, Cubo).Posizione
            Case TypeOf f Is Sfera : Return DirectCast(f, Sfera).Centro
            Case TypeOf f Is Cilindro : Return DirectCast(f, Cilindro).Punto1
            Case TypeOf f Is Piramide : Return DirectCast(f, Piramide).CentroBase
            Case TypeOf f Is Parallelepipedo : Return DirectCast(f, Parallelepipedo).Posizione
            Case TypeOf f Is Cono : Return DirectCast(f, Cono).CentroBase
            Case TypeOf f Is Poliedro
                Dim pd = DirectCast(f, Poliedro)
                If pd.Vertici IsNot Nothing AndAlso pd.Vertici.Count > 0 Then Return pd.Vertici(0)
            Case TypeOf f Is OggettoComposto : Return DirectCast(f, OggettoComposto).Centro
        End Select
        ' This is reached for unlisted types, for empty point lists and for a Curva with no Ancora.
        Return Nothing
    End Function

    ''' <summary>
    ''' Returns the text between the end of the first case-insensitive match of Variabile and the
    ''' next "|". For example, Variabile "|Larg=" in "|Colore=5|Larg=2|" gives DP0=10, DP1=17, and
    ''' Mid(…, 16, 1) = "2". If the key or the closing pipe is missing, the result is "".
    ''' </summary>
    Public Function Estrai_Valore(ByVal Variabile As String, ByVal Specifica As String)
        Estrai_Valore = ""
        Dim DP0, DP1 As Long
        DP0 = InStr(1, Specifica, Variabile, vbTextCompare)
        If DP0 <> 0 Then
            ' A key that starts with "|" begins the search one character later, so its own leading
            ' pipe is not taken as the terminator.
            If Left(Variabile, 1) = "|" Then
                DP1 = InStr(DP0 + 1, Specifica, "|", CompareMethod.Text)
            Else
                DP1 = InStr(DP0, Specifica, "|", CompareMethod.Text)
            End If
            If DP1 <> 0 And DP0 <> DP1 Then
                Estrai_Valore = Mid(Specifica, DP0 + Len(Variabile), DP1 - DP0 - Len(Variabile))
            End If
        End If
        ' These lines normalise a few exact values after extraction: "Falso" and "Vero" become
        ' "False" and "True", and the two digit-grouped forms become the plain digit string.
        If Estrai_Valore = "Falso" Then Estrai_Valore = "False"
        If Estrai_Valore = "Vero" Then Estrai_Valore = "True"
        If Estrai_Valore = "16.711.680" Or Estrai_Valore = "16 711 680" Then Estrai_Valore = "16711680"
    End Function

    ''' <summary>
    ''' Zooms so the screen rectangle v1–v2 fills the viewport, keeping its centre's world point at
    ''' the viewport centre. For example, with w=800, H=600, oldK=1, X0=0, Y0=600 and corners
    ''' (100,100)–(300,200): xw=200, yw=450, sx=4, sy=6, so k=3.8, X0=−360 and Y0=2010. Then world
    ''' (200,450) maps to (400,300).
    ''' </summary>
    Public Sub ZoomArea(ByVal g As Graphics, ByVal v1 As PointF, ByVal v2 As PointF, Optional ByVal dc As DrawContext = Nothing, Optional ByVal margin2D As Single = 0.95, Optional ByVal minSelPixel As Single = 3.0F)
        If IsNothing(dc) Then dc = DCglobale
        Dim w As Single = g.VisibleClipBounds.Width
        Dim H As Single = g.VisibleClipBounds.Height

        Dim oldK As Single = dc.percZoom
        Dim oldX0 As Single = dc.X0
        Dim oldY0 As Single = dc.Y0

        ' The selection centre is mapped back to world units with the old zoom and origin before
        ' either one changes.
        Dim wx As Single = (v1.X + v2.X) / 2.0F
        Dim wy As Single = (v1.Y + v2.Y) / 2.0F
        Dim xw As Single = (wx - oldX0) / oldK
        Dim yw As Single = (oldY0 - wy) / oldK

        ' Clamping to 1 pixel avoids a division by zero for a click with no drag.
        Dim selW As Single = Math.Max(1.0F, Math.Abs(v2.X - v1.X))
        Dim selH As Single = Math.Max(1.0F, Math.Abs(v2.Y - v1.Y))
        ' When the drag is below minSelPixel on both axes, it is treated as a click: the zoom
        ' doubles and the clicked point is centred.
        If selW < minSelPixel AndAlso selH < minSelPixel Then
            dc.percZoom = oldK * 2.0F
            dc.X0 = (w / 2.0F) - xw * dc.percZoom
            dc.Y0 = (H / 2.0F) + yw * dc.percZoom
            Return
        End If

        Dim sx As Single = w / selW
        Dim sy As Single = H / selH
        ' The tighter axis sets the scale so the whole selection fits, and margin2D leaves a
        ' border (5% by default).
        Dim k As Single = oldK * Math.Min(sx, sy) * margin2D
        dc.percZoom = k
        dc.X0 = (w / 2.0F) - xw * k
        dc.Y0 = (H / 2.0F) + yw * k
    End Sub


    ''' <summary>
    ''' Fits the whole scene's padded 3D bounding box into the viewport under the current rotation.
    ''' It projects the box's eight corners, adds a pixel margin, and scales and recentres the view
    ''' as ZoomArea does.
    ''' </summary>
    Public Sub ZoomTutto(ByVal g As Graphics, Optional ByVal dc As DrawContext = Nothing, Optional ByVal pad3D As Single = 0.01F, Optional ByVal marginPx As Single = 20.0F)
        If dc Is Nothing Then dc = DCglobale
        Dim w As Single = g.VisibleClipBounds.Width
        Dim H As Single = g.VisibleClipBounds.Height

        Dim oldK As Single = dc.percZoom
        Dim oldX0 As Single = dc.X0
        Dim oldY0 As Single = dc.Y0
        ' The bounds are seeded with opposite infinities so that any real coordinate replaces
        ' them.
        dc.xMin = Single.PositiveInfinity
        dc.xMax = Single.NegativeInfinity
        dc.yMin = Single.PositiveInfinity
        dc.yMax = Single.NegativeInfinity
        dc.zMin = Single.PositiveInfinity
        dc.zMax = Single.NegativeInfinity
        AggiornaXYZ_MinMax()
        ' A bound still infinite after AggiornaXYZ_MinMax is treated as an empty scene, so a unit
        ' box, zoom 50 and a centred origin are used.
        If Single.IsInfinity(dc.xMin) OrElse Single.IsInfinity(dc.xMax) _
        OrElse Single.IsInfinity(dc.yMin) OrElse Single.IsInfinity(dc.yMax) _
        OrElse Single.IsInfinity(dc.zMin) OrElse Single.IsInfinity(dc.zMax) Then
            dc.xMin = 0 : dc.yMin = 0 : dc.zMin = 0
            dc.xMax = 1 : dc.yMax = 1 : dc.zMax = 1
            dc.percZoom = 50 : dc.X0 = w / 2.0F : dc.Y0 = H / 2.0F
            Return
        End If
        ' Ranges are floored at 1e-7 so a flat or single-point scene still gets nonzero padding
        ' and a finite box.
        Dim xr As Single = Math.Max(0.0000001F, dc.xMax - dc.xMin)
        Dim yr As Single = Math.Max(0.0000001F, dc.yMax - dc.yMin)
        Dim zr As Single = Math.Max(0.0000001F, dc.zMax - dc.zMin)
        Dim xa As Single = dc.xMin - xr * pad3D, xb As Single = dc.xMax + xr * pad3D
        Dim ya As Single = dc.yMin - yr * pad3D, yb As Single = dc.yMax + yr * pad3D
        Dim za As Single = dc.zMin - zr * pad3D, zb As Single = dc.zMax + zr * pad3D
        ' All eight corners are needed because rotation can move any of them to the projected
        ' extremes.
        Dim corners() As Point3D = { New Point3D(xa, ya, za), New Point3D(xa, ya, zb),
                                    New Point3D(xa, yb, za), New Point3D(xa, yb, zb),
                                    New Point3D(xb, ya, za), New Point3D(xb, ya, zb),
                                    New Point3D(xb, yb, za), New Point3D(xb, yb, zb) }
        Dim minX As Single = Single.PositiveInfinity, minY As Single = Single.PositiveInfinity
        Dim maxX As Single = Single.NegativeInfinity, maxY As Single = Single.NegativeInfinity
        For Each c In corners
            ' The corners are projected with the current zoom and origin, so the screen box below
            ' is measured in current pixels.
            Dim p As PointF = Proietta(Ruota3Dglobale(c, dc), dc)
            If p.X < minX Then minX = p.X
            If p.X > maxX Then maxX = p.X
            If p.Y < minY Then minY = p.Y
            If p.Y > maxY Then maxY = p.Y
        Next
        minX -= marginPx : maxX += marginPx : minY -= marginPx : maxY += marginPx
        Dim selW As Single = Math.Max(1.0F, (maxX - minX))
        Dim selH As Single = Math.Max(1.0F, (maxY - minY))
        Dim sx As Single = w / selW
        Dim sy As Single = H / selH
        ' The ratio of the viewport to the projected box multiplies the current zoom. For example,
        ' an 800×600 viewport and a 200×100 box give sx=4 and sy=6, so k=4·oldK.
        Dim k As Single = oldK * Math.Min(sx, sy)
        Dim midX As Single = (minX + maxX) / 2.0F
        Dim midY As Single = (minY + maxY) / 2.0F
        ' The box's screen centre is converted to world units with the old origin and zoom, then
        ' placed at the viewport centre under k.
        Dim xw As Single = (midX - oldX0) / oldK
        Dim yw As Single = (oldY0 - midY) / oldK
        dc.percZoom = k
        dc.X0 = (w / 2.0F) - xw * k
        dc.Y0 = (H / 2.0F) + yw * k
    End Sub
End Module

Imports System.Drawing
Imports System.Drawing.Drawing2D
Imports System.Xml.Serialization
Imports TORSALIN.ModOsnap
Imports TORSALIN.ModD3d25

''' <summary>
''' Circle of radius Raggio around Centro, built in the local XY plane and turned by Alfa, Beta and
''' Gamma.
''' </summary>
Public Class Cerchio
    Implements IOggettoDraw

    Public Property ID As Integer Implements IOggettoDraw.ID
    Public Property IdOggettoPadre As Integer = -1 Implements IOggettoDraw.IdOggettoPadre
    Public Property ZOrder As Integer = 0 Implements IOggettoDraw.ZOrder
    Public Property Centro As Point3D = New Point3D(0, 0, 0)
    Public Property Raggio As Single = 0
    Public Property Alfa As Single = 0                'Rotazione Intorno all'asse X del sistema shape (x rimane x)
    Public Property Beta As Single = 0                'Rotazione Intorno all'asse Y del sistema shape (y rimane y)
    Public Property Gamma As Single = 0
    Public Property TipoLinea As String = DCglobale.TipoLineaCerchi
    Public Property ColoreLinea As Color = DCglobale.ColoreLineaCerchi
    Public Property SpessoreLinea As Single = DCglobale.SpessoreLineaCerchi
    Public Property Campitura As String = DCglobale.CampituraOggetti  'Campitura del cerchio
    Public Property ColoreRifObj As Color = DCglobale.ColoreFacceSuperiori Implements IOggettoDraw.ColoreRifObj ' colore riempimento del cerchio
    ''' <summary>Colore di riempimento del cerchio: è lo stesso valore di ColoreRifObj.</summary>
    Public Property ColoreRiempimento As Color
        Get
            Return ColoreRifObj
        End Get
        Set(value As Color)
            ColoreRifObj = value
        End Set
    End Property
    Public Property Immagine As String = DCglobale.ImmagineOggetti ' immagine di riempimento del cerchio
    Public Property Hide As Boolean = False Implements IOggettoDraw.Hide ' Indica se l'oggetto è nascosto
    Public Function GetBox3D() As Box3D Implements IOggettoDraw.GetBox3D
        ' Abs keeps the box valid for a negative Raggio. The cube of side 2R holds the circle in
        ' any orientation.
        Dim R As Single = Math.Abs(Raggio)
        Return New Box3D(New Point3D(Centro.X - R, Centro.Y - R, Centro.Z - R),
                         New Point3D(Centro.X + R, Centro.Y + R, Centro.Z + R))
    End Function
    Public Function NPcirc() As Integer
        Return NSuddivisioni(DCglobale, Raggio)
    End Function
    Public Function Perimetro3D(Optional n As Integer = -1) As Point3D()
        ' Unlike Arco, only n of 0 or less falls back to NPcirc, so n = 1 yields two copies of one
        ' point.
        If n <= 0 Then n = NPcirc()

        ' n + 1 points with t from 0 to 2pi, so the last point repeats the first. Example: n = 4
        ' gives angles 0, pi/2, pi, 3pi/2 and 2pi.
        Dim pts(n) As Point3D
        For i As Integer = 0 To n
            Dim t As Double = 2 * Math.PI * i / n
            ' punto sulla circonferenza piana (raggio = Raggio, nessuna altezza)
            Dim px As Double = Raggio * Math.Cos(t)
            Dim py As Double = Raggio * Math.Sin(t)
            Dim pz As Double = 0

            ' ruota nel piano del cerchio (usa la rotazione *locale* dell'oggetto)
            Dim pLoc As Point3D = Ruota3Dlocale(New Point3D(px, py, pz), Alfa, Beta, Gamma)

            ' trasla al centro reale
            pts(i) = New Point3D(Centro.X + pLoc.X, Centro.Y + pLoc.Y, Centro.Z + pLoc.Z)
        Next
        Return pts
    End Function
    Public Function Perimetro2D(Optional n As Integer = -1, Optional DC As DrawContext = Nothing) As PointF()
        If n <= 0 Then n = NPcirc()
        ' Nothing falls back to the global draw context.
        Dim C As DrawContext = If(DC, DCglobale)
        Dim P3d As Point3D() = Perimetro3D(n)
        If P3d Is Nothing OrElse P3d.Length = 0 Then Return Array.Empty(Of PointF)()

        Dim Out(P3d.Length - 1) As PointF
        For i As Integer = 0 To P3d.Length - 1
            Out(i) = Proietta(Ruota3Dglobale(P3d(i), C), C)
        Next
        Return Out
    End Function
    Public Function Centro2D(Optional DC As DrawContext = Nothing) As PointF
        Dim C As DrawContext = If(DC, DCglobale)
        Return Proietta(Ruota3Dglobale(Centro, C), C)
    End Function
    Public Function MouseDentroOVicino(px As Single, py As Single) As Boolean
        ' Poligono 2D approssimato del cerchio
        Dim P2d() As PointF = Perimetro2D(NPcirc, Nothing)
        ' Fewer than three points cannot enclose an area.
        If P2d Is Nothing OrElse P2d.Length < 3 Then Return False

        Dim m As New PointF(px, py)

        ' 1) Soglia per il mouse accanto al bordo
        Dim Tol As Single = SnapRadiusPx  ' soglia in pixel

        ' 2) PIP vero e proprio sul poligono
        If PointInPolygon2D(m, P2d, 0.00001F) Then Return True

        ' 3) Mouse vicino ai lati (bordo del poligono circolare) entro soglia
        Dim n As Integer = P2d.Length
        For i As Integer = 0 To n - 1
            Dim a As PointF = P2d(i)
            ' Mod wraps the last point to the first. Since the last point already repeats the
            ' first, that closing segment has zero length.
            Dim b As PointF = P2d((i + 1) Mod n)
            If DistanzaPuntoSegmento(m, a, b) <= Tol Then Return True
        Next

        Return False
    End Function
    Public Function GeneraFacce(Optional np As Integer = -1) As List(Of Faccia3D) Implements IOggettoDraw.GeneraFacce
        Dim OutF As New List(Of Faccia3D)
        If np <= 0 Then np = NPcirc()

        Dim MostraIntersez As Boolean = ComandoDisegno.Descr.StartsWith("Taglia") _
                                    Or ComandoDisegno.Descr = "Mostra Intersezioni"
        ' Same rule as Arco: a selected circle gets at least 30 subdivisions during cut or
        ' intersection display.
        If MostraIntersez AndAlso np < 30 AndAlso OggettiSelezionati.Contains(Me) Then np = 30

        Dim ptsP3 As Point3D() = Perimetro3D(np)
        ' A single face carries both fill and border, unlike Arco, which splits them. A flat disc is
        ' seen from both sides, so the face is kept whichever way it turns (mostraNascoste).
        Dim NewFaccia = New Faccia3D(ptsP3) With {.Colore = ColoreRifObj, .Campitura = Campitura, .fileImmagine = Immagine, .ColBordo = ColoreLinea,
                                        .TipoTratteggio = TipoLinea, .Spessore = SpessoreLinea, .mostraNascoste = True, .OggettoOrigine = Me, .IdOggetto = ID}
        'Non genera la faccia interna che verrà fuori dalla differenza di insiemi nel rendering
        OutF.Add(NewFaccia)
        Return OutF
    End Function
    ''' <summary>
    ''' Only Centro moves. The outline is derived from it, Raggio and the rotation angles.
    ''' </summary>
    Public Sub Trasla(dx As Single, dy As Single, dz As Single) Implements IOggettoDraw.Trasla
        Centro.X += dx
        Centro.Y += dy
        Centro.Z += dz
    End Sub
    Public Function CopiaTraslata(dx As Single, dy As Single, dz As Single, ouNames As HashSet(Of String), ocNames As HashSet(Of String)) As IOggettoDraw Implements IOggettoDraw.CopiaTraslata
        ' ID, IdOggettoPadre and Hide are not copied.
        Return New Cerchio With {.Centro = New Point3D(Centro.X + dx, Centro.Y + dy, Centro.Z + dz), .Raggio = Raggio, .Alfa = Alfa, .Beta = Beta, .Gamma = Gamma, .TipoLinea = TipoLinea, .ColoreLinea = ColoreLinea, .SpessoreLinea = SpessoreLinea, .Campitura = Campitura, .ColoreRifObj = ColoreRifObj, .Immagine = Immagine, .ZOrder = ZOrder}
    End Function
End Class

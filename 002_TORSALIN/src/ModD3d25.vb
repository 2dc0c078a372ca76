' Holds the drawing's shared scene state as module-level globals: one list per entity kind,
' selection and clipboard sets, the current and previous drawing commands, and the global
' DrawContext. It also renders the scene from that state. DisegnaScene is the frame routine: it
' clears the output, rebuilds FacceVisibili and resolves the light position. It then paints ground
' shadows, faces with their object shadows, command previews, vertices, axes and the light point,
' in that order, so later layers cover earlier ones. DetAngoloRadP1P2eAsse and RuotaAttornoAsse
' work as a pair: the first measures an angle in the plane of the current view and reports the
' axis through its ByRef argument, and the second rotates a point by that angle about that axis.
Imports System.Drawing
Imports System.Drawing.Drawing2D

Partial Public Module ModD3d25

    Public DirLav As Object = ""
    Public DirFileImage As Object = ""
    Public Linee As New List(Of Linea)
    Public Polilinee As New List(Of Polilinea)
    Public Curve As New List(Of Curva)
    Public Superfici As New List(Of Superficie)
    Public Cerchi As New List(Of Cerchio)
    Public Archi As New List(Of Arco)
    Public Testi As New List(Of Testo)
    Public Immagini As New List(Of Immagine)
    Public Quote As New List(Of Quota)
    Public Cubi As New List(Of Cubo)
    Public Sfere As New List(Of Sfera)
    Public Cilindri As New List(Of Cilindro)
    Public Piramidi As New List(Of Piramide)
    Public Parallelepipedi As New List(Of Parallelepipedo)
    Public Coni As New List(Of Cono)
    Public Poliedri As New List(Of Poliedro)
    Public OggettiComposti As New List(Of OggettoComposto)
    ''' <summary>
    ''' A HashSet, so an object is selected at most once; DisegnaScene uses its count to choose the
    ''' preview method.
    ''' </summary>
    Public OggettiSelezionati As New HashSet(Of IOggettoDraw)
    Public FacceVisibili As New List(Of Faccia3D)
    Public OggettoAttivo As IOggettoDraw = Nothing
    Public VerticiSelezionati As New List(Of VerticeSelezionato)
    Public OggettiAppunti As New HashSet(Of IOggettoDraw)
    ''' <summary>
    ''' The names match the list fields above, one per base type and 16 in all; OggettiComposti is
    ''' not among them.
    ''' </summary>
    Public tipiBase() As String = {"Linee", "Polilinee", "Curve", "Superfici", "Cerchi", "Archi", "Testi", "Immagini", "Quote", "Cubi",
        "Sfere", "Cilindri", "Piramidi", "Parallelepipedi", "Coni", "Poliedri"}       'lista tipi solo oggetti base (no composti)

    Public ComandoDisegno As New ComaDis
    Public ComandoDisegnoPrec As New ComaDis
    ''' <summary>
    ''' Starting view with no rotation and zoom 20, so anti-aliasing stays off until zoom goes above
    ''' 20. The grid runs from -30 to 30 in X and Y with step 1 on plane Z=0.
    ''' </summary>
    Public DCglobale As New DrawContext With {.X0 = 0, .Y0 = 0, .Z0 = 0,
            .angRotX = 0, .angRotY = 0, .angRotZ = 0,
            .percZoom = 20,
            .posCursore = New PointF(0, 0),
            .isDragging = False,
            .lastMousePos = New Point(0, 0),
            .shiftPressed = False,
            .ctrlPressed = False,
            .xMouse = -10,
            .yMouse = -10,
            .passoGrid = 1,
            .xGridMin = -30,
            .yGridMin = -30,
            .xGridMax = 30,
            .yGridMax = 30,
            .zGrid = 0}

    Public Const EPS As Single = 0.00001F
    Private Const ROT_SENS_XY As Single = 0.35F
    Private Const ROT_SENS_Z As Single = 1.0F
    Private Const MIN_RADIUS2 As Single = 9.0F
    Private Const MIN_ZOOM_ROT As Single = 0.2F

    ''' <summary>
    ''' Commands during which DisegnaScene draws a preview; Contains ignores case because of
    ''' OrdinalIgnoreCase.
    ''' </summary>
    Public ReadOnly ComandiXanteprima As New HashSet(Of String)(StringComparer.OrdinalIgnoreCase) From {
            "Sposta2Fase",
            "Copia2Fase",
            "Estrudi2Fase",
            "Ruota2Fase",
            "Specchio2Fase",
            "Stira2Fase",
            "Scala2Fase",
            "Incolla Dagli Appunti",
            "Mostra Informazioni"}


    Public lastPosInfo As PointF
    Private ReadOnly PenGold As New Pen(Color.Goldenrod, 1.0F)

    ''' <summary>
    ''' Returns the smallest screen rectangle holding every projected corner of box, each corner
    ''' passed through Ruota3Dglobale and then Proietta. For example, corners landing on X 10..30
    ''' and Y 5..40 give Left 10, Top 5, Width 20, Height 35.
    ''' </summary>
    Public Function ProjectBox3DToRect(box As Box3D, dc As DrawContext) As RectangleF
        'Calcola il rettangolo bounding box in coordinate schermo 
        'per il box passato come parametro
        Dim minX As Single = Single.PositiveInfinity
        Dim minY As Single = Single.PositiveInfinity
        Dim maxX As Single = Single.NegativeInfinity
        Dim maxY As Single = Single.NegativeInfinity

        For Each p In box.Corners()       'restituisce 8 vertici
            Dim pProj As PointF = Proietta(Ruota3Dglobale(p, dc), dc)
            ' Corners whose projection is NaN or infinite are dropped, so one bad corner cannot
            ' stretch the rectangle or turn it into NaN.
            If Single.IsNaN(pProj.X) OrElse Single.IsNaN(pProj.Y) OrElse
                Single.IsInfinity(pProj.X) OrElse Single.IsInfinity(pProj.Y) Then
                Continue For     'scarta punto
            End If

            If pProj.X < minX Then minX = pProj.X
            If pProj.Y < minY Then minY = pProj.Y
            If pProj.X > maxX Then maxX = pProj.X
            If pProj.Y > maxY Then maxY = pProj.Y
        Next

        ' If minX is still +infinity, no corner survived. The NaN location with zero size lets
        ' callers spot an empty result, since every comparison with NaN is false.
        If minX = Single.PositiveInfinity Then
            Return New RectangleF(Single.NaN, Single.NaN, 0, 0)
        End If
        Return RectangleF.FromLTRB(minX, minY, maxX, maxY)
    End Function

    '-------------------------------------------------------------------
    Public Function DetAngoloRadP1P2eAsse(P1 As Point3D, P2 As Point3D, Optional ByRef asse As String = "") As Double
        '-------------------------------------------------------------------
        Select Case DCglobale.TipoVista
            ' Gives the angle of P1→P2 in the plane seen by the current view and writes the axis
            ' normal to that plane into asse for RuotaAttornoAsse. Opposite views negate the angle
            ' because they see the plane mirrored: in Alto, P1=(0,0,0) and P2=(1,1,5) give
            ' atan2(1,1)=π/4 with asse Z and the Z values are ignored; Basso gives -π/4.
            Case "Alto", "Basso"
                'Stesso asse Z: ang=atn(dy/dx) su piano X,Y
                Dim dx As Double = P2.X - P1.X : Dim dy As Double = P2.Y - P1.Y
                Dim ang As Double = Math.Atan2(dy, dx)
                If DCglobale.TipoVista = "Basso" Then ang = -ang
                asse = "Z"
                Return ang

            Case "Fronte", "Retro"
                'Stesso asse Y: ang=aten(dz/dx) su piano X,Z
                Dim dx As Double = P2.X - P1.X : Dim dz As Double = P2.Z - P1.Z
                Dim ang As Double = Math.Atan2(dz, dx)
                If DCglobale.TipoVista = "Retro" Then ang = -ang
                asse = "Y"
                Return ang

            Case "FacciaDX", "FacciaSX"
                'Stesso asse X: ang=atn(dz/dy) su piano Y, Z
                Dim dy As Double = P2.Y - P1.Y : Dim dz As Double = P2.Z - P1.Z
                Dim ang As Double = Math.Atan2(dz, dy)
                If DCglobale.TipoVista = "FacciaSX" Then ang = -ang
                asse = "X"
                Return ang

            ' Any other view string, axonometric ones included, falls back to the X,Y plane and
            ' axis Z with no mirroring.
            Case Else
                'Altre viste (assonometrica): usa il piano X,Y
                Dim dx As Double = P2.X - P1.X : Dim dy As Double = P2.Y - P1.Y
                asse = "Z"           'default
                Return Math.Atan2(dy, dx)   'approx
        End Select
    End Function

    '-------------------------------------------------------------------
    Public Function RuotaAttornoAsse(p As Point3D,
                                     centro As Point3D,
                                     angoloRad As Double,
                                     asse As String) As Point3D
        '-------------------------------------------------------------------
        ' —— trasla ——
        Dim x0 As Double = p.X - centro.X
        ' Coordinates are taken relative to centro so the rotation pivots there. Each case adds
        ' centro back and keeps the coordinate along the rotation axis unchanged.
        Dim y0 As Double = p.Y - centro.Y
        Dim z0 As Double = p.Z - centro.Z

        Select Case asse
            ' Positive angles turn counter-clockwise seen from +Z: p=(1,0,0) with centro at the
            ' origin and angle π/2 gives (0,1,0), up to rounding.
            Case "Z"
                ' Rotazione standard (dritta = destrorsa)
                Dim xNew As Double = x0 * Math.Cos(angoloRad) - y0 * Math.Sin(angoloRad)
                Dim yNew As Double = x0 * Math.Sin(angoloRad) + y0 * Math.Cos(angoloRad)

                'ruota attorno Z, Z resta
                Return New Point3D(xNew + centro.X, yNew + centro.Y, p.Z)

            ' These signs turn +Z toward +X for positive angles, the right-handed rotation about
            ' Y: (0,0,1) rotated by π/2 becomes (1,0,0).
            Case "Y"   'ruota su XZ, Y resta
                'ruota attorno Y: 
                Dim xNew As Double = x0 * Math.Cos(angoloRad) + z0 * Math.Sin(angoloRad)
                Dim zNew As Double = -x0 * Math.Sin(angoloRad) + z0 * Math.Cos(angoloRad)

                'ruota attorno Y, Y resta
                Return New Point3D(xNew + centro.X, p.Y, zNew + centro.Z)

            Case "X"  'ruota su YZ, X resta
                'ruota attorno X: 
                Dim yNew As Double = y0 * Math.Cos(angoloRad) - z0 * Math.Sin(angoloRad)
                Dim zNew As Double = y0 * Math.Sin(angoloRad) + z0 * Math.Cos(angoloRad)

                'ruota attorno X
                Return New Point3D(p.X, yNew + centro.Y, zNew + centro.Z)
            ' An unrecognised axis string leaves the point where it was.
            Case Else
                Return p
        End Select
    End Function

    ''' <summary>
    ''' Paints one full frame onto dc.Output. The order of the steps is the stacking order, so each
    ''' layer is drawn over the ones before it.
    ''' </summary>
    Public Sub DisegnaScene()
        ' Disegna tutti gli elementi della scena usando il contesto di disegno
        Dim maxMinAnt As Integer = -1
        Dim MinAnt As Single
        '---prepara context per disegno corrente
        Dim dc As DrawContext = DCglobale
        ' The visible area is grown by 2 pixels on each side and used below to skip faces whose 2D
        ' box lies wholly off screen.
        Dim screenRect As New RectangleF(0, 0, dc.area.Width, dc.area.Height)
        screenRect.Inflate(2, 2)              'piccolo margine

        '=== ALTA QUALITA GRAFICA PER ZOOM AVANZATI ===
        '-- SmoothingMode.AntiAlias
        '-- PixelOffsetMode.Half per testi / immagini
        Dim cmd = ComandoDisegno.Descr
        Dim usaLavoro = (cmd = "Sposta2Fase" OrElse
                 cmd = "Copia2Fase" OrElse
                 cmd = "Ruota2Fase" OrElse
                 cmd = "Specchio2Fase" OrElse
                 cmd = "Scala2Fase" OrElse
                 cmd = "Stira2Fase" OrElse
                 cmd = "Incolla Dagli Appunti")

        ' Anti-aliasing is used only above zoom 20; at 20 or below, lines are drawn without
        ' smoothing.
        dc.Output.SmoothingMode =
            If(dc.percZoom > 20, SmoothingMode.AntiAlias, SmoothingMode.None)


        dc.Output.PixelOffsetMode = PixelOffsetMode.Half
        ' Clearing first removes the previous frame; everything after this draws over the
        ' background colour.
        dc.Output.Clear(dc.ColoreSfondo)         ' Pulisce schermo

        ' The grid is drawn right after clearing so faces and shadows cover it.
        ' AggiornaFacceVisibili then rebuilds FacceVisibili before the shadow and face passes read
        ' it.
        If dc.DisGrid Then
            DisegnaGrigliaPianoZ(dc)        ' Disegna griglia a piano Z=0
        End If

        'NON visibili tutte le facce visibili della scena!
        '-ORA SOLO FACCE VISIBILI PER VISTA CORRENTE
        AggiornaFacceVisibili(dc)          ' potrebbe usare dc

        If maxMinAnt <> -1 Then
            MinAnt = Now.Second * 1000 + Now.Millisecond - maxMinAnt
            ScriviComandoStorico(vbCrLf & "AggiornaFacceVisibili" & vbCrLf, Nothing)
            ScriviComandoStorico($"{Int(MinAnt / 60000)} min {(MinAnt Mod 60000) / 1000} sec" & vbCrLf, Nothing)
        End If

        '-----------Controlli luce prima di ombre-----------
        Dim LuceX0 As Single = dc.LuceX
        Dim LuceY0 As Single = dc.LuceY
        Dim LuceZ0 As Single = dc.LuceZ

        ' A light at exactly (0,0,0) is treated as unset and replaced by a position computed from
        ' the three view angles, with 100,100,100 as the other arguments. Any non-zero component
        ' keeps the stored position.
        If LuceX0 = 0 And LuceY0 = 0 And LuceZ0 = 0 Then
            Dim PuntoLuce As Point3D = CalcolaPosizioneLuceDallaVista(dc.angRotX, dc.angRotY, dc.angRotZ, 100, 100, 100)
            LuceX0 = CSng(PuntoLuce.X)
            LuceY0 = CSng(PuntoLuce.Y)
            LuceZ0 = CSng(PuntoLuce.Z)
        End If

        ' The resolved position is written to dc so the shadow routines and DisegnaPuntoLuce below
        ' use the same light.
        dc.LuceX = LuceX0
        dc.LuceY = LuceY0
        dc.LuceZ = LuceZ0

        '---Disegna Ombre sulla terra prima di facce visibili---
        If dc.LuceAttiva And dc.OmbraTerraAttiva Then
            ' Ground shadows are painted before any face so the faces are drawn over them.
            Ombra.DisegnaOmbreATerra(FacceVisibili, dc)

            If maxMinAnt <> -1 Then
                MinAnt = Now.Second * 1000 + Now.Millisecond - maxMinAnt
                ScriviComandoStorico(vbCrLf & "DisegnoOmbreATerra" & vbCrLf, Nothing)
                ScriviComandoStorico($"{Int(MinAnt / 60000)} min {(MinAnt Mod 60000) / 1000} sec" & vbCrLf, Nothing)
            End If
        End If

        'disegno facce visibili
        For Each fc As Faccia3D In FacceVisibili
            ' Faces with no projected 2D points are skipped, and so are faces whose bounding box
            ' misses screenRect.
            If fc.Punti2D Is Nothing Then Continue For
            If Not BoundingBox(fc.Punti2D).IntersectsWith(screenRect) Then Continue For

            DisegnaFaccia(fc, dc)   'disegna singola faccia
            ' Object shadows follow each face at once, so faces later in FacceVisibili can paint
            ' over them.
            If dc.LuceAttiva And dc.OmbraOggettiAttiva Then
                Ombra.DisegnaOmbreSuOggetti(FacceVisibili, dc, fc)
            End If
        Next

        ' The preview step below picks its method by selection count. More than 1000 uses
        ' DisegnaSceneAnteprimaRapida2, 301 to 1000 uses DisegnaSceneAnteprimaRapida3, and
        ' anything else uses DisegnaSceneAnteprima. For example, 500 selected objects get Rapida3.
        If maxMinAnt <> -1 Then
            Dim MinAToAll As Single = Now.Second * 1000 + Now.Millisecond - maxMinAnt
            ScriviComandoStorico(vbCrLf & "DisegnoFacceVisibili" & vbCrLf, Nothing)
            ScriviComandoStorico($"{Int(MinAToAll / 60000)} min {(MinAToAll Mod 60000) / 1000} sec" & vbCrLf, Nothing)
        End If

        '---Disegna Anteprime ----
        If ComandiXanteprima.Contains(ComandoDisegno.Descr) Then

            '----Quantità oggetti selezionati >1000----
            If OggettiSelezionati IsNot Nothing AndAlso OggettiSelezionati.Count > 1000 Then
                'anteprima ad oggetto rettangolo bounding box Az Rot Zoom
                DisegnaSceneAnteprimaRapida2(dc, screenRect)
            ElseIf OggettiSelezionati IsNot Nothing AndAlso OggettiSelezionati.Count > 300 Then
                'anteprima ad oggetto senza calcolare linee
                DisegnaSceneAnteprimaRapida3(dc, screenRect)
            Else
                'normale anteprima ad oggetto accurato ma lento 
                DisegnaSceneAnteprima(dc, screenRect)
            End If
            If maxMinAnt <> -1 Then
                Dim MinAto As Single = Now.Second * 1000 + Now.Millisecond - maxMinAnt
                ScriviComandoStorico(vbCrLf & "Anteprime" & vbCrLf, Nothing)
                ScriviComandoStorico($"{Int(MinAto / 60000)} min {(MinAto Mod 60000) / 1000} sec" & vbCrLf, Nothing)
            End If
        End If

        '---Disegna vertici 3D, no se GrilLog o >2000 oggetti visibili
        Dim DisVerticiEff As Boolean =
        dc.VisualizzaNvertici <> "NO" AndAlso FacceVisibili.Count < 2000
        ' Vertices are drawn unless VisualizzaNvertici is "NO" or there are 2000 or more visible
        ' faces. In "Solo Selezionati" mode they are also dropped when nothing is selected and no
        ' object is active.
        If DisVerticiEff AndAlso dc.VisualizzaNvertici = "Solo Selezionati" Then
            If OggettiSelezionati.Count = 0 AndAlso OggettoAttivo Is Nothing Then
                DisVerticiEff = False
            End If
        End If

        If DisVerticiEff Then            '=attivo e visibilIn occhio
            DisegnaSceneVertici(dc)
            If maxMinAnt <> -1 Then
                Dim MinAVID As Single = Now.Second * 1000 + Now.Millisecond - maxMinAnt
                ScriviComandoStorico(vbCrLf & "Vertici&ID" & vbCrLf, Nothing)
                ScriviComandoStorico($"{Int(MinAVID / 60000)} min {(MinAVID Mod 60000) / 1000} sec" & vbCrLf, Nothing)
            End If
        End If

        'Disegna assi
        If dc.DisAssi Then DisegnaAssi(New Point3D(0, 0, 0), 3.0F, dc)

        '---Disegna Punto Luce e vettore
        If dc.LuceAttiva And dc.DisPuntoLuce Then
            ' The light point comes after the axes (drawn at the origin with length 3), so it sits
            ' on top of everything else. It needs both LuceAttiva and DisPuntoLuce.
            Ombra.DisegnaPuntoLuce(dc)
        End If

        If maxMinAnt <> -1 Then
            Dim MinATot As Single = Now.Second * 1000 + Now.Millisecond - maxMinAnt
            ScriviComandoStorico(vbCrLf & "FineDisegna" & vbCrLf, Nothing)
            ScriviComandoStorico($"{Int(MinATot / 60000)} min {(MinATot Mod 60000) / 1000} sec" & vbCrLf, Nothing)
        End If
    End Sub

End Module

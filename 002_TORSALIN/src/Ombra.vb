Imports System.Drawing
Imports System.Drawing.Drawing2D

''' <summary>
''' Ombre portate dal punto luce (DrawContext.LuceX/Y/Z, coordinate del mondo): sul piano di terra
''' (il piano della griglia, z = zGrid) e sulle facce degli oggetti. Ogni faccia viene proiettata
''' dal punto luce sul piano ricevente e disegnata con un colore scuro semitrasparente; le ombre
''' che si sovrappongono non si scuriscono a vicenda perché vengono riempite in un unico percorso.
''' </summary>
Public Module Ombra

    ''' <summary>Frazione minima di distanza dal piano (rispetto alla luce) perché un punto proietti ombra.</summary>
    Private Const H_MIN As Double = 0.000001
    ''' <summary>Oltre questa frazione il punto è quasi all'altezza della luce: l'ombra andrebbe all'infinito.</summary>
    Private Const H_MAX As Double = 0.995

    ''' <summary>
    ''' Disegna le ombre a terra delle facce date, proiettate dal punto luce sul piano z = zGrid.
    ''' Va chiamata prima di disegnare le facce, che poi coprono le ombre. Con la luce sotto o sul
    ''' piano di terra non c'è ombra.
    ''' </summary>
    Public Sub DisegnaOmbreATerra(facce As IEnumerable(Of Faccia3D), dc As DrawContext)
        If facce Is Nothing OrElse dc Is Nothing OrElse dc.Output Is Nothing Then Exit Sub
        Dim L As New Point3D(dc.LuceX, dc.LuceY, dc.LuceZ)
        Dim zTerra As Double = dc.zGrid
        If L.Z <= zTerra + ModD3d25.EPS Then Exit Sub

        Dim nTerra As New Vector3D(0, 0, 1)
        Dim p0Terra As New Point3D(0, 0, zTerra)

        Using gp As New GraphicsPath(FillMode.Winding)
            Dim linee As New List(Of (A As PointF, B As PointF, W As Single))
            For Each f In facce
                AggiungiOmbraFaccia(f, L, p0Terra, nTerra, dc, gp, linee)
            Next
            DisegnaPercorsoOmbra(gp, linee, dc)
        End Using
    End Sub

    ''' <summary>
    ''' Disegna le ombre che le facce date proiettano sulla faccia ricevente. Con faccia = Nothing
    ''' ogni faccia visibile delle facce date fa da ricevente (si chiama dopo aver disegnato tutte
    ''' le facce). L'ombra è ritagliata sul contorno a schermo della ricevente e appare solo se il
    ''' lato visibile della ricevente è rivolto alla luce (altrimenti è già in ombra per
    ''' l'illuminazione).
    ''' </summary>
    Public Sub DisegnaOmbreSuOggetti(facce As IEnumerable(Of Faccia3D), dc As DrawContext, faccia As Faccia3D)
        If facce Is Nothing OrElse dc Is Nothing OrElse dc.Output Is Nothing Then Exit Sub
        Dim listaFacce As List(Of Faccia3D) = If(TryCast(facce, List(Of Faccia3D)), facce.ToList())

        If faccia IsNot Nothing Then
            DisegnaOmbreSuFaccia(listaFacce, dc, faccia)
        Else
            For Each fr In listaFacce
                If fr IsNot Nothing AndAlso fr.Visibile Then DisegnaOmbreSuFaccia(listaFacce, dc, fr)
            Next
        End If
    End Sub

    ''' <summary>
    ''' Segna la posizione della luce: un piccolo sole giallo nel punto luce, il vettore tratteggiato
    ''' dalla luce verso l'origine (sul piano della griglia) e le coordinate.
    ''' </summary>
    Public Sub DisegnaPuntoLuce(dc As DrawContext)
        If dc Is Nothing OrElse dc.Output Is Nothing Then Exit Sub
        Dim g As Graphics = dc.Output
        Dim L As New Point3D(dc.LuceX, dc.LuceY, dc.LuceZ)
        Dim pL As PointF = ModD3d25.Proietta(ModD3d25.Ruota3Dglobale(L, dc), dc)
        Dim pO As PointF = ModD3d25.Proietta(ModD3d25.Ruota3Dglobale(New Point3D(0, 0, dc.zGrid), dc), dc)
        If Single.IsNaN(pL.X) OrElse Single.IsNaN(pL.Y) OrElse Single.IsInfinity(pL.X) OrElse Single.IsInfinity(pL.Y) Then Exit Sub

        ' --- vettore luce -> origine, con punta di freccia
        Using penV As New Pen(Color.Orange, 1)
            penV.DashStyle = DashStyle.Dash
            g.DrawLine(penV, pL, pO)
        End Using
        Dim dx As Single = pO.X - pL.X, dy As Single = pO.Y - pL.Y
        Dim lung As Single = CSng(Math.Sqrt(dx * dx + dy * dy))
        If lung > 12 Then
            Dim ux As Single = dx / lung, uy As Single = dy / lung
            Dim punta() As PointF = {pO,
                New PointF(pO.X - 9 * ux + 4 * uy, pO.Y - 9 * uy - 4 * ux),
                New PointF(pO.X - 9 * ux - 4 * uy, pO.Y - 9 * uy + 4 * ux)}
            Using br As New SolidBrush(Color.Orange)
                g.FillPolygon(br, punta)
            End Using
        End If

        ' --- sole: disco e raggi
        Dim r As Single = 6
        Using penR As New Pen(Color.Orange, 1.5F)
            For k As Integer = 0 To 7
                Dim a As Double = k * Math.PI / 4
                Dim c As Single = CSng(Math.Cos(a)), s As Single = CSng(Math.Sin(a))
                g.DrawLine(penR, pL.X + (r + 2) * c, pL.Y + (r + 2) * s, pL.X + (r + 6) * c, pL.Y + (r + 6) * s)
            Next
            Using br As New SolidBrush(Color.Yellow)
                g.FillEllipse(br, pL.X - r, pL.Y - r, 2 * r, 2 * r)
            End Using
            g.DrawEllipse(penR, pL.X - r, pL.Y - r, 2 * r, 2 * r)
        End Using

        Using fnt As New Font("Arial", 8)
            Using br As New SolidBrush(If(ModD3d25.IsColorDark(dc.ColoreSfondo), Color.Yellow, Color.DarkOrange))
                g.DrawString($"Luce ({L.X:0.00}; {L.Y:0.00}; {L.Z:0.00})", fnt, br, pL.X + r + 8, pL.Y - r)
            End Using
        End Using
    End Sub

    ' ---------------------------------------------------------------
    '  Supporto
    ' ---------------------------------------------------------------

    ''' <summary>Ombre di tutte le facce date sulla sola faccia ricevente fr.</summary>
    Private Sub DisegnaOmbreSuFaccia(facce As List(Of Faccia3D), dc As DrawContext, fr As Faccia3D)
        If fr Is Nothing OrElse fr.Punti3D Is Nothing OrElse fr.Punti3D.Length < 3 Then Exit Sub
        If ModD3d25.IsFacciaAperta(fr) OrElse fr.Campitura = "Trasparente" Then Exit Sub
        If TypeOf fr.OggettoOrigine Is Testo OrElse TypeOf fr.OggettoOrigine Is Quota Then Exit Sub

        Dim n As Vector3D = ModD3d25.CalcolaNormale(fr.Punti3D)
        If n.Length() < 0.5 Then Exit Sub
        Dim L As New Point3D(dc.LuceX, dc.LuceY, dc.LuceZ)
        Dim p0 As Point3D = fr.Punti3D(0)
        Dim dLuce As Double = n.X * (L.X - p0.X) + n.Y * (L.Y - p0.Y) + n.Z * (L.Z - p0.Z)
        If Math.Abs(dLuce) < ModD3d25.EPS Then Exit Sub    ' luce nel piano della faccia

        ' Il lato che si vede deve essere quello illuminato (osservatore verso +Z della vista)
        Dim nVista As Point3D = ModD3d25.Ruota3Dglobale(New Point3D(n.X, n.Y, n.Z), dc)
        If nVista Is Nothing OrElse Math.Sign(nVista.Z) <> Math.Sign(dLuce) Then Exit Sub

        Dim contorno As PointF() = fr.Punti2D
        If contorno Is Nothing OrElse contorno.Length < 3 Then
            contorno = fr.Punti3D.Select(Function(p) ModD3d25.Proietta(ModD3d25.Ruota3Dglobale(p, dc), dc)).ToArray()
        End If

        Using gp As New GraphicsPath(FillMode.Winding)
            Dim linee As New List(Of (A As PointF, B As PointF, W As Single))
            For Each fc In facce
                If fc Is Nothing OrElse fc Is fr Then Continue For
                AggiungiOmbraFaccia(fc, L, p0, n, dc, gp, linee)
            Next
            If gp.PointCount = 0 AndAlso linee.Count = 0 Then Exit Sub

            Dim g As Graphics = dc.Output
            Dim stato As GraphicsState = g.Save()
            Try
                Using clipPath As New GraphicsPath(FillMode.Alternate)
                    clipPath.AddPolygon(contorno)
                    g.SetClip(clipPath, CombineMode.Intersect)
                End Using
                DisegnaPercorsoOmbra(gp, linee, dc)
            Finally
                g.Restore(stato)
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Proietta la faccia f dal punto luce L sul piano (p0, n) e la aggiunge al percorso delle
    ''' ombre (o alle linee, per le facce aperte). Si tiene solo la parte della faccia compresa tra
    ''' il piano e la luce.
    ''' </summary>
    Private Sub AggiungiOmbraFaccia(f As Faccia3D, L As Point3D, p0 As Point3D, n As Vector3D, dc As DrawContext,
                                    gp As GraphicsPath, linee As List(Of (A As PointF, B As PointF, W As Single)))
        If f Is Nothing OrElse f.Punti3D Is Nothing OrElse f.Punti3D.Length < 2 Then Exit Sub
        Dim o As IOggettoDraw = f.OggettoOrigine
        ' Testi e quote non portano ombra
        If TypeOf o Is Testo OrElse TypeOf o Is Quota Then Exit Sub

        Dim aperta As Boolean = ModD3d25.IsFacciaAperta(f)
        ' Le facce chiuse trasparenti lasciano passare la luce
        If Not aperta AndAlso f.Campitura = "Trasparente" Then Exit Sub

        ' h = distanza dal piano in frazioni della distanza della luce (0 sul piano, 1 alla luce)
        Dim dLuce As Double = n.X * (L.X - p0.X) + n.Y * (L.Y - p0.Y) + n.Z * (L.Z - p0.Z)
        If Math.Abs(dLuce) < ModD3d25.EPS Then Exit Sub
        Dim h As Func(Of Point3D, Double) = Function(p As Point3D) (n.X * (p.X - p0.X) + n.Y * (p.Y - p0.Y) + n.Z * (p.Z - p0.Z)) / dLuce

        ' Scarto rapido: nessun punto tra piano e luce
        Dim qualcuno As Boolean = False
        For Each p In f.Punti3D
            Dim hp = h(p)
            If hp > H_MIN AndAlso hp < 1 Then qualcuno = True : Exit For
        Next
        If Not qualcuno Then Exit Sub

        Dim proietta2D As Func(Of Point3D, PointF) = Function(p As Point3D) As PointF
                             ' q = L + (p − L) / (1 − h): punto del piano sulla retta luce–p
                             Dim s As Double = 1.0 / (1.0 - h(p))
                             Dim q As New Point3D(L.X + (p.X - L.X) * s, L.Y + (p.Y - L.Y) * s, L.Z + (p.Z - L.Z) * s)
                             Return ModD3d25.Proietta(ModD3d25.Ruota3Dglobale(q, dc), dc)
                         End Function

        If aperta Then
            ' Linee: ogni tratto ritagliato e proiettato
            Dim w As Single = 1
            If f.Spessore > 0 Then w = Math.Max(1.0F, Math.Min(1000.0F, f.Spessore * dc.percZoom))
            For i As Integer = 0 To f.Punti3D.Length - 2
                Dim tratto = RitagliaTraLuceEPiano(New List(Of Point3D) From {f.Punti3D(i), f.Punti3D(i + 1)}, h, False)
                If tratto.Count = 2 Then linee.Add((proietta2D(tratto(0)), proietta2D(tratto(1)), w))
            Next
        Else
            Dim poly = RitagliaTraLuceEPiano(f.Punti3D.ToList(), h, True)
            If poly.Count < 3 Then Exit Sub
            Dim pts2D As PointF() = poly.Select(proietta2D).ToArray()
            If pts2D.Any(Function(p) Single.IsNaN(p.X) OrElse Single.IsNaN(p.Y) OrElse Single.IsInfinity(p.X) OrElse Single.IsInfinity(p.Y)) Then Exit Sub
            ' Stesso verso per tutti i poligoni: con FillMode.Winding le sovrapposizioni restano piene
            If AreaConSegno(pts2D) < 0 Then Array.Reverse(pts2D)
            gp.AddPolygon(pts2D)
        End If
    End Sub

    ''' <summary>
    ''' Ritaglia il poligono (chiuso) o il segmento (aperto) alla fascia H_MIN ≤ h ≤ H_MAX
    ''' (Sutherland–Hodgman su due semispazi).
    ''' </summary>
    Private Function RitagliaTraLuceEPiano(pts As List(Of Point3D), h As Func(Of Point3D, Double), chiuso As Boolean) As List(Of Point3D)
        Dim r = RitagliaSemispazio(pts, Function(p) h(p) - H_MIN, chiuso)
        Return RitagliaSemispazio(r, Function(p) H_MAX - h(p), chiuso)
    End Function

    ''' <summary>Tiene la parte con valore(p) ≥ 0; i lati che attraversano lo zero sono tagliati.</summary>
    Private Function RitagliaSemispazio(pts As List(Of Point3D), valore As Func(Of Point3D, Double), chiuso As Boolean) As List(Of Point3D)
        Dim out As New List(Of Point3D)
        If pts Is Nothing OrElse pts.Count = 0 Then Return out
        Dim n As Integer = pts.Count
        Dim nLati As Integer = If(chiuso, n, n - 1)
        If Not chiuso AndAlso valore(pts(0)) >= 0 Then out.Add(pts(0))
        For i As Integer = 0 To nLati - 1
            Dim a = pts(i)
            Dim b = pts((i + 1) Mod n)
            Dim va = valore(a), vb = valore(b)
            If (va >= 0) <> (vb >= 0) Then
                Dim t As Double = va / (va - vb)
                out.Add(New Point3D(a.X + (b.X - a.X) * t, a.Y + (b.Y - a.Y) * t, a.Z + (b.Z - a.Z) * t))
            End If
            If vb >= 0 Then out.Add(b)
        Next
        ' Nel caso chiuso il primo punto è già stato aggiunto come "b" dell'ultimo lato
        Return out
    End Function

    Private Function AreaConSegno(p As PointF()) As Double
        Dim s As Double = 0
        For i As Integer = 0 To p.Length - 1
            Dim j = (i + 1) Mod p.Length
            s += CDbl(p(i).X) * p(j).Y - CDbl(p(j).X) * p(i).Y
        Next
        Return s / 2
    End Function

    ''' <summary>Riempie le ombre raccolte con il colore d'ombra e traccia le ombre delle linee.</summary>
    Private Sub DisegnaPercorsoOmbra(gp As GraphicsPath, linee As List(Of (A As PointF, B As PointF, W As Single)), dc As DrawContext)
        Dim col As Color = ColoreOmbra(dc)
        If gp.PointCount > 0 Then
            Using br As New SolidBrush(col)
                dc.Output.FillPath(br, gp)
            End Using
        End If
        For Each l In linee
            Using pen As New Pen(col, l.W)
                pen.StartCap = LineCap.Round : pen.EndCap = LineCap.Round
                dc.Output.DrawLine(pen, l.A, l.B)
            End Using
        Next
    End Sub

    ''' <summary>
    ''' Nero semitrasparente: più la luce è forte rispetto all'ambiente (Max − Min intensità), più
    ''' l'ombra è scura.
    ''' </summary>
    Private Function ColoreOmbra(dc As DrawContext) As Color
        Dim contrasto As Single = dc.MaxIntensitaLuce - dc.MinIntensitaLuce
        Dim alfa As Integer = CInt(Math.Max(40, Math.Min(200, 160 * contrasto)))
        Return Color.FromArgb(alfa, 0, 0, 0)
    End Function

End Module

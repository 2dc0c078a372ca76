''' <summary>
''' Campionatori di curve per polilinee "raccordate" (Curva, Polilinea, anteprima DrawPoly):
''' Bezier e Catmull-Rom passanti per tutti i punti, B-spline cubica "clamped" che passa solo per
''' il primo e l'ultimo punto. Il passo ds è in unità del mondo: ogni tratto viene diviso in
''' parti lunghe circa ds.
''' </summary>
Public Module ModBspline

    ''' <summary>
    ''' Curva di Bezier cubica a tratti che passa per tutti i punti. Le maniglie di ogni vertice
    ''' seguono la tangente (direzione tra il punto precedente e il successivo) e sono lunghe un
    ''' terzo del tratto a cui appartengono, così tratti corti non producono anse.
    ''' </summary>
    ''' <param name="pts">Punti di passaggio.</param>
    ''' <param name="ds">Passo di campionamento in unità del mondo.</param>
    ''' <returns>Punti campionati, primo e ultimo coincidono con quelli dati.</returns>
    Public Function SampleBezierPassante(pts As List(Of Point3D), ds As Single) As List(Of Point3D)
        Dim base As List(Of Point3D) = PuntiDistinti(pts)
        If base.Count < 3 Then Return base

        Dim n As Integer = base.Count
        ' Tangenti unitarie: agli estremi la direzione del primo/ultimo tratto
        Dim tang(n - 1) As Vector3D
        For i As Integer = 0 To n - 1
            Dim pPrec As Point3D = base(Math.Max(0, i - 1))
            Dim pSucc As Point3D = base(Math.Min(n - 1, i + 1))
            tang(i) = New Vector3D(pSucc.X - pPrec.X, pSucc.Y - pPrec.Y, pSucc.Z - pPrec.Z).Normalize()
        Next

        Dim passo As Double = PassoValido(base, ds)
        Dim out As New List(Of Point3D) From {base(0)}
        For i As Integer = 0 To n - 2
            Dim p0 As Point3D = base(i)
            Dim p3 As Point3D = base(i + 1)
            Dim lung As Double = ModD3d25.Distanza(p0, p3)
            ' Maniglie a un terzo della corda lungo le tangenti
            Dim p1 As Point3D = p0 + tang(i) * (lung / 3.0)
            Dim p2 As Point3D = p3 - tang(i + 1) * (lung / 3.0)
            Dim nSeg As Integer = NumeroSuddivisioni(lung, passo)
            For k As Integer = 1 To nSeg
                Dim t As Double = k / nSeg
                If k = nSeg Then
                    out.Add(p3)
                Else
                    out.Add(PuntoBezier(p0, p1, p2, p3, t))
                End If
            Next
        Next
        Return out
    End Function

    ''' <summary>
    ''' Spline di Catmull-Rom uniforme che passa per tutti i punti. Agli estremi si usa un punto
    ''' fantasma simmetrico (2·P0 − P1), così la curva parte e arriva nella direzione del primo e
    ''' dell'ultimo tratto.
    ''' </summary>
    ''' <param name="pts">Punti di passaggio.</param>
    ''' <param name="ds">Passo di campionamento in unità del mondo.</param>
    Public Function SampleCatmullPassante(pts As List(Of Point3D), ds As Single) As List(Of Point3D)
        Dim base As List(Of Point3D) = PuntiDistinti(pts)
        If base.Count < 3 Then Return base

        Dim n As Integer = base.Count
        Dim passo As Double = PassoValido(base, ds)
        Dim out As New List(Of Point3D) From {base(0)}

        For i As Integer = 0 To n - 2
            Dim p1 As Point3D = base(i)
            Dim p2 As Point3D = base(i + 1)
            ' Punti di controllo esterni: fantasmi riflessi agli estremi
            Dim p0 As Point3D = If(i > 0, base(i - 1), 2.0 * p1 - p2)
            Dim p3 As Point3D = If(i + 2 < n, base(i + 2), 2.0 * p2 - p1)
            Dim nSeg As Integer = NumeroSuddivisioni(ModD3d25.Distanza(p1, p2), passo)
            For k As Integer = 1 To nSeg
                If k = nSeg Then
                    out.Add(p2)
                Else
                    Dim t As Double = k / nSeg
                    Dim t2 As Double = t * t
                    Dim t3 As Double = t2 * t
                    ' Base di Catmull-Rom (tensione 0.5)
                    Dim c0 As Double = -0.5 * t3 + t2 - 0.5 * t
                    Dim c1 As Double = 1.5 * t3 - 2.5 * t2 + 1.0
                    Dim c2 As Double = -1.5 * t3 + 2.0 * t2 + 0.5 * t
                    Dim c3 As Double = 0.5 * t3 - 0.5 * t2
                    out.Add(New Point3D(c0 * p0.X + c1 * p1.X + c2 * p2.X + c3 * p3.X,
                                        c0 * p0.Y + c1 * p1.Y + c2 * p2.Y + c3 * p3.Y,
                                        c0 * p0.Z + c1 * p1.Z + c2 * p2.Z + c3 * p3.Z))
                End If
            Next
        Next
        Return out
    End Function

    ''' <summary>
    ''' B-spline cubica con vettore dei nodi "clamped" (uniforme aperto): i punti sono i punti di
    ''' controllo, la curva passa per il primo e l'ultimo e segue gli altri senza toccarli. Con
    ''' meno di quattro punti il grado scende a n − 1 (con tre punti è una parabola).
    ''' </summary>
    ''' <param name="pts">Punti di controllo.</param>
    ''' <param name="ds">Passo di campionamento in unità del mondo (sulla poligonale di controllo).</param>
    Public Function SampleBSplineClamped(pts As List(Of Point3D), ds As Single) As List(Of Point3D)
        Dim ctrl As List(Of Point3D) = PuntiDistinti(pts)
        If ctrl.Count < 3 Then Return ctrl

        Dim n As Integer = ctrl.Count
        Dim grado As Integer = Math.Min(3, n - 1)

        ' Nodi: grado+1 ripetuti a 0 e a 1, interni uniformi
        Dim nNodi As Integer = n + grado + 1
        Dim nodi(nNodi - 1) As Double
        Dim nInterni As Integer = n - grado - 1
        For i As Integer = 0 To nNodi - 1
            If i <= grado Then
                nodi(i) = 0
            ElseIf i >= n Then
                nodi(i) = 1
            Else
                nodi(i) = (i - grado) / (nInterni + 1)
            End If
        Next

        ' Numero di campioni dalla lunghezza della poligonale di controllo
        Dim lungTot As Double = 0
        For i As Integer = 1 To n - 1
            lungTot += ModD3d25.Distanza(ctrl(i - 1), ctrl(i))
        Next
        Dim passo As Double = PassoValido(ctrl, ds)
        Dim nCampioni As Integer = Math.Max(NumeroSuddivisioni(lungTot, passo), 4 * (n - 1))

        Dim out As New List(Of Point3D)(nCampioni + 1)
        For k As Integer = 0 To nCampioni
            If k = 0 Then
                out.Add(ctrl(0))
            ElseIf k = nCampioni Then
                out.Add(ctrl(n - 1))
            Else
                out.Add(PuntoDeBoor(ctrl, nodi, grado, k / nCampioni))
            End If
        Next
        Return out
    End Function

    ' ---------------------------------------------------------------
    '  Supporto
    ' ---------------------------------------------------------------

    ''' <summary>Copia dei punti senza i duplicati consecutivi (tratti di lunghezza nulla).</summary>
    Private Function PuntiDistinti(pts As List(Of Point3D)) As List(Of Point3D)
        Dim out As New List(Of Point3D)
        If pts Is Nothing Then Return out
        For Each p In pts
            If p Is Nothing Then Continue For
            If out.Count = 0 OrElse ModD3d25.Distanza(out(out.Count - 1), p) > 0.000001 Then out.Add(p)
        Next
        Return out
    End Function

    ''' <summary>
    ''' Passo da usare: quello dato se positivo, altrimenti un centesimo della lunghezza della
    ''' poligonale.
    ''' </summary>
    Private Function PassoValido(pts As List(Of Point3D), ds As Single) As Double
        If ds > 0 AndAlso Not Single.IsNaN(ds) AndAlso Not Single.IsInfinity(ds) Then Return ds
        Dim l As Double = 0
        For i As Integer = 1 To pts.Count - 1
            l += ModD3d25.Distanza(pts(i - 1), pts(i))
        Next
        Return If(l > 0, l / 100.0, 1.0)
    End Function

    ''' <summary>Numero di parti per un tratto lungo lung con passo passo (almeno 1, al più 1000).</summary>
    Private Function NumeroSuddivisioni(lung As Double, passo As Double) As Integer
        If passo <= 0 OrElse Double.IsNaN(lung) Then Return 1
        Dim n As Double = Math.Ceiling(lung / passo)
        If n < 1 Then Return 1
        If n > 1000 Then Return 1000
        Return CInt(n)
    End Function

    Private Function PuntoBezier(p0 As Point3D, p1 As Point3D, p2 As Point3D, p3 As Point3D, t As Double) As Point3D
        Dim u As Double = 1 - t
        Dim b0 As Double = u * u * u
        Dim b1 As Double = 3 * u * u * t
        Dim b2 As Double = 3 * u * t * t
        Dim b3 As Double = t * t * t
        Return New Point3D(b0 * p0.X + b1 * p1.X + b2 * p2.X + b3 * p3.X,
                           b0 * p0.Y + b1 * p1.Y + b2 * p2.Y + b3 * p3.Y,
                           b0 * p0.Z + b1 * p1.Z + b2 * p2.Z + b3 * p3.Z)
    End Function

    ''' <summary>Valuta la B-spline nel parametro u (0..1) con l'algoritmo di de Boor.</summary>
    Private Function PuntoDeBoor(ctrl As List(Of Point3D), nodi() As Double, grado As Integer, u As Double) As Point3D
        Dim n As Integer = ctrl.Count
        ' Intervallo dei nodi che contiene u
        Dim k As Integer = grado
        Do While k < n - 1 AndAlso u >= nodi(k + 1)
            k += 1
        Loop

        Dim dx(grado) As Double, dy(grado) As Double, dz(grado) As Double
        For j As Integer = 0 To grado
            Dim c As Point3D = ctrl(j + k - grado)
            dx(j) = c.X : dy(j) = c.Y : dz(j) = c.Z
        Next
        For r As Integer = 1 To grado
            For j As Integer = grado To r Step -1
                Dim i As Integer = j + k - grado
                Dim den As Double = nodi(i + grado - r + 1) - nodi(i)
                Dim a As Double = If(den = 0, 0, (u - nodi(i)) / den)
                dx(j) = (1 - a) * dx(j - 1) + a * dx(j)
                dy(j) = (1 - a) * dy(j - 1) + a * dy(j)
                dz(j) = (1 - a) * dz(j - 1) + a * dz(j)
            Next
        Next
        Return New Point3D(dx(grado), dy(grado), dz(grado))
    End Function

End Module

Imports System.Drawing

Partial Public Module ModEstendiTaglia

    ''' <summary>
    ''' Tolleranza (per asse, unità del mondo) entro cui due punti di taglio sono lo stesso punto.
    ''' </summary>
    Public Const PuntoPrecisione As Single = 0.00001F

    ''' <summary>
    ''' Piani di taglio in profondità: le facce target ammesse dal taglio delle polilinee/archi
    ''' devono avere la Z media proiettata (Faccia3D.Z) tra CutPlane1 e CutPlane2, estremi inclusi.
    ''' Per default non limitano nulla.
    ''' </summary>
    Public CutPlane1 As Single = Single.MinValue
    Public CutPlane2 As Single = Single.MaxValue

    ''' <summary>
    ''' Gli oggetti target "originali" del taglio: i proprietari delle FacceTarget (oggetti
    ''' selezionati come lame, 1D, 2D o 3D), senza ripetizioni.
    ''' </summary>
    Public ReadOnly Property Lista1D3DH As HashSet(Of IOggettoDraw)
        Get
            Dim hs As New HashSet(Of IOggettoDraw)
            If FacceTarget Is Nothing Then Return hs
            For Each f In FacceTarget
                If f IsNot Nothing AndAlso f.OggettoOrigine IsNot Nothing Then hs.Add(f.OggettoOrigine)
            Next
            Return hs
        End Get
    End Property

    ''' <summary>
    ''' Vero se il taglio giace su un segmento di un target originale: esclude i vertici della
    ''' faccia cluster inseriti come pseudo-tagli (idxTargetSeg = −1, Target = cluster).
    ''' </summary>
    Private Function CutSuTargetOriginale(ci As CutInfo, targets As HashSet(Of IOggettoDraw)) As Boolean
        If ci Is Nothing OrElse ci.P Is Nothing OrElse ci.Target Is Nothing Then Return False
        If ci.idxTargetSeg < 0 Then Return False
        Return targets Is Nothing OrElse targets.Count = 0 OrElse targets.Contains(ci.Target)
    End Function

    ''' <summary>
    ''' Vero se i due rettangoli (schermo) si toccano o si sovrappongono; i rettangoli a spessore
    ''' nullo (facce viste di taglio) contano.
    ''' </summary>
    Private Function OverlapRect(a As RectangleF, b As RectangleF) As Boolean
        Return a.Left <= b.Right AndAlso b.Left <= a.Right AndAlso
               a.Top <= b.Bottom AndAlso b.Top <= a.Bottom
    End Function

    ''' <summary>Rettangolo schermo che contiene i Punti2D della faccia (vuoto se non proiettata).</summary>
    Private Function Pts2D_BoxFaccia(f As Faccia3D) As RectangleF
        If f Is Nothing OrElse f.Punti2D Is Nothing OrElse f.Punti2D.Length = 0 Then Return RectangleF.Empty
        Return ModD3d25.BoundingBox(f.Punti2D)
    End Function

    ''' <summary>
    ''' Accoda il segmento p–q alla lista, una volta sola: la chiave (estremi ordinati, 6 decimali)
    ''' resta in chiavi anche se il segmento viene poi tolto dalla lista, così un lato scartato non
    ''' rientra. I segmenti di lunghezza nulla non sono accodati.
    ''' </summary>
    Private Sub __Core_AggiungiCoda(p As Point3D, q As Point3D,
                                    lista As List(Of (Point3D, Point3D)),
                                    chiavi As HashSet(Of String))
        If p Is Nothing OrElse q Is Nothing OrElse lista Is Nothing Then Exit Sub
        If Distanza(p, q) <= 0.00001F Then Exit Sub
        Dim kp As String = $"{p.X:F6},{p.Y:F6},{p.Z:F6}"
        Dim kq As String = $"{q.X:F6},{q.Y:F6},{q.Z:F6}"
        Dim chiave As String = If(String.CompareOrdinal(kp, kq) <= 0, kp & "|" & kq, kq & "|" & kp)
        If chiavi Is Nothing OrElse chiavi.Add(chiave) Then
            lista.Add((p, q))
        End If
    End Sub

    ''' <summary>
    ''' Vero se i vertici del loop stanno tutti su una stessa retta entro tol (loop degenere fatto di
    ''' segmenti allineati, senza area).
    ''' </summary>
    Private Function VertCoplanari(lp As List(Of Point3D), tol As Single) As Boolean
        If lp Is Nothing OrElse lp.Count < 3 Then Return True
        ' Retta per i due vertici più lontani dal primo
        Dim a As Point3D = lp(0)
        Dim b As Point3D = Nothing
        Dim dMax As Double = 0
        For Each p In lp
            Dim d = Distanza(a, p)
            If d > dMax Then dMax = d : b = p
        Next
        If b Is Nothing OrElse dMax <= tol Then Return True
        Dim ab As New Vector3D(b.X - a.X, b.Y - a.Y, b.Z - a.Z)
        For Each p In lp
            ' Distanza dalla retta: |AP × AB| / |AB|
            Dim ap As New Vector3D(p.X - a.X, p.Y - a.Y, p.Z - a.Z)
            If Vector3D.Cross(ap, ab).Length() / dMax > tol Then Return False
        Next
        Return True
    End Function

    ''' <summary>
    ''' Vero se il loop, nel proprio piano, non racchiude area (andata e ritorno lungo la stessa
    ''' spezzata): l'area di Newell è entro tol.
    ''' </summary>
    Private Function CurvilineoLoop2D(lp As List(Of Point3D), tol As Single) As Boolean
        If lp Is Nothing OrElse lp.Count < 3 Then Return True
        Dim nx As Double = 0, ny As Double = 0, nz As Double = 0
        For i As Integer = 0 To lp.Count - 1
            Dim c = lp(i)
            Dim n = lp((i + 1) Mod lp.Count)
            nx += (c.Y - n.Y) * (c.Z + n.Z)
            ny += (c.Z - n.Z) * (c.X + n.X)
            nz += (c.X - n.X) * (c.Y + n.Y)
        Next
        ' Il modulo della normale di Newell è il doppio dell'area del poligono
        Dim area As Double = 0.5 * Math.Sqrt(nx * nx + ny * ny + nz * nz)
        Return area <= tol
    End Function

End Module

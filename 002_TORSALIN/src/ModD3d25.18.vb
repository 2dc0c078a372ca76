Imports System.Drawing
Imports System.Drawing.Drawing2D
Imports System.Globalization

Partial Public Module ModD3d25

#Region "--- GEOMETRIA DI BASE ---"

    ''' <summary> Distanza euclidea tra due punti 3D </summary>
    Public Function Distanza(a As Point3D, b As Point3D) As Double
        Dim dx As Double = b.X - a.X
        Dim dy As Double = b.Y - a.Y
        Dim dz As Double = b.Z - a.Z
        Return Math.Sqrt(dx * dx + dy * dy + dz * dz)
    End Function

    ''' <summary>
    ''' Vero se i due punti coincidono entro tol su ogni asse (Nothing coincide solo con Nothing).
    ''' </summary>
    Public Function DoubNear(a As Point3D, b As Point3D, Optional tol As Double = 0.0001) As Boolean
        If a Is Nothing OrElse b Is Nothing Then Return a Is b
        Return Math.Abs(a.X - b.X) <= tol AndAlso Math.Abs(a.Y - b.Y) <= tol AndAlso Math.Abs(a.Z - b.Z) <= tol
    End Function

    ''' <summary>
    ''' Scarto tra due punti: Nothing se distano al più tol (nessuna interruzione, stesso punto),
    ''' altrimenti il vettore da a a b.
    ''' </summary>
    Public Function BreakDistanzaPunti3D(a As Point3D, b As Point3D, tol As Double) As Vector3D
        If a Is Nothing OrElse b Is Nothing Then Return Nothing
        Dim v As New Vector3D(b.X - a.X, b.Y - a.Y, b.Z - a.Z)
        If v.Length() <= tol Then Return Nothing
        Return v
    End Function

    ''' <summary>
    ''' Normale della faccia col metodo di Newell, normalizzata (vettore nullo per punti allineati).
    ''' Il verso segue la regola della mano destra: punti antiorari visti dal lato della normale.
    ''' Un segmento (meno di tre punti) non ha piano: la sua normale è l'asse (0,0,1), che
    ''' ProiettaFacce gira verso l'osservatore per le linee.
    ''' </summary>
    Public Function CalcolaNormale(pts() As Point3D) As Vector3D
        If pts Is Nothing OrElse pts.Length < 3 Then Return New Vector3D(0, 0, 1)
        Dim nx As Double = 0, ny As Double = 0, nz As Double = 0
        For i As Integer = 0 To pts.Length - 1
            Dim c As Point3D = pts(i)
            Dim n As Point3D = pts((i + 1) Mod pts.Length)
            If c Is Nothing OrElse n Is Nothing Then Continue For
            nx += (c.Y - n.Y) * (c.Z + n.Z)
            ny += (c.Z - n.Z) * (c.X + n.X)
            nz += (c.X - n.X) * (c.Y + n.Y)
        Next
        Return New Vector3D(nx, ny, nz).Normalize()
    End Function

    ''' <summary>
    ''' Scatola allineata agli assi che contiene i vertici, allargata di EPS per lato (così anche una
    ''' linea parallela a un asse ha una scatola non degenere). Senza vertici la scatola non è
    ''' valida (Min = +∞, Max = −∞).
    ''' </summary>
    Public Function CalcolaBoxDaVertici(vertici As IEnumerable(Of Point3D)) As Box3D
        Dim minX As Double = Double.PositiveInfinity, minY As Double = Double.PositiveInfinity, minZ As Double = Double.PositiveInfinity
        Dim maxX As Double = Double.NegativeInfinity, maxY As Double = Double.NegativeInfinity, maxZ As Double = Double.NegativeInfinity
        If vertici IsNot Nothing Then
            For Each p In vertici
                If p Is Nothing Then Continue For
                If p.X < minX Then minX = p.X
                If p.Y < minY Then minY = p.Y
                If p.Z < minZ Then minZ = p.Z
                If p.X > maxX Then maxX = p.X
                If p.Y > maxY Then maxY = p.Y
                If p.Z > maxZ Then maxZ = p.Z
            Next
        End If
        If Double.IsInfinity(minX) Then
            Return New Box3D(New Point3D(minX, minY, minZ), New Point3D(maxX, maxY, maxZ))
        End If
        Return New Box3D(New Point3D(minX - EPS, minY - EPS, minZ - EPS), New Point3D(maxX + EPS, maxY + EPS, maxZ + EPS))
    End Function

    ''' <summary>
    ''' Ruota il punto p attorno al centro di ang radianti sull'asse indicato ("X", "Y", "Z"),
    ''' come il comando Ruota.
    ''' </summary>
    Public Function RuotaAng(p As Point3D, centro As Point3D, asse As String, ang As Double) As Point3D
        If p Is Nothing OrElse centro Is Nothing Then Return p
        Return RuotaAttornoAsse(p, centro, ang, asse)
    End Function

    ''' <summary>
    ''' Deforma (scala) il punto p rispetto al centro con fattore Distanza(pA, pB) / lunghezzaRif,
    ''' come il comando Scala, dove il fattore è la distanza tra i due punti indicati.
    ''' </summary>
    Public Function DeformaPuntoVs2(p As Point3D, pA As Point3D, pB As Point3D, centro As Point3D, lunghezzaRif As Double) As Point3D
        If p Is Nothing OrElse pA Is Nothing OrElse pB Is Nothing OrElse centro Is Nothing Then Return p
        If lunghezzaRif = 0 Then Return p
        Dim k As Double = Distanza(pA, pB) / lunghezzaRif
        Return New Point3D(centro.X + (p.X - centro.X) * k,
                           centro.Y + (p.Y - centro.Y) * k,
                           centro.Z + (p.Z - centro.Z) * k)
    End Function

    ''' <summary>
    ''' Punto p spostato di (dx, dy, dz): posizione di un punto degli appunti rispetto al punto di
    ''' inserimento. Restituisce sempre un punto nuovo.
    ''' </summary>
    Public Function PunteggiatoP3D(p As Point3D, dx As Double, dy As Double, dz As Double) As Point3D
        If p Is Nothing Then Return Nothing
        Return New Point3D(p.X + dx, p.Y + dy, p.Z + dz)
    End Function

#End Region

#Region "--- GEOMETRIA 2D ---"

    ''' <summary>
    ''' Vero se il punto sta dentro il poligono o sul suo bordo entro tol (pixel o unità del
    ''' piano). Il poligono può essere chiuso o no (ultimo punto uguale al primo).
    ''' </summary>
    Public Function PointInPolygon2D(p As PointF, poly As PointF(), tol As Single) As Boolean
        If poly Is Nothing OrElse poly.Length < 3 Then Return False
        Dim n As Integer = poly.Length

        ' Sul bordo
        For i As Integer = 0 To n - 1
            Dim a As PointF = poly(i)
            Dim b As PointF = poly((i + 1) Mod n)
            If DistanzaPuntoSegmento(p, a, b) <= tol Then Return True
        Next

        ' Regola pari/dispari (raggio orizzontale verso destra)
        Dim dentro As Boolean = False
        Dim j As Integer = n - 1
        For i As Integer = 0 To n - 1
            Dim pi As PointF = poly(i), pj As PointF = poly(j)
            If (pi.Y > p.Y) <> (pj.Y > p.Y) Then
                Dim xCross As Double = pi.X + CDbl(p.Y - pi.Y) * (pj.X - pi.X) / (pj.Y - pi.Y)
                If p.X < xCross Then dentro = Not dentro
            End If
            j = i
        Next
        Return dentro
    End Function

    ''' <summary>
    ''' Inviluppo convesso (catena monotona di Andrew). I punti sono in ordine, senza ripetere il
    ''' primo; punti ripetuti e allineati sul bordo vengono tolti. Con meno di tre punti distinti
    ''' restituisce i punti distinti.
    ''' </summary>
    Public Function ConvexHull2D(punti As List(Of PointF)) As List(Of PointF)
        Dim hull As New List(Of PointF)
        If punti Is Nothing Then Return hull
        Dim pts As List(Of PointF) = punti.Where(Function(q) Not Single.IsNaN(q.X) AndAlso Not Single.IsNaN(q.Y) AndAlso
                                                         Not Single.IsInfinity(q.X) AndAlso Not Single.IsInfinity(q.Y)).
                                        Distinct().
                                        OrderBy(Function(q) q.X).ThenBy(Function(q) q.Y).ToList()
        If pts.Count < 3 Then Return pts

        Dim cross = Function(o As PointF, a As PointF, b As PointF) As Double
                        Return CDbl(a.X - o.X) * (b.Y - o.Y) - CDbl(a.Y - o.Y) * (b.X - o.X)
                    End Function

        ' Catena inferiore
        For Each q In pts
            While hull.Count >= 2 AndAlso cross(hull(hull.Count - 2), hull(hull.Count - 1), q) <= 0
                hull.RemoveAt(hull.Count - 1)
            End While
            hull.Add(q)
        Next
        ' Catena superiore
        Dim baseInf As Integer = hull.Count + 1
        For i As Integer = pts.Count - 2 To 0 Step -1
            Dim q = pts(i)
            While hull.Count >= baseInf AndAlso cross(hull(hull.Count - 2), hull(hull.Count - 1), q) <= 0
                hull.RemoveAt(hull.Count - 1)
            End While
            hull.Add(q)
        Next
        ' L'ultimo punto ripete il primo
        hull.RemoveAt(hull.Count - 1)
        Return hull
    End Function

    ''' <summary>
    ''' Vero se il poligono (chiuso) o la spezzata (aperta) tocca il rettangolo: un vertice dentro,
    ''' un lato che lo attraversa, oppure (solo se chiuso) il rettangolo tutto dentro il poligono.
    ''' </summary>
    Public Function PoligonoIntersecaRettangolo(pts As PointF(), rett As RectangleF, chiuso As Boolean) As Boolean
        If pts Is Nothing OrElse pts.Length = 0 Then Return False

        For Each p In pts
            If p.X >= rett.Left AndAlso p.X <= rett.Right AndAlso p.Y >= rett.Top AndAlso p.Y <= rett.Bottom Then Return True
        Next
        If pts.Length = 1 Then Return False

        Dim n As Integer = pts.Length
        Dim nLati As Integer = If(chiuso AndAlso n > 2, n, n - 1)
        For i As Integer = 0 To nLati - 1
            If SegmentoIntersecaRettangolo(pts(i), pts((i + 1) Mod n), rett) Then Return True
        Next

        If chiuso AndAlso n >= 3 Then
            Dim centro As New PointF(rett.Left + rett.Width / 2, rett.Top + rett.Height / 2)
            If PointInPolygon2D(centro, pts, 0) Then Return True
        End If
        Return False
    End Function

    ''' <summary>
    ''' Vero se i punti girano in senso orario in un piano con Y verso l'alto (area con segno
    ''' negativa).
    ''' </summary>
    Public Function IsOrario2D(punti2D As PointF()) As Boolean
        If punti2D Is Nothing OrElse punti2D.Length < 3 Then Return False
        Dim s As Double = 0
        For i As Integer = 0 To punti2D.Length - 1
            Dim j = (i + 1) Mod punti2D.Length
            s += CDbl(punti2D(i).X) * punti2D(j).Y - CDbl(punti2D(j).X) * punti2D(i).Y
        Next
        Return s < 0
    End Function

#End Region

#Region "--- COLORI, STORICO, ESTENSIONI ---"

    ''' <summary>
    ''' Colore letto dal database: "R,G,B" o "R,G,B,A" (anche con ';'), "#RRGGBB", "#RRGGBBAA",
    ''' esadecimale senza '#', oppure un nome di colore. Stringa vuota, Nothing o valore non valido
    ''' danno def.
    ''' </summary>
    Public Function ParseColorRgbaOrDefault(s As String, def As Color) As Color
        If String.IsNullOrWhiteSpace(s) Then Return def
        s = s.Trim()
        Try
            If s.Contains(","c) OrElse s.Contains(";"c) Then
                Dim parti = s.Split({","c, ";"c}, StringSplitOptions.RemoveEmptyEntries)
                If parti.Length < 3 Then Return def
                Dim v(3) As Integer
                v(3) = 255
                For i As Integer = 0 To Math.Min(3, parti.Length - 1)
                    Dim d As Double
                    If Not Double.TryParse(parti(i).Trim(), NumberStyles.Float, CultureInfo.InvariantCulture, d) Then Return def
                    If d < 0 OrElse d > 255 Then Return def
                    v(i) = CInt(Math.Round(d))
                Next
                Return Color.FromArgb(v(3), v(0), v(1), v(2))
            End If

            Dim hex As String = If(s.StartsWith("#"), s.Substring(1), s)
            Dim valHex As UInteger
            If (hex.Length = 6 OrElse hex.Length = 8) AndAlso
               UInteger.TryParse(hex, NumberStyles.HexNumber, CultureInfo.InvariantCulture, valHex) Then
                If hex.Length = 6 Then
                    Return Color.FromArgb(255, CInt((valHex >> 16) And &HFFUI), CInt((valHex >> 8) And &HFFUI), CInt(valHex And &HFFUI))
                End If
                ' RRGGBBAA
                Return Color.FromArgb(CInt(valHex And &HFFUI), CInt((valHex >> 24) And &HFFUI), CInt((valHex >> 16) And &HFFUI), CInt((valHex >> 8) And &HFFUI))
            End If
            If s.StartsWith("#") Then Return ColorTranslator.FromHtml(s)

            Dim c As Color = Color.FromName(s)
            If c.IsKnownColor Then Return c
            Return def
        Catch
            Return def
        End Try
    End Function

    ''' <summary>
    ''' Scrive il testo in fondo allo storico dei comandi indicato, altrimenti in DCglobale.RichText,
    ''' e lo fa scorrere fino all'ultima riga. Il testo porta già i propri a capo.
    ''' </summary>
    Public Sub ScriviComandoStorico(testo As String, Optional box As System.Windows.Forms.RichTextBox = Nothing)
        Dim rtb As System.Windows.Forms.RichTextBox = If(box, DCglobale.RichText)
        If rtb Is Nothing OrElse rtb.IsDisposed Then Exit Sub
        If rtb.InvokeRequired Then
            rtb.BeginInvoke(New Action(Of String, System.Windows.Forms.RichTextBox)(AddressOf ScriviComandoStorico), testo, rtb)
            Exit Sub
        End If
        rtb.AppendText(If(testo, ""))
        rtb.SelectionStart = rtb.TextLength
        rtb.ScrollToCaret()
    End Sub

    ''' <summary>
    ''' Ricalcola l'estensione della scena (xMin..zMax del contesto, DCglobale se non indicato) dalle
    ''' scatole degli oggetti visibili: tipi abilitati, non nascosti, non figli di un composto. I
    ''' valori vengono solo allargati, quindi il chiamante li azzera (±∞) prima.
    ''' </summary>
    Public Sub AggiornaXYZ_MinMax(Optional dc As DrawContext = Nothing)
        If dc Is Nothing Then dc = DCglobale
        Dim gruppi As New List(Of IEnumerable(Of IOggettoDraw))
        If dc.DisLinee Then gruppi.Add(Linee)
        If dc.DisPolilinee Then gruppi.Add(Polilinee)
        If dc.DisCurve Then gruppi.Add(Curve)
        If dc.DisSuperfici Then gruppi.Add(Superfici)
        If dc.DisCerchi Then gruppi.Add(Cerchi)
        If dc.DisArchi Then gruppi.Add(Archi)
        If dc.DisTesti Then gruppi.Add(Testi)
        If dc.DisImmagini Then gruppi.Add(Immagini)
        If dc.DisQuote Then gruppi.Add(Quote)
        If dc.DisCubi Then gruppi.Add(Cubi)
        If dc.DisSfere Then gruppi.Add(Sfere)
        If dc.DisCilindri Then gruppi.Add(Cilindri)
        If dc.DisPiramidi Then gruppi.Add(Piramidi)
        If dc.DisConi Then gruppi.Add(Coni)
        If dc.DisParallelepipedi Then gruppi.Add(Parallelepipedi)
        If dc.DisPoliedri Then gruppi.Add(Poliedri)
        If dc.DisOggettiComposti Then gruppi.Add(OggettiComposti)

        For Each gruppo In gruppi
            For Each o In gruppo
                If o Is Nothing OrElse o.Hide OrElse o.IdOggettoPadre <> -1 Then Continue For
                Dim box As Box3D = Nothing
                Try
                    box = o.GetBox3D()
                Catch
                    ' Oggetti senza geometria (es. immagine senza file) non contano
                    box = Nothing
                End Try
                If box Is Nothing OrElse Not box.IsValid() Then Continue For
                dc.xMin = CSng(Math.Min(dc.xMin, box.Min.X)) : dc.xMax = CSng(Math.Max(dc.xMax, box.Max.X))
                dc.yMin = CSng(Math.Min(dc.yMin, box.Min.Y)) : dc.yMax = CSng(Math.Max(dc.yMax, box.Max.Y))
                dc.zMin = CSng(Math.Min(dc.zMin, box.Min.Z)) : dc.zMax = CSng(Math.Max(dc.zMax, box.Max.Z))
            Next
        Next
    End Sub

#End Region

#Region "--- DISEGNO FACCE ---"

    ''' <summary>
    ''' Disegna una faccia già proiettata (se Punti2D manca la proietta con dc). Testi, immagini e
    ''' quote hanno un disegno proprio. Per le altre: riempimento secondo la Campitura ("Opaco"
    ''' pieno, "Semitrasparente" con trasparenza, "Trasparente" nessuno, "Immagine" trama da
    ''' fileImmagine "file;scalaX;scalaY;angolo;layout"), buchi, bordo, illuminazione se
    ''' dc.LuceAttiva. Le facce a due punti e le spezzate (linee, polilinee, curve, archi senza
    ''' campitura) sono linee. Gli oggetti selezionati sono evidenziati in oro; l'oggetto attivo
    ''' mostra anche i vertici.
    ''' </summary>
    Public Sub DisegnaFaccia(f As Faccia3D, dc As DrawContext)
        If f Is Nothing OrElse dc Is Nothing OrElse dc.Output Is Nothing Then Exit Sub
        If f.Punti3D Is Nothing OrElse f.Punti3D.Length = 0 Then Exit Sub

        Dim o As IOggettoDraw = f.OggettoOrigine
        Dim attivo As Boolean = o IsNot Nothing AndAlso o Is OggettoAttivo
        Dim evidenzia As Boolean = attivo OrElse OggettoEvidenziato(o)

        ' Oggetti con disegno proprio, sui punti della faccia (in un oggetto composto già ruotati)
        Select Case True
            Case TypeOf o Is Testo
                DisegnaTesto(CType(o, Testo), dc, evidenzia, f.Punti3D) : Exit Sub
            Case TypeOf o Is Immagine
                DisegnaImmagine(CType(o, Immagine), dc, dc.ColoreSfondo, evidenzia, f.Punti3D) : Exit Sub
            Case TypeOf o Is Quota
                Dim q As Quota = CType(CType(o, Quota).CopiaTraslata(0, 0, 0, Nothing, Nothing), Quota)
                q.Punto1 = f.Punti3D(0) : q.Punto2 = f.Punti3D(1)
                DisegnaQuota(q, dc, evidenzia) : Exit Sub
        End Select

        If Not ProiettaSeServe(f, dc) Then Exit Sub

        Dim coloreFill As Color = f.Colore
        Dim intensita As Single = 1
        If dc.LuceAttiva AndAlso Not IsFacciaAperta(f) AndAlso f.Punti3D.Length >= 3 Then
            intensita = CalcolaIntensitaLuce(f.Punti3D, dc)
            coloreFill = ApplicaIlluminazione(coloreFill, intensita)
        End If

        DisegnaFacciaCore(f, dc, coloreFill, intensita, evidenzia)

        ' L'oggetto attivo mostra i suoi vertici
        If attivo Then DisegnaPuntiFaccia(f.Punti2D, dc)
    End Sub

    ''' <summary>
    ''' Colore schiarito o scurito dall'intensità della luce (1 = colore pieno); ogni canale resta
    ''' tra 0 e 255 e la trasparenza non cambia.
    ''' </summary>
    Public Function ApplicaIlluminazione(colore As Color, intensita As Single) As Color
        If Single.IsNaN(intensita) Then Return colore
        Dim r As Integer = CInt(Math.Max(0, Math.Min(255, colore.R * intensita)))
        Dim g As Integer = CInt(Math.Max(0, Math.Min(255, colore.G * intensita)))
        Dim b As Integer = CInt(Math.Max(0, Math.Min(255, colore.B * intensita)))
        Return Color.FromArgb(colore.A, r, g, b)
    End Function

    ''' <summary>
    ''' Disegna il cerchio con il colore di riempimento dato (già illuminato dal chiamante se serve),
    ''' secondo la sua Campitura, e il bordo con ColoreLinea/SpessoreLinea/TipoLinea. Con evidenzia
    ''' il contorno è in oro.
    ''' </summary>
    Public Sub DisegnaCerchio(c As Cerchio, colore As Color, dc As DrawContext, evidenzia As Boolean)
        If c Is Nothing OrElse dc Is Nothing OrElse dc.Output Is Nothing Then Exit Sub
        If c.Raggio <= 0 Then Exit Sub
        For Each f In c.GeneraFacce(-1)
            If f Is Nothing OrElse f.Punti3D Is Nothing OrElse f.Punti3D.Length < 3 Then Continue For
            f.Punti2D = Nothing
            If Not ProiettaSeServe(f, dc) Then Continue For
            DisegnaFacciaCore(f, dc, colore, 1, evidenzia)
        Next
    End Sub

    ''' <summary>
    ''' Riempimento, buchi, bordo ed evidenziazione di una faccia con Punti2D già validi.
    ''' intensita (≤ 1 scurisce) serve solo per velare la trama delle facce "Immagine".
    ''' </summary>
    Private Sub DisegnaFacciaCore(f As Faccia3D, dc As DrawContext, coloreFill As Color, intensita As Single, evidenzia As Boolean)
        Dim g As Graphics = dc.Output
        Dim pts As PointF() = f.Punti2D
        Dim n As Integer = pts.Length

        ' Un solo punto: un puntino
        If n = 1 Then
            Using br As New SolidBrush(ColoreLineaFaccia(f))
                g.FillEllipse(br, pts(0).X - 1.5F, pts(0).Y - 1.5F, 3, 3)
            End Using
            Exit Sub
        End If

        ' Segmento: prisma di spessore come le linee
        If n = 2 Then
            DisegnaLinea(f, ColoreLineaFaccia(f), dc)
            If evidenzia Then
                Using penE As New Pen(Color.Gold, 1.5F)
                    g.DrawLine(penE, pts(0), pts(1))
                End Using
            End If
            Exit Sub
        End If

        Dim aperta As Boolean = IsFacciaAperta(f)
        Dim buchi2D As List(Of PointF()) = If(aperta, Nothing, ProiettaBuchi(f, dc))

        ' --- Riempimento ---
        If Not aperta Then
            Using gp As New GraphicsPath(FillMode.Alternate)
                gp.AddPolygon(pts)
                If buchi2D IsNot Nothing Then
                    For Each b In buchi2D
                        gp.AddPolygon(b)
                    Next
                End If
                Select Case f.Campitura
                    Case "Trasparente"
                        ' nessun riempimento
                    Case "Semitrasparente"
                        Using br As New SolidBrush(Color.FromArgb(CInt(100 * coloreFill.A / 255), coloreFill))
                            g.FillPath(br, gp)
                        End Using
                    Case "Immagine"
                        Dim tb As TextureBrush = CreaTramaFaccia(f, dc)
                        If tb Is Nothing Then
                            Using br As New SolidBrush(coloreFill)
                                g.FillPath(br, gp)
                            End Using
                        Else
                            Using tb
                                g.FillPath(tb, gp)
                            End Using
                            ' La luce vela la trama
                            If intensita < 1 Then
                                Dim alfa As Integer = CInt(Math.Max(0, Math.Min(255, (1 - intensita) * 255)))
                                Using br As New SolidBrush(Color.FromArgb(alfa, Color.Black))
                                    g.FillPath(br, gp)
                                End Using
                            End If
                        End If
                    Case Else
                        Using br As New SolidBrush(coloreFill)
                            g.FillPath(br, gp)
                        End Using
                End Select
            End Using
        End If

        ' --- Bordo ---
        If DisegnaBordoFaccia(f) Then
            Dim colBordo As Color = If(aperta, ColoreLineaFaccia(f), f.ColBordo)
            If colBordo.A > 0 Then
                Using pen As Pen = CreaPen(colBordo, LarghezzaBordo(f, dc), f.TipoTratteggio)
                    pen.LineJoin = LineJoin.Round
                    If aperta Then
                        pen.StartCap = LineCap.Round : pen.EndCap = LineCap.Round
                        g.DrawLines(pen, pts)
                    Else
                        g.DrawPolygon(pen, pts)
                        If buchi2D IsNot Nothing Then
                            For Each b In buchi2D
                                g.DrawPolygon(pen, b)
                            Next
                        End If
                    End If
                End Using
            End If
        End If

        ' --- Evidenziazione ---
        If evidenzia Then
            Using penE As New Pen(Color.Gold, 1.5F)
                penE.LineJoin = LineJoin.Round
                If aperta Then
                    g.DrawLines(penE, pts)
                Else
                    Using br As New SolidBrush(Color.FromArgb(60, Color.Gold))
                        g.FillPolygon(br, pts)
                    End Using
                    g.DrawPolygon(penE, pts)
                End If
            End Using
        End If
    End Sub

    ''' <summary>
    ''' Vero per le facce che sono linee e non superfici: due punti, linee, polilinee, curve e archi
    ''' senza campitura (il contorno dell'arco).
    ''' </summary>
    Friend Function IsFacciaAperta(f As Faccia3D) As Boolean
        If f Is Nothing OrElse f.Punti3D Is Nothing Then Return True
        If f.Punti3D.Length <= 2 Then Return True
        Dim o As IOggettoDraw = f.OggettoOrigine
        Return TypeOf o Is Linea OrElse TypeOf o Is Polilinea OrElse TypeOf o Is Curva OrElse
               (TypeOf o Is Arco AndAlso f.Campitura = "Trasparente")
    End Function

    ''' <summary>
    ''' Il bordo si disegna per le linee, quando la faccia lo chiede (disBordo, linee di costruzione)
    ''' e per le superfici che hanno un proprio stile di linea (cerchi, archi, superfici, poliedri).
    ''' </summary>
    Private Function DisegnaBordoFaccia(f As Faccia3D) As Boolean
        If IsFacciaAperta(f) OrElse f.disBordo Then Return True
        Dim o As IOggettoDraw = f.OggettoOrigine
        Return TypeOf o Is Cerchio OrElse TypeOf o Is Arco OrElse TypeOf o Is Superficie OrElse TypeOf o Is Poliedro
    End Function

    ''' <summary>
    ''' Larghezza in pixel del bordo: lo spessore è in unità del mondo (come per DisegnaLinea) per
    ''' gli oggetti con stile di linea; le linee di costruzione dei solidi sono sottili.
    ''' </summary>
    Private Function LarghezzaBordo(f As Faccia3D, dc As DrawContext) As Single
        Dim o As IOggettoDraw = f.OggettoOrigine
        Dim conStile As Boolean = IsFacciaAperta(f) OrElse TypeOf o Is Cerchio OrElse TypeOf o Is Arco OrElse
                                  TypeOf o Is Superficie OrElse TypeOf o Is Poliedro
        If Not conStile OrElse f.Spessore <= 0 Then Return 0
        Return Math.Min(1000.0F, f.Spessore * dc.percZoom)
    End Function

    ''' <summary>
    ''' Colore della linea di una faccia-linea: quello della faccia (le linee lo portano in Colore),
    ''' altrimenti il colore del bordo.
    ''' </summary>
    Private Function ColoreLineaFaccia(f As Faccia3D) As Color
        If f.Punti3D IsNot Nothing AndAlso f.Punti3D.Length <= 2 Then
            Return If(f.Colore.A > 0, f.Colore, f.ColBordo)
        End If
        Return If(f.ColBordo.A > 0, f.ColBordo, f.Colore)
    End Function

    ''' <summary>Vero se l'oggetto (o un composto selezionato che lo contiene) è tra i selezionati.</summary>
    Private Function OggettoEvidenziato(o As IOggettoDraw) As Boolean
        If o Is Nothing OrElse OggettiSelezionati Is Nothing OrElse OggettiSelezionati.Count = 0 Then Return False
        If OggettiSelezionati.Contains(o) Then Return True
        If o.IdOggettoPadre = -1 Then Return False
        For Each sel In OggettiSelezionati
            Dim oc = TryCast(sel, OggettoComposto)
            If oc IsNot Nothing AndAlso ContieneFiglio(oc, o, 0) Then Return True
        Next
        Return False
    End Function

    Private Function ContieneFiglio(oc As OggettoComposto, o As IOggettoDraw, livello As Integer) As Boolean
        If oc.Figli Is Nothing OrElse livello > 100 Then Return False
        For Each figlio In oc.Figli
            If figlio Is o Then Return True
            Dim sub_ = TryCast(figlio, OggettoComposto)
            If sub_ IsNot Nothing AndAlso ContieneFiglio(sub_, o, livello + 1) Then Return True
        Next
        Return False
    End Function

    ''' <summary>Proietta Punti3D se Punti2D manca o non corrisponde; falso se la proiezione non è finita.</summary>
    Private Function ProiettaSeServe(f As Faccia3D, dc As DrawContext) As Boolean
        If f.Punti2D Is Nothing OrElse f.Punti2D.Length <> f.Punti3D.Length Then
            f.Punti2D = f.Punti3D.Select(Function(p) Proietta(Ruota3Dglobale(p, dc), dc)).ToArray()
        End If
        For Each p In f.Punti2D
            If Single.IsNaN(p.X) OrElse Single.IsNaN(p.Y) OrElse Single.IsInfinity(p.X) OrElse Single.IsInfinity(p.Y) Then Return False
        Next
        Return f.Punti2D.Length > 0
    End Function

    Private Function ProiettaBuchi(f As Faccia3D, dc As DrawContext) As List(Of PointF())
        If f.Buchi Is Nothing OrElse f.Buchi.Count = 0 Then Return Nothing
        Dim out As New List(Of PointF())
        For Each buco In f.Buchi
            ' Un foro con meno di tre punti non ha area
            If buco Is Nothing OrElse buco.Length < 3 Then Continue For
            out.Add(buco.Select(Function(p) Proietta(Ruota3Dglobale(p, dc), dc)).ToArray())
        Next
        Return If(out.Count > 0, out, Nothing)
    End Function

    ''' <summary>Piccoli quadrati sui vertici (oggetto attivo).</summary>
    Private Sub DisegnaPuntiFaccia(pts As PointF(), dc As DrawContext)
        If pts Is Nothing Then Exit Sub
        Using br As New SolidBrush(Color.OrangeRed)
            For Each p In pts
                dc.Output.FillRectangle(br, p.X - 2, p.Y - 2, 4, 4)
            Next
        End Using
    End Sub

    ''' <summary>
    ''' Intensità della luce sulla faccia, tra MinIntensitaLuce e MaxIntensitaLuce: coseno tra la
    ''' normale del lato visibile (quello verso l'osservatore) e la direzione verso il punto luce.
    ''' </summary>
    Private Function CalcolaIntensitaLuce(pts() As Point3D, dc As DrawContext) As Single
        Dim n As Vector3D = CalcolaNormale(pts)
        If n.Length() < 0.5 Then Return dc.MaxIntensitaLuce
        ' L'osservatore sta dalla parte +Z della vista ruotata
        Dim nVista As Point3D = Ruota3Dglobale(New Point3D(n.X, n.Y, n.Z), dc)
        If nVista IsNot Nothing AndAlso nVista.Z < 0 Then n = -n
        Dim cx As Double = 0, cy As Double = 0, cz As Double = 0
        For Each p In pts
            cx += p.X : cy += p.Y : cz += p.Z
        Next
        cx /= pts.Length : cy /= pts.Length : cz /= pts.Length
        Dim versoLuce As Vector3D = New Vector3D(dc.LuceX - cx, dc.LuceY - cy, dc.LuceZ - cz).Normalize()
        If versoLuce.Length() < 0.5 Then Return dc.MaxIntensitaLuce
        Dim i As Single = CSng(Vector3D.Dot(n, versoLuce))
        Return Math.Min(dc.MaxIntensitaLuce, Math.Max(dc.MinIntensitaLuce, i))
    End Function

#End Region

#Region "--- TRAME (CAMPITURA IMMAGINE) ---"

    ''' <summary>
    ''' Parametri della trama "file;scalaX;scalaY;angolo;layout" (numeri con la virgola o il punto;
    ''' i campi mancanti valgono 1, 1, 0, DCglobale.ImageLayout). Il file relativo è cercato in
    ''' DirFileImage.
    ''' </summary>
    Private Function LeggiSpecImmagine(spec As String, ByRef file As String, ByRef sx As Single, ByRef sy As Single,
                                       ByRef ang As Single, ByRef layout As String) As Boolean
        file = "" : sx = 1 : sy = 1 : ang = 0 : layout = DCglobale.ImageLayout
        If String.IsNullOrWhiteSpace(spec) Then Return False
        Dim campi = spec.Split(";"c)
        file = campi(0).Trim()
        If campi.Length > 1 Then sx = LeggiNumero(campi(1), 1)
        If campi.Length > 2 Then sy = LeggiNumero(campi(2), 1)
        If campi.Length > 3 Then ang = LeggiNumero(campi(3), 0)
        If campi.Length > 4 AndAlso campi(4).Trim() <> "" Then layout = campi(4).Trim()
        If sx <= 0 Then sx = 1
        If sy <= 0 Then sy = 1
        If file = "" Then Return False
        If Not IO.Path.IsPathRooted(file) Then file = IO.Path.Combine(CStr(DirFileImage), file)
        Return IO.File.Exists(file)
    End Function

    Private Function LeggiNumero(s As String, def As Single) As Single
        Dim v As Single
        s = s.Trim()
        If Single.TryParse(s, NumberStyles.Float, CultureInfo.CurrentCulture, v) Then Return v
        If Single.TryParse(s.Replace(","c, "."c), NumberStyles.Float, CultureInfo.InvariantCulture, v) Then Return v
        Return def
    End Function

    ''' <summary>
    ''' Trama per una faccia "Immagine", posata sul piano della faccia: un pixel dell'immagine vale
    ''' 0,01 unità del mondo per la scala (quindi a schermo percZoom/100 pixel), ruotata
    ''' dell'angolo, ripetuta ("Ripeti"), ripetuta a specchio ("Ripeti Specchiando"), una volta sola
    ''' ("Nessuna") oppure stirata sulla faccia ("Stira"). Nothing se manca l'immagine o la faccia è
    ''' vista di taglio.
    ''' </summary>
    Private Function CreaTramaFaccia(f As Faccia3D, dc As DrawContext) As TextureBrush
        Dim file As String = "", sx As Single, sy As Single, ang As Single, layout As String = ""
        If Not LeggiSpecImmagine(f.fileImmagine, file, sx, sy, ang, layout) Then Return Nothing
        Dim tb As TextureBrush = TextureManager.GetTextureBrushClone(file, CInt(dc.percZoom))
        If tb Is Nothing Then Return Nothing

        ' Sistema locale della faccia: origine nel primo vertice, u lungo il primo lato, v nel piano
        Dim p3 = f.Punti3D
        Dim nrm As Vector3D = CalcolaNormale(p3)
        Dim u As Vector3D = Nothing
        For i As Integer = 1 To p3.Length - 1
            Dim d As New Vector3D(p3(i).X - p3(0).X, p3(i).Y - p3(0).Y, p3(i).Z - p3(0).Z)
            If d.Length() > EPS Then u = d.Normalize() : Exit For
        Next
        If u Is Nothing OrElse nrm.Length() < 0.5 Then tb.Dispose() : Return Nothing
        Dim v As Vector3D = Vector3D.Cross(nrm, u).Normalize()

        Dim imgW As Single = tb.Image.Width, imgH As Single = tb.Image.Height
        Dim origine As Point3D = p3(0)
        ' Immagine verso il basso lungo -v (la riga 0 in alto)
        Dim asseX As Vector3D, asseY As Vector3D
        Dim scalaX As Double, scalaY As Double
        tb.WrapMode = WrapMode.Tile

        Select Case layout
            Case "Stira", "Stretch"
                ' Rettangolo che contiene la faccia nel sistema (u, v)
                Dim aMin = Double.MaxValue, aMax = Double.MinValue, bMin = Double.MaxValue, bMax = Double.MinValue
                For Each p In p3
                    Dim w As New Vector3D(p.X - p3(0).X, p.Y - p3(0).Y, p.Z - p3(0).Z)
                    Dim a = Vector3D.Dot(w, u), b = Vector3D.Dot(w, v)
                    aMin = Math.Min(aMin, a) : aMax = Math.Max(aMax, a)
                    bMin = Math.Min(bMin, b) : bMax = Math.Max(bMax, b)
                Next
                If aMax - aMin < EPS OrElse bMax - bMin < EPS Then tb.Dispose() : Return Nothing
                origine = p3(0) + u * aMin + v * bMax
                asseX = u : asseY = -v
                scalaX = (aMax - aMin) / imgW
                scalaY = (bMax - bMin) / imgH
                tb.WrapMode = WrapMode.Clamp
            Case Else
                Dim rad As Double = ang * Math.PI / 180.0
                asseX = u * Math.Cos(rad) + v * Math.Sin(rad)
                asseY = -(v * Math.Cos(rad) - u * Math.Sin(rad))
                scalaX = 0.01 * sx
                scalaY = 0.01 * sy
                Select Case layout
                    Case "Ripeti Specchiando" : tb.WrapMode = WrapMode.TileFlipXY
                    Case "Nessuna" : tb.WrapMode = WrapMode.Clamp
                    Case Else : tb.WrapMode = WrapMode.Tile
                End Select
        End Select

        Dim m As Matrix = MatriceTrama(origine, asseX * scalaX, asseY * scalaY, dc)
        If m Is Nothing Then tb.Dispose() : Return Nothing
        Try
            tb.Transform = m
        Catch
            tb.Dispose() : Return Nothing
        Finally
            m.Dispose()
        End Try
        Return tb
    End Function

    ''' <summary>
    ''' Matrice che porta un pixel (x, y) dell'immagine sullo schermo: origine + x·passoX + y·passoY
    ''' nel mondo, poi vista e proiezione (lineari). Nothing se degenere (piano visto di taglio).
    ''' </summary>
    Private Function MatriceTrama(origine As Point3D, passoX As Vector3D, passoY As Vector3D, dc As DrawContext) As Matrix
        Dim s0 As PointF = Proietta(Ruota3Dglobale(origine, dc), dc)
        Dim sX As PointF = Proietta(Ruota3Dglobale(origine + passoX, dc), dc)
        Dim sY As PointF = Proietta(Ruota3Dglobale(origine + passoY, dc), dc)
        Dim m11 As Single = sX.X - s0.X, m12 As Single = sX.Y - s0.Y
        Dim m21 As Single = sY.X - s0.X, m22 As Single = sY.Y - s0.Y
        Dim det As Double = CDbl(m11) * m22 - CDbl(m12) * m21
        If Math.Abs(det) < 0.0000001 OrElse Double.IsNaN(det) OrElse Double.IsInfinity(det) Then Return Nothing
        Return New Matrix(m11, m12, m21, m22, s0.X, s0.Y)
    End Function

#End Region

#Region "--- TESTI E IMMAGINI ---"

    ''' <summary>
    ''' Disegna un testo nel suo piano 3D: il blocco di righe ha l'angolo in basso a sinistra in
    ''' Posizione e giace nel piano XY locale ruotato di Alfa, Beta, Gamma; l'altezza del carattere
    ''' in unità del mondo è la dimensione in punti per K_WORLD_PER_POINT. nCarRiga (se > 0) va a
    ''' capo dopo quel numero di caratteri, Interlinea (se > 0) moltiplica la distanza tra le righe.
    ''' Con SfondoOpaco il blocco è riempito con ColoreSfondo. Con DCglobale.TextAlwaysOr il testo
    ''' resta orizzontale sullo schermo. Con evidenzia è in oro e incorniciato. Un riquadro dato (i
    ''' vertici della faccia del testo) sostituisce posizione e angoli.
    ''' </summary>
    Public Sub DisegnaTesto(t As Testo, dc As DrawContext, evidenzia As Boolean, Optional riquadro As Point3D() = Nothing)
        If t Is Nothing OrElse dc Is Nothing OrElse dc.Output Is Nothing OrElse t.Posizione Is Nothing Then Exit Sub
        Dim righe As List(Of String) = SpezzaRighe(t.Contenuto, t.nCarRiga)
        If righe.Count = 0 Then Exit Sub

        Dim g As Graphics = dc.Output
        Dim famiglia As FontFamily = If(t.Carattere Is Nothing, New FontFamily("Arial"), t.Carattere.FontFamily)
        Dim stile As FontStyle = If(t.Carattere Is Nothing, FontStyle.Regular, t.Carattere.Style)
        Dim punti As Single = If(t.Carattere Is Nothing, 10.0F, t.Carattere.SizeInPoints)
        If Not famiglia.IsStyleAvailable(stile) Then stile = FontStyle.Regular

        ' Altezza dell'em nel mondo e distanza tra le righe (in em)
        Dim emMondo As Double = punti * K_WORLD_PER_POINT
        Dim rigaEm As Double = famiglia.GetLineSpacing(stile) / CDbl(famiglia.GetEmHeight(stile))
        If t.Interlinea > 0 Then rigaEm *= t.Interlinea
        Dim coloreTesto As Color = If(evidenzia, Color.Gold, t.Colore)

        ' Percorso del testo in unità "em × 100" con la riga 0 in alto
        Const EM As Single = 100
        Using gp As New GraphicsPath()
            Using sf As StringFormat = CType(StringFormat.GenericTypographic.Clone(), StringFormat)
                For i As Integer = 0 To righe.Count - 1
                    If righe(i) = "" Then Continue For
                    gp.AddString(righe(i), famiglia, CInt(stile), EM, New PointF(0, CSng(i * rigaEm * EM)), sf)
                Next
            End Using
            Dim larghezza As Single = If(gp.PointCount > 0, Math.Max(0, gp.GetBounds().Right), 0)
            Dim altezza As Single = CSng(righe.Count * rigaEm * EM)
            Dim k As Double = emMondo / EM     ' mondo per unità del percorso
            Dim hMondo As Double = altezza * k

            Dim m As Matrix
            If dc.TextAlwaysOr Then
                ' Orizzontale a schermo: solo posizione e zoom
                Dim pp As PointF = Proietta(Ruota3Dglobale(If(riquadro Is Nothing, t.Posizione, riquadro(0)), dc), dc)
                Dim kPix As Single = CSng(k * dc.percZoom)
                If kPix <= 0 OrElse Single.IsNaN(kPix) Then Exit Sub
                m = New Matrix(kPix, 0, 0, kPix, pp.X, pp.Y - altezza * kPix)
            Else
                ' Assi locali del testo nel mondo: x lungo la riga, y verso il basso
                Dim ex As Point3D = Ruota3Dlocale(New Point3D(1, 0, 0), t.Alfa, t.Beta, t.Gamma)
                Dim ey As Point3D = Ruota3Dlocale(New Point3D(0, -1, 0), t.Alfa, t.Beta, t.Gamma)
                ' Angolo in alto a sinistra del blocco = Posizione + altezza lungo l'alto locale
                Dim origine As New Point3D(t.Posizione.X - ey.X * hMondo, t.Posizione.Y - ey.Y * hMondo, t.Posizione.Z - ey.Z * hMondo)
                If riquadro IsNot Nothing AndAlso riquadro.Length = 4 Then
                    ' Riquadro dato (0,0), (0,H), (W,H), (W,0): assi e angolo in alto a sinistra da lì
                    Dim vx As Vector3D = New Vector3D(riquadro(3).X - riquadro(0).X, riquadro(3).Y - riquadro(0).Y, riquadro(3).Z - riquadro(0).Z).Normalize()
                    Dim vy As Vector3D = New Vector3D(riquadro(0).X - riquadro(1).X, riquadro(0).Y - riquadro(1).Y, riquadro(0).Z - riquadro(1).Z).Normalize()
                    ex = New Point3D(vx.X, vx.Y, vx.Z) : ey = New Point3D(vy.X, vy.Y, vy.Z) : origine = riquadro(1)
                End If
                m = MatriceTrama(origine, New Vector3D(ex.X * k, ex.Y * k, ex.Z * k), New Vector3D(ey.X * k, ey.Y * k, ey.Z * k), dc)
                If m Is Nothing Then Exit Sub     ' testo visto di taglio
            End If

            Using m
                ' Sfondo del blocco
                Dim blocco() As PointF = {New PointF(0, 0), New PointF(larghezza, 0), New PointF(larghezza, altezza), New PointF(0, altezza)}
                m.TransformPoints(blocco)
                If t.SfondoOpaco Then
                    Using br As New SolidBrush(t.ColoreSfondo)
                        g.FillPolygon(br, blocco)
                    End Using
                End If
                If gp.PointCount > 0 Then
                    gp.Transform(m)
                    Using br As New SolidBrush(coloreTesto)
                        g.FillPath(br, gp)
                    End Using
                End If
                If evidenzia Then
                    Using penE As New Pen(Color.Gold, 1)
                        g.DrawPolygon(penE, blocco)
                    End Using
                End If
            End Using
        End Using
    End Sub

    ''' <summary>
    ''' Righe del testo: divide ai ritorni a capo e, con nCar > 0, va a capo tra le parole in modo
    ''' che ogni riga abbia al più nCar caratteri (le parole più lunghe vengono spezzate).
    ''' </summary>
    Private Function SpezzaRighe(contenuto As String, nCar As Integer) As List(Of String)
        Dim out As New List(Of String)
        If String.IsNullOrEmpty(contenuto) Then Return out
        Dim paragrafi = contenuto.Replace(vbCrLf, vbLf).Replace(vbCr, vbLf).Split(ChrW(10))
        For Each par In paragrafi
            If nCar <= 0 OrElse par.Length <= nCar Then
                out.Add(par)
                Continue For
            End If
            Dim riga As String = ""
            For Each parola In par.Split(" "c)
                Dim w As String = parola
                Do While w.Length > nCar
                    If riga <> "" Then out.Add(riga) : riga = ""
                    out.Add(w.Substring(0, nCar))
                    w = w.Substring(nCar)
                Loop
                If riga = "" Then
                    riga = w
                ElseIf riga.Length + 1 + w.Length <= nCar Then
                    riga &= " " & w
                Else
                    out.Add(riga)
                    riga = w
                End If
            Next
            out.Add(riga)
        Next
        Return out
    End Function

    ''' <summary>
    ''' Disegna un oggetto Immagine sul suo rettangolo 3D (vertici se dati, altrimenti CalcolaVertici):
    ''' prima lo sfondo col colore dato, che copre ciò che sta dietro, poi l'immagine secondo il Layout
    ''' ("Stira": tutta l'immagine sul rettangolo; "Ripeti", "Ripeti Specchiando", "Nessuna": alla sua
    ''' dimensione fisica per ScalaX/ScalaY, ruotata di AngTrama). Se il file manca disegna il
    ''' rettangolo con le diagonali e il nome del file. La luce (dc.LuceAttiva) la vela; con evidenzia
    ''' il bordo è oro.
    ''' </summary>
    Public Sub DisegnaImmagine(img As Immagine, dc As DrawContext, coloreSfondo As Color, evidenzia As Boolean, Optional vertici As Point3D() = Nothing)
        If img Is Nothing OrElse dc Is Nothing OrElse dc.Output Is Nothing Then Exit Sub
        Dim q() As Point3D = If(vertici, img.CalcolaVertici())
        If q Is Nothing OrElse q.Length < 4 Then Exit Sub
        Dim g As Graphics = dc.Output
        ' q: 0 basso-sx, 1 alto-sx, 2 alto-dx, 3 basso-dx
        Dim s() As PointF = q.Select(Function(p) Proietta(Ruota3Dglobale(p, dc), dc)).ToArray()
        If s.Any(Function(p) Single.IsNaN(p.X) OrElse Single.IsNaN(p.Y) OrElse Single.IsInfinity(p.X) OrElse Single.IsInfinity(p.Y)) Then Exit Sub

        Using br As New SolidBrush(coloreSfondo)
            g.FillPolygon(br, s)
        End Using

        Dim bmpInfo = ImageCache.GetBitmapWithScale(img.NomeFile)
        If bmpInfo.Bmp Is Nothing Then
            ' Segnaposto: contorno, diagonali e nome del file
            Using pen As New Pen(Color.Gray, 1)
                g.DrawPolygon(pen, s)
                g.DrawLine(pen, s(0), s(2))
                g.DrawLine(pen, s(1), s(3))
            End Using
            Dim centro As New PointF((s(0).X + s(2).X) / 2, (s(0).Y + s(2).Y) / 2)
            Using fnt As New Font("Arial", 8)
                g.DrawString(IO.Path.GetFileName(If(img.NomeFile, "")), fnt, Brushes.Gray, centro)
            End Using
        Else
            Dim bmp As Bitmap = bmpInfo.Bmp
            Select Case If(img.Layout, "")
                Case "Ripeti", "Ripeti Specchiando", "Nessuna"
                    ' Assi del rettangolo nel mondo: u verso destra, v verso il basso dell'immagine
                    Dim W As Double = Distanza(q(1), q(2)), H As Double = Distanza(q(1), q(0))
                    If W < EPS OrElse H < EPS Then Exit Select
                    Dim u As New Vector3D((q(2).X - q(1).X) / W, (q(2).Y - q(1).Y) / W, (q(2).Z - q(1).Z) / W)
                    Dim v As New Vector3D((q(0).X - q(1).X) / H, (q(0).Y - q(1).Y) / H, (q(0).Z - q(1).Z) / H)
                    Dim rad As Double = img.AngTrama * Math.PI / 180.0
                    Dim asseX As Vector3D = u * Math.Cos(rad) + v * Math.Sin(rad)
                    Dim asseY As Vector3D = v * Math.Cos(rad) - u * Math.Sin(rad)
                    ' Un pixel vale 1/pixel-per-metro della sua risoluzione, per la scala
                    Dim passoX As Double = Math.Max(0.0001, img.ScalaX) / bmpInfo.PxPerMeterX
                    Dim passoY As Double = Math.Max(0.0001, img.ScalaY) / bmpInfo.PxPerMeterY
                    Dim m As Matrix = MatriceTrama(q(1), asseX * passoX, asseY * passoY, dc)
                    If m Is Nothing Then Exit Select
                    Try
                        Using tb As New TextureBrush(bmp, If(img.Layout = "Ripeti", WrapMode.Tile, If(img.Layout = "Nessuna", WrapMode.Clamp, WrapMode.TileFlipXY)))
                            tb.Transform = m
                            g.FillPolygon(tb, s)
                        End Using
                    Catch
                    Finally
                        m.Dispose()
                    End Try
                Case Else
                    ' Stira: angoli alto-sx, alto-dx, basso-sx
                    Try
                        g.DrawImage(bmp, New PointF() {s(1), s(2), s(0)})
                    Catch
                    End Try
            End Select
        End If

        If dc.LuceAttiva Then
            Dim intensita As Single = CalcolaIntensitaLuce(q, dc)
            If intensita < 1 Then
                Dim alfa As Integer = CInt(Math.Max(0, Math.Min(255, (1 - intensita) * 255)))
                Using br As New SolidBrush(Color.FromArgb(alfa, Color.Black))
                    g.FillPolygon(br, s)
                End Using
            End If
        End If

        If evidenzia Then
            Using penE As New Pen(Color.Gold, 2)
                g.DrawPolygon(penE, s)
            End Using
        End If
    End Sub

#End Region

#Region "--- ANTEPRIME E VERTICI ---"

    ''' <summary>
    ''' Trasformazioni dei punti per l'anteprima del comando in corso (una per copia ripetuta).
    ''' </summary>
    Private Function TrasformazioniAnteprima() As List(Of Func(Of Point3D, Point3D))
        Dim out As New List(Of Func(Of Point3D, Point3D))
        Dim P1 As Point3D = ComandoDisegno.Punto1
        Dim P2 As Point3D = ComandoDisegno.Punto2
        If P1 Is Nothing Then Return out

        Select Case ComandoDisegno.Descr
            Case "Sposta2Fase", "Copia2Fase", "Estrudi2Fase", "Stira2Fase"
                If P2 Is Nothing Then Return out
                Dim dx As Double = P2.X - P1.X, dy As Double = P2.Y - P1.Y, dz As Double = P2.Z - P1.Z
                Dim nC As Integer = If(ComandoDisegno.nRepeat > 1 AndAlso ComandoDisegno.Descr <> "Stira2Fase", ComandoDisegno.nRepeat, 1)
                If ComandoDisegno.Descr = "Copia2Fase" Then
                    For r As Integer = 1 To nC
                        Dim k As Integer = r
                        out.Add(Function(p) PunteggiatoP3D(p, k * dx, k * dy, k * dz))
                    Next
                Else
                    out.Add(Function(p) PunteggiatoP3D(p, nC * dx, nC * dy, nC * dz))
                End If
            Case "Ruota2Fase"
                If P2 Is Nothing Then Return out
                Dim asse As String = ""
                Dim ang As Double = DetAngoloRadP1P2eAsse(P1, P2, asse)
                out.Add(Function(p) RuotaAng(p, P1, asse, ang))
            Case "Specchio2Fase"
                If P2 Is Nothing Then Return out
                out.Add(Function(p) SpecchiaPunto(p, P1, P2))
            Case "Scala2Fase"
                If P2 Is Nothing Then Return out
                out.Add(Function(p) DeformaPuntoVs2(p, P1, P2, P1, 1))
            Case "Incolla Dagli Appunti"
                out.Add(Function(p) PunteggiatoP3D(p, P1.X, P1.Y, P1.Z))
        End Select
        Return out
    End Function

    ''' <summary>Oggetti dell'anteprima: gli appunti quando si incolla, altrimenti i selezionati.</summary>
    Private Function OggettiAnteprima() As IEnumerable(Of IOggettoDraw)
        If ComandoDisegno.Descr = "Incolla Dagli Appunti" Then Return OggettiAppunti
        Return OggettiSelezionati
    End Function

    ''' <summary>
    ''' Anteprima rapidissima (molti oggetti): per ogni oggetto solo la scatola che lo contiene,
    ''' trasformata dal comando e disegnata in oro a fil di ferro.
    ''' </summary>
    Public Sub DisegnaSceneAnteprimaRapida2(dc As DrawContext, clipRect As RectangleF)
        Dim trasf = TrasformazioniAnteprima()
        If trasf.Count = 0 Then Exit Sub
        ' Spigoli della scatola: coppie di vertici di Box3D.Corners che differiscono per un asse
        Dim spigoli As Integer(,) = {{0, 1}, {2, 3}, {4, 5}, {6, 7}, {0, 2}, {1, 3}, {4, 6}, {5, 7}, {0, 4}, {1, 5}, {2, 6}, {3, 7}}
        For Each o In OggettiAnteprima()
            If o Is Nothing Then Continue For
            Dim box As Box3D = Nothing
            Try
                box = o.GetBox3D()
            Catch
                Continue For
            End Try
            If box Is Nothing OrElse Not box.IsValid() Then Continue For
            Dim angoli As Point3D() = box.Corners().ToArray()
            For Each tr In trasf
                Dim s As PointF() = angoli.Select(Function(p) Proietta(Ruota3Dglobale(tr(p), dc), dc)).ToArray()
                If Not BoundingBox(s).IntersectsWith(clipRect) Then Continue For
                For k As Integer = 0 To spigoli.GetLength(0) - 1
                    dc.Output.DrawLine(PenGold, s(spigoli(k, 0)), s(spigoli(k, 1)))
                Next
            Next
        Next
    End Sub

    ''' <summary>
    ''' Anteprima rapida (parecchi oggetti): i contorni delle facce degli oggetti trasformati dal
    ''' comando, in oro, senza riempimenti, ordinamento né linee di estrusione.
    ''' </summary>
    Public Sub DisegnaSceneAnteprimaRapida3(dc As DrawContext, clipRect As RectangleF)
        Dim trasf = TrasformazioniAnteprima()
        If trasf.Count = 0 Then Exit Sub
        For Each o In OggettiAnteprima()
            If o Is Nothing Then Continue For
            For Each f In o.GeneraFacce(-1)
                If f Is Nothing OrElse f.Punti3D Is Nothing OrElse f.Punti3D.Length < 2 Then Continue For
                Dim aperta As Boolean = IsFacciaAperta(f)
                For Each tr In trasf
                    Dim s As PointF() = f.Punti3D.Select(Function(p) Proietta(Ruota3Dglobale(tr(p), dc), dc)).ToArray()
                    If Not BoundingBox(s).IntersectsWith(clipRect) Then Continue For
                    If aperta Then
                        dc.Output.DrawLines(PenGold, s)
                    Else
                        dc.Output.DrawPolygon(PenGold, s)
                    End If
                Next
            Next
        Next
    End Sub

    ''' <summary>
    ''' Numera i vertici degli oggetti visibili (con VisualizzaNvertici = "Solo Selezionati" solo di
    ''' quelli selezionati e dell'oggetto attivo), con le coordinate se ScriviCoordVertici.
    ''' </summary>
    Public Sub DisegnaSceneVertici(dc As DrawContext)
        If dc Is Nothing OrElse dc.Output Is Nothing Then Exit Sub
        Dim oggetti As New List(Of IOggettoDraw)
        If dc.VisualizzaNvertici = "Solo Selezionati" Then
            oggetti.AddRange(OggettiSelezionati.Where(Function(o) o IsNot Nothing))
            If OggettoAttivo IsNot Nothing AndAlso Not oggetti.Contains(OggettoAttivo) Then oggetti.Add(OggettoAttivo)
        Else
            ' Oggetti radice delle facce visibili (i figli dei composti sono ruotati col composto)
            Dim visti As New HashSet(Of IOggettoDraw)(ObjTipoIdComparer.Instance)
            For Each f In FacceVisibili
                Dim o = f?.OggettoOrigine
                If o Is Nothing OrElse o.IdOggettoPadre <> -1 Then Continue For
                If visti.Add(o) Then oggetti.Add(o)
            Next
            If dc.DisOggettiComposti Then
                For Each oc In OggettiComposti
                    If oc IsNot Nothing AndAlso Not oc.Hide AndAlso oc.IdOggettoPadre = -1 AndAlso visti.Add(oc) Then oggetti.Add(oc)
                Next
            End If
        End If

        For Each o In oggetti
            Dim vertici As List(Of Point3D) = GetVerticiOggetto(o)
            If vertici Is Nothing OrElse vertici.Count = 0 Then Continue For
            DisegnaScriviVertici(vertici, dc)
        Next
    End Sub

#End Region

#Region "--- OVERLAY TAGLIA ---"

    ''' <summary>
    ''' Ricava il loop (poligono chiuso, senza ripetere il primo punto) formato dai segmenti di
    ''' intersezione che toccano il cluster. Tra più loop tiene quello di area maggiore; se i
    ''' segmenti non si chiudono, la spezzata ottenuta concatenandoli. Nothing se non bastano tre
    ''' punti.
    ''' </summary>
    Public Function RicavaLoopIntersezioneOverlay(cluster As IOggettoDraw, segmenti As List(Of ModIntersect.SegmentoIntersezione)) As List(Of Point3D)
        If cluster Is Nothing OrElse segmenti Is Nothing Then Return Nothing
        Dim segs As New List(Of (Point3D, Point3D))
        For Each s In segmenti
            If s.IsCoplanare OrElse s.A Is Nothing OrElse s.B Is Nothing Then Continue For
            If s.ObjA IsNot cluster AndAlso s.ObjB IsNot cluster Then Continue For
            If Distanza(s.A, s.B) < 0.00001F Then Continue For
            segs.Add((s.A, s.B))
        Next
        If segs.Count = 0 Then Return Nothing
        segs = SnapUnificaEstremiSegmenti(segs, 0.0001)
        If segs Is Nothing OrElse segs.Count = 0 Then Return Nothing

        Dim migliore As List(Of Point3D) = Nothing
        Dim areaMax As Double = -1
        For Each lp In RicostruisciLoopsDaSegmenti(segs)
            If lp Is Nothing OrElse lp.Count < 3 Then Continue For
            Dim area As Double = CalcolaNormaleNonNormalizzata(lp).Length()
            If area > areaMax Then areaMax = area : migliore = lp
        Next
        If migliore IsNot Nothing Then
            ' Verso canonico (normale verso +Z, poi +Y, poi +X): il lato del taglio non dipende
            ' dall'ordine dei segmenti, anche per i piani verticali
            Dim nL As Vector3D = CalcolaNormaleNonNormalizzata(migliore)
            Dim e As Double = 0.000001 * Math.Max(1.0, nL.Length())
            Dim rovescia As Boolean = nL.Z < -e OrElse (Math.Abs(nL.Z) <= e AndAlso (nL.Y < -e OrElse (Math.Abs(nL.Y) <= e AndAlso nL.X < 0)))
            Dim risultato As List(Of Point3D) = migliore.ToList()
            If rovescia Then risultato.Reverse()
            Return risultato
        End If

        ' Nessun loop chiuso: concatena i segmenti contigui
        Dim catena = OrdinaSegmentiPerContiguita(segs)
        Dim pts As New List(Of Point3D)
        For Each sg In catena
            If pts.Count = 0 Then pts.Add(sg.Item1)
            If Distanza(pts(pts.Count - 1), sg.Item2) > 0.00001F Then pts.Add(sg.Item2)
        Next
        If pts.Count >= 2 AndAlso Distanza(pts(0), pts(pts.Count - 1)) <= 0.00001F Then pts.RemoveAt(pts.Count - 1)
        Return If(pts.Count >= 3, pts, Nothing)
    End Function

    Private Function CalcolaNormaleNonNormalizzata(lp As List(Of Point3D)) As Vector3D
        Dim nx As Double = 0, ny As Double = 0, nz As Double = 0
        For i As Integer = 0 To lp.Count - 1
            Dim c = lp(i), n = lp((i + 1) Mod lp.Count)
            nx += (c.Y - n.Y) * (c.Z + n.Z)
            ny += (c.Z - n.Z) * (c.X + n.X)
            nz += (c.X - n.X) * (c.Y + n.Y)
        Next
        Return New Vector3D(nx, ny, nz)
    End Function

    ''' <summary>
    ''' Lato del click rispetto al piano del loop, visto sullo schermo: 0 se il click cade sul loop
    ''' (dentro il suo contorno proiettato o a meno di 2 pixel) o se il piano è visto di fronte;
    ''' positivo dalla parte verso cui punta la normale del loop (Normale, stesso segno di
    ''' SegnoPuntoRispettoLoop), negativo dall'altra.
    ''' </summary>
    Public Function TrovaLatoClickRispettoLoop(loop3D As List(Of Point3D), dc As DrawContext, click As PointF) As Integer
        If loop3D Is Nothing OrElse loop3D.Count < 3 OrElse dc Is Nothing Then Return 0
        Dim poly2D As PointF() = loop3D.Select(Function(p) Proietta(Ruota3Dglobale(p, dc), dc)).ToArray()
        If PointInPolygon2D(click, poly2D, 2.0F) Then Return 0

        Dim n As Vector3D = Normale(loop3D)
        If n Is Nothing Then Return 0
        Dim c As New Point3D(loop3D.Average(Function(p) p.X), loop3D.Average(Function(p) p.Y), loop3D.Average(Function(p) p.Z))
        Dim cS As PointF = Proietta(Ruota3Dglobale(c, dc), dc)
        ' Direzione a schermo della normale (Proietta inverte Y)
        Dim nR As Point3D = Ruota3Dglobale(New Point3D(n.X, n.Y, n.Z), dc)
        If nR Is Nothing Then Return 0
        Dim dX As Double = nR.X, dY As Double = -nR.Y
        If Math.Sqrt(dX * dX + dY * dY) < 0.000001 Then Return 0
        Dim s As Double = (click.X - cS.X) * dX + (click.Y - cS.Y) * dY
        If Math.Abs(s) < 0.000001 Then Return 0
        Return Math.Sign(s)
    End Function

    ''' <summary>
    ''' Anteprima del taglio di un solido: sezione (segmenti d'intersezione del cluster) velata e
    ''' contornata, facce che il taglio toglie coperte col colore di sfondo, come per le linee.
    ''' </summary>
    Private Sub DisegnaOverlayTaglia3D(cluster As IOggettoDraw, dc As DrawContext)
        If cluster Is Nothing OrElse dc Is Nothing OrElse dc.Output Is Nothing Then Exit Sub
        Dim g As Graphics = dc.Output

        Dim segs As List(Of ModIntersect.SegmentoIntersezione) =
            If(SegmentiIntersezionePreview IsNot Nothing AndAlso SegmentiIntersezionePreview.Count > 0,
               SegmentiIntersezionePreview, SegmentiIntersezione)
        Dim loopSez As List(Of Point3D) = RicavaLoopIntersezioneOverlay(cluster, segs)
        If loopSez IsNot Nothing AndAlso loopSez.Count >= 3 Then loopSez = NormalizzaLoopCCW(loopSez, dc)

        ' 1) Facce del cluster che il taglio toglie (lato 1: resta dietro, lato 2: resta davanti)
        Dim lato As Integer = CalcolaTagliareDaObj3D(cluster, dc)
        If (lato = 1 OrElse lato = 2) AndAlso loopSez IsNot Nothing AndAlso loopSez.Count >= 3 Then
            Dim nrm As Vector3D = Normale(loopSez)
            If nrm IsNot Nothing Then
                Dim p0 As Point3D = loopSez(0)
                Using brVia As New SolidBrush(Color.FromArgb(170, dc.ColoreSfondo))
                    Using penVia As New Pen(Color.FromArgb(160, Color.OrangeRed), 1)
                        penVia.DashStyle = DashStyle.Dash
                        For Each f In cluster.GeneraFacce(-1)
                            If f Is Nothing OrElse f.Punti3D Is Nothing OrElse f.Punti3D.Length < 3 Then Continue For
                            Dim cx = f.Punti3D.Average(Function(p) p.X), cy = f.Punti3D.Average(Function(p) p.Y), cz = f.Punti3D.Average(Function(p) p.Z)
                            Dim segno As Double = (cx - p0.X) * nrm.X + (cy - p0.Y) * nrm.Y + (cz - p0.Z) * nrm.Z
                            Dim tenuta As Boolean = If(lato = 1, segno <= 0.00001, segno >= -0.00001)
                            If tenuta Then Continue For
                            Dim s = f.Punti3D.Select(Function(p) Proietta(Ruota3Dglobale(p, dc), dc)).ToArray()
                            g.FillPolygon(brVia, s)
                            g.DrawPolygon(penVia, s)
                        Next
                    End Using
                End Using
            End If
        End If

        ' 2) Sezione: velo e contorno
        If loopSez IsNot Nothing AndAlso loopSez.Count >= 3 Then
            Dim s2D = loopSez.Select(Function(p) Proietta(Ruota3Dglobale(p, dc), dc)).ToArray()
            Using br As New SolidBrush(Color.FromArgb(150, SchiarisciColore(Color.Goldenrod, 0.6)))
                g.FillPolygon(br, s2D)
            End Using
            Using pen As New Pen(Color.Orange, 2)
                g.DrawPolygon(pen, s2D)
            End Using
        Else
            ' Senza loop chiuso: i soli segmenti d'intersezione del cluster
            Using pen As New Pen(Color.Orange, 2)
                If segs IsNot Nothing Then
                    For Each sg In segs
                        If sg.A Is Nothing OrElse sg.B Is Nothing Then Continue For
                        If sg.ObjA IsNot cluster AndAlso sg.ObjB IsNot cluster Then Continue For
                        g.DrawLine(pen, Proietta(Ruota3Dglobale(sg.A, dc), dc), Proietta(Ruota3Dglobale(sg.B, dc), dc))
                    Next
                End If
            End Using
        End If

        If DCglobale.ShowDebug AndAlso ObjPreview IsNot Nothing Then
            For Each info In ObjPreview
                If info IsNot Nothing AndAlso info.Cluster Is cluster Then DisegnaOverlayShowDebug(info, dc)
            Next
        End If
    End Sub

    ''' <summary>
    ''' Dati di debug di una voce dell'anteprima Taglia: vertici del loop scelto numerati (con le
    ''' coordinate se ScriviCoordVertici), tratti 1D, regioni complementari e un'etichetta con
    ''' cluster, target e lato da tagliare.
    ''' </summary>
    Private Sub DisegnaOverlayShowDebug(info As ObjPreviewInfo, dc As DrawContext)
        If info Is Nothing OrElse dc Is Nothing OrElse dc.Output Is Nothing Then Exit Sub
        Dim g As Graphics = dc.Output
        Dim P As Func(Of Point3D, PointF) = Function(q3 As Point3D) Proietta(Ruota3Dglobale(q3, dc), dc)

        Dim cS As Single = dc.CarattereNvertici.Size * 1.75F
        If dc.percZoom < 100 Then cS *= dc.percZoom / 100
        cS = Math.Max(4, cS)
        Dim r As Single = 2.0F

        Using fontV As New Font("Arial", cS)
            ' Loop selezionato
            If info.LoopSelezionato IsNot Nothing AndAlso info.LoopSelezionato.Count > 0 Then
                Dim pts = info.LoopSelezionato.Select(P).ToArray()
                Using dashPen As New Pen(Color.Blue, 0)
                    dashPen.DashStyle = DashStyle.Dash
                    If pts.Length >= 2 Then g.DrawPolygon(dashPen, pts)
                End Using
                For i As Integer = 0 To pts.Length - 1
                    g.FillEllipse(Brushes.Blue, pts(i).X - r, pts(i).Y - r, 2 * r, 2 * r)
                    Dim etichetta As String = $"L{i}"
                    If dc.ScriviCoordVertici Then
                        Dim p3 = info.LoopSelezionato(i)
                        etichetta &= $" ({p3.X:0.00}; {p3.Y:0.00}; {p3.Z:0.00})"
                    End If
                    g.DrawString(etichetta, fontV, Brushes.Blue, pts(i).X + 2, pts(i).Y)
                Next
            End If

            ' Tratti 1D
            If info.Tratti1D IsNot Nothing Then
                Using penT As New Pen(Color.Magenta, 0)
                    penT.DashStyle = DashStyle.Dot
                    For t As Integer = 0 To info.Tratti1D.Count - 1
                        Dim tratto = info.Tratti1D(t)
                        If tratto Is Nothing OrElse tratto.Count = 0 Then Continue For
                        Dim pts = tratto.Select(P).ToArray()
                        If pts.Length >= 2 Then g.DrawLines(penT, pts)
                        For Each pt In pts
                            g.FillEllipse(Brushes.Magenta, pt.X - r, pt.Y - r, 2 * r, 2 * r)
                        Next
                        g.DrawString($"T{t}", fontV, Brushes.Magenta, pts(0).X + 2, pts(0).Y - cS * 1.5F)
                    Next
                End Using
            End If

            ' Regioni complementari
            If info.RegioniComplementari IsNot Nothing Then
                Using penR As New Pen(Color.Green, 0)
                    penR.DashStyle = DashStyle.DashDot
                    For k As Integer = 0 To info.RegioniComplementari.Count - 1
                        Dim reg = info.RegioniComplementari(k)
                        If reg Is Nothing OrElse reg.Count < 2 Then Continue For
                        Dim pts = reg.Select(P).ToArray()
                        g.DrawPolygon(penR, pts)
                        Dim cx = pts.Average(Function(q) q.X), cy = pts.Average(Function(q) q.Y)
                        g.DrawString($"R{k}", fontV, Brushes.Green, cx, cy)
                    Next
                End Using
            End If

            ' Etichetta riassuntiva vicino al centro del taglio
            Dim desc As String = If(info.Cluster Is Nothing, "-", $"{info.Cluster.GetType().Name}#{info.Cluster.ID}")
            Dim descT As String = If(info.Target Is Nothing, "-", $"{info.Target.GetType().Name}#{info.Target.ID}")
            Dim testo As String = $"Cluster {desc}  Target {descT}  TagliareDa={info.TagliareDa}  Foro={info.IsForo}  Taglio={info.IsTaglio}"
            g.DrawString(testo, fontV, Brushes.Black, CentroTaglio.X + 8, CentroTaglio.Y + 8)
        End Using
    End Sub

#End Region

End Module

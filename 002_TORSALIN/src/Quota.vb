''' <summary>
''' Quota lineare tra Punto1 e Punto2: linea di quota (interrotta al centro per il testo), due
''' linee di riferimento perpendicolari agli estremi, i simboli di estremità secondo lo Stile
''' ("Freccia Chiusa", "Freccia Aperta", "Anello", "Obliquo") e il testo al centro. Dimensione
''' scala simboli e estensioni; Angolo ruota il testo. La geometria è quella di DisegnaQuota.
''' </summary>
Public Class Quota
    Implements IOggettoDraw

    Public Property ID As Integer Implements IOggettoDraw.ID
    Public Property IdOggettoPadre As Integer = -1 Implements IOggettoDraw.IdOggettoPadre
    Public Property ZOrder As Integer = 0 Implements IOggettoDraw.ZOrder

    Public Property Punto1 As New Point3D(0, 0, 0)
    Public Property Punto2 As New Point3D(0, 0, 0)
    ''' <summary>
    ''' Testo imposto; vuoto (o zero) = la distanza misurata con due decimali.
    ''' </summary>
    Public Property TestoQuota As String = ""
    Public Property Stile As String = "Obliquo"
    Public Property Dimensione As Single = 1
    Public Property Angolo As Single = 0
    Public Property Colore As Color = Color.Black
    Public Property Carattere As Font = New Font("Arial", 8.25F, FontStyle.Regular, GraphicsUnit.Point)
    Public Property Hide As Boolean = False Implements IOggettoDraw.Hide

    ''' <summary>Colore della quota: è lo stesso valore di Colore.</summary>
    Public Property ColoreRifObj As Color Implements IOggettoDraw.ColoreRifObj
        Get
            Return Colore
        End Get
        Set(value As Color)
            Colore = value
        End Set
    End Property

    ''' <summary>
    ''' Scompone la quota negli oggetti elementari che la disegnano (per Esplodi): Linee per linea
    ''' di quota, riferimenti e tratti, Superfici piene per frecce chiuse e anelli, un Testo al
    ''' centro. Lista vuota se i due punti coincidono.
    ''' </summary>
    Public Function CreaOggettiElementariQuota() As List(Of IOggettoDraw)
        Dim out As New List(Of IOggettoDraw)
        If Punto1 Is Nothing OrElse Punto2 Is Nothing Then Return out

        ' Stesso ordine degli estremi di DisegnaQuota: p1 è quello più a sinistra sullo schermo
        Dim p1 As Point3D = Punto1
        Dim p2 As Point3D = Punto2
        Dim DC As DrawContext = DCglobale
        If DC IsNot Nothing Then
            Dim PP1 = Proietta(Ruota3Dglobale(p1, DC), DC)
            Dim PP2 = Proietta(Ruota3Dglobale(p2, DC), DC)
            If PP2.X < PP1.X Then
                p1 = Punto2
                p2 = Punto1
            End If
        End If

        Dim dx As Double = p2.X - p1.X
        Dim dy As Double = p2.Y - p1.Y
        Dim dz As Double = p2.Z - p1.Z
        Dim len As Double = Math.Sqrt(dx * dx + dy * dy + dz * dz)
        If len < 0.0001 Then Return out

        ' Direzione u da p1 a p2 e perpendicolare v nel piano XY (asse Y se la quota è verticale)
        Dim u As New Vector3D(dx / len, dy / len, dz / len)
        Dim v As New Vector3D(-u.Y, u.X, 0)
        If v.Length() < 0.0001 Then v = New Vector3D(0, 1, 0) Else v = v.Normalize()

        ' Unità dei simboli: metà della Dimensione (minimo 0.01)
        Dim UU As Double = If(Dimensione > 0.01F, 0.5 * Dimensione, 0.01)

        ' Testo e sua larghezza in unità del modello
        Dim txt As String = TestoQuota
        If String.IsNullOrWhiteSpace(txt) OrElse (IsNumeric(txt) AndAlso CDbl(txt) = 0) Then
            txt = len.ToString("0.00")
        End If
        Dim f As Font = If(Carattere, New Font("Arial", 8.25F, FontStyle.Regular, GraphicsUnit.Point))
        Dim PR As Single = f.SizeInPoints * K_WORLD_PER_POINT
        Dim scW As Single = 0
        Using bmp As New Bitmap(1, 1)
            Using g2 As Graphics = Graphics.FromImage(bmp)
                Dim sz0 As SizeF = g2.MeasureString(txt, f, 0, StringFormat.GenericTypographic)
                If sz0.Height > 0.001F Then scW = sz0.Width * PR / sz0.Height
            End Using
        End Using

        Dim EW0 As Double = 0.7 * UU    ' sporgenza della linea di quota oltre gli estremi
        Dim EW1 As Double = UU          ' riferimento dal lato positivo
        Dim EW2 As Double = UU          ' riferimento dal lato negativo
        Dim textHalfWidth As Double = 0.5 * scW + 0.05

        Dim P = Function(b As Point3D, a As Double, ua As Vector3D, c As Double, vb As Vector3D) _
                    New Point3D(b.X + a * ua.X + c * vb.X, b.Y + a * ua.Y + c * vb.Y, b.Z + a * ua.Z + c * vb.Z)
        Dim pM As New Point3D((p1.X + p2.X) / 2, (p1.Y + p2.Y) / 2, (p1.Z + p2.Z) / 2)

        Dim AggiungiLinea = Sub(a As Point3D, b As Point3D)
                                out.Add(New Linea With {.Punto1 = a, .Punto2 = b, .ColoreRifObj = Colore, .Spessore = 1, .TipoTratteggio = "Continua", .ZOrder = ZOrder})
                            End Sub
        Dim AggiungiPieno = Sub(pts As List(Of Point3D))
                                out.Add(New Superficie With {.Vertici = pts, .ColoreRifObj = Colore, .ColoreRiempimento = Colore, .Campitura = "Opaco", .Immagine = "", .SpessoreLinea = 1, .TipoLinea = "Continua", .ZOrder = ZOrder})
                            End Sub

        ' Linea di quota in due tratti, interrotta dove sta il testo
        AggiungiLinea(P(p1, -EW0, u, 0, v), P(pM, -textHalfWidth, u, 0, v))
        AggiungiLinea(P(pM, textHalfWidth, u, 0, v), P(p2, EW0, u, 0, v))
        ' Linee di riferimento perpendicolari agli estremi
        AggiungiLinea(P(p1, 0, u, -EW2, v), P(p1, 0, u, EW1, v))
        AggiungiLinea(P(p2, 0, u, -EW2, v), P(p2, 0, u, EW1, v))

        Select Case Stile
            Case "Freccia Chiusa"
                Dim he As Double = UU, hw As Double = 0.45 * UU
                AggiungiPieno(New List(Of Point3D) From {New Point3D(p1.X, p1.Y, p1.Z), P(p1, he, u, hw, v), P(p1, he, u, -hw, v)})
                AggiungiPieno(New List(Of Point3D) From {New Point3D(p2.X, p2.Y, p2.Z), P(p2, -he, u, hw, v), P(p2, -he, u, -hw, v)})

            Case "Freccia Aperta"
                Dim he As Double = UU, hw As Double = 0.45 * UU
                AggiungiLinea(New Point3D(p1.X, p1.Y, p1.Z), P(p1, he, u, hw, v))
                AggiungiLinea(New Point3D(p1.X, p1.Y, p1.Z), P(p1, he, u, -hw, v))
                AggiungiLinea(New Point3D(p2.X, p2.Y, p2.Z), P(p2, -he, u, hw, v))
                AggiungiLinea(New Point3D(p2.X, p2.Y, p2.Z), P(p2, -he, u, -hw, v))

            Case "Anello"
                ' Poligono di 24 lati di raggio 0.22·U nel piano di u e v, pieno
                Dim rdot As Double = 0.22 * UU
                For Each pe In {p1, p2}
                    Dim anello As New List(Of Point3D)
                    For k As Integer = 0 To 23
                        Dim ang As Double = 2 * Math.PI * k / 24
                        anello.Add(P(pe, rdot * Math.Sin(ang), u, rdot * Math.Cos(ang), v))
                    Next
                    AggiungiPieno(anello)
                Next

            Case Else
                ' Obliquo (anche per Stile vuoto o sconosciuto)
                Dim lenLine As Double = 0.6 * UU, hw As Double = 0.4 * UU
                AggiungiLinea(P(p1, -hw, u, -lenLine, v), P(p1, hw, u, lenLine, v))
                AggiungiLinea(P(p2, -hw, u, -lenLine, v), P(p2, hw, u, lenLine, v))
        End Select

        ' Testo al centro, disteso lungo la quota e ruotato di Angolo
        Dim gammaTesto As Single = 0
        If Math.Abs(u.X) > 0.000001 OrElse Math.Abs(u.Y) > 0.000001 Then
            gammaTesto = CSng(Math.Atan2(u.Y, u.X) * 180 / Math.PI)
        End If
        Dim t As New Testo With {
            .Posizione = New Point3D(pM.X, pM.Y, pM.Z),
            .Gamma = gammaTesto + Angolo,
            .Contenuto = txt,
            .Carattere = f,
            .Colore = Colore,
            .SfondoOpaco = False,
            .ZOrder = ZOrder
        }
        ' Il riquadro del testo ha il vertice in Posizione: lo si sposta per centrarlo su pM
        Dim riq() As Point3D = t.GeneraFacce()(0).Punti3D
        If riq IsNot Nothing AndAlso riq.Length = 4 Then
            Dim cx As Double = (riq(0).X + riq(2).X) / 2
            Dim cy As Double = (riq(0).Y + riq(2).Y) / 2
            Dim cz As Double = (riq(0).Z + riq(2).Z) / 2
            t.Trasla(CSng(pM.X - cx), CSng(pM.Y - cy), CSng(pM.Z - cz))
        End If
        out.Add(t)

        Return out
    End Function

    Public Function GetBox3D() As Box3D Implements IOggettoDraw.GetBox3D
        Return CalcolaBoxDaVertici(New List(Of Point3D) From {Punto1, Punto2})
    End Function

    ''' <summary>
    ''' Una faccia di 2 punti, da Punto1 a Punto2, col colore della quota: è ciò che si seleziona e
    ''' si aggancia (estremi e punto medio). La quota completa si disegna con DisegnaQuota.
    ''' </summary>
    Public Function GeneraFacce(Optional np As Integer = -1) As List(Of Faccia3D) Implements IOggettoDraw.GeneraFacce
        Dim fac As New Faccia3D With {
            .Punti3D = New Point3D() {Punto1, Punto2},
            .Colore = Me.Colore,
            .ColBordo = Me.Colore,
            .Spessore = 1,
            .TipoTratteggio = "Continua",
            .mostraNascoste = True,
            .ZOrder = Me.ZOrder,
            .OggettoOrigine = Me,
            .IdOggetto = Me.ID
        }
        Return New List(Of Faccia3D) From {fac}
    End Function

    Public Sub Trasla(dx As Single, dy As Single, dz As Single) Implements IOggettoDraw.Trasla
        Punto1.X += dx : Punto1.Y += dy : Punto1.Z += dz
        Punto2.X += dx : Punto2.Y += dy : Punto2.Z += dz
    End Sub

    Public Function CopiaTraslata(dx As Single, dy As Single, dz As Single, ouNames As HashSet(Of String), ocNames As HashSet(Of String)) As IOggettoDraw Implements IOggettoDraw.CopiaTraslata
        ' Estremi nuovi, così la copia non condivide punti con l'originale. ID, IdOggettoPadre e
        ' Hide restano ai valori predefiniti.
        Return New Quota With {
            .Punto1 = New Point3D(Punto1.X + dx, Punto1.Y + dy, Punto1.Z + dz),
            .Punto2 = New Point3D(Punto2.X + dx, Punto2.Y + dy, Punto2.Z + dz),
            .TestoQuota = TestoQuota,
            .Stile = Stile,
            .Dimensione = Dimensione,
            .Angolo = Angolo,
            .Colore = Colore,
            .Carattere = Carattere,
            .ZOrder = ZOrder
        }
    End Function
End Class

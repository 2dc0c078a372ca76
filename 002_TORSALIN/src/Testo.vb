''' <summary>
''' Testo posto nello spazio 3D. Il riquadro del testo sta nel piano XY locale con il vertice in
''' basso a sinistra in Posizione, la larghezza lungo X e l'altezza lungo Y; Alfa, Beta e Gamma lo
''' ruotano attorno a Posizione. Le misure sono quelle di DisegnaTesto: l'em del carattere vale
''' Carattere.SizeInPoints × K_WORLD_PER_POINT in unità del modello (la stessa scala del testo delle quote).
''' </summary>
Public Class Testo
    Implements IOggettoDraw

    Public Property ID As Integer Implements IOggettoDraw.ID
    Public Property IdOggettoPadre As Integer = -1 Implements IOggettoDraw.IdOggettoPadre
    Public Property ZOrder As Integer = 0 Implements IOggettoDraw.ZOrder

    Public Property Posizione As New Point3D(0, 0, 0)
    Public Property Alfa As Single = 0                             ' ROTAZIONE attorno a X (°)
    Public Property Beta As Single = 0                             ' ROTAZIONE attorno a Y (°)
    Public Property Gamma As Single = 0                            ' ROTAZIONE attorno a Z (°)
    ''' <summary>
    ''' Caratteri per riga: il testo va a capo oltre questo numero (0 = nessun a capo automatico).
    ''' </summary>
    Public Property nCarRiga As Integer = 0
    ''' <summary>
    ''' Interlinea come multiplo dell'altezza di riga (0 = interlinea singola).
    ''' </summary>
    Public Property Interlinea As Single = 0
    Public Property Carattere As Font = New Font("Arial", 8.0F, FontStyle.Regular, GraphicsUnit.Point)
    Public Property Contenuto As String = ""
    Public Property Colore As Color = Color.Black
    Public Property SfondoOpaco As Boolean = False
    Public Property ColoreSfondo As Color = Color.White
    Public Property Hide As Boolean = False Implements IOggettoDraw.Hide

    ''' <summary>Colore del testo: è lo stesso valore di Colore.</summary>
    Public Property ColoreRifObj As Color Implements IOggettoDraw.ColoreRifObj
        Get
            Return Colore
        End Get
        Set(value As Color)
            Colore = value
        End Set
    End Property

    ''' <summary>
    ''' Righe del testo: i ritorni a capo del Contenuto e, se nCarRiga &gt; 0, l'a capo automatico a
    ''' parole (una parola più lunga di nCarRiga viene spezzata).
    ''' </summary>
    Private Function RigheTesto() As List(Of String)
        Dim righe As New List(Of String)
        Dim paragrafi() As String = If(Contenuto, "").Replace(vbCrLf, vbLf).Replace(vbCr, vbLf).Split(CChar(vbLf))
        For Each par In paragrafi
            If nCarRiga <= 0 OrElse par.Length <= nCarRiga Then
                righe.Add(par)
                Continue For
            End If
            Dim riga As String = ""
            For Each parola In par.Split(" "c)
                Dim w As String = parola
                ' Parola più lunga della riga: la si spezza
                While w.Length > nCarRiga
                    If riga <> "" Then righe.Add(riga) : riga = ""
                    righe.Add(w.Substring(0, nCarRiga))
                    w = w.Substring(nCarRiga)
                End While
                If riga = "" Then
                    riga = w
                ElseIf riga.Length + 1 + w.Length <= nCarRiga Then
                    riga &= " " & w
                Else
                    righe.Add(riga)
                    riga = w
                End If
            Next
            righe.Add(riga)
        Next
        Return righe
    End Function

    ''' <summary>
    ''' I 4 vertici del riquadro del testo nel sistema globale, nell'ordine (0,0), (0,H), (W,H), (W,0)
    ''' del piano locale.
    ''' </summary>
    Private Function VerticiRiquadro() As Point3D()
        ' Stesse misure di DisegnaTesto: em del carattere nel mondo, righe distanziate dell'interlinea
        ' della famiglia (per Interlinea se > 0), larghezza del percorso delle righe
        Dim famiglia As FontFamily = If(Carattere Is Nothing, New FontFamily("Arial"), Carattere.FontFamily)
        Dim stile As FontStyle = If(Carattere Is Nothing, FontStyle.Regular, Carattere.Style)
        Dim punti As Single = If(Carattere Is Nothing, 10.0F, Carattere.SizeInPoints)
        If Not famiglia.IsStyleAvailable(stile) Then stile = FontStyle.Regular
        Dim rigaEm As Double = famiglia.GetLineSpacing(stile) / CDbl(famiglia.GetEmHeight(stile))
        If Interlinea > 0 Then rigaEm *= Interlinea
        Dim k As Double = punti * K_WORLD_PER_POINT / 100    ' mondo per unità del percorso (em = 100)
        Dim righe As List(Of String) = RigheTesto()

        Dim W As Single = 0
        Using gp As New Drawing2D.GraphicsPath()
            Using sf As StringFormat = CType(StringFormat.GenericTypographic.Clone(), StringFormat)
                For i As Integer = 0 To righe.Count - 1
                    If righe(i) <> "" Then gp.AddString(righe(i), famiglia, CInt(stile), 100, New PointF(0, CSng(i * rigaEm * 100)), sf)
                Next
            End Using
            If gp.PointCount > 0 Then W = CSng(Math.Max(0, gp.GetBounds().Right) * k)
        End Using
        Dim H As Single = CSng(righe.Count * rigaEm * 100 * k)

        Dim p() As Point3D = {
            New Point3D(0, 0, 0),
            New Point3D(0, H, 0),
            New Point3D(W, H, 0),
            New Point3D(W, 0, 0)
        }
        Dim q(3) As Point3D
        For i As Integer = 0 To 3
            Dim t As Point3D = Ruota3Dlocale(p(i), Alfa, Beta, Gamma)
            q(i) = New Point3D(Posizione.X + t.X, Posizione.Y + t.Y, Posizione.Z + t.Z)
        Next
        Return q
    End Function

    Public Function GetBox3D() As Box3D Implements IOggettoDraw.GetBox3D
        Return CalcolaBoxDaVertici(VerticiRiquadro().ToList())
    End Function

    ''' <summary>
    ''' Una faccia: il riquadro del testo. Lo sfondo (ColoreSfondo se SfondoOpaco, altrimenti
    ''' trasparente) è il riempimento, il colore del testo è il bordo.
    ''' </summary>
    Public Function GeneraFacce(Optional np As Integer = -1) As List(Of Faccia3D) Implements IOggettoDraw.GeneraFacce
        Dim fac As New Faccia3D(VerticiRiquadro()) With {
            .Colore = If(SfondoOpaco, ColoreSfondo, Color.Transparent),
            .Campitura = If(SfondoOpaco, "Opaco", "Trasparente"),
            .ColBordo = Me.Colore,
            .TipoTratteggio = "Continua",
            .mostraNascoste = True,
            .ZOrder = Me.ZOrder,
            .OggettoOrigine = Me,
            .IdOggetto = Me.ID
        }
        Return New List(Of Faccia3D) From {fac}
    End Function

    Public Sub Trasla(dx As Single, dy As Single, dz As Single) Implements IOggettoDraw.Trasla
        Posizione.X += dx : Posizione.Y += dy : Posizione.Z += dz
    End Sub

    Public Function CopiaTraslata(dx As Single, dy As Single, dz As Single, ouNames As HashSet(Of String), ocNames As HashSet(Of String)) As IOggettoDraw Implements IOggettoDraw.CopiaTraslata
        ' Nuovo Point3D per la posizione. ID, IdOggettoPadre e Hide restano ai valori predefiniti.
        Return New Testo With {
            .Posizione = New Point3D(Posizione.X + dx, Posizione.Y + dy, Posizione.Z + dz),
            .Alfa = Alfa,
            .Beta = Beta,
            .Gamma = Gamma,
            .nCarRiga = nCarRiga,
            .Interlinea = Interlinea,
            .Carattere = Carattere,
            .Contenuto = Contenuto,
            .Colore = Colore,
            .SfondoOpaco = SfondoOpaco,
            .ColoreSfondo = ColoreSfondo,
            .ZOrder = ZOrder
        }
    End Function
End Class

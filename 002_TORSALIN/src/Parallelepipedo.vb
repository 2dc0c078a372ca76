''' <summary>
''' Parallelepipedo rettangolo in 3D con orientamento e posizionamento arbitrari.
''' 
''' Come il <see cref="Cubo"/>, ma con tre misure: Lunghezza lungo X, Larghezza lungo Y e Altezza
''' lungo Z del sistema locale, con Posizione nel vertice (Xmin,Ymin,Zmin) e rotazioni Euleriane
''' Alfa, Beta, Gamma attorno a Posizione.
''' </summary>
Public Class Parallelepipedo
    Implements IOggettoDraw

    Public Property ID As Integer Implements IOggettoDraw.ID
    Public Property IdOggettoPadre As Integer = -1 Implements IOggettoDraw.IdOggettoPadre
    Public Property ZOrder As Integer = 0 Implements IOggettoDraw.ZOrder

    ' Proprietà base espresse in unità metriche del modello
    Public Property Posizione As Point3D = New Point3D(0, 0, 0)
    Public Property Alfa As Single = 0
    Public Property Beta As Single = 0
    Public Property Gamma As Single = 0
    Public Property Lunghezza As Single = 0
    Public Property Larghezza As Single = 0
    Public Property Altezza As Single = 0

    ' Per coerenza col progetto: i colori finiscono nella Faccia3D
    Public Property ColoreBaseInferiore As Drawing.Color = DCglobale.ColoreFacceInferiori
    Public Property ColoreBaseSuperiore As Drawing.Color = DCglobale.ColoreFacceSuperiori
    Private _ColoreLati As Drawing.Color = DCglobale.ColoreFacceLaterali
    ''' <summary>
    ''' Colore delle quattro facce laterali (colonna ColoreLati del DB).
    ''' </summary>
    Public Property ColoreRifObj As Drawing.Color Implements IOggettoDraw.ColoreRifObj
        Get
            Return _ColoreLati
        End Get
        Set(value As Drawing.Color)
            _ColoreLati = value
        End Set
    End Property
    ''' <summary>Colore delle facce laterali: è lo stesso valore di ColoreRifObj.</summary>
    Public Property ColoreLati As Drawing.Color
        Get
            Return _ColoreLati
        End Get
        Set(value As Drawing.Color)
            _ColoreLati = value
        End Set
    End Property
    Public Property Campitura As String = DCglobale.CampituraOggetti
    Public Property Immagine As String = DCglobale.ImmagineOggetti
    Public Property MostraFacceNascoste As Boolean = DCglobale.FacceNonVisibili
    Public Property Hide As Boolean = False Implements IOggettoDraw.Hide

    ''' <summary>
    ''' Axis-aligned bounding box dei vertici trasformati.
    ''' </summary>
    Public Function GetBox3D() As Box3D Implements IOggettoDraw.GetBox3D
        Return CalcolaBoxDaVertici(Vertici.ToList())
    End Function

    ''' <summary>
    ''' Restituisce le 6 facce (inferiore, superiore e 4 laterali) già nel sistema globale, con
    ''' campitura, immagine e colori copiati in ogni Faccia3D.
    ''' </summary>
    Public Function GeneraFacce(Optional ByVal np As Integer = -1) As List(Of Faccia3D) Implements IOggettoDraw.GeneraFacce
        Dim v() As Point3D = Vertici()

        ' Stessi indici del Cubo: anello inferiore 0..3, anello superiore 4..7
        Dim indiciFacce()() As Integer = {
            New Integer() {0, 1, 2, 3}, ' faccia inferiore
            New Integer() {7, 6, 5, 4}, ' faccia superiore
            New Integer() {0, 4, 5, 1}, ' laterale 1
            New Integer() {1, 5, 6, 2}, ' laterale 2
            New Integer() {2, 6, 7, 3}, ' laterale 3
            New Integer() {3, 7, 4, 0}  ' laterale 4
        }

        Dim facce As New List(Of Faccia3D)
        Dim coloreFaccia As Drawing.Color
        ' Oggetti opachi/immagine -> non rivelare le facce nascoste
        Dim mostraNascoste_facciaIN As Boolean = (Me.Campitura <> "Opaco") And (Me.Campitura <> "Immagine") AndAlso Me.MostraFacceNascoste

        For i As Integer = 0 To indiciFacce.Length - 1
            Dim idx() As Integer = indiciFacce(i)
            Dim pts_ABCD() As Point3D = {v(idx(0)), v(idx(1)), v(idx(2)), v(idx(3))}
            Select Case i
                Case 0
                    coloreFaccia = ColoreBaseInferiore
                Case 1
                    coloreFaccia = ColoreBaseSuperiore
                Case Else
                    coloreFaccia = ColoreRifObj
            End Select

            facce.Add(New Faccia3D(pts_ABCD) With {
                .Colore = coloreFaccia,
                .Campitura = Campitura,
                .mostraNascoste = mostraNascoste_facciaIN,
                .fileImmagine = Me.Immagine,
                .ColBordo = coloreFaccia,
                .TipoTratteggio = "Continua",
                .OggettoOrigine = Me,
                .IdOggetto = Me.ID
            })
        Next

        Return facce
    End Function

    ''' <summary>
    ''' Gli 8 vertici nel sistema globale: 0..3 anello a quota Posizione.Z, 4..7 lo stesso anello
    ''' ad Altezza; ruotati di Alfa, Beta, Gamma attorno a Posizione.
    ''' </summary>
    Public Function Vertici() As Point3D()
        Dim L As Single = Me.Lunghezza
        Dim W As Single = Me.Larghezza
        Dim H As Single = Me.Altezza

        ' Vertici nel sistema locale (origine in Posizione)
        Dim loc() As Point3D = {
            New Point3D(0, 0, 0),
            New Point3D(L, 0, 0),
            New Point3D(L, W, 0),
            New Point3D(0, W, 0),
            New Point3D(0, 0, H),
            New Point3D(L, 0, H),
            New Point3D(L, W, H),
            New Point3D(0, W, H)
        }

        Dim Pts(7) As Point3D
        For i As Integer = 0 To 7
            Dim Pt_ruotato As Point3D = Ruota3Dlocale(loc(i), Me.Alfa, Me.Beta, Me.Gamma)
            Pts(i) = New Point3D(Pt_ruotato.X + Me.Posizione.X,
                                 Pt_ruotato.Y + Me.Posizione.Y,
                                 Pt_ruotato.Z + Me.Posizione.Z)
        Next i

        Return Pts
    End Function

    ''' <summary>
    ''' Trasla il parallelepipedo di (dx, dy, dz) lungo gli assi globali: si sposta solo Posizione.
    ''' </summary>
    Public Sub Trasla(dx As Single, dy As Single, dz As Single) Implements IOggettoDraw.Trasla
        Me.Posizione.X += dx
        Me.Posizione.Y += dy
        Me.Posizione.Z += dz
    End Sub

    ''' <summary>
    ''' Copia di questo parallelepipedo traslata di (dx, dy, dz). ID, IdOggettoPadre e Hide restano
    ''' ai valori predefiniti.
    ''' </summary>
    Public Function CopiaTraslata(dx As Single, dy As Single, dz As Single, ouNames As HashSet(Of String), ocNames As HashSet(Of String)) As IOggettoDraw Implements IOggettoDraw.CopiaTraslata
        Dim copia As New Parallelepipedo() With {
            .Posizione = New Point3D(Me.Posizione.X + dx,
                                     Me.Posizione.Y + dy,
                                     Me.Posizione.Z + dz),
            .Lunghezza = Me.Lunghezza,
            .Larghezza = Me.Larghezza,
            .Altezza = Me.Altezza,
            .Alfa = Me.Alfa,
            .Beta = Me.Beta,
            .Gamma = Me.Gamma,
            .ColoreBaseInferiore = Me.ColoreBaseInferiore,
            .ColoreBaseSuperiore = Me.ColoreBaseSuperiore,
            .ColoreRifObj = Me.ColoreRifObj,
            .Campitura = Me.Campitura,
            .Immagine = Me.Immagine,
            .MostraFacceNascoste = Me.MostraFacceNascoste,
            .ZOrder = Me.ZOrder
        }
        Return copia
    End Function

End Class

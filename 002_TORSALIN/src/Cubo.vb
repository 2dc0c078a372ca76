''' <summary>
''' Rappresenta un cubo in 3D con orientamento e posizionamento arbitrari.
''' 
''' Il cubo implementa l'interfaccia <see cref="IOggettoDraw"/>, quindi:
'''  - dichiara la propria posizione tramite <see cref="GetBox3D"/>,
'''  - fornisce le proprie facce tramite <see cref="GeneraFacce"/>,
'''  - può essere renderizzato dal motore senza conoscerne il tipo concreto.
''' 
''' Le trasformazioni geometriche interne (calcolo dei vertici) sono incapsulate
''' nella classe: l’utente non deve mai gestire direttamente matrici o vertici grezzi
''' ma soltanto proprietà fisiche semanticamente chiare (lato, posizione, rotazioni Euleriane, colori).
''' </summary>
Public Class Cubo
    Implements IOggettoDraw

    Private _ID As Integer
    Public Property ID As Integer Implements IOggettoDraw.ID
        Get
            Return _ID
        End Get
        Set(value As Integer)
            _ID = value
        End Set
    End Property
    Public Property IdOggettoPadre As Integer = -1 Implements IOggettoDraw.IdOggettoPadre
    Public Property ZOrder As Integer = 0 Implements IOggettoDraw.ZOrder

    ' Proprietà base espresse in unità metriche del modello
    Public Property Posizione As Point3D = New Point3D(0, 0, 0)
    Public Property Alfa As Single = 0
    Public Property Beta As Single = 0
    Public Property Gamma As Single = 0
    Public Property Lato As Single = 0

    ' Per coerenza col progetto: i colori finiscono nella Faccia3D
    Public Property ColoreBaseInferiore As Drawing.Color = DCglobale.ColoreFacceInferiori
    Public Property ColoreBaseSuperiore As Drawing.Color = DCglobale.ColoreFacceSuperiori
    Private _ColoreLati As Drawing.Color = DCglobale.ColoreFacceLaterali
    ''' <summary>
    ''' Side faces take this colour, so it sets both the interface colour and the fill of the
    ''' four lateral faces.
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
    ''' Restituisce l’axis-aligned bounding box del cubo a partire dai suoi vertici trasformati.
    ''' </summary>
    Public Function GetBox3D() As Box3D Implements IOggettoDraw.GetBox3D
        ' Vertices are rebuilt on every call, so the box follows the current Posizione, Lato
        ' and angles and encloses the rotated cube.
        Return CalcolaBoxDaVertici(Vertici.ToList())
    End Function

    ''' <summary>
    ''' Restituisce le 6 facce del cubo (sei quadrati 3D) già trasformati nel sistema globale.
    ''' Le facce sono organizzate in modo che i colori base siano associabili a inferiore, superiore e laterali.
    ''' Per compatibilità con il resto della pipeline, i dati fisici (campitura, immagine, colori)
    ''' vengono copiati all’interno di ogni Faccia3D.
    ''' </summary>
    Public Function GeneraFacce(
        Optional ByVal np As Integer = -1
    ) As List(Of Faccia3D) Implements IOggettoDraw.GeneraFacce

        ' All six faces are always returned. The top ring is listed 7,6,5,4, the reverse of
        ' the bottom 0,1,2,3, so the two caps run in opposite order seen from one side. Each
        ' side joins a bottom edge to the top edge above it, e.g. 0,4,5,1 joins 0–1 to 4–5.
        Dim v() As Point3D = Vertici()

        ' Definizione "a indici" delle 6 facce del cubo. Ogni sottovettore individua i 4 vertici (in ordine orario o antiorario in modo consistente)
        Dim indiciFacce()() As Integer = {
            New Integer() {0, 1, 2, 3}, ' faccia inferiore
            New Integer() {7, 6, 5, 4}, ' faccia superiore
            New Integer() {0, 4, 5, 1}, ' laterale 1
            New Integer() {1, 5, 6, 2}, ' laterale 2
            New Integer() {2, 6, 7, 3}, ' laterale 3
            New Integer() {3, 7, 4, 0}  ' laterale 4
        }

        Dim facce As New List(Of Faccia3D)
        ' The flag below is True only when MostraFacceNascoste is set and Campitura is neither
        ' "Opaco" nor "Immagine". And and AndAlso share precedence, so it reads left to right.
        Dim coloreFaccia As Drawing.Color
        ' Oggetti opachi/immagine -> non rivelare le facce nascoste indipendentemente dalla proprietà dell’oggetto
        Dim mostraNascoste_facciaIN As Boolean = (Me.Campitura <> "Opaco") And (Me.Campitura <> "Immagine") AndAlso Me.MostraFacceNascoste

        For i As Integer = 0 To indiciFacce.Length - 1
            Dim idx() As Integer = indiciFacce(i)

            ' Costruisco i 4 vertici della faccia corrente:
            Dim pts_ABCD() As Point3D = {v(idx(0)), v(idx(1)), v(idx(2)), v(idx(3))}
            ' Scelta del colore base in funzione dell'indice:
            ' faccia inferiore (i=0), superiore (i=1), laterali (i=2..5)
            Select Case i
                ' Colours follow the position in indiciFacce: i=0 is the bottom and i=1 the
                ' top. Reordering that array moves the colours with it.
                Case 0
                    coloreFaccia = ColoreBaseInferiore
                Case 1
                    coloreFaccia = ColoreBaseSuperiore
                Case Else
                    coloreFaccia = ColoreRifObj
            End Select
            ' Se l’oggetto è “opaco”, si suppone che le facce nascoste non siano mai mostrate.
            ' La logica di disegno può gestire ulteriormente il "mostraNascoste":
            ' qui lo lasciamo come dato informativo per la faccia.

            facce.Add(New Faccia3D(pts_ABCD) With {
                .Colore = coloreFaccia,
                .Campitura = Campitura,
                .mostraNascoste = mostraNascoste_facciaIN,
                .fileImmagine = Me.Immagine,
                .ColBordo = coloreFaccia,
                .TipoTratteggio = "Continua", ' la stessa logica presente altrove nel progetto
                .OggettoOrigine = Me,
                .IdOggetto = Me.ID
            })
        Next

        Return facce
    End Function

    ''' <summary>
    ''' Calcola i vertici nel sistema globale di riferimento applicando le rotazioni Euleriane Alfa, Beta e Gamma
    ''' attorno a <see cref="Posizione"/>, che resta il primo vertice "base" del cubo.
    ''' </summary>
    Public Function Vertici() As Point3D()

        ' Indices 0–3 form the ring at height Z and 4–7 the same ring at Z+Lato. With
        ' Posizione (1,1,1) and Lato 2, Pts(6) is (3,3,3) before turning. Lato 0 puts all
        ' eight at Posizione.
        Dim Pts(7) As Point3D

        ' Vertici nel sistema locale, assumendo x,y,z crescenti come base:
        ' riferimento Posizione = vertice "inferiore a minori coordinate" (Xmin,Ymin,Zmin)
        Pts(0) = New Point3D(Me.Posizione.X, Me.Posizione.Y, Me.Posizione.Z)
        Pts(1) = New Point3D(Me.Posizione.X + Me.Lato, Me.Posizione.Y, Me.Posizione.Z)
        Pts(2) = New Point3D(Me.Posizione.X + Me.Lato, Me.Posizione.Y + Me.Lato, Me.Posizione.Z)
        Pts(3) = New Point3D(Me.Posizione.X, Me.Posizione.Y + Me.Lato, Me.Posizione.Z)
        Pts(4) = New Point3D(Me.Posizione.X, Me.Posizione.Y, Me.Posizione.Z + Me.Lato)
        Pts(5) = New Point3D(Me.Posizione.X + Me.Lato, Me.Posizione.Y, Me.Posizione.Z + Me.Lato)
        Pts(6) = New Point3D(Me.Posizione.X + Me.Lato, Me.Posizione.Y + Me.Lato, Me.Posizione.Z + Me.Lato)
        Pts(7) = New Point3D(Me.Posizione.X, Me.Posizione.Y + Me.Lato, Me.Posizione.Z + Me.Lato)

        Dim Pt_ruotato As Point3D
        For i As Integer = 0 To Pts.Length - 1
            ' Offsets from Posizione are turned and then added back, so the rotation pivots on
            ' Posizione, not on the world origin.
            Pt_ruotato = Ruota3Dlocale(New Point3D(Pts(i).X - Me.Posizione.X,
                                        Pts(i).Y - Me.Posizione.Y,
                                        Pts(i).Z - Me.Posizione.Z),
                                 Me.Alfa, Me.Beta, Me.Gamma)
            Pts(i) = New Point3D(Pt_ruotato.X + Me.Posizione.X,
                                 Pt_ruotato.Y + Me.Posizione.Y,
                                 Pt_ruotato.Z + Me.Posizione.Z)
        Next i

        Return Pts

    End Function

    ''' <summary>
    ''' Trasla il cubo in modo "diretto" (senza ruotarlo) di (dx, dy, dz) lungo gli assi del 
    ''' sistema globale.
    ''' </summary>
    Public Sub Trasla(dx As Single, dy As Single, dz As Single) Implements IOggettoDraw.Trasla
        ' Only Posizione moves. Vertices are derived from it on demand, so size and angles are
        ' kept.
        Me.Posizione.X += dx
        Me.Posizione.Y += dy
        Me.Posizione.Z += dz
    End Sub

    ''' <summary>
    ''' Crea una copia "superficiale" di questo cubo, traslata di (dx, dy, dz).
    ''' </summary>
    Public Function CopiaTraslata(dx As Single, dy As Single, dz As Single, ouNames As HashSet(Of String), ocNames As HashSet(Of String)) As IOggettoDraw Implements IOggettoDraw.CopiaTraslata
        ' Posizionamento
        Dim copia As New Cubo() With {
            .Posizione = New Point3D(Me.Posizione.X + dx,
                                    Me.Posizione.Y + dy,
                                    Me.Posizione.Z + dz),
             .Lato = Me.Lato,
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
        ' The copy gets fresh default ID, IdOggettoPadre and Hide rather than this cube's
        ' values.
        Return copia
    End Function

End Class

''' <summary>
''' Polilinea 3D aperta per punti. Il Raccordo decide come si passa da un punto al successivo:
''' "Lineare" (segmenti retti), "Bezier", "Catmull" o "Spline" (curva ricampionata passo DSsample).
''' </summary>
Public Class Polilinea
    Implements IOggettoDraw

    Public Property ID As Integer Implements IOggettoDraw.ID
    Public Property IdOggettoPadre As Integer = -1 Implements IOggettoDraw.IdOggettoPadre
    Public Property ZOrder As Integer = 0 Implements IOggettoDraw.ZOrder

    ''' <summary>
    ''' Vertici della polilinea, nell'ordine in cui vengono percorsi.
    ''' </summary>
    Public Property Punti As New List(Of Point3D)
    ''' <summary>
    ''' Proprietà di visualizzazione (colonna Colore del DB)
    ''' </summary>
    Public Property ColoreRifObj As Color = ModD3d25.DCglobale.ColorePolilinee Implements IOggettoDraw.ColoreRifObj
    Public Property Spessore As Single = ModD3d25.DCglobale.SpessorePolilinee
    ''' <summary>
    ''' Tipo di linea tratteggiata
    ''' </summary>
    Public Property TipoTratteggio As String = ModD3d25.DCglobale.TipoPolilinee
    ''' <summary>
    ''' "Lineare" | "Bezier" | "Catmull" | "Spline"
    ''' </summary>
    Public Property Raccordo As String = "Lineare"
    ''' <summary>
    ''' Passo di campionamento delle polilinee raccordate (0 = passo predefinito 0.1).
    ''' </summary>
    Public Property DSsample As Single = 0.1F
    ''' <summary>
    ''' Colore di evidenziazione delle polilinee usate solo in anteprima.
    ''' </summary>
    Public Property ClasseHighLight As Color = Color.Empty
    Public Property Hide As Boolean = False Implements IOggettoDraw.Hide

    ''' <summary>Colore della linea: è lo stesso valore di ColoreRifObj.</summary>
    Public Property Colore As Color
        Get
            Return ColoreRifObj
        End Get
        Set(value As Color)
            ColoreRifObj = value
        End Set
    End Property

    Public Sub AggiungiPunto(x As Double, y As Double, z As Double)
        Punti.Add(New Point3D(x, y, z))
    End Sub

    Public Sub ModificaPunto(i As Integer, x As Double, y As Double, z As Double)
        If i < 0 OrElse i >= Punti.Count Then Return
        Punti(i) = New Point3D(x, y, z)
    End Sub

    Public Sub RimuoviPunto(i As Integer)
        If i < 0 OrElse i >= Punti.Count Then Return
        Punti.RemoveAt(i)
    End Sub

    ''' <summary>
    ''' Punti da disegnare: i vertici stessi per il raccordo "Lineare", altrimenti la curva che passa
    ''' per i vertici ricampionata col passo DSsample.
    ''' </summary>
    Public Function CampionaPerDisegno() As List(Of Point3D)
        If Punti Is Nothing Then Return New List(Of Point3D)
        ' Con meno di 3 punti non c'è nulla da raccordare
        If Punti.Count <= 2 Then Return New List(Of Point3D)(Punti)

        Dim passo As Single = If(DSsample > 0, DSsample, 0.1F)
        Select Case If(Raccordo, "Lineare").Trim().ToLowerInvariant()
            Case "bezier"
                Return SampleBezierPassante(Punti, passo)
            Case "catmull"
                Return SampleCatmullPassante(Punti, passo)
            Case "spline"
                Return SampleBSplineClamped(Punti, passo)
            Case Else
                ' "Lineare" e nomi sconosciuti: segmenti retti
                Return New List(Of Point3D)(Punti)
        End Select
    End Function

    ' --- BBox 3D dei punti disegnati (la curva raccordata può uscire dai vertici) ---
    Public Function GetBox3D() As Box3D Implements IOggettoDraw.GetBox3D
        Return CalcolaBoxDaVertici(CampionaPerDisegno())
    End Function

    ''' <summary>
    ''' Una faccia di 2 punti (un segmento) per ogni tratto dei punti campionati, con colore,
    ''' spessore e tipo di tratteggio della polilinea.
    ''' </summary>
    Public Function GeneraFacce(Optional np As Integer = -1) As List(Of Faccia3D) Implements IOggettoDraw.GeneraFacce
        Dim facce As New List(Of Faccia3D)
        Dim pts As List(Of Point3D) = CampionaPerDisegno()
        If pts Is Nothing OrElse pts.Count < 2 Then Return facce

        For i As Integer = 0 To pts.Count - 2
            facce.Add(New Faccia3D With {
                .Punti3D = New Point3D() {pts(i), pts(i + 1)},
                .Colore = Me.ColoreRifObj,
                .ColBordo = Me.ColoreRifObj,
                .Spessore = Me.Spessore,
                .TipoTratteggio = Me.TipoTratteggio,
                .ZOrder = Me.ZOrder,
                .mostraNascoste = True,
                .OggettoOrigine = Me,
                .IdOggetto = Me.ID
            })
        Next
        Return facce
    End Function

    Public Sub Trasla(dx As Single, dy As Single, dz As Single) Implements IOggettoDraw.Trasla
        If Punti Is Nothing Then Return
        For Each p In Punti
            p.X += dx : p.Y += dy : p.Z += dz
        Next
    End Sub

    Public Function CopiaTraslata(dx As Single, dy As Single, dz As Single, ouNames As HashSet(Of String), ocNames As HashSet(Of String)) As IOggettoDraw Implements IOggettoDraw.CopiaTraslata
        ' Punti nuovi, così la copia non condivide vertici con l'originale. ID, IdOggettoPadre e
        ' Hide restano ai valori predefiniti.
        Dim copia As New Polilinea With {
            .Punti = New List(Of Point3D),
            .ColoreRifObj = Me.ColoreRifObj,
            .Spessore = Me.Spessore,
            .TipoTratteggio = Me.TipoTratteggio,
            .Raccordo = Me.Raccordo,
            .DSsample = Me.DSsample,
            .ZOrder = Me.ZOrder
        }
        If Punti IsNot Nothing Then
            For Each p In Punti
                copia.Punti.Add(New Point3D(p.X + dx, p.Y + dy, p.Z + dz))
            Next
        End If
        Return copia
    End Function
End Class

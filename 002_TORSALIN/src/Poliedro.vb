''' <summary>
''' Poliedro generico: un elenco di vertici e le facce date come elenchi di numeri di vertice
''' (a partire da 1, come nella scheda del poliedro: "1,2,3,4" usa Vertici(0)..Vertici(3)).
''' Alfa, Beta e Gamma ruotano il poliedro attorno al baricentro dei vertici.
''' </summary>
Public Class Poliedro
    Implements IOggettoDraw

    Public Property ID As Integer Implements IOggettoDraw.ID
    Public Property IdOggettoPadre As Integer = -1 Implements IOggettoDraw.IdOggettoPadre
    Public Property ZOrder As Integer = 0 Implements IOggettoDraw.ZOrder

    ''' <summary>
    ''' Nome del poliedro (unico fra i poliedri)
    ''' </summary>
    Public Property Descrizione As String = ""
    Public Property Vertici As New List(Of Point3D)
    ''' <summary>
    ''' Ogni faccia è l'elenco dei numeri (da 1) dei suoi vertici
    ''' </summary>
    Public Property Facce As New List(Of Integer())
    Public Property Alfa As Single = 0
    Public Property Beta As Single = 0
    Public Property Gamma As Single = 0

    ''' <summary>
    ''' Colore delle facce (colonna Colore del DB)
    ''' </summary>
    Public Property ColoreRifObj As Color = DCglobale.ColoreFacceLaterali Implements IOggettoDraw.ColoreRifObj
    Public Property TipoLinea As String = DCglobale.TipoLinee
    Public Property ColoreLinea As Color = DCglobale.ColoreLinee
    Public Property SpessoreLinea As Single = DCglobale.SpessoreLinee
    Public Property Campitura As String = DCglobale.CampituraOggetti
    Public Property Immagine As String = DCglobale.ImmagineOggetti
    Public Property MostraFacceNascoste As Boolean = DCglobale.FacceNonVisibili
    Public Property Hide As Boolean = False Implements IOggettoDraw.Hide

    ''' <summary>Colore delle facce: è lo stesso valore di ColoreRifObj.</summary>
    Public Property Colore As Color
        Get
            Return ColoreRifObj
        End Get
        Set(value As Color)
            ColoreRifObj = value
        End Set
    End Property

    Public Sub AggiungiVertice(x As Double, y As Double, z As Double)
        Vertici.Add(New Point3D(x, y, z))
    End Sub

    Public Sub ModificaVertice(i As Integer, x As Double, y As Double, z As Double)
        If i < 0 OrElse i >= Vertici.Count Then Return
        Vertici(i) = New Point3D(x, y, z)
    End Sub

    Public Sub RimuoviVertice(i As Integer)
        If i < 0 OrElse i >= Vertici.Count Then Return
        Vertici.RemoveAt(i)
    End Sub

    Public Sub AggiungiFaccia(indici As Integer())
        Facce.Add(indici)
    End Sub

    Public Sub ModificaFaccia(i As Integer, indici As Integer())
        If i < 0 OrElse i >= Facce.Count Then Return
        Facce(i) = indici
    End Sub

    Public Sub RimuoviFaccia(i As Integer)
        If i < 0 OrElse i >= Facce.Count Then Return
        Facce.RemoveAt(i)
    End Sub

    ''' <summary>
    ''' Vertici nel sistema globale: ruotati di Alfa, Beta, Gamma attorno al baricentro (con angoli
    ''' nulli sono i Vertici stessi).
    ''' </summary>
    Private Function VerticiRuotati() As List(Of Point3D)
        If Vertici Is Nothing OrElse Vertici.Count = 0 Then Return New List(Of Point3D)
        If Alfa = 0 AndAlso Beta = 0 AndAlso Gamma = 0 Then Return Vertici

        Dim cx As Double = 0, cy As Double = 0, cz As Double = 0
        For Each v In Vertici
            cx += v.X : cy += v.Y : cz += v.Z
        Next
        cx /= Vertici.Count : cy /= Vertici.Count : cz /= Vertici.Count

        Dim out As New List(Of Point3D)(Vertici.Count)
        For Each v In Vertici
            Dim r As Point3D = Ruota3Dlocale(New Point3D(v.X - cx, v.Y - cy, v.Z - cz), Alfa, Beta, Gamma)
            out.Add(New Point3D(r.X + cx, r.Y + cy, r.Z + cz))
        Next
        Return out
    End Function

    Public Function GetBox3D() As Box3D Implements IOggettoDraw.GetBox3D
        Return CalcolaBoxDaVertici(VerticiRuotati())
    End Function

    ''' <summary>
    ''' Una faccia per ogni elenco di Facce; i numeri di vertice fuori elenco vengono saltati e una
    ''' faccia con meno di 3 vertici validi non viene generata. Colori, linea, campitura e immagine
    ''' del poliedro sono copiati in ogni faccia.
    ''' </summary>
    Public Function GeneraFacce(Optional np As Integer = -1) As List(Of Faccia3D) Implements IOggettoDraw.GeneraFacce
        Dim facceOut As New List(Of Faccia3D)
        If Facce Is Nothing OrElse Vertici Is Nothing OrElse Vertici.Count = 0 Then Return facceOut

        Dim v As List(Of Point3D) = VerticiRuotati()
        ' Oggetti opachi/immagine -> non rivelare le facce nascoste (stessa regola del Cubo)
        Dim mostraNascoste_facciaIN As Boolean = (Me.Campitura <> "Opaco") And (Me.Campitura <> "Immagine") AndAlso Me.MostraFacceNascoste

        For Each indici In Facce
            If indici Is Nothing Then Continue For
            Dim pts As New List(Of Point3D)
            For Each n In indici
                Dim k As Integer = n - 1
                If k >= 0 AndAlso k < v.Count Then pts.Add(v(k))
            Next
            If pts.Count < 3 Then Continue For

            facceOut.Add(New Faccia3D(pts.ToArray()) With {
                .Colore = Me.ColoreRifObj,
                .Campitura = Me.Campitura,
                .fileImmagine = Me.Immagine,
                .mostraNascoste = mostraNascoste_facciaIN,
                .ColBordo = Me.ColoreLinea,
                .Spessore = Me.SpessoreLinea,
                .TipoTratteggio = Me.TipoLinea,
                .ZOrder = Me.ZOrder,
                .OggettoOrigine = Me,
                .IdOggetto = Me.ID
            })
        Next
        Return facceOut
    End Function

    Public Sub Trasla(dx As Single, dy As Single, dz As Single) Implements IOggettoDraw.Trasla
        If Vertici Is Nothing Then Return
        For Each p In Vertici
            p.X += dx : p.Y += dy : p.Z += dz
        Next
    End Sub

    ''' <summary>
    ''' Copia profonda traslata di (dx, dy, dz). Il nome della copia si ricava dal nome base (senza
    ''' " - Copia ...") reso unico fra i nomi dei poliedri ouNames.
    ''' </summary>
    Public Function CopiaTraslata(dx As Single, dy As Single, dz As Single, ouNames As HashSet(Of String), ocNames As HashSet(Of String)) As IOggettoDraw Implements IOggettoDraw.CopiaTraslata
        Dim desc As String = If(Me.Descrizione, "")
        Dim dashIndex As Integer = desc.IndexOf(" - Copia", System.StringComparison.OrdinalIgnoreCase)
        Dim baseName As String = If(dashIndex >= 0, desc.Substring(0, dashIndex).Trim(), desc.Trim())

        Dim copia As New Poliedro With {
            .Descrizione = If(ouNames Is Nothing, desc, ModD3d25.UniqueCopyName(baseName, ouNames)),
            .Vertici = New List(Of Point3D),
            .Facce = New List(Of Integer()),
            .Alfa = Me.Alfa,
            .Beta = Me.Beta,
            .Gamma = Me.Gamma,
            .ColoreRifObj = Me.ColoreRifObj,
            .TipoLinea = Me.TipoLinea,
            .ColoreLinea = Me.ColoreLinea,
            .SpessoreLinea = Me.SpessoreLinea,
            .Campitura = Me.Campitura,
            .Immagine = Me.Immagine,
            .MostraFacceNascoste = Me.MostraFacceNascoste,
            .ZOrder = Me.ZOrder
        }
        ' ID, IdOggettoPadre e Hide restano ai valori predefiniti.
        If Vertici IsNot Nothing Then
            For Each p In Vertici
                copia.Vertici.Add(New Point3D(p.X + dx, p.Y + dy, p.Z + dz))
            Next
        End If
        If Facce IsNot Nothing Then
            For Each f In Facce
                copia.Facce.Add(If(f Is Nothing, Nothing, CType(f.Clone(), Integer())))
            Next
        End If
        Return copia
    End Function
End Class

''' <summary>
''' Superficie piana delimitata da un contorno esterno (Vertici) con un eventuale foro (VerticiInt).
''' Il bordo si disegna con ColoreRifObj (= ColoreLinea), TipoLinea e SpessoreLinea; l'interno con
''' Campitura, ColoreRiempimento e Immagine.
''' </summary>
Public Class Superficie
    Implements IOggettoDraw

    Public Property ID As Integer Implements IOggettoDraw.ID
    Public Property IdOggettoPadre As Integer = -1 Implements IOggettoDraw.IdOggettoPadre
    Public Property ZOrder As Integer = 0 Implements IOggettoDraw.ZOrder

    ''' <summary>
    ''' Contorno esterno
    ''' </summary>
    Public Property Vertici As New List(Of Point3D)
    ''' <summary>
    ''' Contorno del foro interno (vuoto = nessun foro)
    ''' </summary>
    Public Property VerticiInt As New List(Of Point3D)

    Public Property TipoLinea As String = ModD3d25.DCglobale.TipoLineaSuperfici
    Public Property SpessoreLinea As Single = ModD3d25.DCglobale.SpessoreLineaSuperfici
    ''' <summary>
    ''' Colore del bordo (colonna ColoreLinea del DB)
    ''' </summary>
    Public Property ColoreRifObj As Color = ModD3d25.DCglobale.ColoreLineaSuperfici Implements IOggettoDraw.ColoreRifObj
    Public Property Campitura As String = ModD3d25.DCglobale.CampituraOggetti
    Public Property ColoreRiempimento As Color = ModD3d25.DCglobale.ColoreFacceSuperiori
    Public Property Immagine As String = ModD3d25.DCglobale.ImmagineOggetti
    Public Property Hide As Boolean = False Implements IOggettoDraw.Hide

    ''' <summary>Colore del bordo: è lo stesso valore di ColoreRifObj.</summary>
    Public Property ColoreLinea As Color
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

    Public Sub AggiungiVerticeInt(x As Double, y As Double, z As Double)
        If VerticiInt Is Nothing Then VerticiInt = New List(Of Point3D)
        VerticiInt.Add(New Point3D(x, y, z))
    End Sub

    Public Sub ModificaVerticeInt(i As Integer, x As Double, y As Double, z As Double)
        If VerticiInt Is Nothing OrElse i < 0 OrElse i >= VerticiInt.Count Then Return
        VerticiInt(i) = New Point3D(x, y, z)
    End Sub

    Public Sub RimuoviVerticeInt(i As Integer)
        If VerticiInt Is Nothing OrElse i < 0 OrElse i >= VerticiInt.Count Then Return
        VerticiInt.RemoveAt(i)
    End Sub

    ' --- BBox 3D: il foro sta dentro il contorno esterno ---
    Public Function GetBox3D() As Box3D Implements IOggettoDraw.GetBox3D
        Return CalcolaBoxDaVertici(Vertici)
    End Function

    ''' <summary>
    ''' Un'unica faccia piana sul contorno esterno; il contorno interno (se ha almeno 3 punti) va
    ''' in Buchi. Riempimento e bordo della superficie sono copiati nella faccia.
    ''' </summary>
    Public Function GeneraFacce(Optional np As Integer = -1) As List(Of Faccia3D) Implements IOggettoDraw.GeneraFacce
        Dim facce As New List(Of Faccia3D)
        If Vertici Is Nothing OrElse Vertici.Count < 2 Then Return facce

        Dim fac As New Faccia3D(Vertici.ToArray()) With {
            .Colore = Me.ColoreRiempimento,
            .Campitura = Me.Campitura,
            .fileImmagine = Me.Immagine,
            .ColBordo = Me.ColoreRifObj,
            .Spessore = Me.SpessoreLinea,
            .TipoTratteggio = Me.TipoLinea,
            .mostraNascoste = True,
            .ZOrder = Me.ZOrder,
            .OggettoOrigine = Me,
            .IdOggetto = Me.ID
        }
        If VerticiInt IsNot Nothing AndAlso VerticiInt.Count >= 3 Then
            fac.Buchi = New List(Of Point3D()) From {VerticiInt.ToArray()}
        End If
        facce.Add(fac)
        Return facce
    End Function

    Public Sub Trasla(dx As Single, dy As Single, dz As Single) Implements IOggettoDraw.Trasla
        If Vertici IsNot Nothing Then
            For Each p In Vertici
                p.X += dx : p.Y += dy : p.Z += dz
            Next
        End If
        If VerticiInt IsNot Nothing Then
            For Each p In VerticiInt
                p.X += dx : p.Y += dy : p.Z += dz
            Next
        End If
    End Sub

    Public Function CopiaTraslata(dx As Single, dy As Single, dz As Single, ouNames As HashSet(Of String), ocNames As HashSet(Of String)) As IOggettoDraw Implements IOggettoDraw.CopiaTraslata
        ' Vertici nuovi per entrambi i contorni. ID, IdOggettoPadre e Hide restano ai valori
        ' predefiniti.
        Dim copia As New Superficie With {
            .Vertici = New List(Of Point3D),
            .VerticiInt = New List(Of Point3D),
            .TipoLinea = Me.TipoLinea,
            .SpessoreLinea = Me.SpessoreLinea,
            .ColoreRifObj = Me.ColoreRifObj,
            .Campitura = Me.Campitura,
            .ColoreRiempimento = Me.ColoreRiempimento,
            .Immagine = Me.Immagine,
            .ZOrder = Me.ZOrder
        }
        If Vertici IsNot Nothing Then
            For Each p In Vertici
                copia.Vertici.Add(New Point3D(p.X + dx, p.Y + dy, p.Z + dz))
            Next
        End If
        If VerticiInt IsNot Nothing Then
            For Each p In VerticiInt
                copia.VerticiInt.Add(New Point3D(p.X + dx, p.Y + dy, p.Z + dz))
            Next
        End If
        Return copia
    End Function
End Class

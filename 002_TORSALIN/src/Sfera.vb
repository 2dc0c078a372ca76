' Models a sphere as a drawable object: it stores a center, a radius and display attributes,
' reports an axis-aligned bounding box, and breaks itself into a latitude-longitude mesh of
' Faccia3D faces on demand. Geometry is not cached, so GetBox3D and GeneraFacce read the current
' Centro and Raggio on each call, and Trasla or property changes take effect at the next call.
' Style defaults are read from DCglobale when an instance is created. Each generated face carries
' the sphere's style and a back reference to the sphere and its ID.
Imports System.Drawing

Public Class Sfera
    Implements IOggettoDraw

    ' ID simile all'handle di AutoCAD
    Private _ID As Integer
    Private _IdOggettoPadre As Integer = -1
    Private _ZOrder As Integer = 0
    Private _Centro As Point3D = New Point3D(0, 0, 0)
    Private _Raggio As Single = 0
    ''' <summary>
    ''' Backs both ColoreRifObj and Colore. This default and the next four are copied from DCglobale
    ''' when the instance is created.
    ''' </summary>
    Private _Colore As Color = DCglobale.ColoreFacceLaterali
    Private _Campitura As String = DCglobale.CampituraOggetti
    Private _Immagine As String = DCglobale.ImmagineOggetti
    Private _MostraFacceNascoste As Boolean = DCglobale.FacceNonVisibili
    Private _DisegnaLineeCostruzione As Boolean = DCglobale.disLineeCostrOggetti
    Private _Hide As Boolean = False

#Region "Proprietà"
    Public Property ID As Integer Implements IOggettoDraw.ID
        Get
            Return _ID
        End Get
        Set(value As Integer)
            _ID = value
        End Set
    End Property

    Public Property IdOggettoPadre As Integer Implements IOggettoDraw.IdOggettoPadre
        Get
            Return _IdOggettoPadre
        End Get
        Set(value As Integer)
            _IdOggettoPadre = value
        End Set
    End Property

    Public Property ZOrder As Integer Implements IOggettoDraw.ZOrder
        Get
            Return _ZOrder
        End Get
        Set(value As Integer)
            _ZOrder = value
        End Set
    End Property

    Public Property Centro As Point3D
        Get
            Return _Centro
        End Get
        Set(value As Point3D)
            _Centro = value
        End Set
    End Property

    Public Property Raggio As Single
        Get
            Return _Raggio
        End Get
        Set(value As Single)
            _Raggio = value
        End Set
    End Property

    Public Property ColoreRifObj As Color Implements IOggettoDraw.ColoreRifObj
        Get
            Return _Colore
        End Get
        Set(value As Color)
            _Colore = value
        End Set
    End Property
    ''' <summary>Colore della sfera: è lo stesso valore di ColoreRifObj.</summary>
    Public Property Colore As Color
        Get
            Return _Colore
        End Get
        Set(value As Color)
            _Colore = value
        End Set
    End Property

    Public Property Campitura As String
        Get
            Return _Campitura
        End Get
        Set(value As String)
            _Campitura = value
        End Set
    End Property

    Public Property Immagine As String
        Get
            Return _Immagine
        End Get
        Set(value As String)
            _Immagine = value
        End Set
    End Property

    Public Property MostraFacceNascoste As Boolean
        Get
            Return _MostraFacceNascoste
        End Get
        Set(value As Boolean)
            _MostraFacceNascoste = value
        End Set
    End Property

    Public Property DisegnaLineeCostruzione As Boolean
        Get
            Return _DisegnaLineeCostruzione
        End Get
        Set(value As Boolean)
            _DisegnaLineeCostruzione = value
        End Set
    End Property

    Public Property Hide As Boolean Implements IOggettoDraw.Hide
        Get
            Return _Hide
        End Get
        Set(value As Boolean)
            _Hide = value
        End Set
    End Property
#End Region

#Region "Funzioni"
    ''' <summary>
    ''' Returns a cube of side 2|R| around the center. Abs keeps the corners ordered when Raggio is
    ''' negative: for example, center (1,2,3) with Raggio -2 gives (-1,0,1) to (3,4,5).
    ''' </summary>
    Public Function GetBox3D() As Box3D Implements IOggettoDraw.GetBox3D
        Dim R As Single = Math.Abs(Raggio)
        Return New Box3D(New Point3D(Centro.X - R, Centro.Y - R, Centro.Z - R), New Point3D(Centro.X + R, Centro.Y + R, Centro.Z + R))
    End Function

    Public Function NPsfera() As Integer
        ' The subdivision count comes from NSuddivisioni, applied to the global settings and the
        ' current radius. GeneraFacce uses it when no positive np is passed.
        Return NSuddivisioni(DCglobale, Raggio)
    End Function

    ''' <summary>
    ''' Builds a sphere with np latitude bands and np longitude steps. It makes np-1 rings of np
    ''' points each, leaving out the poles, then np top triangles, (np-2)*np quads and np bottom
    ''' triangles, for np*np faces in all. An np of zero or less means NPsfera is used.
    ''' </summary>
    Public Function GeneraFacce(Optional np As Integer = -1) As List(Of Faccia3D) Implements IOggettoDraw.GeneraFacce
        Dim listaFacce As New List(Of Faccia3D)
        Dim punti As New List(Of Point3D)

        ' VB gives And and AndAlso equal precedence and evaluates them left to right. Hidden faces
        ' are therefore shown only when Campitura is neither "Opaco" nor "Immagine" and
        ' MostraFacceNascoste is set.
        Dim mostraNascosteLocal As Boolean = Campitura <> "Opaco" And Campitura <> "Immagine" AndAlso MostraFacceNascoste
        If np <= 0 Then
            np = NPsfera()
        End If
        ' During a command whose description starts with "Taglia" or equals "Mostra Intersezioni",
        ' a selected sphere gets at least 30 subdivisions, even when a smaller np was passed
        ' explicitly.
        If (ComandoDisegno.Descr.StartsWith("Taglia") Or ComandoDisegno.Descr = "Mostra Intersezioni") AndAlso np < 30 AndAlso OggettiSelezionati.Contains(Me) Then
            np = 30
        End If
        ' The floor of 6 also applies to explicit values. With np = 6 the rings sit at 30° steps
        ' from 30° to 150°, which gives 5 rings, 30 points and 36 faces.
        If np < 6 Then
            np = 6
        End If
        Dim angV As Double
        Dim angH As Double
        Dim dZ As Double
        Dim raggioSez As Double

        ' Ring i lies at polar angle pi*i/np from the top pole. Points are stored ring by ring, so
        ' point k of ring i is at index (i-1)*np + k.
        For i As Integer = 1 To np - 1
            angV = Math.PI * CDbl(i) / np
            dZ = CDbl(Raggio) * Math.Cos(angV)
            raggioSez = Raggio * Math.Sin(angV)
            For k As Integer = 0 To np - 1
                angH = 2 * Math.PI * CDbl(k) / np
                Dim dx As Double = raggioSez * Math.Cos(angH)
                Dim dy As Double = raggioSez * Math.Sin(angH)
                punti.Add(New Point3D(Centro.X + dx, Centro.Y + dy, Centro.Z + dZ))
            Next
        Next

        Dim pTop As Point3D = New Point3D(Centro.X, Centro.Y, Centro.Z + Raggio)
        Dim pBot As Point3D = New Point3D(Centro.X, Centro.Y, Centro.Z - Raggio)
        Dim pI As Integer
        Dim i1 As Integer
        Dim i2 As Integer
        Dim idx1 As Integer
        Dim idx2 As Integer
        Dim idx3 As Integer
        For j As Integer = 0 To np - 1
            i1 = j
            ' Mod np wraps the last segment back to point 0, which closes the ring. The pTop, i2,
            ' i1 order sets the vertex order of the top cap triangles.
            i2 = (j + 1) Mod np
            listaFacce.Add(New Faccia3D(pTop, punti(i2), punti(i1)) With {.Colore = ColoreRifObj, .Campitura = Campitura, .fileImmagine = Immagine, .mostraNascoste = mostraNascosteLocal, .disBordo = DisegnaLineeCostruzione, .ColBordo = ColoreRifObj, .TipoTratteggio = "Continua", .OggettoOrigine = Me, .IdOggetto = ID})
        Next
        ' facce intermedie
        For i As Integer = 0 To np - 3
            ' Each quad joins 0-based ring i to ring i+1 between longitudes j and j+1. i stops at
            ' np-3 because np-1 rings leave only np-2 bands between them.
            For j As Integer = 0 To np - 1
                i1 = (j + 1) Mod np
                idx1 = i * np + j
                idx2 = i * np + i1
                idx3 = (i + 1) * np + i1
                Dim idx4 As Integer = (i + 1) * np + j
                listaFacce.Add(New Faccia3D(punti(idx1), punti(idx2), punti(idx3), punti(idx4)) With {.Colore = ColoreRifObj, .Campitura = Campitura, .fileImmagine = Immagine, .mostraNascoste = mostraNascosteLocal, .disBordo = DisegnaLineeCostruzione, .ColBordo = ColoreRifObj, .TipoTratteggio = "Continua", .OggettoOrigine = Me, .IdOggetto = ID})
            Next
        Next

        ' This is the start of the last ring, (np-2)*np; with np = 6 it is index 24. Each pair of
        ' neighboring points on that ring forms a triangle with pBot.
        pI = punti.Count - np
        For h As Integer = 0 To np - 1
            idx1 = pI + h
            idx2 = pI + (h + 1) Mod np
            listaFacce.Add(New Faccia3D(punti(idx1), punti(idx2), pBot) With {.Colore = ColoreRifObj, .Campitura = Campitura, .fileImmagine = Immagine, .mostraNascoste = mostraNascosteLocal, .disBordo = DisegnaLineeCostruzione, .ColBordo = ColoreRifObj, .TipoTratteggio = "Continua", .OggettoOrigine = Me, .IdOggetto = ID})
        Next
        Return listaFacce
    End Function

    Public Sub Trasla(dx As Single, dy As Single, dz As Single) Implements IOggettoDraw.Trasla
        ' Moves the center in place. The box and the faces follow on their next computation
        ' because nothing is cached.
        Centro.X += dx
        Centro.Y += dy
        Centro.Z += dz
    End Sub

    Public Function CopiaTraslata(dx As Single, dy As Single, dz As Single, ouNames As HashSet(Of String), ocNames As HashSet(Of String)) As IOggettoDraw Implements IOggettoDraw.CopiaTraslata
        ' Builds a separate sphere with a new center point and the same radius and style. ID,
        ' IdOggettoPadre and Hide are not copied, so the copy starts with 0, -1 and False.
        Return New Sfera With {.Centro = New Point3D(Me.Centro.X + dx, Me.Centro.Y + dy, Me.Centro.Z + dz), .Raggio = Me.Raggio, .ColoreRifObj = Me.ColoreRifObj, .Campitura = Me.Campitura, .Immagine = Immagine, .MostraFacceNascoste = Me.MostraFacceNascoste, .DisegnaLineeCostruzione = Me.DisegnaLineeCostruzione, .ZOrder = Me.ZOrder}
    End Function
#End Region


End Class

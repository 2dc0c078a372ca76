' Models a square-based pyramid from a base centre, an apex, a side length and a rotation angle in
' degrees. CalcolaVertici builds a local frame whose Z axis runs from the base centre to the apex,
' turns the base square about that axis, and returns the four base corners followed by the apex.
' GetBox3D and GeneraFacce both rebuild their output from that list on every call, so they rely on
' its order: indices 0 to 3 for the base ring and index 4 for the apex. Trasla moves the pyramid
' in place, while CopiaTraslata returns a shifted new instance.
Imports System.Drawing

Public Class Piramide
    Implements IOggettoDraw

    Property ID As Integer Implements IOggettoDraw.ID
    Property IdOggettoPadre As Integer = -1 Implements IOggettoDraw.IdOggettoPadre
    Property ZOrder As Integer = 0 Implements IOggettoDraw.ZOrder
    Property CentroBase As Point3D = New Point3D(0, 0, 0)
    Property Vertice As Point3D = New Point3D(0, 0, 0)
    Property BaseLato As Single = 0
    Property Angolo As Single = 0  ' nomalmente quadrato, quindi Angolo = 0
    Property ColoreBase As Color = DCglobale.ColoreFacceInferiori
    ''' <summary>
    ''' Shared backing field, so setting either ColoreRifObj or ColoreLati changes the lateral face
    ''' colour.
    ''' </summary>
    Private _ColoreLati As Color = DCglobale.ColoreFacceLaterali
    Property ColoreRifObj As Color Implements IOggettoDraw.ColoreRifObj
        Get
            Return _ColoreLati
        End Get
        Set(value As Color)
            _ColoreLati = value
        End Set
    End Property
    ''' <summary>Colore delle facce laterali: è lo stesso valore di ColoreRifObj.</summary>
    Property ColoreLati As Color
        Get
            Return _ColoreLati
        End Get
        Set(value As Color)
            _ColoreLati = value
        End Set
    End Property
    Property Campitura As String = DCglobale.CampituraOggetti
    Property Immagine As String = DCglobale.ImmagineOggetti
    Property MostraFacceNascoste As Boolean = DCglobale.FacceNonVisibili
    Property Hide As Boolean = False Implements IOggettoDraw.Hide

    ''' <summary>
    ''' The box is taken from the five computed points, so it follows any change to the angle or
    ''' side length.
    ''' </summary>
    Public Function GetBox3D() As Box3D Implements IOggettoDraw.GetBox3D
        Dim vertici As List(Of Point3D) = CalcolaVertici()
        Return CalcolaBoxDaVertici(vertici.ToList())
    End Function

    Public Function CalcolaVertici() As List(Of Point3D)
        Dim pts As New List(Of Point3D)(5)

        ' Vettore asse Z locale
        Dim dx As Double = Vertice.X - CentroBase.X
        Dim dy As Double = Vertice.Y - CentroBase.Y
        Dim dz As Double = Vertice.Z - CentroBase.Z
        Dim len As Double = Math.Sqrt(dx * dx + dy * dy + dz * dz)
        ' If the base centre and apex coincide, dx and dy are 0, so this fallback gives az = (0,
        ' 0, 1).
        If len <= 0 Then
            ' Se base e vertice coincidono, costruisci almeno direzione dummy
            dz = 0.01
            len = 0.01
        End If
        Dim az As New Vector3D(dx / len, dy / len, dz / len)

        ' Un vettore ax arbitrario ma NON parallelo a az
        Dim arbitrarioX As Vector3D
        ' Crossing the Y axis with an az that is nearly parallel to Y would give a near-zero
        ' vector, so X is used instead. For example, az = (0, 1, 0) would otherwise give (0, 0,
        ' 0).
        If Math.Abs(az.X) < 0.001 AndAlso Math.Abs(az.Z) < 0.001 Then
            arbitrarioX = New Vector3D(1, 0, 0)
        Else
            ' The dot product with az is -az.X*az.Z + az.Z*az.X = 0, so this vector is always
            ' perpendicular to az.
            arbitrarioX = New Vector3D(-az.Z, 0, az.X) ' cross (0,1,0) x az
        End If
        ' Ortonormalizzazione
        Dim ax As Vector3D = arbitrarioX.Normalize()
        ' The cross product of az and ax is perpendicular to both, which completes the base-plane
        ' axes.
        Dim ay As Vector3D = Vector3D.Cross(az, ax).Normalize()

        ' Applica ruotazione attorno asse Z (angolo)
        Dim theta As Double = (Angolo Mod 360) * Math.PI / 180
        Dim cosA As Double = Math.Cos(theta)
        Dim sinA As Double = Math.Sin(theta)
        Dim ax2 As New Vector3D(
            ax.X * cosA + ay.X * sinA,
            ax.Y * cosA + ay.Y * sinA,
            ax.Z * cosA + ay.Z * sinA)
        Dim ay2 As New Vector3D(
            -ax.X * sinA + ay.X * cosA,
            -ax.Y * sinA + ay.Y * cosA,
            -ax.Z * sinA + ay.Z * cosA)

        ' Dimensioni della base
        Dim l2 As Double = BaseLato / 2

        ' Calcola i 4 vertici della base
        Dim baseP1 As New Point3D(CSng(CentroBase.X + ax2.X * l2 + ay2.X * l2),
                  CSng(CentroBase.Y + ax2.Y * l2 + ay2.Y * l2),
                  CSng(CentroBase.Z + ax2.Z * l2 + ay2.Z * l2))

        Dim baseP2 As New Point3D(CSng(CentroBase.X - ax2.X * l2 + ay2.X * l2),
                  CSng(CentroBase.Y - ax2.Y * l2 + ay2.Y * l2),
                  CSng(CentroBase.Z - ax2.Z * l2 + ay2.Z * l2))

        Dim baseP3 As New Point3D(CSng(CentroBase.X - ax2.X * l2 - ay2.X * l2),
                  CSng(CentroBase.Y - ax2.Y * l2 - ay2.Y * l2),
                  CSng(CentroBase.Z - ax2.Z * l2 - ay2.Z * l2))

        Dim baseP4 As New Point3D(CSng(CentroBase.X + ax2.X * l2 - ay2.X * l2),
                  CSng(CentroBase.Y + ax2.Y * l2 - ay2.Y * l2),
                  CSng(CentroBase.Z + ax2.Z * l2 - ay2.Z * l2))

        ' The corners are added in order around the square, so consecutive indices form base
        ' edges.
        pts.Add(baseP1)
        pts.Add(baseP2)
        pts.Add(baseP3)
        pts.Add(baseP4)
        pts.Add(Vertice)

        Return pts
    End Function

    Public Function GeneraFacce(Optional np As Integer = -1) As List(Of Faccia3D) Implements IOggettoDraw.GeneraFacce
        Dim facce As New List(Of Faccia3D)(5)
        Dim px As List(Of Point3D) = CalcolaVertici()
        ' Hidden faces are shown only when the flag is set and the fill is neither "Opaco" nor
        ' "Immagine".
        Dim mostraNascoste As Boolean = Not (Campitura = "Opaco" OrElse Campitura = "Immagine") AndAlso MostraFacceNascoste

        ' 4 facce laterali triangolari
        For i As Integer = 0 To 3
            ' When i is 3 this wraps to 0, which closes the ring with the edge from P4 to P1.
            Dim next_i As Integer = (i + 1) Mod 4
            ' Each triangle joins one base edge to the apex at index 4.
            Dim facciaLaterale = New Faccia3D(px(next_i), px(i), px(4))
            With facciaLaterale
                .Colore = ColoreRifObj
                .Campitura = Campitura
                .fileImmagine = Immagine
                .mostraNascoste = mostraNascoste
                .ColBordo = ColoreRifObj
                .TipoTratteggio = "Continua"
                .OggettoOrigine = Me
                .IdOggetto = ID

            End With
            facce.Add(facciaLaterale)
        Next

        ' Faccia di base
        Dim facciaBase = New Faccia3D(px(0), px(1), px(2), px(3))
        With facciaBase
            .Colore = ColoreBase
            .Campitura = Campitura
            .fileImmagine = Immagine
            .mostraNascoste = mostraNascoste
            ' The base fills with ColoreBase but draws its border in the lateral colour, like the
            ' side faces.
            .ColBordo = ColoreRifObj
            .TipoTratteggio = "Continua"
            .OggettoOrigine = Me
            .IdOggetto = ID
        End With
        facce.Add(facciaBase)

        Return facce
    End Function

    ''' <summary>
    ''' Both defining points shift by the same amount, so the size and orientation stay the same.
    ''' </summary>
    Public Sub Trasla(dx As Single, dy As Single, dz As Single) Implements IOggettoDraw.Trasla
        CentroBase.X += dx
        CentroBase.Y += dy
        CentroBase.Z += dz
        Vertice.X += dx
        Vertice.Y += dy
        Vertice.Z += dz
    End Sub
    ''' <summary>
    ''' New Point3D instances keep the copy independent of this object. ID, IdOggettoPadre and Hide
    ''' are not set, so they keep their defaults.
    ''' </summary>
    Public Function CopiaTraslata(dx As Single, dy As Single, dz As Single, ouNames As HashSet(Of String), ocNames As HashSet(Of String)) As IOggettoDraw Implements IOggettoDraw.CopiaTraslata
        Dim cloned As New Piramide() With {
        .CentroBase = New Point3D(Me.CentroBase.X + dx, Me.CentroBase.Y + dy, Me.CentroBase.Z + dz),
        .Vertice = New Point3D(Me.Vertice.X + dx, Me.Vertice.Y + dy, Me.Vertice.Z + dz),
        .BaseLato = BaseLato,
        .Angolo = Me.Angolo,
        .ColoreBase = Me.ColoreBase,
        .ColoreRifObj = Me.ColoreRifObj,
        .Campitura = Me.Campitura,
        .Immagine = Me.Immagine,
        .MostraFacceNascoste = Me.MostraFacceNascoste,
        .ZOrder = Me.ZOrder
    }
        Return cloned
    End Function

End Class

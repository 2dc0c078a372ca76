' Models a cylinder as two base centres and a radius and exposes it to the drawing code through
' IOggettoDraw. GetBox3D returns an axis-aligned box padded by the radius. GeneraFacce turns the
' surface into np four-sided side faces plus two polygonal caps; np comes from NPcirc unless the
' caller passes a positive count. Colours, fill and flags default to the DCglobale values at
' creation, and every generated face carries them together with a reference to the cylinder and
' its ID. Trasla moves this object in place, while CopiaTraslata returns a shifted new one.
Imports System.Drawing

Public Class Cilindro
    Implements IOggettoDraw

    Public Property ID As Integer Implements IOggettoDraw.ID
    Public Property IdOggettoPadre As Integer = -1 Implements IOggettoDraw.IdOggettoPadre
    Public Property ZOrder As Integer = 0 Implements IOggettoDraw.ZOrder

    ''' <summary>
    ''' Punto1 and Punto2 are the centres of the lower and upper circles; GeneraFacce adds the same
    ''' radial offset to each, so the caps stay parallel.
    ''' </summary>
    Public Property Punto1 As Point3D = New Point3D(0, 0, 0)
    Public Property Punto2 As Point3D = New Point3D(0, 0, 0)
    Public Property Raggio As Double = 0

    Public Property ColoreBaseInferiore As Color = DCglobale.ColoreFacceInferiori
    Public Property ColoreBaseSuperiore As Color = DCglobale.ColoreFacceSuperiori
    ''' <summary>
    ''' Used both as fill and as border colour of the side faces.
    ''' </summary>
    Public Property ColoreRifObj As Color = DCglobale.ColoreFacceLaterali Implements IOggettoDraw.ColoreRifObj
    ''' <summary>Colore delle facce laterali: è lo stesso valore di ColoreRifObj.</summary>
    Public Property ColoreLati As Color
        Get
            Return ColoreRifObj
        End Get
        Set(value As Color)
            ColoreRifObj = value
        End Set
    End Property
    'Aggiunti da oggetti 2D
    Public Property Campitura As String = DCglobale.CampituraOggetti
    Public Property Immagine As String = DCglobale.ImmagineOggetti
    Public Property MostraFacceNascoste As Boolean = DCglobale.FacceNonVisibili
    Public Property DisegnaLineeCostruzione As Boolean = DCglobale.disLineeCostrOggetti
    Public Property Hide As Boolean = False Implements IOggettoDraw.Hide
    ''' <summary>
    ''' The subdivision count is asked for using the diameter (twice Raggio), not the radius.
    ''' </summary>
    Public Function NPcirc() As Integer
        'Tratto lo raggio
        Return NSuddivisioni(DCglobale, Raggio * 2)
    End Function

    Public Function GetBox3D() As Box3D Implements IOggettoDraw.GetBox3D
        ' The absolute value keeps the box valid when Raggio is negative.
        Dim R As Double = System.Math.Abs(Raggio)
        ' Calcola gli estremi della bounding box
        Dim minX As Double = System.Math.Min(Punto1.X, Punto2.X) - R
        Dim minY As Double = System.Math.Min(Punto1.Y, Punto2.Y) - R
        Dim minZ As Double = System.Math.Min(Punto1.Z, Punto2.Z) - R
        Dim maxX As Double = System.Math.Max(Punto1.X, Punto2.X) + R
        Dim maxY As Double = System.Math.Max(Punto1.Y, Punto2.Y) + R
        Dim maxZ As Double = System.Math.Max(Punto1.Z, Punto2.Z) + R

        Return New Box3D(
            New Point3D(minX, minY, minZ),
            New Point3D(maxX, maxY, maxZ)
        )

    End Function
    Function GeneraFacce(Optional ByVal np As Integer = -1) As List(Of Faccia3D) Implements IOggettoDraw.GeneraFacce
        'Creo le facce del cilindro
        Dim locFacce As New List(Of Faccia3D)
        ' Hidden faces are shown only when the fill is neither "Opaco" nor "Immagine" and
        ' MostraFacceNascoste is set.
        Dim locFaccenascoste As Boolean = (Me.Campitura <> "Opaco" And Me.Campitura <> "Immagine" AndAlso MostraFacceNascoste)
        'Calcolo il versore dell'asse
        Dim dx As Double = Punto2.X - Punto1.X
        Dim dy As Double = Punto2.Y - Punto1.Y
        Dim dz As Double = Punto2.Z - Punto1.Z
        Dim len As Double = Math.Sqrt(dx * dx + dy * dy + dz * dz)
        ' A zero-length axis would divide by zero below, so it is replaced by a tiny Z step and
        ' the axis becomes (0,0,1); both caps then lie on the same plane.
        If len = 0 Then
            dz = 0.001 : len = 0.001
        End If
        Dim asseV As New Vector3D(dx / len, dy / len, dz / len)
        ' Calcolo due vettori ortogonali a asseV
        Dim u As Vector3D
        ' When the axis is almost parallel to Y, the cross product with Y would be near zero and
        ' could not be normalised, so X is used instead.
        If Math.Abs(asseV.X) < 0.001 AndAlso Math.Abs(asseV.Z) < 0.001 Then
            u = New Vector3D(1, 0, 0)
        Else
            ' This is the axis crossed with (0,1,0); e.g. axis (0,0,1) gives u (-1,0,0), and then
            ' v = axis × u = (0,-1,0).
            u = New Vector3D(-asseV.Z, 0, asseV.X) ' Prodotto vettoriale con (0,1,0)
        End If
        u = u.Normalize
        ' asseV, u and v are mutually perpendicular unit vectors, so u and v span the plane of
        ' each circle.
        Dim v As Vector3D = Vector3D.Cross(asseV, u).Normalize()
        ' Any count of zero or less falls back to the default from NPcirc.
        If np <= 0 Then np = NPcirc()

        'Caso taglio: aumenta asintoticamente la divisione F
        If (ComandoDisegno.Descr.StartsWith("Taglia") Or ComandoDisegno.Descr = "Mostra Intersezioni") AndAlso np < 30 AndAlso OggettiSelezionati.Contains(Me) Then
            np = 30
        End If

        ' Calcola i punti delle due circonferenze (inferiore e superiore)
        Dim p1 As New List(Of Point3D), p2 As New List(Of Point3D)
        For i As Integer = 0 To np - 1
            ' Points are evenly spaced around the circle; with np 4 the angles are 0, π/2, π and
            ' 3π/2.
            Dim angle As Double = 2 * Math.PI * i / np
            Dim cosA As Double = Math.Cos(angle)
            Dim sinA As Double = Math.Sin(angle)
            ' The radial offset Raggio·(u·cos + v·sin) is the same for both circles, so p1(i) and
            ' p2(i) lie on the same generator line.
            Dim pu As New Vector3D(u.X * cosA * Me.Raggio + v.X * sinA * Me.Raggio, u.Y * cosA * Me.Raggio + v.Y * sinA * Me.Raggio, u.Z * cosA * Me.Raggio + v.Z * sinA * Me.Raggio) ' Vettore nella direzione della circonferenza attuale (u ruotato)
            Dim puBase As New Point3D(Punto1.X + pu.X, Punto1.Y + pu.Y, Punto1.Z + pu.Z)
            Dim puTop As New Point3D(Punto2.X + pu.X, Punto2.Y + pu.Y, Punto2.Z + pu.Z)
            p1.Add(puBase)
            p2.Add(puTop)
        Next
        ' Facce laterali
        For i As Integer = 0 To np - 1
            ' The modulo closes the ring: the last quad joins point np-1 back to point 0.
            Dim cf As Integer = (i + 1) Mod np
            locFacce.Add(New Faccia3D(p1(i), p2(i), p2(cf), p1(cf)) With {.Colore = ColoreRifObj, .Campitura = Campitura, .fileImmagine = Immagine, .mostraNascoste = locFaccenascoste, .disBordo = Me.DisegnaLineeCostruzione, .ColBordo = ColoreRifObj, .TipoTratteggio = "Continua", .OggettoOrigine = Me, .IdOggetto = Me.ID})
        Next
        ' Facce delle basi
        Dim facceBase As New List(Of Point3D)
        For i As Integer = 0 To np - 1
            ' The lower cap uses the base circle points in generation order.
            facceBase.Add(p1(i))
        Next
        locFacce.Add(New Faccia3D(facceBase.ToArray()) With {.Colore = ColoreBaseInferiore, .Campitura = Campitura, .fileImmagine = Immagine, .mostraNascoste = locFaccenascoste, .disBordo = Me.DisegnaLineeCostruzione, .ColBordo = ColoreBaseInferiore, .TipoTratteggio = "Continua", .OggettoOrigine = Me, .IdOggetto = Me.ID})
        Dim facceTop As New List(Of Point3D)
        For i As Integer = 0 To np - 1
            facceTop.Add(p2(i))
        Next
        ' The upper cap always sets mostraNascoste to True, unlike the side faces and the lower
        ' cap, which use locFaccenascoste.
        locFacce.Add(New Faccia3D(facceTop.ToArray()) With {.Colore = ColoreBaseSuperiore, .Campitura = Campitura, .fileImmagine = Immagine, .mostraNascoste = True, .disBordo = Me.DisegnaLineeCostruzione, .ColBordo = ColoreBaseSuperiore, .TipoTratteggio = "Continua", .OggettoOrigine = Me, .IdOggetto = Me.ID})
        Return locFacce
    End Function

    ''' <summary>
    ''' Changes the coordinates of the existing base points directly instead of assigning new
    ''' points.
    ''' </summary>
    Sub Trasla(ByVal dx As Single, ByVal dy As Single, ByVal dz As Single) Implements IOggettoDraw.Trasla
        'Sposto il punto tramite la matrice di traslazione
        Punto1.X += dx
        Punto1.Y += dy
        Punto1.Z += dz
        Punto2.X += dx
        Punto2.Y += dy
        Punto2.Z += dz
    End Sub
    Public Function CopiaTraslata(dx As Single, dy As Single, dz As Single, ouNames As HashSet(Of String), ocNames As HashSet(Of String)) As IOggettoDraw Implements IOggettoDraw.CopiaTraslata
        ' ID, IdOggettoPadre and Hide are not copied and keep the new object's defaults; geometry,
        ' appearance and ZOrder are copied, with both centres shifted by (dx, dy, dz).
        Return New Cilindro() With {.Punto1 = New Point3D(Punto1.X + dx, Punto1.Y + dy, Punto1.Z + dz),
            .Punto2 = New Point3D(Punto2.X + dx, Punto2.Y + dy, Punto2.Z + dz),
            .Raggio = Raggio,
            .ColoreBaseInferiore = ColoreBaseInferiore,
            .ColoreBaseSuperiore = ColoreBaseSuperiore,
            .ColoreRifObj = ColoreRifObj,
            .Campitura = Campitura,
            .Immagine = Immagine,
            .MostraFacceNascoste = MostraFacceNascoste,
            .DisegnaLineeCostruzione = DisegnaLineeCostruzione,
            .ZOrder = ZOrder}
    End Function
End Class

' Models a cone as a base centre, an apex and a base radius, exposed to the drawing code through
' IOggettoDraw. GetBox3D encloses the padded base centre and the apex. GeneraFacce splits the base
' circle into np points, joins each neighbouring pair to the apex as a triangle, and closes the
' solid with one polygonal base face; np comes from NPcono unless the caller passes a positive
' count. Appearance defaults come from DCglobale and are copied onto every face. Trasla moves the
' cone in place, and CopiaTraslata returns a shifted new one.
Imports System.Drawing

Public Class Cono
    Implements IOggettoDraw

    Public Property ID As Integer Implements IOggettoDraw.ID
    Public Property IdOggettoPadre As Integer = -1 Implements IOggettoDraw.IdOggettoPadre
    Public Property ZOrder As Integer = 0 Implements IOggettoDraw.ZOrder

    ''' <summary>
    ''' CentroBase is the centre of the base circle and Vertice the apex; the axis runs from the
    ''' first to the second.
    ''' </summary>
    Public Property CentroBase As Point3D = New Point3D(0, 0, 0)
    Public Property Vertice As Point3D = New Point3D(0, 0, 0)
    Public Property Raggio As Single = 0

    Public Property ColoreBase As Color = DCglobale.ColoreFacceInferiori
    Public Property ColoreRifObj As Color = DCglobale.ColoreFacceLaterali Implements IOggettoDraw.ColoreRifObj
    ''' <summary>Colore della superficie laterale: è lo stesso valore di ColoreRifObj.</summary>
    Public Property ColoreLaterale As Color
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
    ''' Unlike the cylinder, the radius itself is passed to NSuddivisioni.
    ''' </summary>
    Public Function NPcono() As Integer
        'Tratto lo raggio
        Return NSuddivisioni(DCglobale, Raggio)
    End Function

    Public Function GetBox3D() As Box3D Implements IOggettoDraw.GetBox3D
        ' The absolute value keeps the padding valid when Raggio is negative.
        Dim R As Single = System.Math.Abs(Raggio)
        ' Only the base centre is padded by R, in every axis; the apex is used as it is. E.g.
        ' CentroBase (0,0,0), Vertice (0,0,5), R 1 gives min (-1,-1,-1) and max (1,1,5).
        Dim minX As Double = System.Math.Min(CentroBase.X - R, Vertice.X)
        Dim minY As Double = System.Math.Min(CentroBase.Y - R, Vertice.Y)
        Dim minZ As Double = System.Math.Min(CentroBase.Z - R, Vertice.Z)
        Dim maxX As Double = System.Math.Max(CentroBase.X + R, Vertice.X)
        Dim maxY As Double = System.Math.Max(CentroBase.Y + R, Vertice.Y)
        Dim maxZ As Double = System.Math.Max(CentroBase.Z + R, Vertice.Z)

        Return New Box3D(
            New Point3D(minX, minY, minZ),
            New Point3D(maxX, maxY, maxZ)
        )
    End Function

    Function GeneraFacce(Optional ByVal np As Integer = -1) As List(Of Faccia3D) Implements IOggettoDraw.GeneraFacce
        'Creo le facce del cono
        Dim locFacce As New List(Of Faccia3D)
        ' Hidden faces are shown only when the fill is neither "Opaco" nor "Immagine" and
        ' MostraFacceNascoste is set.
        Dim locFaccenascoste As Boolean = (Me.Campitura <> "Opaco" And Me.Campitura <> "Immagine" AndAlso MostraFacceNascoste)
        'Calcolo il versore dell'asse
        Dim dx As Double = Vertice.X - CentroBase.X
        Dim dy As Double = Vertice.Y - CentroBase.Y
        Dim dz As Double = Vertice.Z - CentroBase.Z
        Dim len As Double = Math.Sqrt(dx * dx + dy * dy + dz * dz)
        ' A zero-length axis would divide by zero, so it becomes a 0.01 step along Z and the axis
        ' is (0,0,1).
        If len = 0 Then
            dz = 0.01 : len = 0.01
        End If
        Dim asseV As New Vector3D(dx / len, dy / len, dz / len)
        'Calcola due vettori ortogonali a assev
        Dim u As Vector3D
        ' Near-Y axes would give a null cross product with Y, so X is used as the reference
        ' instead.
        If Math.Abs(asseV.X) < 0.001 AndAlso Math.Abs(asseV.Z) < 0.001 Then
            u = New Vector3D(1, 0, 0)
        Else
            ' This is the axis crossed with (0,1,0), which is perpendicular to the axis; v then
            ' completes the orthonormal frame.
            u = New Vector3D(-asseV.Z, 0, asseV.X) ' prodotto vettoriale con (0,1,0)
        End If
        u = u.Normalize
        Dim v As Vector3D = Vector3D.Cross(asseV, u).Normalize()
        ' Any count of zero or less falls back to NPcono.
        If np <= 0 Then np = NPcono()
        'Caso taglio: aumenta asintoticamente la divisione F
        If (ComandoDisegno.Descr.StartsWith("Taglia") Or ComandoDisegno.Descr = "Mostra Intersezioni") AndAlso np < 30 AndAlso OggettiSelezionati.Contains(Me) Then
            np = 30
        End If
        'Calcola i punti della base e del vertice
        Dim pBase As New List(Of Point3D)
        For i As Integer = 0 To np - 1
            ' Evenly spaced angles; with np 3 they are 0, 2π/3 and 4π/3.
            Dim ang As Double = 2 * Math.PI * i / np
            Dim cosA As Double = Math.Cos(ang)
            Dim sinA As Double = Math.Sin(ang)
            Dim pu As New Vector3D(u.X * cosA * Me.Raggio + v.X * sinA * Me.Raggio, u.Y * cosA * Me.Raggio + v.Y * sinA * Me.Raggio, u.Z * cosA * Me.Raggio + v.Z * sinA * Me.Raggio)
            Dim puBase As New Point3D(CentroBase.X + pu.X, CentroBase.Y + pu.Y, CentroBase.Z + pu.Z)
            pBase.Add(puBase)
        Next
        'Aggiungo le facce laterali
        For i As Integer = 0 To np - 1
            Dim cf As Integer = (i + 1) Mod np
            ' Each triangle lists the next base point before the current one, then the apex; the
            ' modulo makes the last triangle reuse point 0.
            locFacce.Add(New Faccia3D(pBase(cf), pBase(i), Vertice) With {.Colore = ColoreRifObj, .Campitura = Campitura, .mostraNascoste = locFaccenascoste, .fileImmagine = Immagine, .disBordo = Me.DisegnaLineeCostruzione, .ColBordo = ColoreRifObj, .TipoTratteggio = "Continua", .OggettoOrigine = Me, .IdOggetto = Me.ID})
        Next
        'Sposto di una quantità minima i punti della base
        For i As Integer = 0 To pBase.Count - 1
            Dim p As Point3D = pBase(i)
            p.X -= 0.001
            p.Y -= 0.001
            p.Z -= 0.001
            pBase(i) = p
        Next
        'Aggiungo la base
        locFacce.Add(New Faccia3D(pBase.ToArray()) With {.Colore = ColoreBase, .Campitura = Campitura, .mostraNascoste = locFaccenascoste, .fileImmagine = Immagine, .disBordo = Me.DisegnaLineeCostruzione, .ColBordo = ColoreBase, .TipoTratteggio = "Continua", .OggettoOrigine = Me, .IdOggetto = Me.ID})
        Return locFacce
    End Function


    ''' <summary>
    ''' Changes the coordinates of the existing base centre and apex directly.
    ''' </summary>
    Sub Trasla(ByVal dx As Single, ByVal dy As Single, ByVal dz As Single) Implements IOggettoDraw.Trasla
        'Sposto il punto tramite la matrice di traslazione
        CentroBase.X += dx
        CentroBase.Y += dy
        CentroBase.Z += dz
        Vertice.X += dx
        Vertice.Y += dy
        Vertice.Z += dz
    End Sub
    Public Function CopiaTraslata(dx As Single, dy As Single, dz As Single, ouNames As HashSet(Of String), ocNames As HashSet(Of String)) As IOggettoDraw Implements IOggettoDraw.CopiaTraslata
        ' ID, IdOggettoPadre and Hide keep the new object's defaults; geometry, appearance and
        ' ZOrder are copied, with both points shifted by (dx, dy, dz).
        Return New Cono() With {.CentroBase = New Point3D(CentroBase.X + dx, CentroBase.Y + dy, CentroBase.Z + dz),
                    .Vertice = New Point3D(Vertice.X + dx, Vertice.Y + dy, Vertice.Z + dz),
                    .Raggio = Raggio,
                    .ColoreBase = ColoreBase,
                    .ColoreRifObj = ColoreRifObj,
                    .Campitura = Campitura,
                    .Immagine = Immagine,
                    .MostraFacceNascoste = MostraFacceNascoste,
                    .DisegnaLineeCostruzione = DisegnaLineeCostruzione,
                    .ZOrder = ZOrder}
    End Function
End Class

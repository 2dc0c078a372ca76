' Decoded images are cached by full path together with their pixel-per-meter scale, and an entry
' is reused only while the file's last write time is unchanged; once the cache grows past its cap,
' the least recently accessed entries are disposed. Immagine is a flat rectangle placed in 3D
' space. Its size comes from Larghezza/Altezza or, when either is unset, from the image's physical
' size read through the cache. Its four corners are rotated and moved to Posizione, and they feed
' both its bounding box and its single face. Linea is a segment between two points that yields a
' single two-point face carrying its stroke style.
Imports System.Drawing

Public Module ImageCache
    ''' <summary>
    ''' Holds one decoded bitmap with its scale and the file timestamp it was read at; LastAccessUtc
    ''' is mutable so that each cache hit can refresh it for least-recently-used ordering.
    ''' </summary>
    Private Class CachedImage
        Public ReadOnly Bmp As Bitmap
        Public ReadOnly PxPerMeterX As Single
        Public ReadOnly PxPerMeterY As Single
        Public ReadOnly LastWriteUtc As Date
        Public Property LastAccessUtc As Date
        Public Sub New(b As Bitmap, ppmX As Single, ppmY As Single, ts As Date)
            Bmp = b
            PxPerMeterX = ppmX
            PxPerMeterY = ppmY
            LastWriteUtc = ts
            LastAccessUtc = Date.UtcNow
        End Sub
    End Class

    ''' <summary>
    ''' Keys are full paths compared case-insensitively, so paths differing only in letter case
    ''' share one entry.
    ''' </summary>
    Private ReadOnly _cache As New Concurrent.ConcurrentDictionary(Of String, CachedImage)(StringComparer.OrdinalIgnoreCase)
    ''' <summary>
    ''' Only trimming takes this lock; lookups, inserts and removals rely on the concurrent
    ''' dictionary alone.
    ''' </summary>
    Private ReadOnly _lruGuard As New Object()
    Private _maxItems As Integer = 1000

    Public Sub SetMaxItems(n As Integer)
        ' Values of 8 or less are ignored, so the cap is at least 9 once changed.
        If n > 8 Then _maxItems = n
    End Sub

    Public Function GetBitmapWithScale(path As String) As (Bmp As Bitmap, PxPerMeterX As Single, PxPerMeterY As Single)
        ' Relative names are resolved against ModD3d25.DirFileImage, which is the same rule
        ' GetDimensioniEffettive applies.
        Dim fullPath = If(IO.Path.IsPathRooted(path), path, IO.Path.Combine(CStr(ModD3d25.DirFileImage), path))
        ' Callers detect failure by checking for a Nothing Bmp in the returned tuple.
        If Not IO.File.Exists(fullPath) Then Return (Nothing, 0, 0)

        Dim ts = IO.File.GetLastWriteTimeUtc(fullPath)
        Dim cached As CachedImage = Nothing
        If _cache.TryGetValue(fullPath, cached) Then
            ' An entry is valid only if the file timestamp still matches; a stale entry is removed
            ' and its bitmap disposed before the file is decoded again.
            If cached IsNot Nothing AndAlso cached.LastWriteUtc = ts Then
                cached.LastAccessUtc = Date.UtcNow
                Return (cached.Bmp, cached.PxPerMeterX, cached.PxPerMeterY)
            Else
                If _cache.TryRemove(fullPath, cached) AndAlso cached IsNot Nothing Then
                    Try : cached.Bmp.Dispose() : Catch : End Try
                End If
            End If
        End If

        Dim bmp As Bitmap = Nothing
        Dim resX As Single = 0, resY As Single = 0
        Try
            ' FileShare.ReadWrite lets the image be read even while another process holds the file
            ' open for writing.
            Using fs As New IO.FileStream(fullPath, IO.FileMode.Open, IO.FileAccess.Read, IO.FileShare.ReadWrite)
                Using img = Image.FromStream(fs, False, False)
                    ' Copying into a new Bitmap detaches the pixels from the stream, so the stream
                    ' can be closed by the Using blocks without breaking the returned image.
                    bmp = New Bitmap(img)
                    resX = img.HorizontalResolution : resY = img.VerticalResolution
                End Using
            End Using
        Catch
            ' Decode failures are not cached, so the next call tries the file again.
            Return (Nothing, 0, 0)
        End Try

        ' Converts DPI to pixels per meter using 0.0254 m per inch, with resolution clamped to at
        ' least 1; for example, 300 DPI gives 300 / 0.0254 ≈ 11811 px/m.
        Dim pxPerMeterX As Single = Math.Max(1.0F, resX) / 0.0254F
        Dim pxPerMeterY As Single = Math.Max(1.0F, resY) / 0.0254F
        ' Scales outside 100..100000 px/m (about 2.54 to 2540 DPI) fall back to 96 DPI, about
        ' 3779.5 px/m.
        If pxPerMeterX < 100 OrElse pxPerMeterX > 100000 Then pxPerMeterX = 96 / 0.0254F
        If pxPerMeterY < 100 OrElse pxPerMeterY > 100000 Then pxPerMeterY = 96 / 0.0254F

        Dim entry = New CachedImage(bmp, pxPerMeterX, pxPerMeterY, ts)
        ' The indexer overwrites any entry inserted for the same path in the meantime.
        _cache(fullPath) = entry
        TrimIfNeeded()

        Return (bmp, pxPerMeterX, pxPerMeterY)
    End Function

    Private Sub TrimIfNeeded()
        SyncLock _lruGuard
            If _cache.Count <= _maxItems Then Return
            ' Evicts the oldest-accessed entries, Count minus cap and at least one; for example,
            ' with a cap of 1000 and 1003 entries, the 3 least recently used are removed and
            ' disposed.
            Dim toEvict = _cache.OrderBy(Function(kv) kv.Value.LastAccessUtc).
                              Take(Math.Max(1, _cache.Count - _maxItems)).
                              Select(Function(kv) kv.Key).ToList()
            For Each key In toEvict
                Dim e As CachedImage = Nothing
                If _cache.TryRemove(key, e) AndAlso e IsNot Nothing Then
                    Try : e.Bmp.Dispose() : Catch : End Try
                End If
            Next
        End SyncLock
    End Sub

    Public Function GetPhysicalSizeMeters(path As String) As SizeF
        Dim tpl = GetBitmapWithScale(path)
        If tpl.Bmp Is Nothing Then Return SizeF.Empty
        ' Pixel size divided by pixels per meter gives meters; for example, 1000 px at 11811 px/m
        ' ≈ 0.0847 m.
        Return New SizeF(tpl.Bmp.Width / tpl.PxPerMeterX, tpl.Bmp.Height / tpl.PxPerMeterY)
    End Function

    ''' <summary>
    ''' Every cached bitmap is disposed before the dictionary is emptied.
    ''' </summary>
    Public Sub Clear()
        For Each kv In _cache
            Try : kv.Value.Bmp.Dispose() : Catch : End Try
        Next
        _cache.Clear()
    End Sub
End Module

''' <summary>
''' Drawable image rectangle whose geometry is derived on demand from size, rotations and position
''' rather than stored.
''' </summary>
Public Class Immagine
    Implements IOggettoDraw

    Public Property ID As Integer Implements IOggettoDraw.ID
    Public Property IdOggettoPadre As Integer = -1 Implements IOggettoDraw.IdOggettoPadre
    Public Property ZOrder As Integer = 0 Implements IOggettoDraw.ZOrder

    Public Property NomeFile As String = ""                ' path relativo/assoluto
    Public Property Posizione As New Point3D(0, 0, 0)
    Public Property Alfa As Single = 0                             ' ROTAZIONE attorno a X (°)
    Public Property Beta As Single = 0                             ' ROTAZIONE attorno a Y (°)
    Public Property Gamma As Single = 0                            ' ROTAZIONE attorno a Z (°)

    Public Property Larghezza As Single = 0
    Public Property Altezza As Single = 0

    Public Property ScalaX As Single = 1.0F
    Public Property ScalaY As Single = 1.0F
    Public Property AngTrama As Single = 0     ' rotazione della trama immagine (°)
    ''' <summary>
    ''' The layout default is read from the global settings when the object is constructed.
    ''' </summary>
    Public Property Layout As String = ModD3d25.DCglobale.ImageLayout
    Public Property Hide As Boolean = False Implements IOggettoDraw.Hide
    Public Property ColoreRifObj As Color = Color.Transparent Implements IOggettoDraw.ColoreRifObj

    Public Function GetBox3D() As Box3D Implements IOggettoDraw.GetBox3D
        Return CalcolaBoxDaVertici(CalcolaVertici())
    End Function
    Public Function GeneraFacce(Optional np As Integer = -1) As System.Collections.Generic.List(Of Faccia3D) Implements IOggettoDraw.GeneraFacce
        Dim f As New System.Collections.Generic.List(Of Faccia3D)
        Dim ptb() As Point3D = CalcolaVertici()
        ' The whole image is one opaque face built from the four rotated corners.
        Dim fac As New Faccia3D With {.OggettoOrigine = Me, .IdOggetto = Me.ID, .Punti3D = ptb, .Campitura = "Opaco", .ZOrder = 0}
        f.Add(fac)
        Return f
    End Function
    Public Sub Trasla(dx As Single, dy As Single, dz As Single) Implements IOggettoDraw.Trasla
        Posizione.X += dx : Posizione.Y += dy : Posizione.Z += dz
    End Sub
    Public Function CopiaTraslata(dx As Single, dy As Single, dz As Single, ouNames As System.Collections.Generic.HashSet(Of String), ocNames As System.Collections.Generic.HashSet(Of String)) As IOggettoDraw Implements IOggettoDraw.CopiaTraslata
        ' The copy gets a new Point3D so it does not share its position with the original; ID,
        ' IdOggettoPadre, Hide and ColoreRifObj are not copied and keep their defaults.
        Return New Immagine With {
            .Posizione = New Point3D(Posizione.X + dx, Posizione.Y + dy, Posizione.Z + dz),
            .Larghezza = Larghezza,
            .Altezza = Altezza,
            .Alfa = Alfa,
            .Beta = Beta,
            .Gamma = Gamma,
            .ScalaX = ScalaX,
            .ScalaY = ScalaY,
            .AngTrama = AngTrama,
            .Layout = Layout,
            .NomeFile = NomeFile,
            .ZOrder = ZOrder
        }
    End Function

    ' ============================================================
    '  BOX RETTO IN SPAZIO + ROTAZIONE (Xaxis, Yaxis, Zaxis)
    '  asse del box: x = larghezza, y = altezza (verticale), z = 0
    ' ============================================================

    ' --- ROTAZIONI (radianti) ---
    Private Shared Function RotX(p As Point3D, a As Double) As Point3D
        ' Rotates about X by a radians, turning Y toward Z; for example, (0,1,0) at 90° becomes
        ' (0,0,1).
        Dim c = Math.Cos(a) : Dim s = Math.Sin(a)
        Dim y1 = p.Y * c - p.Z * s
        Dim z1 = p.Y * s + p.Z * c
        Return New Point3D(p.X, CSng(y1), CSng(z1))
    End Function
    Private Shared Function RotY(p As Point3D, a As Double) As Point3D
        ' Rotates about Y, turning Z toward X; for example, (1,0,0) at 90° becomes (0,0,-1).
        Dim c = Math.Cos(a) : Dim s = Math.Sin(a)
        Dim x1 = p.X * c + p.Z * s
        Dim z1 = -p.X * s + p.Z * c
        Return New Point3D(CSng(x1), p.Y, CSng(z1))
    End Function
    Private Shared Function RotZ(p As Point3D, a As Double) As Point3D
        ' Rotates about Z, turning X toward Y; for example, (1,0,0) at 90° becomes (0,1,0).
        Dim c = Math.Cos(a) : Dim s = Math.Sin(a)
        Dim x1 = p.X * c - p.Y * s
        Dim y1 = p.X * s + p.Y * c
        Return New Point3D(CSng(x1), CSng(y1), p.Z)
    End Function


    ' --- Vertici NELLO SPAZIO (4 vertici, CCW visti da davanti) ---
    Public Function CalcolaVertici() As Point3D()
        Dim W As Single = Me.Larghezza
        Dim H As Single = Me.Altezza
        ' Positive explicit values are kept, and only a missing dimension is filled from the
        ' image's physical size.
        If W <= 0 OrElse H <= 0 Then Me.GetDimensioniEffettive(W, H)

        ' Callers receive Nothing when no usable size exists, for example when the file is missing
        ' or unreadable.
        If W <= 0 OrElse H <= 0 Then Return Nothing

        ' origine in basso-sinistra
        Dim p(3) As Point3D
        ' Corners start at the local bottom-left origin and run up, across and down in the XY
        ' plane.
        p(0) = New Point3D(0, 0, 0)
        p(1) = New Point3D(0, H, 0)
        p(2) = New Point3D(W, H, 0)
        p(3) = New Point3D(W, 0, 0)


        ' angoli in radianti
        Dim ax As Double = Me.Alfa * Math.PI / 180.0
        Dim ay As Double = Me.Beta * Math.PI / 180.0
        Dim az As Double = Me.Gamma * Math.PI / 180.0

        ' ordine: prima X (senso orario) poi Y (senso orario) poi Z (antiorario)
        Dim q(3) As Point3D
        ' Each corner is rotated about Z, then Y, then X around the local origin and then offset
        ' by Posizione, so Posizione is the rotation pivot; for example, W=2 with Gamma=90 moves
        ' corner (2,0,0) to (0,2,0) before the offset.
        For i = 0 To 3
            Dim t = p(i)
            t = RotZ(t, az)
            t = RotY(t, ay)
            t = RotX(t, ax)
            q(i) = New Point3D(Me.Posizione.X + t.X,
                           Me.Posizione.Y + t.Y,
                           Me.Posizione.Z + t.Z)
        Next

        Return q
    End Function

    ''' <summary>
    ''' Returns the size through ByRef parameters, leaving 0 for both when the image cannot be
    ''' located or decoded.
    ''' </summary>
    Private Sub GetDimensioniEffettive(ByRef W As Single, ByRef H As Single)
        W = Me.Larghezza
        H = Me.Altezza
        If W > 0 AndAlso H > 0 Then Exit Sub

        Dim path = Me.NomeFile
        If String.IsNullOrWhiteSpace(path) Then W = 0 : H = 0 : Exit Sub
        If Not IO.Path.IsPathRooted(path) Then path = IO.Path.Combine(CStr(ModD3d25.DirFileImage), path)
        If Not IO.File.Exists(path) Then W = 0 : H = 0 : Exit Sub

        ' prova a ottenere il bitmap; se fallisce, usciamo con W/H = 0
        Dim chk = ImageCache.GetBitmapWithScale(path)
        If chk.Bmp Is Nothing Then W = 0 : H = 0 : Exit Sub

        ' recupera dimensioni fisiche in metri
        Dim szMeters = ImageCache.GetPhysicalSizeMeters(path) ' usa BMP già in cache
        If W <= 0 Then W = szMeters.Width
        If H <= 0 Then H = szMeters.Height
    End Sub

End Class

''' <summary>
''' Drawable straight segment defined directly by two endpoints.
''' </summary>
Public Class Linea
    Implements IOggettoDraw

    Public Property ID As Integer Implements IOggettoDraw.ID
    Public Property IdOggettoPadre As Integer = -1 Implements IOggettoDraw.IdOggettoPadre
    Public Property ZOrder As Integer = 0 Implements IOggettoDraw.ZOrder

    ''' <summary>
    ''' Punti della linea
    ''' </summary>
    Public Property Punto1 As New Point3D(0, 0, 0)
    Public Property Punto2 As New Point3D(0, 0, 0)
    ''' <summary>
    ''' Proprietà di visualizzazione
    ''' </summary>
    Public Property ColoreRifObj As Color = ModD3d25.DCglobale.ColoreLinee Implements IOggettoDraw.ColoreRifObj
    ''' <summary>Colore della linea: è lo stesso valore di ColoreRifObj.</summary>
    Public Property Colore As Color
        Get
            Return ColoreRifObj
        End Get
        Set(value As Color)
            ColoreRifObj = value
        End Set
    End Property
    Public Property Spessore As Single = ModD3d25.DCglobale.SpessoreLinee
    ''' <summary>
    ''' Tipo di linea tratteggiata
    ''' </summary>
    Public Property TipoTratteggio As String = ModD3d25.DCglobale.TipoLinee
    ''' <summary>
    ''' Determina se disegnare normalmente ( = False) o in modalita "Hide/Attenuata" ( = True ).
    ''' </summary>
    Public Property Hide As Boolean = False Implements IOggettoDraw.Hide

    ' --- BBox 3D: bbox dei 2 punti + inflate ---
    Public Function GetBox3D() As Box3D Implements IOggettoDraw.GetBox3D
        ' The box covers just the two endpoints.
        Return CalcolaBoxDaVertici(New List(Of Point3D) From {Punto1, Punto2})
    End Function

    Public Function GeneraFacce(Optional np As Integer = -1) As System.Collections.Generic.List(Of Faccia3D) Implements IOggettoDraw.GeneraFacce
        ' A two-point face carries colour, thickness and dash type for rendering as a stroke.
        Dim fac As New Faccia3D With {
            .Punti3D = New Point3D() {Punto1, Punto2},
            .Colore = Me.ColoreRifObj,
            .Spessore = Me.Spessore,
            .TipoTratteggio = TipoTratteggio,
            .OggettoOrigine = Me,
            .IDOggetto = Me.ID
        }
        Return New List(Of Faccia3D) From {fac}
    End Function

    Public Sub Trasla(dx As Single, dy As Single, dz As Single) Implements IOggettoDraw.Trasla
        ' The endpoints are changed in place, so anything holding the same Point3D instances sees
        ' the move.
        Punto1.X += dx : Punto1.Y += dy : Punto1.Z += dz
        Punto2.X += dx : Punto2.Y += dy : Punto2.Z += dz
    End Sub

    Public Function CopiaTraslata(dx As Single, dy As Single, dz As Single, ouNames As HashSet(Of String), ocNames As HashSet(Of String)) As IOggettoDraw Implements IOggettoDraw.CopiaTraslata
        ' New endpoint objects keep the copy independent of the original; ID, IdOggettoPadre and
        ' Hide are not copied.
        Dim nl As New Linea With {
        .Punto1 = New Point3D(Punto1.X + dx, Punto1.Y + dy, Punto1.Z + dz),
        .Punto2 = New Point3D(Punto2.X + dx, Punto2.Y + dy, Punto2.Z + dz),
        .ColoreRifObj = Me.ColoreRifObj,
        .Spessore = Me.Spessore,
        .TipoTratteggio = Me.TipoTratteggio,
        .ZOrder = Me.ZOrder
    }
        Return nl
    End Function
End Class

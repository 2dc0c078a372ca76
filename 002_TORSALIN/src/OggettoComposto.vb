' OggettoComposto groups any IOggettoDraw children and acts as one drawable built from them. Its
' bounding box is the union of the children's valid boxes. Its faces are the children's faces,
' rotated around its own Centro by Alfa, Beta and Gamma through ModD3d25.Ruota3Dlocale. Trasla
' moves the centre and every child by the same offset. CopiaTraslata builds a shifted twin with a
' unique name and deep-cloned children, and nested composites recurse through these same methods.
Imports System.Collections.Generic
Imports System.Drawing

Public Class OggettoComposto
    Implements IOggettoDraw

    ' -----------------------------------------------------------------------
    '  Campi privati
    ' -----------------------------------------------------------------------
    Private _ID As Integer
    ''' <summary>
    ''' Defaults to -1, and CopiaTraslata does not copy it, so a copy keeps -1 until a caller sets
    ''' it.
    ''' </summary>
    Private _IdOggettoPadre As Integer = -1
    Private _ZOrder As Integer = 0
    Private _Descrizione As String = ""
    ''' <summary>
    ''' Pivot for the rotation in GeneraFacce and the position of the zero-size box. Trasla edits
    ''' its X, Y and Z in place rather than assigning a new point.
    ''' </summary>
    Private _Centro As New Point3D(0, 0, 0)
    Private _Alfa As Single = 0
    Private _Beta As Single = 0
    Private _Gamma As Single = 0
    Private _Hide As Boolean = False

    ' -----------------------------------------------------------------------
    '  Lista dei figli (qualunque IOggettoDraw)
    ' -----------------------------------------------------------------------
    Public Figli As List(Of IOggettoDraw) = New List(Of IOggettoDraw)()

    ' -----------------------------------------------------------------------
    '  Proprietà basiche (IOggettoDraw)
    ' -----------------------------------------------------------------------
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

    Public Property Descrizione As String
        Get
            Return _Descrizione
        End Get
        Set(value As String)
            _Descrizione = value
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

    Public Property Alfa As Single
        Get
            Return _Alfa
        End Get
        Set(value As Single)
            _Alfa = value
        End Set
    End Property

    Public Property Beta As Single
        Get
            Return _Beta
        End Get
        Set(value As Single)
            _Beta = value
        End Set
    End Property

    Public Property Gamma As Single
        Get
            Return _Gamma
        End Get
        Set(value As Single)
            _Gamma = value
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


    Public Property ColoreRifObj As Color = Color.Transparent Implements IOggettoDraw.ColoreRifObj


    ' -----------------------------------------------------------------------
    '  Metodi di geometria (IOggettoDraw)
    ' -----------------------------------------------------------------------
    Public Function GetBox3D() As Box3D Implements IOggettoDraw.GetBox3D
        ' 1) Se non ci sono figli => Box degenerato al centro
        If Me.Figli Is Nothing OrElse Me.Figli.Count = 0 Then
            ' With no children, the box has zero size at the centre: a Centro of (5,2,0) gives Min
            ' = Max = (5,2,0).
            Return New Box3D(Me.Centro, Me.Centro)
        End If

        ' 2) Inizializza valori Min e Max (float.Max/.Min per float => float.MaxValue)
        Dim minX As Single = System.Single.MaxValue
        Dim minY As Single = System.Single.MaxValue
        Dim minZ As Single = System.Single.MaxValue

        Dim maxX As Single = System.Single.MinValue
        Dim maxY As Single = System.Single.MinValue
        Dim maxZ As Single = System.Single.MinValue

        Dim foundValidChildBox As Boolean = False

        ' 3) Scorriamo i figli e solleviamo min/max
        For Each ogg In Me.Figli
            If ogg Is Nothing Then Continue For
            Dim b = ogg.GetBox3D()
            ' Invalid child boxes are left out. For example, children (0,0,0)-(1,1,1) and
            ' (-2,0.5,3)-(0,4,5) give (-2,0,0)-(1,4,5).
            If b.IsValid Then
                ' Child coordinates are narrowed to Single to fit the accumulators.
                If b.Min.X < minX Then minX = CSng(b.Min.X)
                If b.Min.Y < minY Then minY = CSng(b.Min.Y)
                If b.Min.Z < minZ Then minZ = CSng(b.Min.Z)

                If b.Max.X > maxX Then maxX = CSng(b.Max.X)
                If b.Max.Y > maxY Then maxY = CSng(b.Max.Y)
                If b.Max.Z > maxZ Then maxZ = CSng(b.Max.Z)

                foundValidChildBox = True
            End If
        Next

        ' 4) Se non si è trovato nessun figlio valido => box degenere
        If Not foundValidChildBox Then
            ' Reached when every child is Nothing or returns an invalid box.
            Return New Box3D(Me.Centro, Me.Centro)
        End If

        ' 5) Altrimenti, crea il Box complessivo
        Return New Box3D(
            New Point3D(minX, minY, minZ),
            New Point3D(maxX, maxY, maxZ)
        )
    End Function


    ''' <summary>
    ''' np is not read here, and each child is called without it, so children get their own default
    ''' of -1.
    ''' </summary>
    Public Function GeneraFacce(Optional np As Integer = -1) As List(Of Faccia3D) Implements IOggettoDraw.GeneraFacce
        Dim massa As New List(Of Faccia3D)()

        ' A composite with no children yields an empty list, not Nothing.
        If Me.Figli Is Nothing OrElse Me.Figli.Count = 0 Then Return massa

        Dim tempFaces As List(Of Faccia3D) = New List(Of Faccia3D)()
        For Each ogg In Me.Figli
            ' Faces from a nested composite are also turned by this object's angles, so the
            ' whole assembly rotates together.
            If TypeOf ogg Is OggettoComposto Then
                ' The nested composite has already rotated its faces around its own centre. This
                ' object's rotation is applied on top, so the inner rotation comes first and the
                ' outer one second.
                tempFaces = ogg.GeneraFacce()
                For Each f In tempFaces
                    ' In this branch a face with no points is still added unrotated, while the
                    ' atomic branch below drops such faces.
                    If f.Punti3D IsNot Nothing AndAlso f.Punti3D.Length > 0 Then
                        Dim ptsRot(f.Punti3D.Length - 1) As Point3D
                        For i As Integer = 0 To f.Punti3D.Length - 1
                            Dim p3 = f.Punti3D(i)
                            ' Each point is shifted so Centro becomes the origin, rotated, and
                            ' then shifted back by Centro. For example, with Centro (10,0,0) the
                            ' point (11,0,0) is rotated as (1,0,0) and then has 10 added to X.
                            Dim rp As Point3D = ModD3d25.Ruota3Dlocale(
                            New Point3D(p3.X - Me.Centro.X, p3.Y - Me.Centro.Y, p3.Z - Me.Centro.Z),
                            Me.Alfa, Me.Beta, Me.Gamma)
                            ptsRot(i) = New Point3D(rp.X + Me.Centro.X, rp.Y + Me.Centro.Y, rp.Z + Me.Centro.Z)
                        Next
                        f.Punti3D = ptsRot
                        ' MediaZ is rebuilt from the rotated points because rotation changes their
                        ' Z. For example, Z values 1, 2 and 6 give MediaZ 3.
                        f.MediaZ = CSng(ptsRot.Average(Function(pp) pp.Z))
                    End If
                    massa.Add(f)
                Next
            Else
                Dim tmpList = ogg.GeneraFacce()
                For Each fAtomic In tmpList
                    ' Atomic faces without points are skipped entirely, so they never reach the
                    ' result.
                    If fAtomic.Punti3D Is Nothing OrElse fAtomic.Punti3D.Length = 0 Then
                        Continue For
                    End If

                    Dim ptsCopy(fAtomic.Punti3D.Length - 1) As Point3D
                    For i As Integer = 0 To fAtomic.Punti3D.Length - 1
                        Dim p3 = fAtomic.Punti3D(i)
                        ' Ruota rispetto al centro locale
                        Dim rp As Point3D = ModD3d25.Ruota3Dlocale(
                        New Point3D(p3.X - Me.Centro.X, p3.Y - Me.Centro.Y, p3.Z - Me.Centro.Z),
                        Me.Alfa, Me.Beta, Me.Gamma)
                        ' Riporta al sistema di coordinate originale aggiungendo il centro
                        ptsCopy(i) = New Point3D(rp.X + Me.Centro.X, rp.Y + Me.Centro.Y, rp.Z + Me.Centro.Z)
                    Next

                    ' Ricalcola la media delle Z dopo la rotazione
                    fAtomic.Punti3D = ptsCopy
                    ' Same averaging as the composite branch, applied to the atomic face after
                    ' rotation.
                    fAtomic.MediaZ = CSng(ptsCopy.Average(Function(pp) pp.Z))

                    massa.Add(fAtomic)
                Next
            End If
        Next

        Return massa
    End Function

    ''' <summary>
    ''' The centre and each child move by the same offset, and child composites recurse. Figli must
    ''' not be Nothing here, and it must hold no Nothing entries.
    ''' </summary>
    Public Sub Trasla(dx As Single, dy As Single, dz As Single) Implements IOggettoDraw.Trasla
        Me.Centro.X += dx
        Me.Centro.Y += dy
        Me.Centro.Z += dz
        For Each ogg In Me.Figli
            ogg.Trasla(dx, dy, dz)
        Next
    End Sub

    Public Function CopiaTraslata(dx As Single, dy As Single, dz As Single,
                              ouNames As HashSet(Of String),
                              ocNames As HashSet(Of String)) As IOggettoDraw Implements IOggettoDraw.CopiaTraslata

        ' The match ignores case, so a copy of a copy starts again from the plain base name. For
        ' example, "Telaio - Copia 2" has the marker at index 6, which gives the base name
        ' "Telaio".
        Dim dashIndex As Integer = Me.Descrizione.IndexOf(" - Copia", System.StringComparison.OrdinalIgnoreCase)

        Dim baseName As String = If(dashIndex >= 0,
                                Me.Descrizione.Substring(0, dashIndex).Trim(),
                                Me.Descrizione.Trim())
        Dim newOC As New OggettoComposto()
        ' ocNames is also handed down to every cloned child, so the whole copy resolves names
        ' against the same sets.
        newOC.Descrizione = ModD3d25.UniqueCopyName(baseName, ocNames)
        ' A new Point3D keeps the copy's centre separate from the original's. This matters because
        ' Trasla mutates the centre in place.
        newOC.Centro = New Point3D(Me.Centro.X + dx, Me.Centro.Y + dy, Me.Centro.Z + dz)
        newOC.Alfa = Me.Alfa : newOC.Beta = Me.Beta : newOC.Gamma = Me.Gamma
        newOC.ZOrder = Me.ZOrder
        ' The capacity matches the source child count, or is 0 when Figli is Nothing. ID,
        ' IdOggettoPadre, Hide and ColoreRifObj are not set, so the copy keeps their defaults.
        newOC.Figli = New List(Of IOggettoDraw)(If(Me.Figli?.Count, 0))

        If Me.Figli IsNot Nothing Then
            ' The cache is created fresh for each call and maps each original child to its clone.
            ' A child that appears twice in Figli therefore becomes one shared clone, not two.
            Dim cache As New Dictionary(Of IOggettoDraw, IOggettoDraw)()
            For Each f In Me.Figli
                newOC.Figli.Add(CloneChild(f, dx, dy, dz, cache, ouNames, ocNames))
            Next
        End If

        Return newOC
    End Function


    Private Function CloneChild(ogg As IOggettoDraw,
                            dx As Single, dy As Single, dz As Single,
                            Cache As Dictionary(Of IOggettoDraw, IOggettoDraw),
                            ouNames As HashSet(Of String),
                            ocNames As HashSet(Of String)) As IOggettoDraw

        Dim c As IOggettoDraw = Nothing
        ' A child that has already been cloned in this pass returns the same clone object.
        If Cache.TryGetValue(ogg, c) Then Return c

        If TypeOf ogg Is OggettoComposto Then
            ' A nested composite clones itself with its own fresh cache. The casts only narrow the
            ' type, so the object stored in the cache is the one that was returned.
            Dim clone = DirectCast(DirectCast(ogg, OggettoComposto).CopiaTraslata(
                              dx, dy, dz, ouNames, ocNames), OggettoComposto)
            Cache(ogg) = clone
            Return clone
        Else
            ' primitiva → delega al suo CopiaTraslata
            Dim clone = ogg.CopiaTraslata(dx, dy, dz, ouNames, ocNames)
            ' The clone is recorded before returning, so later repeats of this child reuse it.
            Cache(ogg) = clone
            Return clone
        End If
    End Function

End Class

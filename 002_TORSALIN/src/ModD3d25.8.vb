' Moves drawing objects by a vector without touching the database, and explodes the current
' selection into simpler objects. The move shifts the points that define each shape type, and it
' hands composite children to StiraOggettiSelezionati_Core. The explode command runs its core
' directly during an undo/redo, and otherwise calls BeginRigo first. The core works on a copy of
' the selection. For each original it puts the derived objects into memory and then the database
' as root objects, then removes the original from memory and then from the database. When asked,
' it records the deletions and creations for undo at the end.
Imports System.Drawing.Imaging
Imports System.Runtime.InteropServices
Imports System.Text.Json
Imports System.Numerics
Imports System.Security
Imports System.Runtime.CompilerServices

Partial Public Module ModD3d25
#Region "Sposta"
    ''' <summary>
    ''' Shifts the defining points of o by (dx, dy, dz) in memory only. Shapes stored as a single
    ''' anchor (Curva, Cerchio, Testo, Immagine, Cubo, Sfera, Parallelepipedo) move just that point,
    ''' and shapes stored as point pairs or lists move every point.
    ''' </summary>
    Private Sub StiraInteroOggetto_NoDB(o As IOggettoDraw, dx As Single, dy As Single, dz As Single)
        ' Stira l'intero oggetto, in base al vettore dato
        Select Case True
            Case TypeOf o Is Linea
                Dim l As Linea = CType(o, Linea)
                ' Both endpoints move by the same vector, so the line keeps its length and
                ' direction.
                l.Punto1.X += dx
                l.Punto1.Y += dy
                l.Punto1.Z += dz
                l.Punto2.X += dx
                l.Punto2.Y += dy
                l.Punto2.Z += dz
            Case TypeOf o Is Polilinea
                Dim pl As Polilinea = CType(o, Polilinea)
                If pl.Punti IsNot Nothing Then
                    For Each p As Point3D In pl.Punti
                        p.X += dx
                        p.Y += dy
                        p.Z += dz
                    Next
                End If
            Case TypeOf o Is Curva
                Dim c As Curva = CType(o, Curva)
                c.Ancora.X += dx
                c.Ancora.Y += dy
                c.Ancora.Z += dz
            Case TypeOf o Is Superficie
                Dim s As Superficie = CType(o, Superficie)
                If s.Vertici IsNot Nothing Then
                    For Each p As Point3D In s.Vertici
                        p.X += dx
                        p.Y += dy
                        p.Z += dz
                    Next
                End If
                ' Inner boundary vertices are shifted as well, so a surface with a hole keeps the
                ' hole aligned with its outline.
                If s.VerticiInt IsNot Nothing Then
                    For Each p As Point3D In s.VerticiInt
                        p.X += dx
                        p.Y += dy
                        p.Z += dz
                    Next
                End If
            Case TypeOf o Is Cerchio
                Dim c As Cerchio = CType(o, Cerchio)
                c.Centro.X += dx
                c.Centro.Y += dy
                c.Centro.Z += dz
            Case TypeOf o Is Testo
                Dim t As Testo = CType(o, Testo)
                t.Posizione.X += dx
                t.Posizione.Y += dy
                t.Posizione.Z += dz
            Case TypeOf o Is Immagine
                Dim i As Immagine = CType(o, Immagine)
                i.Posizione.X += dx
                i.Posizione.Y += dy
                i.Posizione.Z += dz
            Case TypeOf o Is Quota
                ' Quota is moved through its own Trasla instead of having its fields changed here.
                o.Trasla(dx, dy, dz)
            Case TypeOf o Is Arco
                Dim a As Arco = CType(o, Arco)
                a.Centro.X += dx
                a.Centro.Y += dy
                a.Centro.Z += dz
                ' Start and end points move together with the centre, so the arc keeps its radius
                ' and angles. Moving only the centre would leave the endpoints off the circle.
                a.PuntoInizio.X += dx
                a.PuntoInizio.Y += dy
                a.PuntoInizio.Z += dz
                a.PuntoFine.X += dx
                a.PuntoFine.Y += dy
                a.PuntoFine.Z += dz
            Case TypeOf o Is Cubo
                Dim c As Cubo = CType(o, Cubo)
                c.Posizione.X += dx
                c.Posizione.Y += dy
                c.Posizione.Z += dz
            Case TypeOf o Is Sfera
                Dim s As Sfera = CType(o, Sfera)
                s.Centro.X += dx
                s.Centro.Y += dy
                s.Centro.Z += dz
            Case TypeOf o Is Cilindro
                Dim c As Cilindro = CType(o, Cilindro)
                c.Punto1.X += dx
                c.Punto1.Y += dy
                c.Punto1.Z += dz
                c.Punto2.X += dx
                c.Punto2.Y += dy
                c.Punto2.Z += dz
            Case TypeOf o Is Piramide
                Dim p As Piramide = CType(o, Piramide)
                p.CentroBase.X += dx
                p.CentroBase.Y += dy
                p.CentroBase.Z += dz
                p.Vertice.X += dx
                p.Vertice.Y += dy
                p.Vertice.Z += dz
            Case TypeOf o Is Parallelepipedo
                Dim c As Parallelepipedo = CType(o, Parallelepipedo)
                c.Posizione.X += dx
                c.Posizione.Y += dy
                c.Posizione.Z += dz
            Case TypeOf o Is Cono
                Dim c As Cono = CType(o, Cono)
                c.CentroBase.X += dx
                c.CentroBase.Y += dy
                c.CentroBase.Z += dz
                c.Vertice.X += dx
                c.Vertice.Y += dy
                c.Vertice.Z += dz
            Case TypeOf o Is Poliedro
                Dim p As Poliedro = CType(o, Poliedro)
                If p.Vertici IsNot Nothing Then
                    For Each v As Point3D In p.Vertici
                        v.X += dx
                        v.Y += dy
                        v.Z += dz
                    Next
                End If
            Case TypeOf o Is OggettoComposto
                Dim c As OggettoComposto = CType(o, OggettoComposto)
                ' The composite's own centre is moved here, while its children are moved by
                ' StiraOggettiSelezionati_Core, called with a fresh set of them and False as the
                ' last argument.
                c.Centro.X += dx
                c.Centro.Y += dy
                c.Centro.Z += dz
                If c.Figli IsNot Nothing AndAlso c.Figli.Count > 0 Then
                    StiraOggettiSelezionati_Core(New HashSet(Of IOggettoDraw)(c.Figli), dx, dy, dz, False)
                End If
            Case Else
                ' Unhandled types are reported and left where they are.
                MsgBox("Comando: Stira Oggetti Selezionati" & vbCrLf & "Tipo non gestito: " & o.GetType.Name, MsgBoxStyle.Information, "Stira")
        End Select
    End Sub
#End Region
#Region "Esplodi oggetti selezionati"
    ''' <summary>
    ''' Entry point of the explode command; a null or empty selection returns at once. During an
    ''' undo/redo replay the core runs without recording. Otherwise BeginRigo("Esplodi") is called
    ''' first and the core records undo entries.
    ''' </summary>
    Public Sub EsplodiOggettiSelezionati()
        If OggettiSelezionati Is Nothing OrElse OggettiSelezionati.Count = 0 Then
            Exit Sub
        End If
        If UndoRedoInCorso = True Then
            EsplodiOggettiSelezionatiCore(False)
            Exit Sub
        Else
            BeginRigo("Esplodi")
            EsplodiOggettiSelezionatiCore(True)
        End If
    End Sub
    Private Sub EsplodiOggettiSelezionatiCore(registraUndo As Boolean)
        ' nuoviDraw collects every object the explosion creates, and tempEsplodi every original
        ' that is removed. Both feed the undo records written after the loop.
        Dim nuoviDraw As New HashSet(Of IOggettoDraw)
        Dim tempEsplodi As New List(Of IOggettoDraw)
        ' Snapshot perché durante il ciclo modifico OggettiSelezionati (no foreach diretto)
        Dim nomiSetPoliedri As HashSet(Of String) = New HashSet(Of String)(
            (From o In Poliedri Select o.Descrizione),
            StringComparer.OrdinalIgnoreCase)
        ' Both name sets are built once before the loop, from the Descrizione of Poliedri and
        ' OggettiComposti compared case-insensitively, and are passed to every InserisciInMemoria
        ' call.
        Dim nomiSetComposti As HashSet(Of String) = New HashSet(Of String)(
            (From o In OggettiComposti Select o.Descrizione),
            StringComparer.OrdinalIgnoreCase)
        For Each obj In OggettiSelezionati.ToList()
            If obj Is Nothing Then Continue For
            Select Case True
                Case TypeOf obj Is Polilinea
                    Dim pl = CType(obj, Polilinea)
                    If pl.Punti Is Nothing OrElse pl.Punti.Count < 2 Then Continue For
                    For i As Integer = 0 To pl.Punti.Count - 2
                        Dim p1 = pl.Punti(i)
                        Dim p2 = pl.Punti(i + 1)
                        ' Crea nuova linea indipendente (no riferimento condiviso)
                        Dim l As New Linea With {
                        .Punto1 = New Point3D(p1.X, p1.Y, p1.Z),
                        .Punto2 = New Point3D(p2.X, p2.Y, p2.Z),
                        .ColoreRifObj = pl.ColoreRifObj,
                        .Spessore = pl.Spessore,
                        .TipoTratteggio = pl.TipoTratteggio,
                        .IdOggettoPadre = -1,
                        .Hide = pl.Hide
                    }
                        ' Each new line goes into memory before the database, the same order every
                        ' branch uses.
                        InserisciInMemoria(l, nomiSetPoliedri, nomiSetComposti)
                        ' DB: inserisci come root (padre=-1), il suo ID viene impostato dentro
                        DB_AggiungiOggetto(l, -1)
                        nuoviDraw.Add(l)
                    Next
                    ' The original is queued for the undo record and then removed from memory
                    ' before it is deleted from the database.
                    tempEsplodi.Add(pl)
                    ' RimuoviDaMemoria: registra delete nell'undo (figli orfani, padre ancora collegato)
                    RimuoviDaMemoria(pl)
                    ' Poi rimuovi dal DB con cascata (padre + figli orfani)
                    DB_EliminaOggetto(pl, Nothing)
                Case TypeOf obj Is Curva
                    Dim c = CType(obj, Curva)
                    ' The curve is exploded along the list returned by its Vertici() method, one
                    ' line per consecutive pair. Its SpessoreLinea and TipoLinea become the line's
                    ' Spessore and TipoTratteggio.
                    Dim vertici = c.Vertici()
                    If vertici Is Nothing OrElse vertici.Count < 2 Then Continue For
                    For i As Integer = 0 To vertici.Count - 2
                        Dim p1 = vertici(i)
                        Dim p2 = vertici(i + 1)
                        Dim l As New Linea With {
                        .Punto1 = New Point3D(p1.X, p1.Y, p1.Z),
                        .Punto2 = New Point3D(p2.X, p2.Y, p2.Z),
                        .ColoreRifObj = c.ColoreRifObj,
                        .Spessore = c.SpessoreLinea,
                        .TipoTratteggio = c.TipoLinea,
                        .IdOggettoPadre = -1,
                        .Hide = c.Hide
                    }
                        InserisciInMemoria(l, nomiSetPoliedri, nomiSetComposti)
                        ' DB: inserisci come root (padre=-1), il suo ID viene impostato dentro
                        DB_AggiungiOggetto(l, -1)
                        nuoviDraw.Add(l)
                    Next
                    tempEsplodi.Add(c)
                    ' RimuoviDaMemoria: registra delete nell'undo (figli orfani, padre ancora collegato)
                    RimuoviDaMemoria(c)
                    ' Poi rimuovi dal DB con cascata (padre + figli orfani)
                    DB_EliminaOggetto(c, Nothing)
                Case TypeOf obj Is Superficie
                    Dim s = CType(obj, Superficie)
                    ' The outer boundary becomes a closed linear polyline, because vertex 0 is
                    ' appended again at the end: 3 vertices give 4 points and 3 segments.
                    If s.Vertici IsNot Nothing AndAlso s.Vertici.Count >= 2 Then
                        Dim pl As New Polilinea With {
                        .Punti = New List(Of Point3D),
                        .IdOggettoPadre = -1,
                        .ColoreRifObj = s.ColoreRifObj,
                        .Spessore = s.SpessoreLinea,
                        .TipoTratteggio = s.TipoLinea,
                        .Hide = s.Hide,
                        .Raccordo = "Lineare"
                    }
                        For Each p In s.Vertici
                            pl.Punti.Add(New Point3D(p.X, p.Y, p.Z))
                        Next
                        pl.Punti.Add(New Point3D(s.Vertici(0).X, s.Vertici(0).Y, s.Vertici(0).Z))
                        InserisciInMemoria(pl, nomiSetPoliedri, nomiSetComposti)
                        ' DB: inserisci come root (padre=-1), il suo ID viene impostato dentro
                        DB_AggiungiOggetto(pl, -1)
                        nuoviDraw.Add(pl)
                    End If
                    ' The inner boundary, when it has at least 2 points, becomes a second,
                    ' separate closed polyline built the same way.
                    If s.VerticiInt IsNot Nothing AndAlso s.VerticiInt.Count >= 2 Then
                        Dim pl As New Polilinea With {
                        .Punti = New List(Of Point3D),
                        .IdOggettoPadre = -1,
                        .ColoreRifObj = s.ColoreRifObj,
                        .Spessore = s.SpessoreLinea,
                        .TipoTratteggio = s.TipoLinea,
                        .Hide = s.Hide,
                        .Raccordo = "Lineare"
                    }
                        For Each p In s.VerticiInt
                            pl.Punti.Add(New Point3D(p.X, p.Y, p.Z))
                        Next
                        pl.Punti.Add(New Point3D(s.VerticiInt(0).X, s.VerticiInt(0).Y, s.VerticiInt(0).Z))
                        InserisciInMemoria(pl, nomiSetPoliedri, nomiSetComposti)
                        ' DB: inserisci come root (padre=-1), il suo ID viene impostato dentro
                        DB_AggiungiOggetto(pl, -1)
                        nuoviDraw.Add(pl)
                    End If
                    ' The surface is removed even when neither boundary had 2 points, in which
                    ' case nothing replaces it.
                    tempEsplodi.Add(s)
                    ' RimuoviDaMemoria: registra delete nell'undo (figli orfani, padre ancora collegato)
                    RimuoviDaMemoria(s)
                    ' Poi rimuovi dal DB con cascata (padre + figli orfani)
                    DB_EliminaOggetto(s, Nothing)
                Case TypeOf obj Is Quota
                    Dim q = CType(obj, Quota)
                    ' The dimension is removed only when CreaOggettiElementariQuota returns at
                    ' least one object; otherwise it stays selected and unchanged.
                    Dim oggetti = q.CreaOggettiElementariQuota()
                    If oggetti IsNot Nothing AndAlso oggetti.Count > 0 Then
                        For Each o In oggetti
                            InserisciInMemoria(o, nomiSetPoliedri, nomiSetComposti)
                            DB_AggiungiOggetto(o, -1)
                            nuoviDraw.Add(o)
                        Next
                        tempEsplodi.Add(q)
                        ' RimuoviDaMemoria: registra delete nell'undo (figli orfani, padre ancora collegato)
                        RimuoviDaMemoria(q)
                        ' Poi rimuovi dal DB con cascata (padre + figli orfani)
                        DB_EliminaOggetto(q, Nothing)
                    End If
                Case TypeOf obj Is Cilindro
                    Dim c = CType(obj, Cilindro)
                    ' Each generated face becomes a standalone Superficie that carries the face's
                    ' own hatch, border colour, thickness, fill and image, while Hide comes from
                    ' the cylinder. Faces with fewer than 3 points are skipped.
                    Dim facce = c.GeneraFacce(-1)
                    If facce IsNot Nothing AndAlso facce.Count > 0 Then
                        For Each f In facce
                            If f Is Nothing OrElse f.Punti3D Is Nothing OrElse f.Punti3D.Length < 3 Then Continue For
                            Dim s As New Superficie With {
                        .IdOggettoPadre = -1,
                        .TipoLinea = f.TipoTratteggio,
                        .ColoreRifObj = f.ColBordo,
                        .SpessoreLinea = f.Spessore,
                        .Campitura = f.Campitura,
                        .Immagine = f.fileImmagine,
                        .ColoreRiempimento = f.Colore,
                        .Hide = c.Hide,
                        .Vertici = New List(Of Point3D)
                            }
                            For Each p In f.Punti3D
                                s.Vertici.Add(New Point3D(p.X, p.Y, p.Z))
                            Next
                            InserisciInMemoria(s, nomiSetPoliedri, nomiSetComposti)
                            ' DB: inserisci come root (padre=-1), il suo ID viene impostato dentro
                            DB_AggiungiOggetto(s, -1)
                            nuoviDraw.Add(s)
                        Next
                        ' The cylinder is removed whenever GeneraFacce returned faces, even if
                        ' every face was skipped.
                        tempEsplodi.Add(c)
                        ' RimuoviDaMemoria: registra delete nell'undo (figli orfani, padre ancora collegato)
                        RimuoviDaMemoria(c)
                        ' Poi rimuovi dal DB con cascata (padre + figli orfani)
                        DB_EliminaOggetto(c, Nothing)
                    End If
                Case TypeOf obj Is Poliedro
                    Dim p = CType(obj, Poliedro)
                    If p.Facce IsNot Nothing AndAlso p.Vertici IsNot Nothing Then
                        ' Facce holds 1-based indices into Vertici, hence esIdx - 1, and indices
                        ' out of range are dropped. With 4 vertices, a face {1, 2, 5} keeps only 2
                        ' points and is skipped.
                        For Each facciaIdx In p.Facce
                            If facciaIdx Is Nothing OrElse facciaIdx.Length < 3 Then Continue For
                            Dim verticiFaccia As New List(Of Point3D)
                            For Each esIdx In facciaIdx
                                Dim i = esIdx - 1
                                If i >= 0 AndAlso i < p.Vertici.Count Then
                                    Dim v = p.Vertici(i)
                                    verticiFaccia.Add(New Point3D(v.X, v.Y, v.Z))
                                End If
                            Next
                            If verticiFaccia.Count < 3 Then Continue For
                            ' The colours take new roles: the polyhedron's ColoreLinea becomes the
                            ' edge colour, and its ColoreRifObj becomes the fill colour.
                            Dim s As New Superficie With {
                        .Vertici = verticiFaccia,
                        .TipoLinea = p.TipoLinea,
                        .ColoreRifObj = p.ColoreLinea,
                        .SpessoreLinea = p.SpessoreLinea,
                        .ColoreRiempimento = p.ColoreRifObj,
                        .Campitura = p.Campitura,
                        .Immagine = p.Immagine,
                        .IdOggettoPadre = -1,
                        .Hide = p.Hide
                    }
                            InserisciInMemoria(s, nomiSetPoliedri, nomiSetComposti)
                            ' DB: inserisci come root (padre=-1), il suo ID viene impostato dentro
                            DB_AggiungiOggetto(s, -1)
                            nuoviDraw.Add(s)
                        Next
                        ' The polyhedron is removed whenever Facce and Vertici are set, even if no
                        ' face produced a surface.
                        tempEsplodi.Add(p)
                        ' RimuoviDaMemoria: registra delete nell'undo (figli orfani, padre ancora collegato)
                        RimuoviDaMemoria(p)
                        ' Poi rimuovi dal DB con cascata (padre + figli orfani)
                        DB_EliminaOggetto(p, Nothing)
                    End If
                Case TypeOf obj Is OggettoComposto
                    Dim c = CType(obj, OggettoComposto)
                    ' Children are not copied: the same objects survive as root objects. That is
                    ' why they are recorded as modified rather than created, and why they never
                    ' enter nuoviDraw.
                    If c.Figli IsNot Nothing AndAlso c.Figli.Count > 0 Then
                        ' UNDO: registra stati anteOp PRIMA di modificare i figli
                        If registraUndo = True Then
                            For Each f In c.Figli
                                If f Is Nothing Then Continue For
                                AddModifiedAnte(f)  ' registra stato anteOp (figlio ancora col padre)
                            Next
                        End If
                        ' Sgancia i figli dal padre
                        For Each figlio In c.Figli
                            If figlio Is Nothing Then Continue For
                            ' A parent of -1 makes each child a root object, the same parent value
                            ' the new objects of the other branches get.
                            figlio.IdOggettoPadre = -1
                        Next
                        For Each oo In c.Figli
                            If oo Is Nothing Then Continue For
                            ' Each detached child is written to the command history with its ID
                            ' and its parent, which is already -1 at this point.
                            ScriviComandoStorico(vbCrLf + $"Figlio {oo.GetType.Name} ID={oo.ID} Padre={oo.IdOggettoPadre}" + vbCrLf, Nothing)
                        Next
                        ' DB: Aggiorna IdOggettoPadre = -1 nel DB per tutti i figli
                        Dim h As New HashSet(Of IOggettoDraw)(c.Figli, ReferenceEqualityComparer.Instance)
                        ' The set uses ReferenceEqualityComparer, so every child instance is kept
                        ' even if two children compare equal by value. The whole set is written to
                        ' the database in one call.
                        DB_ModificaOggettiSelezionati(h)
                        ' UNDO: registra stati postOp dopo la modifica
                        If registraUndo = True Then
                            For Each f In c.Figli
                                If f Is Nothing Then Continue For
                                AddModifiedPost(f)
                            Next
                        End If
                    End If
                    ' The composite itself is removed whether or not it had children.
                    tempEsplodi.Add(c)
                    ' RimuoviDaMemoria: registra delete nell'undo (figli orfani, padre ancora collegato)
                    RimuoviDaMemoria(c)
                    ' Poi rimuovi dal DB con cascata (padre + figli orfani)
                    DB_EliminaOggetto(c, Nothing)
                Case Else
                    ' Unhandled types are reported and stay in the selection unchanged.
                    MsgBox("Comando: Esplodi" & vbCrLf & "Tipo non gestito: " & obj.GetType.Name, MsgBoxStyle.Information, "Esplodi")
            End Select
        Next
        ' Undo records are written after the whole loop: one deletion for each removed original,
        ' then one creation for each new object.
        If registraUndo = True Then
            ' UNDO: registra TUTTI gli oggetti esplosi come cancellati
            For Each esp In tempEsplodi
                If esp Is Nothing Then Continue For
                If TypeOf esp Is OggettoComposto Then
                    Dim c = CType(esp, OggettoComposto)
                    ' Figli is emptied only while the deletion is recorded, so the saved composite
                    ' does not carry the children already recorded as modified. It is restored
                    ' right after.
                    Dim saveFigli = c.Figli
                    c.Figli = New List(Of IOggettoDraw)
                    AddDeletedAnte(c)
                    c.Figli = saveFigli
                Else
                    AddDeletedAnte(esp)
                End If
            Next
            For Each o In nuoviDraw
                If o Is Nothing Then Continue For
                AddCreatedPost(o)
            Next
        End If
    End Sub
#End Region
End Module

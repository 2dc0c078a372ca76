' Extrudes drawing objects along a translation vector (dx, dy, dz). A line becomes a single
' surface; a polyline, surface, circle or arc becomes a polyhedron; a circle can also become a
' cylinder. Each public method records the undo "ante" state unless UndoRedoInCorso is set, then
' calls a private core. The core builds side faces with AddSupEstrudi, turns them into a
' polyhedron with TrasformaSuperficiSelezionateInPoliedro, adds the result to the in-memory list
' and the database, and then deletes, copies or moves the source according to CmdSource. Objects
' the core creates come back through ByRef parameters so the wrapper can record them with
' AddCreatedPost after every change is done.
Imports System.Windows.Forms
Imports TORSALIN.ModXDraw_D3D
Imports System.Drawing
Imports System.Drawing.Drawing2D
Imports System.Drawing.Text
Imports System.Data.SQLite
Imports System.Drawing.Imaging
Imports System.Runtime.InteropServices.ComTypes

Partial Module ModD3d25

#Region "  --- FUNZIONI DI SUPPORTO PRIVATE  ---"

    ''' <summary>
    ''' Builds one side face as a quadrilateral from a segment A-B and its translated copy A1-B1.
    ''' The vertex order A, B, B1, A1 walks along the base edge and back along the top edge, so the
    ''' outline never crosses itself. The face is only returned; callers decide whether it goes into
    ''' Superfici, into the database or only into a polyhedron.
    ''' </summary>
    Private Function AddSupEstrudi(A As Point3D, B As Point3D, A1 As Point3D, B1 As Point3D, ColRiemp As Color, ColLin As Color, SpesLin As Single, TipoLin As String) As Superficie
        Dim supCreate As New Superficie With {
        .Vertici = New List(Of Point3D) From {A, B, B1, A1},
        .ColoreRiempimento = ColRiemp,
        .ColoreRifObj = ColLin,
        .SpessoreLinea = SpesLin,
        .TipoLinea = TipoLin
    }
        Return supCreate
    End Function

#End Region


#Region "  --- MODIFICHE + UNDO/REDO  ---"

#Region "  --- ESTRUDI LINEA IN SUPERFICIE  ---"

    ''' <summary>
    ''' Sweeps one line into one rectangular surface. CmdSource then decides what happens to the
    ''' line: it is deleted, copied to the far edge of the surface, moved there, or, for any other
    ''' value, left as it is.
    ''' </summary>
    Public Sub EstrudiLineaInSuperficie(l As Linea, dx As Single, dy As Single, dz As Single, Optional CmdSource As String = "", Optional ouNames As HashSet(Of String) = Nothing, Optional ocNames As HashSet(Of String) = Nothing)

        If l Is Nothing Then Return

        '======= UNDO/REDO INIT BLOCK =======
        If Not UndoRedoInCorso Then
            ' The "ante" snapshot is taken only for delete and move, because those change an
            ' existing object; copies are new objects and are recorded afterwards.
            Select Case CmdSource
                Case "Cancella", "Delete"
                    ' This must come before Linee.Remove further down, so that undo captures the
                    ' line while it still exists.
                    AddDeletedAnte(l)
                Case "Sposta", "Move"
                    AddModifiedAnte(l)
            End Select
        End If
        '=====================================

        '--- Coordinate ---
        Dim p1 As Point3D = l.Punto1
        Dim p2 As Point3D = l.Punto2
        ' Example: Punto1 (0,0,0) with dx=0, dy=0, dz=5 gives (0,0,5), so a horizontal line
        ' becomes a vertical rectangle 5 units tall.
        Dim p1Dest As New Point3D(p1.X + dx, p1.Y + dy, p1.Z + dz)
        Dim p2Dest As New Point3D(p2.X + dx, p2.Y + dy, p2.Z + dz)

        '--- Crea superficie derivata ---
        Dim supCreated As Superficie = AddSupEstrudi(p1, p2, p1Dest, p2Dest, l.ColoreRifObj, l.ColoreRifObj, l.Spessore, l.TipoTratteggio)

        ' The surface takes the line colour for both fill and outline. It is stored for every
        ' CmdSource, including the empty default, in which case the line itself is left untouched.
        Superfici.Add(supCreated)
        DB_AggiungiSuperficie(supCreated)

        '======= UNDO/REDO POST BLOCK =======
        If Not UndoRedoInCorso Then
            ' The new surface is recorded as created whatever CmdSource is, so undo can remove it
            ' separately from the change to the source line.
            AddCreatedPost(supCreated)
        End If
        '=====================================

        '--- Gestione comando sorgente ---
        Select Case CmdSource
            Case "Cancella", "Delete"
                ' Removing the line here is safe for the surface, because p1 and p2 were read
                ' earlier and are already held in its vertices.
                Linee.Remove(l)
                DB_EliminaLinea(l.ID)

            ' "F&C" is handled here like a plain copy. The copy is translated by the same vector,
            ' so it lies on the far edge of the new surface.
            Case "Copia", "Copy", "F&C"
                '--- Crea copia della linea ---
                Dim lineaCopy = l.CopiaTraslata(dx, dy, dz, ouNames, ocNames)

                If lineaCopy IsNot Nothing Then
                    Linee.Add(lineaCopy)
                    DB_AggiungiLinea(lineaCopy)
                    If Not UndoRedoInCorso Then
                        AddCreatedPost(lineaCopy)
                    End If
                End If

            Case "Sposta", "Move"
                ' Move reuses the destination points computed above, so the line ends up exactly
                ' on the translated edge of the surface.
                l.Punto1 = p1Dest
                l.Punto2 = p2Dest

                'aggiorna nel database
                DB_ModificaLinea(l)

                '======= UNDO/REDO POST BLOCK =======
                If Not UndoRedoInCorso Then
                    AddModifiedPost(l)
                End If
                '=====================================


        End Select

    End Sub

#End Region

#Region "  --- ESTRUDI LINEE CONNESSE IN POLIEDRO   ---"

    ''' <summary>
    ''' Wrapper for polyline extrusion. The core reports back the polyhedron and any copy it
    ''' creates, and this method records them for undo once the core returns.
    ''' </summary>
    Public Sub EstrudiPoliLineaInPoliedro(pl As Polilinea, dx As Single, dy As Single, dz As Single, Optional CmdSource As String = "", Optional ouNames As HashSet(Of String) = Nothing, Optional ocNames As HashSet(Of String) = Nothing)

        If pl Is Nothing Then Return

        '======= UNDO/REDO INIT BLOCK =======
        If Not UndoRedoInCorso Then
            Select Case CmdSource
                Case "Sposta", "Move"
                    AddModifiedAnte(pl)
                Case "Cancella", "Delete"
                    AddDeletedAnte(pl)
            End Select
        End If
        '=====================================

        ' --- Variabili per raccogliere oggetti creati ---
        Dim polCreato As Poliedro = Nothing
        Dim lineaCopy As Polilinea = Nothing

        ' --- Chiama core centralizzato ---
        EstrudiPoliLineaInPoliedro_Core(pl, dx, dy, dz, CmdSource, ouNames, ocNames, polCreato, lineaCopy)

        ' --- POST BLOCK UNDO/REDO ---
        If Not UndoRedoInCorso Then
            If polCreato IsNot Nothing Then AddCreatedPost(polCreato)
            If lineaCopy IsNot Nothing Then AddCreatedPost(lineaCopy)
            ' Only a move needs a "post" snapshot to pair with its "ante". After a delete the
            ' object no longer exists, so there is nothing to capture.
            If CmdSource = "Sposta" OrElse CmdSource = "Move" Then AddModifiedPost(pl)
        End If

    End Sub

    ''' <summary>
    ''' Creates one face for each pair of consecutive points, so 4 points give 3 faces. No face
    ''' joins the last point back to the first. Both ByRef outputs are reset first, so the caller
    ''' sees Nothing whenever nothing was created.
    ''' </summary>
    Private Sub EstrudiPoliLineaInPoliedro_Core(pl As Polilinea, dx As Single, dy As Single, dz As Single, CmdSource As String, ouNames As HashSet(Of String), ocNames As HashSet(Of String), ByRef polCreato As Poliedro, ByRef copiaPl As Polilinea)

        polCreato = Nothing
        copiaPl = Nothing

        Dim pts = pl.Punti
        ' With fewer than two points there is no segment to sweep, so the method returns without
        ' creating or changing anything.
        If pts Is Nothing OrElse pts.Count < 2 Then Return

        ' --- Crea superfici laterali ---
        Dim facce As New HashSet(Of IOggettoDraw)
        ' Each segment keeps the polyline colour, thickness and dash type, so the side walls look
        ' like the source line.
        For i = 0 To pts.Count - 2
            Dim p1 = pts(i)
            Dim p2 = pts(i + 1)

            Dim p1Dest As New Point3D(p1.X + dx, p1.Y + dy, p1.Z + dz)
            Dim p2Dest As New Point3D(p2.X + dx, p2.Y + dy, p2.Z + dz)

            Dim sup = AddSupEstrudi(p1, p2, p1Dest, p2Dest, pl.ColoreRifObj, pl.ColoreRifObj, pl.Spessore, pl.TipoTratteggio)

            facce.Add(sup)
        Next

        ' --- Crea poliedro ---
        Dim pol = TrasformaSuperficiSelezionateInPoliedro(facce)
        ' If the conversion returns Nothing, no polyhedron is stored. The CmdSource action below
        ' still runs on the polyline.
        If pol IsNot Nothing Then
            ' The polyhedron takes over the source's parent, drawing order and visibility, so it
            ' appears where the polyline did.
            pol.IdOggettoPadre = pl.IdOggettoPadre
            pol.ZOrder = pl.ZOrder
            pol.Hide = pl.Hide
            Poliedri.Add(pol)
            DB_AggiungiPoliedro(pol)
            polCreato = pol
        End If

        ' --- Eseguo le altre modifiche in base a CmdSource ---
        Select Case CmdSource

            Case "Cancella", "Delete"
                Polilinee.Remove(pl)
                DB_EliminaPolilinea(pl.ID)

            Case "Copia", "Copy", "F&C"
                ' Crea copia della polilinea
                Dim temp = pl.CopiaTraslata(dx, dy, dz, ouNames, ocNames)

                ' TypeOf is False for Nothing as well as for any other type, so a failed or
                ' unexpected copy is simply skipped.
                If TypeOf temp Is Polilinea Then
                    Dim copy As Polilinea = CType(temp, Polilinea)
                    Polilinee.Add(copy)
                    DB_AggiungiPolilinea(copy)

                    ' Solo impostazione fuori (non AddCreatedPost)
                    copiaPl = copy
                End If

            Case "Sposta", "Move"
                ' Sposta la polilinea originale
                pl.Trasla(dx, dy, dz)
                DB_ModificaPolilinea(pl)

        End Select

    End Sub

#End Region

#Region "  --- ESTRUDI SUPERFICIE IN POLIEDRO   ---"

    ''' <summary>
    ''' Extrudes a closed face into a solid. For "F&amp;C" the "ante" snapshot records a deletion,
    ''' because the core removes the source surface in that case.
    ''' </summary>
    Public Sub EstrudiSuperficieInPoliedro(sup As Superficie, dx As Single, dy As Single, dz As Single, Optional CmdSource As String = "", Optional ouNames As HashSet(Of String) = Nothing, Optional ocNames As HashSet(Of String) = Nothing)

        ' At least three vertices are needed to enclose an area; anything less is ignored before
        ' undo state is touched.
        If sup Is Nothing OrElse sup.Vertici Is Nothing OrElse sup.Vertici.Count < 3 Then Return

        ' --- PRE BLOCK UNDO/REDO ---
        If Not UndoRedoInCorso Then
            Select Case CmdSource
                Case "Cancella", "Delete", "F&C"
                    AddDeletedAnte(sup)
                Case "Sposta", "Move"
                    AddModifiedAnte(sup)
            End Select
        End If

        ' --- Variabili per raccogliere oggetti creati ---
        Dim polCreated As Poliedro = Nothing
        Dim supCopyCreated As Superficie = Nothing

        ' --- Chiama core centralizzato ---
        EstrudiSuperficieInPoliedro_Core(sup, dx, dy, dz, CmdSource, ouNames, ocNames, polCreated, supCopyCreated)

        ' --- POST BLOCK UNDO/REDO ---
        If Not UndoRedoInCorso Then
            If polCreated IsNot Nothing Then AddCreatedPost(polCreated)
            If supCopyCreated IsNot Nothing Then AddCreatedPost(supCopyCreated)

            ' --- Aggiungi AddModifiedPost solo per "Move" ---
            If CmdSource = "Sposta" OrElse CmdSource = "Move" Then AddModifiedPost(sup)
        End If

    End Sub

    Private Sub EstrudiSuperficieInPoliedro_Core(sup As Superficie, dx As Single, dy As Single, dz As Single, CmdSource As String, ouNames As HashSet(Of String), ocNames As HashSet(Of String), ByRef polCreated As Poliedro, ByRef supCopyCreated As Superficie)

        polCreated = Nothing
        supCopyCreated = Nothing

        Dim pts = sup.Vertici
        ' Coordinates within 0.00001 on every axis count as the same point.
        Dim tolerance As Double = 0.00001

        ' --- Gestione vertici duplicati ---
        Dim firstPt = pts(0)
        Dim lastPt = pts(pts.Count - 1)
        ' The outline counts as closed when its last vertex repeats the first. In that case the
        ' main loop already produces the face that returns to the start.
        Dim isClosed As Boolean = (Math.Abs(firstPt.X - lastPt.X) < tolerance AndAlso
                                Math.Abs(firstPt.Y - lastPt.Y) < tolerance AndAlso
                                Math.Abs(firstPt.Z - lastPt.Z) < tolerance)

        ' --- Rimuove vertice finale duplicato ---
        Dim uniquePts = pts.ToList()
        ' uniquePts is used only to count distinct vertices; the faces below are still built from
        ' pts. Example: a square stored as 5 points with the first repeated at the end has 4
        ' distinct vertices and passes, while A,B,A has 2 and is rejected.
        If uniquePts.Count > 1 Then
            Dim first = uniquePts(0)
            Dim last = uniquePts(uniquePts.Count - 1)
            If Math.Abs(first.X - last.X) < tolerance AndAlso
               Math.Abs(first.Y - last.Y) < tolerance AndAlso
               Math.Abs(first.Z - last.Z) < tolerance Then
                uniquePts.RemoveAt(uniquePts.Count - 1)
            End If
        End If

        If uniquePts.Count < 3 Then Return

        ' --- Crea facce base extrudendo ciascun segmento ---
        Dim facce As New HashSet(Of IOggettoDraw)

        ' Example: an open square of 4 points gives 3 faces here plus 1 closing face below. The
        ' same square stored as 5 closed points gives 4 faces here and no closing face.
        For i = 0 To pts.Count - 2
            Dim p1 = pts(i)
            Dim p2 = pts(i + 1)
            Dim p1Dest As New Point3D(p1.X + dx, p1.Y + dy, p1.Z + dz)
            Dim p2Dest As New Point3D(p2.X + dx, p2.Y + dy, p2.Z + dz)

            Dim supSeg = AddSupEstrudi(p1, p2, p1Dest, p2Dest,
                                    sup.ColoreRiempimento, sup.ColoreRifObj,
                                    sup.SpessoreLinea, sup.TipoLinea)

            ' Hatch and image are copied onto every side face so the walls match the source
            ' surface.
            supSeg.Campitura = sup.Campitura
            supSeg.Immagine = sup.Immagine
            facce.Add(supSeg)
        Next

        ' --- Chiusura se necessario ---
        If Not isClosed Then
            ' Adds the face from the last vertex back to the first, which only an open outline
            ' needs.
            Dim p1 = pts(pts.Count - 1)
            Dim p2 = pts(0)
            Dim p1Dest As New Point3D(p1.X + dx, p1.Y + dy, p1.Z + dz)
            Dim p2Dest As New Point3D(p2.X + dx, p2.Y + dy, p2.Z + dz)

            Dim supSeg = AddSupEstrudi(p1, p2, p1Dest, p2Dest,
                                    sup.ColoreRiempimento, sup.ColoreRifObj,
                                    sup.SpessoreLinea, sup.TipoLinea)

            supSeg.Campitura = sup.Campitura
            supSeg.Immagine = sup.Immagine
            facce.Add(supSeg)
        End If

        ' --- Se F&C: aggiungi superficie originale e copia traslata ---
        If CmdSource = "F&C" Then

            ' 1) Aggiungi la superficie originale al poliedro
            Dim supOriginale As New Superficie With {
                .Vertici = pts.Select(Function(p) New Point3D(p.X, p.Y, p.Z)).ToList(),
                .ColoreRiempimento = sup.ColoreRiempimento,
                .ColoreRifObj = sup.ColoreRifObj,
                .SpessoreLinea = sup.SpessoreLinea,
                .TipoLinea = sup.TipoLinea,
                .Campitura = sup.Campitura,
                .Immagine = sup.Immagine
            }

            ' The bottom cap gets new Point3D instances, so it shares no vertex objects with the
            ' source surface that "F&C" removes later.
            facce.Add(supOriginale)

            ' Crea la copia traslata della superficie
            Dim tempSup As Superficie = CType(sup.CopiaTraslata(dx, dy, dz, ouNames, ocNames), Superficie)

            ' 2) Aggiungi la copia traslata della superficie al poliedro (solo se validata)
            If tempSup IsNot Nothing Then
                ' The translated copy is used only as the top cap of the solid. It is not added to
                ' Superfici or the database.
                facce.Add(tempSup)
            End If

        End If

        ' --- Crea poliedro dalle facce ---
        Dim pol = TrasformaSuperficiSelezionateInPoliedro(facce)
        ' The solid inherits the surface's parent, drawing order and visibility.
        If pol IsNot Nothing Then
            pol.IdOggettoPadre = sup.IdOggettoPadre
            pol.ZOrder = sup.ZOrder
            pol.Hide = sup.Hide
            Poliedri.Add(pol)
            DB_AggiungiPoliedro(pol)
            polCreated = pol
        End If

        ' --- Gestione comando sorgente ---
        Select Case CmdSource
            Case "Cancella", "Delete"
                Superfici.Remove(sup)
                DB_EliminaSuperficie(sup.ID)

            ' Only "Copia"/"Copy" keeps a separate copy of the surface. "F&C" already put its
            ' translated copy inside the polyhedron.
            Case "Copia", "Copy"
                Dim supCopy As Superficie = CType(sup.CopiaTraslata(dx, dy, dz, ouNames, ocNames), Superficie)
                If supCopy IsNot Nothing Then
                    Superfici.Add(supCopy)
                    DB_AggiungiSuperficie(supCopy)
                    ' NO Undo/Redo qui
                    supCopyCreated = supCopy  ' salvo per post block
                End If

            Case "Sposta", "Move"
                sup.Trasla(dx, dy, dz)
                DB_ModificaSuperficie(sup)

            ' For "F&C" the source surface is removed because its shape now lives on as the bottom
            ' face of the polyhedron.
            Case "F&C"
                'gestito direttamente in quanto c'è gia' stata la sostituzione del poliedro
                Superfici.Remove(sup)
                DB_EliminaSuperficie(sup.ID)

        End Select

    End Sub

#End Region

#Region "  --- ESTRUDI CERCHIO IN CILINDRO (sempre verticale)  ---"

    ''' <summary>
    ''' The circle is always consumed, so it is recorded as deleted without checking any command
    ''' source. The cylinder is the only object recorded as created.
    ''' </summary>
    Public Sub EstrudiCerchioInCilindro(C As Cerchio, dx As Single, dy As Single, dz As Single, Optional ouNames As HashSet(Of String) = Nothing, Optional ocNames As HashSet(Of String) = Nothing)

        If C Is Nothing Then Return

        '======= UNDO/REDO INIT BLOCK =======
        If Not UndoRedoInCorso Then
            AddDeletedAnte(C)
        End If
        '=====================================

        ' --- Variabili per raccogliere oggetti creati ---
        Dim cilCreated As Cilindro = Nothing

        ' --- Chiama core centralizzato (non gestisce Copia) ---
        EstrudiCerchioInCilindro_Core(C, dx, dy, dz, cilCreated)

        '======= UNDO/REDO POST BLOCK =======
        If Not UndoRedoInCorso Then
            If cilCreated IsNot Nothing Then AddCreatedPost(cilCreated)
        End If
        '=====================================

    End Sub

    ''' <summary>
    ''' The cylinder axis runs from the circle centre to the centre moved by (dx, dy, dz), and the
    ''' radius is taken from the circle. Both end caps and the outline use the circle's reference
    ''' colour.
    ''' </summary>
    Private Sub EstrudiCerchioInCilindro_Core(C As Cerchio, dx As Single, dy As Single, dz As Single, ByRef cilCreated As Cilindro)

        cilCreated = Nothing

        '--- Crea cilindro verticale ---
        Dim cilindro As New Cilindro With {
        .IdOggettoPadre = C.IdOggettoPadre,
        .ZOrder = C.ZOrder,
        .Hide = C.Hide,
        .Campitura = C.Campitura,
        .Immagine = C.Immagine,
        .Raggio = C.Raggio,
        .ColoreBaseInferiore = C.ColoreRifObj,
        .ColoreBaseSuperiore = C.ColoreRifObj,
        .ColoreRifObj = C.ColoreRifObj,
        .Punto1 = C.Centro,
        .Punto2 = New Point3D(C.Centro.X + dx, C.Centro.Y + dy, C.Centro.Z + dz)
    }

        Cilindri.Add(cilindro)
        DB_AggiungiCilindro(cilindro)

        ' The circle is removed only after the cylinder is stored, and this happens on every call.
        Cerchi.Remove(C)
        DB_EliminaCerchio(C.ID)

        ' --- Salva oggetto creato fuori ---
        cilCreated = cilindro

    End Sub

#End Region

#Region "  --- ESTRUDI CERCHIO IN POLIEDRO  ---"

    ''' <summary>
    ''' Same flow as the polyline wrapper, but the faces are built from a sampled circle perimeter.
    ''' </summary>
    Public Sub EstrudiCerchioInPoliedro(C As Cerchio, dx As Single, dy As Single, dz As Single, Optional CmdSource As String = "", Optional ouNames As HashSet(Of String) = Nothing, Optional ocNames As HashSet(Of String) = Nothing)

        If C Is Nothing Then Return

        '======= UNDO/REDO INIT BLOCK =======
        If Not UndoRedoInCorso Then
            Select Case CmdSource
                Case "Sposta", "Move"
                    AddModifiedAnte(C)
                Case "Cancella", "Delete"
                    AddDeletedAnte(C)
            End Select
        End If
        '=====================================

        ' --- Variabili per raccogliere oggetti creati ---
        Dim polCreato As Poliedro = Nothing
        Dim copiaCerchio As Cerchio = Nothing

        ' --- Chiama core centralizzato ---
        EstrudiCerchioInPoliedro_Core(C, dx, dy, dz, CmdSource, ouNames, ocNames, polCreato, copiaCerchio)

        ' --- POST BLOCK UNDO/REDO ---
        If Not UndoRedoInCorso Then
            If polCreato IsNot Nothing Then AddCreatedPost(polCreato)
            If copiaCerchio IsNot Nothing Then AddCreatedPost(copiaCerchio)
            If CmdSource = "Sposta" OrElse CmdSource = "Move" Then AddModifiedPost(C)
        End If

    End Sub

    ''' <summary>
    ''' Perimetro3D(20) supplies the perimeter points, and one face is built between each
    ''' consecutive pair. No face joins the last point back to the first, so the wall closes only if
    ''' the returned array ends where it starts.
    ''' </summary>
    Private Sub EstrudiCerchioInPoliedro_Core(C As Cerchio, dx As Single, dy As Single, dz As Single, CmdSource As String, ouNames As HashSet(Of String), ocNames As HashSet(Of String), ByRef polCreato As Poliedro, ByRef copiaCerchio As Cerchio)

        polCreato = Nothing
        copiaCerchio = Nothing

        '--- Ottieni perimetro ---
        Dim pts3D = C.Perimetro3D(20)
        ' With fewer than two perimeter points there is nothing to sweep, and the circle is left
        ' unchanged.
        If pts3D Is Nothing OrElse pts3D.Length < 2 Then Return

        '--- Crea superfici laterali ---
        Dim facce As New HashSet(Of IOggettoDraw)
        For i = 0 To pts3D.Length - 2
            Dim p1 = pts3D(i)
            Dim p2 = pts3D(i + 1)
            Dim p1Dest As New Point3D(p1.X + dx, p1.Y + dy, p1.Z + dz)
            Dim p2Dest As New Point3D(p2.X + dx, p2.Y + dy, p2.Z + dz)

            ' Here the fill comes from ColoreRifObj and the outline from ColoreLinea, while the
            ' line and polyline versions use ColoreRifObj for both.
            Dim sup = AddSupEstrudi(p1, p2, p1Dest, p2Dest,
                                C.ColoreRifObj, C.ColoreLinea,
                                C.SpessoreLinea, C.TipoLinea)

            sup.Campitura = C.Campitura
            sup.Immagine = C.Immagine
            facce.Add(sup)
        Next

        '--- Crea poliedro ---
        Dim pol = TrasformaSuperficiSelezionateInPoliedro(facce)
        If pol IsNot Nothing Then
            pol.IdOggettoPadre = C.IdOggettoPadre
            pol.ZOrder = C.ZOrder
            pol.Hide = C.Hide
            Poliedri.Add(pol)
            DB_AggiungiPoliedro(pol)
            polCreato = pol
        End If

        '--- Gestione comando sorgente ---
        Select Case CmdSource
            Case "Cancella", "Delete"
                Cerchi.Remove(C)
                DB_EliminaCerchio(C.ID)

            ' Only "Copia"/"Copy" matches here. An "F&C" value falls through every case and leaves
            ' the circle as it is.
            Case "Copia", "Copy"
                Dim temp = C.CopiaTraslata(dx, dy, dz, ouNames, ocNames)

                If TypeOf temp Is Cerchio Then
                    Dim copy As Cerchio = CType(temp, Cerchio)
                    Cerchi.Add(copy)
                    DB_AggiungiCerchio(copy)

                    copiaCerchio = copy
                End If

            ' The circle is moved in place and its database row is updated from the same object.
            Case "Sposta", "Move"
                C.Trasla(dx, dy, dz)
                DB_ModificaCerchio(C)

        End Select

    End Sub

#End Region

#Region "  --- ESTRUDI ARCO IN POLIEDRO   ---"

    ''' <summary>
    ''' Wrapper for arc extrusion. For "F&amp;C" the "ante" snapshot records a deletion, as in the
    ''' surface version. Any polyhedron or copy the core returns is then recorded as created.
    ''' </summary>
    Public Sub EstrudiArcoInPoliedro(arc As Arco, dx As Single, dy As Single, dz As Single, Optional CmdSource As String = "", Optional ouNames As HashSet(Of String) = Nothing, Optional ocNames As HashSet(Of String) = Nothing)

        If arc Is Nothing Then Return

        '======= UNDO/REDO INIT BLOCK =======
        If Not UndoRedoInCorso Then
            Select Case CmdSource
                Case "Sposta", "Move"
                    AddModifiedAnte(arc)
                Case "Cancella", "Delete", "F&C"
                    AddDeletedAnte(arc)
            End Select
        End If
        '=====================================

        ' --- Variabili per raccogliere oggetti creati ---
        Dim polCreato As Poliedro = Nothing
        Dim copyArc As Arco = Nothing

        ' --- Chiama core unificato ---
        EstrudiArcoInPoliedro_Core(arc, dx, dy, dz, CmdSource, ouNames, ocNames, polCreato, copyArc)

        ' --- POST BLOCK UNDO/REDO ---
        If Not UndoRedoInCorso Then
            If polCreato IsNot Nothing Then AddCreatedPost(polCreato)
            If copyArc IsNot Nothing Then AddCreatedPost(copyArc)

            ' As in the other wrappers, only a move records a "post" snapshot, which completes the
            ' undo pair begun in the init block.
            If CmdSource = "Sposta" OrElse CmdSource = "Move" Then
                AddModifiedPost(arc)
            End If
        End If

    End Sub

#End Region

#End Region

End Module

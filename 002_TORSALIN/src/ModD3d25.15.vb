' Extrudes arcs and curves into polyhedra along an offset (dx, dy, dz), turns a set of surfaces
' into one polyhedron with shared vertices, and writes selected objects as tab-separated text.
' Each extrusion core builds one quad per pair of consecutive points and their translated copies,
' adds cap faces when the command is "F&C", and passes the set to
' TrasformaSuperficiSelezionateInPoliedro. It then adds the result to Poliedri and the database,
' and applies the source command (delete, copy or move) to the original object. The public curve
' entry point records undo/redo state before and after its core call, but only while
' UndoRedoInCorso is false.
Imports System.Data.SQLite
Imports System.Globalization
Imports System.Text
Partial Public Module ModD3d25


    ''' <summary>
    ''' Builds a pie-slice solid from an arc and returns the new polyhedron and any arc copy through
    ''' the ByRef outputs; the outputs are cleared first so an early exit leaves the caller nothing
    ''' to register.
    ''' </summary>
    Private Sub EstrudiArcoInPoliedro_Core(arc As Arco,
                                      dx As Single, dy As Single, dz As Single,
                                      CmdSource As String,
                                      ouNames As HashSet(Of String),
                                      ocNames As HashSet(Of String),
                                      ByRef polCreato As Poliedro,
                                      ByRef copiaArco As Arco)
        polCreato = Nothing
        copiaArco = Nothing

        ' --- 1) Perimetro XY dell'arco ---
        Dim perim As Point3D() = arc.Perimetro3D(20)
        ' Fewer than two perimeter points cannot form a side face, so the routine exits before
        ' creating anything, and the arc is kept even when the command is Delete or "F&C".
        If perim Is Nothing OrElse perim.Length < 2 Then Exit Sub

        ' --- 2) Genera le Superficie2D originali (stessa logica che avevi) ---
        Dim SuperficiOriginali As New HashSet(Of IOggettoDraw)

        ' Facce laterali collegano il perimetro con la versione traslata
        For i As Integer = 0 To perim.Length - 2
            ' For n perimeter points the loop makes n-1 side quads, each joining segment i to i+1
            ' with the same segment shifted by the offset.
            Dim p1 = perim(i)
            Dim p2 = perim(i + 1)
            Dim p3 As New Point3D(p1.X + dx, p1.Y + dy, p1.Z + dz)
            Dim p4 As New Point3D(p2.X + dx, p2.Y + dy, p2.Z + dz)

            Dim s = AddSupEstrudi(p1, p2, p3, p4,
                              arc.ColoreRifObj, arc.ColoreLinea,
                              arc.SpessoreLinea, arc.TipoLinea)
            ' AddSupEstrudi receives only colours, width and line type, so hatch and image are
            ' copied onto each face afterwards.
            s.Campitura = arc.Campitura
            s.Immagine = arc.Immagine
            SuperficiOriginali.Add(s)
        Next

        ' Faccia 1 (centro originale + first perimetro)
        Dim cO As Point3D = arc.Centro
        ' Faces 1 and 2 are the flat walls from the centre to the first and last perimeter points,
        ' which close the sector's sides so the solid is a wedge rather than an open band.
        Dim p1o As Point3D = perim(0)
        Dim p1t As New Point3D(cO.X + dx, cO.Y + dy, cO.Z + dz)
        Dim p1c As New Point3D(p1o.X + dx, p1o.Y + dy, p1o.Z + dz)
        Dim sup1 As Superficie = AddSupEstrudi(cO, p1o, p1t, p1c,
                                           arc.ColoreRifObj, arc.ColoreLinea,
                                           arc.SpessoreLinea, arc.TipoLinea)
        sup1.Campitura = arc.Campitura
        sup1.Immagine = arc.Immagine
        SuperficiOriginali.Add(sup1)

        ' Faccia 2 (ultimo perimetro + centro originale)
        Dim pnO As Point3D = perim(perim.Length - 1)
        Dim cO2 As Point3D = arc.Centro
        Dim pnT As New Point3D(pnO.X + dx, pnO.Y + dy, pnO.Z + dz)
        Dim c2C As New Point3D(cO2.X + dx, cO2.Y + dy, cO2.Z + dz)
        Dim sup2 As Superficie = AddSupEstrudi(pnO, cO2, pnT, c2C,
                                           arc.ColoreRifObj, arc.ColoreLinea,
                                           arc.SpessoreLinea, arc.TipoLinea)
        sup2.Campitura = arc.Campitura
        sup2.Immagine = arc.Immagine
        SuperficiOriginali.Add(sup2)

        ' --- 3) Superfici extra per Fill & Close ---
        If CmdSource = "F&C" Then
            ' Superficie1 centro → perimetro (triangolare)
            Dim s2 As New Superficie With {
            .Vertici = perim.Select(Function(p) New Point3D(p.X, p.Y, p.Z)).ToList(),
            .ColoreRiempimento = arc.ColoreRifObj,
            .ColoreRifObj = arc.ColoreLinea,
            .SpessoreLinea = arc.SpessoreLinea,
            .TipoLinea = arc.TipoLinea,
            .Campitura = arc.Campitura,
            .Immagine = arc.Immagine
        }
            ' The centre is appended after the copied perimeter points, so the cap polygon runs
            ' along the arc and returns through the centre, forming the sector at the original
            ' position.
            s2.Vertici.Add(arc.Centro)
            SuperficiOriginali.Add(s2)

            ' Superficie2 perimetro → perimetro traslato
            Dim s3 As New Superficie With {
            .Vertici = perim.Select(Function(p) New Point3D(p.X + dx, p.Y + dy, p.Z + dz)).ToList(),
            .ColoreRiempimento = arc.ColoreRifObj,
            .ColoreRifObj = arc.ColoreLinea,
            .SpessoreLinea = arc.SpessoreLinea,
            .TipoLinea = arc.TipoLinea,
            .Campitura = arc.Campitura,
            .Immagine = arc.Immagine
        }
            ' Same sector cap shifted by the offset, closing the far end of the wedge.
            s3.Vertici.Add(New Point3D(arc.Centro.X + dx,
                                   arc.Centro.Y + dy,
                                   arc.Centro.Z + dz))
            SuperficiOriginali.Add(s3)
        End If

        ' --- 4) Trasforma in Poliedro e registra ---
        Dim pol = TrasformaSuperficiSelezionateInPoliedro(SuperficiOriginali)
        If pol IsNot Nothing Then
            ' Parent, ZOrder and Hide are taken from the arc so the solid sits at the same place
            ' in the hierarchy and has the same visibility.
            pol.IdOggettoPadre = arc.IdOggettoPadre
            pol.ZOrder = arc.ZOrder
            pol.Hide = arc.Hide
            Poliedri.Add(pol)
            DB_AggiungiPoliedro(pol, -1, Nothing)
            polCreato = pol
        End If

        ' --- 5) Gestione comando originale sull'arco ---
        Select Case CmdSource
            ' "F&C" removes the arc just like Delete, so the filled solid takes its place.
            Case "Cancella", "Delete", "F&C"
                Archi.Remove(arc)
                DB_EliminaArco(arc.ID, Nothing)

            Case "Copia", "Copy"
                ' If the copy is not an Arco, nothing is added and copiaArco stays Nothing, so the
                ' caller records no created copy.
                Dim ac As Arco = TryCast(arc.CopiaTraslata(dx, dy, dz, ouNames, ocNames), Arco)
                If ac IsNot Nothing Then
                    Archi.Add(ac)
                    DB_AggiungiArco(ac, -1, Nothing)
                    copiaArco = ac
                End If

            Case "Sposta", "Move"
                ' Move shifts the arc by the same offset used for the extrusion, so it ends up on
                ' the solid's far face.
                arc.Trasla(dx, dy, dz)
                DB_ModificaArco(arc, Nothing)

            ' An empty command leaves the arc unchanged; any other unmatched string does the same.
            Case ""
        End Select
    End Sub


    ''' <summary>
    ''' Estrude in poliedro e registra Undo/Redo.
    ''' </summary>
    ''' <param name="cu">L'oggetto Curva originale da trasformare in poliedro.</param>
    ''' <param name="dx">Offset sull'asse X per l'estrusione.</param>
    ''' <param name="dy">Offset sull'asse Y per l'estrusione.</param>
    ''' <param name="dz">Offset sull'asse Z per l'estrusione.</param>
    ''' <param name="CmdSource">Comando sorgente ("F&amp;C", "Move", "Delete", ecc.).</param>
    ''' <param name="ouNames">Set opzionale per verifiche su nomi globali.</param>
    ''' <param name="ocNames">Set opzionale per verifiche su nomi locali.</param>
    Public Sub EstrudiCurvaInPoliedro(
        cu As Curva,
        dx As Single, dy As Single, dz As Single,
        Optional CmdSource As String = "",
        Optional ouNames As HashSet(Of String) = Nothing,
        Optional ocNames As HashSet(Of String) = Nothing)

        ' Returns before any undo state is recorded, so a Nothing curve leaves no trace in the
        ' history.
        If cu Is Nothing Then Exit Sub

        ' === UNDO/REDO: stato originale ===
        If Not UndoRedoInCorso Then
            ' The original state is stored before the core changes anything; Copy and the empty
            ' command need no prior state because they leave the curve unchanged.
            Select Case CmdSource
                Case "Sposta", "Move"
                    AddModifiedAnte(cu)
                Case "Cancella", "Delete", "F&C"
                    AddDeletedAnte(cu)
                Case Else
                    ' nessuna azione necessaria
            End Select
        End If

        ' === Logica principale ===
        Dim polCreato As Poliedro = Nothing
        Dim copiaCurva As Curva = Nothing
        EstrudiCurvaInPoliedro_Core(cu, dx, dy, dz, CmdSource, ouNames, ocNames, polCreato, copiaCurva)

        ' === UNDO/REDO: stato finale ===
        If Not UndoRedoInCorso Then
            ' Undo records the new polyhedron and any copy as created objects; a deleted curve
            ' needs only the prior state recorded above.
            If polCreato IsNot Nothing Then AddCreatedPost(polCreato)
            If copiaCurva IsNot Nothing Then AddCreatedPost(copiaCurva)
            ' For Move the post state is read after the core has translated the curve, pairing
            ' with the AddModifiedAnte call made earlier.
            If CmdSource = "Sposta" OrElse CmdSource = "Move" Then AddModifiedPost(cu)
        End If
    End Sub

    ''' <summary>
    ''' Same flow as the arc version, but an open polyline has no centre, so there are no radial
    ''' walls and the caps use only the curve's own vertices.
    ''' </summary>
    Private Sub EstrudiCurvaInPoliedro_Core(cu As Curva,
                                       dx As Single, dy As Single, dz As Single,
                                       CmdSource As String,
                                       ouNames As HashSet(Of String),
                                       ocNames As HashSet(Of String),
                                       ByRef polCreato As Poliedro,
                                       ByRef copiaCurva As Curva)

        polCreato = Nothing
        copiaCurva = Nothing

        ' 1) punti della polilinea in piano XY
        Dim pts As List(Of Point3D) = cu.Vertici()
        ' At least two vertices are needed for one side quad; otherwise nothing is created and the
        ' command is not applied.
        If pts Is Nothing OrElse pts.Count < 2 Then Exit Sub

        ' 2) generiamo le Superficie2D originali
        Dim SuperficiOriginali As New HashSet(Of IOggettoDraw)
        For i = 0 To pts.Count - 2
            Dim p1 = pts(i)
            Dim p2 = pts(i + 1)
            Dim p3 As New Point3D(p1.X + dx, p1.Y + dy, p1.Z + dz)
            Dim p4 As New Point3D(p2.X + dx, p2.Y + dy, p2.Z + dz)
            ' Both colour arguments take the curve's ColoreRifObj, and the faces get no hatch or
            ' image, so TrasformaSuperficiSelezionateInPoliedro falls back to the global defaults
            ' for those.
            SuperficiOriginali.Add(AddSupEstrudi(p1, p2, p3, p4,
                                             cu.ColoreRifObj, cu.ColoreRifObj,
                                             cu.SpessoreLinea, cu.TipoLinea))
        Next

        'aggiunta eventuale faccia di chiusura
        If CmdSource = "F&C" Then
            ' Superficie1 sul perimetro originale
            Dim s2 As New Superficie With {
                .Vertici = pts.Select(Function(p) New Point3D(p.X, p.Y, p.Z)).ToList(),
                .ColoreRiempimento = cu.ColoreRifObj,
                .ColoreRifObj = cu.ColoreRifObj,
                .SpessoreLinea = cu.SpessoreLinea,
                .TipoLinea = cu.TipoLinea
            }
            ' The cap polygon is the vertex list itself; its closing edge runs from the last
            ' vertex back to the first.
            SuperficiOriginali.Add(s2)

            ' Superficie2 sul perimetro traslato
            Dim s3 As New Superficie With {
                .Vertici = pts.Select(Function(p) New Point3D(p.X + dx, p.Y + dy, p.Z + dz)).ToList(),
                .ColoreRiempimento = cu.ColoreRifObj,
                .ColoreRifObj = cu.ColoreRifObj,
                .SpessoreLinea = cu.SpessoreLinea,
                .TipoLinea = cu.TipoLinea
            }
            SuperficiOriginali.Add(s3)
        End If

        ' 3) trasformiamo in poliedro
        Dim pol = TrasformaSuperficiSelezionateInPoliedro(SuperficiOriginali)
        ' When conversion yields Nothing, the Select Case below still runs, so Delete and "F&C"
        ' remove the curve even without a solid.
        If pol IsNot Nothing Then
            ' 4) copiamo padre, zOrder e hide
            pol.IdOggettoPadre = cu.IdOggettoPadre
            pol.ZOrder = cu.ZOrder
            pol.Hide = cu.Hide

            ' 5) update DB e lista Poliedri
            Poliedri.Add(pol)
            DB_AggiungiPoliedro(pol, -1, Nothing)
            polCreato = pol
        End If

        ' 6) gestiamo il comando originale sulla curva
        Select Case CmdSource
            ' As in the arc version, "F&C" consumes the source curve.
            Case "Cancella", "Delete", "F&C"
                Curve.Remove(cu)
                DB_EliminaCurva(cu.ID, Nothing)

            Case "Copia", "Copy"
                Dim cc As Curva = TryCast(cu.CopiaTraslata(dx, dy, dz, ouNames, ocNames), Curva)
                If cc IsNot Nothing Then
                    Curve.Add(cc)
                    DB_AggiungiCurva(cc, -1, Nothing)
                    copiaCurva = cc
                End If

            Case "Sposta", "Move"
                cu.Trasla(dx, dy, dz)
                DB_ModificaCurva(cu, Nothing)

            Case ""
        End Select
    End Sub

    ''' <summary>
    ''' Prende un insieme di Superficie2D già minimale e ne crea un Poliedro puro.
    ''' Raccoglie i vertici in modo che tutte le superfici condividano gli stessi punti.
    ''' </summary>
    Public Function TrasformaSuperficiSelezionateInPoliedro(SuperficiSel As HashSet(Of IOggettoDraw)) As Poliedro
        ' An empty or missing set yields Nothing, and callers then register no polyhedron.
        If SuperficiSel Is Nothing OrElse SuperficiSel.Count = 0 Then
            Return Nothing
        End If

        ' 1) Genera le facce delle sole Superficie2D originali
        Dim facceDaConvertire As New List(Of Faccia3D)
        For Each obj In SuperficiSel
            ' Only Superficie objects contribute faces; anything else in the set is ignored.
            If obj Is Nothing OrElse Not (TypeOf obj Is Superficie) Then Continue For
            Dim facceObj = obj.GeneraFacce(-1)
            If facceObj Is Nothing OrElse facceObj.Count = 0 Then Continue For
            For Each f In facceObj
                ' Faces with fewer than three points cannot bound a polygon and are dropped here.
                If f Is Nothing OrElse f.Punti3D Is Nothing OrElse f.Punti3D.Length < 3 Then Continue For
                facceDaConvertire.Add(f)
            Next
        Next
        If facceDaConvertire.Count = 0 Then Return Nothing

        ' 2) Raccogli i vertici univoci (tolleranza cTolleranza)
        Dim cTolleranza As Double = 0.001
        Dim vertUnivoci As New List(Of Point3D)
        Dim facceIndex As New List(Of Integer())
        Dim dictVert As New Dictionary(Of String, Integer)(StringComparer.Ordinal)

        ' Each coordinate is snapped to the nearest multiple of 0.001 and printed with three
        ' decimals, for example 1.23449 → 1234.49 → 1234 → "1.234", while 1.2346 → 1235 → "1.235".
        ' Points in the same grid cell share one key. Math.Round rounds halves to even, so 1234.5
        ' becomes 1234.
        Dim keyFunc = Function(p As Point3D) $"{Math.Round(p.X / cTolleranza) * cTolleranza:F3}," &
                                         $"{Math.Round(p.Y / cTolleranza) * cTolleranza:F3}," &
                                         $"{Math.Round(p.Z / cTolleranza) * cTolleranza:F3}"

        Dim getIndex As Func(Of Point3D, Integer) =
            Function(p)
                Dim k = keyFunc(p)
                Dim idx As Integer
                ' The first point that falls in a grid cell supplies the stored coordinates; later
                ' points in that cell reuse its index without moving it.
                If Not dictVert.TryGetValue(k, idx) Then
                    idx = vertUnivoci.Count
                    vertUnivoci.Add(New Point3D(p.X, p.Y, p.Z))
                    dictVert(k) = idx
                End If
                ' For example, the third distinct vertex found gets index 3.
                Return idx + 1 ' indici di faccia a base 1, come li legge Poliedro
            End Function

        For Each face In facceDaConvertire
            ' dedupe + conversione in array di int
            Dim idxArr = face.Punti3D.
            Select(getIndex).
            ToArray()
            ' A face that collapses to fewer than three distinct vertices after merging is
            ' skipped, but repeated indices in a kept face stay in the array, so [1,2,2,3] is
            ' stored as it is.
            If idxArr.Distinct().Count() >= 3 Then
                facceIndex.Add(idxArr)
            End If
        Next

        If facceIndex.Count = 0 OrElse vertUnivoci.Count = 0 Then Return Nothing

        ' 3) Metadati presi dalla prima faccia
        Dim f0 = facceDaConvertire(0)
        ' Colour, hatch, image and opacity all come from the first collected face, which depends
        ' on the HashSet's enumeration order; missing values fall back to the DCglobale defaults.
        Dim ColorePoli = If(f0.Colore <> Color.Empty, f0.Colore, DCglobale.ColoreFacceLaterali)
        Dim CampituraPoli = If(Not String.IsNullOrEmpty(f0.Campitura), f0.Campitura, DCglobale.CampituraOggetti)
        Dim ImmaginePoli = If(Not String.IsNullOrEmpty(f0.fileImmagine), f0.fileImmagine, DCglobale.ImmagineOggetti)
        Dim Opaco = f0.mostraNascoste

        ' 4) Crea il poliedro
        Dim nomePoli = (Poliedri.Count + 1).ToString()
        Dim pol As New Poliedro With {
        .Descrizione = "Poliedro N." & nomePoli,
        .Alfa = 0, .Beta = 0, .Gamma = 0,
        .ColoreRifObj = ColorePoli,
        .Campitura = CampituraPoli,
        .Immagine = ImmaginePoli,
        .MostraFacceNascoste = Opaco,
        .Vertici = vertUnivoci,
        .Facce = facceIndex
    }
        Return pol
    End Function

    ''' <summary>
    ''' Returns tab-separated text for the selection; a Nothing selection gives an empty string.
    ''' </summary>
    Public Function CopiaNegliAppunti(
    oggettiSel As IEnumerable(Of IOggettoDraw)
) As String
        If oggettiSel Is Nothing Then Return ""

        Try
            Dim sb As New System.Text.StringBuilder()
            ' Utilizza CultureInfo.InvariantCulture e Tab come delimitatore
            Dim ci As CultureInfo = CultureInfo.InvariantCulture
            ' Tab is the first character of vbTab. Together with the invariant culture, this keeps
            ' decimal points independent of the machine's locale.
            Dim sep As Char = vbTab(0)

            ' Usa un HashSet con comparer case-sensitive per i nomi dei punti
            Dim seenPunti As New HashSet(Of String)(StringComparer.Ordinal)

            ' InternalCopy_TSV writes everything into sb; the single ordinal set of point names is
            ' shared across the whole selection.
            InternalCopy_TSV(oggettiSel, sb, ci, sep, seenPunti)

            Return sb.ToString()

        Catch ex As Exception
            ' On any exception the message text is returned in place of the data, so callers
            ' receive a string either way.
            Return ex.Message
        End Try
    End Function

End Module

' Keeps an undo/redo history of edits to drawing objects as pipe-separated text snapshots and
' replays them on the in-memory lists and the database. BeginRigo opens a row. AddCreatedPost,
' AddDeletedAnte, AddModifiedAnte and AddModifiedPost serialize objects with OggettoToString into
' the row at PosizioneUR. Undo and Redo parse those snapshots with OggettoFromString, apply them
' in one transaction on cnn, and move PosizioneUR only on success. BeginProprieta and EndProprieta
' bracket a property edit and compare the before snapshots with the live objects at the end. The
' two flags stop recording during a replay or an open property session.
Imports System.Data.SQLite
Imports System.Drawing

Public Module ModUndoRedo

    ''' <summary>
    ''' History rows in recording order. The row at index k always has PosRigo equal to k, because
    ''' BeginRigo sets it on append and RemoveRigoAt renumbers after a removal.
    ''' </summary>
    Public RegistroUndoRedo As New List(Of RigoRegistroUndoRedo)
    ''' <summary>
    ''' Index of the last applied row, or -1 when nothing is applied; rows above it form the redo
    ''' branch. Example: with three rows and PosizioneUR = 0, Undo reverts row 0 and sets -1, while
    ''' Redo replays row 1 and sets 1.
    ''' </summary>
    Public PosizioneUR As Integer = -1

    ' Flag di controllo della UR
    Public UndoRedoInCorso As Boolean = False

    ' Flag di controllo della Proprietà in Corso
    Public ProprietaInCorso As Boolean = False
    ''' <summary>
    ''' Index of the row opened by BeginProprieta, -1 outside a property session. RemoveRigoAt
    ''' shifts it down when an earlier row is removed, so EndProprieta still reaches the same row.
    ''' </summary>
    Private ProprietaRigoIndex As Integer = -1

    ' Crea un nuovo elemento del UndoRedo (rigo successivo) e rimuove
    ' eventuali UndoRedo superiori alla posizione corrente. Da richiamare prima
    ' di modificare qualsiasi oggetto il primo volta che viene richiesta una
    ' modifica. Non va richiamata in caso di oggetti interni al OggettoComposto.
    Public Sub BeginRigo(azione As String)

        ' The early return during a replay stops Undo and Redo from recording their own changes.
        ' During a property session no new row is opened, so Add* calls made meanwhile go to
        ' whatever row PosizioneUR points at, normally the property row.
        If UndoRedoInCorso OrElse ProprietaInCorso Then Exit Sub

        ' Mantengo solo la storia fino alla posizione corrente + 1
        If PosizioneUR < RegistroUndoRedo.Count - 1 Then
            ' Drop the redo branch before appending. Example: 5 rows with PosizioneUR = 2 removes
            ' indexes 3 and 4 (5 - 3 = 2 rows), so the new row becomes index 3; with every row
            ' undone (PosizioneUR = -1) all of them go.
            RegistroUndoRedo.RemoveRange(PosizioneUR + 1, RegistroUndoRedo.Count - (PosizioneUR + 1))
        End If

        ' PosRigo takes the count before the Add, which is the index the new row will occupy. A
        ' null action becomes "". PosizioneUR then points at the new row, so the Add* calls that
        ' follow fill it.
        Dim nuovoRigo As New RigoRegistroUndoRedo
        nuovoRigo.PosRigo = RegistroUndoRedo.Count
        nuovoRigo.Azione = If(azione, "")

        RegistroUndoRedo.Add(nuovoRigo)
        PosizioneUR = RegistroUndoRedo.Count - 1

    End Sub

    ''' <summary>
    ''' Target of every Add* call. It returns Nothing during a replay or when the cursor is out of
    ''' range (no row yet, or everything undone), and the snapshot is then dropped silently. Without
    ''' a preceding BeginRigo, snapshots are appended to whatever row the cursor already points at.
    ''' </summary>
    Private Function CurrentRigo() As RigoRegistroUndoRedo
        If UndoRedoInCorso Then Return Nothing
        If PosizioneUR < 0 OrElse PosizioneUR >= RegistroUndoRedo.Count Then Return Nothing
        Return RegistroUndoRedo(PosizioneUR)
    End Function

    ''' <summary>
    ''' After-creation snapshot. Undo deletes the object it describes and Redo inserts it again. An
    ''' object of an unhandled type serializes to "", which the row ignores.
    ''' </summary>
    Public Sub AddCreatedPost(obj As IOggettoDraw)
        Dim r = CurrentRigo()
        If r Is Nothing OrElse obj Is Nothing Then Exit Sub
        r.AddCreatedPost(OggettoToString(obj))
    End Sub

    ''' <summary>
    ''' Before-deletion snapshot. Undo inserts it back and Redo deletes it again.
    ''' </summary>
    Public Sub AddDeletedAnte(obj As IOggettoDraw)
        Dim r = CurrentRigo()
        If r Is Nothing OrElse obj Is Nothing Then Exit Sub
        r.AddDeletedAnte(OggettoToString(obj))
    End Sub

    ''' <summary>
    ''' Before-state that Undo restores. It must be taken before the object is changed, since
    ''' OggettoToString reads the live fields at call time.
    ''' </summary>
    Public Sub AddModifiedAnte(obj As IOggettoDraw)
        Dim r = CurrentRigo()
        If r Is Nothing OrElse obj Is Nothing Then Exit Sub
        r.AddModifiedAnte(OggettoToString(obj))
    End Sub

    ''' <summary>
    ''' After-state that Redo applies. Pair it with an AddModifiedAnte for the same object, so both
    ''' sides of the change are known.
    ''' </summary>
    Public Sub AddModifiedPost(obj As IOggettoDraw)
        Dim r = CurrentRigo()
        If r Is Nothing OrElse obj Is Nothing Then Exit Sub
        r.AddModifiedPost(OggettoToString(obj))
    End Sub

#Region "OggettoToString / OggettoFromString (SEMPLIFICATO)"

    ''' <summary>
    ''' Turns an object into one line: a type tag, then ID, IdOggettoPadre and ZOrder, then
    ''' type-specific fields, all joined with "|". Numbers use invariant culture and booleans
    ''' "1"/"0". Fields passed through Esc are Base64, so they hold no separator. Lists are preceded
    ''' by their count. Each branch must keep exactly the field order of the matching branch in
    ''' OggettoFromString, because parsing is purely positional. Nothing or an unhandled type gives
    ''' "".
    ''' </summary>
    Public Function OggettoToString(obj As IOggettoDraw) As String
        If obj Is Nothing Then Return ""

        Select Case True
            ' ---------------- LINEE ----------------
            Case TypeOf obj Is Linea
                ' Example: a line with ID 7, parent 3 and ZOrder 0 from (0,0,0) to (1.5,2,0)
                ' starts "LINEA|7|3|0|0|0|0|1.5|2|0|". Colour, thickness, dash type and the Hide
                ' flag follow.
                Dim l = DirectCast(obj, Linea)
                Dim parts As New List(Of String)
                parts.Add("LINEA")
                parts.Add(I(l.ID))
                parts.Add(I(l.IdOggettoPadre))
                parts.Add(I(l.ZOrder))
                parts.Add(D(l.Punto1.X))
                parts.Add(D(l.Punto1.Y))
                parts.Add(D(l.Punto1.Z))
                parts.Add(D(l.Punto2.X))
                parts.Add(D(l.Punto2.Y))
                parts.Add(D(l.Punto2.Z))
                parts.Add(ColorToString(l.ColoreRifObj))
                parts.Add(F(l.Spessore))
                parts.Add(l.TipoTratteggio)
                parts.Add(B(l.Hide))
                Return String.Join("|", parts)

            ' ---------------- POLILINEE ----------------
            Case TypeOf obj Is Polilinea
                Dim p = DirectCast(obj, Polilinea)
                Dim parts As New List(Of String)
                parts.Add("POLILINEA")
                parts.Add(I(p.ID))
                parts.Add(I(p.IdOggettoPadre))
                parts.Add(I(p.ZOrder))
                ' A null point list is written as count 0, so it reads back as an empty list
                ' rather than Nothing.
                Dim n = If(p.Punti Is Nothing, 0, p.Punti.Count)
                parts.Add(I(n))
                If p.Punti IsNot Nothing Then
                    For Each pt In p.Punti
                        parts.Add(D(pt.X))
                        parts.Add(D(pt.Y))
                        parts.Add(D(pt.Z))
                    Next
                End If
                parts.Add(ColorToString(p.ColoreRifObj))
                parts.Add(F(p.Spessore))
                parts.Add(p.TipoTratteggio)
                ' A null Raccordo is written as "Lineare". On reading, any value outside the four
                ' accepted names also becomes "Lineare".
                parts.Add(If(p.Raccordo, "Lineare"))
                parts.Add(F(p.DSsample))
                parts.Add(B(p.Hide))
                Return String.Join("|", parts)

            ' ---------------- SUPERFICI ----------------
            Case TypeOf obj Is Superficie
                Dim s = DirectCast(obj, Superficie)
                Dim parts As New List(Of String)
                parts.Add("SUPERFICIE")
                parts.Add(I(s.ID))
                parts.Add(I(s.IdOggettoPadre))
                parts.Add(I(s.ZOrder))
                parts.Add(s.TipoLinea)
                parts.Add(ColorToString(s.ColoreRifObj))
                parts.Add(F(s.SpessoreLinea))
                parts.Add(s.Campitura)
                parts.Add(Esc(s.Immagine))
                parts.Add(ColorToString(s.ColoreRiempimento))
                ' For surfaces, Hide comes before the vertex data instead of last. The reader
                ' follows the same order.
                parts.Add(B(s.Hide))

                Dim countV = If(s.Vertici Is Nothing, 0, s.Vertici.Count)
                parts.Add(I(countV))
                If s.Vertici IsNot Nothing Then
                    For Each pt In s.Vertici
                        parts.Add(D(pt.X))
                        parts.Add(D(pt.Y))
                        parts.Add(D(pt.Z))
                    Next
                End If

                ' The inner ring is preceded by a 0/1 flag and is written only when it has at
                ' least one point, so an empty inner list reads back as Nothing.
                Dim hasInt = 0
                If s.VerticiInt IsNot Nothing AndAlso s.VerticiInt.Count > 0 Then hasInt = 1
                parts.Add(I(hasInt))
                If hasInt = 1 Then
                    parts.Add(I(s.VerticiInt.Count))
                    For Each pt In s.VerticiInt
                        parts.Add(D(pt.X))
                        parts.Add(D(pt.Y))
                        parts.Add(D(pt.Z))
                    Next
                End If

                Return String.Join("|", parts)

            ' ---------------- CURVE (MATEMATICHE) ----------------
            Case TypeOf obj Is Curva
                Dim c = DirectCast(obj, Curva)
                Dim parts As New List(Of String)
                parts.Add("CURVA")
                parts.Add(I(c.ID))
                parts.Add(I(c.IdOggettoPadre))
                parts.Add(I(c.ZOrder))
                parts.Add(ColorToString(c.ColoreRifObj))
                parts.Add(F(c.SpessoreLinea))
                parts.Add(c.TipoLinea)
                parts.Add(B(c.Hide))
                ' The three expressions and Parametri go through Esc, so separators inside them
                ' cannot split the line. TipoCurva and TipoLinea are written as they are.
                parts.Add(c.TipoCurva)
                parts.Add(D(c.Ancora.X))
                parts.Add(D(c.Ancora.Y))
                parts.Add(D(c.Ancora.Z))
                parts.Add(Esc(c.ExprX))
                parts.Add(Esc(c.ExprY))
                parts.Add(Esc(c.ExprZ))
                parts.Add(D(c.S0))
                parts.Add(D(c.S1))
                parts.Add(D(c.DS))
                parts.Add(Esc(c.Parametri))
                Return String.Join("|", parts)

            ' ---------------- CERCHI ----------------
            Case TypeOf obj Is Cerchio
                ' Circles and arcs store both ColoreLinea and ColoreRifObj plus the escaped image
                ' name. The reader restores them in the same slots.
                Dim c = DirectCast(obj, Cerchio)
                Dim parts As New List(Of String)
                parts.Add("CERCHIO")
                parts.Add(I(c.ID))
                parts.Add(I(c.IdOggettoPadre))
                parts.Add(I(c.ZOrder))
                parts.Add(D(c.Centro.X))
                parts.Add(D(c.Centro.Y))
                parts.Add(D(c.Centro.Z))
                parts.Add(F(c.Raggio))
                parts.Add(F(c.Alfa))
                parts.Add(F(c.Beta))
                parts.Add(F(c.Gamma))
                parts.Add(c.TipoLinea)
                parts.Add(ColorToString(c.ColoreLinea))
                parts.Add(F(c.SpessoreLinea))
                parts.Add(c.Campitura)
                parts.Add(ColorToString(c.ColoreRifObj))
                parts.Add(Esc(c.Immagine))
                parts.Add(B(c.Hide))
                Return String.Join("|", parts)

            ' ---------------- ARCHI ----------------
            Case TypeOf obj Is Arco
                Dim a = DirectCast(obj, Arco)
                Dim parts As New List(Of String)
                parts.Add("ARCO")
                parts.Add(I(a.ID))
                parts.Add(I(a.IdOggettoPadre))
                parts.Add(I(a.ZOrder))
                parts.Add(D(a.Centro.X))
                parts.Add(D(a.Centro.Y))
                parts.Add(D(a.Centro.Z))
                parts.Add(D(a.PuntoInizio.X))
                parts.Add(D(a.PuntoInizio.Y))
                parts.Add(D(a.PuntoInizio.Z))
                parts.Add(D(a.PuntoFine.X))
                parts.Add(D(a.PuntoFine.Y))
                parts.Add(D(a.PuntoFine.Z))
                parts.Add(a.TipoLinea)
                parts.Add(ColorToString(a.ColoreLinea))
                parts.Add(F(a.SpessoreLinea))
                parts.Add(a.Campitura)
                parts.Add(ColorToString(a.ColoreRifObj))
                parts.Add(Esc(a.Immagine))
                parts.Add(B(a.Hide))
                Return String.Join("|", parts)

            ' ---------------- TESTI ----------------
            Case TypeOf obj Is Testo
                Dim t = DirectCast(obj, Testo)
                Dim parts As New List(Of String)
                parts.Add("TESTO")
                parts.Add(I(t.ID))
                parts.Add(I(t.IdOggettoPadre))
                parts.Add(I(t.ZOrder))
                parts.Add(D(t.Posizione.X))
                parts.Add(D(t.Posizione.Y))
                parts.Add(D(t.Posizione.Z))
                parts.Add(F(t.Alfa))
                parts.Add(F(t.Beta))
                parts.Add(F(t.Gamma))
                parts.Add(Esc(t.Contenuto))
                parts.Add(I(t.nCarRiga))
                parts.Add(F(t.Interlinea))
                parts.Add(ColorToString(t.Colore))

                ' Font (snapshot), con fallback sicuro
                Dim fnt As System.Drawing.Font = If(t.Carattere, New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point))
                ' When Carattere is Nothing, a default Arial 8.25 pt regular is recorded instead,
                ' so the reader always gets a font description. The size is stored in points and
                ' the style as its integer flags, for example Bold plus Italic stores 3.
                parts.Add(Esc(fnt.Name))
                parts.Add(F(CSng(fnt.SizeInPoints)))
                parts.Add(I(CInt(fnt.Style)))

                parts.Add(B(t.SfondoOpaco))
                parts.Add(ColorToString(t.ColoreSfondo))
                parts.Add(B(t.Hide))

                Return String.Join("|", parts)

            ' ---------------- IMMAGINI ----------------
            Case TypeOf obj Is Immagine
                Dim img = DirectCast(obj, Immagine)
                Dim parts As New List(Of String)
                parts.Add("IMMAGINE")
                parts.Add(I(img.ID))
                parts.Add(I(img.IdOggettoPadre))
                parts.Add(I(img.ZOrder))
                parts.Add(Esc(img.NomeFile))
                parts.Add(D(img.Posizione.X))
                parts.Add(D(img.Posizione.Y))
                parts.Add(D(img.Posizione.Z))
                parts.Add(F(img.Alfa))
                parts.Add(F(img.Beta))
                parts.Add(F(img.Gamma))
                parts.Add(F(img.Larghezza))
                parts.Add(F(img.Altezza))
                parts.Add(F(img.ScalaX))
                parts.Add(F(img.ScalaY))
                parts.Add(F(img.AngTrama))
                parts.Add(Esc(img.Layout))
                parts.Add(B(img.Hide))
                Return String.Join("|", parts)

            ' ---------------- QUOTE ----------------
            Case TypeOf obj Is Quota
                Dim q = DirectCast(obj, Quota)
                Dim parts As New List(Of String)
                parts.Add("QUOTA")
                parts.Add(I(q.ID))
                parts.Add(I(q.IdOggettoPadre))
                parts.Add(I(q.ZOrder))
                parts.Add(D(q.Punto1.X))
                parts.Add(D(q.Punto1.Y))
                parts.Add(D(q.Punto1.Z))
                parts.Add(D(q.Punto2.X))
                parts.Add(D(q.Punto2.Y))
                parts.Add(D(q.Punto2.Z))
                parts.Add(Esc(q.TestoQuota))
                parts.Add(Esc(q.Stile))
                parts.Add(F(q.Dimensione))
                parts.Add(F(q.Angolo))
                parts.Add(ColorToString(q.Colore))

                ' Font (snapshot), fallback
                Dim fnt As System.Drawing.Font = If(q.Carattere, New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point))
                ' Same font snapshot as for text, with the same default when Carattere is Nothing.
                parts.Add(Esc(fnt.Name))
                parts.Add(F(CSng(fnt.SizeInPoints)))
                parts.Add(I(CInt(fnt.Style)))

                parts.Add(B(q.Hide))
                Return String.Join("|", parts)

            ' ---------------- PRIMITIVE 3D BASE ----------------
            Case TypeOf obj Is Cubo
                ' The 3D primitives end with colours, Campitura, an escaped Immagine and boolean
                ' flags. Each reader below consumes that tail in the same order.
                Dim c = DirectCast(obj, Cubo)
                Dim parts As New List(Of String)
                parts.Add("CUBO")
                parts.Add(I(c.ID))
                parts.Add(I(c.IdOggettoPadre))
                parts.Add(I(c.ZOrder))
                parts.Add(D(c.Posizione.X))
                parts.Add(D(c.Posizione.Y))
                parts.Add(D(c.Posizione.Z))
                parts.Add(F(c.Alfa))
                parts.Add(F(c.Beta))
                parts.Add(F(c.Gamma))
                parts.Add(F(c.Lato))
                parts.Add(ColorToString(c.ColoreBaseInferiore))
                parts.Add(ColorToString(c.ColoreBaseSuperiore))
                parts.Add(ColorToString(c.ColoreRifObj))
                parts.Add(c.Campitura)
                parts.Add(Esc(c.Immagine))
                parts.Add(B(c.MostraFacceNascoste))
                parts.Add(B(c.Hide))
                Return String.Join("|", parts)

            Case TypeOf obj Is Sfera
                Dim s = DirectCast(obj, Sfera)
                Dim parts As New List(Of String)
                parts.Add("SFERA")
                parts.Add(I(s.ID))
                parts.Add(I(s.IdOggettoPadre))
                parts.Add(I(s.ZOrder))
                parts.Add(D(s.Centro.X))
                parts.Add(D(s.Centro.Y))
                parts.Add(D(s.Centro.Z))
                parts.Add(F(s.Raggio))
                parts.Add(ColorToString(s.ColoreRifObj))
                parts.Add(s.Campitura)
                parts.Add(Esc(s.Immagine))
                parts.Add(B(s.MostraFacceNascoste))
                parts.Add(B(s.DisegnaLineeCostruzione))
                parts.Add(B(s.Hide))
                Return String.Join("|", parts)

            Case TypeOf obj Is Cilindro
                Dim c = DirectCast(obj, Cilindro)
                Dim parts As New List(Of String)
                parts.Add("CILINDRO")
                parts.Add(I(c.ID))
                parts.Add(I(c.IdOggettoPadre))
                parts.Add(I(c.ZOrder))
                parts.Add(D(c.Punto1.X))
                parts.Add(D(c.Punto1.Y))
                parts.Add(D(c.Punto1.Z))
                parts.Add(D(c.Punto2.X))
                parts.Add(D(c.Punto2.Y))
                parts.Add(D(c.Punto2.Z))
                parts.Add(D(c.Raggio))
                parts.Add(ColorToString(c.ColoreBaseInferiore))
                parts.Add(ColorToString(c.ColoreBaseSuperiore))
                parts.Add(ColorToString(c.ColoreRifObj))
                parts.Add(c.Campitura)
                parts.Add(Esc(c.Immagine))
                parts.Add(B(c.MostraFacceNascoste))
                parts.Add(B(c.DisegnaLineeCostruzione))
                parts.Add(B(c.Hide))
                Return String.Join("|", parts)

            Case TypeOf obj Is Piramide
                Dim p = DirectCast(obj, Piramide)
                Dim parts As New List(Of String)
                parts.Add("PIRAMIDE")
                parts.Add(I(p.ID))
                parts.Add(I(p.IdOggettoPadre))
                parts.Add(I(p.ZOrder))
                parts.Add(D(p.CentroBase.X))
                parts.Add(D(p.CentroBase.Y))
                parts.Add(D(p.CentroBase.Z))
                parts.Add(D(p.Vertice.X))
                parts.Add(D(p.Vertice.Y))
                parts.Add(D(p.Vertice.Z))
                parts.Add(F(p.BaseLato))
                parts.Add(F(p.Angolo))
                parts.Add(ColorToString(p.ColoreBase))
                parts.Add(ColorToString(p.ColoreRifObj))
                parts.Add(p.Campitura)
                parts.Add(Esc(p.Immagine))
                parts.Add(B(p.MostraFacceNascoste))
                parts.Add(B(p.Hide))
                Return String.Join("|", parts)

            Case TypeOf obj Is Cono
                Dim c = DirectCast(obj, Cono)
                Dim parts As New List(Of String)
                parts.Add("CONO")
                parts.Add(I(c.ID))
                parts.Add(I(c.IdOggettoPadre))
                parts.Add(I(c.ZOrder))
                parts.Add(D(c.CentroBase.X))
                parts.Add(D(c.CentroBase.Y))
                parts.Add(D(c.CentroBase.Z))
                parts.Add(D(c.Vertice.X))
                parts.Add(D(c.Vertice.Y))
                parts.Add(D(c.Vertice.Z))
                parts.Add(F(c.Raggio))
                parts.Add(ColorToString(c.ColoreBase))
                parts.Add(ColorToString(c.ColoreRifObj))
                parts.Add(c.Campitura)
                parts.Add(Esc(c.Immagine))
                parts.Add(B(c.MostraFacceNascoste))
                parts.Add(B(c.DisegnaLineeCostruzione))
                parts.Add(B(c.Hide))
                Return String.Join("|", parts)

            Case TypeOf obj Is Parallelepipedo
                Dim p = DirectCast(obj, Parallelepipedo)
                Dim parts As New List(Of String)
                parts.Add("PARALLELEPIPEDO")
                parts.Add(I(p.ID))
                parts.Add(I(p.IdOggettoPadre))
                parts.Add(I(p.ZOrder))
                parts.Add(D(p.Posizione.X))
                parts.Add(D(p.Posizione.Y))
                parts.Add(D(p.Posizione.Z))
                parts.Add(F(p.Lunghezza))
                parts.Add(F(p.Larghezza))
                parts.Add(F(p.Altezza))
                parts.Add(F(p.Alfa))
                parts.Add(F(p.Beta))
                parts.Add(F(p.Gamma))
                parts.Add(ColorToString(p.ColoreBaseInferiore))
                parts.Add(ColorToString(p.ColoreBaseSuperiore))
                parts.Add(ColorToString(p.ColoreRifObj))
                parts.Add(p.Campitura)
                parts.Add(Esc(p.Immagine))
                parts.Add(B(p.MostraFacceNascoste))
                parts.Add(B(p.Hide))
                Return String.Join("|", parts)

            ' ---------------- POLIEDRO & OGGETTO COMPOSTO ----------------
            Case TypeOf obj Is Poliedro
                Dim pol = DirectCast(obj, Poliedro)
                Dim parts As New List(Of String)
                parts.Add("POLIEDRO")
                parts.Add(I(pol.ID))
                parts.Add(I(pol.IdOggettoPadre))
                parts.Add(I(pol.ZOrder))
                parts.Add(Esc(pol.Descrizione))
                parts.Add(F(pol.Alfa))
                parts.Add(F(pol.Beta))
                parts.Add(F(pol.Gamma))
                parts.Add(pol.TipoLinea)
                parts.Add(ColorToString(pol.ColoreLinea))
                parts.Add(F(pol.SpessoreLinea))
                parts.Add(ColorToString(pol.ColoreRifObj))
                parts.Add(pol.Campitura)
                parts.Add(Esc(pol.Immagine))
                parts.Add(B(pol.MostraFacceNascoste))
                parts.Add(B(pol.Hide))

                ' Vertices are written as a count followed by x, y, z triples. Faces are written
                ' as a count, then each face's index count followed by its indices. Example: one
                ' triangle over the first three vertices ends "|1|3|0|1|2". A null face writes 0.
                Dim nV = If(pol.Vertici Is Nothing, 0, pol.Vertici.Count)
                parts.Add(I(nV))
                If pol.Vertici IsNot Nothing Then
                    For Each v In pol.Vertici
                        parts.Add(D(v.X))
                        parts.Add(D(v.Y))
                        parts.Add(D(v.Z))
                    Next
                End If

                Dim nF = If(pol.Facce Is Nothing, 0, pol.Facce.Count)
                parts.Add(I(nF))
                If pol.Facce IsNot Nothing Then
                    For Each face In pol.Facce
                        Dim n = If(face Is Nothing, 0, face.Length)
                        parts.Add(I(n))
                        If face IsNot Nothing Then
                            For Each idx In face
                                parts.Add(I(idx))
                            Next
                        End If
                    Next
                End If

                Return String.Join("|", parts)

            Case TypeOf obj Is OggettoComposto
                Dim comp = DirectCast(obj, OggettoComposto)
                Dim parts As New List(Of String)
                parts.Add("OGGETTOCOMPOSTO")
                parts.Add(I(comp.ID))
                parts.Add(I(comp.IdOggettoPadre))
                parts.Add(I(comp.ZOrder))
                parts.Add(Esc(comp.Descrizione))
                parts.Add(D(comp.Centro.X))
                parts.Add(D(comp.Centro.Y))
                parts.Add(D(comp.Centro.Z))
                parts.Add(F(comp.Alfa))
                parts.Add(F(comp.Beta))
                parts.Add(F(comp.Gamma))
                parts.Add(B(comp.Hide))

                ' Serializzazione ricorsiva dei figli
                Dim n = If(comp.Figli Is Nothing, 0, comp.Figli.Count)
                ' Each child is serialized recursively and its whole line is Base64-encoded, so a
                ' grandchild is encoded twice. A child that serializes to "" is still counted and
                ' written as an empty field, and it reads back as Nothing and is dropped.
                parts.Add(I(n))
                If comp.Figli IsNot Nothing AndAlso comp.Figli.Count > 0 Then
                    For Each child In comp.Figli
                        ' Serializza ricorsivamente ogni figlio
                        Dim childStr = OggettoToString(child)
                        ' Salva la stringa intera come Base64 per evitare conflitti con il separatore "|"
                        parts.Add(Esc(childStr))
                    Next
                End If

                Return String.Join("|", parts)

            ' The "" result is ignored by AddUniqueCore, so objects of such types never enter the
            ' history.
            Case Else
                ' Estendibile per nuovi tipi
                Return ""
        End Select
    End Function

    ''' <summary>
    ''' Builds a fresh object from a snapshot line, reading fields in the order OggettoToString
    ''' wrote them, and never returns the live instance. The cursor i advances through PS. A missing
    ''' token reads as "", so a truncated line yields zeros, empty strings and False instead of an
    ''' error. Example: "LINEA|5" gives a line with ID 5, zero coordinates and Hide False. Blank
    ''' input or an unknown tag returns Nothing.
    ''' </summary>
    Public Function OggettoFromString(line As String) As IOggettoDraw
        If String.IsNullOrWhiteSpace(line) Then Return Nothing

        Dim p = line.Split("|"c)
        Dim i = 0
        ' The tag is trimmed and upper-cased before matching, so " linea" also selects the line
        ' branch.
        Dim tipo = PS(p, i).Trim().ToUpperInvariant()

        Select Case tipo

            ' ---------------- LINEE ----------------
            Case "LINEA"
                ' Initializer members and constructor arguments are evaluated left to right, so PS
                ' consumes the tokens in exactly the listed order.
                Return New Linea With {
                    .ID = PI(PS(p, i)),
                    .IdOggettoPadre = PI(PS(p, i)),
                    .ZOrder = PI(PS(p, i)),
                    .Punto1 = New Point3D(PD(PS(p, i)), PD(PS(p, i)), PD(PS(p, i))),
                    .Punto2 = New Point3D(PD(PS(p, i)), PD(PS(p, i)), PD(PS(p, i))),
                    .ColoreRifObj = StringToColor(PS(p, i)),
                    .Spessore = PD(PS(p, i)),
                    .TipoTratteggio = PS(p, i),
                    .Hide = BI(PS(p, i))
                }

            ' ---------------- POLILINEE ----------------
            Case "POLILINEA"
                Dim o As New Polilinea
                o.ID = PI(PS(p, i))
                o.IdOggettoPadre = PI(PS(p, i))
                o.ZOrder = PI(PS(p, i))

                Dim n = PI(PS(p, i))
                ' Math.Max keeps the capacity from going negative. With n of 0 or less the loop
                ' does not run and the list stays empty.
                o.Punti = New List(Of Point3D)(Math.Max(0, n))
                For k = 1 To n
                    o.Punti.Add(New Point3D(PD(PS(p, i)), PD(PS(p, i)), PD(PS(p, i))))
                Next

                o.ColoreRifObj = StringToColor(PS(p, i))
                o.Spessore = PD(PS(p, i))
                o.TipoTratteggio = PS(p, i)

                ' Validation examples: " Spline" is trimmed to "Spline", while "Nurbs" becomes
                ' "Lineare".
                o.Raccordo = PS(p, i)
                If String.IsNullOrWhiteSpace(o.Raccordo) Then
                    o.Raccordo = "Lineare"
                Else
                    Dim ra = o.Raccordo.Trim()
                    If ra = "Lineare" OrElse ra = "Bezier" OrElse ra = "Catmull" OrElse ra = "Spline" Then
                        o.Raccordo = ra
                    Else
                        o.Raccordo = "Lineare"
                    End If
                End If

                ' The value is parsed as Double and narrowed with CSng.
                o.DSsample = CSng(PD(PS(p, i)))
                o.Hide = BI(PS(p, i))
                Return o

            ' ---------------- SUPERFICI ----------------
            Case "SUPERFICIE"
                Dim s As New Superficie
                s.ID = PI(PS(p, i))
                s.IdOggettoPadre = PI(PS(p, i))
                s.ZOrder = PI(PS(p, i))
                s.TipoLinea = PS(p, i)
                s.ColoreRifObj = StringToColor(PS(p, i))
                s.SpessoreLinea = PD(PS(p, i))
                s.Campitura = PS(p, i)
                s.Immagine = Unesc(PS(p, i))
                s.ColoreRiempimento = StringToColor(PS(p, i))
                s.Hide = BI(PS(p, i))

                Dim countV = PI(PS(p, i))
                s.Vertici = New List(Of Point3D)(Math.Max(0, countV))
                For k = 1 To countV
                    s.Vertici.Add(New Point3D(PD(PS(p, i)), PD(PS(p, i)), PD(PS(p, i))))
                Next

                ' Any flag above 0 means an inner ring follows. Anything else, including a missing
                ' token, leaves VerticiInt as Nothing.
                Dim hasInt = PI(PS(p, i))
                s.VerticiInt = Nothing
                If hasInt > 0 Then
                    Dim countInt = PI(PS(p, i))
                    s.VerticiInt = New List(Of Point3D)(Math.Max(0, countInt))
                    For k = 1 To countInt
                        s.VerticiInt.Add(New Point3D(PD(PS(p, i)), PD(PS(p, i)), PD(PS(p, i))))
                    Next
                End If

                Return s

            ' ---------------- CURVE (MATEMATICHE) ----------------
            Case "CURVA"
                Dim c As New Curva
                c.ID = PI(PS(p, i))
                c.IdOggettoPadre = PI(PS(p, i))
                c.ZOrder = PI(PS(p, i))
                c.ColoreRifObj = StringToColor(PS(p, i))
                c.SpessoreLinea = PD(PS(p, i))
                c.TipoLinea = PS(p, i)
                c.Hide = BI(PS(p, i))
                c.TipoCurva = PS(p, i)
                c.Ancora = New Point3D(PD(PS(p, i)), PD(PS(p, i)), PD(PS(p, i)))
                c.ExprX = Unesc(PS(p, i))
                c.ExprY = Unesc(PS(p, i))
                c.ExprZ = Unesc(PS(p, i))
                c.S0 = PD(PS(p, i))
                c.S1 = PD(PS(p, i))
                c.DS = PD(PS(p, i))
                c.Parametri = Unesc(PS(p, i))
                Return c

            ' ---------------- CERCHI ----------------
            Case "CERCHIO"
                Dim c As New Cerchio
                c.ID = PI(PS(p, i))
                c.IdOggettoPadre = PI(PS(p, i))
                c.ZOrder = PI(PS(p, i))
                c.Centro = New Point3D(PD(PS(p, i)), PD(PS(p, i)), PD(PS(p, i)))
                c.Raggio = PD(PS(p, i))
                c.Alfa = PD(PS(p, i))
                c.Beta = PD(PS(p, i))
                c.Gamma = PD(PS(p, i))
                c.TipoLinea = PS(p, i)
                c.ColoreLinea = StringToColor(PS(p, i))
                c.SpessoreLinea = PD(PS(p, i))
                c.Campitura = PS(p, i)
                c.ColoreRifObj = StringToColor(PS(p, i))
                c.Immagine = Unesc(PS(p, i))
                c.Hide = BI(PS(p, i))
                Return c

            ' ---------------- ARCHI ----------------
            Case "ARCO"
                Dim a As New Arco
                a.ID = PI(PS(p, i))
                a.IdOggettoPadre = PI(PS(p, i))
                a.ZOrder = PI(PS(p, i))
                a.Centro = New Point3D(PD(PS(p, i)), PD(PS(p, i)), PD(PS(p, i)))
                a.PuntoInizio = New Point3D(PD(PS(p, i)), PD(PS(p, i)), PD(PS(p, i)))
                a.PuntoFine = New Point3D(PD(PS(p, i)), PD(PS(p, i)), PD(PS(p, i)))
                a.TipoLinea = PS(p, i)
                a.ColoreLinea = StringToColor(PS(p, i))
                a.SpessoreLinea = PD(PS(p, i))
                a.Campitura = PS(p, i)
                a.ColoreRifObj = StringToColor(PS(p, i))
                a.Immagine = Unesc(PS(p, i))
                a.Hide = BI(PS(p, i))
                Return a

            ' ---------------- TESTI ----------------
            Case "TESTO"
                Dim t As New Testo
                t.ID = PI(PS(p, i))
                t.IdOggettoPadre = PI(PS(p, i))
                t.ZOrder = PI(PS(p, i))

                t.Posizione = New Point3D(PD(PS(p, i)), PD(PS(p, i)), PD(PS(p, i)))
                t.Alfa = PD(PS(p, i))
                t.Beta = PD(PS(p, i))
                t.Gamma = PD(PS(p, i))

                t.Contenuto = Unesc(PS(p, i))
                t.nCarRiga = PI(PS(p, i))
                t.Interlinea = PD(PS(p, i))
                t.Colore = StringToColor(PS(p, i))

                ' Font (ricostruzione robusta)
                Dim fname As String = Unesc(PS(p, i))
                Dim fsize As Single = PD(PS(p, i))
                Dim fstyle As Integer = PI(PS(p, i))
                ' A blank name falls back to Arial and a size of 0 or less to 8.25 pt. If Font
                ' construction throws for any reason, a default Arial 8.25 pt regular is used, so
                ' the text always ends up with a font.
                Try
                    If String.IsNullOrWhiteSpace(fname) Then fname = "Arial"
                    If fsize <= 0 Then fsize = 8.25!
                    t.Carattere = New Font(fname, fsize, CType(fstyle, FontStyle), GraphicsUnit.Point)
                Catch
                    t.Carattere = New Font("Arial", 8.25!, FontStyle.Regular, GraphicsUnit.Point)
                End Try

                t.SfondoOpaco = BI(PS(p, i))
                t.ColoreSfondo = StringToColor(PS(p, i))
                t.Hide = BI(PS(p, i))
                Return t

            ' ---------------- IMMAGINI ----------------
            Case "IMMAGINE"
                Dim ii As New Immagine
                ii.ID = PI(PS(p, i))
                ii.IdOggettoPadre = PI(PS(p, i))
                ii.ZOrder = PI(PS(p, i))
                ii.NomeFile = Unesc(PS(p, i))
                ii.Posizione = New Point3D(PD(PS(p, i)), PD(PS(p, i)), PD(PS(p, i)))
                ii.Alfa = PD(PS(p, i))
                ii.Beta = PD(PS(p, i))
                ii.Gamma = PD(PS(p, i))
                ii.Larghezza = PD(PS(p, i))
                ii.Altezza = PD(PS(p, i))
                ii.ScalaX = PD(PS(p, i))
                ii.ScalaY = PD(PS(p, i))
                ii.AngTrama = PD(PS(p, i))
                ii.Layout = Unesc(PS(p, i))
                ii.Hide = BI(PS(p, i))
                Return ii

            ' ---------------- QUOTE ----------------
            Case "QUOTA"
                Dim q As New Quota
                q.ID = PI(PS(p, i))
                q.IdOggettoPadre = PI(PS(p, i))
                q.ZOrder = PI(PS(p, i))
                q.Punto1 = New Point3D(PD(PS(p, i)), PD(PS(p, i)), PD(PS(p, i)))
                q.Punto2 = New Point3D(PD(PS(p, i)), PD(PS(p, i)), PD(PS(p, i)))
                q.TestoQuota = Unesc(PS(p, i))
                q.Stile = Unesc(PS(p, i))
                q.Dimensione = PD(PS(p, i))
                q.Angolo = PD(PS(p, i))
                q.Colore = StringToColor(PS(p, i))

                Dim fname2 As String = Unesc(PS(p, i))
                Dim fsize2 As Single = PD(PS(p, i))
                Dim fstyle2 As Integer = PI(PS(p, i))
                ' Same font rebuild as for text, including the same defaults and the same
                ' catch-all fallback.
                Try
                    If String.IsNullOrWhiteSpace(fname2) Then fname2 = "Arial"
                    If fsize2 <= 0 Then fsize2 = 8.25!
                    q.Carattere = New Font(fname2, fsize2, CType(fstyle2, FontStyle), GraphicsUnit.Point)
                Catch
                    q.Carattere = New Font("Arial", 8.25!, FontStyle.Regular, GraphicsUnit.Point)
                End Try

                q.Hide = BI(PS(p, i))
                Return q

            ' ---------------- PRIMITIVE 3D BASE ----------------
            Case "CUBO"
                Dim c As New Cubo
                c.ID = PI(PS(p, i))
                c.IdOggettoPadre = PI(PS(p, i))
                c.ZOrder = PI(PS(p, i))
                c.Posizione = New Point3D(PD(PS(p, i)), PD(PS(p, i)), PD(PS(p, i)))
                c.Alfa = PD(PS(p, i))
                c.Beta = PD(PS(p, i))
                c.Gamma = PD(PS(p, i))
                c.Lato = PD(PS(p, i))
                c.ColoreBaseInferiore = StringToColor(PS(p, i))
                c.ColoreBaseSuperiore = StringToColor(PS(p, i))
                c.ColoreRifObj = StringToColor(PS(p, i))
                c.Campitura = PS(p, i)
                c.Immagine = Unesc(PS(p, i))
                c.MostraFacceNascoste = BI(PS(p, i))
                c.Hide = BI(PS(p, i))
                Return c

            Case "SFERA"
                Dim s As New Sfera
                s.ID = PI(PS(p, i))
                s.IdOggettoPadre = PI(PS(p, i))
                s.ZOrder = PI(PS(p, i))
                s.Centro = New Point3D(PD(PS(p, i)), PD(PS(p, i)), PD(PS(p, i)))
                s.Raggio = PD(PS(p, i))
                s.ColoreRifObj = StringToColor(PS(p, i))
                s.Campitura = PS(p, i)
                s.Immagine = Unesc(PS(p, i))
                s.MostraFacceNascoste = BI(PS(p, i))
                s.DisegnaLineeCostruzione = BI(PS(p, i))
                s.Hide = BI(PS(p, i))
                Return s

            Case "CILINDRO"
                Dim c As New Cilindro
                c.ID = PI(PS(p, i))
                c.IdOggettoPadre = PI(PS(p, i))
                c.ZOrder = PI(PS(p, i))
                c.Punto1 = New Point3D(PD(PS(p, i)), PD(PS(p, i)), PD(PS(p, i)))
                c.Punto2 = New Point3D(PD(PS(p, i)), PD(PS(p, i)), PD(PS(p, i)))
                c.Raggio = PD(PS(p, i))
                c.ColoreBaseInferiore = StringToColor(PS(p, i))
                c.ColoreBaseSuperiore = StringToColor(PS(p, i))
                c.ColoreRifObj = StringToColor(PS(p, i))
                c.Campitura = PS(p, i)
                c.Immagine = Unesc(PS(p, i))
                c.MostraFacceNascoste = BI(PS(p, i))
                c.DisegnaLineeCostruzione = BI(PS(p, i))
                c.Hide = BI(PS(p, i))
                Return c

            Case "PIRAMIDE"
                Dim p3 As New Piramide
                p3.ID = PI(PS(p, i))
                p3.IdOggettoPadre = PI(PS(p, i))
                p3.ZOrder = PI(PS(p, i))
                p3.CentroBase = New Point3D(PD(PS(p, i)), PD(PS(p, i)), PD(PS(p, i)))
                p3.Vertice = New Point3D(PD(PS(p, i)), PD(PS(p, i)), PD(PS(p, i)))
                p3.BaseLato = PD(PS(p, i))
                p3.Angolo = PD(PS(p, i))
                p3.ColoreBase = StringToColor(PS(p, i))
                p3.ColoreRifObj = StringToColor(PS(p, i))
                p3.Campitura = PS(p, i)
                p3.Immagine = Unesc(PS(p, i))
                p3.MostraFacceNascoste = BI(PS(p, i))
                p3.Hide = BI(PS(p, i))
                Return p3

            Case "CONO"
                Dim c As New Cono
                c.ID = PI(PS(p, i))
                c.IdOggettoPadre = PI(PS(p, i))
                c.ZOrder = PI(PS(p, i))
                c.CentroBase = New Point3D(PD(PS(p, i)), PD(PS(p, i)), PD(PS(p, i)))
                c.Vertice = New Point3D(PD(PS(p, i)), PD(PS(p, i)), PD(PS(p, i)))
                c.Raggio = PD(PS(p, i))
                c.ColoreBase = StringToColor(PS(p, i))
                c.ColoreRifObj = StringToColor(PS(p, i))
                c.Campitura = PS(p, i)
                c.Immagine = Unesc(PS(p, i))
                c.MostraFacceNascoste = BI(PS(p, i))
                c.DisegnaLineeCostruzione = BI(PS(p, i))
                c.Hide = BI(PS(p, i))
                Return c

            Case "PARALLELEPIPEDO"
                Dim prm As New Parallelepipedo
                prm.ID = PI(PS(p, i))
                prm.IdOggettoPadre = PI(PS(p, i))
                prm.ZOrder = PI(PS(p, i))
                prm.Posizione = New Point3D(PD(PS(p, i)), PD(PS(p, i)), PD(PS(p, i)))
                prm.Lunghezza = PD(PS(p, i))
                prm.Larghezza = PD(PS(p, i))
                prm.Altezza = PD(PS(p, i))
                prm.Alfa = PD(PS(p, i))
                prm.Beta = PD(PS(p, i))
                prm.Gamma = PD(PS(p, i))
                prm.ColoreBaseInferiore = StringToColor(PS(p, i))
                prm.ColoreBaseSuperiore = StringToColor(PS(p, i))
                prm.ColoreRifObj = StringToColor(PS(p, i))
                prm.Campitura = PS(p, i)
                prm.Immagine = Unesc(PS(p, i))
                prm.MostraFacceNascoste = BI(PS(p, i))
                prm.Hide = BI(PS(p, i))
                Return prm

            ' ---------------- POLIEDRO & OGGETTO COMPOSTO ----------------
            Case "POLIEDRO"
                Dim o As New Poliedro
                o.ID = PI(PS(p, i))
                o.IdOggettoPadre = PI(PS(p, i))
                o.ZOrder = PI(PS(p, i))
                o.Descrizione = Unesc(PS(p, i))
                o.Alfa = PD(PS(p, i))
                o.Beta = PD(PS(p, i))
                o.Gamma = PD(PS(p, i))
                o.TipoLinea = PS(p, i)
                o.ColoreLinea = StringToColor(PS(p, i))
                o.SpessoreLinea = PD(PS(p, i))
                o.ColoreRifObj = StringToColor(PS(p, i))
                o.Campitura = PS(p, i)
                o.Immagine = Unesc(PS(p, i))
                o.MostraFacceNascoste = BI(PS(p, i))
                o.Hide = BI(PS(p, i))

                Dim nV = PI(PS(p, i))
                o.Vertici = New List(Of Point3D)(Math.Max(0, nV))
                For k = 1 To nV
                    o.Vertici.Add(New Point3D(PD(PS(p, i)), PD(PS(p, i)), PD(PS(p, i))))
                Next

                Dim nF = PI(PS(p, i))
                o.Facce = New List(Of Integer())(Math.Max(0, nF))
                For k = 1 To nF
                    Dim n = PI(PS(p, i))
                    ' The array is sized from the stored count. n = 3 gives indexes 0 to 2, and n
                    ' = 0 gives an empty array.
                    Dim arr(n - 1) As Integer
                    For j = 0 To n - 1
                        arr(j) = PI(PS(p, i))
                    Next
                    o.Facce.Add(arr)
                Next
                Return o

            Case "OGGETTOCOMPOSTO"
                Dim o As New OggettoComposto
                o.ID = PI(PS(p, i))
                o.IdOggettoPadre = PI(PS(p, i))
                o.ZOrder = PI(PS(p, i))
                o.Descrizione = Unesc(PS(p, i))
                o.Centro = New Point3D(PD(PS(p, i)), PD(PS(p, i)), PD(PS(p, i)))
                o.Alfa = PD(PS(p, i))
                o.Beta = PD(PS(p, i))
                o.Gamma = PD(PS(p, i))
                o.Hide = BI(PS(p, i))

                ' Ricostruzione dei figli
                Dim n = PI(PS(p, i))
                ' Children are rebuilt recursively from their decoded lines. A child that fails to
                ' decode or parse is left out, so Figli can be shorter than the stored count. Each
                ' kept child and its whole subtree get their parent IDs rewritten from the
                ' composites being rebuilt.
                o.Figli = New List(Of IOggettoDraw)(Math.Max(0, n))
                For k = 1 To n
                    ' Legge l'intera stringa che rappresenta il figlio
                    Dim figlioString As String = Unesc(PS(p, i))
                    Dim figlio = OggettoFromString(figlioString)
                    If figlio IsNot Nothing Then
                        figlio.IdOggettoPadre = o.ID
                        ImpostaPadreRicorsivo(figlio, o.ID)
                        o.Figli.Add(figlio)
                    End If
                Next

                Return o

            ' Undo and Redo skip a Nothing result without counting it.
            Case Else
                ' Estendibile per nuovi tipi
                Return Nothing
        End Select
    End Function

#End Region

#Region "Funzioni di Utilità"

    ''' <summary>
    ''' I, F and D all format with invariant culture, so the decimal separator is always "." and
    ''' matches what PI and PD parse, whatever the machine's regional settings.
    ''' </summary>
    Private Function I(v As Integer) As String
        Return v.ToString(Globalization.CultureInfo.InvariantCulture)
    End Function

    Private Function F(v As Single) As String
        Return v.ToString(Globalization.CultureInfo.InvariantCulture)
    End Function

    Private Function D(v As Double) As String
        Return v.ToString(Globalization.CultureInfo.InvariantCulture)
    End Function

    ''' <summary>
    ''' Only "1" reads back as True in BI.
    ''' </summary>
    Private Function B(v As Boolean) As String
        Return If(v, "1", "0")
    End Function

    ''' <summary>
    ''' Null and empty both become "", so Unesc returns "" for them, never Nothing. The Base64
    ''' alphabet contains no "|", so an encoded field never splits.
    ''' </summary>
    Private Function Esc(s As String) As String
        If String.IsNullOrEmpty(s) Then Return ""
        ' Base64 per neutralizzare pipe/CR/LF e caratteri “wildcards”
        Return Convert.ToBase64String(System.Text.Encoding.UTF8.GetBytes(s))
    End Function

#End Region

#Region "Rigo - Funzioni di Parse Robuste"

    ''' <summary>
    ''' Returns the token at idx and advances the cursor. Past the end it returns "" without
    ''' advancing, so every later read also returns "".
    ''' </summary>
    Private Function PS(tok As String(), ByRef idx As Integer) As String
        If tok Is Nothing OrElse idx >= tok.Length Then Return ""
        Dim v = tok(idx)
        If v Is Nothing Then v = ""
        idx += 1
        Return v
    End Function

    ''' <summary>
    ''' Surrounding spaces and a leading sign are accepted. Empty, non-numeric or out-of-range text
    ''' reads as 0.
    ''' </summary>
    Private Function PI(s As String) As Integer
        Dim x As Integer
        Return If(Integer.TryParse(If(s, "").Trim(), Globalization.NumberStyles.Integer, Globalization.CultureInfo.InvariantCulture, x), x, 0)
    End Function

    ''' <summary>
    ''' Accepts the invariant decimal point and exponents, e.g. "1.5E-3". Anything that cannot be
    ''' parsed reads as 0.
    ''' </summary>
    Private Function PD(s As String) As Double
        Dim x As Double
        Return If(Double.TryParse(If(s, "").Trim(), Globalization.NumberStyles.Float, Globalization.CultureInfo.InvariantCulture, x), x, 0)
    End Function

    ''' <summary>
    ''' Text that is not valid Base64 decodes to "" instead of throwing, so a damaged field loses
    ''' only its own value.
    ''' </summary>
    Private Function Unesc(s As String) As String
        If String.IsNullOrEmpty(s) Then Return ""
        Try
            Dim b = Convert.FromBase64String(s)
            Return System.Text.Encoding.UTF8.GetString(b)
        Catch
            Return ""
        End Try
    End Function

    ''' <summary>
    ''' Exact comparison, so " 1" or "true" read as False.
    ''' </summary>
    Private Function BI(s As String) As Boolean
        Return s = "1"
    End Function

#End Region

    ''' <summary>
    ''' Reverts the row at PosizioneUR: restores ModifiedAnte states, deletes the CreatedPost
    ''' objects, and inserts the DeletedAnte objects, all within one transaction. PosizioneUR drops
    ''' by one only after commit. msg receives a summary with counts, or the reason for refusing or
    ''' failing. Example: a row with one modification and two creations reports "mod=1, del=2,
    ''' ins=0".
    ''' </summary>
    Public Function Undo(Optional ByRef msg As String = "") As Boolean
        msg = ""
        If UndoRedoInCorso Then
            msg = "Undo in progress"
            Return False
        End If
        If PosizioneUR < 0 OrElse PosizioneUR >= RegistroUndoRedo.Count Then
            msg = "Nothing to undo"
            Return False
        End If

        Dim rigo = RegistroUndoRedo(PosizioneUR)
        If rigo Is Nothing Then
            msg = "Nothing to undo"
            Return False
        End If

        Dim nMod As Integer = 0, nDel As Integer = 0, nIns As Integer = 0

        ' While this flag is set, CurrentRigo returns Nothing and BeginRigo exits, so the replay
        ' records nothing. Finally clears the flag on every path, including the early Return.
        UndoRedoInCorso = True

        Using tr = cnn.BeginTransaction()
            Try
                ' Ordine: prima modifiche, poi eliminazioni, infine ripristini
                For Each s In rigo.ModifiedAnte
                    Dim o = OggettoFromString(s)
                    If o IsNot Nothing Then
                        ApplicaUpdateDaOggetto(o, tr) ' UPDATE DB + aggiorna memoria
                        nMod += 1
                    End If
                Next
                For Each s In rigo.CreatedPost
                    Dim o = OggettoFromString(s)
                    If o IsNot Nothing Then
                        ApplicaDeleteDaOggetto(o, tr) ' DELETE DB + rimuovi memoria
                        nDel += 1
                    End If
                Next
                For Each s In rigo.DeletedAnte
                    Dim o = OggettoFromString(s)
                    If o IsNot Nothing Then
                        ApplicaInsertDaOggetto(o, tr) ' INSERT DB + inserisci memoria
                        nIns += 1
                    End If
                Next

                tr.Commit()
                ' I composti ripresi dalle istantanee ritrovano i figli dalle liste (come in LeggiFile)
                AssociaFigliAComposti()

                ' Successo → sposta cursore a livello precedente
                PosizioneUR = PosizioneUR - 1

                ' A blank action label is shown as "(azione)" in the message.
                Dim azione As String = If(String.IsNullOrWhiteSpace(rigo.Azione), "(azione)", rigo.Azione)
                msg = String.Format("Undo: {0} (mod={1}, del={2}, ins={3})", azione, nMod, nDel, nIns)

                Return True

            Catch ex As Exception
                ' On any exception the transaction is rolled back and PosizioneUR is left where it
                ' was, so the same row is the target of the next Undo.
                tr.Rollback()
                msg = "Undo failed: " & ex.Message
                Return False
            Finally
                UndoRedoInCorso = False
            End Try
        End Using
    End Function

    ''' <summary>
    ''' Replays the row just above the cursor. Example: with two rows and PosizioneUR = -1, Redo
    ''' applies row 0 and sets PosizioneUR to 0. At the last row it refuses with "Nothing to redo".
    ''' </summary>
    Public Function Redo(Optional ByRef msg As String = "") As Boolean
        msg = ""
        If UndoRedoInCorso Then
            msg = "Redo in progress"
            Return False
        End If
        Dim next_idx = PosizioneUR + 1
        If next_idx < 0 OrElse next_idx >= RegistroUndoRedo.Count Then
            msg = "Nothing to redo"
            Return False
        End If

        Dim rigo = RegistroUndoRedo(next_idx)
        If rigo Is Nothing Then
            msg = "Nothing to redo"
            Return False
        End If

        Dim nMod As Integer = 0, nDel As Integer = 0, nIns As Integer = 0

        UndoRedoInCorso = True

        Using tr = cnn.BeginTransaction()
            Try
                ' Ordine inverso rispetto all'undo: prima eliminazioni, poi creazioni, infine modifiche
                For Each s In rigo.DeletedAnte
                    Dim o = OggettoFromString(s)
                    If o IsNot Nothing Then
                        ApplicaDeleteDaOggetto(o, tr) ' reimposto "cancellato"
                        nDel += 1
                    End If
                Next
                For Each s In rigo.CreatedPost
                    Dim o = OggettoFromString(s)
                    If o IsNot Nothing Then
                        ApplicaInsertDaOggetto(o, tr) ' reimposto "creato"
                        nIns += 1
                    End If
                Next
                For Each s In rigo.ModifiedPost
                    Dim o = OggettoFromString(s)
                    If o IsNot Nothing Then
                        ApplicaUpdateDaOggetto(o, tr) ' reimposto "modificato"
                        nMod += 1
                    End If
                Next

                tr.Commit()
                ' I composti ripresi dalle istantanee ritrovano i figli dalle liste (come in LeggiFile)
                AssociaFigliAComposti()

                ' Successo → sposta cursore al rigo successivo
                PosizioneUR = next_idx

                Dim azione As String = If(String.IsNullOrWhiteSpace(rigo.Azione), "(azione)", rigo.Azione)
                msg = String.Format("Redo: {0} (mod={1}, del={2}, ins={3})", azione, nMod, nDel, nIns)

                Return True

            Catch ex As Exception
                tr.Rollback()
                msg = "Redo failed: " & ex.Message
                Return False
            Finally
                UndoRedoInCorso = False
            End Try
        End Using
    End Function

    ' Helper: Applica "già esistente" ⇒ REPLACE in DB + memoria
    Private Sub ApplicaInsertDaOggetto(obj As IOggettoDraw,
                                   Optional trans As SQLiteTransaction = Nothing)
        ' Memory is updated first through ReplaceInMemoria, so inserting an object that is already
        ' listed swaps it instead of duplicating it. Both branches pass the snapshot's own ID to
        ' DB_AggiungiOggetto; they differ only in whether the transaction is passed.
        If obj Is Nothing Then Exit Sub
        ReplaceInMemoria(obj)
        If trans IsNot Nothing Then
            DB_AggiungiOggetto(obj, trans, obj.ID)
        Else
            DB_AggiungiOggetto(obj, obj.ID)
        End If
    End Sub

    ' Helper: Applica "non esistente" ⇒ DELETE dal DB + memoria
    Private Sub ApplicaDeleteDaOggetto(obj As IOggettoDraw,
                                   Optional trans As SQLiteTransaction = Nothing)
        ' RimuoviDaMemoria removes only this object from its own list. Children of a composite
        ' that sit in the lists are not removed by this call.
        If obj Is Nothing Then Exit Sub
        RimuoviDaMemoria(obj)
        If trans IsNot Nothing Then
            DB_EliminaOggetto(obj, trans)
        Else
            DB_EliminaOggetto(obj, Nothing)
        End If
    End Sub

    ' Helper: Applica "modificato" ⇒ UPDATE (o INSERT se la riga manca) in DB + memoria
    Private Sub ApplicaUpdateDaOggetto(obj As IOggettoDraw,
                                   Optional trans As SQLiteTransaction = Nothing)
        If obj Is Nothing Then Exit Sub
        ' The list entry is swapped for the parsed snapshot instance, not updated field by field.
        ' Any reference to the old instance therefore no longer matches the listed object.
        ReplaceInMemoria(obj)
        ' Upsert sull'ID, come la memoria: nel Redo un figlio scollegato (ModifiedPost) torna anche
        ' se la cancellazione del composto (DeletedAnte, applicata prima) lo ha tolto dal DB a cascata.
        If trans IsNot Nothing Then
            DB_AggiungiOggetto(obj, trans, obj.ID)
        Else
            DB_AggiungiOggetto(obj, obj.ID)
        End If
    End Sub

#Region "Aggiunta Oggetto in Memoria"

    ''' <summary>
    ''' Appends the object to the list for its runtime type, and the first matching Case wins. There
    ''' is no check for an existing entry with the same ID. Poliedro and OggettoComposto get a
    ''' non-blank description. When a name set is passed, the first occurrence of a name is added to
    ''' the set and a repeat is renamed through UniqueCopyName. Unhandled types are ignored.
    ''' </summary>
    Public Sub InserisciInMemoria(o As IOggettoDraw,
                               Optional ouNames As HashSet(Of String) = Nothing,
                               Optional ocNames As HashSet(Of String) = Nothing)
        If o Is Nothing Then Exit Sub

        Select Case True
            ' ---------------- 2D vettoriali ----------------
            Case TypeOf o Is Linea
                Linee.Add(DirectCast(o, Linea))

            Case TypeOf o Is Polilinea
                Polilinee.Add(DirectCast(o, Polilinea))

            Case TypeOf o Is Curva
                Curve.Add(DirectCast(o, Curva))

            Case TypeOf o Is Superficie
                Superfici.Add(DirectCast(o, Superficie))

            Case TypeOf o Is Arco
                Archi.Add(DirectCast(o, Arco))

            Case TypeOf o Is Cerchio
                Cerchi.Add(DirectCast(o, Cerchio))

            Case TypeOf o Is Testo
                Testi.Add(DirectCast(o, Testo))

            Case TypeOf o Is Immagine
                Immagini.Add(DirectCast(o, Immagine))

            Case TypeOf o Is Quota
                Quote.Add(DirectCast(o, Quota))

            ' ---------------- 3D vettoriali ----------------
            Case TypeOf o Is Sfera
                Sfere.Add(DirectCast(o, Sfera))

            Case TypeOf o Is Cubo
                Cubi.Add(DirectCast(o, Cubo))

            Case TypeOf o Is Cilindro
                Cilindri.Add(DirectCast(o, Cilindro))

            Case TypeOf o Is Piramide
                Piramidi.Add(DirectCast(o, Piramide))

            Case TypeOf o Is Parallelepipedo
                Parallelepipedi.Add(DirectCast(o, Parallelepipedo))

            Case TypeOf o Is Cono
                Coni.Add(DirectCast(o, Cono))

            Case TypeOf o Is Poliedro
                ' titolo già “normalizzato” dal chiamante, ma rafforziamo l’unicità subito prima dell’inserimento in memoria per evitare che eventuali
                ' Redo/inserimenti successivi introducano duplicati.
                Dim p = DirectCast(o, Poliedro)
                ' Example: with ouNames already holding "Poliedro", a blank description becomes
                ' "Poliedro", Add returns False, and the final name comes from UniqueCopyName.
                ' Without a set, a blank description simply becomes "Poliedro".
                Dim desc = If(String.IsNullOrWhiteSpace(p.Descrizione), "Poliedro", p.Descrizione)
                If ouNames IsNot Nothing Then
                    If Not ouNames.Add(desc) Then
                        p.Descrizione = UniqueCopyName(desc, ouNames)
                    Else
                        p.Descrizione = desc
                    End If
                Else
                    p.Descrizione = desc
                End If
                Poliedri.Add(p)

            Case TypeOf o Is OggettoComposto
                Dim p = DirectCast(o, OggettoComposto)
                ' Same naming rule as for polyhedra, using ocNames and the default
                ' "OggettoComposto".
                Dim desc = If(String.IsNullOrWhiteSpace(p.Descrizione), "OggettoComposto", p.Descrizione)
                If ocNames IsNot Nothing Then
                    If Not ocNames.Add(desc) Then
                        p.Descrizione = UniqueCopyName(desc, ocNames)
                    Else
                        p.Descrizione = desc
                    End If
                Else
                    p.Descrizione = desc
                End If
                OggettiComposti.Add(p)
        End Select
    End Sub

    ''' <summary>
    ''' Tries List.Remove with the given instance first. Snapshots from OggettoFromString are new
    ''' instances, so the fallback removes the first entry with the same ID in the matching list.
    ''' Only one entry is removed, only the top-level lists are searched, and an object that is not
    ''' found is a no-op.
    ''' </summary>
    Public Sub RimuoviDaMemoria(o As IOggettoDraw)
        If o Is Nothing Then Exit Sub

        Select Case True
            Case TypeOf o Is Linea
                If Not Linee.Remove(DirectCast(o, Linea)) Then
                    Dim t = DirectCast(o, Linea)
                    Dim ii = Linee.FindIndex(Function(q) q IsNot Nothing AndAlso q.ID = t.ID)
                    If ii >= 0 Then Linee.RemoveAt(ii)
                End If
            Case TypeOf o Is Polilinea
                If Not Polilinee.Remove(DirectCast(o, Polilinea)) Then
                    Dim t = DirectCast(o, Polilinea)
                    Dim ii = Polilinee.FindIndex(Function(q) q IsNot Nothing AndAlso q.ID = t.ID)
                    If ii >= 0 Then Polilinee.RemoveAt(ii)
                End If
            Case TypeOf o Is Curva
                If Not Curve.Remove(DirectCast(o, Curva)) Then
                    Dim t = DirectCast(o, Curva)
                    Dim ii = Curve.FindIndex(Function(q) q IsNot Nothing AndAlso q.ID = t.ID)
                    If ii >= 0 Then Curve.RemoveAt(ii)
                End If
            Case TypeOf o Is Superficie
                If Not Superfici.Remove(DirectCast(o, Superficie)) Then
                    Dim t = DirectCast(o, Superficie)
                    Dim ii = Superfici.FindIndex(Function(q) q IsNot Nothing AndAlso q.ID = t.ID)
                    If ii >= 0 Then Superfici.RemoveAt(ii)
                End If
            Case TypeOf o Is Arco
                If Not Archi.Remove(DirectCast(o, Arco)) Then
                    Dim t = DirectCast(o, Arco)
                    Dim ii = Archi.FindIndex(Function(q) q IsNot Nothing AndAlso q.ID = t.ID)
                    If ii >= 0 Then Archi.RemoveAt(ii)
                End If
            Case TypeOf o Is Cerchio
                If Not Cerchi.Remove(DirectCast(o, Cerchio)) Then
                    Dim t = DirectCast(o, Cerchio)
                    Dim ii = Cerchi.FindIndex(Function(q) q IsNot Nothing AndAlso q.ID = t.ID)
                    If ii >= 0 Then Cerchi.RemoveAt(ii)
                End If
            Case TypeOf o Is Testo
                If Not Testi.Remove(DirectCast(o, Testo)) Then
                    Dim t = DirectCast(o, Testo)
                    Dim ii = Testi.FindIndex(Function(q) q IsNot Nothing AndAlso q.ID = t.ID)
                    If ii >= 0 Then Testi.RemoveAt(ii)
                End If
            Case TypeOf o Is Immagine
                If Not Immagini.Remove(DirectCast(o, Immagine)) Then
                    Dim t = DirectCast(o, Immagine)
                    Dim ii = Immagini.FindIndex(Function(q) q IsNot Nothing AndAlso q.ID = t.ID)
                    If ii >= 0 Then Immagini.RemoveAt(ii)
                End If
            Case TypeOf o Is Quota
                If Not Quote.Remove(DirectCast(o, Quota)) Then
                    Dim t = DirectCast(o, Quota)
                    Dim ii = Quote.FindIndex(Function(q) q IsNot Nothing AndAlso q.ID = t.ID)
                    If ii >= 0 Then Quote.RemoveAt(ii)
                End If
            Case TypeOf o Is Sfera
                If Not Sfere.Remove(DirectCast(o, Sfera)) Then
                    Dim t = DirectCast(o, Sfera)
                    Dim ii = Sfere.FindIndex(Function(q) q IsNot Nothing AndAlso q.ID = t.ID)
                    If ii >= 0 Then Sfere.RemoveAt(ii)
                End If
            Case TypeOf o Is Cubo
                If Not Cubi.Remove(DirectCast(o, Cubo)) Then
                    Dim t = DirectCast(o, Cubo)
                    Dim ii = Cubi.FindIndex(Function(q) q IsNot Nothing AndAlso q.ID = t.ID)
                    If ii >= 0 Then Cubi.RemoveAt(ii)
                End If
            Case TypeOf o Is Cilindro
                If Not Cilindri.Remove(DirectCast(o, Cilindro)) Then
                    Dim t = DirectCast(o, Cilindro)
                    Dim ii = Cilindri.FindIndex(Function(q) q IsNot Nothing AndAlso q.ID = t.ID)
                    If ii >= 0 Then Cilindri.RemoveAt(ii)
                End If
            Case TypeOf o Is Piramide
                If Not Piramidi.Remove(DirectCast(o, Piramide)) Then
                    Dim t = DirectCast(o, Piramide)
                    Dim ii = Piramidi.FindIndex(Function(q) q IsNot Nothing AndAlso q.ID = t.ID)
                    If ii >= 0 Then Piramidi.RemoveAt(ii)
                End If
            Case TypeOf o Is Parallelepipedo
                If Not Parallelepipedi.Remove(DirectCast(o, Parallelepipedo)) Then
                    Dim t = DirectCast(o, Parallelepipedo)
                    Dim ii = Parallelepipedi.FindIndex(Function(q) q IsNot Nothing AndAlso q.ID = t.ID)
                    If ii >= 0 Then Parallelepipedi.RemoveAt(ii)
                End If
            Case TypeOf o Is Cono
                If Not Coni.Remove(DirectCast(o, Cono)) Then
                    Dim t = DirectCast(o, Cono)
                    Dim ii = Coni.FindIndex(Function(q) q IsNot Nothing AndAlso q.ID = t.ID)
                    If ii >= 0 Then Coni.RemoveAt(ii)
                End If
            Case TypeOf o Is Poliedro
                If Not Poliedri.Remove(DirectCast(o, Poliedro)) Then
                    Dim t = DirectCast(o, Poliedro)
                    Dim ii = Poliedri.FindIndex(Function(q) q IsNot Nothing AndAlso q.ID = t.ID)
                    If ii >= 0 Then Poliedri.RemoveAt(ii)
                End If
            Case TypeOf o Is OggettoComposto
                If Not OggettiComposti.Remove(DirectCast(o, OggettoComposto)) Then
                    Dim t = DirectCast(o, OggettoComposto)
                    Dim ii = OggettiComposti.FindIndex(Function(q) q IsNot Nothing AndAlso q.ID = t.ID)
                    If ii >= 0 Then
                        OggettiComposti.RemoveAt(ii)
                    End If
                End If
        End Select
    End Sub

    ''' <summary>
    ''' Remove then insert, so the list ends up holding this instance, appended at the end, in place
    ''' of any entry with the same ID. Children of a composite are replaced recursively. A child not
    ''' yet listed is simply added, because its removal is a no-op. No name sets are passed, so
    ''' descriptions are only defaulted when blank, not made unique.
    ''' </summary>
    Private Sub ReplaceInMemoria(o As IOggettoDraw)
        If o Is Nothing Then Exit Sub
        RimuoviDaMemoria(o) ' toglie il precedente (se c’era)
        InserisciInMemoria(o) ' inserisce la "verità DB"
        ' I figli viaggiano dentro l'istantanea del composto: prendono il posto di quelli nelle liste
        If TypeOf o Is OggettoComposto AndAlso DirectCast(o, OggettoComposto).Figli IsNot Nothing Then
            For Each figlio In DirectCast(o, OggettoComposto).Figli
                ReplaceInMemoria(figlio)
            Next
        End If
    End Sub

#End Region

#Region "Aggiunta Oggetti in One Shot"

    ''' <summary>
    ''' Records a separate CreatedPost snapshot for the root and for every descendant, in the order
    ''' EnumerateDeep yields them. Undo and Redo then delete or insert each node on its own, as well
    ''' as the composite that carries them.
    ''' </summary>
    Public Sub AddCreatedPostDeep(root As IOggettoDraw)
        If root Is Nothing Then Exit Sub
        For Each obj In EnumerateDeep(root)
            AddCreatedPost(obj) ' registra la creazione di TUTTI i nodi
        Next
    End Sub

    ''' <summary>
    ''' Walks the tree depth-first, parent before children. Example: composite C with child A and
    ''' composite D holding B yields C, A, D, B. A null node yields nothing.
    ''' </summary>
    Private Iterator Function EnumerateDeep(o As IOggettoDraw) As IEnumerable(Of IOggettoDraw)
        If o Is Nothing Then Exit Function
        Yield o
        If TypeOf o Is OggettoComposto Then
            Dim cg = DirectCast(o, OggettoComposto)
            If cg.Figli IsNot Nothing Then
                For Each figlio In cg.Figli
                    For Each x In EnumerateDeep(figlio)
                        Yield x
                    Next
                Next
            End If
        End If
    End Function

#End Region

#Region "Proprieta' di oggetti"

    ''' <summary>
    ''' Sets o's parent to idPadre, then each child's parent to o's own ID, down the whole tree.
    ''' Example: composite 10 placed in 20 with child 5 gives 10 the parent 20 and 5 the parent 10.
    ''' </summary>
    Private Sub ImpostaPadreRicorsivo(o As IOggettoDraw, idPadre As Integer)
        If o Is Nothing Then Exit Sub
        o.IdOggettoPadre = idPadre
        If TypeOf o Is OggettoComposto Then
            Dim comp = DirectCast(o, OggettoComposto)
            If comp.Figli IsNot Nothing Then
                For Each figlio In comp.Figli
                    ImpostaPadreRicorsivo(figlio, comp.ID)
                Next
            End If
        End If
    End Sub

    ''' <summary>
    ''' Opens a "Proprietà" row and records a before snapshot of every selected object ahead of any
    ''' change. It does nothing during a replay or when a session is already open, so a second call
    ''' before EndProprieta neither opens a row nor retakes snapshots. Until EndProprieta runs,
    ''' BeginRigo is blocked.
    ''' </summary>
    Public Sub BeginProprieta()
        If UndoRedoInCorso OrElse ProprietaInCorso Then Exit Sub
        BeginRigo("Proprietà")
        ' The flag is raised only after BeginRigo, because BeginRigo returns early while it is
        ' True.
        ProprietaRigoIndex = PosizioneUR      ' mi tengo il rigo di questa modifica
        ProprietaInCorso = True

        ' ANTE: snapshot degli oggetti selezionati PRIMA di toccarli
        For Each obj In OggettiSelezionati
            If obj IsNot Nothing Then AddModifiedAnte(obj)
        Next
    End Sub

    ''' <summary>
    ''' Rebuilds the row's modified pairs. For each before snapshot it finds the live object by tag
    ''' and ID. A pair is kept only if the serialization changed, and a snapshot whose object has
    ''' vanished is moved to DeletedAnte. Unchanged objects drop out. A row left with no created,
    ''' deleted or after entries is removed from the history. Early exits still run Finally, which
    ''' closes the session.
    ''' </summary>
    Public Sub EndProprieta()
        If Not ProprietaInCorso Then Exit Sub
        Try
            If ProprietaRigoIndex < 0 OrElse ProprietaRigoIndex >= RegistroUndoRedo.Count Then Exit Sub
            Dim rigo = RegistroUndoRedo(ProprietaRigoIndex)
            If rigo Is Nothing Then Exit Sub

            ' POST + filtro ANTE/POST per ID+TIPO
            Dim anteKeep As New List(Of String)
            ' anteKeep and postFin grow in step, so afterwards entry k of ModifiedAnte and entry k
            ' of ModifiedPost describe the same object.
            Dim postFin As New List(Of String)

            For Each anteStr In rigo.ModifiedAnte
                Dim t As String = "", idOgg As Integer = 0
                ParseTipoIdDaSerialized(anteStr, t, idOgg)
                ' A snapshot whose tag is empty or whose ID is 0 or less is kept as both before
                ' and after. Undo and Redo then both restore it as recorded.
                If idOgg <= 0 OrElse String.IsNullOrEmpty(t) Then
                    ' fallback prudente: tienilo com'è sia come ANTE che come POST
                    anteKeep.Add(anteStr)
                    postFin.Add(anteStr)
                    Continue For
                End If

                Dim live = TrovaOggettoLive(t, idOgg)
                If live Is Nothing Then
                    ' l’hanno eliminato durante la proprietà → spostalo in DeletedAnte
                    rigo.AddDeletedAnte(anteStr)
                    Continue For
                End If

                Dim postStr = OggettoToString(live)
                ' The comparison covers the whole serialization, so any field change, including a
                ' change inside a composite's children, keeps the pair. Example: if only ZOrder
                ' went from 0 to 2, the strings differ and the pair is kept.
                If postStr <> anteStr Then
                    anteKeep.Add(anteStr)   ' ok per l’Undo
                    postFin.Add(postStr)    ' stato post dopo la proprietà
                End If
            Next

            rigo.ModifiedAnte.Clear()
            rigo.ModifiedPost.Clear()
            rigo.ModifiedAnte.AddRange(anteKeep)
            rigo.ModifiedPost.AddRange(postFin)

            ' Se il rigo non ha più effetto, rimuovilo
            If rigo.CreatedPost.Count = 0 AndAlso rigo.DeletedAnte.Count = 0 AndAlso rigo.ModifiedPost.Count = 0 Then
                ' RemoveRigoAt also moves PosizioneUR back, so an edit that changed nothing leaves
                ' no empty step to undo.
                RemoveRigoAt(ProprietaRigoIndex)
            End If

        Finally
            ProprietaInCorso = False
            ProprietaRigoIndex = -1
        End Try
    End Sub

    ' Rimuove un rigo e mantiene l'integrità della storia/cursore
    Public Sub RemoveRigoAt(idx As Integer)
        ' Removes one row and renumbers PosRigo. The cursor moves down one when it was at or above
        ' the removed row, so it keeps pointing at the same applied edit, or at the one before the
        ' removed row. Example: with four rows and PosizioneUR = 3, removing index 1 leaves three
        ' rows with PosizioneUR = 2. With PosizioneUR = 1, removing index 3 leaves it at 1.
        If UndoRedoInCorso Then Exit Sub
        If idx < 0 OrElse idx >= RegistroUndoRedo.Count Then Exit Sub

        ' 1) elimina
        RegistroUndoRedo.RemoveAt(idx)

        ' 2) reindicizza PosRigo 0..n
        For k = 0 To RegistroUndoRedo.Count - 1
            RegistroUndoRedo(k).PosRigo = k
        Next

        ' 3) aggiusta PosizioneUR come se avessi annullato fino a 'idx-1'
        If RegistroUndoRedo.Count = 0 Then
            PosizioneUR = -1
        Else
            If PosizioneUR >= idx Then
                PosizioneUR -= 1
            End If
            ' clamp
            If PosizioneUR < -1 Then PosizioneUR = -1
            If PosizioneUR > RegistroUndoRedo.Count - 1 Then PosizioneUR = RegistroUndoRedo.Count - 1
        End If

        ' 4) se era il rigo di una proprietà attiva, aggiusta l'indice mantenuto
        If ProprietaRigoIndex > idx Then
            ' Only a removal before the property row shifts this index. Removing the property row
            ' itself leaves the index unchanged.
            ProprietaRigoIndex -= 1
        End If
    End Sub

    Private Sub ParseTipoIdDaSerialized(ser As String,
                                    ByRef tipo As String,
                                    ByRef id As Integer)
        ' Reads only the tag and the second field, which holds the ID in every OggettoToString
        ' format. Example: "CUBO|12|..." gives "CUBO" and 12. Fewer than two fields, or a
        ' non-numeric ID, leaves id at 0.
        tipo = "" : id = 0
        If String.IsNullOrWhiteSpace(ser) Then Exit Sub
        Dim p = ser.Split("|"c)
        If p.Length >= 2 Then
            tipo = p(0).Trim().ToUpperInvariant()
            Integer.TryParse(p(1).Trim(), Globalization.NumberStyles.Integer, Globalization.CultureInfo.InvariantCulture, id)
        End If
    End Sub

    ''' <summary>
    ''' Finds the live object for a tag and ID. It looks first in the top-level list for that tag,
    ''' then recursively through every composite. An unknown tag skips the first step. Only the
    ''' first match is returned.
    ''' </summary>
    Private Function TrovaOggettoLive(tipo As String, id As Integer) As IOggettoDraw
        ' 1) prova nelle liste top-level (veloce)
        Dim r As IOggettoDraw = Nothing
        Select Case tipo
            Case "LINEA" : r = Linee.FirstOrDefault(Function(x) x.ID = id)
            Case "POLILINEA" : r = Polilinee.FirstOrDefault(Function(x) x.ID = id)
            Case "CURVA" : r = Curve.FirstOrDefault(Function(x) x.ID = id)
            Case "SUPERFICIE" : r = Superfici.FirstOrDefault(Function(x) x.ID = id)
            Case "CERCHIO" : r = Cerchi.FirstOrDefault(Function(x) x.ID = id)
            Case "ARCO" : r = Archi.FirstOrDefault(Function(x) x.ID = id)
            Case "TESTO" : r = Testi.FirstOrDefault(Function(x) x.ID = id)
            Case "IMMAGINE" : r = Immagini.FirstOrDefault(Function(x) x.ID = id)
            Case "QUOTA" : r = Quote.FirstOrDefault(Function(x) x.ID = id)
            Case "CUBO" : r = Cubi.FirstOrDefault(Function(x) x.ID = id)
            Case "SFERA" : r = Sfere.FirstOrDefault(Function(x) x.ID = id)
            Case "CILINDRO" : r = Cilindri.FirstOrDefault(Function(x) x.ID = id)
            Case "PIRAMIDE" : r = Piramidi.FirstOrDefault(Function(x) x.ID = id)
            Case "CONO" : r = Coni.FirstOrDefault(Function(x) x.ID = id)
            Case "PARALLELEPIPEDO" : r = Parallelepipedi.FirstOrDefault(Function(x) x.ID = id)
            Case "POLIEDRO" : r = Poliedri.FirstOrDefault(Function(x) x.ID = id)
            Case "OGGETTOCOMPOSTO" : r = OggettiComposti.FirstOrDefault(Function(x) x.ID = id)
        End Select
        If r IsNot Nothing Then Return r

        ' 2) ricerca ricorsiva (figli di compositi)
        For Each c In OggettiComposti
            Dim trovato = TrovaInCompostoRicorsivo(c, tipo, id)
            If trovato IsNot Nothing Then Return trovato
        Next

        Return Nothing
    End Function

    Private Function TrovaInCompostoRicorsivo(root As IOggettoDraw,
                                          tipo As String,
                                          id As Integer) As IOggettoDraw
        If root Is Nothing Then Return Nothing
        ' Matches by the upper-cased runtime type name. That name equals the serialization tag for
        ' each type handled here, e.g. Linea gives "LINEA" and OggettoComposto gives
        ' "OGGETTOCOMPOSTO". A composite is checked itself before its children.
        If root.GetType().Name.ToUpperInvariant() = tipo AndAlso root.ID = id Then Return root
        If TypeOf root Is OggettoComposto Then
            Dim comp = DirectCast(root, OggettoComposto)
            If comp.Figli IsNot Nothing Then
                For Each figlio In comp.Figli
                    Dim x = TrovaInCompostoRicorsivo(figlio, tipo, id)
                    If x IsNot Nothing Then Return x
                Next
            End If
        End If
        Return Nothing
    End Function

#End Region

    ''' <summary>
    ''' One history step: an action label plus four lists of snapshots produced by OggettoToString.
    ''' </summary>
    Public Class RigoRegistroUndoRedo
        ''' <summary>
        ''' Mirrors the row's index in RegistroUndoRedo, as kept by BeginRigo and RemoveRigoAt.
        ''' </summary>
        Public Property PosRigo As Integer
        Public Property Azione As String = ""

        ' Stringhe serializzate:
        ' CreatedPost / DeletedAnte  = 1 entry (snapshot)
        ' ModifiedAnte / ModifiedPost = 2 entry (coppia pre/post)

        Public ReadOnly CreatedPost As New List(Of String)
        ''' <summary>
        ''' ReadOnly fixes only the list references. Their contents still change, for example when
        ''' EndProprieta clears and refills the modified pairs.
        ''' </summary>
        Public ReadOnly DeletedAnte As New List(Of String)
        Public ReadOnly ModifiedAnte As New List(Of String)
        Public ReadOnly ModifiedPost As New List(Of String)

        ''' <summary>
        ''' Blank strings are ignored and exact duplicate strings are skipped, but two different
        ''' snapshots of the same object are both kept. Undo and Redo apply them in list order, so
        ''' the later one is the state that remains.
        ''' </summary>
        Private Shared Sub AddUniqueCore(list As List(Of String), s As String)
            If list Is Nothing OrElse String.IsNullOrWhiteSpace(s) Then Exit Sub
            ' Più oggetti ammessi, ma si saltano le vere ripetizioni
            If Not list.Contains(s) Then list.Add(s)
        End Sub

        Public Sub AddCreatedPost(s As String)
            AddUniqueCore(CreatedPost, s)
        End Sub
        Public Sub AddDeletedAnte(s As String)
            AddUniqueCore(DeletedAnte, s)
        End Sub
        Public Sub AddModifiedAnte(s As String)
            AddUniqueCore(ModifiedAnte, s)
        End Sub
        Public Sub AddModifiedPost(s As String)
            AddUniqueCore(ModifiedPost, s)
        End Sub
    End Class

End Module

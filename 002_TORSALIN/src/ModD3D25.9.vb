' Mirrors drawing objects across an axis given by two points, in a way that depends on the current
' view type. SpecchiaOggettiSelezionati is the entry point. It either copies the selection or
' works on it in place, expands composites into their descendants, mirrors only the top-level
' objects through SpecchiaOggetto, and saves the expanded set with DB_ModificaOggettiSelezionati.
' Outside an undo/redo replay it wraps the work in a "Specchio" undo step: copies are recorded as
' created, pre-state is captured before any change, and post-state after. SpecchiaOggetto
' dispatches by type to SpecchiaPunto; rotated solids go through helpers that combine a line
' intersection with a rotation about that point and a new orientation angle.
Partial Public Module ModD3d25



    ''' <summary>
    ''' RimuoviPrec False mirrors copies from CopiaOggettiSelezionatiCore and leaves the selection
    ''' untouched; True mirrors the selected objects themselves. A Nothing or empty selection
    ''' returns before any undo step is opened.
    ''' </summary>
    Public Sub SpecchiaOggettiSelezionati(OggettiSel As HashSet(Of IOggettoDraw), p1 As Point3D, p2 As Point3D, RimuoviPrec As Boolean)
        If OggettiSel Is Nothing OrElse OggettiSel.Count = 0 Then Exit Sub

        ' --- MODALITÀ UNDO/REDO (Caching/Restore) ---
        If ModUndoRedo.UndoRedoInCorso Then
            ' 1. Costruzione Insieme di Lavoro (Sorgenti)
            Dim HashPieno As HashSet(Of IOggettoDraw)
            ' During undo/redo replay no snapshots are recorded; the objects are only transformed
            ' and saved, then the method returns.
            If Not RimuoviPrec Then
                ' Creiamo copie distintamente per poterle manipolare e mantenere lo stato originale intatto
                HashPieno = CopiaOggettiSelezionatiCore(OggettiSel, 0, 0, 0, False, "")
            Else
                ' Specchia in posto (non richiede copie per mantenere originale, ma per uniformità usiamo la stessa logica)
                HashPieno = New HashSet(Of IOggettoDraw)(OggettiSel, ReferenceEqualityComparer.Instance)
            End If

            ' 2. Espansione Universale (Radici + Figli)
            Dim HashEspanso As HashSet(Of IOggettoDraw) = EspandiConFigli(HashPieno)

            ' 3. Trasformazione
            For Each ogg In HashPieno
                If ogg Is Nothing Then Continue For
                ' Only the set before expansion is mirrored here, because SpecchiaOggetto already
                ' recurses into composite children; the expanded set is used only for saving.
                SpecchiaOggetto(ogg, p1, p2)
            Next

            ' 4. Persistenza
            DB_ModificaOggettiSelezionati(HashEspanso)
            ' Exiting here keeps the replay out of the BeginRigo block below, so replaying a step
            ' never records a new one.
            Exit Sub
        End If

        ' --- MODALITÀ OPERATIVA (Snapshot Undo/Redo) ---
        ' Modifica/Rimozione tramite snapshot (stato "Pre")
        ModUndoRedo.BeginRigo("Specchio")

        Dim sourcesToTransform As HashSet(Of IOggettoDraw)

        If Not RimuoviPrec Then
            ' Caso COPIA: Crea copie e aggiungile come NUOVE
            sourcesToTransform = CopiaOggettiSelezionatiCore(OggettiSel, 0, 0, 0, False, "")
            ' Each copy and all of its descendants are registered as created, so undoing the step
            ' can remove the whole copied tree and not just its roots.
            Dim TuttiDaAggiungere As HashSet(Of IOggettoDraw) = EspandiConFigli(sourcesToTransform)
            For Each fOg In TuttiDaAggiungere
                If fOg IsNot Nothing Then
                    ModUndoRedo.AddCreatedPost(fOg)
                End If
            Next
        Else
            ' Caso SPECCHIO IN POSTO: Modifica originali
            sourcesToTransform = New HashSet(Of IOggettoDraw)(OggettiSel, ReferenceEqualityComparer.Instance)
        End If

        ' Raccogli tutti i target di modifica (stato "Pre")
        Dim allTargets As HashSet(Of IOggettoDraw) = EspandiConFigli(sourcesToTransform)

        ' Logica di filtraggio dei figli connessi ai padri (evita duplicati in snapshot)
        Dim finalTargetsForModPre As List(Of IOggettoDraw) = FiltraPerSnapshot(allTargets)

        ' Salva stato precedente
        For Each ogg In finalTargetsForModPre
            ' Only the objects kept by FiltraPerSnapshot are snapshotted and mirrored. Mirroring a
            ' composite already moves its children, so mirroring a child a second time would apply
            ' the reflection twice and put it back where it started. The pre-state must be
            ' captured in this loop, before the mirroring loop below changes any coordinates.
            If ogg IsNot Nothing Then ModUndoRedo.AddModifiedAnte(ogg)
        Next

        ' Applica trasformazione
        For Each ogg In finalTargetsForModPre
            ' Mirroring happens strictly between the Ante and Post loops; if the order changed,
            ' the undo step would store identical before and after states.
            If ogg IsNot Nothing Then SpecchiaOggetto(ogg, p1, p2)
        Next

        ' Salva stato successivo e persistenza
        DB_ModificaOggettiSelezionati(allTargets)

        ' The post-state is taken after saving, over the same filtered list as the pre-state, so
        ' each snapshot pair refers to the same object.
        For Each ogg In finalTargetsForModPre
            If ogg IsNot Nothing Then ModUndoRedo.AddModifiedPost(ogg)
        Next
    End Sub

    ''' <summary>
    ''' Changes the object's geometry in place and keeps its identity. Composites are handled
    ''' recursively, and any type not listed only shows a warning and is left unchanged.
    ''' </summary>
    Public Sub SpecchiaOggetto(ogg As IOggettoDraw, p1 As Point3D, p2 As Point3D)
        Select Case True
            Case TypeOf ogg Is Linea
                Dim l As Linea = DirectCast(ogg, Linea)
                l.Punto1 = SpecchiaPunto(l.Punto1, p1, p2)
                l.Punto2 = SpecchiaPunto(l.Punto2, p1, p2)
            Case TypeOf ogg Is Polilinea
                Dim pl As Polilinea = CType(ogg, Polilinea)
                If pl.Punti IsNot Nothing Then
                    For i As Integer = 0 To pl.Punti.Count - 1
                        pl.Punti(i) = SpecchiaPunto(pl.Punti(i), p1, p2)
                    Next
                End If
            Case TypeOf ogg Is Curva
                Dim c As Curva = DirectCast(ogg, Curva)
                ' A Curva is moved by mirroring only its anchor point; no other point of it is
                ' changed here.
                c.Ancora = SpecchiaPunto(c.Ancora, p1, p2)
            Case TypeOf ogg Is Superficie
                Dim s As Superficie = DirectCast(ogg, Superficie)
                If s.Vertici IsNot Nothing Then
                    For i As Integer = 0 To s.Vertici.Count - 1
                        s.Vertici(i) = SpecchiaPunto(s.Vertici(i), p1, p2)
                    Next
                End If
                If s.VerticiInt IsNot Nothing Then
                    For i As Integer = 0 To s.VerticiInt.Count - 1
                        s.VerticiInt(i) = SpecchiaPunto(s.VerticiInt(i), p1, p2)
                    Next
                End If
            Case TypeOf ogg Is Arco
                Dim a As Arco = DirectCast(ogg, Arco)
                a.Centro = SpecchiaPunto(a.Centro, p1, p2)
                ' Lo specchio inverte il senso degli angoli
                Dim temp As New Point3D() With {.X = a.PuntoInizio.X, .Y = a.PuntoInizio.Y, .Z = a.PuntoInizio.Z}
                ' The arc's start and end are swapped after mirroring because a reflection
                ' reverses the direction of travel. temp keeps the old start, since PuntoInizio is
                ' overwritten before PuntoFine is computed.
                a.PuntoInizio = SpecchiaPunto(a.PuntoFine, p1, p2)
                a.PuntoFine = SpecchiaPunto(temp, p1, p2)
            Case TypeOf ogg Is Cerchio
                Dim cer As Cerchio = DirectCast(ogg, Cerchio)
                cer.Centro = SpecchiaPunto(cer.Centro, p1, p2)
            Case TypeOf ogg Is Testo
                Dim t As Testo = DirectCast(ogg, Testo)
                t.Posizione = SpecchiaPunto(t.Posizione, p1, p2)
            Case TypeOf ogg Is Immagine
                Dim im As Immagine = DirectCast(ogg, Immagine)
                im.Posizione = SpecchiaPunto(im.Posizione, p1, p2)
            Case TypeOf ogg Is Quota
                Dim q As Quota = DirectCast(ogg, Quota)
                q.Punto1 = SpecchiaPunto(q.Punto1, p1, p2)
                q.Punto2 = SpecchiaPunto(q.Punto2, p1, p2)
            Case TypeOf ogg Is Cubo
                SpecchiaCubo(CType(ogg, Cubo), p1, p2)
            Case TypeOf ogg Is Sfera
                Dim s As Sfera = CType(ogg, Sfera)
                s.Centro = SpecchiaPunto(s.Centro, p1, p2)
            Case TypeOf ogg Is Cilindro
                Dim c As Cilindro = CType(ogg, Cilindro)
                c.Punto1 = SpecchiaPunto(c.Punto1, p1, p2)
                c.Punto2 = SpecchiaPunto(c.Punto2, p1, p2)
            Case TypeOf ogg Is Piramide
                SpecchiaPiramide(CType(ogg, Piramide), p1, p2)
            Case TypeOf ogg Is Parallelepipedo
                SpecchiaParallelepipedo(CType(ogg, Parallelepipedo), p1, p2)
            Case TypeOf ogg Is Cono
                Dim co As Cono = CType(ogg, Cono)
                co.CentroBase = SpecchiaPunto(co.CentroBase, p1, p2)
                co.Vertice = SpecchiaPunto(co.Vertice, p1, p2)
            Case TypeOf ogg Is Poliedro
                Dim po As Poliedro = CType(ogg, Poliedro)
                For i As Integer = 0 To po.Vertici.Count - 1
                    po.Vertici(i) = SpecchiaPunto(po.Vertici(i), p1, p2)
                Next

            Case TypeOf ogg Is OggettoComposto
                Dim comp As OggettoComposto = DirectCast(ogg, OggettoComposto)
                ' The composite's centre and each child are mirrored with the same axis. Nested
                ' composites recurse again, so every level below is transformed exactly once.
                comp.Centro = SpecchiaPunto(comp.Centro, p1, p2)
                If comp.Figli IsNot Nothing Then
                    For Each figlio As IOggettoDraw In comp.Figli
                        SpecchiaOggetto(figlio, p1, p2)
                    Next
                End If

            Case Else
                MsgBox("Specchio: Tipo non gestito: " & ogg.GetType().Name, MsgBoxStyle.Exclamation)
        End Select
    End Sub

    ''' <summary>
    ''' Posizione is offset from the cube centre by the half-side vector (Lato/2, Lato/2) rotated by
    ''' Gamma. For example, Lato 2 and Gamma 0 give dx = dy = 1, and a corner at (0,0,0) gives the
    ''' centre (1,1,1). Punto1 and Punto2 set a line through that centre along the Gamma direction,
    ''' and it is intersected with the mirror axis.
    ''' </summary>
    Public Sub SpecchiaCubo(c As Cubo, P1 As Point3D, P2 As Point3D)
        Dim gr As Double = c.Gamma * Math.PI / 180
        Dim Nome As String = ""
        Dim psi As Double = DetAngoloRadP1P2eAsse(P1, P2, Nome)
        Dim dx As Double = Math.Cos(c.Gamma * Math.PI / 180) * c.Lato / 2 - Math.Sin(c.Gamma * Math.PI / 180) * c.Lato / 2
        Dim dy As Double = Math.Sin(c.Gamma * Math.PI / 180) * c.Lato / 2 + Math.Cos(c.Gamma * Math.PI / 180) * c.Lato / 2
        Dim Origine As New Point3D(c.Posizione.X + dx, c.Posizione.Y + dy, c.Posizione.Z + c.Lato / 2)
        Dim dx1 As Double = Math.Cos(gr)
        Dim dy1 As Double = Math.Sin(gr)
        Dim Punto1 As New Point3D(Origine.X + dx1, Origine.Y + dy1, Origine.Z)
        Dim Punto2 As New Point3D(Origine.X - dx1, Origine.Y - dy1, Origine.Z)
        Dim Int As Point3D = CalcolaIntersezioneAssi(Punto1, Punto2, P1, P2)
        ' When CalcolaIntersezioneAssi finds no intersection, the centre is mirrored and the
        ' corner is rebuilt with the same offset, so Gamma stays the same.
        If IsNothing(Int) Then
            Origine = SpecchiaPunto(Origine, P1, P2)
            c.Posizione = New Point3D(Origine.X - dx, Origine.Y - dy, Origine.Z - c.Lato / 2)
        Else
            ' Otherwise the corner is rotated about the intersection by 2*(psi - gr), and the new
            ' angle gr + gammaRot equals 2*psi - gr. For example, gr 0 and psi π/4 give a rotation
            ' of π/2 and Gamma 90. The two checks below bring the angle back into the range -π to
            ' π.
            Dim gammaRot As Double = 2 * (psi - gr)
            Dim pp1 As Point3D = RuotaAttornoAsse(c.Posizione, Int, gammaRot, Nome)
            ' Lo specchio inverte la rotazione: l'angolo è opposto
            Dim nGamma As Double = gr + gammaRot
            If nGamma > Math.PI Then nGamma -= Math.PI * 2
            If nGamma < -Math.PI Then nGamma += Math.PI * 2
            c.Posizione = pp1
            c.Gamma = nGamma * 180 / Math.PI
        End If
    End Sub

    ''' <summary>
    ''' Same method as SpecchiaCubo, but the centre offset uses the rotated vector (Lunghezza/2,
    ''' Larghezza/2) and the vertical half is Altezza/2.
    ''' </summary>
    Public Sub SpecchiaParallelepipedo(pa As Parallelepipedo, P1 As Point3D, P2 As Point3D)
        Dim gr As Double = pa.Gamma * Math.PI / 180
        Dim Nome As String = ""
        Dim psi As Double = DetAngoloRadP1P2eAsse(P1, P2, Nome)
        Dim dx As Double = Math.Cos(pa.Gamma * Math.PI / 180) * pa.Lunghezza / 2 - Math.Sin(pa.Gamma * Math.PI / 180) * pa.Larghezza / 2
        Dim dy As Double = Math.Sin(pa.Gamma * Math.PI / 180) * pa.Lunghezza / 2 + Math.Cos(pa.Gamma * Math.PI / 180) * pa.Larghezza / 2
        Dim Origine As New Point3D(pa.Posizione.X + dx, pa.Posizione.Y + dy, pa.Posizione.Z + pa.Altezza / 2)
        Dim dx1 As Double = Math.Cos(gr)
        Dim dy1 As Double = Math.Sin(gr)
        Dim Punto1 As New Point3D(Origine.X + dx1, Origine.Y + dy1, Origine.Z)
        Dim Punto2 As New Point3D(Origine.X - dx1, Origine.Y - dy1, Origine.Z)
        Dim Int As Point3D = CalcolaIntersezioneAssi(Punto1, Punto2, P1, P2)
        If IsNothing(Int) Then
            Origine = SpecchiaPunto(Origine, P1, P2)
            pa.Posizione = New Point3D(Origine.X - dx, Origine.Y - dy, Origine.Z - pa.Altezza / 2)
        Else
            Dim gammaRot As Double = 2 * (psi - gr)
            Dim pp1 As Point3D = RuotaAttornoAsse(pa.Posizione, Int, gammaRot, Nome)

            ' Lo specchio inverte la rotazione: l'angolo è opposto
            Dim nGamma As Double = gr + gammaRot
            If nGamma > Math.PI Then nGamma -= Math.PI * 2
            If nGamma < -Math.PI Then nGamma += Math.PI * 2

            pa.Posizione = pp1
            pa.Gamma = nGamma * 180 / Math.PI
        End If
    End Sub

    ''' <summary>
    ''' Unlike the box shapes, the orientation line passes straight through CentroBase, and both
    ''' CentroBase and Vertice are moved. The new Angolo is 2*psi - gr on both branches. For
    ''' example, Angolo 30 with psi π/2 becomes 150. The value is kept in the range above -π and up
    ''' to π.
    ''' </summary>
    Public Sub SpecchiaPiramide(p As Piramide, P1 As Point3D, P2 As Point3D)
        Dim gr As Double = p.Angolo * Math.PI / 180
        Dim Nome As String = ""
        Dim psi As Double = DetAngoloRadP1P2eAsse(P1, P2, Nome)
        Dim dx1 As Double = Math.Cos(gr)
        Dim dy1 As Double = Math.Sin(gr)
        Dim Punto1 As New Point3D(p.CentroBase.X + dx1, p.CentroBase.Y + dy1, p.CentroBase.Z)
        Dim Punto2 As New Point3D(p.CentroBase.X - dx1, p.CentroBase.Y - dy1, p.CentroBase.Z)
        Dim Int As Point3D = CalcolaIntersezioneAssi(Punto1, Punto2, P1, P2)
        Dim gammaRot As Double = 2 * (psi - gr)

        If IsNothing(Int) Then
            p.CentroBase = SpecchiaPunto(p.CentroBase, P1, P2)
            p.Vertice = SpecchiaPunto(p.Vertice, P1, P2)
            Dim nGamma As Double = 2 * psi - gr ' New rotation angle
            If nGamma > Math.PI Then nGamma -= Math.PI * 2
            If nGamma <= -Math.PI Then nGamma += Math.PI * 2
            p.Angolo = nGamma * 180 / Math.PI
        Else
            ' Both points are rotated about the same intersection by the same angle, so the
            ' base-to-apex distance is kept.
            Dim pp1 As Point3D = RuotaAttornoAsse(p.CentroBase, Int, gammaRot, Nome)
            Dim pp2 As Point3D = RuotaAttornoAsse(p.Vertice, Int, gammaRot, Nome)

            Dim ngamma As Double = 2 * psi - gr
            If ngamma > Math.PI Then ngamma -= Math.PI * 2
            If ngamma <= -Math.PI Then ngamma += Math.PI * 2

            p.CentroBase = pp1
            p.Vertice = pp2

            p.Angolo = (ngamma) * 180 / Math.PI
        End If
    End Sub

    ''' <summary>
    ''' Intersects the two infinite lines through a1-a2 and b1-b2 in the XY plane using the
    ''' determinant form. For example, a = (1,0)-(-1,0) and b = (0,1)-(0,-1) give det = 4 and the
    ''' point (0,0). A det under 0.0001 is treated as parallel. Because det grows with segment
    ''' length, that limit depends on how long the input segments are.
    ''' </summary>
    Public Function CalcolaIntersezioneAssi(a1 As Point3D, a2 As Point3D, b1 As Point3D, b2 As Point3D) As Point3D
        Dim det As Double = (a1.X - a2.X) * (b1.Y - b2.Y) - (a1.Y - a2.Y) * (b1.X - b2.X)
        If Math.Abs(det) < 0.0001 Then Return Nothing
        Dim px As Double = ((a1.X * a2.Y - a1.Y * a2.X) * (b1.X - b2.X) - (a1.X - a2.X) * (b1.X * b2.Y - b1.Y * b2.X)) / det
        Dim py As Double = ((a1.X * a2.Y - a1.Y * a2.X) * (b1.Y - b2.Y) - (a1.Y - a2.Y) * (b1.X * b2.Y - b1.Y * b2.X)) / det
        ' The lines are intersected in plan only, so the returned Z is just the mean of the four
        ' input Z values.
        Dim pz As Double = (a1.Z + a2.Z + b1.Z + b2.Z) / 4 ' Media Z
        Return New Point3D(px, py, pz)
    End Function

    ' Helper per simulare lo specchio del punto 
    Public Function SpecchiaPunto(p As Point3D, p1 As Point3D, p2 As Point3D) As Point3D
        ' Calcolo Vettore Asse
        Dim vista As String = DCglobale.TipoVista
        ' The reflection plane follows DCglobale.TipoVista, which is read on every call, so a
        ' change of view during an operation would mix planes.
        Select Case True
            Case vista.StartsWith("Assonometria"),
                 vista = "Manuale",
                 vista = "Alto", vista = "Basso"

                Dim dx As Double = p2.X - p1.X
                Dim dy As Double = p2.Y - p1.Y
                ' An axis whose two points coincide in plan has no direction, so the point is
                ' returned unchanged.
                If Math.Abs(dx) < 0.000001 AndAlso Math.Abs(dy) < 0.000001 Then Return p

                Dim u As Vector3D = New Vector3D(dx, dy, 0).Normalize()
                Dim normal As New Vector3D(-u.Y, u.X, 0)
                ' The normal lies in XY, so the point is reflected across the vertical plane
                ' through the axis and Z never changes. For example, axis (0,0)-(1,0) and p
                ' (2,3,5) give dist 3 and the result (2,-3,5).
                Dim dist As Double = Vector3D.Dot(New Vector3D(p.X - p1.X, p.Y - p1.Y, p.Z - p1.Z), normal)
                Dim pro As Vector3D = normal * dist
                Return New Point3D(p.X - 2 * pro.X, p.Y - 2 * pro.Y, p.Z - 2 * pro.Z)
            Case vista = "Fronte", vista = "Retro"
                ' In the front and back views only X is reflected about p1.X; p2 is not used.
                Return New Point3D(2 * p1.X - p.X, p.Y, p.Z)
            Case vista = "FacciaDX", vista = "FacciaSX"
                ' In the side views only Y is reflected about p1.Y.
                Return New Point3D(p.X, 2 * p1.Y - p.Y, p.Z)
            Case Else
                Return p
        End Select
    End Function

    ''' <summary>
    ''' Depth-first walk with an explicit stack that uses reference equality. Add returns False for
    ''' an object already seen, so shared or cyclic children are expanded only once and the loop
    ''' ends.
    ''' </summary>
    Private Function EspandiConFigli(roots As IEnumerable(Of IOggettoDraw)) As HashSet(Of IOggettoDraw)
        Dim risultato As New HashSet(Of IOggettoDraw)(ReferenceEqualityComparer.Instance)
        If roots Is Nothing Then Return risultato

        Dim pila As New Stack(Of IOggettoDraw)(roots.Where(Function(x) x IsNot Nothing))
        While pila.Count > 0
            Dim ogg As IOggettoDraw = pila.Pop()
            If ogg IsNot Nothing AndAlso risultato.Add(ogg) AndAlso TypeOf ogg Is OggettoComposto Then
                Dim comp As OggettoComposto = DirectCast(ogg, OggettoComposto)
                If comp.Figli IsNot Nothing Then
                    For Each figlio As IOggettoDraw In comp.Figli
                        If figlio IsNot Nothing Then pila.Push(figlio)
                    Next
                End If
            End If
        End While
        Return risultato
    End Function

    ''' <summary>
    ''' Keeps only the objects that are not descendants, at any depth, of a composite in the same
    ''' set. For example, {C, A, B} where C contains A gives {C, B}. Order follows the set's
    ''' enumeration.
    ''' </summary>
    Private Function FiltraPerSnapshot(allTargets As HashSet(Of IOggettoDraw)) As List(Of IOggettoDraw)
        Dim risultato As New List(Of IOggettoDraw)()
        If allTargets Is Nothing OrElse allTargets.Count = 0 Then Return risultato

        Dim composti As List(Of OggettoComposto) = allTargets.Where(Function(o) TypeOf o Is OggettoComposto).Cast(Of OggettoComposto)().ToList()
        Dim figliDeiComposti As New HashSet(Of IOggettoDraw)(ReferenceEqualityComparer.Instance)
        For Each comp As OggettoComposto In composti
            If comp.Figli IsNot Nothing Then
                Dim discendenti As HashSet(Of IOggettoDraw) = EspandiConFigli(comp.Figli)
                For Each figlio As IOggettoDraw In discendenti
                    figliDeiComposti.Add(figlio)
                Next
            End If
        Next

        For Each ogg As IOggettoDraw In allTargets
            If ogg IsNot Nothing AndAlso Not figliDeiComposti.Contains(ogg) Then
                risultato.Add(ogg)
            End If
        Next
        Return risultato
    End Function
End Module

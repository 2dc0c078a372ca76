' Draws the transient preview layer on the drawing surface for whichever command is named by
' ComandoDisegno.Descr, with clickSin giving the click phase that command has reached. It reads
' the shared context DCglobale, the points Punto1 to Punto3 held in ComandoDisegno, the preview
' list ObjPreview and, in later phases, the last stored entry of Superfici, Cilindri, Piramidi,
' Coni or Parallelepipedi. Every 3D point reaches the screen through Ruota3Dglobale followed by
' Proietta. Solids go through GeneraFacce, ProiettaFacce, a visibility filter, a sort on MediaZ
' and DisegnaFaccia. After the command-specific overlay the cursor is drawn last: a rotation image
' while dragging, otherwise a hover box or crosshair plus any object-snap marker.
Imports System.Drawing
Imports System.Drawing.Drawing2D

Partial Public Module ModD3d25

    ''' <summary>
    ''' clickSin is compared against 0, 1, 2 and higher values to pick the phase-specific drawing.
    ''' setPointCardCmd is only checked for the empty string, where it decides whether the hover box
    ''' may replace the crosshair.
    ''' </summary>
    Public Sub DisegnaOverlayAnteprima(clickSin As Integer, Optional setPointCardCmd As String = "")

        ' The local alias is read for colours, cursor size, view type and the Graphics target
        ' Output throughout, but the Distanza/Angolo branch reaches DCglobale.Output directly.
        Dim DC = DCglobale

        ' penDefault draws the cursor shapes and penGrid draws selection rectangles and reference
        ' lines; both are disposed by hand at the end of the method, not by Using.
        Dim penDefault As New Pen(DC.ColoreCursore)
        Dim penGrid As New Pen(DC.Colore0Grid, 1)
        ' Local copy, because the Ortho branch near the end shrinks it for the small crosshair
        ' without touching DC.DimensCursore.
        Dim dimCursore As Single = DC.DimensCursore
        ' Reassigned by each solid-preview branch to the faces that pass the visibility filter;
        ' the empty set created here is only a starting value.
        Dim facceVisibili As New HashSet(Of Faccia3D)

        ' The command name picks one of five groups: selection or edit commands, point-placement
        ' commands, two-point drawing commands, Disegna Quota and Info Oggetti; any other name
        ' draws no overlay, only the cursor.
        Select Case ComandoDisegno.Descr
            Case "Zoom Area", "Zoom Tutto", "Disegna Poliedro", "Disegna OggettoComposto", "Sposta", "Copia", "Estrudi", "Cancella", "Ruota", "Specchio", "Stira", "Scala", "Estendi", "Taglia", "Estendi2Fase", "Taglia2Fase", "Proprietà", "Esplodi", "Copia Negli Appunti", "Porta Avanti", "Porta Indietro", "Porta in Primo Piano", "Porta in Secondo Piano", "Nascondi", "Mostra Intersezioni"

                ' ==================================================================
                ' BLOCCO MOUSE-UP / CLICK SINISTRO (clickSin = 0)
                ' ==================================================================
                Select Case ComandoDisegno.Descr

                    ' For Disegna OggettoComposto, phase 0 marks the cursor with a small red dot,
                    ' and phase 2 draws the dashed selection box between Punto2 and Punto3; phase
                    ' 1 draws nothing here.
                    Case "Disegna OggettoComposto"
                        If clickSin = 0 Then
                            ' Puntini di selezione multipla
                            DC.Output.FillEllipse(Brushes.Red, CSng(DC.posCursore.X - 0.2 * dimCursore), CSng(DC.posCursore.Y - 0.2 * dimCursore), CSng(0.4 * dimCursore), CSng(0.4 * dimCursore))
                        ElseIf clickSin = 2 Then
                            ' Rettangolo tratteggiato di selezione
                            Dim selP2 = Proietta(Ruota3Dglobale(ComandoDisegno.Punto2, DC), DC)
                            Dim selP3 = Proietta(Ruota3Dglobale(ComandoDisegno.Punto3, DC), DC)
                            ' Min and Abs turn the two corners into a rectangle with non-negative
                            ' size whatever the drag direction, e.g. corners (50,80) and (20,30)
                            ' give X=20, Y=30, Width=30, Height=50, which DrawRectangle needs to
                            ' show anything.
                            Dim selRect As New RectangleF(Math.Min(selP2.X, selP3.X), Math.Min(selP2.Y, selP3.Y),
                                                    Math.Abs(selP3.X - selP2.X), Math.Abs(selP3.Y - selP2.Y))
                            ' penGrid is local to this call, so changing its dash style affects
                            ' only this call's later drawing with it.
                            penGrid.DashStyle = DashStyle.Dash
                            DC.Output.DrawRectangle(penGrid, selRect.X, selRect.Y, selRect.Width, selRect.Height)
                        End If

                    ' Every other command in the first group falls here; the overlays below are
                    ' stacked, so an edit preview, the intersections overlay and the selection
                    ' rectangle can all appear in the same frame.
                    Case Else
                        ' ==================================================================
                        ' A) EDITING DINAMICO: OVERLAY TAGLIA2FASE / ESTENDI2FASE
                        ' ==================================================================
                        If ObjPreviewAttivo Then

                            ' The Estendi2Fase preview has two layers: first the dashed blue
                            ' skeleton from each entry's Tratti1D polylines, then the resulting
                            ' geometry in orange on top of it.
                            If ComandoDisegno.Descr = "Estendi2Fase" Then
                                ' --- Scheletro esteso ---
                                Using penScheletro As New Pen(Color.Blue, 2)
                                    penScheletro.DashStyle = DashStyle.Dash
                                    ' Entries with a null or empty Tratti1D are skipped, and
                                    ' single-point strokes are skipped by the Count >= 2 test
                                    ' below, because a line needs two ends.
                                    For Each infoScheletro In ObjPreview
                                        If infoScheletro.Tratti1D IsNot Nothing AndAlso infoScheletro.Tratti1D.Count > 0 Then
                                            For Each trattoScheletro In infoScheletro.Tratti1D
                                                ' IMPORTANTE: Ruota e Proietta ogni punto per la vista corretta
                                                If trattoScheletro IsNot Nothing AndAlso trattoScheletro.Count >= 2 Then
                                                    ' Joins consecutive points, so a stroke of n points
                                                    ' gives n-1 dashed segments, e.g. 4 points give 3
                                                    ' lines.
                                                    For i As Integer = 0 To trattoScheletro.Count - 2
                                                        Dim P1 = Proietta(Ruota3Dglobale(trattoScheletro(i), DC), DC)
                                                        Dim P2 = Proietta(Ruota3Dglobale(trattoScheletro(i + 1), DC), DC)
                                                        DC.Output.DrawLine(penScheletro, P1, P2)
                                                    Next
                                                End If
                                            Next
                                        End If
                                    Next
                                End Using

                                ' --- Geometrie aggiornate ---
                                Using penAnteprima As New Pen(Color.Orange, 2)
                                    penAnteprima.Width = 2
                                    ' Each preview entry is drawn by the type of its Cluster:
                                    ' Linea as one segment, Polilinea as a connected path,
                                    ' Cilindro as a shaded solid; entries of any other type draw
                                    ' nothing.
                                    For Each info In ObjPreview
                                        ' CASO 1D: Linee e Polilinee
                                        If TypeOf info.Cluster Is Linea Then
                                            Dim lin As Linea = CType(info.Cluster, Linea)
                                            Dim P1 = Proietta(Ruota3Dglobale(lin.Punto1, DC), DC)
                                            Dim P2 = Proietta(Ruota3Dglobale(lin.Punto2, DC), DC)
                                            DC.Output.DrawLine(penAnteprima, P1, P2)
                                        ElseIf TypeOf info.Cluster Is Polilinea Then
                                            Dim poli As Polilinea = CType(info.Cluster, Polilinea)
                                            ' DrawLines needs at least two points, so polylines
                                            ' with a null point list or a single point are
                                            ' skipped.
                                            If poli.Punti IsNot Nothing AndAlso poli.Punti.Count > 1 Then
                                                Dim proiettati As New List(Of PointF)
                                                For Each punto In poli.Punti
                                                    proiettati.Add(Proietta(Ruota3Dglobale(punto, DC), DC))
                                                Next
                                                DC.Output.DrawLines(penAnteprima, proiettati.ToArray())
                                            End If

                                            ' CASO 2D: Superfici (Cilindri finti)
                                        ElseIf TypeOf info.Cluster Is Cilindro Then
                                            Dim cilInput As Cilindro = CType(info.Cluster, Cilindro)
                                            ' A new Cilindro is built from the input's axis and
                                            ' radius with a transparent fill and orange colour, so
                                            ' changing its end points below leaves info.Cluster
                                            ' untouched.
                                            Dim cilPreview As New Cilindro() With {
                                                .Punto1 = cilInput.Punto1,
                                                .Punto2 = cilInput.Punto2,
                                                .Raggio = cilInput.Raggio,
                                                .Campitura = "Trasparente",
                                                .ColoreRifObj = Color.Orange
                                            }

                                            ' TagliareDa chooses which end follows the extension:
                                            ' 0 moves Punto2 to the last point of the first
                                            ' Tratti1D stroke, 2 moves Punto1 to its first point,
                                            ' and any other value shows the cylinder unchanged.
                                            Select Case info.TagliareDa
                                                Case 0 : If info.Tratti1D IsNot Nothing AndAlso info.Tratti1D.Count > 0 Then cilPreview.Punto2 = info.Tratti1D(0).Last()
                                                Case 2 : If info.Tratti1D IsNot Nothing AndAlso info.Tratti1D.Count > 0 Then cilPreview.Punto1 = info.Tratti1D(0).First()
                                            End Select

                                            ' The same face pipeline as the solid previews further
                                            ' down: generate faces, project them into a set, keep
                                            ' the faces marked Visibile or mostraNascoste, then
                                            ' paint them in MediaZ order.
                                            Dim facceCil As List(Of Faccia3D) = cilPreview.GeneraFacce(-1)
                                            Dim facceCilProiettate As New HashSet(Of Faccia3D)
                                            ProiettaFacce(facceCilProiettate, facceCil, DC)
                                            facceVisibili = facceCilProiettate.Where(
                                                Function(f)
                                                    Return f.mostraNascoste OrElse f.Visibile
                                                End Function).ToHashSet()
                                            ' Faces are painted from largest MediaZ to smallest,
                                            ' so later faces cover earlier ones where they
                                            ' overlap.
                                            For Each faccia In facceVisibili.OrderByDescending(
                                                Function(fx)
                                                    Return fx.MediaZ
                                                End Function)
                                                DisegnaFaccia(faccia, DC)
                                            Next
                                        End If
                                    Next
                                End Using
                            End If

                            ' Taglia2Fase's preview is drawn entirely by DisegnaOverlayTaglia, and
                            ' only while ObjPreviewAttivo is set.
                            If ComandoDisegno.Descr = "Taglia2Fase" Then
                                DisegnaOverlayTaglia(DC)
                            End If
                        End If

                        ' Unlike the two-phase overlays, this runs whether or not ObjPreviewAttivo
                        ' is set.
                        If ComandoDisegno.Descr = "Mostra Intersezioni" Then
                            DisegnaOverlayIntersezioni(DC, True, Nothing)
                        End If

                        ' In phase 1 a rubber-band rectangle is drawn from Punto1 to Punto2; it is
                        ' skipped while the two points are equal, when there is no area to show
                        ' yet.
                        If clickSin = 1 AndAlso ComandoDisegno.Punto1 <> ComandoDisegno.Punto2 Then
                            ' Disegna un rettangolo per Zoom Area / Estendi / Taglia
                            Dim uuP1 = Proietta(Ruota3Dglobale(ComandoDisegno.Punto1, DC), DC)
                            Dim uuP2 = Proietta(Ruota3Dglobale(ComandoDisegno.Punto2, DC), DC)
                            Dim rect As New RectangleF(Math.Min(uuP1.X, uuP2.X), Math.Min(uuP1.Y, uuP2.Y),
                                Math.Abs(uuP2.X - uuP1.X), Math.Abs(uuP2.Y - uuP1.Y))

                            ' Zoom Area gets a different dash style from the Estendi, Taglia and
                            ' other selection rectangles, so the user can tell the two kinds of
                            ' rectangle apart.
                            If ComandoDisegno.Descr = "Zoom Area" Then
                                penGrid.DashStyle = DashStyle.Custom
                            Else
                                penGrid.DashStyle = DashStyle.Dash
                            End If
                            DC.Output.DrawRectangle(penGrid, rect.X, rect.Y, rect.Width, rect.Height)
                        End If

                End Select

            ' Point-placed commands only get the red dot at the cursor in phase 0; later phases
            ' draw no overlay here.
            Case "Disegna Curva", "Disegna Testo", "Disegna Immagine"
                If clickSin = 0 Then
                    DC.Output.FillEllipse(Brushes.Red, CSng(DC.posCursore.X - 0.2 * dimCursore), CSng(DC.posCursore.Y - 0.2 * dimCursore), CSng(0.4 * dimCursore), CSng(0.4 * dimCursore))
                End If

            ' Two-point drawing, two-phase transform and measuring commands share this block:
            ' phase 0 draws nothing, and later phases draw the entity preview plus a reference
            ' line between the two points.
            Case "Disegna Linea", "Disegna Polilinea", "Disegna Superficie", "Disegna Cerchio", "Disegna Arco", "Disegna Cubo", "Disegna Sfera", "Disegna Cilindro", "Disegna Piramide", "Disegna Cono", "Disegna Parallelepipedo", "Sposta2Fase", "Copia2Fase", "Estrudi2Fase", "Ruota2Fase", "Specchio2Fase", "Stira2Fase", "Scala2Fase", "Distanza/Angolo"

                If clickSin < 1 Then

                Else

                    ' --- INIZIO RECUPERO PUNTI DAL COMANDO CORRENTE ---
                    ' Indipendentemente dal primo o dal secondo giro, prendiamo i valori dal buffer comune
                    Dim pStart = ComandoDisegno.Punto1 ' Serve per disegnare il riferimento partendo dal terzo click
                    ' Punto2 is the point that moves with the mouse, so each repaint reflects the
                    ' current cursor position.
                    Dim pEnd = ComandoDisegno.Punto2   ' Il punto che muove l'utente col mouse in tempo reale

                    ' Per l'Arco serve anche il terzo punto fisso
                    If ComandoDisegno.Descr = "Disegna Arco" And clickSin >= 2 Then
                        ' From the second click of an arc onward the moving point is Punto3, so
                        ' the reference line at the end goes from the centre to the arc's end
                        ' point instead of to its start.
                        pEnd = ComandoDisegno.Punto3
                    End If

                    ' Colore/spessore come l'inserimento
                    Dim lineaColor As Color = DC.ColoreLinee
                    Dim lineaWidth As Single = DC.SpessoreLinee
                    ' Polylines use their own colour and width settings; every other command keeps
                    ' the line settings.
                    If ComandoDisegno.Descr = "Disegna Polilinea" Then
                        lineaColor = DC.ColorePolilinee
                        lineaWidth = DC.SpessorePolilinee
                    End If

                    ' --- DISEGNO DINAMICO DELLE ENTITÀ ---
                    If (ComandoDisegno.Descr = "Disegna Linea" Or ComandoDisegno.Descr = "Disegna Polilinea") AndAlso lineaWidth > 0 Then
                        ' ===== Disegno in 3D: quad proiettato in 2D (spessore della linea) =====

                        ' Direzione trasversale (perpendicolare al segmento in XY) usando il vettore homogeneo
                        Dim dir = New Vector3D(pEnd.X - pStart.X, pEnd.Y - pStart.Y, pEnd.Z - pStart.Z)

                        ' ===== Cross (XYZ) con l'asse Z, fallback a X se parallelo =====
                        ' Prodotto vettoriale direzione x Z_UP
                        Dim t = Vector3D.Cross(dir, New Vector3D(0, 0, 1))

                        ' Se quasi parallelo a Z (magnitudo troppo piccola), prova con X
                        If t.Magnitude < 0.001 Then
                            ' Example: a segment from (0,0,0) to (0,0,5) is parallel to Z, so the
                            ' cross product with Z is zero; with X it gives (0,5,0), which still
                            ' lies across the segment. Without this fallback, Normalize would get
                            ' a zero vector.
                            t = Vector3D.Cross(dir, New Vector3D(1, 0, 0)) ' X_AXIS
                        End If

                        ' After normalising, t has length 1, so the offset below is exactly half
                        ' the line width on each side.
                        t = t.Normalize()

                        ' Example: a segment from (0,0,0) to (10,0,0) with width 2 gives cross
                        ' (0,-10,0), unit t (0,-1,0), and off (0,-1,0).
                        Dim off = t * (lineaWidth / 2.0F)

                        ' The four corners go start+off, end+off, end-off, start-off, so the
                        ' outline does not cross itself; with the example above they are (0,-1,0),
                        ' (10,-1,0), (10,1,0) and (0,1,0), each rotated and projected before
                        ' filling. A line or polyline with width 0 skips this branch and only gets
                        ' the reference line.
                        Dim poly As PointF() = (New Point3D() {pStart + off, pEnd + off, pEnd - off, pStart - off}).Select(Function(p) Proietta(Ruota3Dglobale(p, DC), DC)).ToArray()
                        Using br As New SolidBrush(lineaColor)
                            DC.Output.FillPolygon(br, poly)
                        End Using
                    ElseIf ComandoDisegno.Descr = "Disegna Superficie" And clickSin > 1 Then
                        ' Uses the last surface in Superfici, so a surface must already have been
                        ' added in an earlier phase; with fewer than two stored vertices nothing
                        ' is drawn here.
                        Dim Superficie = Superfici(Superfici.Count - 1)
                        Dim vertices3D As List(Of Point3D) = Superficie.Vertici
                        If vertices3D.Count >= 2 Then
                            ' The cursor point is added to a copy of the vertex list, so the
                            ' stored surface keeps its vertices while the preview closes the
                            ' polygon through the mouse position; 2 stored vertices give a 3-point
                            ' polygon.
                            Dim vertices3DPreview = New List(Of Point3D)(vertices3D) From {ComandoDisegno.Punto2}
                            Dim poly() As PointF = vertices3DPreview.Select(Function(p) Proietta(Ruota3Dglobale(p, DC), DC)).ToArray()

                            ' Riempimento e bordo come fai già per il rubber band
                            Using br As New SolidBrush(Color.FromArgb(120, DC.ColoreFacceLaterali))
                                ' The fill uses alpha 120 out of 255, so geometry behind the
                                ' preview stays visible through it.
                                DC.Output.FillPolygon(br, poly)
                            End Using
                            Using pen As New Pen(DC.ColorePolilinee)
                                DC.Output.DrawPolygon(pen, poly)
                            End Using
                        End If
                    ElseIf ComandoDisegno.Descr = "Disegna Cerchio" And clickSin > 0 Then

                        ' Disegno in 3D
                        ' Raggio Cerchio di questo tipo...
                        Dim Raggio As Single = CSng(Distanza(ComandoDisegno.Punto1, ComandoDisegno.Punto2))

                        ' The radius is the distance from the centre Punto1 to the cursor, e.g.
                        ' (0,0,0) to (3,4,0) gives 5. The circle exists only for this preview and
                        ' is not added to any list.
                        Dim cerchioPreview As New Cerchio() With {
                                                        .Centro = New Point3D(ComandoDisegno.Punto1.X, ComandoDisegno.Punto1.Y, ComandoDisegno.Punto1.Z),
                                                        .Raggio = Raggio
                                                       }

                        ' Proietta ed ottieni facce anteprima
                        DisegnaCerchio(cerchioPreview, cerchioPreview.ColoreRifObj, DC, False)

                    ElseIf ComandoDisegno.Descr = "Disegna Arco" And clickSin = 2 Then

                        ' The arc preview needs all three points, so it appears only in phase 2:
                        ' Punto1 is the centre, Punto2 the start and Punto3 the end.
                        Dim facceArco As List(Of Faccia3D) = (New Arco() With {
                            .Centro = New Point3D(ComandoDisegno.Punto1.X, ComandoDisegno.Punto1.Y, ComandoDisegno.Punto1.Z),
                            .PuntoInizio = New Point3D(ComandoDisegno.Punto2.X, ComandoDisegno.Punto2.Y, ComandoDisegno.Punto2.Z),
                            .PuntoFine = New Point3D(ComandoDisegno.Punto3.X, ComandoDisegno.Punto3.Y, ComandoDisegno.Punto3.Z)
                                                               }).GeneraFacce(-1)

                        Dim facceProiettate As New HashSet(Of Faccia3D)
                        ProiettaFacce(facceProiettate, facceArco, DC)

                        facceVisibili = facceProiettate.Where(
                                                Function(f)
                                                    Return f.mostraNascoste OrElse f.Visibile
                                                End Function).ToHashSet()
                        For Each faccia In facceVisibili.OrderByDescending(
                                        Function(fx)
                                            Return fx.MediaZ
                                        End Function)
                            DisegnaFaccia(faccia, DC)
                        Next

                    ElseIf ComandoDisegno.Descr = "Disegna Cubo" And clickSin > 0 Then
                        ' The base direction is the angle of Punto1→Punto2 in the XY plane; Z is
                        ' ignored for it.
                        Dim dX As Double = ComandoDisegno.Punto2.X - ComandoDisegno.Punto1.X
                        Dim dY As Double = ComandoDisegno.Punto2.Y - ComandoDisegno.Punto1.Y
                        Dim aRad As Double = Math.Atan2(dY, dX)

                        ' Example: Punto1 (0,0,0) and Punto2 (3,4,0) give Atan2(4,3) ≈ 0.927 rad,
                        ' about 53.13°, used as Gamma, with Lato = 5 from the distance.
                        Dim aDeg As Double = aRad * 180.0 / Math.PI

                        Dim facceCubo As List(Of Faccia3D) = (New Cubo With {
                            .Posizione = New Point3D(ComandoDisegno.Punto1.X, ComandoDisegno.Punto1.Y, ComandoDisegno.Punto1.Z),
                            .Lato = CSng(Distanza(ComandoDisegno.Punto1, ComandoDisegno.Punto2)),
                            .Gamma = CSng(aDeg)
                                                               }).GeneraFacce(-1)

                        Dim facceProiettate As New HashSet(Of Faccia3D)
                        ProiettaFacce(facceProiettate, facceCubo, DC)

                        facceVisibili = facceProiettate.Where(
                                                Function(f)
                                                    Return f.mostraNascoste OrElse f.Visibile
                                                End Function).ToHashSet()
                        For Each faccia In facceVisibili.OrderByDescending(
                                        Function(fx)
                                            Return fx.MediaZ
                                        End Function)
                            DisegnaFaccia(faccia, DC)
                        Next

                    ElseIf ComandoDisegno.Descr = "Disegna Sfera" And clickSin > 0 Then

                        ' The sphere is centred on Punto1 with a radius equal to the distance to
                        ' the cursor, and is rebuilt on every call.
                        Dim facceSfera As List(Of Faccia3D) = (New Sfera With {
                            .Centro = New Point3D(ComandoDisegno.Punto1.X, ComandoDisegno.Punto1.Y, ComandoDisegno.Punto1.Z),
                            .Raggio = CSng(Distanza(ComandoDisegno.Punto1, ComandoDisegno.Punto2))
                                                               }).GeneraFacce(-1)

                        Dim facceProiettate As New HashSet(Of Faccia3D)
                        ProiettaFacce(facceProiettate, facceSfera, DC)

                        facceVisibili = facceProiettate.Where(
                                                Function(f)
                                                    Return f.mostraNascoste OrElse f.Visibile
                                                End Function).ToHashSet()
                        For Each faccia In facceVisibili.OrderByDescending(
                                        Function(fx)
                                            Return fx.MediaZ
                                        End Function)
                            DisegnaFaccia(faccia, DC)
                        Next

                    ElseIf ComandoDisegno.Descr = "Disegna Cilindro" And clickSin > 0 Then
                        ' The cylinder preview has two phases: phase 1 sets the base radius, later
                        ' phases set the height along an axis that depends on the current view.
                        Dim cilindroPreview As Cilindro
                        If clickSin = 1 Then

                            ' --- Preview da punto base fisso fino al cursore ---
                            Dim nuovoCilindro As New Cilindro() With {
                                                            .Punto1 = New Point3D(ComandoDisegno.Punto1.X,
                                                                                  ComandoDisegno.Punto1.Y,
                                                                                  ComandoDisegno.Punto1.Z),
                                                            .Raggio = Distanza(ComandoDisegno.Punto1,
                                                                               ComandoDisegno.Punto2)
                                                           }
                            ' With both axis ends equal, phase 1 shows the cylinder with zero
                            ' height, so only the base radius is visible.
                            nuovoCilindro.Punto2 = nuovoCilindro.Punto1 ' in preview, l'altezza sarà aggiornata dopo
                            ' Phase 2 takes the last entry of Cilindri, so a cylinder must have
                            ' been stored after phase 1; its Punto2 is then assigned directly.
                            cilindroPreview = nuovoCilindro
                        Else
                            ' Prendiamo l'ultimo cilindro 'di preview' e scegliamo l'asse specifico
                            cilindroPreview = Cilindri(Cilindri.Count - 1)

                            Dim lunghezza As Single = CSng(Distanza(ComandoDisegno.Punto1, ComandoDisegno.Punto2))
                            ' The height direction follows DC.TipoVista: Fronte is +Y, Retro −Y,
                            ' FacciaDX +X, FacciaSX −X, Basso −Z, and any other view +Z. For
                            ' example, Punto1 (0,0,0) with a distance of 5 in Fronte gives Punto2
                            ' (0,5,0).
                            Select Case DC.TipoVista
                                Case "Fronte"
                                    cilindroPreview.Punto2 = New Point3D(ComandoDisegno.Punto1.X, ComandoDisegno.Punto1.Y + lunghezza, ComandoDisegno.Punto1.Z)
                                Case "Retro"
                                    cilindroPreview.Punto2 = New Point3D(ComandoDisegno.Punto1.X, ComandoDisegno.Punto1.Y - lunghezza, ComandoDisegno.Punto1.Z)
                                Case "FacciaDX"
                                    cilindroPreview.Punto2 = New Point3D(ComandoDisegno.Punto1.X + lunghezza, ComandoDisegno.Punto1.Y, ComandoDisegno.Punto1.Z)
                                Case "FacciaSX"
                                    cilindroPreview.Punto2 = New Point3D(ComandoDisegno.Punto1.X - lunghezza, ComandoDisegno.Punto1.Y, ComandoDisegno.Punto1.Z)
                                Case "Basso"
                                    cilindroPreview.Punto2 = New Point3D(ComandoDisegno.Punto1.X, ComandoDisegno.Punto1.Y, ComandoDisegno.Punto1.Z - lunghezza)
                                Case Else ' Isometria
                                    cilindroPreview.Punto2 = New Point3D(ComandoDisegno.Punto1.X, ComandoDisegno.Punto1.Y, ComandoDisegno.Punto1.Z + lunghezza)
                            End Select
                        End If

                        Dim facceCilin As List(Of Faccia3D) = cilindroPreview.GeneraFacce(-1)
                        Dim facceProiettate As New HashSet(Of Faccia3D)
                        ProiettaFacce(facceProiettate, facceCilin, DC)

                        facceVisibili = facceProiettate.Where(
                                                Function(f)
                                                    Return f.mostraNascoste OrElse f.Visibile
                                                End Function).ToHashSet()

                        For Each faccia In facceVisibili.OrderByDescending(
                                        Function(fx)
                                            Return fx.MediaZ
                                        End Function)
                            DisegnaFaccia(faccia, DC)
                        Next

                    ElseIf ComandoDisegno.Descr = "Disegna Piramide" And clickSin > 0 Then
                        ' The pyramid follows the cylinder's two phases: phase 1 sets the square
                        ' base from the cursor distance, later phases raise the apex along an axis
                        ' chosen by the view.
                        Dim piramidePreview As Piramide
                        If clickSin = 1 Then
                            ' Preview da base fissa fino al cursore
                            Dim dX As Double = ComandoDisegno.Punto2.X - ComandoDisegno.Punto1.X
                            ' aDeg is computed here but not assigned to the pyramid; only lato is
                            ' used for it.
                            Dim dY As Double = ComandoDisegno.Punto2.Y - ComandoDisegno.Punto1.Y
                            Dim aRad As Double = Math.Atan2(dY, dX)
                            Dim aDeg As Double = aRad * 180.0 / Math.PI
                            Dim lato As Double = Distanza(ComandoDisegno.Punto1, ComandoDisegno.Punto2)

                            ' The base centre is moved half a side in +X and +Y from Punto1, so
                            ' Punto1 becomes a base corner. For example, Punto1 (0,0,0) with lato
                            ' 4 gives CentroBase (2,2,0).
                            Dim nuovaPiramide As New Piramide() With {
                                                            .CentroBase = New Point3D(ComandoDisegno.Punto1.X + 0.5 * lato, ComandoDisegno.Punto1.Y + 0.5 * lato, ComandoDisegno.Punto1.Z),
                                                            .BaseLato = CSng(lato)
                                                           }
                            ' Putting the apex on the base centre shows a flat base with zero
                            ' height in phase 1.
                            nuovaPiramide.Vertice = nuovaPiramide.CentroBase
                            piramidePreview = nuovaPiramide
                        Else
                            ' Later phases need a pyramid already in Piramidi. The apex is
                            ' measured from CentroBase, while the length is still the distance
                            ' Punto1→Punto2, e.g. CentroBase (2,2,0) with a length of 3 in Fronte
                            ' gives an apex at (2,5,0).
                            piramidePreview = Piramidi(Piramidi.Count - 1)

                            ' Quota lungo asse scelto: allungo la piramide verso il vertice
                            Dim lunghezza As Single = CSng(Distanza(ComandoDisegno.Punto1, ComandoDisegno.Punto2))
                            Select Case DC.TipoVista
                                Case "Fronte"
                                    piramidePreview.Vertice = New Point3D(piramidePreview.CentroBase.X, piramidePreview.CentroBase.Y + lunghezza, piramidePreview.CentroBase.Z)
                                Case "Retro"
                                    piramidePreview.Vertice = New Point3D(piramidePreview.CentroBase.X, piramidePreview.CentroBase.Y - lunghezza, piramidePreview.CentroBase.Z)
                                Case "FacciaDX"
                                    piramidePreview.Vertice = New Point3D(piramidePreview.CentroBase.X + lunghezza, piramidePreview.CentroBase.Y, piramidePreview.CentroBase.Z)
                                Case "FacciaSX"
                                    piramidePreview.Vertice = New Point3D(piramidePreview.CentroBase.X - lunghezza, piramidePreview.CentroBase.Y, piramidePreview.CentroBase.Z)
                                Case "Basso" ' Inventato
                                    piramidePreview.Vertice = New Point3D(piramidePreview.CentroBase.X, piramidePreview.CentroBase.Y, piramidePreview.CentroBase.Z - lunghezza)
                                Case Else
                                    piramidePreview.Vertice = New Point3D(piramidePreview.CentroBase.X, piramidePreview.CentroBase.Y, piramidePreview.CentroBase.Z + lunghezza)
                            End Select
                        End If

                        Dim faccePiramide As List(Of Faccia3D) = piramidePreview.GeneraFacce(-1)

                        Dim facceProiettate = New HashSet(Of Faccia3D)
                        ProiettaFacce(facceProiettate, faccePiramide, DC)

                        facceVisibili = facceProiettate.Where(
                                                Function(f)
                                                    Return f.mostraNascoste OrElse f.Visibile
                                                End Function).ToHashSet()

                        For Each faccia In facceVisibili.OrderByDescending(
                                        Function(fx)
                                            Return fx.MediaZ
                                        End Function)
                            DisegnaFaccia(faccia, DC)
                        Next

                    ElseIf ComandoDisegno.Descr = "Disegna Cono" And clickSin > 0 Then
                        ' The cone follows the same two phases: phase 1 sets the base radius,
                        ' later phases move the apex along an axis chosen by the view.
                        Dim conoPreview As Cono
                        If clickSin = 1 Then
                            ' Preview da base fissa fino al cursore
                            Dim nuovoCono As New Cono() With {
                                                        .CentroBase = New Point3D(ComandoDisegno.Punto1.X,
                                                                                  ComandoDisegno.Punto1.Y,
                                                                                  ComandoDisegno.Punto1.Z),
                                                        .Raggio = CSng(Distanza(ComandoDisegno.Punto1,
                                                                           ComandoDisegno.Punto2))
                                                       }
                            ' The apex starts on the base centre, so phase 1 shows a cone with
                            ' zero height.
                            nuovoCono.Vertice = nuovoCono.CentroBase
                            conoPreview = nuovoCono
                        Else
                            ' Later phases need a cone already in Coni. Unlike the pyramid, the
                            ' apex is measured from Punto1 and not from the stored CentroBase.
                            conoPreview = Coni(Coni.Count - 1)
                            Dim lunghezza As Single = CSng(Distanza(ComandoDisegno.Punto1, ComandoDisegno.Punto2))
                            ' Quota lungo asse scelto: si allunga il vertice
                            Select Case DC.TipoVista
                                ' The axis mapping per view is the same as for the cylinder:
                                ' Fronte +Y, Retro −Y, FacciaDX +X, FacciaSX −X, Basso −Z,
                                ' otherwise +Z.
                                Case "Fronte"
                                    conoPreview.Vertice = New Point3D(ComandoDisegno.Punto1.X,
                                                                      ComandoDisegno.Punto1.Y + lunghezza,
                                                                      ComandoDisegno.Punto1.Z)
                                Case "Retro"
                                    conoPreview.Vertice = New Point3D(ComandoDisegno.Punto1.X,
                                                                      ComandoDisegno.Punto1.Y - lunghezza,
                                                                      ComandoDisegno.Punto1.Z)
                                Case "FacciaDX"
                                    conoPreview.Vertice = New Point3D(ComandoDisegno.Punto1.X + lunghezza,
                                                                      ComandoDisegno.Punto1.Y,
                                                                      ComandoDisegno.Punto1.Z)
                                Case "FacciaSX"
                                    conoPreview.Vertice = New Point3D(ComandoDisegno.Punto1.X - lunghezza,
                                                                      ComandoDisegno.Punto1.Y,
                                                                      ComandoDisegno.Punto1.Z)
                                Case "Basso" ' Inventato
                                    conoPreview.Vertice = New Point3D(ComandoDisegno.Punto1.X,
                                                                      ComandoDisegno.Punto1.Y,
                                                                      ComandoDisegno.Punto1.Z - lunghezza)
                                Case Else
                                    conoPreview.Vertice = New Point3D(ComandoDisegno.Punto1.X,
                                                                      ComandoDisegno.Punto1.Y,
                                                                      ComandoDisegno.Punto1.Z + lunghezza)
                            End Select
                        End If

                        Dim facceCono As List(Of Faccia3D) = conoPreview.GeneraFacce(-1)
                        Dim facceProiettate As New HashSet(Of Faccia3D)
                        ProiettaFacce(facceProiettate, facceCono, DC)

                        facceVisibili = facceProiettate.Where(
                                                Function(f)
                                                    Return f.mostraNascoste OrElse f.Visibile
                                                End Function).ToHashSet()

                        For Each faccia In facceVisibili.OrderByDescending(
                                        Function(fx)
                                            Return fx.MediaZ
                                        End Function)
                            DisegnaFaccia(faccia, DC)
                        Next

                    ElseIf ComandoDisegno.Descr = "Disegna Parallelepipedo" And clickSin > 0 Then
                        ' The box preview is built over three phases: phase 1 sets the length and
                        ' direction, phase 2 the width, and phase 3 or higher the height.
                        Dim paralPreview As New Parallelepipedo()
                        Dim facceParall As List(Of Faccia3D)
                        Dim paralSetPreview As New HashSet(Of Faccia3D)

                        ' Phase 1 builds a new box whose Gamma is the direction of Punto1→Punto2,
                        ' e.g. a cursor straight up in +Y gives Atan2(1,0) = 90°.
                        If clickSin = 1 Then
                            ' Phase 1: lunghezza in base alla direzione del cursore
                            Dim dX As Double = ComandoDisegno.Punto2.X - ComandoDisegno.Punto1.X
                            Dim dY As Double = ComandoDisegno.Punto2.Y - ComandoDisegno.Punto1.Y
                            Dim aRad As Double = Math.Atan2(dY, dX)
                            Dim aDeg As Double = aRad * 180.0 / Math.PI

                            paralPreview = New Parallelepipedo() With {
                                .Posizione = New Point3D(ComandoDisegno.Punto1.X, ComandoDisegno.Punto1.Y, ComandoDisegno.Punto1.Z),
                                .Lunghezza = CSng(Distanza(ComandoDisegno.Punto1, ComandoDisegno.Punto2)),
                                .Larghezza = 0F, .Altezza = 0F, .Gamma = CSng(aDeg)
                            }
                            ' Facce di preview: una sola facciata (larghezza=0, altezza=0)
                            facceParall = paralPreview.GeneraFacce(-1)
                            ' In phase 1 this draws once here and again through the shared code
                            ' after the If block; because paralSetPreview is a HashSet, re-adding
                            ' projected faces to it follows that type's equality.
                            ProiettaFacce(paralSetPreview, facceParall, DC)

                            facceVisibili = paralSetPreview.Where(
                                                    Function(f)
                                                        Return f.mostraNascoste OrElse f.Visibile
                                                    End Function).ToHashSet()
                            For Each faccia In facceVisibili.OrderByDescending(
                                        Function(fx)
                                            Return fx.MediaZ
                                        End Function)
                                DisegnaFaccia(faccia, DC)
                            Next

                        ElseIf clickSin = 2 Then
                            ' Phase 2: dimensione secondaria in base alla direzione del cursore
                            paralPreview = Parallelepipedi(Parallelepipedi.Count - 1)
                            ' Larghezza in base al movimento dell'utente
                            paralPreview.Larghezza = CSng(Distanza(ComandoDisegno.Punto1, ComandoDisegno.Punto2))
                        Else
                            ' Phase 3: terza dimensione in base alla direzione del cursore
                            paralPreview = Parallelepipedi(Parallelepipedi.Count - 1)
                            ' Altezza in base al movimento dell'utente
                            paralPreview.Altezza = CSng(Distanza(ComandoDisegno.Punto1, ComandoDisegno.Punto2))
                        End If

                        ' Facce di preview
                        facceParall = paralPreview.GeneraFacce(-1)
                        ' In phases 2 and 3 the last entry of Parallelepipedi is changed directly,
                        ' so a box must have been stored after phase 1; its earlier dimensions
                        ' stay and only the current one follows the cursor.
                        ProiettaFacce(paralSetPreview, facceParall, DC)
                        facceVisibili = paralSetPreview.Where(
                                                Function(f)
                                                    Return f.mostraNascoste OrElse f.Visibile
                                                End Function).ToHashSet()

                        For Each faccia In facceVisibili.OrderByDescending(
                                        Function(fx)
                                            Return fx.MediaZ
                                        End Function)
                            DisegnaFaccia(faccia, DC)
                        Next

                    ElseIf ComandoDisegno.Descr = "Distanza/Angolo" Then
                        ' 1. Calcoli base
                        Dim dist As Double = Distanza(pStart, pEnd)
                        ' Passed to DetAngoloRadP1P2eAsse along with the two points; only the
                        ' returned angle in radians is used below.
                        Dim strAngolo As String = ""
                        Dim ang As Double = DetAngoloRadP1P2eAsse(pStart, pEnd, strAngolo) * 180.0 / Math.PI
                        ' Shifts negative angles into 0 to 360°, e.g. −90° becomes 270°.
                        If ang < 0 Then ang += 360.0

                        ' 2. Proiezione 2D dei punti 3D in coordinate schermo
                        Dim p1_2d = Proietta(Ruota3Dglobale(pStart, DC), DC)
                        Dim p2_2d = Proietta(Ruota3Dglobale(pEnd, DC), DC)

                        ' 3. Punto medio 2D con piccolo offset
                        Dim mid As New PointF((p1_2d.X + p2_2d.X) / 2, (p1_2d.Y + p2_2d.Y) / 2)
                        ' The label sits 10 pixels right of and below the screen midpoint, so it
                        ' does not cover the reference line drawn at the end.
                        mid.X += 10
                        mid.Y += 10

                        ' 4. Disegna la tabella sul Canvas 2D
                        Dim g = DCglobale.Output

                        ' 5. Formatta su una riga
                        Dim row As String = String.Format("D={0:0.00}   Ang={1:0.0}°", dist, ang)

                        ' Font e misure
                        Using fnt As New Font("Segoe UI", 9, FontStyle.Regular)
                            ' The text is measured with the same font that draws it, so the
                            ' background fits the label; pdx is the padding on every side, making
                            ' the box 8 pixels wider and taller than the text.
                            Dim misura As SizeF = g.MeasureString(row, fnt)
                            Dim pdx As Single = 4

                            ' Sfondo semitrasparente
                            Dim tblRect As New RectangleF(mid.X, mid.Y, misura.Width + pdx * 2, misura.Height + pdx * 2)
                            ' Alpha 180 out of 255 lets the drawing behind show faintly through
                            ' the label's white background.
                            Using bbg As New SolidBrush(Color.FromArgb(180, Color.White))
                                g.FillRectangle(bbg, tblRect)
                            End Using

                            ' Bordo
                            Using border As New Pen(Color.FromArgb(200, Color.Black), 1)
                                ' Rectangle.Round snaps the border to whole pixels, while the fill
                                ' uses the exact float rectangle.
                                g.DrawRectangle(border, Rectangle.Round(tblRect))
                            End Using

                            ' Testo
                            Using br As New SolidBrush(Color.Black)
                                ' The text starts one padding step inside the background's
                                ' top-left corner.
                                g.DrawString(row, fnt, br, mid.X + pdx, mid.Y + pdx)
                            End Using
                        End Using

                    End If

                    ' 6. Linea di riferimento tra i due punti
                    Dim rif2d_1 = Proietta(Ruota3Dglobale(pStart, DC), DC)
                    ' Drawn for every command in this block once clickSin is 1 or more, after the
                    ' entity preview, so the Punto1→Punto2 line (or Punto1→Punto3 for an arc)
                    ' shows on top of it.
                    Dim rif2d_2 = Proietta(Ruota3Dglobale(pEnd, DC), DC)
                    DC.Output.DrawLine(penGrid, rif2d_1, rif2d_2)

                End If

            Case "Disegna Quota"
                ' Phase 0 draws no dimension; from phase 1 on, a dimension is shown from Punto1 to
                ' the moving Punto2.
                If clickSin < 1 Then

                Else
                    ' Punti correnti dal buffer sempre aggiornati
                    Dim pStart = ComandoDisegno.Punto1 ' Il primo punto salvato
                    Dim pEnd = ComandoDisegno.Punto2   ' Il secondo punto in tempo reale

                    ' The Quota is built fresh on each call and only passed to DisegnaQuota, so
                    ' moving the mouse never leaves dimension objects behind.
                    Dim QuotaVirtuale As New Quota With {.Punto1 = pStart, .Punto2 = pEnd}

                    DisegnaQuota(QuotaVirtuale, DC, False)

                End If


            Case "Info Oggetti"
                ' lastPosInfo keeps its value between calls, and a NaN X marks that no position
                ' has been recorded yet.
                Dim curPos As PointF = DC.posCursore

                ' On the first call the position is only recorded and no info box is drawn.
                If Single.IsNaN(lastPosInfo.X) Then
                    lastPosInfo = curPos
                Else
                    Dim dx = curPos.X - lastPosInfo.X
                    Dim dy = curPos.Y - lastPosInfo.Y
                    ' The squared distance is compared with 1.5 squared, avoiding a square root.
                    ' For example, dx=1, dy=1 gives 2 < 2.25, so the info box is drawn; dx=2, dy=0
                    ' gives 4, so it is not.
                    Dim movimentoSignificativo = (dx * dx + dy * dy) > (1.5F * 1.5F)  ' ~2.25 screen px

                    ' Updated on every call, so the test always compares against the previous
                    ' repaint and not the first position.
                    lastPosInfo = curPos

                    ' The info box appears only while the cursor is almost still between two
                    ' repaints.
                    If Not movimentoSignificativo Then
                        DisegnaRiquadroInfo()
                    End If
                End If

        End Select

        ' While dragging, a 16×16 rotation image replaces the crosshair, and no object-snap marker
        ' is drawn; Shift chooses the image stored as ImgCursoreRuotaZ.
        If DC.isDragging Then
            If DC.shiftPressed Then
                DC.Output.DrawImage(DC.ImgCursoreRuotaZ, DC.posCursore.X, DC.posCursore.Y, 16, 16)
            Else
                DC.Output.DrawImage(DC.ImgCursoreRuotaMan, DC.posCursore.X, DC.posCursore.Y, 16, 16)
            End If
        Else

            ' ==================================================================
            ' Mirino del Mouse nascosto durante HOVER
            ' ==================================================================
            Dim comandoAttivo As String = ComandoDisegno.Descr
            Dim isHoverOperation As Boolean = False

            ' The hover box needs phase 0 with setPointCardCmd empty, plus one of the listed
            ' pick-type commands; in any other case the crosshair is drawn.
            If clickSin = 0 AndAlso setPointCardCmd = "" Then
                If comandoAttivo = "Sposta" OrElse comandoAttivo = "Copia" OrElse
                   comandoAttivo = "Cancella" OrElse comandoAttivo = "Ruota" OrElse
                   comandoAttivo = "Specchio" OrElse comandoAttivo = "Stira" OrElse
                   comandoAttivo = "Scala" OrElse comandoAttivo = "Estendi" OrElse
                   comandoAttivo = "Taglia" OrElse comandoAttivo = "Estrudi" OrElse
                   comandoAttivo = "Proprietà" OrElse comandoAttivo = "Esplodi" OrElse
                   comandoAttivo.StartsWith("Porta") OrElse
                   comandoAttivo = "Info Oggetti" OrElse
                   comandoAttivo = "Disegna Poliedro" OrElse
                   comandoAttivo = "Nascondi" Then
                    ' Any command starting with "Porta" matches, which covers the four Porta
                    ' commands of the first group.
                    isHoverOperation = True
                End If
            End If

            If isHoverOperation Then
                ' Rettangolo 10x10 pixel attorno al mouse
                Dim xOffs10 As Single = DC.xMouse - 5.0!
                ' The box is centred on xMouse/yMouse with a 5-pixel half-size, while the
                ' crosshair below is centred on posCursore.
                Dim yOffs10 As Single = DC.yMouse - 5.0!
                Dim width10 As Single = 10.0!
                Dim height10 As Single = 10.0!
                ' Replaces the crosshair entirely; the object-snap marker below is still drawn.
                DC.Output.DrawRectangle(penDefault, xOffs10, yOffs10, width10, height10)

            Else

                ' --- Crocetta grande in modalità Ortho ---
                If DC.Ortho And clickSin > 0 Then
                    ' Linea orizzontale
                    DC.Output.DrawLine(penDefault, DC.xMouse - dimCursore, DC.yMouse, DC.xMouse + dimCursore, DC.yMouse)
                    ' Linea verticale
                    DC.Output.DrawLine(penDefault, DC.xMouse, DC.yMouse - dimCursore, DC.xMouse, DC.yMouse + dimCursore)
                    ' In Ortho mode after the first click, a full-size cross is drawn at the mouse
                    ' position and the cursor cross shrinks to 20%, e.g. a size of 20 becomes 4.
                    dimCursore = CSng(dimCursore * 0.2) ' Rimpicciolisce la crocetta cursore
                End If
                ' Crocetta del cursore
                DC.Output.DrawLine(penDefault, DC.posCursore.X - dimCursore, DC.posCursore.Y, DC.posCursore.X + dimCursore, DC.posCursore.Y)
                ' Each arm reaches dimCursore pixels from posCursore, so the cross is twice
                ' dimCursore wide and tall.
                DC.Output.DrawLine(penDefault, DC.posCursore.X, DC.posCursore.Y - dimCursore, DC.posCursore.X, DC.posCursore.Y + dimCursore)
            End If

            ' Marker dello snap ad oggetto
            If ModOsnap.osnapEnabled IsNot Nothing AndAlso ModOsnap.osnapEnabled.Count > 0 AndAlso ModOsnap.UltimoSnap.Ok Then
                ' Drawn only when snapping is enabled and UltimoSnap reports Ok, at the snap's
                ' projected 2D point with the marker for its Tipo.
                ModOsnap.DisegnaMarkerOsnap(ModOsnap.UltimoSnap.Punto2D, ModOsnap.UltimoSnap.Tipo, DC)
            End If

        End If

        ' The two pens made at the start are released on every path through the method, since all
        ' branches reach these lines.
        penDefault.Dispose()
        penGrid.Dispose()


    End Sub


End Module

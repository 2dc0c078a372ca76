' Edits a composite 3D object in a form: text boxes show its description, centre and angles, and
' each valid edit is written straight into Oggetto, which PicOggetto then redraws. The preview is
' rotated by dragging and zoomed with the wheel, with the view held in the shared DC state. A side
' panel lists base or composite objects that have no parent, filtered by type, to pick as
' children, and ListViewFigli mirrors Oggetto.Figli. BtnRegistra acts on its caption to add,
' modify or delete the composite. It writes the container and each child's parent ID to the
' database and keeps ModD3d25.OggettiComposti in step, and outside undo/redo replays it records
' Ante/Post snapshots in a row opened with BeginRigo.
Imports TORSALIN

Partial Public Class FrmOggettoComposto
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Runs one query per base table plus OggettiComposti and collects the IDs of rows whose
    ''' IdOggettoPadre equals idPadre. Every table name becomes a key, with an empty set when
    ''' nothing matches. Keys ignore case, and a name that appears twice in the sequence replaces
    ''' the earlier set instead of making Add throw. Each set has the shape FixPadri expects for its
    ''' hs argument.
    ''' </summary>
    Private Function CaricaMappaFigliDaDb(idPadre As Integer) _
    As Dictionary(Of String, HashSet(Of Integer))

        Dim ris As New Dictionary(Of String, HashSet(Of Integer))(
                        StringComparer.OrdinalIgnoreCase)

        ' tipi base + composto
        For Each tipo In tipiBase.Concat({"OggettiComposti"})

            Dim ids As New HashSet(Of Integer)

            ' The table name is put into the SQL text in brackets because identifiers cannot be
            ' bound as parameters; only the parent ID goes through @P.
            Using cmd As New SQLite.SQLiteCommand(
                $"SELECT ID FROM [{tipo}] WHERE IdOggettoPadre=@P", cnn)

                cmd.Parameters.AddWithValue("@P", idPadre)

                Using rdr = cmd.ExecuteReader
                    While rdr.Read
                        ids.Add(CInt(rdr("ID")))
                    End While
                End Using
            End Using

            ' Replace-or-add keeps a repeated or differently cased table name from raising a
            ' duplicate-key error.
            If ris.ContainsKey(tipo) Then
                ris(tipo) = ids
            Else
                ris.Add(tipo, ids)
            End If
        Next

        Return ris

    End Function

    ''' <summary>
    ''' Brings the in-memory parent links into line with an ID set. Items listed in hs get idPadre,
    ''' and items that pointed at idPadre but are no longer listed are detached with -1. Example:
    ''' with hs={3,5} and idPadre=7, item 3 with parent -1 becomes 7, item 4 with parent 7 becomes
    ''' -1, and item 8 with parent 2 is left alone.
    ''' </summary>
    Private Sub FixPadri(Of T As {Class, IOggettoDraw})(col As List(Of T), hs As HashSet(Of Integer), idPadre As Integer)
        For Each D In col
            If hs.Contains(D.ID) Then
                D.IdOggettoPadre = idPadre
            ElseIf D.IdOggettoPadre = idPadre Then
                D.IdOggettoPadre = -1
            End If
        Next
    End Sub

    ''' <summary>
    ''' Assigning these texts raises the TextChanged handlers below, so the same values are written
    ''' back into Oggetto and datiModificati is set.
    ''' </summary>
    Private Sub MostraOggettoComposto()
        TxtDescr.Text = Oggetto.Descrizione
        ' The format shows up to six decimals and drops trailing zeros, so 2.5 shows as 2.5 and
        ' 1.0 as 1, with the current culture's separator.
        TxtX.Text = Oggetto.Centro.X.ToString("0.######")
        TxtY.Text = Oggetto.Centro.Y.ToString("0.######")
        TxtZ.Text = Oggetto.Centro.Z.ToString("0.######")
        TxtAlfa.Text = Oggetto.Alfa.ToString("0.######")
        TxtBeta.Text = Oggetto.Beta.ToString("0.######")
        TxtGamma.Text = Oggetto.Gamma.ToString("0.######")

        ' Refreshes the child list, which also invalidates the preview.
        AggiornaListViewFigli()
    End Sub

    ''' <summary>
    ''' bottone ANNULLA
    ''' </summary>
    Private Sub BtnAnnulla_Click(sender As Object, e As EventArgs) Handles BtnAnnulla.Click
        ' Escape is handled in two stages: with the picker panels open, the first click only hides
        ' them and makes BtnAnnulla the CancelButton again; a later click closes the form.
        If Panel4.Visible OrElse Panel5.Visible Then
            Panel4.Visible = False
            Panel5.Visible = False
            TSfigli.Visible = True
            Me.CancelButton = BtnAnnulla
        Else
            Me.Close()
        End If
    End Sub

    Private Sub TxtDescr_TextChanged(sender As Object, e As EventArgs) Handles TxtDescr.TextChanged
        datiModificati = True
        Oggetto.Descrizione = TxtDescr.Text
    End Sub

    Private Sub TxtAlfa_TextChanged(sender As Object, e As EventArgs) Handles TxtAlfa.TextChanged
        ' Input that is not numeric, such as an empty box or a lone minus sign while typing, is
        ' ignored, and the object keeps its last valid angle.
        If IsNumeric(TxtAlfa.Text) Then
            datiModificati = True
            Oggetto.Alfa = CSng(TxtAlfa.Text)
            PicOggetto.Invalidate()
        End If
    End Sub

    Private Sub TxtBeta_TextChanged(sender As Object, e As EventArgs) Handles TxtBeta.TextChanged
        If IsNumeric(TxtBeta.Text) Then
            datiModificati = True
            Oggetto.Beta = CSng(TxtBeta.Text)
            PicOggetto.Invalidate()
        End If
    End Sub

    Private Sub TxtGamma_TextChanged(sender As Object, e As EventArgs) Handles TxtGamma.TextChanged
        If IsNumeric(TxtGamma.Text) Then
            datiModificati = True
            Oggetto.Gamma = CSng(TxtGamma.Text)
            PicOggetto.Invalidate()
        End If
    End Sub

    ''' <summary>
    ''' A typed dot becomes a comma, so that IsNumeric, CSng and CDbl, which parse with the current
    ''' culture, read it as a decimal separator where the culture uses a comma.
    ''' </summary>
    Private Sub Txt_KeyPress(sender As Object, e As KeyPressEventArgs) Handles TxtX.KeyPress, TxtY.KeyPress, TxtZ.KeyPress, TxtAlfa.KeyPress, TxtBeta.KeyPress, TxtGamma.KeyPress
        If e.KeyChar = CChar(".") Then
            e.KeyChar = CChar(",")
        End If
    End Sub

    Private Sub TxtX_TextChanged(sender As Object, e As EventArgs) Handles TxtX.TextChanged
        ' The same numeric guard as the angles applies, so the centre coordinate changes only when
        ' the whole text parses.
        If IsNumeric(TxtX.Text) Then
            datiModificati = True
            Oggetto.Centro.X = CDbl(TxtX.Text)
            PicOggetto.Invalidate()
        End If
    End Sub
    Private Sub TxtY_TextChanged(sender As Object, e As EventArgs) Handles TxtY.TextChanged
        If IsNumeric(TxtY.Text) Then
            datiModificati = True
            Oggetto.Centro.Y = CDbl(TxtY.Text)
            PicOggetto.Invalidate()
        End If
    End Sub
    Private Sub TxtZ_TextChanged(sender As Object, e As EventArgs) Handles TxtZ.TextChanged
        If IsNumeric(TxtZ.Text) Then
            datiModificati = True
            Oggetto.Centro.Z = CDbl(TxtZ.Text)
            PicOggetto.Invalidate()
        End If
    End Sub

    Private Sub PicOggetto_MouseDown(sender As Object, e As MouseEventArgs) Handles PicOggetto.MouseDown
        'start trascinamento immagine
        If e.Button = Windows.Forms.MouseButtons.Left Then
            ' lastMousePos is the anchor that MouseMove measures each step from.
            DC.isDragging = True
            DC.lastMousePos = e.Location
        End If
    End Sub

    ''' <summary>
    ''' Each pixel of drag turns the view by half a degree: horizontal motion drives angRotY and
    ''' vertical motion drives angRotX. A 40-pixel move to the right adds 20 degrees to angRotY.
    ''' </summary>
    Private Sub PicOggetto_MouseMove(sender As Object, e As MouseEventArgs) Handles PicOggetto.MouseMove
        If DC.isDragging Then
            Dim dx As Integer = e.X - DC.lastMousePos.X
            Dim dy As Integer = e.Y - DC.lastMousePos.Y

            DC.angRotY += dx * 0.5F
            DC.angRotX += dy * 0.5F

            ' Adding 360 before Mod keeps small negative angles positive: -3 becomes 357 and 370
            ' becomes 10. angRotZ is not changed by dragging but is normalized the same way.
            DC.angRotX = (DC.angRotX + 360) Mod 360
            DC.angRotY = (DC.angRotY + 360) Mod 360
            DC.angRotZ = (DC.angRotZ + 360) Mod 360

            ' The anchor moves with each step, so the rotation follows the increment since the
            ' last event, not the total since MouseDown.
            DC.lastMousePos = e.Location
            PicOggetto.Invalidate()
        End If
    End Sub

    Private Sub PicOggetto_MouseUp(sender As Object, e As MouseEventArgs) Handles PicOggetto.MouseUp
        If e.Button = Windows.Forms.MouseButtons.Left Then
            DC.isDragging = False
        End If
    End Sub

    Private Sub PicOggetto_MouseWheel(sender As Object, e As MouseEventArgs) Handles PicOggetto.MouseWheel
        ' The cursor's offsets from the origin are taken before zooming, with dY measured upward,
        ' so the origin can be moved to keep the point under the cursor fixed.
        Dim perczoomPre As Double = DC.percZoom
        Dim dX As Double = e.X - DC.X0
        Dim dY As Double = DC.Y0 - e.Y

        If e.Delta > 0 Then
            ' Each wheel notch scales the zoom by ten percent in or out; the sign of Delta picks
            ' the direction, not its size.
            DC.percZoom *= 1.1F
        Else
            DC.percZoom *= 0.9F
        End If

        ' The zoom is clamped between percZoomMin and 100000, with a beep when a limit is reached.
        If DC.percZoom <= percZoomMin Then
            Beep()
            DC.percZoom = percZoomMin
        End If
        If DC.percZoom > 100000 Then
            Beep()
            DC.percZoom = 100000.0
        End If

        'aggiusta origine così che lo zoom avvenga rispetto alle coordinate del mouse
        DC.X0 = e.X - (dX * (DC.percZoom / perczoomPre))
        ' Worked example: with X0=100, e.X=200 and the zoom going from 100 to 110, dX is 100 and
        ' the new X0 is 200-110=90. With Y0=300 and e.Y=200, dY is 100 and the new Y0 is
        ' 200+110=310.
        DC.Y0 = e.Y + (dY * (DC.percZoom / perczoomPre))

        PicOggetto.Invalidate()
    End Sub

    Private Sub PicOggetto_Paint(sender As Object, e As PaintEventArgs) Handles PicOggetto.Paint
        ' DisegnaOggetto and the drawing helpers draw through DC.Output, so it must point at this
        ' paint's Graphics before they run.
        DC.Output = e.Graphics

        'pulisce lo sfondo
        If Oggetto.Figli.Count <> 0 Then e.Graphics.Clear(My.Settings.ColoreSfondo)
        DisegnaOggetto()
    End Sub

    '---------------------------------------------------------------------------
    '                            DisegnaOggetto
    '---------------------------------------------------------------------------
    Private Sub DisegnaOggetto()

        ' Faces, grid and lighting are drawn only when the composite has children; the centre
        ' marker below is drawn in every case.
        If Oggetto.Figli.Count <> 0 Then
            'disegno dell'oggetto composto
            DisegnaGrigliaPianoZ(DC)

            Dim facce As New HashSet(Of Faccia3D)
            ' Faces are generated with -1 and projected with the current DC view into a set.
            ProiettaFacce(facce, Oggetto.GeneraFacce(-1), DC)

            Dim LuceX As Single = My.Settings.LuceX
            Dim LuceY As Single = My.Settings.LuceY
            Dim LuceZ As Single = My.Settings.LuceZ

            ' When all three stored light coordinates are zero, the light position is computed
            ' from the current view angles, so it moves with the rotation instead of staying
            ' fixed.
            If LuceX = 0 And LuceY = 0 And LuceZ = 0 Then
                'luci scomode mentre ruoto l'oggetto
                Dim pl = CalcolaPosizioneLuceDallaVista(CSng(DC.angRotX), CSng(DC.angRotY), CSng(DC.angRotZ), 100, 100, 100)
                LuceX = CSng(pl.X)
                LuceY = CSng(pl.Y)
                LuceZ = CSng(pl.Z)
            End If
            DC.LuceX = LuceX
            DC.LuceY = LuceY
            DC.LuceZ = LuceZ

            ' Faces are kept when they are visible or flagged to show hidden faces.
            Dim Daredisegnare = facce.Where(Function(f As Faccia3D) f.mostraNascoste OrElse f.Visibile).ToList

            OggettoAttivo = Nothing
            ' Faces with a larger MediaZ are drawn first, so faces drawn later paint over them.
            ' Faces without 2D points are skipped.
            For Each fc In Daredisegnare.OrderByDescending(Function(fx) fx.MediaZ)
                'debug: disegnare solo le facce con punti2d definiti
                If fc.Punti2D IsNot Nothing AndAlso fc.Punti2D.Length > 0 Then
                    DisegnaFaccia(fc, DC)
                End If
            Next
            ' OggettoAttivo is Nothing while the faces are drawn and is set to the composite
            ' afterwards.
            OggettoAttivo = Oggetto
        End If

        'disegno centro oggetto
        Dim c As New Point3D(0, 0, 0)
        If DC.DisAssi Then DisegnaAssi(c, 3, DC)

        ' A light grey line joins the projected world origin to the projected centre of the
        ' composite.
        Dim pnt0 = Proietta(Ruota3Dglobale(c, DC), DC)
        Dim puntoCentro = Proietta(Ruota3Dglobale(Oggetto.Centro, DC), DC)
        DC.Output.DrawLine(Pens.LightGray, pnt0, puntoCentro)
        ' The marker radius scales with the zoom: at percZoom 200, v is 10 and the red dot is 20
        ' pixels across.
        Dim v As Single = CSng(5 * DC.percZoom / 100)
        DC.Output.FillEllipse(Brushes.Red, puntoCentro.X - v, puntoCentro.Y - v, 2 * v, 2 * v)

        ' collegamento visivo centro-> figli di primo livello
        For Each f In Oggetto.Figli
            ' Each direct child gets a line from the centre marker to its first point.
            If f IsNot Nothing Then

                ' primo punto "interno" del figlio nel riferimento locale del composto, ruotato
                Dim pF = PrimoPuntoFiglio(f)
                ' The child's first point is made relative to the composite centre, rotated by the
                ' composite's own Alfa, Beta and Gamma, moved back by the centre, and only then
                ' rotated globally and projected.
                Dim primoPuntoLocale = Ruota3Dlocale(New Point3D(pF.X - Oggetto.Centro.X, pF.Y - Oggetto.Centro.Y, pF.Z - Oggetto.Centro.Z),
                                                     CDbl(Oggetto.Alfa), CDbl(Oggetto.Beta), CDbl(Oggetto.Gamma))

                ' spostamento + centro composto
                Dim pFg = Proietta(Ruota3Dglobale(
                New Point3D(Oggetto.Centro.X + primoPuntoLocale.X,
                            Oggetto.Centro.Y + primoPuntoLocale.Y,
                            Oggetto.Centro.Z + primoPuntoLocale.Z), DC), DC)

                DC.Output.DrawLine(Pens.LightSlateGray, puntoCentro, pFg)
            End If
        Next


    End Sub

    Private Sub TSaddOggettoFiglio_Click(sender As Object, e As EventArgs) Handles TSaddOggettoFiglio.Click
        'riempimento combo con i tipi di base
        If CmbTipiBase.Items.Count = 0 Then
            ' The type combo is filled only once; later clicks reuse the same items.
            CmbTipiBase.Items.AddRange(tipiBase)
            CmbTipiBase.Items.Add("OggettiComposti")
        End If

        Panel4.Visible = True
        Panel4.BringToFront()
        TSfigli.Visible = False
        ' With the picker open, Escape must not close the form, so CancelButton is cleared and the
        ' KeyDown handlers close the panel instead; each path that hides the panel restores
        ' BtnAnnulla.
        Me.CancelButton = Nothing

        ListViewTipiBase.BringToFront()

        ' The list is filled exactly once per opening: either through the SelectedIndexChanged
        ' raised by the first selection, or by a direct call when an index is already set.
        If CmbTipiBase.SelectedIndex = -1 AndAlso
           CmbTipiBase.Items.Count > 0 Then

            CmbTipiBase.SelectedIndex = 0
            'Viene scatenato l’evento SelectedIndexChanged, 
            'quindi la lista verrà popolata lì.
        Else
            ' oppure popola subito, se l’indice è già valido
            AggiornaListaOggettiBase()
        End If
    End Sub

    Private Sub CmbTipiBase_SelectedIndexChanged(sender As Object, e As EventArgs) Handles CmbTipiBase.SelectedIndexChanged
        AggiornaListaOggettiBase()
    End Sub
    ''' <summary>
    ''' Lists candidate children of the selected type. BeginUpdate is matched by EndUpdate on every
    ''' exit, including the two early ones.
    ''' </summary>
    Private Sub AggiornaListaOggettiBase()

        ListViewTipiBase.BeginUpdate()
        ListViewTipiBase.Items.Clear()

        If CmbTipiBase.SelectedIndex = -1 Then
            ListViewTipiBase.EndUpdate()
            Exit Sub
        End If

        Dim tipo As String = CmbTipiBase.Text
        Dim collezione = GetCollezioneByTipo(tipo)
        If collezione Is Nothing Then
            ListViewTipiBase.EndUpdate()
            Exit Sub
        End If

        ' Only objects with no parent (IdOggettoPadre -1) are offered. The composite being edited
        ' is also excluded, so it cannot be added to itself.
        For Each obj In collezione
            If obj Is Nothing Then Continue For

            ' container diretto
            If obj.IdOggettoPadre <> -1 Then Continue For

            ' escludi se stesso
            If tipo = "OggettiComposti" AndAlso
               TypeOf obj Is OggettoComposto AndAlso
               Oggetto IsNot Nothing AndAlso
               ReferenceEquals(obj, Oggetto) Then Continue For

            ' The first column holds the ID as text, and the second holds GetInfoText for that
            ' object.
            Dim itm As New ListViewItem(obj.ID.ToString)
            itm.SubItems.Add(GetInfoText(obj))
            ListViewTipiBase.Items.Add(itm)
        Next

        ListViewTipiBase.EndUpdate()

    End Sub
    ''' <summary>
    ''' Escape here only closes open panels and marks the key handled; with no panel open, Escape is
    ''' left to CancelButton.
    ''' </summary>
    Private Sub FrmOggettoComposto_KeyDown(sender As Object, e As KeyEventArgs) Handles Me.KeyDown
        If e.KeyCode = Keys.Escape Then
            If Panel4.Visible OrElse Panel5.Visible Then
                Panel4.Visible = False
                Panel5.Visible = False
                TSfigli.Visible = True
                e.Handled = True     ' qui non serve l'ESC a chiudere il form
                Me.CancelButton = BtnAnnulla
            End If

        End If
    End Sub

    Private Sub ListViewTipiBase_KeyDown(sender As Object, e As KeyEventArgs) Handles ListViewTipiBase.KeyDown
        ' Esci con ESC
        If e.KeyCode = Keys.Escape AndAlso Panel4.Visible Then
            Panel4.Visible = False
            TSfigli.Visible = True
            Me.CancelButton = BtnAnnulla
            e.Handled = True
            Exit Sub
        End If

        ' ENTER -> equivalente a BtnSel_Click
        If e.KeyCode = Keys.Enter Then
            ' Enter reuses the double-click path, which calls BtnSel_Click with Nothing arguments.
            ListViewTipiBase_DoubleClick(sender, EventArgs.Empty)
            e.Handled = True
        End If

    End Sub
    Private Sub ListViewTipiBase_DoubleClick(sender As Object, e As EventArgs) Handles ListViewTipiBase.DoubleClick
        BtnSel_Click(Nothing, Nothing)
    End Sub

    ''' <summary>
    ''' Rebuilds the child list from Oggetto.Figli with ID, type name and info text, updates the
    ''' count label, and repaints the preview so the child links match.
    ''' </summary>
    Private Sub AggiornaListViewFigli()

        If Oggetto Is Nothing Then Exit Sub

        ListViewFigli.BeginUpdate()
        ListViewFigli.Items.Clear()

        For Each figlio In Oggetto.Figli
            Dim itm As New ListViewItem(figlio.ID.ToString)
            itm.SubItems.Add(figlio.GetType.Name)
            itm.SubItems.Add(GetInfoText(figlio))
            ListViewFigli.Items.Add(itm)
        Next

        ListViewFigli.EndUpdate()

        Label11.Text = "Oggetti figli: " & Oggetto.Figli.Count.ToString
        PicOggetto.Invalidate()

    End Sub

    Private Sub BtnRegistra_Click(sender As Object, e As EventArgs) Handles BtnRegistra.Click
        ' The action is chosen from the button's caption text, so the three groups of captions
        ' here must match the texts the button is given.
        Select Case BtnRegistra.Text
            'se Aggiungi ...

            Case "Registra", "Inserisci", "Aggiungi"
                ' Adding and modifying are blocked when the composite has no children; deleting
                ' skips this check.
                If Not controlladati() Then Exit Sub        'il controllo della descrizione è gestito dalla form chiamante.

                ' ---------------------------------------------------------
                ' AGGIUNTA -> comportamento diverso se stiamo facendo
                ' UNDO/REDO oppure se è un’azione nuova
                ' ---------------------------------------------------------
                If UndoRedoInCorso Then

                    ' SOLO UNDO/REDO:
                    ' niente rigo, niente PRE/POST; il rigo che ha
                    ' già portato alla creazione dell’oggetto distinto viene
                    ' manipolato da ModUndoRedo.
                    DB_AggiungiOggettoComposto(Oggetto, -1, Nothing)


                    ' assicura che DB e lista globale siano allineati:
                    ' - figli allineati a Oggetto.ID
                    ' - lista OggettiComposti contiene la stessa istanza
                    ' MA non aggiungiamo righi.
                    If Oggetto.Figli IsNot Nothing Then
                        ' The children are linked only after the container is written, so they
                        ' take Oggetto.ID as it stands after DB_AggiungiOggettoComposto.
                        For Each fdraw In Oggetto.Figli
                            If fdraw IsNot Nothing Then
                                fdraw.IdOggettoPadre = Oggetto.ID
                                DB_ModificaOggettoBase(fdraw)
                            End If
                        Next
                    End If

                    ' Replace-or-add keeps one entry per ID in the global list and makes that
                    ' entry this very instance.
                    Dim idx = ModD3d25.OggettiComposti.FindIndex(
                        Function(c) c.ID = Oggetto.ID)
                    If idx = -1 Then
                        ModD3d25.OggettiComposti.Add(Oggetto)
                    Else
                        ModD3d25.OggettiComposti(idx) = Oggetto
                    End If

                    ' refresh definizione su DB (come in aggiunta normale)
                    DB_ModificaOggettoComposto(Oggetto, Nothing)

                Else
                    ' REDO NORMALE: 
                    ' un solo rigo che modella la PRIMA aggiunta dell’oggetto.

                    BeginRigo("Aggiungi OggettoComposto")

                    ' 1) crea/aggiorna container nel DB
                    DB_AggiungiOggettoComposto(Oggetto, -1, Nothing)

                    ' 2) aggancia i figli:
                    '    - allinea IdOggettoPadre
                    '    - aggiorna tabella base
                    If Oggetto.Figli IsNot Nothing Then
                        For Each fdraw In Oggetto.Figli
                            If fdraw IsNot Nothing Then
                                fdraw.IdOggettoPadre = Oggetto.ID
                                DB_ModificaOggettoBase(fdraw)
                            End If
                        Next
                    End If

                    ' 3) registra nella lista globale
                    Dim idx = ModD3d25.OggettiComposti.FindIndex(
                        Function(c) c.ID = Oggetto.ID)
                    If idx = -1 Then
                        ModD3d25.OggettiComposti.Add(Oggetto)
                    Else
                        ModD3d25.OggettiComposti(idx) = Oggetto
                    End If

                    ' 4) LAORO TABELLA DEFINIZIONE ( TAB comp composto)
                    DB_ModificaOggettoComposto(Oggetto, Nothing)

                    ' --- UNDO/REDO: rigo “Aggiungi” pulito da drag/PRE/POST ---
                    ' Ante concettuale: stato senza composto.
                    ' Non serve ModifiedAnte: DB già coerente.
                    ' Post: stato con composto e figli agganciati.
                    AddCreatedPost(Oggetto)   ' SOLO creato presente

                    ' figli agganciati: stato Ante dei figli (senza padre)
                    ' via clone da Post
                    If Oggetto.Figli IsNot Nothing Then
                        For Each fdraw In Oggetto.Figli
                            If fdraw IsNot Nothing Then
                                ' The serialize and deserialize round trip gives a separate copy,
                                ' so setting its parent to -1 for the Ante snapshot leaves the
                                ' live child attached. If the copy fails, the live child is used
                                ' for Ante.
                                Dim ax = OggettoFromString(OggettoToString(fdraw))
                                If ax IsNot Nothing Then
                                    ax.IdOggettoPadre = -1
                                    AddModifiedAnte(ax)     ' Ante OBJ: figlio senza padre
                                Else
                                    AddModifiedAnte(fdraw)
                                End If
                                ' Post records the live child, which now carries the composite's
                                ' ID as its parent.
                                AddModifiedPost(fdraw)  ' Post OBJ: figlio col padre
                            End If
                        Next
                    End If
                End If

                datiModificati = False
                Me.Close()

            'se Modifica...
            Case "Modifica", "Registra Modifica"
                If Not controlladati() Then Exit Sub        'il controllo della descrizione è gestito dalla form chiamante.

                ' This path also runs when ProprietaInCorso is set and records no undo entries.
                If UndoRedoInCorso OrElse ProprietaInCorso Then

                    ' SOLO UNDO/REDO: niente rigo, niente PRE/POST, niente ModifiedAnte:
                    ' lo fa ModUndoRedo in ModificaRigo per il tipo OggettoComposto.
                    DB_DissociaTuttiFigliBase(Oggetto.ID)

                    ' All children are first detached in the database and then only the current
                    ' ones are relinked, so children removed in this form end up with no parent.
                    If Oggetto.Figli IsNot Nothing Then
                        For Each fdraw In Oggetto.Figli
                            If fdraw IsNot Nothing Then
                                fdraw.IdOggettoPadre = Oggetto.ID
                                DB_ModificaOggettoBase(fdraw)
                            End If
                        Next
                    End If

                    DB_ModificaOggettoComposto(Oggetto, Nothing)

                Else
                    ' REDO NORMALE: 
                    ' un’unica trasformazione del composto, memorizzata come
                    ' ModifiedAnte/ModifiedPost nel database (per l’uso futuro).

                    BeginRigo("Modifica OggettoComposto")

                    ' --- Ante effettivo: clone da serAnte se disponibile ---
                    If Not String.IsNullOrWhiteSpace(serAnte) Then
                        ' serAnte, when present, gives the state from before the edit; otherwise
                        ' the current object stands in for both Ante and Post.
                        Dim ax = OggettoFromString(serAnte)
                        If ax IsNot Nothing Then
                            AddModifiedAnte(ax)           ' Ante OBJ: stato concettuale iniziale
                        Else
                            AddModifiedAnte(Oggetto)      ' caso degenerato
                        End If
                    Else
                        AddModifiedAnte(Oggetto)
                    End If

                    ' --- Stato dopo: applica i cambiamenti ---
                    DB_DissociaTuttiFigliBase(Oggetto.ID)

                    ' Ante is added before these database changes and Post after them, so the row
                    ' brackets the whole transformation.
                    If Oggetto.Figli IsNot Nothing Then
                        For Each fdraw In Oggetto.Figli
                            If fdraw IsNot Nothing Then
                                fdraw.IdOggettoPadre = Oggetto.ID
                                DB_ModificaOggettoBase(fdraw)
                            End If
                        Next
                    End If

                    DB_ModificaOggettoComposto(Oggetto, Nothing)

                    ' --- Post effettivo: stato concettuale finale ---
                    AddModifiedPost(Oggetto)          ' Post OBJ
                End If

                datiModificati = False
                Me.Close()

            Case "Elimina", "Conferma Elimina"
                ' Deletion goes through the generic delete command: the command text is set to
                ' Cancella and the selection holds only this composite. After EseguiComando, both
                ' are restored, leaving the deleted composite out of the selection.
                If UndoRedoInCorso Then
                    ' --- SOLO UNDO/REDO ---
                    Dim comando As String = ComandoDisegno.Descr
                    ' The selection is copied to a new list before it is cleared, so the later
                    ' restore does not read the list it is changing.
                    Dim savedOggetti = OggettiSelezionati.ToList()
                    ComandoDisegno.Descr = "Cancella"

                    '  solo l’oggetto composto diventa selezionato, ma verranno regolarmente distrutti anche i figli
                    '  senza generare statistica undo/redo in quanto DB coerente
                    OggettiSelezionati.Clear()
                    OggettiSelezionati.Add(Oggetto)
                    EseguiComando(False)

                    'ripristino
                    OggettiSelezionati.Clear()
                    For Each o In savedOggetti
                        If o IsNot Oggetto Then OggettiSelezionati.Add(o)
                    Next
                    ComandoDisegno.Descr = comando

                Else
                    BeginRigo("Elimina OggettoComposto")

                    'ANTE:  Stato Completo dell'oggetto composto e tutti i figli senza padre
                    If Not String.IsNullOrWhiteSpace(serAnte) Then
                        ' Ante is taken from serAnte when it deserializes; otherwise the live
                        ' object is used. No Post entries follow a deletion.
                        Dim og = OggettoFromString(serAnte)
                        If og IsNot Nothing Then
                            AddDeletedAnte(og)                  'oggetto composto e figli non  sono più agganciati
                        Else
                            AddDeletedAnte(Oggetto)
                        End If
                    Else
                        ' caso degenerato: rigo rotto, ma evitiamo crash
                        AddDeletedAnte(Oggetto)
                    End If


                    Dim comando As String = ComandoDisegno.Descr
                    Dim savedOggetti = OggettiSelezionati.ToList()
                    ComandoDisegno.Descr = "Cancella"

                    '  solo l’oggetto composto diventa selezionato, ma verranno regolarmente distrutti anche i figli
                    '  senza generare statistica undo/redo in quanto DB coerente
                    OggettiSelezionati.Clear()
                    OggettiSelezionati.Add(Oggetto)
                    EseguiComando(False)

                    'ripristino
                    OggettiSelezionati.Clear()
                    For Each o In savedOggetti
                        If o IsNot Oggetto Then OggettiSelezionati.Add(o)
                    Next
                    ComandoDisegno.Descr = comando

                    'POST non ci sono

                End If

                ' The flag is cleared before Close so the form closes with no pending changes
                ' marked.
                datiModificati = False
                Me.Close()

            ' Any other caption only shows a message and leaves the form open.
            Case Else
                MsgBox("Comando: " & BtnRegistra.Text & " sconosciuto." & vbCrLf &
                   "Contattare Studio Esempio srl", MsgBoxStyle.Information, Me.Text)

        End Select
    End Sub

    ''' <summary>
    ''' Returns False after a critical message when the composite has no children; any other checks
    ''' are left to the caller.
    ''' </summary>
    Private Function controlladati() As Boolean
        'qualche controllo può essere lasciato alla forn chiamante
        If Oggetto.Figli.Count = 0 Then
            MsgBox("Operazione non consentita!" & vbLf &
                   "L'oggetto Composto deve avere almeno un figlio" & vbLf,
                   MsgBoxStyle.Critical, BtnRegistra.Text & " Oggetto Composto")
            Return False
        End If
        Return True
    End Function

End Class
'FINE Codice

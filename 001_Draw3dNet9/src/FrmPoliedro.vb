' Edits one polyhedron in a dialog. On load it either takes the existing object from Poliedri by
' IDPoliedro and keeps a serialized snapshot of it, or starts a new one, then fills the controls
' and sets up a DrawContext for the preview in PicOggetto. Vertex and face edits go through inline
' panels whose Aggiungi/Modifica/Rimuovi mode is carried in the caption of their confirm button,
' and each confirmed edit writes straight into Oggetto and repaints. BtnRegistra then adds,
' updates or deletes the object in the list and database according to its own caption, recording
' undo steps unless an undo/redo or property edit is already running. AcceptButton and
' CancelButton are re-pointed whenever a panel opens or closes, so Enter and Esc act on the
' innermost open panel.
Imports TORSALIN

Public Class FrmPoliedro
    ''' <summary>
    ''' The polyhedron being edited. For an existing one this is the instance found in Poliedri, so
    ''' every edit changes the listed object directly; that is why closing without saving copies the
    ''' stored values back into it.
    ''' </summary>
    Private Oggetto As New Poliedro
    ''' <summary>
    ''' Set by the caller before the form loads; -1 means a new polyhedron, any other value is
    ''' looked up by ID in Poliedri.
    ''' </summary>
    Public IDPoliedro As Integer = -1
    ''' <summary>
    ''' Set by every edit handler and cleared after loading and after a successful registration;
    ''' FormClosing reads it to decide whether to ask before discarding changes.
    ''' </summary>
    Private datiModificati As Boolean = False
    ''' <summary>
    ''' When True, FormClosing cancels the close. Handlers set it when a button click that also
    ''' starts a close must leave the dialog open.
    ''' </summary>
    Private MantieniFrmAttivo As Boolean = False
    ''' <summary>
    ''' View state of the preview: zoom, screen origin X0/Y0, rotation angles, grid limits,
    ''' mouse-drag state and light position, passed to every drawing helper.
    ''' </summary>
    Private DC As New DrawContext
    ''' <summary>
    ''' Serialized text of the object as it was when loaded, or empty for a new one. It is used to
    ''' rebuild the "before" state for the undo record, since Oggetto itself already holds the
    ''' edits.
    ''' </summary>
    Private serAnte As String = ""

    Private Sub FrmPoliedro_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' The position saved in FormClosing is restored only when the stored Left is above 0, so a
        ' value of 0 or less leaves the default position.
        If My.Settings.FrmOggetti_Left > 0 Then
            Me.Left = My.Settings.FrmOggetti_Left
            Me.Top = My.Settings.FrmOggetti_Top
        End If

        ' Both edit panels start hidden with their toolstrips shown. The image panel fills the
        ' form but stays hidden until ToolStripButton4 opens it.
        Panel4.Visible = False
        TSvertici.Visible = True

        Panel10.Visible = False
        TSfacce.Visible = True

        PanelImmagine.Dock = DockStyle.Fill
        PanelImmagine.Visible = False

        If IDPoliedro > -1 Then
            ' Poliedri is searched by ID, and the matching object becomes Oggetto itself rather
            ' than a copy of it.
            Oggetto = Poliedri.FirstOrDefault(Function(o) o.ID = IDPoliedro)
            Me.Text &= " #" & IDPoliedro.ToString
            ' The snapshot is taken before any control is filled or edited, so it holds exactly
            ' the values the object had on opening.
            serAnte = OggettoToString(Oggetto)
        Else
            Oggetto = New Poliedro
            Me.Text &= " #New"
            serAnte = ""
        End If

        ' Filling the text boxes here fires their TextChanged handlers, which set datiModificati;
        ' the flag is reset at the end of Load for that reason.
        MostraPoliedro()

        ' Initial view: zoom 30 and rotations of 300°, 0° and 30° about X, Y and Z. The mouse
        ' position starts at -10, -10, outside the picture. The grid limits and axis display come
        ' from the user settings.
        With DC
            .Output = Nothing
            .area = PicOggetto.Size
            .percZoom = 30.0
            .xMouse = -10
            .yMouse = -10
            .angRotX = 300.0
            .angRotY = 0.0
            .angRotZ = 30.0
            'proprietà Grid
            .passoGrid = My.Settings.passoGrid
            .zGrid = My.Settings.zGrid
            .xGridMin = My.Settings.xGridMin
            .yGridMin = My.Settings.yGridMin
            .xGridMax = My.Settings.xGridMax
            .yGridMax = My.Settings.yGridMax

            .DisAssi = My.Settings.DisAssi
        End With

        ' Centres the object: its anchor point is rotated with the current view, then the origin
        ' is moved so that point lands in the middle of the picture. For example, a 400x300
        ' picture, anchor (2, 1) and zoom 30 give X0 = 200 - 60 = 140 and Y0 = 150 + 30 = 180. Y
        ' takes the opposite sign, matching the mouse-wheel code, where screen Y is measured
        ' downward from Y0.
        Dim cg As Point3D = Ruota3Dglobale(AnchorOggetto(Oggetto), DC)
        DC.X0 = 0.5 * PicOggetto.Width - cg.X * DC.percZoom
        DC.Y0 = 0.5 * PicOggetto.Height + cg.Y * DC.percZoom

        ' Cleared after all controls are filled, so opening and then closing without touching
        ' anything does not ask for confirmation.
        datiModificati = False
        TxtDescr.Select()
    End Sub

    ''' <summary>
    ''' Runs on every way of closing: the two main buttons, Esc through a CancelButton, and the
    ''' window's close box.
    ''' </summary>
    Private Sub FrmPoliedro_FormClosing(sender As Object, e As FormClosingEventArgs) Handles MyBase.FormClosing
        ' BtnRegistra and BtnAnnulla carry a DialogResult, so clicking them starts a close even
        ' when their handler wants the dialog to stay open. This flag cancels that close.
        ' Sotto Mono il Cancel del pulsante Annulla di un pannello (CancelButton) chiude la scheda prima
        ' del suo Click, che poi imposta MantieniFrmAttivo: qui si riconosce dal CancelButton del pannello.
        If MantieniFrmAttivo OrElse (DialogResult = DialogResult.Cancel AndAlso CancelButton IsNot Nothing AndAlso CancelButton IsNot BtnAnnulla) Then
            ' Cancelling leaves the dialog open with its panels and data as they are.
            e.Cancel = True
        Else
            ' Sotto Mono il DialogResult OK del pulsante di registrazione chiude la scheda (FormClosing)
            ' prima del suo Click: chi registra non deve sentirsi chiedere di uscire senza salvare.
            If datiModificati AndAlso DialogResult <> DialogResult.OK Then
                If MsgBox("Attenzione!" & vbCrLf & "I dati inseriti non sono stati registrati" & vbCrLf & "Confermare l'uscita senza salvare?", MsgBoxStyle.Exclamation + MsgBoxStyle.YesNo) = MsgBoxResult.No Then
                    e.Cancel = True
                    Exit Sub
                End If
                ' For an existing polyhedron the discarded edits live in the shared instance, so
                ' each editable property is reloaded from the database record. A new object was
                ' never added to Poliedri, so nothing needs restoring.
                If IDPoliedro > -1 Then
                    Dim Pol = DB_LeggiPoliedro(IDPoliedro, Nothing)
                    If Pol Is Nothing Then
                        ' The ID has no database record: the in-memory object keeps the edits and
                        ' only a warning is shown.
                        MsgBox("Attenzione!" & vbCrLf & "Il Poliedro specificato non esiste nel database." & vbCrLf & "Si consiglia di chiudere e riaprire il file.", MsgBoxStyle.Critical, "Database Corrupted")
                    Else
                        With Oggetto
                            .Alfa = Pol.Alfa
                            .Beta = Pol.Beta
                            .Campitura = Pol.Campitura
                            .Colore = Pol.Colore
                            .ColoreLinea = Pol.ColoreLinea
                            .Descrizione = Pol.Descrizione
                            .Facce = Pol.Facce
                            .Gamma = Pol.Gamma
                            .Immagine = Pol.Immagine
                            .MostraFacceNascoste = Pol.MostraFacceNascoste
                            .SpessoreLinea = Pol.SpessoreLinea
                            .TipoLinea = Pol.TipoLinea
                            .Vertici = Pol.Vertici
                        End With
                    End If
                End If
            End If

            ' Saved on every close that is not cancelled, including after registering, and read
            ' back by Load.
            My.Settings.FrmOggetti_Left = Me.Left
            My.Settings.FrmOggetti_Top = Me.Top
            My.Settings.Save()

            ' Cleared on close; DisegnaOggetto sets it to Oggetto only while this form is
            ' painting.
            OggettoAttivo = Nothing
        End If
    End Sub


    ''' <summary>
    ''' Copies every field of Oggetto into the controls. It is called once from Load; later edits
    ''' update the controls and the object one change at a time. The vertex input boxes are reset to
    ''' 0 and the face input is cleared.
    ''' </summary>
    Private Sub MostraPoliedro()
        TxtDescr.Text = Oggetto.Descrizione

        TxtX.Text = 0
        TxtY.Text = 0
        TxtZ.Text = 0
        TxtFaccia.Text = ""

        ' "0.######" gives up to six decimals with no trailing zeros, e.g. 1.5 shows as 1.5 and 2
        ' as 2, using the current culture's separator.
        TxtAlfa.Text = Oggetto.Alfa.ToString("0.######")
        TxtBeta.Text = Oggetto.Beta.ToString("0.######")
        TxtGamma.Text = Oggetto.Gamma.ToString("0.######")

        CBtipoLin.Text = Oggetto.TipoLinea
        TextBox5.Text = Oggetto.SpessoreLinea.ToString("0.######")

        Button3.BackColor = Oggetto.ColoreLinea

        BtnColore.BackColor = Oggetto.Colore
        ColorDialog1.Color = Oggetto.Colore

        'Vertici
        ListViewVertici.Items.Clear()
        ' Rows are numbered from 1. Face definitions refer to vertices by these numbers, and
        ' ControllaVerticiFacce checks them against this list's count.
        For i As Integer = 0 To Oggetto.Vertici.Count - 1
            Dim p As Point3D = Oggetto.Vertici(i)
            Dim riga(3) As String
            riga(0) = (i + 1).ToString
            riga(1) = p.X.ToString("0.######")
            riga(2) = p.Y.ToString("0.######")
            riga(3) = p.Z.ToString("0.######")
            Dim lvi As New ListViewItem(riga)
            ListViewVertici.Items.Add(lvi)
        Next

        'Facce
        ListViewFacce.Items.Clear()
        For i As Integer = 0 To Oggetto.Facce.Count - 1
            Dim s As Integer() = Oggetto.Facce(i)
            Dim riga(1) As String
            riga(0) = (i + 1).ToString
            ' A face is stored as an array of vertex numbers and shown comma-joined, e.g. {1, 2,
            ' 3} becomes "1,2,3", the same format TxtFaccia accepts.
            Dim indici As String = String.Join(",", s)
            riga(1) = indici
            Dim lvi As New ListViewItem(riga)
            ListViewFacce.Items.Add(lvi)
        Next

        ' Label9's text is what ToolStripButton5_Click reads back as the current state, so the two
        ' label strings must match the ones used there exactly.
        If Oggetto.MostraFacceNascoste Then
            ToolStripButton5.Image = My.Resources.Resources.Cubo0
            Label9.Text = "Disegna Facce non visibili"
        Else
            ToolStripButton5.Image = My.Resources.Resources.Cubo
            Label9.Text = "Non Disegnare Facce non visibili"
        End If

        TxtCampituraOggetti.Text = Oggetto.Campitura
        ' Campitura is compared as an exact string; any other value leaves all four buttons
        ' unchecked.
        Select Case Oggetto.Campitura
            Case Is = "Trasparente"
                ToolStripButton1.Checked = True
                ToolStripButton2.Checked = False
                ToolStripButton3.Checked = False
                ToolStripButton4.Checked = False
            Case Is = "Semitrasparente"
                ToolStripButton1.Checked = False
                ToolStripButton2.Checked = True
                ToolStripButton3.Checked = False
                ToolStripButton4.Checked = False
            Case Is = "Opaco"
                ToolStripButton1.Checked = False
                ToolStripButton2.Checked = False
                ToolStripButton3.Checked = True
                ToolStripButton4.Checked = False
            Case Is = "Immagine"
                ToolStripButton1.Checked = False
                ToolStripButton2.Checked = False
                ToolStripButton3.Checked = False
                ToolStripButton4.Checked = True
        End Select
        ' The caption and the dialog's starting file change only when DirFileImage joined to
        ' Immagine names an existing file; otherwise the box keeps the plain word "Immagine".
        If Oggetto.Campitura = "Immagine" Then
            If System.IO.File.Exists(DirFileImage + Oggetto.Immagine) Then
                TxtCampituraOggetti.Text = "Immagine: " & Oggetto.Immagine
                OpenFileDialog1.FileName = DirFileImage + Oggetto.Immagine
            End If
        End If

        ' Panel2 is shown only for transparent and semi-transparent fills, the same rule
        ' ImpostaCampitura applies.
        If Oggetto.Campitura = "Trasparente" Or Oggetto.Campitura = "Semitrasparente" Then
            Panel2.Visible = True
        Else
            Panel2.Visible = False
        End If
    End Sub

    Private Sub BtnRegistra_Click(sender As Object, e As EventArgs) Handles BtnRegistra.Click
        ' Registration is refused while a vertex or face panel is still open, so a pending edit is
        ' neither lost nor half applied.
        If Panel4.Visible Then
            MsgBox("Confermare o annullare " & BtnRegVertice.Text & " Vertice", MsgBoxStyle.Information, BtnRegistra.Text & " " & Me.Text)
            ' The button's own close is already under way, so FormClosing must cancel it to leave
            ' the panel open.
            MantieniFrmAttivo = True
            Exit Sub
        Else
            If Panel10.Visible Then
                MsgBox("Confermare o annullare " & BtnRegFaccia.Text & " Faccia", MsgBoxStyle.Information, BtnRegistra.Text & " " & Me.Text)
                MantieniFrmAttivo = True
                Exit Sub
            End If
        End If
        ' Cleared so the close started by this button goes ahead once the work below is done.
        MantieniFrmAttivo = False

        ' The action is chosen by the caption the caller gave the button.
        Select Case BtnRegistra.Text
            Case Is = "Registra", "Inserisci", "Aggiungi"
                ' While undo/redo is replaying, the object is only added to the list and database
                ' so that no new undo step is recorded. Otherwise the add is wrapped in an undo
                ' group that records the created object.
                If UndoRedoInCorso Then
                    Poliedri.Add(Oggetto)
                    DB_AggiungiPoliedro(Oggetto, -1, Nothing)
                Else
                    BeginRigo("Aggiungi Poliedro")
                    Poliedri.Add(Oggetto)
                    DB_AggiungiPoliedro(Oggetto, -1, Nothing)
                    AddCreatedPost(Oggetto)
                End If
            Case Is = "Modifica", "Registra Modifica"
                ' During undo/redo or a property edit the database is updated without recording a
                ' step.
                If UndoRedoInCorso OrElse ProprietaInCorso Then
                    DB_ModificaPoliedro(Oggetto, Nothing)
                Else
                    BeginRigo("Modifica Poliedro")
                    Dim serPos As IOggettoDraw = Nothing
                    ' The "before" state is the object rebuilt from the load snapshot. If there is
                    ' no snapshot, or it cannot be rebuilt, the current object is recorded
                    ' instead, and it already contains the edits.
                    If Not String.IsNullOrWhiteSpace(serAnte) Then
                        serPos = OggettoFromString(serAnte)
                        If Not serPos Is Nothing Then
                            AddModifiedAnte(serPos)
                        Else
                            AddModifiedAnte(Oggetto)
                        End If
                    Else
                        AddModifiedAnte(Oggetto)
                    End If
                    ' The database is written first, then the "after" state is recorded from the
                    ' same object.
                    DB_ModificaPoliedro(Oggetto, Nothing)
                    AddModifiedPost(Oggetto)
                End If
            Case Is = "Elimina", "Conferma Elimina"
                If UndoRedoInCorso Then
                    ' Deletion goes through the general "Cancella" command. The command name and
                    ' the selection are saved, the selection is replaced by this object alone, the
                    ' command is run, and then the other previously selected objects (not this
                    ' one, now deleted) and the command name are put back.
                    Dim cmd As String = ComandoDisegno.Descr
                    Dim sels As New List(Of IOggettoDraw)(OggettiSelezionati)
                    ComandoDisegno.Descr = "Cancella"
                    OggettiSelezionati.Clear()
                    OggettiSelezionati.Add(Oggetto)
                    EseguiComando(False)
                    For Each o In sels
                        If o IsNot Oggetto Then OggettiSelezionati.Add(o)
                    Next
                    ComandoDisegno.Descr = cmd
                Else
                    ' Same deletion path as above, but the object's "before" state is first
                    ' recorded in a new undo group so the deletion can be undone.
                    BeginRigo("Elimina Poliedro")
                    Dim serPos As IOggettoDraw = Nothing
                    If Not String.IsNullOrWhiteSpace(serAnte) Then
                        serPos = OggettoFromString(serAnte)
                        If Not serPos Is Nothing Then
                            AddDeletedAnte(serPos)
                        Else
                            AddDeletedAnte(Oggetto)
                        End If
                    Else
                        AddDeletedAnte(Oggetto)
                    End If
                    Dim cmd As String = ComandoDisegno.Descr
                    Dim sels As New List(Of IOggettoDraw)(OggettiSelezionati)
                    ComandoDisegno.Descr = "Cancella"
                    OggettiSelezionati.Clear()
                    OggettiSelezionati.Add(Oggetto)
                    EseguiComando(False)
                    For Each o In sels
                        If o IsNot Oggetto Then OggettiSelezionati.Add(o)
                    Next
                    ComandoDisegno.Descr = cmd
                End If
            ' An unknown caption shows a message and returns without changing the object, the list
            ' or the database.
            Case Else
                MsgBox("Comando: " & BtnRegistra.Text & " sconosciuto." & vbLf & "Contattare DRAMEREL srl", MsgBoxStyle.Information, Me.Text)
                Exit Sub
        End Select

        ' Cleared so FormClosing does not ask about unsaved data after a successful registration.
        datiModificati = False
        Me.Close()
    End Sub

    ''' <summary>
    ''' Clearing the flag lets the close proceed; FormClosing still asks first if anything was
    ''' changed.
    ''' </summary>
    Private Sub BtnAnnulla_Click(sender As Object, e As EventArgs) Handles BtnAnnulla.Click
        MantieniFrmAttivo = False
        Me.Close()
    End Sub

    Private Sub BtnColore_Click(sender As Object, e As EventArgs) Handles BtnColore.Click
        ' The colour dialog opens on the current fill colour; cancelling it leaves the object
        ' unchanged.
        ColorDialog1.Color = BtnColore.BackColor
        ColorDialog1.FullOpen = True
        If ColorDialog1.ShowDialog() = DialogResult.OK Then
            Oggetto.Colore = ColorDialog1.Color
            BtnColore.BackColor = Oggetto.Colore
            PicOggetto.Invalidate()
            datiModificati = True
        End If
    End Sub

#Region "Gestione Vertici"
    Private Sub TSaddVertice_Click(sender As Object, e As EventArgs) Handles TSaddVertice.Click
        ' The new vertex's number is the current row count plus 1. BtnRegVertice reads it back
        ' from Label6 to place the new row.
        Label6.Text = ListViewVertici.Items.Count + 1
        BtnRegVertice.Text = "Aggiungi"
        Panel4.Visible = True

        ' While the vertex panel is open, Enter confirms the vertex and Esc cancels only the
        ' panel.
        Me.AcceptButton = BtnRegVertice
        Me.CancelButton = BtnAnnullaVertice

        TSvertici.Visible = False

        TxtX.Text = ""
        TxtY.Text = ""
        TxtZ.Text = ""
        TxtX.Select()
    End Sub

    Private Sub TSModVertice_Click(sender As Object, e As EventArgs) Handles TSModVertice.Click
        If ListViewVertici.SelectedItems.Count = 0 Then
            MsgBox("Selezionare un Vertice da modificare", MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, "Modifica Vertice " & Me.Text)
            Exit Sub
        End If

        ' Only the first selected row is used, and its 0-based index matches the position in
        ' Oggetto.Vertici.
        Dim lidx As Integer = ListViewVertici.SelectedItems(0).Index

        Label6.Text = lidx + 1
        BtnRegVertice.Text = "Modifica"

        Dim P As Point3D = Oggetto.Vertici(lidx)
        TxtX.Text = P.X.ToString("0.######")
        TxtY.Text = P.Y.ToString("0.######")
        TxtZ.Text = P.Z.ToString("0.######")

        Panel4.Visible = True
        Me.AcceptButton = BtnRegVertice
        Me.CancelButton = BtnAnnullaVertice

        TSvertici.Visible = False
        TxtX.Select()
    End Sub

    Private Sub TSdelVertice_Click(sender As Object, e As EventArgs) Handles TSdelVertice.Click
        If ListViewVertici.SelectedItems.Count = 0 Then
            MsgBox("Selezionare un vertice da rimuovere", MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, "Rimuovi Vertice " & Me.Text)
            Exit Sub
        End If

        ' The row number goes into Label6 and the mode into the button caption; nothing is removed
        ' until BtnRegVertice is clicked.
        Dim lidx As Integer = ListViewVertici.SelectedItems(0).Index

        Label6.Text = lidx + 1
        BtnRegVertice.Text = "Rimuovi"

        Dim P As Point3D = Oggetto.Vertici(lidx)
        ' The coordinates are shown with three decimals for display only; removal uses the index,
        ' not these values.
        TxtX.Text = Format(P.X, "0.000")
        TxtY.Text = Format(P.Y, "0.000")
        TxtZ.Text = Format(P.Z, "0.000")

        Panel4.Visible = True
        Me.AcceptButton = BtnRegVertice
        Me.CancelButton = BtnAnnullaVertice

        TSvertici.Visible = False
        ' Focus goes to the confirm button, so pressing Enter removes the vertex.
        BtnRegVertice.Select()
    End Sub

    Private Sub BtnRegVertice_Click(sender As Object, e As EventArgs) Handles BtnRegVertice.Click
        ' Set before the mode is checked, so any click on the confirm button counts as a change.
        datiModificati = True

        Dim idx As Integer

        ' A box whose text is not numeric gives 0, so an empty box adds or moves the vertex to 0
        ' on that axis. The parsing follows the current culture.
        Dim X As Decimal = 0
        If IsNumeric(TxtX.Text) Then X = CDec(TxtX.Text)
        Dim Y As Decimal = 0
        If IsNumeric(TxtY.Text) Then Y = CDec(TxtY.Text)
        Dim Z As Decimal = 0
        If IsNumeric(TxtZ.Text) Then Z = CDec(TxtZ.Text)

        ' In Aggiungi mode the panel stays open for the next vertex. For example, with 4 vertices
        ' Label6 shows 5; the new row "5" goes to index 4 and Label6 becomes 6.
        If BtnRegVertice.Text = "Aggiungi" Then
            Oggetto.AggiungiVertice(X, Y, Z)

            idx = Val(Label6.Text)
            ' The new row is numbered from Label6 and its coordinates are written with the
            ' Decimal's default text, not the "0.######" format used by MostraPoliedro.
            ListViewVertici.Items.Add(idx)
            ListViewVertici.Items(idx - 1).SubItems.Add(X)
            ListViewVertici.Items(idx - 1).SubItems.Add(Y)
            ListViewVertici.Items(idx - 1).SubItems.Add(Z)

            Label6.Text = idx + 1

            TxtX.Text = ""
            TxtY.Text = ""
            TxtZ.Text = ""

            Me.AcceptButton = BtnRegVertice
            Me.CancelButton = BtnAnnullaVertice

            PicOggetto.Invalidate()
            TxtX.Focus()
            Exit Sub
        Else
            If BtnRegVertice.Text = "Modifica" Then
                ' Label6 holds the 1-based row number; subtracting 1 gives the index into both the
                ' list and Oggetto.Vertici.
                idx = Val(Label6.Text) - 1

                Oggetto.ModificaVertice(idx, X, Y, Z)

                ListViewVertici.Items(idx).SubItems(1).Text = X
                ListViewVertici.Items(idx).SubItems(2).Text = Y
                ListViewVertici.Items(idx).SubItems(3).Text = Z

                PicOggetto.Invalidate()

                Panel4.Visible = False

                ' On closing the panel, Enter and Esc go back to the face panel if it is open,
                ' otherwise to the form's own buttons.
                If Panel10.Visible Then
                    Me.AcceptButton = BtnRegFaccia
                    Me.CancelButton = BtnAnnullaFaccia
                Else
                    Me.AcceptButton = BtnRegistra
                    Me.CancelButton = BtnAnnulla
                End If

                TSvertici.Visible = True
            Else
                If BtnRegVertice.Text = "Rimuovi" Then
                    idx = Val(Label6.Text) - 1
                    ' The vertex is removed from the object and the list, then the rows after it
                    ' are renumbered. For example, removing 2 of 4 turns rows 3 and 4 into 2 and
                    ' 3.
                    Oggetto.RimuoviVertice(idx)

                    ListViewVertici.Items.RemoveAt(idx)

                    For i As Integer = idx To ListViewVertici.Items.Count - 1
                        ListViewVertici.Items(i).Text = i + 1
                    Next

                    PicOggetto.Invalidate()

                    Panel4.Visible = False

                    If Panel10.Visible Then
                        Me.AcceptButton = BtnRegFaccia
                        Me.CancelButton = BtnAnnullaFaccia
                    Else
                        Me.AcceptButton = BtnRegistra
                        Me.CancelButton = BtnAnnulla
                    End If

                    TSvertici.Visible = True
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Closes the vertex panel without applying anything and gives Enter/Esc back to the face panel
    ''' or to the form.
    ''' </summary>
    Private Sub BtnAnnullaVertice_Click(sender As Object, e As EventArgs) Handles BtnAnnullaVertice.Click
        Panel4.Visible = False

        TSvertici.Visible = True

        If Panel10.Visible Then
            Me.AcceptButton = BtnRegFaccia
            Me.CancelButton = BtnAnnullaFaccia
        Else
            Me.AcceptButton = BtnRegistra
            Me.CancelButton = BtnAnnulla
        End If

        ' Set so that, if the Esc press that triggered this button also started closing the form,
        ' FormClosing cancels that close.
        MantieniFrmAttivo = True
    End Sub
#End Region

#Region "Gestione Facce"
    Private Sub TSaddFaccia_Click(sender As Object, e As EventArgs) Handles TSaddFaccia.Click
        ' Like the vertex panel: the new face number is the row count plus 1 and the panel stays
        ' open for further faces.
        Label15.Text = ListViewFacce.Items.Count + 1
        BtnRegFaccia.Text = "Aggiungi"

        Panel10.Visible = True
        Me.AcceptButton = BtnRegFaccia
        Me.CancelButton = BtnAnnullaFaccia

        TSfacce.Visible = False

        TxtFaccia.Text = ""
        TxtFaccia.Select()
    End Sub

    Private Sub TSmodFaccia_Click(sender As Object, e As EventArgs) Handles TSmodFaccia.Click
        If ListViewFacce.SelectedItems.Count = 0 Then
            MsgBox("Selezionare Faccia da modificare", MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, "Modifica Faccia " & Me.Text)
            Exit Sub
        End If

        ' The selected face's vertex numbers are put back into the comma format for editing.
        Dim lidx As Integer = ListViewFacce.SelectedItems(0).Index

        Label15.Text = lidx + 1
        BtnRegFaccia.Text = "Modifica"

        Dim indici() As Integer = Oggetto.Facce(lidx)
        TxtFaccia.Text = String.Join(",", indici)

        Panel10.Visible = True
        Me.AcceptButton = BtnRegFaccia
        Me.CancelButton = BtnAnnullaFaccia

        TSfacce.Visible = False
        TxtFaccia.Select()
    End Sub

    Private Sub TSdelFaccia_Click(sender As Object, e As EventArgs) Handles TSdelFaccia.Click
        If ListViewFacce.SelectedItems.Count = 0 Then
            MsgBox("Selezionare una Faccia da rimuovere", MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, "Rimuovi Faccia " & Me.Text)
            Exit Sub
        End If

        Dim lidx As Integer = ListViewFacce.SelectedItems(0).Index

        Label15.Text = lidx + 1
        BtnRegFaccia.Text = "Rimuovi"

        Dim indici() As Integer = Oggetto.Facce(lidx)
        TxtFaccia.Text = String.Join(",", indici)

        Panel10.Visible = True
        Me.AcceptButton = BtnRegFaccia
        Me.CancelButton = BtnAnnullaFaccia

        TSfacce.Visible = False
        ' Focus goes to the confirm button, so pressing Enter removes the face.
        BtnRegFaccia.Select()
    End Sub

    Private Sub BtnRegFaccia_Click(sender As Object, e As EventArgs) Handles BtnRegFaccia.Click
        ' Set even when the input is empty or refused below.
        datiModificati = True

        ' Empty input does nothing. Spaces around parts are allowed: "1, 2 ,3" parses to {1, 2,
        ' 3}.
        If TxtFaccia.Text <> "" Then
            Dim ss() As String = TxtFaccia.Text.Split(","c)
            ' A part that is empty or not a whole number, such as in "1,2," or "1,a", is refused
            ' with a message.
            If ss.Any(Function(s) Not Integer.TryParse(s.Trim, 0)) Then
                MsgBox("Inserisci i numeri dei Vertici separati da virgola, es. 1,2,3.", MsgBoxStyle.Critical, BtnRegFaccia.Text & " Faccia")
                Exit Sub
            End If
            ' After the TryParse check every part converts, so CInt cannot fail here.
            Dim indici() As Integer = ss.Select(Function(s) CInt(s.Trim)).ToArray
            ' Each vertex number must exist in the list before the face is added, changed or
            ' removed.
            If ControllaVerticiFacce(indici) Then

                Dim idx As Integer

                If BtnRegFaccia.Text = "Aggiungi" Then
                    Oggetto.AggiungiFaccia(indici)

                    idx = Val(Label15.Text)
                    ListViewFacce.Items.Add(idx)
                    ' The row shows the text as typed, e.g. "1, 2 ,3", while MostraPoliedro shows
                    ' the joined form "1,2,3".
                    ListViewFacce.Items.Item(idx - 1).SubItems.Add(TxtFaccia.Text)

                    Label15.Text = idx + 1

                    PicOggetto.Invalidate()

                    Me.AcceptButton = BtnRegFaccia
                    Me.CancelButton = BtnAnnullaFaccia

                    TxtFaccia.Text = ""
                    TxtFaccia.Focus()
                    Exit Sub
                Else
                    If BtnRegFaccia.Text = "Modifica" Then
                        ' Same 1-based to 0-based conversion as for vertices, using Label15.
                        idx = Val(Label15.Text) - 1

                        Oggetto.ModificaFaccia(idx, indici)

                        ListViewFacce.Items(idx).SubItems(1).Text = TxtFaccia.Text
                        PicOggetto.Invalidate()

                        Panel10.Visible = False

                        If Panel4.Visible Then
                            Me.AcceptButton = BtnRegVertice
                            Me.CancelButton = BtnAnnullaVertice
                        Else
                            Me.AcceptButton = BtnRegistra
                            Me.CancelButton = BtnAnnulla
                        End If
                        TSfacce.Visible = True
                    Else
                        If BtnRegFaccia.Text = "Rimuovi" Then
                            idx = Val(Label15.Text) - 1

                            ' The face is removed and the following rows renumbered, the same way
                            ' as for vertices.
                            Oggetto.RimuoviFaccia(idx)

                            ListViewFacce.Items.RemoveAt(idx)

                            For i As Integer = idx To ListViewFacce.Items.Count - 1
                                ListViewFacce.Items(i).Text = i + 1
                            Next
                            PicOggetto.Invalidate()

                            Panel10.Visible = False

                            If Panel4.Visible Then
                                Me.AcceptButton = BtnRegVertice
                                Me.CancelButton = BtnAnnullaVertice
                            Else
                                Me.AcceptButton = BtnRegistra
                                Me.CancelButton = BtnAnnulla
                            End If

                            TSfacce.Visible = True
                        End If
                    End If
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Returns False at the first number outside 1 to the vertex row count, naming it in a message,
    ''' and True otherwise. The list count matches Oggetto.Vertici because every vertex edit updates
    ''' both. Repeated numbers such as "1,1,2" are not checked and pass.
    ''' </summary>
    Private Function ControllaVerticiFacce(indici() As Integer) As Boolean
        For i As Integer = 0 To indici.Count - 1
            If indici(i) < 1 Or indici(i) > ListViewVertici.Items.Count Then
                MsgBox("Vertice N." & Str(indici(i)) & " non esiste nell'elenco dei Vertici.", MsgBoxStyle.Critical, BtnRegFaccia.Text & " Faccia")
                Return False
            End If
        Next
        Return True
    End Function

    Private Sub BtnAnnullaFaccia_Click(sender As Object, e As EventArgs) Handles BtnAnnullaFaccia.Click
        Panel10.Visible = False
        TSfacce.Visible = True
        If Panel4.Visible Then
            Me.AcceptButton = BtnRegVertice
            Me.CancelButton = BtnAnnullaVertice
        Else
            Me.AcceptButton = BtnRegistra
            Me.CancelButton = BtnAnnulla
        End If

        ' Set so a form close started by the same Esc press is cancelled, as for the vertex panel.
        MantieniFrmAttivo = True
    End Sub
#End Region

#Region "Controlli - Campitura"
    ''' <summary>
    ''' The first three fill buttons apply their fill at once; the image fill instead goes through
    ''' the image panel.
    ''' </summary>
    Private Sub ToolStripButton1_Click(sender As Object, e As EventArgs) Handles ToolStripButton1.Click
        ImpostaCampitura("Trasparente")
    End Sub

    Private Sub ToolStripButton2_Click(sender As Object, e As EventArgs) Handles ToolStripButton2.Click
        ImpostaCampitura("Semitrasparente")
    End Sub

    Private Sub ToolStripButton3_Click(sender As Object, e As EventArgs) Handles ToolStripButton3.Click
        ImpostaCampitura("Opaco")
    End Sub

    Private Sub ToolStripButton4_Click(sender As Object, e As EventArgs) Handles ToolStripButton4.Click
        ' Opens the image panel without changing the fill yet; the fill changes only when BtnApply
        ' is clicked.
        datiModificati = True

        Dim imgDati() As String = {}
        Dim sImm As String = Oggetto.Immagine
        If Not String.IsNullOrEmpty(sImm) Then
            Dim scalaX As Single = 1
            Dim scalaY As Single = 1
            Dim Alfa As Single = 0
            Dim layoutImg As String = ""

            ' Immagine holds "file;scaleX;scaleY;angle;layout" as written by BtnApply, e.g.
            ' "a.png;2;1;45;Stira" gives scale 2 by 1, angle 45 and layout Stira. Missing trailing
            ' parts keep the defaults 1, 1, 0 and empty.
            imgDati = sImm.Split(";"c)
            If imgDati.Length > 0 Then
                TxtFileImmagine.Text = imgDati(0)

            End If
            If imgDati.Length > 1 Then
                scalaX = imgDati(1)
            End If
            If imgDati.Length > 2 Then
                scalaY = imgDati(2)
            End If
            If imgDati.Length > 3 Then
                Alfa = imgDati(3)
            End If
            If imgDati.Length > 4 Then
                layoutImg = imgDati(4)

            End If
            ' Scales of zero or less become 1, the same rule BtnApply uses.
            If scalaX <= 0 Then scalaX = 1
            If scalaY <= 0 Then scalaY = 1
            TxtScalaXImg.Text = scalaX
            TxtScalaYImg.Text = scalaY
            TxtAlfaImg.Text = Alfa
            CmbImageLayout.Text = layoutImg

        End If

        ' Enter applies the image settings. With no CancelButton, Esc does nothing while this
        ' panel is shown.
        Me.AcceptButton = BtnApply
        Me.CancelButton = Nothing

        PanelImmagine.Visible = True
    End Sub

    Private Sub ToolStripButton5_Click(sender As Object, e As EventArgs) Handles ToolStripButton5.Click
        ' Label9's text is the toggle state: each click switches both the label and the icon, and
        ' MostraFacceNascoste is then derived from the new label.
        If Label9.Text = "Non Disegnare Facce non visibili" Then
            ToolStripButton5.Image = My.Resources.Resources.Cubo2
            Label9.Text = "Disegna Facce non visibili"
        Else
            ToolStripButton5.Image = My.Resources.Resources.Cubo3
            Label9.Text = "Non Disegnare Facce non visibili"
        End If
        datiModificati = True
        Oggetto.MostraFacceNascoste = Label9.Text = "Disegna Facce non visibili"
        PicOggetto.Invalidate()
    End Sub

    ''' <summary>
    ''' Unchecks all four fill buttons, then checks the one for Tipo; any value other than the three
    ''' plain fills checks the image button. Panel2 shows only for the transparent fills. The fill
    ''' name is stored on the object and the preview repainted.
    ''' </summary>
    Private Sub ImpostaCampitura(Tipo As String)
        ToolStripButton1.Checked = False
        ToolStripButton2.Checked = False
        ToolStripButton3.Checked = False
        ToolStripButton4.Checked = False
        Select Case Tipo
            Case Is = "Trasparente"
                ToolStripButton1.Checked = True
                Panel2.Visible = True
            Case Is = "Semitrasparente"
                ToolStripButton2.Checked = True
                Panel2.Visible = True
            Case Is = "Opaco"
                ToolStripButton3.Checked = True
                Panel2.Visible = False
            Case Else
                ToolStripButton4.Checked = True
                Panel2.Visible = False
        End Select
        ' For an image fill the box shows the whole Immagine string in brackets, including the
        ' scale and layout parts.
        If Tipo = "Immagine" Then
            TxtCampituraOggetti.Text = Tipo & " (" & Oggetto.Immagine & ")"
        Else
            TxtCampituraOggetti.Text = Tipo
        End If
        Oggetto.Campitura = Tipo
        datiModificati = True

        PicOggetto.Invalidate()
    End Sub
#End Region

    Private Sub TxtAlfa_TextChanged(sender As Object, e As EventArgs) Handles TxtAlfa.TextChanged
        ' Only numeric text is applied, so a partial entry such as "-" is ignored until it becomes
        ' a number. The text is converted implicitly into the object's angle.
        If IsNumeric(TxtAlfa.Text) Then
            datiModificati = True
            Oggetto.Alfa = TxtAlfa.Text
            PicOggetto.Invalidate()
        End If
    End Sub

    Private Sub TxtBeta_TextChanged(sender As Object, e As EventArgs) Handles TxtBeta.TextChanged
        If IsNumeric(TxtBeta.Text) Then
            datiModificati = True
            Oggetto.Beta = TxtBeta.Text
            PicOggetto.Invalidate()
        End If
    End Sub

    Private Sub TxtGamma_TextChanged(sender As Object, e As EventArgs) Handles TxtGamma.TextChanged
        If IsNumeric(TxtGamma.Text) Then
            datiModificati = True
            Oggetto.Gamma = TxtGamma.Text
            PicOggetto.Invalidate()
        End If
    End Sub

    ''' <summary>
    ''' A typed dot becomes a comma, so "1.5" is entered as "1,5" in every coordinate, angle and
    ''' image-scale box.
    ''' </summary>
    Private Sub Txt_KeyPress(sender As Object, e As KeyPressEventArgs) Handles TxtGamma.KeyPress, TxtBeta.KeyPress, TxtX.KeyPress, TxtY.KeyPress, TxtZ.KeyPress, TxtScalaYImg.KeyPress, TxtScalaXImg.KeyPress, TxtAlfaImg.KeyPress, TxtAlfa.KeyPress
        If e.KeyChar = "." Then e.KeyChar = ","
    End Sub

#Region "Gestione Spostamento Globale"
    Private Sub PicOggetto_Click(sender As Object, e As EventArgs) Handles PicOggetto.Click

    End Sub

    Private Sub PicOggetto_MouseDown(sender As Object, e As MouseEventArgs) Handles PicOggetto.MouseDown
        ' A left-button press starts a rotation drag that MouseMove follows until MouseUp.
        If e.Button = MouseButtons.Left Then
            DC.isDragging = True
            DC.lastMousePos = e.Location
        End If
    End Sub

    Private Sub PicOggetto_MouseMove(sender As Object, e As MouseEventArgs) Handles PicOggetto.MouseMove
        If DC.isDragging Then
            ' Each pixel of drag turns the view by 0.5°: horizontal moves rotate about Y and
            ' vertical moves about X. For example, dragging 20 px to the right adds 10° to
            ' angRotY.
            Dim deltaX As Integer = e.X - DC.lastMousePos.X
            Dim deltaY As Integer = e.Y - DC.lastMousePos.Y

            DC.angRotY += deltaX * 0.5F
            DC.angRotX += deltaY * 0.5F

            ' Wraps angles into 0 to 360: -5 becomes 355 and 365 becomes 5. This holds while a
            ' single step stays above -360.
            DC.angRotX = (DC.angRotX + 360) Mod 360
            DC.angRotY = (DC.angRotY + 360) Mod 360
            DC.angRotZ = (DC.angRotZ + 360) Mod 360

            ' The last position is updated on every move, so the next delta is measured from here.
            DC.lastMousePos = e.Location
            PicOggetto.Invalidate()
        End If
    End Sub

    Private Sub PicOggetto_MouseUp(sender As Object, e As MouseEventArgs) Handles PicOggetto.MouseUp
        If e.Button = MouseButtons.Left Then
            DC.isDragging = False
        End If
    End Sub

    ''' <summary>
    ''' Zooms around the cursor: each wheel step multiplies the zoom by 1.1 or 0.9 and then moves
    ''' the origin so the point under the cursor stays put. For example, X0 = 140, cursor at 200 and
    ''' zoom 30 → 33 give an offset of 60 and a new X0 of 200 - 66 = 134.
    ''' </summary>
    Private Sub PicOggetto_MouseWheel(sender As Object, e As MouseEventArgs) Handles PicOggetto.MouseWheel
        ' salva zoom attuale
        Dim zoomOld As Double = DC.percZoom

        ' offset del mouse relativo al centro attuale
        Dim offsetX As Double = e.X - DC.X0
        Dim offsetY As Double = DC.Y0 - e.Y

        If e.Delta > 0 Then
            DC.percZoom *= 1.1F
        Else
            DC.percZoom *= 0.9F
        End If

        ' The zoom is clamped between percZoomMin and 100000 with a beep, before the origin is
        ' rescaled, so the ratio used below is the one actually applied.
        If DC.percZoom <= percZoomMin Then
            Beep()
            DC.percZoom = percZoomMin
        End If
        If DC.percZoom > 100000 Then
            Beep()
            DC.percZoom = 100000
        End If

        ' aggiorna centro in modo proporzionale al nuovo zoom
        DC.X0 = e.X - offsetX * (DC.percZoom / zoomOld)
        DC.Y0 = e.Y + offsetY * (DC.percZoom / zoomOld)

        PicOggetto.Invalidate()
    End Sub

#End Region

#Region "Disegna Oggetto"
    Private Sub PicOggetto_Paint(sender As Object, e As PaintEventArgs) Handles PicOggetto.Paint
        ' Each paint hands its Graphics to DC, and every drawing helper draws through DC.Output.
        ' The background is cleared only when the object has vertices.
        DC.Output = e.Graphics
        If Oggetto.Vertici.Count <> 0 Then
            e.Graphics.Clear(My.Settings.ColoreSfondo)
        End If
        DisegnaOggetto()
    End Sub

    ''' <summary>
    ''' Drawing order: grid, projected faces sorted back to front, vertex labels, axes, then a guide
    ''' line. The face loop is skipped when the object has no vertices.
    ''' </summary>
    Private Sub DisegnaOggetto()
        If Oggetto.Vertici.Count <> 0 Then
            DisegnaGrigliaPianoZ(DC)

            Dim facceProiettate As New HashSet(Of Faccia3D)
            ' Faces are generated from the object and projected with the current rotation, zoom
            ' and origin into a set that the loop below filters and sorts.
            ProiettaFacce(facceProiettate, Oggetto.GeneraFacce(-1), DC)

            Dim lx = My.Settings.LuceX
            Dim ly = My.Settings.LuceY
            Dim lz = My.Settings.LuceZ

            ' A light position of 0, 0, 0 in the settings means "follow the view": the light is
            ' computed from the current rotation angles with 100, 100, 100.
            If lx = 0 And ly = 0 And lz = 0 Then
                Dim PosL = CalcolaPosizioneLuceDallaVista(DC.angRotX, DC.angRotY, DC.angRotZ, 100, 100, 100)
                lx = PosL.X
                ly = PosL.Y
                lz = PosL.Z
            End If
            DC.LuceX = lx
            DC.LuceY = ly
            DC.LuceZ = lz

            ' OggettoAttivo stays Nothing while the faces are drawn and is set to this object
            ' afterwards.
            OggettoAttivo = Nothing
            ' Hidden faces are kept only when the face asks to show hidden ones. Faces with a
            ' larger MediaZ are drawn first, so those with a smaller MediaZ paint over them.
            Dim lstf As List(Of Faccia3D) = facceProiettate.Where(Function(f) f.mostraNascoste OrElse f.Visibile).ToList
            For Each faccia In lstf.OrderByDescending(Function(f) f.MediaZ)
                ' Faces whose projection produced no 2D points are skipped.
                If Not faccia.Punti2D Is Nothing AndAlso faccia.Punti2D.Length > 0 Then
                    DisegnaFaccia(faccia, DC)
                End If
            Next
            OggettoAttivo = Oggetto
        End If

        DisegnaScriviVertici(Oggetto.Vertici, DC)

        'Disegno Assi
        Dim oPoint As New Point3D(0, 0, 0)
        ' The axes are drawn from the origin with size 3 only when enabled in the settings.
        If DC.DisAssi Then DisegnaAssi(oPoint, 3, DC)

        'Disegno Baricentro Oggetto
        If Oggetto.Vertici.Count > 0 Then
            ' A light-grey line joins the projected origin to the projected first vertex, so the
            ' object's position relative to the axes stays visible.
            Dim o2D As PointF = Proietta(Ruota3Dglobale(oPoint, DC), DC)
            Dim c2D As PointF = Proietta(Ruota3Dglobale(Oggetto.Vertici(0), DC), DC)
            DC.Output.DrawLine(Pens.LightGray, o2D, c2D)
        End If
    End Sub

    Private Sub ListViewVertici_DoubleClick(sender As Object, e As EventArgs) Handles ListViewVertici.DoubleClick
        ' A double-click opens the selected row for editing; with no selection it shows the same
        ' message as the toolbar button.
        TSModVertice_Click(Nothing, EventArgs.Empty)
    End Sub

    Private Sub ListViewFacce_DoubleClick(sender As Object, e As EventArgs) Handles ListViewFacce.DoubleClick
        TSmodFaccia_Click(Nothing, EventArgs.Empty)
    End Sub

    Private Sub Button6_Click(sender As Object, e As EventArgs) Handles Button6.Click
        ' The dialog starts in the shared image folder on the current file name, and cancelling
        ' leaves the name unchanged.
        OpenFileDialog1.InitialDirectory = DirFileImage
        OpenFileDialog1.FileName = TxtFileImmagine.Text
        If OpenFileDialog1.ShowDialog() <> DialogResult.OK Then Exit Sub
        If OpenFileDialog1.FileName <> "" Then
            ' Only the bare file name is stored, so the chosen file is copied into DirFileImage,
            ' overwriting any file of the same name.
            If CopiaInDirFileImage(OpenFileDialog1.FileName, Me.Text) Then TxtFileImmagine.Text = OpenFileDialog1.SafeFileName
        End If

    End Sub

    ''' <summary>
    ''' Builds the Immagine string "file;scaleX;scaleY;angle;layout" with two decimals per number,
    ''' e.g. scale 1.5 is written as 1.50 in the current culture. It then switches the fill to
    ''' Immagine and gives Enter/Esc back to whichever panel is still open.
    ''' </summary>
    Private Sub BtnApply_Click(sender As Object, e As EventArgs) Handles BtnApply.Click
        Dim fileName As String = TxtFileImmagine.Text
        Dim scalaX As Single = 1
        Dim scalaY As Single = 1
        Dim Alfa As Single = 0
        Dim layoutImg As String = CmbImageLayout.Text

        ' Non-numeric fields keep the defaults of 1, 1 and 0, and scales of zero or less become 1.
        If IsNumeric(TxtScalaXImg.Text) Then scalaX = CSng(TxtScalaXImg.Text)
        If IsNumeric(TxtScalaYImg.Text) Then scalaY = CSng(TxtScalaYImg.Text)
        If IsNumeric(TxtAlfaImg.Text) Then Alfa = CSng(TxtAlfaImg.Text)
        If scalaX <= 0 Then scalaX = 1
        If scalaY <= 0 Then scalaY = 1

        fileName &= ";" & Format(scalaX, "0.00") & ";" & Format(scalaY, "0.00") & ";" & Format(Alfa, "0.00") & ";" & layoutImg
        Oggetto.Immagine = fileName
        ImpostaCampitura("Immagine")
        PicOggetto.Invalidate()
        If Panel4.Visible Then
            Me.AcceptButton = BtnRegVertice
            Me.CancelButton = BtnAnnullaVertice
        Else
            If Panel10.Visible Then
                Me.AcceptButton = BtnRegFaccia
                Me.CancelButton = BtnAnnullaFaccia
            Else
                Me.AcceptButton = BtnRegistra
                Me.CancelButton = BtnAnnulla
            End If
        End If
        PanelImmagine.Visible = False
        datiModificati = True
    End Sub

#End Region

    Private Sub TxtDescr_TextChanged(sender As Object, e As EventArgs) Handles TxtDescr.TextChanged
        ' The description is copied to the object on every keystroke.
        datiModificati = True
        Oggetto.Descrizione = TxtDescr.Text
    End Sub

    Private Sub TextBox5_TextChanged(sender As Object, e As EventArgs) Handles TextBox5.TextChanged
        ' Only numeric text changes the line thickness; anything else leaves the previous value.
        If IsNumeric(TextBox5.Text) Then
            Oggetto.SpessoreLinea = TextBox5.Text
            PicOggetto.Invalidate()
            datiModificati = True
        End If

    End Sub

    Private Sub Button3_Click(sender As Object, e As EventArgs) Handles Button3.Click
        ' Same pattern as the fill colour, but for the line colour shown on Button3.
        ColorDialog1.Color = Button3.BackColor
        ColorDialog1.FullOpen = True
        If ColorDialog1.ShowDialog() = DialogResult.OK Then
            Oggetto.ColoreLinea = ColorDialog1.Color
            Button3.BackColor = Oggetto.ColoreLinea
            PicOggetto.Invalidate()
            datiModificati = True
        End If
    End Sub

    Private Sub CBtipoLin_SelectedIndexChanged(sender As Object, e As EventArgs) Handles CBtipoLin.SelectedIndexChanged
        ' The line type is stored as the combo's text; no repaint is requested here.
        datiModificati = True
        Oggetto.TipoLinea = CBtipoLin.Text

    End Sub

    Private Sub CmbImageLayout_SelectedIndexChanged(sender As Object, e As EventArgs) Handles CmbImageLayout.SelectedIndexChanged

    End Sub

    Private Sub CmbImageLayout_TextChanged(sender As Object, e As EventArgs) Handles CmbImageLayout.TextChanged
        ' The two scale boxes are tinted lavender when the layout is "Stira" and shown in the
        ' normal window colour otherwise.
        TxtScalaXImg.BackColor = If(CmbImageLayout.Text = "Stira",
                         System.Drawing.Color.Lavender,
                         System.Drawing.SystemColors.Window)
        TxtScalaYImg.BackColor = If(CmbImageLayout.Text = "Stira",
                         System.Drawing.Color.Lavender,
                         System.Drawing.SystemColors.Window)

    End Sub

    Private Sub PicOggetto_EnabledChanged(sender As Object, e As EventArgs) Handles PicOggetto.EnabledChanged

    End Sub

    Private Sub Label9_Click(sender As Object, e As EventArgs) Handles Label9.Click
        ' A click on the label toggles hidden faces, just like the toolbar button.
        ToolStripButton5_Click(Nothing, EventArgs.Empty)
    End Sub
End Class

Imports TORSALIN
Imports TORSALIN.ModD3d25
Imports TORSALIN.ModFileDB

Partial Public Class FrmDraw
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' True while an inline editor is being filled in code, so its change events do not commit.
    ''' </summary>
    Dim CaricamentoEditor As Boolean
    ''' <summary>
    ''' True while AggiornaValoreCampoDaTextEdit runs: hiding the editor raises Leave, which must not
    ''' commit a second time.
    ''' </summary>
    Dim CommitEditorInCorso As Boolean

#Region "Tema"
    ''' <summary>
    ''' Colours the three toolbar areas from the settings: top bar, side bar (properties) and bottom
    ''' bar. The text is white on a dark colour and black on a light one.
    ''' </summary>
    Public Sub ApplicaTema()
        ' Each of the three areas gets the same two steps: first its own BackColor, then
        ' AggiornaColoriControlli with that colour and the text colour chosen for it. Calling this
        ' again after a colour setting changes recolours all three areas.
        Dim ColSup As Color = My.Settings.ColoreBarraSup
        Dim ColLat As Color = My.Settings.ColoreBarraLat
        Dim ColInf As Color = My.Settings.ColoreBarraInf

        ' The top bar takes the top colour, the properties panel the side colour and the bottom
        ' bar the bottom colour; no area falls back to another's setting.
        FlowLayoutPanel1.BackColor = ColSup
        AggiornaColoriControlli(FlowLayoutPanel1, ColSup, ColoreTestoPerSfondo(ColSup))

        SplitContainer1.Panel1.BackColor = ColLat
        AggiornaColoriControlli(SplitContainer1.Panel1, ColLat, ColoreTestoPerSfondo(ColLat))

        FlowLayoutPanel2.BackColor = ColInf
        AggiornaColoriControlli(FlowLayoutPanel2, ColInf, ColoreTestoPerSfondo(ColInf))
    End Sub

    ''' <summary>
    ''' The dark/light decision belongs to IsColorScuro. The colour rows of ListViewEditNodo use
    ''' this same function, so their captions follow the same white/black rule as the bars.
    ''' </summary>
    Private Function ColoreTestoPerSfondo(sfondo As Color) As Color
        Return If(IsColorScuro(sfondo), Color.White, Color.Black)
    End Function
#End Region

#Region "File / Vista"
    ''' <summary>
    ''' Home view: the south-west axonometry with everything in sight. Also called from Shown with
    ''' Nothing arguments.
    ''' </summary>
    Private Sub TShome_Click(sender As Object, e As EventArgs) Handles TShome.Click
        ' The view type is changed before Zoom Tutto is issued, so the fit is worked out for the
        ' new axonometry. TSzoomTutto_Click never reads sender or e, which is why Shown can pass
        ' Nothing for both.
        ChangeTipoVista("AssonometriaSW")
        TSzoomTutto_Click(sender, e)
    End Sub

    ''' <summary>
    ''' Closes the current project: preview, connection, objects in memory and undo history go;
    ''' the program stays open with no project.
    ''' </summary>
    Private Sub TSchiudi_Click(sender As Object, e As EventArgs) Handles TSchiudi.Click
        ' The preview is saved while NomeProgetto still holds the name and the connection is still
        ' open, because both are cleared further down. With no project open there is nothing to
        ' save, so the call is skipped.
        If ModFileDB.NomeProgetto <> "" Then SalvaPreviewProgetto(PictureBox1)

        ' A half-done command is cancelled and logged before anything is closed, so its state does
        ' not carry over into the empty session.
        If ComandoDisegno.Descr <> "" Then
            'Annullo il Comando
            ScriviComandoStorico(Space(15) & "Comando Annullato" & vbCr, Nothing)
            CancellaComando()
        End If
        ScriviComandoStorico(vbCr & "Comando:       Chiudi Progetto Draw3D" & vbCr, Nothing)

        ' The open-forms check means FrmDB is closed only if it is actually open. Calling Close on
        ' the default instance when no form is open would first create one.
        If My.Application.OpenForms.OfType(Of FrmDB).Any Then FrmDB.Close()

        ' After Close and Dispose the field is set to Nothing, so every later "IsNot Nothing"
        ' test, this one included, reads it as "no project connection".
        If ModFileDB.cnn IsNot Nothing Then
            ModFileDB.cnn.Close()
            ModFileDB.cnn.Dispose()
            ModFileDB.cnn = Nothing
        End If
        ' Forcing a collection and waiting for finalizers makes objects released with the
        ' connection finish their cleanup now, before the project state is cleared.
        GC.Collect()
        GC.WaitForPendingFinalizers()

        ' The name is emptied before the objects, so anything that checks NomeProgetto from here
        ' on sees no project.
        ModFileDB.NomeProgetto = ""
        SvuotaOggetti()
        ' Come in LeggiFile: la storia undo/redo del progetto chiuso non vale più
        ModUndoRedo.RegistroUndoRedo.Clear()
        ' -1 is the position before the first entry of an empty history, matching the list just
        ' cleared.
        ModUndoRedo.PosizioneUR = -1

        ScriviComandoStorico("File corrente: Nessuno" & vbCr, Nothing)
        ' The redraw shows the now empty drawing area, and ImpostaMenu then refreshes the menus
        ' for a session with no project.
        refreshDraw()
        ImpostaMenu()
    End Sub

    Private Sub TSzoomArea_Click(sender As Object, e As EventArgs) Handles TSzoomArea.Click
        ' Zoom commands follow the same pattern as the drawing commands: name the command, restart
        ' its click count, and let ScriviComando write the first prompt.
        ModD3d25.ComandoDisegno.Descr = "Zoom Area"
        ModDraw3D.clickSin = 0
        ModDraw3D.ScriviComando()
    End Sub

    Private Sub TSzoomTutto_Click(sender As Object, e As EventArgs) Handles TSzoomTutto.Click
        ModD3d25.ComandoDisegno.Descr = "Zoom Tutto"
        ModDraw3D.clickSin = 0
        ModDraw3D.ScriviComando()
    End Sub

    Private Sub SWToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles SWToolStripMenuItem.Click
        ' The four view items differ only in the name passed to ChangeTipoVista; "AssonometriaSW"
        ' is also the view TShome restores.
        ChangeTipoVista("AssonometriaSW")
    End Sub

    Private Sub SEToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles SEToolStripMenuItem.Click
        ChangeTipoVista("AssonometriaSE")
    End Sub

    Private Sub NEToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles NEToolStripMenuItem.Click
        ChangeTipoVista("AssonometriaNE")
    End Sub

    Private Sub NOToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles NOToolStripMenuItem.Click
        ChangeTipoVista("AssonometriaNO")
    End Sub

    Private Sub TSvista_Click(sender As Object, e As EventArgs) Handles TSvista.Click
        ' Clicking the button itself opens its drop-down, so the button acts as a menu rather than
        ' doing anything of its own.
        TSvista.ShowDropDown()
    End Sub

    Private Sub ControllaAggiornamentiToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles ControllaAggiornamentiToolStripMenuItem.Click
        ControllaAggiornamenti(True)
    End Sub

    Private Sub AttivaSoftwareToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles AttivaSoftwareToolStripMenuItem.Click
        AttivaSoftware()
        ' il titolo mostra Versione o Dimostrativa secondo la licenza
        ImpostaMenu()
    End Sub

    ''' <summary>
    ''' Saves where the window is and how big, with the two splitter sizes when their panels are
    ''' shown (a hidden panel has its splitter collapsed, which is not a size to keep).
    ''' </summary>
    Private Sub FrmDraw_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        ' Ridotta a icona o ingrandita: vale la posizione della finestra normale
        Dim Posizione As Rectangle = If(Me.WindowState = FormWindowState.Normal, Me.Bounds, Me.RestoreBounds)
        ' The four values come from RestoreBounds when the window is minimized or maximized, so
        ' reopening starts from the normal-size rectangle.
        My.Settings.FrmDraw_Left = Posizione.Left
        My.Settings.FrmDraw_Top = Posizione.Top
        My.Settings.FrmDraw_Width = Posizione.Width
        My.Settings.FrmDraw_Height = Posizione.Height

        ' The width is kept only when the side bar is visible and the distance is positive; a
        ' collapsed splitter would otherwise overwrite the user's width with zero.
        If My.Settings.ShowBarraProprietà AndAlso SplitContainer1.SplitterDistance > 0 Then
            My.Settings.WidthBarraLat = SplitContainer1.SplitterDistance
        End If
        If My.Settings.ShowBarraElencoComandi Then
            ' The height of the drawing area is kept only when the command list bar is shown;
            ' unlike the width, it has no check for a positive value.
            My.Settings.HeightAreaDis = SplitContainer2.SplitterDistance
        End If
        ' One Save at the end writes the bounds and splitter sizes together.
        My.Settings.Save()
    End Sub
#End Region

#Region "Comandi Disegno / Edita"
    Private Sub TScubo_Click(sender As Object, e As EventArgs) Handles TScubo.Click
        ' Every drawing and edit button below uses the same three steps. Descr names the command
        ' that ScriviComando and the mouse handlers act on. clickSin goes back to 0, so the new
        ' command starts from its first click even if another command was half done. ScriviComando
        ' then writes the first prompt.
        ModD3d25.ComandoDisegno.Descr = "Disegna Cubo"
        ModDraw3D.clickSin = 0
        ModDraw3D.ScriviComando()
    End Sub

    Private Sub TSsfera_Click(sender As Object, e As EventArgs) Handles TSsfera.Click
        ModD3d25.ComandoDisegno.Descr = "Disegna Sfera"
        ModDraw3D.clickSin = 0
        ModDraw3D.ScriviComando()
    End Sub

    Private Sub TScilindro_Click(sender As Object, e As EventArgs) Handles TScilindro.Click
        ModD3d25.ComandoDisegno.Descr = "Disegna Cilindro"
        ModDraw3D.clickSin = 0
        ModDraw3D.ScriviComando()
    End Sub

    Private Sub TSpiramide_Click(sender As Object, e As EventArgs) Handles TSpiramide.Click
        ModD3d25.ComandoDisegno.Descr = "Disegna Piramide"
        ModDraw3D.clickSin = 0
        ModDraw3D.ScriviComando()
    End Sub

    Private Sub TScono_Click(sender As Object, e As EventArgs) Handles TScono.Click
        ModD3d25.ComandoDisegno.Descr = "Disegna Cono"
        ModDraw3D.clickSin = 0
        ModDraw3D.ScriviComando()
    End Sub

    Private Sub TSparallelepipedo_Click(sender As Object, e As EventArgs) Handles TSparallelepipedo.Click
        ModD3d25.ComandoDisegno.Descr = "Disegna Parallelepipedo"
        ModDraw3D.clickSin = 0
        ModDraw3D.ScriviComando()
    End Sub

    Private Sub TSPoliedro_Click(sender As Object, e As EventArgs) Handles TSPoliedro.Click
        ModD3d25.ComandoDisegno.Descr = "Disegna Poliedro"
        ModDraw3D.clickSin = 0
        ModDraw3D.ScriviComando()
    End Sub

    Private Sub TScurva_Click(sender As Object, e As EventArgs) Handles TScurva.Click
        ModD3d25.ComandoDisegno.Descr = "Disegna Curva"
        ModDraw3D.clickSin = 0
        ModDraw3D.ScriviComando()
    End Sub

    ''' <summary>
    ''' Menu Oggetto Composto > Crea and the toolbar button start the same command. Also called
    ''' from the typed "OC" word with Nothing arguments.
    ''' </summary>
    Private Sub CreaOggettoComposto_Click(sender As Object, e As EventArgs) Handles CreaOggettoComposto.Click, TSoggettoComposto.Click
        ModD3d25.ComandoDisegno.Descr = "Disegna OggettoComposto"
        ' Both the menu item and the toolbar button land here through one Handles clause, so the
        ' two always start the identical command.
        ModDraw3D.clickSin = 0
        ModDraw3D.ScriviComando()
    End Sub

    ''' <summary>
    ''' ScriviComando has no case for the import, so the prompt is written here; the next left
    ''' click (or a typed X;Y;Z) gives the base point and MouseClickSX runs ImportOC.
    ''' </summary>
    Private Sub ImportOggettoComposto_Click(sender As Object, e As EventArgs) Handles ImportOggettoComposto.Click
        ' Any running command is cancelled and logged first, because this handler writes its own
        ' prompt instead of handing over to ScriviComando.
        If ComandoDisegno.Descr <> "" Then
            'Annullo il Comando
            ScriviComandoStorico(Space(15) & "Comando Annullato" & vbCr, Nothing)
            CancellaComando()
        End If
        ModD3d25.ComandoDisegno.Descr = "Importa OggettoComposto"
        ModDraw3D.clickSin = 0
        ScriviComandoStorico(vbCr & "Comando:       Importa OggettoComposto" & vbCr, Nothing)
        ScriviComandoStorico(Space(15) & "→ Specificare Punto Base di inserimento <Esc>annulla" & vbCr, Nothing)
        ' The label and the emptied, focused command box are set up so a typed X;Y;Z goes straight
        ' into the base-point prompt.
        LblComando.Text = "Punto Base:"
        TxtComando.Text = ""
        TxtComando.Select()
    End Sub

    Private Sub TSestendi_Click(sender As Object, e As EventArgs) Handles TSestendi.Click
        ModD3d25.ComandoDisegno.Descr = "Estendi"
        ModDraw3D.clickSin = 0
        ModDraw3D.ScriviComando()
    End Sub

    Private Sub TStaglia_Click(sender As Object, e As EventArgs) Handles TStaglia.Click
        ModD3d25.ComandoDisegno.Descr = "Taglia"
        ModDraw3D.clickSin = 0
        ModDraw3D.ScriviComando()
    End Sub

    Private Sub TSestrudi_Click(sender As Object, e As EventArgs) Handles TSestrudi.Click
        ModD3d25.ComandoDisegno.Descr = "Estrudi"
        ModDraw3D.clickSin = 0
        ModDraw3D.ScriviComando()
    End Sub

    Private Sub TSstira_Click(sender As Object, e As EventArgs) Handles TSstira.Click
        ModD3d25.ComandoDisegno.Descr = "Stira"
        ModDraw3D.clickSin = 0
        ModDraw3D.ScriviComando()
    End Sub

    Private Sub TSscala_Click(sender As Object, e As EventArgs) Handles TSscala.Click
        ModD3d25.ComandoDisegno.Descr = "Scala"
        ModDraw3D.clickSin = 0
        ModDraw3D.ScriviComando()
    End Sub

    Private Sub TSesplodi_Click(sender As Object, e As EventArgs) Handles TSesplodi.Click
        ModD3d25.ComandoDisegno.Descr = "Esplodi"
        ModDraw3D.clickSin = 0
        ModDraw3D.ScriviComando()
    End Sub

    Private Sub TScopiaAppunti_Click(sender As Object, e As EventArgs) Handles TScopiaAppunti.Click
        ModD3d25.ComandoDisegno.Descr = "Copia Negli Appunti"
        ModDraw3D.clickSin = 0
        ModDraw3D.ScriviComando()
    End Sub

    Private Sub TSincollaAppunti_Click(sender As Object, e As EventArgs) Handles TSincollaAppunti.Click
        ModD3d25.ComandoDisegno.Descr = "Incolla Dagli Appunti"
        ModDraw3D.clickSin = 0
        ModDraw3D.ScriviComando()
    End Sub

    Private Sub TSavanti_Click(sender As Object, e As EventArgs) Handles TSavanti.Click
        ModD3d25.ComandoDisegno.Descr = "Porta Avanti"
        ModDraw3D.clickSin = 0
        ModDraw3D.ScriviComando()
    End Sub

    Private Sub TSindietro_Click(sender As Object, e As EventArgs) Handles TSindietro.Click
        ModD3d25.ComandoDisegno.Descr = "Porta Indietro"
        ModDraw3D.clickSin = 0
        ModDraw3D.ScriviComando()
    End Sub

    Private Sub TSprimopiano_Click(sender As Object, e As EventArgs) Handles TSprimopiano.Click
        ModD3d25.ComandoDisegno.Descr = "Porta in Primo Piano"
        ModDraw3D.clickSin = 0
        ModDraw3D.ScriviComando()
    End Sub

    Private Sub TSsecondopiano_Click(sender As Object, e As EventArgs) Handles TSsecondopiano.Click
        ModD3d25.ComandoDisegno.Descr = "Porta in Secondo Piano"
        ModDraw3D.clickSin = 0
        ModDraw3D.ScriviComando()
    End Sub

    ''' <summary>
    ''' The order bar and the inquiry bar both carry a "piano 0" button; there is one command for it.
    ''' </summary>
    Private Sub TSallPiano0_Click(sender As Object, e As EventArgs) Handles TSallPiano0.Click, TSobjPiano0.Click
        ' One handler serves both buttons, so the order bar and the inquiry bar cannot drift apart
        ' in what "piano 0" does.
        ModD3d25.ComandoDisegno.Descr = "Porta a Piano 0"
        ModDraw3D.clickSin = 0
        ModDraw3D.ScriviComando()
    End Sub

    Private Sub TSinfo_Click(sender As Object, e As EventArgs) Handles TSinfo.Click
        ModD3d25.ComandoDisegno.Descr = "Info Oggetti"
        ModDraw3D.clickSin = 0
        ModDraw3D.ScriviComando()
    End Sub

    Private Sub TSdistAng_Click(sender As Object, e As EventArgs) Handles TSdistAng.Click
        ModD3d25.ComandoDisegno.Descr = "Distanza/Angolo"
        ModDraw3D.clickSin = 0
        ModDraw3D.ScriviComando()
    End Sub

    Private Sub TSshowInters_Click(sender As Object, e As EventArgs) Handles TSshowInters.Click
        ModD3d25.ComandoDisegno.Descr = "Mostra Intersezioni"
        ModDraw3D.clickSin = 0
        ModDraw3D.ScriviComando()
    End Sub

    Private Sub NascondiSelect_Click(sender As Object, e As EventArgs) Handles NascondiSelect.Click
        ModD3d25.ComandoDisegno.Descr = "Nascondi"
        ModDraw3D.clickSin = 0
        ModDraw3D.ScriviComando()
    End Sub

    ''' <summary>
    ''' Same as Ctrl+Z / Ctrl+Y in Form1_KeyDown.
    ''' </summary>
    Private Sub TSundo_Click(sender As Object, e As EventArgs) Handles TSundo.Click
        ' A synthetic Ctrl+Z is sent to the form's key handler, so undo logic lives in one place.
        ' The redo button sends Ctrl+Y the same way.
        Form1_KeyDown(Me, New KeyEventArgs(Keys.Control Or Keys.Z))
    End Sub

    Private Sub TSredo_Click(sender As Object, e As EventArgs) Handles TSredo.Click
        Form1_KeyDown(Me, New KeyEventArgs(Keys.Control Or Keys.Y))
    End Sub

    ''' <summary>
    ''' New objects from the insert menu open their sheet empty, like the other kinds.
    ''' </summary>
    Private Sub CurvaToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles CurvaToolStripMenuItem.Click
        ' "Registra" opens the sheet for a new object and passes no ID. ApriSchedaOggettoSel
        ' instead uses "Modifica" with the ID of the selected object.
        ApriSchedaOggetto("Curva", "Registra")
    End Sub

    Private Sub TestoToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles TestoToolStripMenuItem.Click
        ApriSchedaOggetto("Testo", "Registra")
    End Sub

    Private Sub ImmagineToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles ImmagineToolStripMenuItem.Click
        ApriSchedaOggetto("Immagine", "Registra")
    End Sub

    Private Sub QuotaToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles QuotaToolStripMenuItem.Click
        ApriSchedaOggetto("Quota", "Registra")
    End Sub
#End Region

#Region "Osnap / Griglia / Visibilità"
    Private Sub TSosnap_Click(sender As Object, e As EventArgs) Handles TSosnapEnd.Click, TSosnapMid.Click, TSosnapCenter.Click, TSosnapInters.Click
        ' All four Checked states are read on every click, not just the clicked one, so the
        ' settings and the snap module always match every button. ModOsnap then takes the values
        ' back from the settings.
        My.Settings.OsnapEnd = TSosnapEnd.Checked
        My.Settings.OsnapMid = TSosnapMid.Checked
        My.Settings.OsnapCenter = TSosnapCenter.Checked
        My.Settings.OsnapInters = TSosnapInters.Checked
        My.Settings.Save()

        ModOsnap.SetOsnapEnabled(My.Settings.OsnapEnd, My.Settings.OsnapMid, My.Settings.OsnapCenter, My.Settings.OsnapInters)
    End Sub

    Private Sub TSpassoGrid_TextChanged(sender As Object, e As EventArgs) Handles TSpassoGrid.TextChanged
        ' Text that is not yet a number, such as an empty box, is ignored without a beep, so the
        ' user can type freely. IsNumeric also guarantees that the implicit conversion to Single
        ' on the next line succeeds.
        If IsNumeric(TSpassoGrid.Text) Then
            Dim Passo As Single = TSpassoGrid.Text
            ' Il passo deve essere > 0, altrimenti beep e nessuna modifica
            If Passo > 0 Then
                ' Stored and typed values are compared as two-decimal text. For example, a stored
                ' 1 and a typed 1,004 both give "1,00", so nothing is saved or redrawn. This also
                ' stops the Esc and Leave rewrites from saving again.
                If Format(DCglobale.passoGrid, "0.00") <> Format(Passo, "0.00") Then
                    My.Settings.passoGrid = Passo
                    My.Settings.Save()
                    ' DCglobale takes the value back from the settings, so the drawing and the
                    ' saved setting hold the same step.
                    DCglobale.passoGrid = My.Settings.passoGrid
                    refreshDraw()
                End If
            Else
                ' A zero or negative step only beeps; the box keeps the text until Leave or Esc
                ' restores the stored value.
                Beep()
            End If
        End If
    End Sub

    Private Sub TSzgrid_TextChanged(sender As Object, e As EventArgs) Handles TSzgrid.TextChanged
        If IsNumeric(TSzgrid.Text) Then
            ' la quota della griglia può essere anche negativa
            Dim Quota As Single = TSzgrid.Text
            ' Same two-decimal comparison as the grid step, so re-showing the stored quota does
            ' not save or redraw.
            If Format(DCglobale.zGrid, "0.00") <> Format(Quota, "0.00") Then
                My.Settings.zGrid = Quota
                My.Settings.Save()
                DCglobale.zGrid = My.Settings.zGrid
                refreshDraw()
            End If
        End If
    End Sub

    Private Sub TSpassoGrid_KeyPress(sender As Object, e As KeyPressEventArgs) Handles TSpassoGrid.KeyPress, TSzgrid.KeyPress
        ' One handler serves both grid boxes. A period key is turned into a comma, the separator
        ' these boxes work with, before the character reaches the box.
        If e.KeyChar = "." Then e.KeyChar = ","
        ' Invio ed Esc sono gestiti in KeyDown
        If e.KeyChar = Char.ConvertFromUtf32(13) Or e.KeyChar = Char.ConvertFromUtf32(27) Then e.Handled = True
    End Sub

    Private Sub TSpassoGrid_KeyDown(sender As Object, e As KeyEventArgs) Handles TSpassoGrid.KeyDown, TSzgrid.KeyDown
        ' Esc restores both boxes, because the handler is shared and does not know which one was
        ' edited. Writing Text raises TextChanged, but the formatted values equal the stored ones,
        ' so nothing is saved.
        If e.KeyCode = Keys.Escape Then
            ' Esc rimette il valore registrato
            TSpassoGrid.Text = Format(My.Settings.passoGrid, "0.00")
            TSzgrid.Text = Format(My.Settings.zGrid, "0.00")
        End If
        If e.KeyCode = Keys.Enter OrElse e.KeyCode = Keys.Escape Then
            ' Enter and Esc are swallowed and focus moves to the command line. Leaving the box
            ' then runs the Leave handler, which reformats both boxes.
            e.SuppressKeyPress = True
            TxtComando.Select()
        End If
    End Sub

    Private Sub TSpassoGrid_Leave(sender As Object, e As EventArgs) Handles TSpassoGrid.Leave, TSzgrid.Leave
        ' Whatever was typed but not accepted, such as non-numeric text or a step of 0 or less, is
        ' replaced by the stored value when focus leaves either box.
        TSpassoGrid.Text = Format(My.Settings.passoGrid, "0.00")
        TSzgrid.Text = Format(My.Settings.zGrid, "0.00")
    End Sub

    Private Sub ViewLinee_Click(ByVal sender As Object, ByVal e As EventArgs) Handles ViewLinee.Click
        ' Each visibility item follows the same four steps: save its Checked state, copy it into
        ' DCglobale for the renderer, reopen the drop-down so several kinds can be toggled in a
        ' row, and redraw.
        My.Settings.DisLinee = ViewLinee.Checked
        My.Settings.Save()
        DCglobale.DisLinee = My.Settings.DisLinee
        TSvisibilita.ShowDropDown()
        refreshDraw()
    End Sub

    Private Sub ViewPolilinee_Click(ByVal sender As Object, ByVal e As EventArgs) Handles ViewPolilinee.Click
        My.Settings.DisPolilinee = ViewPolilinee.Checked
        My.Settings.Save()
        DCglobale.DisPolilinee = My.Settings.DisPolilinee
        TSvisibilita.ShowDropDown()
        refreshDraw()
    End Sub

    Private Sub ViewCurve_Click(ByVal sender As Object, ByVal e As EventArgs) Handles ViewCurve.Click
        My.Settings.DisCurve = ViewCurve.Checked
        My.Settings.Save()
        DCglobale.DisCurve = My.Settings.DisCurve
        TSvisibilita.ShowDropDown()
        refreshDraw()
    End Sub

    Private Sub ViewSuperfici_Click(ByVal sender As Object, ByVal e As EventArgs) Handles ViewSuperfici.Click
        My.Settings.DisSuperfici = ViewSuperfici.Checked
        My.Settings.Save()
        DCglobale.DisSuperfici = My.Settings.DisSuperfici
        TSvisibilita.ShowDropDown()
        refreshDraw()
    End Sub

    Private Sub ViewCerchi_Click(ByVal sender As Object, ByVal e As EventArgs) Handles ViewCerchi.Click
        My.Settings.DisCerchi = ViewCerchi.Checked
        My.Settings.Save()
        DCglobale.DisCerchi = My.Settings.DisCerchi
        TSvisibilita.ShowDropDown()
        refreshDraw()
    End Sub

    Private Sub ViewArchi_Click(ByVal sender As Object, ByVal e As EventArgs) Handles ViewArchi.Click
        My.Settings.DisArchi = ViewArchi.Checked
        My.Settings.Save()
        DCglobale.DisArchi = My.Settings.DisArchi
        TSvisibilita.ShowDropDown()
        refreshDraw()
    End Sub

    Private Sub ViewTesti_Click(ByVal sender As Object, ByVal e As EventArgs) Handles ViewTesti.Click
        My.Settings.DisTesti = ViewTesti.Checked
        My.Settings.Save()
        DCglobale.DisTesti = My.Settings.DisTesti
        TSvisibilita.ShowDropDown()
        refreshDraw()
    End Sub

    Private Sub ViewImmagini_Click(ByVal sender As Object, ByVal e As EventArgs) Handles ViewImmagini.Click
        My.Settings.DisImmagini = ViewImmagini.Checked
        My.Settings.Save()
        DCglobale.DisImmagini = My.Settings.DisImmagini
        TSvisibilita.ShowDropDown()
        refreshDraw()
    End Sub

    Private Sub ViewQuote_Click(ByVal sender As Object, ByVal e As EventArgs) Handles ViewQuote.Click
        My.Settings.DisQuote = ViewQuote.Checked
        My.Settings.Save()
        DCglobale.DisQuote = My.Settings.DisQuote
        TSvisibilita.ShowDropDown()
        refreshDraw()
    End Sub

    Private Sub ViewCubi_Click(ByVal sender As Object, ByVal e As EventArgs) Handles ViewCubi.Click
        My.Settings.DisCubi = ViewCubi.Checked
        My.Settings.Save()
        DCglobale.DisCubi = My.Settings.DisCubi
        TSvisibilita.ShowDropDown()
        refreshDraw()
    End Sub

    Private Sub ViewSfere_Click(ByVal sender As Object, ByVal e As EventArgs) Handles ViewSfere.Click
        My.Settings.DisSfere = ViewSfere.Checked
        My.Settings.Save()
        DCglobale.DisSfere = My.Settings.DisSfere
        TSvisibilita.ShowDropDown()
        refreshDraw()
    End Sub

    Private Sub ViewCilindri_Click(ByVal sender As Object, ByVal e As EventArgs) Handles ViewCilindri.Click
        My.Settings.DisCilindri = ViewCilindri.Checked
        My.Settings.Save()
        DCglobale.DisCilindri = My.Settings.DisCilindri
        TSvisibilita.ShowDropDown()
        refreshDraw()
    End Sub

    Private Sub ViewPiramidi_Click(ByVal sender As Object, ByVal e As EventArgs) Handles ViewPiramidi.Click
        My.Settings.DisPiramidi = ViewPiramidi.Checked
        My.Settings.Save()
        DCglobale.DisPiramidi = My.Settings.DisPiramidi
        TSvisibilita.ShowDropDown()
        refreshDraw()
    End Sub

    Private Sub ViewOggettiComposti_Click(ByVal sender As Object, ByVal e As EventArgs) Handles ViewOggettiComposti.Click
        My.Settings.DisOggettiComposti = ViewOggettiComposti.Checked
        My.Settings.Save()
        DCglobale.DisOggettiComposti = My.Settings.DisOggettiComposti
        TSvisibilita.ShowDropDown()
        refreshDraw()
    End Sub
#End Region

#Region "Area di disegno (PictureBoxOverlay)"
    Private Sub PictureBoxOverlay_MouseDown(sender As Object, e As MouseEventArgs) Handles PictureBoxOverlay.MouseDown
        ' Only the left and right buttons reach the command logic; the middle button does nothing
        ' here. The overlay is invalidated in every case, so the preview repaints after the click.
        If e.Button = MouseButtons.Left Then
            ' senza comando in corso il click sinistro avvia il trascinamento (pan; con Shift o Ctrl rotazione vista)
            MouseClickSX(e.X, e.Y, PictureBoxOverlay, TSpercZoom, DCglobale)
        ElseIf e.Button = MouseButtons.Right Then
            MouseClickDX(DCglobale)
        End If
        PictureBoxOverlay.Invalidate()
    End Sub

    Private Sub PictureBoxOverlay_MouseMove(sender As Object, e As MouseEventArgs) Handles PictureBoxOverlay.MouseMove
        ' The cursor position is stored in DCglobale before MouseSposta runs, for code that reads
        ' the cursor later from the shared state.
        DCglobale.xMouse = e.X
        DCglobale.yMouse = e.Y
        ' True: aggiorna anche le coordinate nella barra inferiore
        MouseSposta(e.X, e.Y, PictureBoxOverlay, DCglobale, True)
    End Sub

    Private Sub PictureBoxOverlay_MouseUp(sender As Object, e As MouseEventArgs) Handles PictureBoxOverlay.MouseUp
        ' The finishing work runs only when a drag was under way. The flag is cleared first, then
        ' the angle boxes show the final rotation, and one full redraw replaces the lighter
        ' drawing done while dragging.
        If DCglobale.isDragging Then
            DCglobale.isDragging = False
            ' Le caselle mostrano gli angoli lasciati dalla rotazione; il testo uguale all'angolo non ridisegna
            TxtAngX.Text = Format(DCglobale.angRotX, "0.##")
            TxtAngY.Text = Format(DCglobale.angRotY, "0.##")
            TxtAngZ.Text = Format(DCglobale.angRotZ, "0.##")
            refreshDraw()
        End If
    End Sub

    ''' <summary>
    ''' Zoom about the cursor, as in the display settings preview: the drawing point under the
    ''' mouse stays where it is.
    ''' </summary>
    Private Sub PictureBoxOverlay_MouseWheel(sender As Object, e As MouseEventArgs) Handles PictureBoxOverlay.MouseWheel
        ' The cursor's offset from the origin is taken before zooming, with the y axis pointing
        ' up. Example: X0=200, Y0=400, cursor at (300,300) gives offsets (100,100). At zoom 100 →
        ' 110 the new origin is (300-110, 300+110) = (190,410), so the drawing point under the
        ' cursor stays put.
        Dim percZoomPre As Double = DCglobale.percZoom
        Dim xTmp As Double = e.X - DCglobale.X0
        Dim yTmp As Double = DCglobale.Y0 - e.Y

        If e.Delta > 0 Then
            ' The factors are not inverse of each other: one step in then one step out from 100
            ' gives 110, then 99, not 100.
            DCglobale.percZoom *= 1.1F
        Else
            DCglobale.percZoom *= 0.9F
        End If
        ' The limits are applied before the origin is recomputed, so the scale ratio uses the
        ' clamped value. At the limit that ratio is 1, and the origin does not move.
        If DCglobale.percZoom <= percZoomMin Then
            Beep()
            DCglobale.percZoom = percZoomMin
        End If
        ' 100000 is the upper limit of percZoom. Past it the wheel only beeps, like percZoomMin at
        ' the low end.
        If DCglobale.percZoom > 100000 Then
            Beep()
            DCglobale.percZoom = 100000
        End If

        DCglobale.X0 = e.X - xTmp * (DCglobale.percZoom / percZoomPre)
        DCglobale.Y0 = e.Y + yTmp * (DCglobale.percZoom / percZoomPre)
        ' percZoom è già impostato, quindi TextChanged non ridisegna una seconda volta
        TSpercZoom.Text = Format(DCglobale.percZoom, "0.00")

        ' While the command card is open, only its preview is rebuilt, which also follows the new
        ' zoom; otherwise the whole drawing is redrawn.
        If CardCmd.Visible Then
            CardCmd.MostraAnteprima()
        Else
            refreshDraw()
        End If
    End Sub

    Private Sub PictureBoxOverlay_MouseEnter(sender As Object, e As EventArgs) Handles PictureBoxOverlay.MouseEnter
        ' per ricevere rotellina e tasti
        PictureBoxOverlay.Focus()
    End Sub

    Private Sub PictureBoxOverlay_Click(sender As Object, e As EventArgs) Handles PictureBoxOverlay.Click
        '   vedi PictureBoxOverlay_MouseDown
    End Sub

    ''' <summary>
    ''' Keys typed on the drawing go to the command line, as if typed there.
    ''' </summary>
    Private Sub PictureBoxOverlay_KeyPress(sender As Object, e As KeyPressEventArgs) Handles PictureBoxOverlay.KeyPress
        ' The key first goes through the command line's own KeyPress logic. A printable key that
        ' the logic did not handle is appended with the caret at the end. Focus then moves to
        ' TxtComando, so the following keys go there directly.
        TxtComando_KeyPress(TxtComando, e)
        If Not e.Handled AndAlso Not Char.IsControl(e.KeyChar) Then
            TxtComando.Text &= e.KeyChar
            TxtComando.SelectionStart = TxtComando.TextLength
            e.Handled = True
        End If
        TxtComando.Focus()
    End Sub

    ''' <summary>
    ''' The overlay draws the command preview (rubber band, cursor, snap markers) above the cached
    ''' drawing of PictureBox1.
    ''' </summary>
    Private Sub PictureBoxOverlay_Paint(sender As Object, e As PaintEventArgs) Handles PictureBoxOverlay.Paint
        Try
            ' Output is pointed at this paint's Graphics, which is valid only during the event.
            ' The overlay preview therefore draws on the overlay surface and leaves PictureBox1's
            ' cached drawing alone.
            DCglobale.Output = e.Graphics
            DisegnaOverlayAnteprima(ModDraw3D.clickSin, ModDraw3D.SetPointCardCmd)
        Catch
            ' un errore nell'anteprima non deve bloccare il disegno della finestra
        End Try
    End Sub

    Private Sub ContextMenuStripPicOverlay_Opening(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles ContextMenuStripPicOverlay.Opening
        ' il menu si riempie solo con una selezione (PopolaComboBoxOggettiSel)
        e.Cancel = (ContextMenuStripPicOverlay.Items.Count = 0)
    End Sub

    Private Sub ContextMenuStripPicOverlay_MouseLeave(sender As Object, e As EventArgs) Handles ContextMenuStripPicOverlay.MouseLeave
        ' The context menu closes as soon as the mouse leaves it, instead of waiting for a click
        ' elsewhere.
        ContextMenuStripPicOverlay.Close()
    End Sub

    Private Sub TxtComando_TextChanged(sender As Object, e As EventArgs) Handles TxtComando.TextChanged
        '   vedi TxtComando_KeyPress
    End Sub
#End Region

#Region "Barra Proprietà"
    Private Sub BtnPropr_Click(sender As Object, e As EventArgs) Handles BtnPropr.Click
        ' tasto che nasconde la barra laterale
        My.Settings.ShowBarraProprietà = False
        My.Settings.Save()
        ImpostaMenu()
    End Sub

    Private Sub TreeViewProprieta_Resize(sender As Object, e As EventArgs) Handles TreeViewProprieta.Resize
        ' gli editor in linea sono posizionati sui nodi: con la barra ridimensionata si chiudono
        NascondiEditorNodo()
        ' The hide button is kept at the right edge of the side panel with a 2-pixel margin.
        ' Example: a splitter distance of 250 and a button 20 wide give Left = 228. While the bar
        ' is hidden the button is left where it is.
        If My.Settings.ShowBarraProprietà Then BtnPropr.Left = SplitContainer1.SplitterDistance - BtnPropr.Width - 2
        AggiornaPosizioneBtnAnteprima()
    End Sub

    Private Sub btnAnteprimaOggetto_Click(sender As Object, e As EventArgs) Handles btnAnteprimaOggetto.Click
        ApriSchedaOggettoSel()
    End Sub

    Private Sub btnAnteprimaOggetto_MouseEnter(sender As Object, e As EventArgs) Handles btnAnteprimaOggetto.MouseEnter
        ' The hover colours and the drawn SteelBlue border make the preview label behave like a
        ' flat button.
        btnAnteprimaOggetto.BackColor = Color.LightSkyBlue
    End Sub

    Private Sub btnAnteprimaOggetto_MouseLeave(sender As Object, e As EventArgs) Handles btnAnteprimaOggetto.MouseLeave
        btnAnteprimaOggetto.BackColor = Color.SkyBlue
    End Sub

    Private Sub btnAnteprimaOggetto_Paint(sender As Object, e As PaintEventArgs) Handles btnAnteprimaOggetto.Paint
        ControlPaint.DrawBorder(e.Graphics, btnAnteprimaOggetto.ClientRectangle, Color.SteelBlue, ButtonBorderStyle.Solid)
    End Sub

    ''' <summary>
    ''' Opens the sheet of the object the side bar shows, the same one ImpostaBtnAnteprima names on
    ''' the button; then the tree is reloaded with what the sheet saved.
    ''' </summary>
    Private Sub ApriSchedaOggettoSel()
        ' No shown object means nothing to open. With several objects this happens on the summary
        ' row.
        Dim oggetto As IOggettoDraw = OggettoSelCorrente()
        If oggetto Is Nothing Then Exit Sub

        Dim idOggetto As Integer = -1
        ' The ID is read by reflection, so any kind with an Integer property named ID passes it.
        ' Otherwise -1 goes to ApriSchedaOggetto.
        Dim prop = oggetto.GetType().GetProperty("ID")
        If prop IsNot Nothing Then
            Dim val = prop.GetValue(oggetto, Nothing)
            If TypeOf val Is Integer Then idOggetto = CInt(val)
        End If

        ' TypeName gives the runtime class name, such as "Cubo", which selects the sheet.
        ' Re-running the combo's handler then rebuilds the tree from the values the sheet saved.
        ApriSchedaOggetto(TypeName(oggetto), "Modifica", idOggetto)
        ComboBoxOggettiSel_SelectedIndexChanged(ComboBoxOggettiSel, EventArgs.Empty)
    End Sub

    ''' <summary>
    ''' The object shown by the combo: with one object it is that one; with more, index 0 is the
    ''' summary row (Nothing here) and index k is object k - 1.
    ''' </summary>
    Private Function OggettoSelCorrente() As IOggettoDraw
        ' Example with three objects selected: SelectedIndex 2 gives idx 1, the second object.
        ' SelectedIndex 0 (summary row) gives -1 and SelectedIndex -1 (no row) gives -2; both
        ' return Nothing.
        Dim n As Integer = ModD3d25.OggettiSelezionati.Count
        If n = 0 Then Return Nothing
        If n = 1 Then Return ModD3d25.OggettiSelezionati.First()
        Dim idx As Integer = ComboBoxOggettiSel.SelectedIndex - 1
        If idx >= 0 AndAlso idx < n Then Return ModD3d25.OggettiSelezionati.ElementAt(idx)
        Return Nothing
    End Function

    ''' <summary>
    ''' The objects an edit applies to: all the selection on the summary row, else the one shown.
    ''' </summary>
    Private Function OggettiDaModificare() As List(Of IOggettoDraw)
        ' Only the summary row of a multiple selection fans an edit out to every object. Any other
        ' row, or a single object, yields a list of zero or one element from OggettoSelCorrente.
        If ModD3d25.OggettiSelezionati.Count > 1 AndAlso ComboBoxOggettiSel.SelectedIndex = 0 Then
            Return ModD3d25.OggettiSelezionati.ToList()
        End If
        Dim lista As New List(Of IOggettoDraw)
        Dim oggetto = OggettoSelCorrente()
        If oggetto IsNot Nothing Then lista.Add(oggetto)
        Return lista
    End Function

    ''' <summary>
    ''' Rows of the side bar for one object kind: group ("" = root), name shown before " = " and
    ''' path of the property (Point3D coordinates as "Punto1.X"). A row named "Punto N." or
    ''' "Vertice N." stands for a list of points, shown one at a time under a numbered node.
    ''' The groups and names are those TreeViewProprieta_NodeMouseClick knows.
    ''' </summary>
    Private Function SchemaProprieta(oggetto As Object) As List(Of (Gruppo As String, Nome As String, Percorso As String))
        ' The lambdas below all append to s, so the order of calls fixes the order of rows and
        ' groups in the tree. Punto turns a prefix into three rows: Punto("Centro","Centro") adds
        ' (Centro, X, Centro.X), (Centro, Y, Centro.Y) and (Centro, Z, Centro.Z).
        Dim s As New List(Of (Gruppo As String, Nome As String, Percorso As String))
        Dim Punto As Action(Of String, String) = Sub(gruppo As String, percorso As String)
                                                     s.Add((gruppo, "X", percorso & ".X"))
                                                     s.Add((gruppo, "Y", percorso & ".Y"))
                                                     s.Add((gruppo, "Z", percorso & ".Z"))
                                                 End Sub
        Dim Rotazione As Action = Sub()
                                      s.Add(("Rotazione", "Alfa", "Alfa"))
                                      s.Add(("Rotazione", "Beta", "Beta"))
                                      s.Add(("Rotazione", "Gamma", "Gamma"))
                                  End Sub
        ' gruppo Visualizza / Riempimento; colore = "" se il tipo ha i colori nel gruppo Colori
        Dim Campitura As Action(Of String, String, Boolean) = Sub(gruppo As String, colore As String, facceNascoste As Boolean)
                                                                  s.Add((gruppo, "Campitura", "Campitura"))
                                                                  If colore <> "" Then s.Add((gruppo, "Colore", colore))
                                                                  s.Add((gruppo, "Immagine", "Immagine"))
                                                                  ' Only the solid kinds pass True, so only they get
                                                                  ' the row for hidden faces.
                                                                  If facceNascoste Then s.Add((gruppo, "MostraFacceNascoste", "MostraFacceNascoste"))
                                                              End Sub
        Dim Linea As Action(Of String, String, String, String) = Sub(gruppo As String, colore As String, spessore As String, tipo As String)
                                                                     s.Add((gruppo, "Colore", colore))
                                                                     s.Add((gruppo, "Spessore", spessore))
                                                                     s.Add((gruppo, "Tipo", tipo))
                                                                 End Sub

        ' The branch is chosen by the runtime class name. A kind not listed gets only the closing
        ' Hide row.
        Select Case oggetto.GetType().Name
            Case "Linea"
                Punto("Punto1", "Punto1")
                Punto("Punto2", "Punto2")
                Linea("Stile", "ColoreRifObj", "Spessore", "TipoTratteggio")
            Case "Polilinea"
                s.Add(("Punti", "Punto N.", "Punti"))
                Linea("Stile", "ColoreRifObj", "Spessore", "TipoTratteggio")
                s.Add(("Stile", "Raccordo", "Raccordo"))
            Case "Curva"
                Punto("Ancora", "Ancora")
                Linea("Stile", "ColoreRifObj", "SpessoreLinea", "TipoLinea")
                s.Add(("Equazioni", "Tipo", "TipoCurva"))
                s.Add(("Equazioni", "X(s)", "ExprX"))
                s.Add(("Equazioni", "Y(s)", "ExprY"))
                s.Add(("Equazioni", "Z(s)", "ExprZ"))
                s.Add(("Equazioni", "S0", "S0"))
                s.Add(("Equazioni", "S1", "S1"))
                s.Add(("Equazioni", "DS", "DS"))
            Case "Superficie"
                s.Add(("Vertici", "Vertice N.", "Vertici"))
                Linea("Bordo", "ColoreRifObj", "SpessoreLinea", "TipoLinea")
                Campitura("Riempimento", "ColoreRiempimento", False)
            Case "Cerchio"
                Punto("Centro", "Centro")
                s.Add(("", "Raggio", "Raggio"))
                Rotazione()
                Linea("Bordo", "ColoreLinea", "SpessoreLinea", "TipoLinea")
                Campitura("Riempimento", "ColoreRifObj", False)
            Case "Arco"
                Punto("Centro", "Centro")
                Punto("PuntoInizio", "PuntoInizio")
                Punto("PuntoFine", "PuntoFine")
                Linea("Bordo", "ColoreLinea", "SpessoreLinea", "TipoLinea")
                Campitura("Riempimento", "ColoreRifObj", False)
            Case "Testo"
                Punto("Posizione", "Posizione")
                Rotazione()
                s.Add(("Carattere", "Font", "Carattere"))
                s.Add(("Carattere", "Colore", "Colore"))
                s.Add(("Opzioni", "nCarRiga", "nCarRiga"))
                s.Add(("Opzioni", "Interlinea", "Interlinea"))
                s.Add(("Opzioni", "SfondoOpaco", "SfondoOpaco"))
                s.Add(("Opzioni", "ColoreSfondo", "ColoreSfondo"))
            Case "Immagine"
                s.Add(("", "File", "NomeFile"))
                Punto("Posizione", "Posizione")
                Rotazione()
                s.Add(("Opzioni", "Ridimensiona L", "Larghezza"))
                s.Add(("Opzioni", "Ridimensiona H", "Altezza"))
                s.Add(("Opzioni", "Layout", "Layout"))
            Case "Quota"
                Punto("Punto1", "Punto1")
                Punto("Punto2", "Punto2")
                s.Add(("StileQuota", "Tipo", "Stile"))
                s.Add(("StileQuota", "Dimensione", "Dimensione"))
                s.Add(("StileQuota", "Angolo", "Angolo"))
                s.Add(("StileQuota", "Colore", "Colore"))
                s.Add(("Carattere", "Font", "Carattere"))
            Case "Cubo"
                Punto("Posizione", "Posizione")
                s.Add(("", "Lato", "Lato"))
                Rotazione()
                s.Add(("Colori", "Faccia Inferiore", "ColoreBaseInferiore"))
                s.Add(("Colori", "Faccia Superiore", "ColoreBaseSuperiore"))
                s.Add(("Colori", "Facce Laterali", "ColoreRifObj"))
                Campitura("Visualizza", "", True)
            Case "Sfera"
                Punto("Centro", "Centro")
                s.Add(("", "Raggio", "Raggio"))
                Campitura("Visualizza", "ColoreRifObj", True)
            Case "Cilindro"
                Punto("Punto1", "Punto1")
                Punto("Punto2", "Punto2")
                s.Add(("", "Raggio", "Raggio"))
                s.Add(("Colori", "Base Inferiore", "ColoreBaseInferiore"))
                s.Add(("Colori", "Base Superiore", "ColoreBaseSuperiore"))
                s.Add(("Colori", "Superficie Laterale", "ColoreRifObj"))
                Campitura("Visualizza", "", True)
            Case "Piramide"
                Punto("CentroBase", "CentroBase")
                Punto("Vertice", "Vertice")
                s.Add(("", "BaseLato", "BaseLato"))
                s.Add(("", "AngoloBase", "Angolo"))
                s.Add(("Colori", "Base", "ColoreBase"))
                s.Add(("Colori", "Facce Laterali", "ColoreRifObj"))
                Campitura("Visualizza", "", True)
            Case "Cono"
                Punto("CentroBase", "CentroBase")
                Punto("Vertice", "Vertice")
                s.Add(("", "Raggio", "Raggio"))
                s.Add(("Colori", "Base", "ColoreBase"))
                s.Add(("Colori", "Superficie Laterale", "ColoreRifObj"))
                Campitura("Visualizza", "", True)
            Case "Parallelepipedo"
                Punto("Posizione", "Posizione")
                s.Add(("Dimensioni", "Lunghezza", "Lunghezza"))
                s.Add(("Dimensioni", "Larghezza", "Larghezza"))
                s.Add(("Dimensioni", "Altezza", "Altezza"))
                Rotazione()
                s.Add(("Colori", "Faccia Inferiore", "ColoreBaseInferiore"))
                s.Add(("Colori", "Faccia Superiore", "ColoreBaseSuperiore"))
                s.Add(("Colori", "Facce Laterali", "ColoreRifObj"))
                Campitura("Visualizza", "", True)
            Case "Poliedro"
                s.Add(("", "Descrizione", "Descrizione"))
                Rotazione()
                Campitura("Visualizza", "Colore", True)
            Case "OggettoComposto"
                s.Add(("", "Descrizione", "Descrizione"))
                ' The group is shown as "Posizione" while the path reads the Centro property, so
                ' group text and path need not match. Edits go by group and name, then look up
                ' this path.
                Punto("Posizione", "Centro")
                Rotazione()
        End Select
        ' Hide is appended after the kind's rows, so it is the last root row for every kind.
        s.Add(("", "Hide", "Hide"))
        Return s
    End Function

    ''' <summary>
    ''' Fills TreeViewProprieta for the combo row index: with more than one object, index 0 shows
    ''' only the nodes common to all the selected kinds (value left blank where the objects
    ''' differ), otherwise the properties of the single object. Leaves are "Name = Value" with the
    ''' property path in Tag. The groups that were open stay open.
    ''' </summary>
    Private Sub CaricaProprietaOggettoInTreeView(index As Integer)
        ' The inline editors are positioned over nodes that are about to be removed, so they are
        ' hidden without committing. The open groups are remembered by text before Clear.
        NascondiEditorNodo()

        Dim Aperti As New HashSet(Of String)
        For Each nodo As TreeNode In TreeViewProprieta.Nodes
            If nodo.IsExpanded Then Aperti.Add(nodo.Text)
        Next

        TreeViewProprieta.BeginUpdate()
        TreeViewProprieta.Nodes.Clear()

        Dim n As Integer = ModD3d25.OggettiSelezionati.Count
        ' The summary walks the schema of the first object; a row survives only when every
        ' selected object also has it.
        If n > 1 AndAlso index = 0 Then
            ' riepilogo: nodi comuni a tutti i tipi selezionati
            Dim Oggetti = ModD3d25.OggettiSelezionati.ToList()
            Dim tipiPresenti As New HashSet(Of String)(Oggetti.Select(Function(o) o.GetType().Name))
            For Each riga In SchemaProprieta(Oggetti(0))
                ' Numbered point lists are left out of the summary, because each object has its
                ' own list.
                If riga.Nome.EndsWith("N.") Then Continue For
                If Not NodoComuneAtipiSelezionati(tipiPresenti, If(riga.Gruppo = "", riga.Nome, riga.Gruppo)) Then Continue For
                If Not ImmagineDaMostrare(Oggetti, riga.Gruppo, riga.Nome) Then Continue For

                Dim Valori As New List(Of String)
                For Each o In Oggetti
                    Dim percorso = PercorsoNelloSchema(o, riga.Gruppo, riga.Nome)
                    ' An empty path means this object's kind lacks the row. Leaving the loop early
                    ' makes Valori shorter than Oggetti, and the check below then skips the row.
                    If percorso = "" Then Exit For
                    Valori.Add(FormattaValoreCampo(LeggiValorePercorso(o, percorso)))
                Next
                ' riga assente in qualche tipo
                If Valori.Count < Oggetti.Count Then Continue For

                ' Example: three cubes with Lato 2, 2 and 3 give "Lato = " with a blank value,
                ' while 2, 2 and 2 give "Lato = 2". The Tag holds the first object's path; edits
                ' resolve each object's own path by group and name.
                Dim Valore As String = If(Valori.Distinct().Count() = 1, Valori(0), "")
                AggiungiNodoProprieta(riga.Gruppo, New TreeNode(riga.Nome & " = " & Valore) With {.Tag = riga.Percorso})
            Next
        Else
            Dim oggetto As IOggettoDraw = Nothing
            ' One object is shown whatever the index. With several, index k shows object k-1, and
            ' an index out of range leaves the tree empty.
            If n = 1 Then
                oggetto = ModD3d25.OggettiSelezionati.First()
            ElseIf index > 0 AndAlso index <= n Then
                oggetto = ModD3d25.OggettiSelezionati.ElementAt(index - 1)
            End If

            If oggetto IsNot Nothing Then
                For Each riga In SchemaProprieta(oggetto)
                    If Not ImmagineDaMostrare({oggetto}, riga.Gruppo, riga.Nome) Then Continue For

                    If riga.Nome.EndsWith("N.") Then
                        ' elenco di punti: un nodo numerato, il numero si cambia con NumericUpDownEditNodo
                        Dim elenco = TryCast(LeggiValorePercorso(oggetto, riga.Percorso), IList)
                        ' A row whose value is not a list, or is an empty list, gets no node at
                        ' all.
                        If elenco Is Nothing OrElse elenco.Count = 0 Then Continue For
                        ' The node starts at point 0 with the text "Punto N. "; MostraPuntoNodo
                        ' completes the text and adds the X, Y and Z children.
                        Dim nodoPunto As New TreeNode(riga.Nome & " ") With {.Tag = riga.Percorso & ".0"}
                        AggiungiNodoProprieta(riga.Gruppo, nodoPunto)
                        MostraPuntoNodo(oggetto, nodoPunto, 0)
                    Else
                        Dim percorso = riga.Percorso
                        ' A schema row whose property is missing on this object is skipped, so the
                        ' tree never shows a path that cannot be read.
                        If LeggiProprietaPercorso(oggetto, percorso) Is Nothing Then Continue For
                        AggiungiNodoProprieta(riga.Gruppo, New TreeNode(riga.Nome & " = " & FormattaValoreCampo(LeggiValorePercorso(oggetto, percorso))) With {.Tag = percorso})
                    End If
                Next
            End If
        End If

        ' On the first load nothing was open, so everything is expanded. Later only the groups
        ' that were open are reopened, matched by text, and ExpandAll also opens their children.
        If Aperti.Count = 0 Then
            TreeViewProprieta.ExpandAll()
        Else
            For Each nodo As TreeNode In TreeViewProprieta.Nodes
                If Aperti.Contains(nodo.Text) Then nodo.ExpandAll()
            Next
        End If
        TreeViewProprieta.EndUpdate()
    End Sub

    ''' <summary>
    ''' The "Immagine" row of Visualizza/Riempimento is shown only when the fill is an image, as in
    ''' CaricaProprietaEsempioInTreeView.
    ''' </summary>
    Private Function ImmagineDaMostrare(oggetti As IEnumerable(Of IOggettoDraw), gruppo As String, nome As String) As Boolean
        ' Rows not named Immagine, and root rows, always pass. The group row shows only when every
        ' object's Campitura, trimmed and lower-cased, is "immagine"; a Nothing Campitura counts
        ' as "" and hides the row.
        If nome <> "Immagine" OrElse gruppo = "" Then Return True
        Return oggetti.All(Function(o) CStr(If(LeggiValorePercorso(o, "Campitura"), "")).Trim.ToLower = "immagine")
    End Function

    Private Sub AggiungiNodoProprieta(gruppo As String, nodo As TreeNode)
        ' Root rows go straight into the tree. A group node is created on its first row and found
        ' again by its text, so groups appear in the order of their first row and same-group rows
        ' collect under one node.
        If gruppo = "" Then
            TreeViewProprieta.Nodes.Add(nodo)
            Exit Sub
        End If
        Dim nodoGruppo As TreeNode = Nothing
        For Each g As TreeNode In TreeViewProprieta.Nodes
            If g.Text = gruppo Then nodoGruppo = g : Exit For
        Next
        If nodoGruppo Is Nothing Then
            nodoGruppo = New TreeNode(gruppo)
            TreeViewProprieta.Nodes.Add(nodoGruppo)
        End If
        nodoGruppo.Nodes.Add(nodo)
    End Sub

    ''' <summary>
    ''' Shows point number indice+1 of the list named in the node's Tag ("Punti.3" = fourth point):
    ''' the node reads "Punto N. 4 di 9" and holds X, Y, Z of that point.
    ''' </summary>
    Private Sub MostraPuntoNodo(oggetto As IOggettoDraw, nodo As TreeNode, indice As Integer)
        ' The requested index is checked against the list found from the node's current Tag. An
        ' index out of range leaves the node as it is, so the up/down arrows cannot run past the
        ' list.
        Dim indiceAttuale As Integer
        Dim elenco As IList = ElencoPuntiNodo(oggetto, nodo, indiceAttuale)
        If elenco Is Nothing OrElse indice < 0 OrElse indice >= elenco.Count Then Exit Sub

        Dim tagNodo As String = CStr(nodo.Tag)
        ' Example: Tag "Punti.0" and indice 3 give "Punti.3", and with nine points the text
        ' becomes "Punto N. 4 di 9". The children read "Punti.3.X", "Punti.3.Y" and "Punti.3.Z".
        Dim percorso As String = tagNodo.Substring(0, tagNodo.LastIndexOf("."c)) & "." & indice
        nodo.Tag = percorso
        ' The text is cut just after "N.", so the first call (text "Punto N. ") and later calls
        ' (old " 1 di 9") both end with a single new suffix.
        nodo.Text = nodo.Text.Substring(0, nodo.Text.IndexOf("N.") + 2) & " " & (indice + 1) & " di " & elenco.Count
        nodo.Nodes.Clear()
        For Each coord In {"X", "Y", "Z"}
            nodo.Nodes.Add(New TreeNode(coord & " = " & FormattaValoreCampo(LeggiValorePercorso(oggetto, percorso & "." & coord))) With {.Tag = percorso & "." & coord})
        Next
        nodo.Expand()
    End Sub

    ''' <summary>
    ''' The point list a numbered node shows, with the index of the point in indice.
    ''' </summary>
    Private Function ElencoPuntiNodo(oggetto As IOggettoDraw, nodo As TreeNode, ByRef indice As Integer) As IList
        ' The result is Nothing when the Tag is not text, has no dot, or does not end in an
        ' integer. On success indice receives that trailing number through ByRef.
        If oggetto Is Nothing OrElse nodo Is Nothing OrElse Not TypeOf nodo.Tag Is String Then Return Nothing
        Dim tagNodo As String = CStr(nodo.Tag)
        Dim pos As Integer = tagNodo.LastIndexOf("."c)
        If pos < 0 OrElse Not Integer.TryParse(tagNodo.Substring(pos + 1), indice) Then Return Nothing
        Return TryCast(LeggiValorePercorso(oggetto, tagNodo.Substring(0, pos)), IList)
    End Function

    ''' <summary>
    ''' Property path of a row for this object: from the object's own rows, else (numbered point
    ''' nodes) from the Tag of the tree node. "" when the object has no such row.
    ''' </summary>
    Private Function PercorsoProprieta(oggetto As Object, gruppo As String, proprieta As String) As String
        ' The schema covers ordinary rows. A point coordinate sits under a numbered node whose
        ' text, such as "Punto N. 4 di 9", is no schema group, so it is found in the tree and its
        ' Tag, such as "Punti.3.X", is used.
        Dim percorso = PercorsoNelloSchema(oggetto, gruppo, proprieta)
        If percorso <> "" Then Return percorso
        Dim nodo = TrovaNodoProprieta(TreeViewProprieta.Nodes, gruppo, proprieta)
        If nodo IsNot Nothing AndAlso TypeOf nodo.Tag Is String Then Return CStr(nodo.Tag)
        Return ""
    End Function

    Private Function PercorsoNelloSchema(oggetto As Object, gruppo As String, proprieta As String) As String
        For Each riga In SchemaProprieta(oggetto)
            ' Numbered rows are excluded because they name a whole list, not an editable value.
            ' The row counts only if the object really has the property.
            If riga.Gruppo = gruppo AndAlso riga.Nome = proprieta AndAlso Not riga.Nome.EndsWith("N.") Then
                If LeggiProprietaPercorso(oggetto, riga.Percorso) IsNot Nothing Then Return riga.Percorso
            End If
        Next
        Return ""
    End Function

    Private Function TrovaNodoProprieta(nodi As TreeNodeCollection, gruppo As String, proprieta As String) As TreeNode
        ' The search is depth-first and returns the first match. Root leaves have the parent text
        ' "", which matches the empty group of root rows.
        For Each nodo As TreeNode In nodi
            Dim nomeGenitore As String = If(nodo.Parent Is Nothing, "", nodo.Parent.Text)
            If nomeGenitore = gruppo AndAlso nodo.Text.Contains("="c) AndAlso nodo.Text.Split("="c)(0).Trim = proprieta Then Return nodo
            Dim trovato = TrovaNodoProprieta(nodo.Nodes, gruppo, proprieta)
            If trovato IsNot Nothing Then Return trovato
        Next
        Return Nothing
    End Function

    ''' <summary>
    ''' Walks a path such as "Centro.X" or "Punti.3.Y"; a number indexes a list.
    ''' </summary>
    Private Function LeggiValorePercorso(oggetto As Object, percorso As String) As Object
        ' Example "Punti.3.Y": the object's Punti list, then its element 3, then that element's Y.
        ' A numeric part indexes only when the current value is an IList, so otherwise it is
        ' looked up as a property name.
        Dim valore As Object = oggetto
        For Each parte In percorso.Split("."c)
            If valore Is Nothing Then Return Nothing
            Dim indice As Integer
            If TypeOf valore Is IList AndAlso Integer.TryParse(parte, indice) Then
                Dim elenco = DirectCast(valore, IList)
                ' An index out of range or a missing property returns Nothing instead of throwing,
                ' which is how callers learn that a path does not fit the object.
                If indice < 0 OrElse indice >= elenco.Count Then Return Nothing
                valore = elenco(indice)
            Else
                Dim prop = valore.GetType().GetProperty(parte)
                If prop Is Nothing Then Return Nothing
                valore = prop.GetValue(valore, Nothing)
            End If
        Next
        Return valore
    End Function

    ''' <summary>
    ''' The last property of a path and the object that owns it (Nothing if the path does not
    ''' fit the object).
    ''' </summary>
    Private Function LeggiProprietaPercorso(oggetto As Object, percorso As String, Optional ByRef proprietario As Object = Nothing) As Reflection.PropertyInfo
        Dim pos As Integer = percorso.LastIndexOf("."c)
        ' Example "Centro.X": the owner is the value of Centro and the returned property is X on
        ' its type. A path with no dot uses the object itself as owner.
        proprietario = If(pos < 0, oggetto, LeggiValorePercorso(oggetto, percorso.Substring(0, pos)))
        If proprietario Is Nothing Then Return Nothing
        Return proprietario.GetType().GetProperty(percorso.Substring(pos + 1))
    End Function

    Private Function FormattaValoreCampo(valore As Object) As String
        If valore Is Nothing Then Return ""
        ' Colours and fonts go through the same helpers that ConvertiValoreCampo reverses, so a
        ' value shown in the tree can be typed back unchanged.
        If TypeOf valore Is Color Then Return ColorToString(CType(valore, Color))
        If TypeOf valore Is Font Then Return FontToShortString(CType(valore, Font))
        ' Real numbers show up to four decimals: 2.5 shows as 2,5 or 2.5 depending on the culture,
        ' and 1/3 as 0,3333. Integer and other types use ToString.
        If TypeOf valore Is Single OrElse TypeOf valore Is Double OrElse TypeOf valore Is Decimal Then Return Format(CDbl(valore), "0.####")
        Return valore.ToString()
    End Function

    ''' <summary>
    ''' Decimal point or comma as typed, read with the decimal separator of the current culture.
    ''' </summary>
    Private Function NormalizzaNumero(valore As String) As String
        ' Both separators map to the culture's one. With a comma culture, "1.5" and " 1,5 " both
        ' become "1,5" before IsNumeric and CDbl read them.
        Dim sep As String = Globalization.CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator
        Return valore.Trim.Replace(".", sep).Replace(",", sep)
    End Function

    ''' <summary>
    ''' Converts the typed text to the type of the property: numbers, True/False, colours
    ''' (StringToColor), fonts (inverse of FontToShortString), text.
    ''' </summary>
    Private Function ConvertiValoreCampo(valore As String, tipo As Type, ByRef risultato As Object) As Boolean
        Try
            ' Each supported type has its own branch; any other type, such as an enum or a
            ' structure, returns False and leaves risultato untouched.
            If tipo Is GetType(String) Then
                risultato = valore
            ElseIf tipo Is GetType(Single) OrElse tipo Is GetType(Double) OrElse tipo Is GetType(Integer) OrElse tipo Is GetType(Decimal) Then
                Dim numero As String = NormalizzaNumero(valore)
                If Not IsNumeric(numero) Then Return False
                ' The number is read as Double and then changed to the property's type. For an
                ' Integer property, "2,5" becomes 2 and "3,5" becomes 4 (rounding half to even),
                ' and a value out of range throws, which the Catch turns into False.
                risultato = Convert.ChangeType(CDbl(numero), tipo)
            ElseIf tipo Is GetType(Boolean) Then
                Dim b As Boolean
                ' Boolean.TryParse accepts True or False in any letter case; anything else returns
                ' False.
                If Not Boolean.TryParse(valore.Trim, b) Then Return False
                risultato = b
            ElseIf tipo Is GetType(Color) Then
                risultato = StringToColor(valore)
            ElseIf tipo Is GetType(Font) Then
                risultato = ShortStringToFont(valore)
                If risultato Is Nothing Then Return False
            Else
                Return False
            End If
            Return True
        Catch
            Return False
        End Try
    End Function

    ''' <summary>
    ''' True when the node being edited holds a number (then a typed "." becomes ",").
    ''' </summary>
    Private Function NodoNumerico(nodo As TreeNode) As Boolean
        If nodo Is Nothing OrElse Not TypeOf nodo.Tag Is String Then Return False
        ' On the summary row OggettoSelCorrente is Nothing, so the first selected object decides.
        ' The test uses the runtime type of the current value; for example a Curva's ExprX text is
        ' not numeric, so a typed period stays a period.
        Dim oggetto As Object = If(OggettoSelCorrente(), ModD3d25.OggettiSelezionati.FirstOrDefault())
        If oggetto Is Nothing Then Return False
        Dim valore = LeggiValorePercorso(oggetto, CStr(nodo.Tag))
        Return TypeOf valore Is Single OrElse TypeOf valore Is Double OrElse TypeOf valore Is Integer OrElse TypeOf valore Is Decimal
    End Function

    ''' <summary>
    ''' Applies an edited value of the side bar to the object shown (or to all the selection on the
    ''' summary row): the value is converted to the type of the property the row names, set on each
    ''' object and saved to the project file, inside one undo row. True when at least one object
    ''' took it. gruppo is the parent node's text ("" at the root).
    ''' </summary>
    Private Function AggiornaValoreCampo(gruppo As String, proprieta As String, valore As String) As Boolean
        Dim Oggetti = OggettiDaModificare()
        If Oggetti.Count = 0 Then Return False

        ' misure che devono essere > 0
        If gruppo = "Dimensioni" OrElse (gruppo = "" AndAlso (proprieta = "Raggio" OrElse proprieta = "Lato" OrElse proprieta = "BaseLato")) OrElse
           (gruppo = "Equazioni" AndAlso proprieta = "DS") Then
            Dim numero As String = NormalizzaNumero(valore)
            If Not IsNumeric(numero) OrElse CDbl(numero) <= 0 Then
                MsgBox("Inserisci " & proprieta & " > 0 con formato numerico corretto.", MsgBoxStyle.Information, "Proprietà")
                Return False
            End If
        End If

        Dim Applicato As Boolean = False
        Dim ValoreNonValido As Boolean = False
        ' Con il comando Proprietà in corso la riga di undo è già aperta e la chiude il comando
        Dim ApertaQui As Boolean = Not ModUndoRedo.ProprietaInCorso
        ' BeginProprieta here is paired with EndProprieta in Finally, so the undo row is closed
        ' even when setting a value throws.
        If ApertaQui Then ModUndoRedo.BeginProprieta()
        Try
            For Each oggetto In Oggetti
                ' The path is resolved per object, so on the summary row each kind is reached
                ' through its own schema.
                Dim percorso As String = PercorsoProprieta(oggetto, gruppo, proprieta)
                If percorso = "" Then Continue For
                Dim proprietario As Object = Nothing
                Dim prop = LeggiProprietaPercorso(oggetto, percorso, proprietario)
                ' Read-only properties, and rows this object lacks, are skipped silently and do
                ' not count as invalid values.
                If prop Is Nothing OrElse Not prop.CanWrite Then Continue For

                Dim nuovoValore As Object = Nothing
                ' Conversion is done per object because the same row can have a different property
                ' type in different kinds.
                If Not ConvertiValoreCampo(valore, prop.PropertyType, nuovoValore) Then
                    ValoreNonValido = True
                    Continue For
                End If
                ' The value is set on the owner, such as the Centro point for "Centro.X", not on
                ' the drawing object itself.
                prop.SetValue(proprietario, nuovoValore, Nothing)

                ' Each changed object is written to the project file at once, inside the same undo
                ' row.
                ModFileDB.DB_ModificaOggetto(oggetto)
                Applicato = True
            Next
        Catch ex As Exception
            ' An exception ends the loop; objects already changed keep their new value, and
            ' Applicato reports them.
            MsgBox("Errore nella modifica della proprietà " & proprieta & ":" & vbCrLf & ex.Message, MsgBoxStyle.Critical, "Proprietà")
        Finally
            If ApertaQui Then ModUndoRedo.EndProprieta()
        End Try

        ' The invalid-value message appears only when no object took the value. A mixed result,
        ' with some objects accepting and some rejecting, shows nothing.
        If ValoreNonValido AndAlso Not Applicato Then
            MsgBox("Valore non valido per " & proprieta & ": " & valore, MsgBoxStyle.Information, "Proprietà")
        End If
        Return Applicato
    End Function

    ''' <summary>
    ''' Commits TextBoxEditNodo.Text into the node in TextBoxEditNodo.Tag (also used by the combo,
    ''' colour list and font dialog, which put their value there), rewrites the node as
    ''' "Name = Value" and hides the editor.
    ''' </summary>
    Private Sub AggiornaValoreCampoDaTextEdit()
        ' The guard stops the nested call made when hiding the editor raises Leave. It is set
        ' after the node checks, so an early exit leaves it False.
        If CommitEditorInCorso Then Exit Sub
        Dim nodo As TreeNode = TryCast(TextBoxEditNodo.Tag, TreeNode)
        ' Group nodes and numbered point headers have no " = " and cannot be edited.
        If nodo Is Nothing OrElse Not nodo.Text.Contains("="c) Then Exit Sub

        CommitEditorInCorso = True
        Try
            ' The name and old value come from the node's "Name = Value" text; the new value comes
            ' from the editor.
            Dim Proprieta As String = nodo.Text.Split("="c)(0).Trim
            Dim lValore As String = nodo.Text.Split("="c)(1).Trim
            Dim NewValore As String = TextBoxEditNodo.Text.Trim
            ' Only numeric nodes get their separator normalised, so text such as equations keeps
            ' its periods. The normalised form is also what the node shows afterwards.
            If NodoNumerico(nodo) AndAlso IsNumeric(NormalizzaNumero(NewValore)) Then NewValore = NormalizzaNumero(NewValore)
            Dim NomeGenitore As String = If(nodo.Parent Is Nothing, "", nodo.Parent.Text)

            ' An unchanged value does nothing but close the editor. The node text is rewritten
            ' only when at least one object accepted the value.
            If NewValore <> lValore AndAlso AggiornaValoreCampo(NomeGenitore, Proprieta, NewValore) Then
                nodo.Text = Proprieta & " = " & NewValore
                If Proprieta = "Campitura" Then
                    ' la riga Immagine compare o sparisce con la campitura
                    CaricaProprietaOggettoInTreeView(ComboBoxOggettiSel.SelectedIndex)
                    AggiornaPosizioneBtnAnteprima()
                End If
                ' Any accepted change is redrawn at once, whichever property it was.
                refreshDraw()
            End If
        Finally
            ' The Tag is cleared before the editor is hidden, and the flag is cleared last, so
            ' nothing can commit during the hide.
            TextBoxEditNodo.Tag = Nothing
            TextBoxEditNodo.Visible = False
            CommitEditorInCorso = False
        End Try
    End Sub

    ''' <summary>
    ''' Short text of a font for the side bar, e.g. "Arial; 8,25" or "Arial; 10; Bold, Italic".
    ''' </summary>
    Private Function FontToShortString(f As Font) As String
        If f Is Nothing Then Return ""
        ' Example: Arial at 8.25 pt, Regular, gives "Arial; 8,25" with a comma culture. A combined
        ' style prints as "Bold, Italic", which is why the parts are joined with ";" and not ",".
        Dim testo As String = f.Name & "; " & Format(f.SizeInPoints, "0.##")
        If f.Style <> FontStyle.Regular Then testo &= "; " & f.Style.ToString()
        Return testo
    End Function

    ''' <summary>
    ''' Inverse of FontToShortString; Nothing when the text is not a font.
    ''' </summary>
    Private Function ShortStringToFont(testo As String) As Font
        ' Example "Arial; 10; Bold, Italic" splits into the name, " 10" and " Bold, Italic";
        ' Enum.Parse accepts the comma list of flags. An unknown style name throws, and
        ' ConvertiValoreCampo's Catch turns that into False.
        Dim campi() As String = testo.Split(";"c)
        ' A missing size, an empty name, or a size that is not a number or is 0 or less gives
        ' Nothing, which the caller reports as an invalid value.
        If campi.Length < 2 OrElse campi(0).Trim = "" Then Return Nothing
        Dim dimensione As String = NormalizzaNumero(campi(1))
        If Not IsNumeric(dimensione) OrElse CSng(dimensione) <= 0 Then Return Nothing
        Dim stile As FontStyle = FontStyle.Regular
        If campi.Length > 2 AndAlso campi(2).Trim <> "" Then stile = CType([Enum].Parse(GetType(FontStyle), campi(2).Trim), FontStyle)
        Return New Font(campi(0).Trim, CSng(dimensione), stile, GraphicsUnit.Point)
    End Function

    ''' <summary>
    ''' Hides every inline editor without committing (the Tag is cleared first, so Leave finds no
    ''' node).
    ''' </summary>
    Private Sub NascondiEditorNodo()
        TextBoxEditNodo.Tag = Nothing
        TextBoxEditNodo.Visible = False
        ComboBoxEditNodo.Tag = Nothing
        ComboBoxEditNodo.Visible = False
        ListViewEditNodo.Tag = Nothing
        ListViewEditNodo.Visible = False
        NumericUpDownEditNodo.Tag = Nothing
        NumericUpDownEditNodo.Visible = False
        PanelImmagine.Tag = Nothing
        PanelImmagine.Visible = False
    End Sub

    ''' <summary>
    ''' Colour rows: the current colour first, then common colours, then "Altro colore..." which
    ''' opens ColorDialog1.
    ''' </summary>
    Private Sub CaricaColoriListViewEditNodo(valoreAttuale As Color)
        ' The flag keeps the Selected assignment at the end from committing through
        ' SelectedIndexChanged while the list is being filled.
        CaricamentoEditor = True
        ListViewEditNodo.Items.Clear()
        Dim Colori As New List(Of Color) From {valoreAttuale, Color.Black, Color.White, Color.Gray, Color.LightGray, Color.Red, Color.Orange,
                                               Color.Yellow, Color.Green, Color.Cyan, Color.Blue, Color.Magenta, Color.Brown}
        For i As Integer = 0 To Colori.Count - 1
            Dim c As Color = Colori(i)
            ' The current colour is always first, and its duplicate in the common list is dropped
            ' by ARGB value. Example: with Red current, Red heads the list and is not repeated
            ' later.
            If i > 0 AndAlso c.ToArgb = valoreAttuale.ToArgb Then Continue For
            ' Rows are painted with the colour made fully opaque, so a translucent colour still
            ' shows a visible swatch; the caption colour is chosen from that opaque swatch.
            Dim sfondo As Color = Color.FromArgb(255, c)
            ListViewEditNodo.Items.Add(New ListViewItem(ColorToString(c)) With {.BackColor = sfondo, .ForeColor = ColoreTestoPerSfondo(sfondo), .Tag = c})
        Next
        ListViewEditNodo.Items.Add(New ListViewItem("Altro colore...") With {.Tag = Nothing})
        ListViewEditNodo.Items(0).Selected = True
        CaricamentoEditor = False
    End Sub

    Private Sub ApplicaColoreListView()
        ' A Nothing Tag means the list was already closed or cancelled, so a late selection event
        ' commits nothing.
        If ListViewEditNodo.SelectedItems.Count = 0 OrElse ListViewEditNodo.Tag Is Nothing Then Exit Sub
        Dim riga As ListViewItem = ListViewEditNodo.SelectedItems(0)
        Dim colore As Color
        If riga.Tag Is Nothing Then
            ' ColorDialog1 è già sul colore attuale (TreeViewProprieta_NodeMouseClick)
            If ColorDialog1.ShowDialog() <> DialogResult.OK Then Exit Sub
            colore = ColorDialog1.Color
        Else
            colore = CType(riga.Tag, Color)
        End If
        ' The colour is handed over through TextBoxEditNodo, so colours use the same commit path
        ' as typed values. The list's Tag is cleared before it is hidden, so its Leave finds
        ' nothing to do.
        TextBoxEditNodo.Text = ColorToString(colore)
        TextBoxEditNodo.Tag = ListViewEditNodo.Tag
        ListViewEditNodo.Tag = Nothing
        ListViewEditNodo.Visible = False
        AggiornaValoreCampoDaTextEdit()
    End Sub

    Private Sub TextBoxEditNodo_Enter(sender As Object, e As EventArgs) Handles TextBoxEditNodo.Enter
        ' The whole value is selected on entry, so typing replaces it instead of appending.
        TextBoxEditNodo.SelectAll()
    End Sub

    Private Sub TextBoxEditNodo_Leave(sender As Object, e As EventArgs) Handles TextBoxEditNodo.Leave
        ' Leaving the box commits, so clicking elsewhere in the form keeps the typed value.
        AggiornaValoreCampoDaTextEdit()
    End Sub

    Private Sub TextBoxEditNodo_KeyDown(sender As Object, e As KeyEventArgs) Handles TextBoxEditNodo.KeyDown
        If e.KeyCode = Keys.Enter Then
            e.SuppressKeyPress = True
            AggiornaValoreCampoDaTextEdit()
        ElseIf e.KeyCode = Keys.Escape Then
            ' Esc hides the box without saving: the Tag is cleared first, so the Leave raised by
            ' hiding finds no node.
            e.SuppressKeyPress = True
            TextBoxEditNodo.Tag = Nothing
            TextBoxEditNodo.Visible = False
        End If
    End Sub

    Private Sub TextBoxEditNodo_KeyPress(sender As Object, e As KeyPressEventArgs) Handles TextBoxEditNodo.KeyPress
        ' solo per i numeri: nelle equazioni il punto resta punto
        If e.KeyChar = "." AndAlso NodoNumerico(TryCast(TextBoxEditNodo.Tag, TreeNode)) Then e.KeyChar = ","
    End Sub

    Private Sub TextBoxEditNodo_TextChanged(sender As Object, e As EventArgs) Handles TextBoxEditNodo.TextChanged
        ' un numero non valido si vede subito
        Dim nodo = TryCast(TextBoxEditNodo.Tag, TreeNode)
        ' The pink background only warns; the value can still be committed, and
        ' AggiornaValoreCampo then rejects it with a message.
        If NodoNumerico(nodo) AndAlso Not IsNumeric(NormalizzaNumero(TextBoxEditNodo.Text)) Then
            TextBoxEditNodo.BackColor = Color.MistyRose
        Else
            ' stesso fondo dell'albero (colore della barra laterale, ApplicaTema)
            TextBoxEditNodo.BackColor = TreeViewProprieta.BackColor
        End If
    End Sub

    Private Sub ComboBoxEditNodo_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ComboBoxEditNodo.SelectedIndexChanged
        ' Nothing is committed while the combo is being filled, after it has been closed, or when
        ' no item is chosen.
        If CaricamentoEditor OrElse ComboBoxEditNodo.Tag Is Nothing OrElse ComboBoxEditNodo.SelectedIndex < 0 Then Exit Sub
        ' The chosen item's text goes through TextBoxEditNodo, so the combo shares the same commit
        ' and node rewrite as typed values.
        TextBoxEditNodo.Text = ComboBoxEditNodo.SelectedItem.ToString()
        TextBoxEditNodo.Tag = ComboBoxEditNodo.Tag
        ComboBoxEditNodo.Tag = Nothing
        ComboBoxEditNodo.Visible = False
        AggiornaValoreCampoDaTextEdit()
    End Sub

    Private Sub ComboBoxEditNodo_KeyDown(sender As Object, e As KeyEventArgs) Handles ComboBoxEditNodo.KeyDown
        ' il valore scelto è già applicato da SelectedIndexChanged
        If e.KeyCode = Keys.Enter OrElse e.KeyCode = Keys.Escape Then
            e.SuppressKeyPress = True
            ComboBoxEditNodo.Tag = Nothing
            ComboBoxEditNodo.Visible = False
        End If
    End Sub

    Private Sub ComboBoxEditNodo_Leave(sender As Object, e As EventArgs) Handles ComboBoxEditNodo.Leave
        ' Leaving the combo without choosing simply closes it; a choice has already been applied
        ' by SelectedIndexChanged.
        ComboBoxEditNodo.Tag = Nothing
        ComboBoxEditNodo.Visible = False
    End Sub

    Private Sub ListViewEditNodo_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ListViewEditNodo.SelectedIndexChanged
        ' Selecting a row applies it at once, so a single click on a colour commits; the same
        ' happens with Enter.
        If CaricamentoEditor OrElse ListViewEditNodo.SelectedItems.Count = 0 Then Exit Sub
        ApplicaColoreListView()
    End Sub

    Private Sub ListViewEditNodo_KeyDown(sender As Object, e As KeyEventArgs) Handles ListViewEditNodo.KeyDown
        ' Enter applies the selected row and Esc closes the list; in both cases the key does not
        ' reach the tree.
        If e.KeyCode = Keys.Enter Then
            e.SuppressKeyPress = True
            ApplicaColoreListView()
        ElseIf e.KeyCode = Keys.Escape Then
            e.SuppressKeyPress = True
            ListViewEditNodo.Tag = Nothing
            ListViewEditNodo.Visible = False
        End If
    End Sub

    Private Sub ListViewEditNodo_Leave(sender As Object, e As EventArgs) Handles ListViewEditNodo.Leave
        ListViewEditNodo.Tag = Nothing
        ListViewEditNodo.Visible = False
    End Sub

    ''' <summary>
    ''' The arrows pick which point of the list the numbered node shows.
    ''' </summary>
    Private Sub NumericUpDownEditNodo_ValueChanged(sender As Object, e As EventArgs) Handles NumericUpDownEditNodo.ValueChanged
        ' The flag covers code that sets Value while opening the editor. Value is 1-based and the
        ' list index is 0-based: Value 4 shows point index 3, "4 di 9".
        If CaricamentoEditor Then Exit Sub
        Dim nodo = TryCast(NumericUpDownEditNodo.Tag, TreeNode)
        Dim oggetto = OggettoSelCorrente()
        If nodo Is Nothing OrElse oggetto Is Nothing Then Exit Sub
        MostraPuntoNodo(oggetto, nodo, CInt(NumericUpDownEditNodo.Value) - 1)
    End Sub

    Private Sub NumericUpDownEditNodo_Leave(sender As Object, e As EventArgs) Handles NumericUpDownEditNodo.Leave
        ' Only the numbered node is driven by the arrows; leaving the control just closes it,
        ' because it changes the view and not the object.
        NumericUpDownEditNodo.Tag = Nothing
        NumericUpDownEditNodo.Visible = False
    End Sub

    ''' <summary>
    ''' Leaving the image panel applies its values and closes it; leaving one of its boxes applies
    ''' the values (AggiornaValoreCampoDaPanelImage changes nothing when they are the same).
    ''' </summary>
    Private Sub PanelImmagine_Leave(sender As Object, e As EventArgs) Handles PanelImmagine.Leave
        ' A Nothing Tag means the panel was already closed, for example by Esc, so nothing is
        ' applied.
        If PanelImmagine.Tag Is Nothing Then Exit Sub
        AggiornaValoreCampoDaPanelImage()
        PanelImmagine.Tag = Nothing
        PanelImmagine.Visible = False
    End Sub

    Private Sub TxtImmagine_Leave(sender As Object, e As EventArgs) Handles TxtFileImmagine.Leave, TxtScalaXImg.Leave, TxtScalaYImg.Leave, TxtAlfaImg.Leave
        If PanelImmagine.Tag Is Nothing Then Exit Sub
        ' Each image box applies the panel's values as soon as focus leaves it, while the panel
        ' stays open.
        AggiornaValoreCampoDaPanelImage()
    End Sub

    Private Sub TxtImmagine_Enter(sender As Object, e As EventArgs) Handles TxtFileImmagine.Enter, TxtScalaXImg.Enter, TxtScalaYImg.Enter, TxtAlfaImg.Enter
        ' The sender is one of the four panel text boxes, so the cast to TextBox holds for every
        ' event this handler receives.
        DirectCast(sender, TextBox).SelectAll()
    End Sub

    Private Sub TxtImmagine_KeyPress(sender As Object, e As KeyPressEventArgs) Handles TxtScalaXImg.KeyPress, TxtScalaYImg.KeyPress, TxtAlfaImg.KeyPress
        ' In the scale and angle boxes a period becomes a comma. Enter applies the values and
        ' leaves the panel open; Esc closes it without applying.
        If e.KeyChar = "." Then e.KeyChar = ","
        If e.KeyChar = Char.ConvertFromUtf32(13) Then
            e.Handled = True
            If PanelImmagine.Tag IsNot Nothing Then AggiornaValoreCampoDaPanelImage()
        ElseIf e.KeyChar = Char.ConvertFromUtf32(27) Then
            e.Handled = True
            PanelImmagine.Tag = Nothing
            PanelImmagine.Visible = False
        End If
    End Sub

    Private Sub PanelImmagine_KeyDown(sender As Object, e As KeyEventArgs) Handles PanelImmagine.KeyDown
        ' Enter on the panel applies the values only while it is open; Esc closes it without
        ' applying anything.
        If e.KeyCode = Keys.Enter AndAlso PanelImmagine.Tag IsNot Nothing Then
            AggiornaValoreCampoDaPanelImage()
        ElseIf e.KeyCode = Keys.Escape Then
            PanelImmagine.Tag = Nothing
            PanelImmagine.Visible = False
        End If
    End Sub

    Private Sub TxtFileImmagine_TextChanged(sender As Object, e As EventArgs) Handles TxtFileImmagine.TextChanged
        '   nessuna anteprima nella barra laterale: il valore si applica con AggiornaValoreCampoDaPanelImage
    End Sub

    Private Sub PanelImmagine_Paint(sender As Object, e As PaintEventArgs) Handles PanelImmagine.Paint

    End Sub
#End Region

End Class

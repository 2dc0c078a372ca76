' Dialog for creating, editing or deleting one polyline: its point list, thickness, colour, dash
' style and joint type. On load it either takes the polyline with ID IDPolilinea from
' ModD3d25.Polilinee and keeps a serialized snapshot of it, or starts a new one. Every edit is
' written onto that Polilinea object at once, and datiModificati records that something changed.
' Points are edited in Panel5, whose buttons take over the form's AcceptButton and CancelButton
' while it is open. Button1 acts according to its caption on the list, the database and the undo
' history, while closing without it asks for confirmation and restores the stored values.
Imports TORSALIN

Public Class FrmPolilinea

    ''' <summary>
    ''' Always replaced in FrmPolilinea_Load, so the instance created here is never the one edited.
    ''' </summary>
    Dim Polilinea As New Polilinea
    ''' <summary>
    ''' Must be set before the form loads; -1 means a new polyline, and any other value is looked up
    ''' by ID.
    ''' </summary>
    Public IDPolilinea As Integer = -1
    ''' <summary>
    ''' Set by every editing handler and cleared after loading and after a successful commit;
    ''' FormClosing reads it to decide whether to ask before discarding.
    ''' </summary>
    Dim datiModificati As Boolean = False
    ''' <summary>
    ''' Serialized state taken at load, before any edit; used as the undo "before" image because the
    ''' live object already holds the edits. Empty for a new polyline.
    ''' </summary>
    Dim serAnte As String = ""

    Private Sub Button2_Click(sender As Object, e As EventArgs) Handles Button2.Click
        ' The unsaved-changes prompt and the rollback are handled in FormClosing.
        Me.Close() ' equivale a cliccare "NO" e chiude senza salvare
    End Sub

    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click

        ' The caller decides the action by setting Button1's caption; each group of captions is
        ' one action.
        Select Case Button1.Text
            Case "Registra", "Inserisci", "Aggiungi"
                ' While an undo/redo is being replayed no new undo step is opened; only the list
                ' and the database are updated.
                If ModUndoRedo.UndoRedoInCorso Then
                    ModD3d25.Polilinee.Add(Polilinea)
                    ModFileDB.DB_AggiungiPolilinea(Polilinea, -1, Nothing)
                Else
                    ' The undo step is opened before the object is added, and the object is
                    ' registered as created only after the database insert.
                    ModUndoRedo.BeginRigo("Aggiungi Polilinea")
                    ModD3d25.Polilinee.Add(Polilinea)
                    ModFileDB.DB_AggiungiPolilinea(Polilinea, -1, Nothing)
                    ModUndoRedo.AddCreatedPost(Polilinea)
                End If

            Case "Modifica", "Registra Modifica"
                ' Property edits are also applied without recording a separate undo step.
                If ModUndoRedo.UndoRedoInCorso OrElse ModUndoRedo.ProprietaInCorso Then
                    ModFileDB.DB_ModificaPolilinea(Polilinea, Nothing)
                Else
                    ModUndoRedo.BeginRigo("Modifica Polilinea")
                    ' Prefer the load-time snapshot as the state before the change; if there is
                    ' none or it cannot be rebuilt, the live object is used, so before and after
                    ' would be the same.
                    If Not String.IsNullOrWhiteSpace(serAnte) Then
                        Dim prima = ModUndoRedo.OggettoFromString(serAnte)
                        If prima IsNot Nothing Then
                            ModUndoRedo.AddModifiedAnte(prima)
                        Else
                            ModUndoRedo.AddModifiedAnte(Polilinea)
                        End If
                    Else
                        ModUndoRedo.AddModifiedAnte(Polilinea)
                    End If
                    ModFileDB.DB_ModificaPolilinea(Polilinea, Nothing)
                    ModUndoRedo.AddModifiedPost(Polilinea)
                End If

            Case "Elimina", "Rimuovi", "Conferma Elimina"
                If ModUndoRedo.UndoRedoInCorso Then
                    ModD3d25.Polilinee.Remove(Polilinea)
                    ModFileDB.DB_EliminaPolilinea(IDPolilinea, Nothing)
                Else
                    ModUndoRedo.BeginRigo("Elimina Polilinea")
                    ' Same choice of "before" image as for a modify, so undoing the delete
                    ' restores the polyline as it was when the form opened.
                    If Not String.IsNullOrWhiteSpace(serAnte) Then
                        Dim prima = ModUndoRedo.OggettoFromString(serAnte)
                        If prima IsNot Nothing Then
                            ModUndoRedo.AddDeletedAnte(prima)
                        Else
                            ModUndoRedo.AddDeletedAnte(Polilinea)
                        End If
                    Else
                        ModUndoRedo.AddDeletedAnte(Polilinea)
                    End If
                    ModD3d25.Polilinee.Remove(Polilinea)
                    ModFileDB.DB_EliminaPolilinea(IDPolilinea, Nothing)
                End If

            ' An unknown caption shows a message and leaves the form open with datiModificati
            ' unchanged.
            Case Else
                MsgBox("Comando: " & Button1.Text &
                    " sconosciuto." & vbLf & "Contattare Orbita Software", vbInformation, Text)
                Exit Sub
        End Select

        ' Cleared so that FormClosing does not offer to discard data that was just stored.
        datiModificati = False
        Me.Close() 'ok
    End Sub

    ''' <summary>
    ''' Stores the dash type and marks its preview box by giving only that box the background
    ''' colour; an unrecognized name leaves all five transparent. Also sets datiModificati, which is
    ''' why Load resets it afterwards.
    ''' </summary>
    Private Sub ImpostaTratteggio(Tipo As String)
        datiModificati = True
        Polilinea.TipoTratteggio = Tipo

        PictureBox1.BackColor = Color.Transparent
        PictureBox2.BackColor = Color.Transparent
        PictureBox3.BackColor = Color.Transparent
        PictureBox4.BackColor = Color.Transparent
        PictureBox5.BackColor = Color.Transparent
        Select Case Tipo
            Case "Continua"
                PictureBox1.BackColor = My.Settings.ColoreSfondo
            Case "Tratteggiata"
                PictureBox2.BackColor = My.Settings.ColoreSfondo
            Case "Punteggiata"
                PictureBox3.BackColor = My.Settings.ColoreSfondo
            Case "Tratto-Punto"
                PictureBox4.BackColor = My.Settings.ColoreSfondo
            Case "Semitrasparente"
                PictureBox5.BackColor = My.Settings.ColoreSfondo
        End Select

    End Sub

    Private Sub PictureBox1_Click(sender As Object, e As EventArgs) Handles PictureBox1.Click
        ' The five names used here must match the cases in ImpostaTratteggio and DisegnaLinea.
        ImpostaTratteggio("Continua")
    End Sub
    Private Sub PictureBox2_Click(sender As Object, e As EventArgs) Handles PictureBox2.Click
        ImpostaTratteggio("Tratteggiata")
    End Sub
    Private Sub PictureBox3_Click(sender As Object, e As EventArgs) Handles PictureBox3.Click
        ImpostaTratteggio("Punteggiata")
    End Sub
    Private Sub PictureBox4_Click(sender As Object, e As EventArgs) Handles PictureBox4.Click
        ImpostaTratteggio("Tratto-Punto")
    End Sub
    Private Sub PictureBox5_Click(sender As Object, e As EventArgs) Handles PictureBox5.Click
        ImpostaTratteggio("Semitrasparente")
    End Sub

    Private Sub PictureBox1_Paint(sender As Object, e As PaintEventArgs) Handles PictureBox1.Paint
        DisegnaLinea("Continua", e.Graphics, PictureBox1.Size)
    End Sub
    Private Sub PictureBox2_Paint(sender As Object, e As PaintEventArgs) Handles PictureBox2.Paint
        DisegnaLinea("Tratteggiata", e.Graphics, PictureBox2.Size)
    End Sub
    Private Sub PictureBox3_Paint(sender As Object, e As PaintEventArgs) Handles PictureBox3.Paint
        DisegnaLinea("Punteggiata", e.Graphics, PictureBox3.Size)
    End Sub
    Private Sub PictureBox4_Paint(sender As Object, e As PaintEventArgs) Handles PictureBox4.Paint
        DisegnaLinea("Tratto-Punto", e.Graphics, PictureBox4.Size)
    End Sub
    Private Sub PictureBox5_Paint(sender As Object, e As PaintEventArgs) Handles PictureBox5.Paint
        DisegnaLinea("Semitrasparente", e.Graphics, PictureBox5.Size)
    End Sub
    ''' <summary>
    ''' Draws the preview for one dash style with the thickness typed in TextBox7 and the colour of
    ''' Button3, not the values saved in the object.
    ''' </summary>
    Private Sub DisegnaLinea(Tipo As String, g As Graphics, area As Size)
        g.SmoothingMode = Drawing2D.SmoothingMode.AntiAlias
        Dim Y As Integer = CInt(area.Height / 2)
        Dim spessore As Single

        ' Non-numeric text leaves spessore at 0, which the minimum below raises to 1.3.
        If IsNumeric(TextBox7.Text) Then
            spessore = CSng(TextBox7.Text)
        End If

        ' Scaled so that small thicknesses stay visible, e.g. 0.05 gives 1.0 and is raised to 1.3,
        ' and 0.25 gives 5.
        spessore *= 20
        If spessore < 1.3 Then spessore = 1.3


        Dim penCont As New Pen(Button3.BackColor, spessore)
        ' The semitransparent preview uses the colour returned by ModificaLuminositaColore with
        ' factor 1.2 and no dash style.
        Dim penSemi As New Pen(ModD3d25.ModificaLuminositaColore(Button3.BackColor, 1.2), spessore)

        Select Case Tipo
            Case "Continua"
                ' The line ends at twice the width, well past the right edge, and the control
                ' clips it.
                g.DrawLine(penCont, 0, Y, 2 * area.Width, Y)
            Case "Tratteggiata"
                penCont.DashStyle = Drawing2D.DashStyle.Dash
                g.DrawLine(penCont, 0, Y, 2 * area.Width, Y)
            Case "Punteggiata"
                penCont.DashStyle = Drawing2D.DashStyle.Dot
                g.DrawLine(penCont, 0, Y, 2 * area.Width, Y)
            Case "Tratto-Punto"
                penCont.DashStyle = Drawing2D.DashStyle.DashDot
                g.DrawLine(penCont, 0, Y, 2 * area.Width, Y)
            Case "Semitrasparente"
                g.DrawLine(penSemi, 0, Y, 2 * area.Width, Y)
        End Select
        ' Both pens are created on every paint and released here, whichever one was used.
        penCont.Dispose()
        penSemi.Dispose()

    End Sub

    Private Sub TextBox7_TextChanged(sender As Object, e As EventArgs) Handles TextBox7.TextChanged
        ' Only numeric text updates the thickness; invalid text keeps the last valid value. The
        ' previews are repainted to show the change.
        If IsNumeric(TextBox7.Text) Then
            datiModificati = True
            Polilinea.Spessore = CSng(TextBox7.Text)
            PictureBox1.Invalidate()
            PictureBox2.Invalidate()
            PictureBox3.Invalidate()
            PictureBox4.Invalidate()
            PictureBox5.Invalidate()
        End If
    End Sub

    Private Sub Button3_Click(sender As Object, e As EventArgs) Handles Button3.Click
        ' The dialog opens on the current colour, and nothing changes unless it returns OK.
        ColorDialog1.Color = Button3.BackColor
        ColorDialog1.FullOpen = True

        If ColorDialog1.ShowDialog() = vbOK Then
            datiModificati = True
            Button3.BackColor = ColorDialog1.Color
            Polilinea.Colore = ColorDialog1.Color
            PictureBox1.Invalidate()
            PictureBox2.Invalidate()
            PictureBox3.Invalidate()
            PictureBox4.Invalidate()
            PictureBox5.Invalidate()
        End If
    End Sub

    Private Sub TSadd_Click(sender As Object, e As EventArgs) Handles TSadd.Click
        ' The next point number (count + 1) goes into Label6, which BtnRegPunto_Click later reads
        ' to place the new row.
        Label6.Text = ListView1.Items.Count + 1

        BtnRegPunto.Text = "Aggiungi"
        Panel5.Visible = True

        Me.AcceptButton = BtnRegPunto
        ' CancelButton gives the button DialogResult Cancel, which would close the whole form;
        ' Chiudi must close only the point panel.
        Me.CancelButton = BtnAnnullaPunto
        BtnAnnullaPunto.DialogResult = DialogResult.None
        TSpunti.Visible = False

        ' The entry fields are emptied so each new point starts blank.
        TextBox1.Text = ""
        TextBox2.Text = ""
        TextBox3.Text = ""
        TextBox1.Select()
    End Sub
    Private Sub TSMod_Click(sender As Object, e As EventArgs) Handles TSMod.Click
        ' Label6 holds the 1-based position of the selected point, and the fields are filled with
        ' up to six decimals. List rows are assumed to follow the order of Punti, as
        ' MostraDatiPoliLinea builds them.
        If ListView1.SelectedItems.Count = 0 Then
            MsgBox("Selezionare un punto da modificare", vbExclamation, "Modifica Punto " & Me.Text)
            Return
        End If

        Dim N As Integer = ListView1.SelectedItems(0).Index

        Label6.Text = N + 1

        BtnRegPunto.Text = "Modifica"
        TextBox1.Text = Polilinea.Punti(N).X.ToString("0.######")
        TextBox2.Text = Polilinea.Punti(N).Y.ToString("0.######")
        TextBox3.Text = Polilinea.Punti(N).Z.ToString("0.######")

        Panel5.Visible = True

        Me.AcceptButton = BtnRegPunto
        Me.CancelButton = BtnAnnullaPunto
        BtnAnnullaPunto.DialogResult = DialogResult.None
        TSpunti.Visible = False
        TextBox1.Select()
    End Sub
    Private Sub TSdel_Click(sender As Object, e As EventArgs) Handles TSdel.Click
        ' Same setup as a modify, but the coordinates are only shown for confirmation and focus
        ' goes to the confirm button.
        If ListView1.SelectedItems.Count = 0 Then
            MsgBox("Selezionare un punto da rimuovere", vbExclamation, "Rimuovi Punto " & Me.Text)
            Return
        End If
        Dim N As Integer = ListView1.SelectedItems(0).Index

        Label6.Text = N + 1

        BtnRegPunto.Text = "Rimuovi"
        TextBox1.Text = Polilinea.Punti(N).X.ToString("0.######")
        TextBox2.Text = Polilinea.Punti(N).Y.ToString("0.######")
        TextBox3.Text = Polilinea.Punti(N).Z.ToString("0.######")

        Panel5.Visible = True

        Me.AcceptButton = BtnRegPunto
        Me.CancelButton = BtnAnnullaPunto
        BtnAnnullaPunto.DialogResult = DialogResult.None
        TSpunti.Visible = False
        BtnRegPunto.Select()
    End Sub

    Private Sub TextBox_KeyPress(
    sender As Object,
    e As System.Windows.Forms.KeyPressEventArgs
) Handles TextBox1.KeyPress, TextBox2.KeyPress, TextBox3.KeyPress, TextBox7.KeyPress
        ' A typed dot becomes a comma, so coordinates and thickness are entered with the comma
        ' that IsNumeric and CDec parse here as the decimal separator.
        If e.KeyChar = "." Then e.KeyChar = ","
    End Sub

    Private Sub ListView1_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ListView1.SelectedIndexChanged
    End Sub

    Private Sub TextBox1_TextChanged(sender As Object, e As EventArgs) Handles TextBox1.TextChanged
    End Sub

    Private Sub BtnRegPunto_Click(sender As Object, e As EventArgs) Handles BtnRegPunto.Click
        ' A coordinate whose text is not numeric stays at the Decimal default of 0.
        Dim X As Decimal
        Dim Y As Decimal
        Dim Z As Decimal
        Dim N As Integer

        datiModificati = True

        If IsNumeric(TextBox1.Text) Then
            X = CDec(TextBox1.Text)
        End If
        If IsNumeric(TextBox2.Text) Then
            Y = CDec(TextBox2.Text)
        End If
        If IsNumeric(TextBox3.Text) Then
            Z = CDec(TextBox3.Text)
        End If

        Select Case BtnRegPunto.Text
            Case "Registra", "Inserisci", "Aggiungi"
                Polilinea.AggiungiPunto(X, Y, Z)

                ' With 3 points Label6 reads "4": the row is added at index 3 and Label6 moves to
                ' "5", so the panel stays open for the next point. This needs Label6 to equal
                ' Count + 1, as TSadd_Click sets it.
                N = CInt(Val(Label6.Text))
                ListView1.Items.Add(N)
                ListView1.Items(N - 1).SubItems.Add(X)
                ListView1.Items(N - 1).SubItems.Add(Y)
                ListView1.Items(N - 1).SubItems.Add(Z)
                Label6.Text = N + 1

                TextBox1.Text = ""
                TextBox2.Text = ""
                TextBox3.Text = ""

                Me.AcceptButton = BtnRegPunto
                Me.CancelButton = BtnAnnullaPunto
                BtnAnnullaPunto.DialogResult = DialogResult.None
                TextBox1.Focus()

            Case "Modifica", "Registra Modifica"
                ' Label6 is 1-based and the list and Punti are 0-based.
                N = CInt(Val(Label6.Text) - 1)

                Polilinea.ModificaPunto(N, X, Y, Z)
                ListView1.Items(N).SubItems(1).Text = X
                ListView1.Items(N).SubItems(2).Text = Y
                ListView1.Items(N).SubItems(3).Text = Z
                Panel5.Visible = False

                Me.AcceptButton = Button1
                Me.CancelButton = Button2
                TSpunti.Visible = True

            Case "Rimuovi", "Elimina", "Conferma Elimina"

                N = CInt(Val(Label6.Text) - 1)
                Polilinea.RimuoviPunto(N)
                ListView1.Items.RemoveAt(N)
                ' Rows after the removed one are renumbered; removing row 2 of 4 turns the old
                ' rows 3 and 4 into 2 and 3.
                For i As Integer = N To ListView1.Items.Count - 1
                    ListView1.Items(i).Text = (i + 1).ToString
                Next
                Panel5.Visible = False

                Me.AcceptButton = Button1
                Me.CancelButton = Button2
                TSpunti.Visible = True
            Case Else
                ' An unknown caption leaves the panel open.
                MsgBox("Comando: " & BtnRegPunto.Text & " sconosciuto." & vbLf & "Contattare Orbita Software", vbInformation, Me.Text)
        End Select

    End Sub

    ''' <summary>
    ''' Closes only the point panel and gives Enter and Esc back to the form's own buttons.
    ''' </summary>
    Private Sub BtnAnnullaPunto_Click(sender As Object, e As EventArgs) Handles BtnAnnullaPunto.Click
        Panel5.Visible = False
        TSpunti.Visible = True
        Me.AcceptButton = Button1
        Me.CancelButton = Button2
    End Sub

    Private Sub FrmPolilinea_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' Restores the saved position only once a positive Left has been stored; the setting keys
        ' are named FrmOggetti.
        If My.Settings.FrmOggetti_Left > 0 Then
            Me.Left = My.Settings.FrmOggetti_Left
            Me.Top = My.Settings.FrmOggetti_Top
        End If

        If IDPolilinea > -1 Then
            ' The polyline is taken from the in-memory list, and the snapshot is serialized before
            ' any control can change it.
            Polilinea = ModD3d25.Polilinee.FirstOrDefault(Function(o As Polilinea) o.ID = IDPolilinea)

            Me.Text &= " #" & IDPolilinea.ToString
            serAnte = ModUndoRedo.OggettoToString(Polilinea)
        Else
            Polilinea = New Polilinea
            Me.Text &= " #New"
            serAnte = ""
        End If

        MostraDatiPoliLinea()
        ' Filling the controls runs handlers (ImpostaTratteggio, TextBox7 TextChanged) that set
        ' the flag, so it is cleared here.
        datiModificati = False
    End Sub

    Private Sub MostraDatiPoliLinea()

        ' Rows are rebuilt in the order of Punti, numbered from 1, so a row's index equals its
        ' point's index.
        ListView1.Items.Clear()

        For i As Integer = 0 To Polilinea.Punti.Count - 1
            ListView1.Items.Add(i + 1)
            ListView1.Items(i).SubItems.Add(Polilinea.Punti(i).X.ToString("0.######"))
            ListView1.Items(i).SubItems.Add(Polilinea.Punti(i).Y.ToString("0.######"))
            ListView1.Items(i).SubItems.Add(Polilinea.Punti(i).Z.ToString("0.######"))
        Next

        TextBox7.Text = Polilinea.Spessore
        Button3.BackColor = Polilinea.Colore
        ImpostaTratteggio(Polilinea.TipoTratteggio)
        CmbTipoCurva.Text = Polilinea.Raccordo

    End Sub

    Private Sub FrmPolilinea_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing

        ' Under Mono the DialogResult of Button1 closes the form (FormClosing) before Button1_Click
        ' runs, so saving must not ask to discard.
        If datiModificati AndAlso Me.DialogResult <> Windows.Forms.DialogResult.OK Then
            If MsgBox("Attenzione!" & vbNewLine & "I dati inseriti non sono stati registrati" & vbNewLine &
                "Confermare l'uscita senza salvare?",
                vbQuestion Or vbYesNo Or vbCritical) = vbNo Then
                e.Cancel = True
                Exit Sub
            End If
            ' To discard edits on an existing polyline, its stored values are read back from the
            ' database and copied onto the object. A new polyline was never added to the list, so
            ' nothing needs undoing.
            If IDPolilinea > -1 Then
                Dim PoliLineaOriginale As Polilinea = ModFileDB.DB_LeggiPolilinea(IDPolilinea, Nothing)
                If PoliLineaOriginale IsNot Nothing Then
                    With Polilinea
                        .Colore = PoliLineaOriginale.Colore
                        .Punti = PoliLineaOriginale.Punti
                        .Raccordo = PoliLineaOriginale.Raccordo
                        .Spessore = PoliLineaOriginale.Spessore
                        .TipoTratteggio = PoliLineaOriginale.TipoTratteggio
                    End With
                Else
                    MsgBox("Attenzione!" & vbNewLine & "La Polilinea specificata non esiste nel database." & vbNewLine & "Si consiglia di chiudere e riaprire il file.", vbCritical, "Database Corrupted")
                End If
            End If
        End If
        ' The position is saved on every close, including after a commit.
        My.Settings.FrmOggetti_Left = Me.Left
        My.Settings.FrmOggetti_Top = Me.Top
        My.Settings.Save()

        ModD3d25.OggettoAttivo = Nothing

    End Sub

    Private Sub ListView1_DoubleClick(sender As Object, e As EventArgs) Handles ListView1.DoubleClick
        ' A double-click opens the selected point for modification, as the Modifica tool button
        ' does.
        TSMod_Click(Nothing, EventArgs.Empty)
    End Sub

    Private Sub CmbTipoCurva_SelectedIndexChanged(sender As Object, e As EventArgs) Handles CmbTipoCurva.SelectedIndexChanged
        ' The joint type is stored as the combo box text.
        datiModificati = True
        Polilinea.Raccordo = CmbTipoCurva.Text
    End Sub
End Class

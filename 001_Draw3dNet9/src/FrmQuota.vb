' Edits one dimension annotation (a Quota object), meaning its two 3D points, label text, size,
' angle, end style, colour and font, and shows a live 2D preview in PictureBox1. On load, when
' IDQuota is set, the form takes the object from the shared Quote collection or reads it from the
' database, and keeps a serialized snapshot in serAnte. Text boxes and menu items write straight
' into that object and repaint. Button1's caption selects add, modify or delete; each one updates
' the collection and the database and, outside undo/redo replay, records a step through BeginRigo
' and the Add*Ante/Add*Post calls. Closing with unsaved edits asks for confirmation and, for an
' existing object, copies the persisted values back into the shared instance.
Imports TORSALIN.ModD3d25
Imports System.Drawing
Imports System.Drawing.Drawing2D
Imports System.Data.SQLite
Imports TORSALIN.ModFileDB
Imports TORSALIN.ModUndoRedo

Public Class FrmQuota
    ''' <summary>
    ''' Replaced in Load by the instance found in Quote, one read from the database, or a new one.
    ''' Because it can be the shared instance, edits appear in the collection immediately, which is
    ''' why FormClosing restores it when the user leaves without saving.
    ''' </summary>
    Private Quota As New TORSALIN.Quota
    ''' <summary>
    ''' Set by the caller before the form loads; -1 opens a new annotation.
    ''' </summary>
    Public IDQuota As Integer = -1       ' se >-1 in modifica 
    Private datiModificati As Boolean = False ' se true richiede conferma su uscita 
    ''' <summary>
    ''' Serialized state taken in Load before any edit, used as the "before" image for modify and
    ''' delete; it stays empty for new objects.
    ''' </summary>
    Private serAnte As String = ""            ' Stringa oggetto iniziale per undo/redo

    Private Sub PictureBox1_Paint(sender As Object, e As PaintEventArgs) Handles PictureBox1.Paint
        DisegnaQuota(e.Graphics)
    End Sub

    ''' <summary>
    ''' The preview is not to model scale: the dimension line always runs from 10% to 90% of the
    ''' picture width at mid height, and only size, style, text, angle and font change its look.
    ''' </summary>
    Private Sub DisegnaQuota(g As Graphics)
        If g Is Nothing Then
            Return
        End If

        g.SmoothingMode = SmoothingMode.AntiAlias
        g.Clear(PictureBox1.BackColor)

        ' The colour comes from Button3's background, which MostraDatiQuota and Button3_Click keep
        ' equal to Quota.Colore.
        Dim colLinea As Color = Button3.BackColor
        Dim pennaLinea As New Pen(colLinea, 1)
        Dim pennaTesto As New SolidBrush(colLinea)

        Dim xStart As Single = 0.1F * PictureBox1.Width
        Dim xEnd As Single = 0.9F * PictureBox1.Width
        Dim yTop As Single = PictureBox1.Height / 2

        Dim dimLinee As Single = Quota.Dimensione
        ' Clamped so that a zero or negative size still draws a visible symbol.
        If dimLinee < 0.01F Then dimLinee = 0.01F

        ' Symbol size in pixels is 50 times Dimensione, with a minimum of 6: Dimensione 0.1 gives
        ' 5, raised to 6, and 0.5 gives 25.
        Dim fattoreDimensioneFreccia As Single = dimLinee * 50
        If fattoreDimensioneFreccia < 6 Then fattoreDimensioneFreccia = 6

        ' The line extends past each tick by 0.7 of the symbol size, and each tick reaches one
        ' symbol size above and below the line.
        Dim offectTextConst As Single = 0.7F * fattoreDimensioneFreccia
        Dim offectMark As Single = 1.0F * fattoreDimensioneFreccia

        Dim testoQuotata As String = Quota.TestoQuota
        ' Empty text, or text that parses to zero, is replaced by the distance between the two
        ' points, formatted with two decimals.
        If testoQuotata = "" OrElse (IsNumeric(testoQuotata) AndAlso CDbl(testoQuotata) = 0) Then
            testoQuotata = ModD3d25.Distanza(Quota.Punto1, Quota.Punto2).ToString("0.00")
        End If

        Dim font As Font = Quota.Carattere
        ' A fallback font is created here only when the object has none, and it is disposed at the
        ' end of the method.
        If font Is Nothing Then font = New Font("Arial", 8.25F, FontStyle.Regular, GraphicsUnit.Point)

        ' linea di prolungamento quota
        Dim sizeTesto As SizeF = g.MeasureString(testoQuotata, font)
        Dim center As Single = (xStart + xEnd) / 2.0F
        ' The gap left for the text is half its width plus 4 px on each side. On a 300 px wide
        ' picture with text 40 px wide, xStart is 30, xEnd is 270, center is 150, and the line
        ' breaks from 126 to 174.
        Dim holWidth As Single = sizeTesto.Width / 2.0F + 4.0F
        Dim xL As Single = center - holWidth
        Dim xR As Single = center + holWidth
        ' Two segments instead of one leave the gap where the text is drawn.
        g.DrawLine(pennaLinea, xStart - offectTextConst, yTop, xL, yTop)
        g.DrawLine(pennaLinea, xR, yTop, xEnd + offectTextConst, yTop)

        ' End ticks at both measured points.
        g.DrawLine(pennaLinea, xStart, yTop - offectMark, xStart, yTop + offectMark)
        g.DrawLine(pennaLinea, xEnd, yTop - offectMark, xEnd, yTop + offectMark)

        ' Stile is matched as an exact string written by the menu handlers; any other value,
        ' including empty, gets the same oblique strokes as "Obliquo".
        Select Case Quota.Stile
            Case "Freccia Chiusa"
                ' Corpo con frecce più aperta (rapporto larghezza/altezza aumentato)
                Dim freccia As Single = fattoreDimensioneFreccia
                ' A filled triangle with its tip on the tick, one symbol size long and 0.9 symbol
                ' size across its base.
                Dim p23 As New PointF(xStart + freccia, yTop - 0.45F * fattoreDimensioneFreccia)
                Dim p24 As New PointF(xStart + freccia, yTop + 0.45F * fattoreDimensioneFreccia)
                g.FillPolygon(pennaTesto, New PointF() {New PointF(xStart, yTop), p23, p24})

                Dim p25 As New PointF(xEnd - freccia, yTop - 0.45F * fattoreDimensioneFreccia)
                Dim p26 As New PointF(xEnd - freccia, yTop + 0.45F * fattoreDimensioneFreccia)
                g.FillPolygon(pennaTesto, New PointF() {New PointF(xEnd, yTop), p25, p26})

            Case "Freccia Aperta"
                ' Corpo con frecce più aperta (rapporto larghezza/altezza aumentato)
                Dim freccia As Single = fattoreDimensioneFreccia
                ' Same outline as the closed arrow, drawn as two open strokes per end.
                g.DrawLine(pennaLinea, xStart, yTop, xStart + freccia, yTop - 0.45F * fattoreDimensioneFreccia)
                g.DrawLine(pennaLinea, xStart, yTop, xStart + freccia, yTop + 0.45F * fattoreDimensioneFreccia)
                g.DrawLine(pennaLinea, xEnd, yTop, xEnd - freccia, yTop - 0.45F * fattoreDimensioneFreccia)
                g.DrawLine(pennaLinea, xEnd, yTop, xEnd - freccia, yTop + 0.45F * fattoreDimensioneFreccia)

            Case "Anello"
                ' The dot radius is 0.22 of the symbol size, centred on each tick.
                Dim raggio As Single = 0.22F * fattoreDimensioneFreccia
                g.FillEllipse(pennaTesto, xStart - raggio, yTop - raggio, 2 * raggio, 2 * raggio)
                g.FillEllipse(pennaTesto, xEnd - raggio, yTop - raggio, 2 * raggio, 2 * raggio)
            Case "Obliquo"
                ' The slash spans 0.8 symbol size horizontally and 1.2 vertically, crossing the
                ' tick at the line.
                g.DrawLine(pennaLinea, xStart - 0.4F * fattoreDimensioneFreccia, yTop + 0.6F * fattoreDimensioneFreccia,
                           xStart + 0.4F * fattoreDimensioneFreccia, yTop - 0.6F * fattoreDimensioneFreccia)
                g.DrawLine(pennaLinea, xEnd - 0.4F * fattoreDimensioneFreccia, yTop + 0.6F * fattoreDimensioneFreccia,
                           xEnd + 0.4F * fattoreDimensioneFreccia, yTop - 0.6F * fattoreDimensioneFreccia)
            Case Else
                g.DrawLine(pennaLinea, xStart - 0.4F * fattoreDimensioneFreccia, yTop + 0.6F * fattoreDimensioneFreccia,
                           xStart + 0.4F * fattoreDimensioneFreccia, yTop - 0.6F * fattoreDimensioneFreccia)
                g.DrawLine(pennaLinea, xEnd - 0.4F * fattoreDimensioneFreccia, yTop + 0.6F * fattoreDimensioneFreccia,
                           xEnd + 0.4F * fattoreDimensioneFreccia, yTop - 0.6F * fattoreDimensioneFreccia)
        End Select

        ' --- Testo inclinato di Quota.Angolo e centrato sulla linea di quota ---
        Dim angoloGradi As Single = -Quota.Angolo
        Dim centroX As Single = center
        ' The rotation pivot is the top centre of the text, half its height above the line, so at
        ' zero angle the text is vertically centred on the line inside the gap.
        Dim centroY As Single = yTop - sizeTesto.Height / 2.0F

        ' Saving and restoring in Finally keeps the translate and rotate from affecting anything
        ' drawn later on the same Graphics.
        Dim stato As System.Drawing.Drawing2D.GraphicsState = g.Save()
        Try
            g.TranslateTransform(centroX, centroY)
            g.RotateTransform(angoloGradi)
            g.DrawString(testoQuotata, font, pennaTesto, -sizeTesto.Width / 2.0F, 0)
        Finally
            g.Restore(stato)
        End Try

        ' Pulizia risorse GDI+
        pennaLinea.Dispose()
        pennaTesto.Dispose()
        ' Only the locally created fallback is disposed; the font in Quota.Carattere belongs to
        ' the object.
        If font IsNot Quota.Carattere Then font.Dispose()
    End Sub

    ''' <summary>
    ''' The button caption, set by the caller, decides whether this adds, modifies or deletes.
    ''' </summary>
    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        Select Case Button1.Text
            Case "Registra", "Inserisci", "Aggiungi"
                If Not Controlladati() Then Exit Sub
                ' While an undo/redo replay is running the change is applied directly, so no new
                ' history step is recorded inside the replay.
                If UndoRedoInCorso Then
                    ' Aggiungi Quota (Redo) senza BeginRigo/Commit
                    Quote.Add(Quota)
                    DB_AggiungiQuota(Quota, -1, Nothing)
                Else
                    ' Aggiungi Quota (Normale) - Nuovo Sistema
                    BeginRigo("Aggiungi Quota")
                    Quote.Add(Quota)
                    DB_AggiungiQuota(Quota, -1, Nothing)
                    AddCreatedPost(Quota)
                End If
            Case "Modifica", "Registra Modifica"
                If Not Controlladati() Then Exit Sub
                ' A change driven by the properties flow also skips recording its own step.
                If UndoRedoInCorso OrElse ProprietaInCorso Then
                    ' Modifica Quota (Redo/ProprietaInCorso) senza BeginRigo/Commit
                    DB_ModificaQuota(Quota, Nothing)
                Else
                    ' Modifica Quota (Normale) - Nuovo Sistema
                    BeginRigo("Modifica Quota")
                    ' The before-state must come from the Load snapshot because Quota has already
                    ' been edited in place. If the snapshot cannot be rebuilt, the current object,
                    ' which already holds the edits, is used instead.
                    If Not String.IsNullOrWhiteSpace(serAnte) Then
                        Dim oAnte = OggettoFromString(serAnte)
                        If oAnte IsNot Nothing Then AddModifiedAnte(oAnte) Else AddModifiedAnte(Quota)
                    Else
                        AddModifiedAnte(Quota)
                    End If
                    DB_ModificaQuota(Quota, Nothing)
                    AddModifiedPost(Quota)
                End If
            ' Delete does not run Controlladati, so invalid field text does not block removal.
            Case "Elimina", "Conferma Elimina"
                If UndoRedoInCorso Then
                    ' Elimina Quota (Redo) senza BeginRigo/Commit
                    Quote.Remove(Quota)
                    DB_EliminaQuota(Quota.ID, Nothing)
                Else
                    ' Elimina Quota (Normale) - Nuovo Sistema
                    BeginRigo("Elimina Quota")
                    If Not String.IsNullOrWhiteSpace(serAnte) Then
                        Dim oAnte = OggettoFromString(serAnte)
                        If oAnte IsNot Nothing Then AddDeletedAnte(oAnte) Else AddDeletedAnte(Quota)
                    Else
                        AddDeletedAnte(Quota)
                    End If
                    ' The deleted state is recorded before the object leaves the collection and
                    ' the database.
                    Quote.Remove(Quota)
                    DB_EliminaQuota(Quota.ID, Nothing)
                End If
            Case Else
                ' An unknown caption leaves the form open and datiModificati unchanged.
                MsgBox("Comando: " & Button1.Text & " sconosciuto." & vbLf & "Contattare DRAMEREL srl", vbInformation, Text)
                Exit Sub
        End Select
        ' Cleared so that FormClosing neither asks for confirmation nor reloads the object from
        ' the database.
        datiModificati = False
        Me.Close()

    End Sub

    Private Sub Button3_Click(sender As Object, e As EventArgs) Handles Button3.Click

        Dim colIniziale As Color
        colIniziale = Color.FromArgb(255, Button3.BackColor)
        ' Only a confirmed choice changes anything; the colour goes both to the button, which the
        ' preview reads, and to the object.
        If ColorDialog1.ShowDialog() = DialogResult.OK Then
            datiModificati = True
            Button3.BackColor = ColorDialog1.Color
            Quota.Colore = ColorDialog1.Color
            PictureBox1.Invalidate()
        End If

    End Sub

    ''' <summary>
    ''' Blank fields are first filled with defaults, then every field is checked and every error
    ''' gets its own message box, so the user sees all problems at once; the result is False if any
    ''' check failed.
    ''' </summary>
    Private Function Controlladati() As Boolean
        Dim Tutto0k As Boolean = True
        If TextBox1.Text = "" Then TextBox1.Text = "0"
        If TextBox2.Text = "" Then TextBox2.Text = "0"
        If TextBox3.Text = "" Then TextBox3.Text = "0"
        If TextBox4.Text = "" Then TextBox4.Text = "0"
        If TextBox5.Text = "" Then TextBox5.Text = "0"
        If TextBox6.Text = "" Then TextBox6.Text = "0"
        ' The default size is written with a comma decimal, matching the character
        ' TextBox_KeyPress produces.
        If TextBox8.Text = "" Then TextBox8.Text = "0,1"
        If TextBox9.Text = "" Then TextBox9.Text = "0"
        If Not IsNumeric(TextBox1.Text) Then
            MsgBox("X1 non è un numero valido", MsgBoxStyle.ApplicationModal, Button1.Text & " " & Text)
            Tutto0k = False
        End If
        If Not IsNumeric(TextBox2.Text) Then
            MsgBox("Y1 non è un numero valido", MsgBoxStyle.ApplicationModal, Button1.Text & " " & Text)
            Tutto0k = False
        End If

        If Not IsNumeric(TextBox3.Text) Then
            MsgBox("Z1 non è un numero valido", MsgBoxStyle.ApplicationModal, Button1.Text & " " & Text)
            Tutto0k = False
        End If

        If Not IsNumeric(TextBox4.Text) Then
            MsgBox("X2 non è un numero valido", MsgBoxStyle.ApplicationModal, Button1.Text & " " & Text)
            Tutto0k = False
        End If
        If Not IsNumeric(TextBox5.Text) Then
            MsgBox("Y2 non è un numero valido", MsgBoxStyle.ApplicationModal, Button1.Text & " " & Text)
            Tutto0k = False
        End If
        If Not IsNumeric(TextBox6.Text) Then
            MsgBox("Z2 non è un numero valido", MsgBoxStyle.ApplicationModal, Button1.Text & " " & Text)
            Tutto0k = False
        End If
        ' This checks the points already stored in Quota by TextBox_TextChanged, not the box text,
        ' so a box with invalid text is compared using its last valid value.
        If ModD3d25.Distanza(Quota.Punto1, Quota.Punto2) = 0 Then
            MsgBox("Punti coincidenti, Quota non visibile", MsgBoxStyle.ApplicationModal, Button1.Text & " " & Text)
            Tutto0k = False
        End If

        If Not IsNumeric(TextBox8.Text) Then
            MsgBox("Dimensione non è un numero valido", MsgBoxStyle.ApplicationModal, Button1.Text & " " & Text)
            Tutto0k = False
        End If

        If Not IsNumeric(TextBox9.Text) Then
            MsgBox("Angolo non è un numero valido", MsgBoxStyle.ApplicationModal, Button1.Text & " " & Text)
            Tutto0k = False
        End If


        Return Tutto0k
    End Function

    ''' <summary>
    ''' Any coordinate change re-reads all six boxes; a box that is not numeric leaves that
    ''' coordinate at its previous value.
    ''' </summary>
    Private Sub TextBox_TextChanged(sender As Object, e As EventArgs) Handles TextBox1.TextChanged, TextBox6.TextChanged, TextBox5.TextChanged, TextBox4.TextChanged, TextBox3.TextChanged, TextBox2.TextChanged
        datiModificati = True
        If IsNumeric(TextBox1.Text) Then Quota.Punto1.X = CDbl(TextBox1.Text)
        If IsNumeric(TextBox2.Text) Then Quota.Punto1.Y = CDbl(TextBox2.Text)
        If IsNumeric(TextBox3.Text) Then Quota.Punto1.Z = CDbl(TextBox3.Text)
        If IsNumeric(TextBox4.Text) Then Quota.Punto2.X = CDbl(TextBox4.Text)
        If IsNumeric(TextBox5.Text) Then Quota.Punto2.Y = CDbl(TextBox5.Text)
        If IsNumeric(TextBox6.Text) Then Quota.Punto2.Z = CDbl(TextBox6.Text)
        ' The live distance label uses the same distance the preview falls back to when no text is
        ' set.
        Dim dist As Single = CSng(ModD3d25.Distanza(Quota.Punto1, Quota.Punto2))
        Label16.Text = "Quota = " & dist.ToString("0.00")
        PictureBox1.Invalidate()

    End Sub

    Private Sub TextBox_KeyPress(sender As Object, e As KeyPressEventArgs) Handles TextBox1.KeyPress, TextBox6.KeyPress, TextBox5.KeyPress, TextBox4.KeyPress, TextBox3.KeyPress, TextBox2.KeyPress, TextBox7.KeyPress, TextBox8.KeyPress, TextBox9.KeyPress
        ' A typed period becomes a comma, so decimals are always entered with a comma; IsNumeric
        ' and CDbl then parse them using the current culture.
        If e.KeyChar = "."c Then e.KeyChar = ","c
    End Sub


    Private Sub FrmQuota_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' Ripristino Posizione
        If My.Settings.FrmOggetti_Left > 0 Then
            Me.Left = CInt(My.Settings.FrmOggetti_Left)
            Me.Top = CInt(My.Settings.FrmOggetti_Top)
        End If
        If IDQuota > -1 Then
            ' cerco se l'oggetto è già nella collection in modo da visualizzare tutte le sue modifiche
            Quota = Quote.FirstOrDefault(Function(o) o.ID = IDQuota)
            ' se non trovata oggetto nella collection, lo leggo dal DB
            If Quota Is Nothing Then
                ' An object read from the database is also added to Quote, so later edits and the
                ' FormClosing restore act on the collection's instance.
                Quota = DB_LeggiQuota(IDQuota, Nothing)
                If Quota IsNot Nothing Then
                    ' necessario aggiungere oggetto nella collection
                    Quote.Add(Quota)
                End If
            End If
            ' The snapshot is taken before MostraDatiQuota, so it holds the state before any edit
            ' made in this form.
            serAnte = OggettoToString(Quota)
            Me.Text &= " #" & IDQuota.ToString
        Else
            Quota = New TORSALIN.Quota
            serAnte = ""
            Me.Text &= " #New"
        End If
        If Quota IsNot Nothing Then
            MostraDatiQuota()
        End If
        ' Reset because filling the boxes in MostraDatiQuota fires the TextChanged handlers, which
        ' set the flag.
        datiModificati = False
        TextBox1.Select()
    End Sub

    ''' <summary>
    ''' Coordinates and size are shown with three decimals; the TextChanged handlers then write
    ''' these rounded values back into the object.
    ''' </summary>
    Private Sub MostraDatiQuota()
        TextBox1.Text = Quota.Punto1.X.ToString("0.000")
        TextBox2.Text = Quota.Punto1.Y.ToString("0.000")
        TextBox3.Text = Quota.Punto1.Z.ToString("0.000")
        TextBox4.Text = Quota.Punto2.X.ToString("0.000")
        TextBox5.Text = Quota.Punto2.Y.ToString("0.000")
        TextBox6.Text = Quota.Punto2.Z.ToString("0.000")

        TextBox7.Text = Quota.TestoQuota

        TextBox8.Text = Quota.Dimensione.ToString("0.000")
        TextBox9.Text = CStr(Quota.Angolo)

        Select Case Quota.Stile
            Case "Freccia Chiusa"
                TSstile.Image = FrecciaChiusaToolStripMenuItem.Image
                TSstile.Text = "Fc "
            Case "Freccia Aperta"
                TSstile.Image = FrecciaApertaToolStripMenuItem.Image
                TSstile.Text = "Fa "
            Case "Anello"
                TSstile.Image = AnelloToolStripMenuItem.Image
                TSstile.Text = "A  "
            Case Else
                ' "Obliquo"
                TSstile.Image = ObliquoToolStripMenuItem.Image
                TSstile.Text = "O  "
        End Select

        Button3.BackColor = Quota.Colore
        ' The font is placed on PictureBox1 so the font dialog opens with it preselected.
        PictureBox1.Font = Quota.Carattere
    End Sub

    Private Sub FrmQuota_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing

        ' On No, e.Cancel keeps the form open and the settings below are not saved.
        If datiModificati Then
            If MsgBox("Attenzione!" & vbCrLf &
                      "I dati inseriti non sono stati registrati" & vbCrLf &
                      "Confermare l'uscita senza salvare?", MsgBoxStyle.YesNo Or MsgBoxStyle.Question Or MsgBoxStyle.Critical) = MsgBoxResult.No Then
                e.Cancel = True
                Exit Sub
            Else
                ' Integrità: se l'utente sceglie di uscire senza salvare, 
                '  rinfreschiamo l'oggetto corrente dentro la collection
                ' con i dati persistiti sul DB.
                If IDQuota > -1 Then
                    Dim original = DB_LeggiQuota(IDQuota, Nothing)
                    If original IsNot Nothing Then
                        With Quota
                            .Punto1 = original.Punto1
                            .Punto2 = original.Punto2
                            .Colore = original.Colore
                            .Stile = original.Stile
                            .TestoQuota = original.TestoQuota
                            .Carattere = original.Carattere
                            .Dimensione = original.Dimensione
                            .Angolo = original.Angolo
                        End With
                    Else
                        MsgBox("Attenzione!" & vbCrLf &
                               "La Quota specificata non esiste nel database." & vbCrLf &
                               "Si consiglia di chiudere e riaprire il file.", MsgBoxStyle.Critical, "Database Corrupted")
                    End If
                End If
            End If
        End If
        'Salvo la posizione della maschera che devo ricordare
        My.Settings.FrmOggetti_Left = Me.Left
        My.Settings.FrmOggetti_Top = Me.Top
        My.Settings.Save()

        ' Clears the program's active object reference each time the form closes.
        OggettoAttivo = Nothing

    End Sub

    ''' <summary>
    ''' Cancels by closing; FormClosing handles the unsaved-changes prompt and the restore.
    ''' </summary>
    Private Sub Button2_Click(sender As Object, e As EventArgs) Handles Button2.Click
        Me.Close()
    End Sub

    Private Sub TextBox7_TextChanged(sender As Object, e As EventArgs) Handles TextBox7.TextChanged
        ' Any text is accepted, and empty text makes the preview show the measured distance.
        Quota.TestoQuota = TextBox7.Text
        datiModificati = True
        PictureBox1.Invalidate()
    End Sub

    Private Sub TextBox8_TextChanged(sender As Object, e As EventArgs) Handles TextBox8.TextChanged
        ' Non-numeric input is ignored, keeping the last valid size; Controlladati checks the text
        ' again on save.
        If IsNumeric(TextBox8.Text) Then
            datiModificati = True
            Quota.Dimensione = CSng(TextBox8.Text)
            PictureBox1.Invalidate()
        End If
    End Sub

    ''' <summary>
    ''' Same rule as the size box: only numeric input reaches Quota.Angolo and triggers a repaint.
    ''' </summary>
    Private Sub TextBox9_TextChanged(sender As Object, e As EventArgs) Handles TextBox9.TextChanged
        If IsNumeric(TextBox9.Text) Then
            datiModificati = True
            Quota.Angolo = CSng(TextBox9.Text)
            PictureBox1.Invalidate()
        End If
    End Sub

    Private Sub BtnCarattere_Click(sender As Object, e As EventArgs) Handles BtnCarattere.Click
        FontDialog1.Font = PictureBox1.Font
        ' The dialog result is not checked. After Cancel, FontDialog1.Font still holds the font
        ' assigned just above, so the object gets the preview font and is marked modified.
        FontDialog1.ShowDialog()
        PictureBox1.Font = FontDialog1.Font
        txtCarattere.Text = FontDialog1.Font.Name & "; " & FontDialog1.Font.Size & " pt; " & FontDialog1.Font.Style.ToString

        ' The object keeps the dialog's Font instance, which is why DisegnaQuota never disposes
        ' Quota.Carattere.
        Quota.Carattere = FontDialog1.Font

        PictureBox1.Invalidate()
        datiModificati = True
    End Sub

    ''' <summary>
    ''' Each style handler writes the exact string that DisegnaQuota and MostraDatiQuota match, so
    ''' the spellings must stay identical in all three places.
    ''' </summary>
    Private Sub FrecciaChiusaToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles FrecciaChiusaToolStripMenuItem.Click
        Quota.Stile = "Freccia Chiusa"
        TSstile.Image = FrecciaChiusaToolStripMenuItem.Image
        TSstile.Text = "Fc "
        PictureBox1.Invalidate()
        datiModificati = True
    End Sub

    ''' <summary>
    ''' Open arrow: same update pattern as the closed arrow, with the "Fa " label.
    ''' </summary>
    Private Sub FrecciaApertaToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles FrecciaApertaToolStripMenuItem.Click
        Quota.Stile = "Freccia Aperta"
        TSstile.Image = FrecciaApertaToolStripMenuItem.Image
        TSstile.Text = "Fa "
        PictureBox1.Invalidate()
        datiModificati = True
    End Sub

    ''' <summary>
    ''' Ring style: stores "Anello", which the preview draws as filled dots.
    ''' </summary>
    Private Sub AnelloToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles AnelloToolStripMenuItem.Click
        Quota.Stile = "Anello"
        TSstile.Image = AnelloToolStripMenuItem.Image
        TSstile.Text = "A  "
        PictureBox1.Invalidate()
        datiModificati = True
    End Sub

    ''' <summary>
    ''' Oblique style: stores "Obliquo", which gets the same drawing as an unknown style.
    ''' </summary>
    Private Sub ObliquoToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles ObliquoToolStripMenuItem.Click
        Quota.Stile = "Obliquo"
        TSstile.Image = ObliquoToolStripMenuItem.Image
        TSstile.Text = "O  "
        PictureBox1.Invalidate()
        datiModificati = True
    End Sub

End Class

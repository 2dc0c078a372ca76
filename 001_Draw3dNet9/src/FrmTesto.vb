' A Windows Forms editor for one TORSALIN.Testo that shows a live 3D preview of it. Load either
' picks the text whose ID matches IDTesto from ModD3d25.Testi or creates a new one, then fills the
' controls and sets up the DrawContext view. Each control handler writes its value straight into
' Testo and invalidates PicTesto, whose Paint handler redraws the preview. Button1 commits the
' edit to the list, the database and the undo history. FormClosing either copies the stored values
' back or logs a cancelled command, and it always saves the window position.
Imports TORSALIN

Public Class FrmTesto

    ''' <summary>
    ''' -1 marks a new text; any other value must be set before Load, which looks up that ID in
    ''' ModD3d25.Testi.
    ''' </summary>
    Public IDTesto As Integer = -1

    ''' <summary>
    ''' The object being edited; every control handler writes into it immediately, not on
    ''' confirmation.
    ''' </summary>
    Dim Testo As New TORSALIN.Testo
    ''' <summary>
    ''' Set by each control handler and cleared after Load and after a successful commit;
    ''' FormClosing asks for confirmation only while it is True.
    ''' </summary>
    Dim datiModificati As Boolean = False
    ''' <summary>
    ''' Camera, zoom and grid settings for the preview; Output stays Nothing until Paint hands it
    ''' the Graphics to draw on.
    ''' </summary>
    Dim DC As New DrawContext

    ''' <summary>
    ''' Serialized state of the existing text taken at Load, before any edit, and used as the
    ''' "before" image when recording undo; empty for a new text.
    ''' </summary>
    Dim serAnte As String = ""

    Private Sub Button2_Click(sender As Object, e As EventArgs) Handles Button2.Click
        Me.Close()
    End Sub

    Private Sub FrmTesto_Load(sender As System.Object, e As System.EventArgs) Handles MyBase.Load

        ' The saved position is reused only once a positive Left has been stored, so the first
        ' opening keeps the default placement.
        If My.Settings.FrmOggetti_Left > 0 Then
            Me.Left = My.Settings.FrmOggetti_Left
            Me.Top = My.Settings.FrmOggetti_Top
        End If

        If IDTesto > -1 Then
            Testo = ModD3d25.Testi.FirstOrDefault(Function(o) o.ID = IDTesto)
            Me.Text = Me.Text & " #" & IDTesto.ToString

            serAnte = OggettoToString(Testo)
        Else
            Testo = New TORSALIN.Testo

            Me.Text = Me.Text & " #New"

            serAnte = ""
        End If

        ' This must run before the view is centred, because for a new text it moves
        ' Testo.Posizione to the command point through the TextBox1-3 handlers.
        MostraDatiTesto()

        With DC
            .Output = Nothing

            .area = PicTesto.Size

            .percZoom = 200
            ' punto di vista
            .xMouse = -10
            .yMouse = -10
            .angRotX = 300
            .angRotY = 0
            .angRotZ = 30

            ' griglia
            .passoGrid = My.Settings.passoGrid
            .zGrid = My.Settings.zGrid
            .xGridMin = My.Settings.xGridMin
            .yGridMin = My.Settings.yGridMin
            .xGridMax = My.Settings.xGridMax
            .yGridMax = My.Settings.yGridMax

            .DisAssi = My.Settings.DisAssi
        End With

        ' sposta il centro dello schermo nel punto centrale dell'oggetto
        Dim ptCentrale As Point3D = Ruota3Dglobale(Testo.Posizione, DC)

        ' Puts the rotated text position at the centre of the picture box; the Y offset is added
        ' because screen Y grows downward, e.g. width 400, rotated X 2, zoom 200 gives X0 = 200 -
        ' 400 = -200.
        DC.X0 = 0.5 * PicTesto.Width - ptCentrale.X * DC.percZoom
        DC.Y0 = 0.5 * PicTesto.Height + ptCentrale.Y * DC.percZoom

        ' Filling the controls above fired their TextChanged handlers and set the flag, so it is
        ' cleared to report only user edits.
        datiModificati = False

        TextBox9.Select()

    End Sub


    Private Sub MostraDatiTesto()

        ' A new text opened from the "Disegna Testo" command shows the clicked point to three
        ' decimals; the TextChanged handlers then copy it into Testo.Posizione.
        If Me.IDTesto = "-1" And ComandoDisegno.Descr = "Disegna Testo" Then

            TextBox1.Text = ComandoDisegno.Punto1.X.ToString("0.###")
            TextBox2.Text = ComandoDisegno.Punto1.Y.ToString("0.###")
            TextBox3.Text = ComandoDisegno.Punto1.Z.ToString("0.###")

        Else
            TextBox1.Text = Testo.Posizione.X.ToString("0.######")
            TextBox2.Text = Testo.Posizione.Y.ToString("0.######")
            TextBox3.Text = Testo.Posizione.Z.ToString("0.######")

        End If

        ' Zero line length or line spacing is shown as an empty box, and TextBox4/5 turn an empty
        ' box back into 0.
        TextBox4.Text = If(Testo.nCarRiga <> 0, Testo.nCarRiga.ToString("0.######"), "")
        TextBox5.Text = If(Testo.Interlinea <> 0, Testo.Interlinea.ToString("0.######"), "")

        TextBox6.Text = Testo.Alfa.ToString("0.######")
        TextBox7.Text = Testo.Beta.ToString("0.######")
        TextBox8.Text = Testo.Gamma.ToString("0.######")

        TextBox9.Text = Testo.Contenuto

        Me.Button3.BackColor = Testo.Colore
        CheckBox1.Checked = Testo.SfondoOpaco
        Me.Button4.BackColor = Testo.ColoreSfondo

        lblCarattere.Font = Testo.Carattere
        txtCarattere.Text = Testo.Carattere.Name & "; " & Testo.Carattere.Size & " pt; " & Testo.Carattere.Style.ToString

    End Sub

    Private Sub Button4_Click(sender As Object, e As EventArgs) Handles Button4.Click

        ' The dialog opens on the current colour; cancelling it leaves the text and the flag
        ' unchanged.
        ColorDialog1.Color = Button4.BackColor
        ColorDialog1.FullOpen = True

        If ColorDialog1.ShowDialog() = DialogResult.OK Then
            Testo.ColoreSfondo = ColorDialog1.Color

            Me.Button4.BackColor = Testo.ColoreSfondo

            ' forza il ridisegno
            PicTesto.Invalidate()

            datiModificati = True
        End If

    End Sub

    Private Sub Button1_Click(sender As System.Object, e As System.EventArgs) Handles Button1.Click

        ' The button caption chooses the action; an unknown caption shows a message and returns
        ' before the flag is cleared, so the form stays open.
        Select Case Me.Button1.Text
            Case "Registra", "Inserisci", "Aggiungi"
                ' During undo/redo the object is only applied to the list and database, with no
                ' new history step; otherwise the change is wrapped in a step named for the
                ' action.
                If UndoRedoInCorso Then
                    Testi.Add(Testo)
                    DB_AggiungiTesto(Testo, -1, Nothing)
                Else
                    BeginRigo("Aggiungi Testo")
                    Testi.Add(Testo)
                    DB_AggiungiTesto(Testo, -1, Nothing)
                    AddCreatedPost(Testo)
                End If

            Case "Modifica", "Registra Modifica"
                ' For updates, ProprietaInCorso also skips the history step, in the same way as
                ' undo/redo.
                If UndoRedoInCorso OrElse ProprietaInCorso Then
                    DB_ModificaTesto(Testo, Nothing)
                Else
                    BeginRigo("Modifica Testo")
                    ' se serAnte è valorizzato lo uso altrimenti partendo da Testo visto che ho già modificato le proprietà 
                    ' non posso mettere in "Ante" il valore modificato e quindi persro il valore originale durante l'undo
                    If Not String.IsNullOrWhiteSpace(serAnte) Then
                        Dim obj = OggettoFromString(serAnte)
                        If obj IsNot Nothing Then
                            AddModifiedAnte(obj)
                        Else
                            AddModifiedAnte(Testo)
                        End If
                    Else
                        AddModifiedAnte(Testo)
                    End If

                    DB_ModificaTesto(Testo, Nothing)
                    AddModifiedPost(Testo)

                End If

            Case "Elimina", "Conferma Elimina"
                If UndoRedoInCorso Then
                    Testi.Remove(Testo)
                    ' The database row is removed by IDTesto, not by the object, so IDTesto must
                    ' match the text loaded in Load.
                    DB_EliminaTesto(IDTesto, Nothing)
                Else
                    BeginRigo("Elimina Testo")
                    ' se serAnte è valorizzato lo uso altrimenti partendo da Testo visto che ho già modificato le proprietà 
                    ' non posso mettere in "Ante" il valore modificato e quindi persro il valore originale durante l'undo
                    If Not String.IsNullOrWhiteSpace(serAnte) Then
                        Dim obj = OggettoFromString(serAnte)
                        If obj IsNot Nothing Then
                            AddDeletedAnte(obj)
                        Else
                            AddDeletedAnte(Testo)
                        End If
                    Else
                        AddDeletedAnte(Testo)
                    End If

                    Testi.Remove(Testo)
                    DB_EliminaTesto(IDTesto, Nothing)

                End If

            Case Else
                MsgBox("Comando: " & Me.Button1.Text & " sconosciuto." & vbLf & "Contattare DRAMEREL srl", MsgBoxStyle.Information, Me.Text)
                Exit Sub
        End Select

        ' Clearing the flag first keeps FormClosing from asking about unsaved data right after a
        ' commit.
        datiModificati = False
        Me.Close()

    End Sub

#Region "visualizzazione 3D"

    Private Sub PicTesto_MouseDown(sender As Object, e As MouseEventArgs) Handles PicTesto.MouseDown
        If e.Button = MouseButtons.Left Then
            DC.isDragging = True
            DC.lastMousePos = e.Location
        End If
    End Sub


    Private Sub PicTesto_MouseMove(sender As Object, e As MouseEventArgs) Handles PicTesto.MouseMove
        If DC.isDragging Then
            ' Each pixel of drag turns the view by half a degree: 20 pixels to the right add 10
            ' degrees to angRotY.
            Dim dx As Integer = e.X - DC.lastMousePos.X
            Dim dy As Integer = e.Y - DC.lastMousePos.Y
            DC.angRotY += dx * 0.5F
            DC.angRotX += dy * 0.5F
            ' Adding 360 before Mod folds a small negative angle into 0-360, e.g. -10 becomes 350
            ' and 370 becomes 10.
            DC.angRotX = (DC.angRotX + 360) Mod 360
            DC.angRotY = (DC.angRotY + 360) Mod 360
            DC.angRotZ = (DC.angRotZ + 360) Mod 360
            DC.lastMousePos = e.Location
            PicTesto.Invalidate()
        End If
    End Sub

    Private Sub PicTesto_MouseUp(sender As Object, e As MouseEventArgs) Handles PicTesto.MouseUp
        If e.Button = MouseButtons.Left Then
            DC.isDragging = False
        End If
    End Sub


    Private Sub PicTesto_MouseWheel(sender As System.Object, e As System.Windows.Forms.MouseEventArgs) Handles PicTesto.MouseWheel
        ' The old zoom is kept so the offset can be scaled by the ratio between the new and old
        ' zoom.
        Dim percZoomOriginale As Double = DC.percZoom

        ' Converti le coordinate del mouse in coordinate logiche
        Dim logicalMouseX As Double = e.X - DC.X0
        Dim logicalMouseY As Double = DC.Y0 - e.Y

        ' Modifica il fattore di zoom in base alla direzione dello scroll
        If e.Delta > 0 Then
            DC.percZoom *= 1.1F
        Else
            DC.percZoom *= 0.9F
        End If

        ' Limita lo zoom tra percZoomMin e 100000
        If DC.percZoom <= percZoomMin Then
            Beep()
            DC.percZoom = percZoomMin
        End If
        If DC.percZoom > 100000 Then
            Beep()
            DC.percZoom = 100000
        End If

        ' Regola l'offset per mantenere il punto sotto il mouse fermo
        DC.X0 = e.X - logicalMouseX * (DC.percZoom / percZoomOriginale)
        DC.Y0 = e.Y + logicalMouseY * (DC.percZoom / percZoomOriginale)

        ' Ridisegna la finestra
        PicTesto.Invalidate()

    End Sub

    Private Sub PicTesto_Paint(sender As System.Object, e As System.Windows.Forms.PaintEventArgs) Handles PicTesto.Paint

        DC.Output = e.Graphics

        ' The background is cleared only while there is text content, which matches the grid and
        ' text drawing in DisegnaTestoInAnteprima.
        If TextBox9.Text <> "" Then

            e.Graphics.Clear(My.Settings.ColoreSfondo)

        End If

        DisegnaTestoInAnteprima()

    End Sub

#End Region

    Private Sub TextBox_KeyPress(sender As Object, e As KeyPressEventArgs) Handles TextBox1.KeyPress, TextBox2.KeyPress, TextBox3.KeyPress,
      TextBox4.KeyPress, TextBox5.KeyPress, TextBox6.KeyPress, TextBox7.KeyPress, TextBox8.KeyPress

        ' Verifica se il tasto premuto è il punto
        If e.KeyChar = "."c Then
            ' Sostituisci il punto con la virgola
            e.KeyChar = ","c
        End If

    End Sub

    Private Sub TextBox1_TextChanged(sender As Object, e As EventArgs) Handles TextBox1.TextChanged
        ' Text that is not numeric, such as a lone "-" typed halfway through, is ignored, so Testo
        ' keeps the last valid value.
        If IsNumeric(TextBox1.Text) Then
            Testo.Posizione.X = CDbl(TextBox1.Text)
            PicTesto.Invalidate()
            datiModificati = True
        End If
    End Sub

    Private Sub TextBox2_TextChanged(sender As Object, e As EventArgs) Handles TextBox2.TextChanged
        If IsNumeric(TextBox2.Text) Then
            Testo.Posizione.Y = CDbl(TextBox2.Text)
            PicTesto.Invalidate()
            datiModificati = True
        End If
    End Sub

    Private Sub TextBox3_TextChanged(sender As Object, e As EventArgs) Handles TextBox3.TextChanged
        If IsNumeric(TextBox3.Text) Then
            Testo.Posizione.Z = CDbl(TextBox3.Text)
            PicTesto.Invalidate()
            datiModificati = True
        End If
    End Sub

    Private Sub TextBox4_TextChanged(sender As Object, e As EventArgs) Handles TextBox4.TextChanged
        If IsNumeric(TextBox4.Text) Then
            ' Unlike the position and angle boxes, non-numeric text resets this field to 0, and
            ' the form counts as modified in both cases; CInt rounds a fractional entry to a whole
            ' number.
            Testo.nCarRiga = CInt(TextBox4.Text)
        Else
            Testo.nCarRiga = 0
        End If

        PicTesto.Invalidate()
        datiModificati = True
    End Sub

    Private Sub TextBox5_TextChanged(sender As Object, e As EventArgs) Handles TextBox5.TextChanged
        If IsNumeric(TextBox5.Text) Then
            ' An empty or non-numeric line spacing is stored as 0, which MostraDatiTesto shows as
            ' an empty box.
            Testo.Interlinea = CSng(TextBox5.Text)
        Else
            Testo.Interlinea = 0
        End If

        PicTesto.Invalidate()
        datiModificati = True
    End Sub

    Private Sub TextBox6_TextChanged(sender As Object, e As EventArgs) Handles TextBox6.TextChanged
        If IsNumeric(TextBox6.Text) Then
            Testo.Alfa = CSng(TextBox6.Text)
            PicTesto.Invalidate()
            datiModificati = True
        End If
    End Sub

    Private Sub TextBox7_TextChanged(sender As Object, e As EventArgs) Handles TextBox7.TextChanged
        If IsNumeric(TextBox7.Text) Then
            Testo.Beta = CSng(TextBox7.Text)
            PicTesto.Invalidate()
            datiModificati = True
        End If
    End Sub

    Private Sub TextBox8_TextChanged(sender As Object, e As EventArgs) Handles TextBox8.TextChanged
        If IsNumeric(TextBox8.Text) Then
            Testo.Gamma = CSng(TextBox8.Text)
            PicTesto.Invalidate()
            datiModificati = True
        End If
    End Sub

    Private Sub Button3_Click(sender As Object, e As EventArgs) Handles Button3.Click
        ColorDialog1.Color = Me.Button3.BackColor
        ColorDialog1.FullOpen = True

        If ColorDialog1.ShowDialog() = DialogResult.OK Then

            Testo.Colore = ColorDialog1.Color

            Me.Button3.BackColor = Testo.Colore

            ' forza il ridisegno
            PicTesto.Invalidate()

            datiModificati = True

        End If

    End Sub

    Private Sub DisegnaTestoInAnteprima()

        ' The grid and the text are drawn only when content exists; the axes, position label and
        ' guide line below are drawn in every case.
        If TextBox9.Text <> "" Then

            ' disegna la griglia e gli assi
            DisegnaGrigliaPianoZ(DC)
            DisegnaTesto(Testo, DC, False)

        End If

        Dim ptAnaliziOrig As New Point3D(0, 0, 0)

        If DC.DisAssi Then DisegnaAssi(ptAnaliziOrig, 3, DC)

        ' visualizza la posizione dell'oggetto
        Dim pt0Testo As Point3D = Testo.Posizione

        Dim prt As PointF = Proietta(Ruota3Dglobale(Testo.Posizione, DC), DC)

        prt.X = prt.X - 85
        Using fnt As New System.Drawing.Font("Arial", 8)
            DC.Output.DrawString("Posizione", fnt, Brushes.Black, prt)
            prt.Y = prt.Y + 10
            DC.Output.DrawString("(" & Format(pt0Testo.X, "0.00") & ";" &
                                 Format(pt0Testo.Y, "0.00") & ";" &
                                 Format(pt0Testo.Z, "0.00") & ")", fnt, Brushes.Black, prt)
        End Using

        ' visualizza la proiezione a terra
        Dim prtInizTerra As PointF = Proietta(Ruota3Dglobale(ptAnaliziOrig, DC), DC)
        ' A light grey line joins the projected world origin to the text position, which marks
        ' where the text sits.
        Dim ptFin As PointF = Proietta(Ruota3Dglobale(Testo.Posizione, DC), DC)

        DC.Output.DrawLine(Pens.LightGray, prtInizTerra, ptFin)

        ' The marker dot grows with zoom: radius 0.5 * 200 / 100 = 1 pixel at the default zoom of
        ' 200.
        Dim r As Single = 0.5 * DC.percZoom / 100
        DC.Output.FillEllipse(Brushes.Black, ptFin.X - r, ptFin.Y - r, 2 * r, 2 * r)
    End Sub

    Private Sub FrmTesto_FormClosing(sender As Object, e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        ' Sotto Mono il DialogResult OK del pulsante di registrazione chiude la scheda (FormClosing)
        ' prima del suo Click: chi registra non deve sentirsi chiedere di uscire senza salvare.
        If datiModificati AndAlso DialogResult <> DialogResult.OK Then
            If MsgBox("Attenzione!" & vbCrLf & _
                      "I dati inseriti non sono stati registrati" & vbCrLf & _
                      "Confermare l'uscita senza salvare?", 52, Nothing) = vbNo Then
                ' Only a No answer cancels the close; returning here also skips saving the window
                ' position.
                e.Cancel = True
                Exit Sub
            Else
                ' Because edits went straight into the shared object, discarding them means
                ' reloading the stored row and copying every edited property back.
                If IDTesto > -1 Then
                    ' ripristina le caratteristiche originali
                    Dim testoLetto = DB_LeggiTesto(IDTesto, Nothing)
                    If testoLetto IsNot Nothing Then
                        With Testo
                            .Posizione = testoLetto.Posizione
                            .nCarRiga = testoLetto.nCarRiga
                            .Interlinea = testoLetto.Interlinea
                            .Alfa = testoLetto.Alfa
                            .Beta = testoLetto.Beta
                            .Gamma = testoLetto.Gamma
                            .Colore = testoLetto.Colore
                            .Carattere = testoLetto.Carattere
                            .Contenuto = testoLetto.Contenuto
                            .ColoreSfondo = testoLetto.ColoreSfondo
                            .SfondoOpaco = testoLetto.SfondoOpaco
                        End With
                    Else
                        MsgBox("Attenzione!" & vbCrLf & "Il Testo specificato non esiste nel database." & vbCrLf & "Si consiglia di chiudere e riaprire il file.", MsgBoxStyle.Critical + MsgBoxStyle.OkOnly, "Database Corrupted")
                    End If
                Else
                    ' A discarded new text adds a cancellation line to the command history, but
                    ' only when it came from the "Disegna Testo" command.
                    If ComandoDisegno.Descr = "Disegna Testo" Then
                        ScriviComandoStorico(Space(15) & "Comando Annullato" & vbCr, Nothing)
                    End If
                End If
            End If
        End If

        ' The position is stored under the FrmOggetti keys that Load reads back.
        My.Settings.FrmOggetti_Left = Me.Left
        My.Settings.FrmOggetti_Top = Me.Top
        My.Settings.Save()

        ' Clearing the active object happens on every close that is not cancelled.
        ModD3d25.OggettoAttivo = Nothing

    End Sub


    Private Sub TextBox9_TextChanged(sender As Object, e As EventArgs) Handles TextBox9.TextChanged

        ' An empty content is stored too, and it hides the grid and the text in the preview.
        Testo.Contenuto = TextBox9.Text

        PicTesto.Invalidate()
        datiModificati = True

    End Sub

    Private Sub BtnCarattere_Click(sender As Object, e As EventArgs) Handles BtnCarattere.Click

        ' The dialog opens on the current font; the font it holds when it closes is copied to the
        ' label, the caption and Testo.
        Me.FontDialog1.Font = lblCarattere.Font

        Me.FontDialog1.ShowDialog()

        lblCarattere.Font = Me.FontDialog1.Font
        txtCarattere.Text = Me.FontDialog1.Font.Name & "; " & Me.FontDialog1.Font.Size & " pt; " & Me.FontDialog1.Font.Style.ToString

        Testo.Carattere = Me.FontDialog1.Font

        PicTesto.Invalidate()
        datiModificati = True

    End Sub

    Private Sub CheckBox1_CheckedChanged(sender As Object, e As EventArgs) Handles CheckBox1.CheckedChanged

        Testo.SfondoOpaco = Me.CheckBox1.Checked

        ' The background colour can be picked only while the opaque background is checked.
        Me.Button4.Enabled = CheckBox1.Checked

        PicTesto.Invalidate()
        datiModificati = True

    End Sub

End Class

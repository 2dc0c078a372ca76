' A WinForms dialog that creates, modifies or deletes one arc, defined by a start point, an end
' point and a centre, plus line type, colour and thickness and a fill mode that can reference an
' image with scale, angle and layout. Load either fetches the arc with IDArco from Archi and
' snapshots it as text, or starts a new Arco. The text-box and button handlers then write each
' valid value straight into Arco and repaint the preview. Button1's caption picks add, modify or
' delete. Outside undo/redo, Button1 wraps the change in BeginRigo with before and after records
' built from the snapshot. The datiModificati flag decides whether closing asks to discard, and
' discarding an existing arc reloads its stored values through DB_LeggiArco.
Imports TORSALIN

Public Class FrmArco
    ''' <summary>
    ''' A value of -1 means a new arc. A value above -1 selects the arc in Load and is the key
    ''' passed to DB_EliminaArco and DB_LeggiArco.
    ''' </summary>
    Public IDArco As Integer = -1

    Private Arco As New Arco
    ''' <summary>
    ''' Set by every edit handler and cleared at the end of Load and after a completed Button1
    ''' command. When it is True on a close without DialogResult.OK, the user must confirm
    ''' discarding.
    ''' </summary>
    Private datiModificati As Boolean = False

    Private DC As New DrawContext
    ''' <summary>
    ''' Text form of the arc as it was when the form opened, made by OggettoToString; it stays empty
    ''' for a new arc. Button1 rebuilds the pre-change object from it for the undo records.
    ''' </summary>
    Private serAnte As String = ""

    Private Sub FrmArco_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' A stored Left of 0 or less counts as never saved, so the default placement is kept.
        If My.Settings.FrmOggetti_Left > 0 Then
            Me.Left = My.Settings.FrmOggetti_Left
            Me.Top = My.Settings.FrmOggetti_Top
        End If

        ' The image settings panel sits exactly over Panel3 and stays hidden until the image fill
        ' button opens it.
        PanelImmagine.Left = Panel3.Left
        PanelImmagine.Top = Panel3.Top
        PanelImmagine.Visible = False

        '==================================================================
        With DC
            ' Output stays Nothing until Paint assigns its Graphics. The origin is placed at 40%
            ' of the width and 80% of the height, so a 300x200 picture box gives X0 = 120 and Y0 =
            ' 160. Zoom and rotation are fixed, while the grid and the axes switch come from
            ' settings.
            .Output = Nothing
            .area = PicArco.Size
            .X0 = 0.4 * PicArco.Width
            .Y0 = 0.8 * PicArco.Height

            .percZoom = 30
            .xMouse = -10
            .yMouse = -10
            .angRotX = 300
            .angRotY = 0
            .angRotZ = 30
            .passoGrid = My.Settings.passoGrid
            .zGrid = My.Settings.zGrid

            .xGridMin = My.Settings.xGridMin
            .yGridMin = My.Settings.yGridMin
            .xGridMax = My.Settings.xGridMax
            .yGridMax = My.Settings.yGridMax

            .DisAssi = My.Settings.DisAssi
        End With

        If IDArco > -1 Then
            'editing
            Arco = Archi.FirstOrDefault(Function(o) o.ID = IDArco)
            Me.Text = Me.Text & " #" & IDArco.ToString
            ' The snapshot is taken before MostraDatiArco, whose text-box writes trigger handlers
            ' that change Arco.
            serAnte = OggettoToString(Arco)
        Else
            Arco = New Arco
            Me.Text = Me.Text & " #" & "New"
            serAnte = ""
        End If

        ' Filling the text boxes fires their TextChanged handlers, which write the same values
        ' back and set datiModificati. ImpostaCampitura also sets the flag, which is why it is
        ' reset right after.
        MostraDatiArco()

        datiModificati = False
        TextBox1.Select()
    End Sub



    Private Sub MostraDatiArco()
        ' The "0.######" format gives up to six decimals with no trailing zeros, so 2.5 shows as
        ' "2.5" and 3 as "3", using the current culture's decimal separator.
        TextBox1.Text = Arco.PuntoInizio.X.ToString("0.######")
        TextBox2.Text = Arco.PuntoInizio.Y.ToString("0.######")
        TextBox3.Text = Arco.PuntoInizio.Z.ToString("0.######")
        TextBox4.Text = Arco.PuntoFine.X.ToString("0.######")
        TextBox5.Text = Arco.PuntoFine.Y.ToString("0.######")
        TextBox6.Text = Arco.PuntoFine.Z.ToString("0.######")
        TextBox7.Text = Arco.Centro.X.ToString("0.######")
        TextBox8.Text = Arco.Centro.Y.ToString("0.######")
        TextBox9.Text = Arco.Centro.Z.ToString("0.######")
        CBtipoLin.Text = Arco.TipoLinea
        Button3.BackColor = Arco.ColoreLinea

        TextBox10.Text = Arco.SpessoreLinea
        Button4.BackColor = Arco.ColoreRiempimento

        ImpostaCampitura(Arco.Campitura)

    End Sub
    '*******************************************************************************
    Private Sub ImpostaCampitura(ByVal Tipo As String)
        'Trasparente,Semitrasparente,Opaco,Immagine
        ToolStripButton1.Checked = False
        ToolStripButton2.Checked = False
        ToolStripButton3.Checked = False
        ToolStripButton4.Checked = False

        ' Any value other than the three named modes, including "Immagine" and an empty string,
        ' checks the image button.
        Select Case Tipo
            Case "Trasparente"
                ToolStripButton1.Checked = True
            Case "Semitrasparente"
                ToolStripButton2.Checked = True
            Case "Opaco"
                ToolStripButton3.Checked = True
            Case Else
                ToolStripButton4.Checked = True

        End Select


        ' Only the image mode shows its parameter string in brackets, in the form
        ' file;scaleX;scaleY;angle;layout.
        If Tipo = "Immagine" Then
            TxtCampituraOggetti.Text = Tipo & " (" & Arco.Immagine & ")"
        Else
            TxtCampituraOggetti.Text = Tipo
        End If

        ' Writing the mode back into Arco marks the data as modified, even when the call comes
        ' from Load.
        Arco.Campitura = Tipo
        datiModificati = True

        PicArco.Invalidate()

        ' The label warns that with no line type and a transparent fill the arc would draw
        ' nothing. CBtipoLin_SelectedIndexChanged repeats the same check.
        If Arco.TipoLinea = "" And Arco.Campitura = "Trasparente" Then
            lblMsgArcoInvisibile.Visible = True
        Else
            lblMsgArcoInvisibile.Visible = False
        End If
    End Sub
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
        ' The flag is set as soon as the panel opens, even if it is later left without pressing
        ' Apply.
        datiModificati = True

        Dim sParam(-1) As String, s As String
        s = Arco.Immagine

        If String.IsNullOrEmpty(s) = False Then
            Dim iScalaX As Single = 1
            Dim iScalaY As Single = 1
            Dim iAngoloTrama As Single = 0
            Dim iImgLayout As String = "" '"Nessuna","Ripeti","Ripeti Specchiando","Stira"
            ' Immagine is split on ";" into file name, X scale, Y scale, angle and layout, the
            ' same order BtnApply_Click writes. Missing trailing fields keep the defaults 1, 1, 0
            ' and "".
            sParam = s.Split({";"c}, StringSplitOptions.None)

            If sParam.Length > 0 Then TxtFileImmagine.Text = sParam(0)
            ' The string-to-Single conversion uses the current culture, matching the
            ' culture-dependent Format that BtnApply_Click used to write it.
            If sParam.Length > 1 Then iScalaX = sParam(1)
            If sParam.Length > 2 Then iScalaY = sParam(2)
            If sParam.Length > 3 Then iAngoloTrama = sParam(3)
            If sParam.Length > 4 Then iImgLayout = sParam(4)

            '----------------------------------------------
            If iScalaX <= 0 Then iScalaX = 1
            ' Zero or negative scales, as stored or as converted, are replaced by 1.
            If iScalaY <= 0 Then iScalaY = 1

            TxtScalaXImg.Text = iScalaX
            TxtScalaYImg.Text = iScalaY
            TxtAlfaImg.Text = iAngoloTrama
            CmbImageLayout.Text = iImgLayout
        End If

        ' While the panel is open, Enter applies the image settings and Escape does nothing.
        ' BtnApply_Click restores both buttons.
        Me.AcceptButton = BtnApply
        Me.CancelButton = Nothing
        PanelImmagine.Visible = True
    End Sub

    '*******************************************************************************
    Private Sub PicArco_Click(sender As Object, e As EventArgs) Handles PicArco.Click

    End Sub

    Private Sub PicArco_Paint(sender As Object, e As PaintEventArgs) Handles PicArco.Paint
        e.Graphics.SmoothingMode = Drawing2D.SmoothingMode.AntiAlias

        Dim pt1 As New Point3D(0, 0, 0)

        ' The preview reads the coordinates from the text boxes, and any non-numeric text counts
        ' as 0.
        pt1.X = If(IsNumeric(TextBox1.Text), CSng(TextBox1.Text), 0)
        pt1.Y = If(IsNumeric(TextBox2.Text), CSng(TextBox2.Text), 0)
        pt1.Z = If(IsNumeric(TextBox3.Text), CSng(TextBox3.Text), 0)
        Dim pt2 As New Point3D(0, 0, 0)

        pt2.X = If(IsNumeric(TextBox4.Text), CSng(TextBox4.Text), 0)
        pt2.Y = If(IsNumeric(TextBox5.Text), CSng(TextBox5.Text), 0)
        pt2.Z = If(IsNumeric(TextBox6.Text), CSng(TextBox6.Text), 0)


        ' When start and end coincide, nothing is drawn over the background. The faces themselves
        ' come from Arco, not from pt1 and pt2.
        If pt1 <> pt2 Then
            e.Graphics.Clear(My.Settings.ColoreSfondo)
            ' The arc is drawn as in the drawing: grid, its projected faces (fill, then outline), axes.
            DC.Output = e.Graphics
            DisegnaGrigliaPianoZ(DC)
            Dim facce As New List(Of Faccia3D)
            ProiettaFacce(facce, Arco.GeneraFacce(-1), DC)
            facce.ForEach(Sub(f) DisegnaFaccia(f, DC))
            If DC.DisAssi Then DisegnaAssi(New Point3D(0, 0, 0), 3, DC)
        End If

    End Sub

    Private Sub TextBox_KeyPress(sender As Object, e As KeyPressEventArgs) Handles TextBox1.KeyPress, TextBox10.KeyPress, TextBox2.KeyPress, TextBox3.KeyPress, TextBox4.KeyPress, TextBox5.KeyPress, TextBox6.KeyPress, TextBox7.KeyPress, TextBox8.KeyPress, TextBox9.KeyPress, TxtScalaXImg.KeyPress, TxtScalaYImg.KeyPress, TxtAlfaImg.KeyPress
        ' Numbers are converted with the current culture, so a typed point becomes a comma,
        ' matching a culture whose decimal separator is the comma.
        If e.KeyChar = "." Then e.KeyChar = ","
    End Sub
    Private Sub CBtipoLin_SelectedIndexChanged(sender As Object, e As EventArgs) Handles CBtipoLin.SelectedIndexChanged
        datiModificati = True
        '---------------------------------------
        Arco.TipoLinea = CBtipoLin.Text
        If Arco.TipoLinea = "" And Arco.Campitura = "Trasparente" Then
            lblMsgArcoInvisibile.Visible = True
        Else
            lblMsgArcoInvisibile.Visible = False
        End If
    End Sub


    Private Sub TextBox1_TextChanged(sender As Object, e As EventArgs) Handles TextBox1.TextChanged
        ' A non-numeric intermediate text such as "-" or "" leaves the previous coordinate in
        ' Arco, so the box and the model can differ until the text is numeric again. The same
        ' holds for TextBox2 to TextBox10.
        If IsNumeric(TextBox1.Text) Then
            Arco.PuntoInizio.X = TextBox1.Text
            PicArco.Invalidate()
            datiModificati = True
        End If
    End Sub
    Private Sub TextBox2_TextChanged(sender As Object, e As EventArgs) Handles TextBox2.TextChanged
        If IsNumeric(TextBox2.Text) Then
            Arco.PuntoInizio.Y = TextBox2.Text
            PicArco.Invalidate()
            datiModificati = True
        End If
    End Sub
    Private Sub TextBox3_TextChanged(sender As Object, e As EventArgs) Handles TextBox3.TextChanged
        If IsNumeric(TextBox3.Text) Then
            Arco.PuntoInizio.Z = TextBox3.Text
            PicArco.Invalidate()
            datiModificati = True
        End If
    End Sub

    Private Sub TextBox4_TextChanged(sender As Object, e As EventArgs) Handles TextBox4.TextChanged
        If IsNumeric(TextBox4.Text) Then
            Arco.PuntoFine.X = TextBox4.Text
            PicArco.Invalidate()
            datiModificati = True
        End If
    End Sub
    Private Sub TextBox5_TextChanged(sender As Object, e As EventArgs) Handles TextBox5.TextChanged
        If IsNumeric(TextBox5.Text) Then
            Arco.PuntoFine.Y = TextBox5.Text
            PicArco.Invalidate()
            datiModificati = True
        End If
    End Sub
    Private Sub TextBox6_TextChanged(sender As Object, e As EventArgs) Handles TextBox6.TextChanged
        If IsNumeric(TextBox6.Text) Then
            Arco.PuntoFine.Z = TextBox6.Text
            PicArco.Invalidate()
            datiModificati = True
        End If
    End Sub
    Private Sub TextBox7_TextChanged(sender As Object, e As EventArgs) Handles TextBox7.TextChanged
        If IsNumeric(TextBox7.Text) Then
            Arco.Centro.X = TextBox7.Text
            PicArco.Invalidate()
            datiModificati = True
        End If
    End Sub
    Private Sub TextBox8_TextChanged(sender As Object, e As EventArgs) Handles TextBox8.TextChanged
        If IsNumeric(TextBox8.Text) Then
            Arco.Centro.Y = TextBox8.Text
            PicArco.Invalidate()
            datiModificati = True
        End If
    End Sub

    Private Sub TextBox9_TextChanged(sender As Object, e As EventArgs) Handles TextBox9.TextChanged
        If IsNumeric(TextBox9.Text) Then
            Arco.Centro.Z = TextBox9.Text
            PicArco.Invalidate()
            datiModificati = True
        End If
    End Sub
    '*****************************************************************************************************
    Private Sub Button3_Click(sender As Object, e As EventArgs) Handles Button3.Click
        ' The dialog opens on the current colour, and cancelling leaves both Arco and the button
        ' unchanged. Button4 works the same way for the fill colour.
        ColorDialog1.Color = Button3.BackColor
        ColorDialog1.FullOpen = True
        If ColorDialog1.ShowDialog = Windows.Forms.DialogResult.OK Then
            Arco.ColoreLinea = ColorDialog1.Color
            Button3.BackColor = Arco.ColoreLinea
            PicArco.Invalidate()
            datiModificati = True
        End If
    End Sub

    Private Sub TextBox10_TextChanged(sender As Object, e As EventArgs) Handles TextBox10.TextChanged
        If IsNumeric(TextBox10.Text) Then
            Arco.SpessoreLinea = TextBox10.Text
            PicArco.Invalidate()
            datiModificati = True
        End If
    End Sub

    Private Sub Button4_Click(sender As Object, e As EventArgs) Handles Button4.Click
        ColorDialog1.Color = Button4.BackColor
        ColorDialog1.FullOpen = True
        If ColorDialog1.ShowDialog = Windows.Forms.DialogResult.OK Then
            Arco.ColoreRiempimento = ColorDialog1.Color
            Button4.BackColor = Arco.ColoreRiempimento
            PicArco.Invalidate()
            datiModificati = True
        End If
    End Sub

    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        ' The command is chosen by the exact caption of Button1, so a caption not listed here
        ' falls into Case Else.
        Select Case Button1.Text
            Case "Registra", "Inserisci", "Aggiungi"
                ' During undo/redo the change is applied without opening a new step or recording
                ' anything.
                If UndoRedoInCorso = True Then
                    Archi.Add(Arco)
                    DB_AggiungiArco(Arco, -1, Nothing)
                Else
                    ' BeginRigo opens a step, and AddCreatedPost records the arc after it has been
                    ' added to Archi and the database.
                    BeginRigo("Aggiungi Arco")
                    Archi.Add(Arco)
                    DB_AggiungiArco(Arco, -1, Nothing)
                    AddCreatedPost(Arco)
                End If

            Case "Modifica", "Registra Modifica"
                ' A modify made during undo/redo or from ProprietaInCorso is also stored without
                ' recording.
                If UndoRedoInCorso = True OrElse ProprietaInCorso = True Then
                    DB_ModificaArco(Arco, Nothing)
                Else
                    BeginRigo("Modifica Arco")

                    ' The before-state comes from the Load snapshot, not from Arco, because the
                    ' text handlers have already changed Arco.
                    If String.IsNullOrWhiteSpace(serAnte) = False Then
                        Dim oldObj As IOggettoDraw = OggettoFromString(serAnte)
                        If oldObj IsNot Nothing Then
                            AddModifiedAnte(oldObj)
                        Else
                            AddModifiedAnte(Arco) ' Fallback (errato se twin, ma salva dati)
                        End If
                    Else
                        AddModifiedAnte(Arco)
                    End If

                    DB_ModificaArco(Arco, Nothing)
                    AddModifiedPost(Arco)
                End If

            Case "Elimina", "Conferma Elimina"
                If UndoRedoInCorso = True Then
                    Archi.Remove(Arco)
                    ' The database row is removed by IDArco, not by a field of the Arco object.
                    DB_EliminaArco(IDArco, Nothing)
                Else
                    ' As with modify, the before-state is recorded from the snapshot, and only
                    ' then is the arc removed from Archi and the database.
                    BeginRigo("Elimina Arco")

                    If String.IsNullOrWhiteSpace(serAnte) = False Then
                        Dim oldObj As IOggettoDraw = OggettoFromString(serAnte)
                        If oldObj IsNot Nothing Then
                            AddDeletedAnte(oldObj)
                        Else
                            AddDeletedAnte(Arco) ' Fallback
                        End If
                    Else
                        AddDeletedAnte(Arco)
                    End If

                    Archi.Remove(Arco)
                    DB_EliminaArco(IDArco, Nothing)
                End If

            Case Else
                ' With an unknown caption the form stays open and datiModificati is left as it
                ' was.
                MsgBox("Comando: " & Button1.Text & " sconosciuto." & vbLf & "Contattare Esempio Software", vbInformation, Me.Text)
                Exit Sub
        End Select

        ' The flag is cleared before Close so that FormClosing does not ask to discard what was
        ' just stored.
        datiModificati = False
        Me.Close()
    End Sub

    Private Sub Button2_Click(sender As Object, e As EventArgs) Handles Button2.Click
        ' Closing hands the decision to FormClosing, which prompts only if something was modified.
        Me.Close()
    End Sub

    Private Sub Button6_Click(sender As Object, e As EventArgs) Handles Button6.Click
        OpenFileDialog1.InitialDirectory = DirFileImage
        OpenFileDialog1.FileName = TxtFileImmagine.Text
        ' Only when CopiaInDirFileImage reports success is the bare file name, without its folder,
        ' put in the box, so the stored name is resolved against DirFileImage.
        If OpenFileDialog1.ShowDialog() <> Windows.Forms.DialogResult.OK Then Exit Sub

        If OpenFileDialog1.FileName = "" Then Exit Sub
        'occhio che non legge i files presenti nelle subirectories.....ok e
        'occhio che non verifica che siano effettivamente immagini.....ok
        If CopiaInDirFileImage(OpenFileDialog1.FileName, Me.Text) Then TxtFileImmagine.Text = OpenFileDialog1.SafeFileName
    End Sub
    Private Sub BtnApply_Click(sender As Object, e As EventArgs) Handles BtnApply.Click
        Dim iNomeFile As String = TxtFileImmagine.Text
        Dim iScalaX As Single = 1
        Dim iScalaY As Single = 1
        Dim iAngoloTrama As Single = 0
        Dim iImgLayout As String = CmbImageLayout.Text '"Nessuna","Ripeti","Ripeti Specchiando","Stira"
        ' Non-numeric fields keep the defaults 1, 1 and 0, and scales of 0 or less become 1 below.
        If IsNumeric(TxtScalaXImg.Text) Then iScalaX = TxtScalaXImg.Text
        If IsNumeric(TxtScalaYImg.Text) Then iScalaY = TxtScalaYImg.Text
        If IsNumeric(TxtAlfaImg.Text) Then iAngoloTrama = TxtAlfaImg.Text
        '----------------------------------------------
        If iScalaX <= 0 Then iScalaX = 1
        If iScalaY <= 0 Then iScalaY = 1
        ' With a comma-decimal culture, file a.png, X scale 2, Y scale -1 (becoming 1), angle 45
        ' and layout Stira give "a.png;2,00;1,00;45,00;Stira".
        iNomeFile = iNomeFile & ";" & Format(iScalaX, "0.00") & ";" & Format(iScalaY, "0.00") & ";" & Format(iAngoloTrama, "0.00") & ";" & iImgLayout

        Arco.Immagine = iNomeFile

        ' Called after Immagine is set, so the fill label shows the new parameters and the image
        ' mode is checked.
        ImpostaCampitura("Immagine")
        PicArco.Invalidate()

        Me.AcceptButton = Button1 ' reimpostate alla response originale
        Me.CancelButton = Button2 ' reimpostate alla response originale
        PanelImmagine.Visible = False
        datiModificati = True
    End Sub
    '*****************************************************************************************************************
    Private Sub FrmArco_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        ' Under Mono the DialogResult of Button1 closes the form (FormClosing) before Button1_Click
        ' runs, so saving must not ask to discard.
        If datiModificati = True AndAlso Me.DialogResult <> Windows.Forms.DialogResult.OK Then
            ' Answering No cancels the close and keeps the edits. Yes on an existing arc copies
            ' the stored values back into Arco, undoing the in-memory changes made by the text
            ' handlers. A new arc has nothing to restore.
            If MsgBox("Attenzione!" & vbCrLf & "I dati inseriti non sono stati registrati" & vbCrLf & "Confermare l'uscita senza salvare?", vbQuestion + vbCritical + vbYesNo, Button1.Text & "Arco") = vbNo Then
                e.Cancel = True
                Exit Sub
            Else
                If IDArco > -1 Then
                    Dim oArco = DB_LeggiArco(IDArco, Nothing)
                    If oArco IsNot Nothing Then
                        With Arco
                            .Centro = oArco.Centro
                            .PuntoInizio = oArco.PuntoInizio
                            .PuntoFine = oArco.PuntoFine

                            .TipoLinea = oArco.TipoLinea
                            .ColoreLinea = oArco.ColoreLinea
                            .SpessoreLinea = oArco.SpessoreLinea

                            .Campitura = oArco.Campitura
                            .Immagine = oArco.Immagine ' profilo = fileimmagine;
                            .ColoreRiempimento = oArco.ColoreRiempimento
                        End With
                    Else
                        ' If the record is missing, Arco keeps its edited values and the close
                        ' continues.
                        MsgBox("Attenzione!" & vbCrLf & "L'Arco specificato non esiste nel database." & vbCrLf & "Si consiglia di chiudere e riaprire il file.", vbCritical, "Database Corrupted")
                    End If
                End If
            End If
        End If
        '----------------------------------
        My.Settings.FrmOggetti_Left = Me.Left
        ' The position is saved only when the close goes ahead, since a cancelled close has
        ' already exited above. OggettoAttivo is then cleared.
        My.Settings.FrmOggetti_Top = Me.Top
        My.Settings.Save()
        '----------------------------------
        OggettoAttivo = Nothing
    End Sub

    Private Sub Label17_Click(sender As Object, e As EventArgs) Handles lblMsgArcoInvisibile.Click

    End Sub

    Private Sub CmbImageLayout_SelectedIndexChanged(sender As Object, e As EventArgs) Handles CmbImageLayout.SelectedIndexChanged
        PicArco.Invalidate()
    End Sub

    Private Sub CmbImageLayout_TextChanged(sender As Object, e As EventArgs) Handles CmbImageLayout.TextChanged
        ' The "Stira" layout shows both scale boxes on a lavender background, and any other layout
        ' restores the normal window colour.
        TxtScalaXImg.BackColor = If(CmbImageLayout.Text = "Stira", Drawing.Color.Lavender, SystemColors.Window)
        TxtScalaYImg.BackColor = If(CmbImageLayout.Text = "Stira", Drawing.Color.Lavender, SystemColors.Window)

    End Sub

    Private Sub TxtFileImmagine_TextChanged(sender As Object, e As EventArgs) Handles TxtFileImmagine.TextChanged
        ' Edits in the image panel only repaint; Arco.Immagine changes only when BtnApply_Click
        ' runs.
        PicArco.Invalidate()

    End Sub

    Private Sub TxtScalaXImg_TextChanged(sender As Object, e As EventArgs) Handles TxtScalaXImg.TextChanged
        PicArco.Invalidate()

    End Sub

    Private Sub TxtScalaYImg_TextChanged(sender As Object, e As EventArgs) Handles TxtScalaYImg.TextChanged
        PicArco.Invalidate()

    End Sub

    Private Sub TxtAlfaImg_TextChanged(sender As Object, e As EventArgs) Handles TxtAlfaImg.TextChanged
        PicArco.Invalidate()
    End Sub
End Class

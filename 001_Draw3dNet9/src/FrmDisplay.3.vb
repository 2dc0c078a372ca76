' Handlers on this form let the user edit display settings, preview them live in PictureBox1 and
' write them to My.Settings. Edit handlers invalidate the preview and show Button1 as the save
' button. Painting hands the event's Graphics to the shared DCdisplay and calls DisegnaAnteprima,
' which copies the current control values into DCdisplay and draws the scene. The mouse wheel
' changes DCdisplay's zoom and origin. Button1's click validates, persists everything, then asks
' FrmDraw to reapply its theme and menu and refreshes the drawing.
Imports System.Drawing.Drawing2D
Imports TORSALIN

Partial Public Class FrmDisplay
    Inherits Form

    ''' <summary>
    ''' The Graphics in e is only valid during this event, so the preview is drawn here; every other
    ''' handler reaches DisegnaAnteprima only by calling Invalidate.
    ''' </summary>
    Private Sub PictureBox1_Paint(sender As Object, e As PaintEventArgs) Handles PictureBox1.Paint
        DCdisplay.Output = e.Graphics 'Creo e associo l'oggetto grafico UdtGraph a PictureBox
        DisegnaAnteprima()
    End Sub

    Private Sub PictureBox1_MouseWheel(sender As Object, e As MouseEventArgs) Handles PictureBox1.MouseWheel
        Dim xTmp As Double
        Dim yTmp As Double

        ' The zoom before the change is kept so the origin can be rescaled by the ratio new/old
        ' below.
        Dim percZoomPre As Double = DCdisplay.percZoom

        ' With snap on and no drag in progress, MouseSposta is called only if the pointer moved
        ' since the stored xMouse/yMouse, which are updated first.
        If ChkSnap.Checked And Not DCdisplay.isDragging Then
            If e.X <> DCdisplay.xMouse Or e.Y <> DCdisplay.yMouse Then

                DCdisplay.xMouse = e.X
                DCdisplay.yMouse = e.Y

                MouseSposta(e.X, e.Y, PictureBox1, DCdisplay, False)
                PictureBox1.Invalidate()
            End If
        End If

        ' Pointer offset from the origin in pixels, with Y flipped so upward is positive, matching
        ' the flipped Y0 update below.
        xTmp = e.X - DCdisplay.X0
        yTmp = DCdisplay.Y0 - e.Y

        ' Forward wheel zooms in by 10%, otherwise out by 10%; the factors are not inverses (1.1 ×
        ' 0.9 = 0.99), so one notch in then one out ends at 99% of the start.
        If e.Delta > 0 Then
            DCdisplay.percZoom *= 1.1F
        Else
            DCdisplay.percZoom *= 0.9F
        End If
        ' Zoom is clamped to percZoomMin below and 100000 above, with a beep when a limit is hit.
        If DCdisplay.percZoom <= percZoomMin Then
            Beep()
            DCdisplay.percZoom = percZoomMin
        End If
        If DCdisplay.percZoom > 100000 Then
            Beep()
            DCdisplay.percZoom = 100000
        End If

        ' Rescaling the offset keeps the point under the pointer fixed: X0=100, e.X=300 gives
        ' xTmp=200; zooming in makes the ratio 1.1, so X0 = 300 − 220 = 80. When already at a
        ' clamp the ratio is 1 and the origin doesn't move.
        DCdisplay.X0 = e.X - xTmp * (DCdisplay.percZoom / percZoomPre)
        DCdisplay.Y0 = e.Y + yTmp * (DCdisplay.percZoom / percZoomPre)
        PictureBox1.Invalidate()

        ' MouseSposta runs again after the origin and zoom changed, this time even if the pointer
        ' didn't move, so it works from the new view.
        If ChkSnap.Checked And Not DCdisplay.isDragging Then
            DCdisplay.xMouse = e.X
            DCdisplay.yMouse = e.Y

            MouseSposta(e.X, e.Y, PictureBox1, DCdisplay, False)
            PictureBox1.Invalidate()
        End If

    End Sub

    ''' <summary>
    ''' After confirmation, the lateral-face colour (Button12) is copied to the bottom and top face
    ''' buttons; those BackColors are what Button1 saves as the face colours.
    ''' </summary>
    Private Sub Button17_Click(sender As Object, e As EventArgs) Handles Button17.Click
        Dim ris As Integer = MsgBox("Assegnare stesso colore a tutte le facce", vbQuestion + vbYesNo, _
                                    "Colore Facce Oggetti")
        If ris = vbYes Then
            Button3.BackColor = Button12.BackColor
            Button11.BackColor = Button12.BackColor
            PictureBox1.Invalidate()
            Button1.Visible = True
        End If
    End Sub

    ''' <summary>
    ''' Nothing is written unless Controlladati returns True. Values come from control text through
    ''' CSng, so they follow the current culture's number format.
    ''' </summary>
    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        If Controlladati() Then
            My.Settings.passoGrid = CSng(TextBox1.Text)
            If My.Settings.passoGrid < 0.01 Then
                My.Settings.passoGrid = 0.01
            End If

            My.Settings.zGrid = CSng(TextBox2.Text)
            My.Settings.xGridMin = CSng(TextBox3.Text)
            My.Settings.yGridMin = CSng(TextBox4.Text)
            My.Settings.xGridMax = CSng(TextBox5.Text)
            My.Settings.yGridMax = CSng(TextBox6.Text)
            ' The cursor size is saved as the entered value × 20, the same factor DisegnaAnteprima
            ' uses for the cross's half-length.
            My.Settings.DimensCursore = CSng(TextBox7.Text) * 20
            My.Settings.ColoreCursore = Button14.BackColor

            My.Settings.ColoreGrid = Button4.BackColor
            My.Settings.ColoreSfondo = Button5.BackColor
            My.Settings.Colore0Grid = Button6.BackColor
            My.Settings.ColoreBarraSup = Button7.BackColor
            My.Settings.ColoreBarraLat = Button8.BackColor
            My.Settings.ColoreBarraInf = Button9.BackColor

            My.Settings.LuceAttiva = ChkLuce.Checked
            ' A non-numeric light coordinate leaves the previously saved value in place, the same
            ' value the preview falls back to.
            If IsNumeric(TxtLuceX.Text) Then
                My.Settings.LuceX = CSng(TxtLuceX.Text)
            End If
            If IsNumeric(TxtLuceY.Text) Then
                My.Settings.LuceY = CSng(TxtLuceY.Text)
            End If
            If IsNumeric(TxtLuceZ.Text) Then
                My.Settings.LuceZ = CSng(TxtLuceZ.Text)
            End If
            ' Light intensity limits come from the form-level MinLuce and MaxLuce, not from a
            ' control read here.
            My.Settings.MinIntensitaLuce = MinLuce
            My.Settings.MaxIntensitaLuce = MaxLuce
            My.Settings.OmbraTerraAttiva = chkOmbraT.Checked
            My.Settings.OmbraOggettiAttiva = ChkOmbraO.Checked
            My.Settings.DisPuntoLuce = ChkDrawPluce.Checked

            My.Settings.DisAssi = ChkAssi.Checked
            My.Settings.DisGrid = ChkGrid.Checked
            My.Settings.MuoviOnGrid = ChkSnap.Checked
            My.Settings.Ortho = ChkOrtho.Checked

            ' DgvParam rows are read by fixed index: 0 lines, 1 polylines, 2 curves, 3 surfaces, 4
            ' circles, 5 arcs. Column 1 is thickness, column 2 a colour string converted by
            ' StringToColor, column 3 the line type. Reordering rows would save values under the
            ' wrong settings.
            My.Settings.SpessoreLinee = CSng(DgvParam.Rows(0).Cells(1).Value)
            My.Settings.ColoreLinee = StringToColor(CStr(DgvParam.Rows(0).Cells(2).Value))
            My.Settings.TipoLinee = CStr(DgvParam.Rows(0).Cells(3).Value)

            My.Settings.SpessorePolilinee = CSng(DgvParam.Rows(1).Cells(1).Value)
            My.Settings.ColorePolilinee = StringToColor(CStr(DgvParam.Rows(1).Cells(2).Value))
            My.Settings.TipoPolilinee = CStr(DgvParam.Rows(1).Cells(3).Value)

            My.Settings.SpessoreLineaCurve = CSng(DgvParam.Rows(2).Cells(1).Value)
            My.Settings.ColoreLineaCurve = StringToColor(CStr(DgvParam.Rows(2).Cells(2).Value))
            My.Settings.TipoLineaCurve = CStr(DgvParam.Rows(2).Cells(3).Value)

            My.Settings.SpessoreLineaSuperfici = CSng(DgvParam.Rows(3).Cells(1).Value)
            My.Settings.ColoreLineaSuperfici = StringToColor(CStr(DgvParam.Rows(3).Cells(2).Value))
            My.Settings.TipoLineaSuperfici = CStr(DgvParam.Rows(3).Cells(3).Value)

            My.Settings.SpessoreLineaCerchi = CSng(DgvParam.Rows(4).Cells(1).Value)
            My.Settings.ColoreLineaCerchi = StringToColor(CStr(DgvParam.Rows(4).Cells(2).Value))
            My.Settings.TipoLineaCerchi = CStr(DgvParam.Rows(4).Cells(3).Value)

            My.Settings.SpessoreLineaArchi = CSng(DgvParam.Rows(5).Cells(1).Value)
            My.Settings.ColoreLineaArchi = StringToColor(CStr(DgvParam.Rows(5).Cells(2).Value))
            My.Settings.TipoLineaArchi = CStr(DgvParam.Rows(5).Cells(3).Value)

            ' The raw fill text is stored first, then reduced to "Immagine" below if it starts
            ' with that word. The face-visibility test depends on that order.
            My.Settings.CampituraOggetti = TxtCampituraOggetti.Text


            My.Settings.ColoreFacceInferiori = Button3.BackColor
            My.Settings.ColoreFacceSuperiori = Button11.BackColor
            My.Settings.ColoreFacceLaterali = Button12.BackColor

            If Strings.Left(TxtCampituraOggetti.Text, 8) = "Immagine" Then
                My.Settings.CampituraOggetti = "Immagine"
            End If

            ' Hidden faces are forced off for "Opaco" and "Immagine" fills. Otherwise they follow
            ' Label2, whose text starting with "Disegna" serves as the on state.
            If My.Settings.CampituraOggetti = "Opaco" Or My.Settings.CampituraOggetti = "Immagine" Then
                My.Settings.FacceNonVisibili = False
            Else
                If Strings.Left(Label2.Text, 7) = "Disegna" Then
                    My.Settings.FacceNonVisibili = True
                Else
                    My.Settings.FacceNonVisibili = False
                End If
            End If

            ' Construction lines use the same convention: Label18's text starting with "Disegna"
            ' means on.
            If Strings.Left(Label18.Text, 7) = "Disegna" Then
                My.Settings.disLineeCostrOggetti = True
            Else
                My.Settings.disLineeCostrOggetti = False
            End If

            ' The image settings are packed as file;scaleX;scaleY;angle;layout, each number
            ' formatted to two decimals (1.256 becomes 1.26). The ";" separator does not clash
            ' with a comma decimal separator.
            Dim ScalaXImg As Single = CSng(TxtScalaXImg.Text)
            Dim ScalaYImg As Single = CSng(TxtScalaYImg.Text)
            Dim AngImg As Single = CSng(TxtAngImg.Text)
            My.Settings.ImmagineOggetti = TxtFileImmagine.Text & ";" & Format(ScalaXImg, "0.00") & _
                           ";" & Format(ScalaYImg, "0.00") & _
                           ";" & Format(AngImg, "0.00") & _
                           ";" & CmbImageLayout.Text

            My.Settings.ImageLayout = CmbImageLayout.Text

            ' Three-way choice: "SI", "NO", or "Solo Selezionati" when neither radio button is
            ' checked.
            If RadioButtonVertYes.Checked Then
                My.Settings.VisualizzaNvertici = "SI"
            Else
                If RadioButtonVertNO.Checked Then
                    My.Settings.VisualizzaNvertici = "NO"
                Else
                    My.Settings.VisualizzaNvertici = "Solo Selezionati"
                End If
            End If

            My.Settings.ScriviCoordVertici = CheckVertCoord.Checked
            My.Settings.CarattereNvertici = lblCarattereVertici.Font

            My.Settings.ShowBarraFile = ChkBarraFile.Checked
            My.Settings.ShowBarraObjDraw = ChkBarraObjDraw.Checked
            My.Settings.ShowBarraVisualizza = ChkBarraVisualizza.Checked
            My.Settings.ShowBarraVista = ChkBarraVista.Checked
            My.Settings.ShowBarraCoordinate = ChkBarraCoordinate.Checked
            My.Settings.ShowBarraProprietà = ChkBarraProprietà.Checked
            ' A properties bar turned on with a saved width of 0 gets 200, so it does not open
            ' with zero width.
            If My.Settings.ShowBarraProprietà = True Then
                If My.Settings.WidthBarraLat = 0 Then
                    My.Settings.WidthBarraLat = 200
                End If
            End If
            My.Settings.ShowBarraComandiDraw = ChkBarraComandiDraw.Checked
            My.Settings.ShowBarraEdita = ChkBarraEdita.Checked
            My.Settings.ShowBarraOsnap = ChkBarraOsnap.Checked
            My.Settings.ShowBarraOrder = ChkBarraOrder.Checked

            My.Settings.ShowBarraElencoComandi = ChkBarraElencoComandi.Checked
            My.Settings.ShowBarraScorrOriz = ChkBarraOriz.Checked
            My.Settings.ShowBarraScorrVert = ChkBarraVert.Checked
            ' Both folders go to My.Settings and to the in-memory DirLav/DirFileImage, so the
            ' running session uses them without reloading settings.
            My.Settings.DirLav = txtDirLav.Text
            DirLav = txtDirLav.Text

            My.Settings.DirFileImage = TxtDirImmagini.Text
            DirFileImage = TxtDirImmagini.Text


            ' Settings are persisted before FrmDraw reapplies theme and menu and the drawing is
            ' refreshed. Button1 is hidden last, so if any of these steps throws it stays visible
            ' and the changes still count as unsaved.
            My.Settings.Save()

            FrmDraw.ApplicaTema()
            FrmDraw.ImpostaMenu()
            refreshDraw()
            Button1.Visible = False
        End If

    End Sub

    ''' <summary>
    ''' The dialog starts at the current colour and its result isn't checked. Cancel therefore
    ''' leaves the colour as it was, but Button1 is still shown.
    ''' </summary>
    Private Sub Button14_Click(sender As Object, e As EventArgs) Handles Button14.Click
        ColorDialog1.Color = Button14.BackColor
        ColorDialog1.ShowDialog()
        Button14.BackColor = ColorDialog1.Color
        PictureBox1.Invalidate()
        Button1.Visible = True
    End Sub

    Private Sub FrmDisplay_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        ' Button1 being visible is the unsaved-changes flag. Every edit handler shows it, and a
        ' successful save hides it.
        ' Sotto Mono il DialogResult OK del pulsante di registrazione chiude la scheda (FormClosing)
        ' prima del suo Click: chi registra non deve sentirsi chiedere di uscire senza salvare.
        If Button1.Visible AndAlso DialogResult <> DialogResult.OK Then
            ' Answering No sets e.Cancel and keeps the form open; Yes lets it close and discards
            ' the edits.
            Dim ris As Integer = MsgBox("Le modifiche apportate non sono state salvate. Vuoi chiudere comunque?", vbQuestion + vbCritical + vbYesNo, "Attenzione")
            If ris = vbNo Then
                e.Cancel = True
            End If
        End If
    End Sub

    ''' <summary>
    ''' The light coordinate boxes and NUpDown1 are usable only while lighting is on.
    ''' </summary>
    Private Sub ChkLuce_CheckedChanged(sender As Object, e As EventArgs) Handles ChkLuce.CheckedChanged
        TxtLuceX.Enabled = ChkLuce.Checked
        TxtLuceY.Enabled = ChkLuce.Checked
        TxtLuceZ.Enabled = ChkLuce.Checked
        NUpDown1.Enabled = ChkLuce.Checked
        PictureBox1.Invalidate()
        Button1.Visible = True
    End Sub

    Private Sub TxtLuceX_TextChanged(sender As Object, e As EventArgs) Handles TxtLuceX.TextChanged
        PictureBox1.Invalidate()
        Button1.Visible = True
    End Sub

    Private Sub TxtLuceY_TextChanged(sender As Object, e As EventArgs) Handles TxtLuceY.TextChanged
        PictureBox1.Invalidate()
        Button1.Visible = True
    End Sub

    Private Sub TxtLuceZ_TextChanged(sender As Object, e As EventArgs) Handles TxtLuceZ.TextChanged
        PictureBox1.Invalidate()
        Button1.Visible = True
    End Sub

    Private Sub Button10_Click(sender As Object, e As EventArgs) Handles Button10.Click
        Dim ris As Integer = MsgBox("Assegnare stesso colore a Barra Superiore ed Inferiore", vbQuestion + vbYesNo, "Colore Barre")
        If ris = vbYes Then
            Button7.BackColor = Button8.BackColor
            Button9.BackColor = Button8.BackColor
            PictureBox1.Invalidate()
            Button1.Visible = True
        End If
    End Sub

    Private Sub ChkOrtho_CheckedChanged(sender As Object, e As EventArgs) Handles ChkOrtho.CheckedChanged
        Button1.Visible = True
    End Sub

    Private Sub ChkSnap_CheckedChanged(sender As Object, e As EventArgs) Handles ChkSnap.CheckedChanged
        Button1.Visible = True
        PictureBox1.Invalidate()
    End Sub

    Private Sub ChkAssi_CheckedChanged(sender As Object, e As EventArgs) Handles ChkAssi.CheckedChanged
        Button1.Visible = True
        PictureBox1.Invalidate()
    End Sub

    Private Sub ChkGrid_CheckedChanged(sender As Object, e As EventArgs) Handles ChkGrid.CheckedChanged
        Button1.Visible = True
        PictureBox1.Invalidate()
    End Sub

    ''' <summary>
    ''' Setting KeyChar to ChrW(0) swallows the keystroke, so neither '.' nor ',' can be typed into
    ''' the box.
    ''' </summary>
    Private Sub TextBox8_KeyPress(sender As Object, e As KeyPressEventArgs)
        If e.KeyChar = "." Or e.KeyChar = "," Then
            e.KeyChar = ChrW(0)
        End If
    End Sub

    Private Sub ChkBarraFile_CheckedChanged(sender As Object, e As EventArgs) Handles ChkBarraFile.CheckedChanged
        Button1.Visible = True
    End Sub

    Private Sub ChkBarraObjDraw_CheckedChanged(sender As Object, e As EventArgs) Handles ChkBarraObjDraw.CheckedChanged
        Button1.Visible = True
    End Sub

    Private Sub ChkBarraVisualizza_CheckedChanged(sender As Object, e As EventArgs) Handles ChkBarraVisualizza.CheckedChanged
        Button1.Visible = True
    End Sub

    Private Sub ChkBarraVista_CheckedChanged(sender As Object, e As EventArgs) Handles ChkBarraVista.CheckedChanged
        Button1.Visible = True
    End Sub

    Private Sub ChkBarraCoordinate_CheckedChanged(sender As Object, e As EventArgs) Handles ChkBarraCoordinate.CheckedChanged
        Button1.Visible = True
    End Sub

    Private Sub ChkBarraComandiDraw_CheckedChanged(sender As Object, e As EventArgs) Handles ChkBarraComandiDraw.CheckedChanged
        Button1.Visible = True
    End Sub

    Private Sub ChkBarraEdita_CheckedChanged(sender As Object, e As EventArgs) Handles ChkBarraEdita.CheckedChanged
        Button1.Visible = True
    End Sub

    Private Sub ChkBarraElencoComandi_CheckedChanged(sender As Object, e As EventArgs) Handles ChkBarraElencoComandi.CheckedChanged
        Button1.Visible = True
    End Sub

    Private Sub ChkBarraOriz_CheckedChanged(sender As Object, e As EventArgs) Handles ChkBarraOriz.CheckedChanged
        Button1.Visible = True
    End Sub

    Private Sub ChkBarraVert_CheckedChanged(sender As Object, e As EventArgs) Handles ChkBarraVert.CheckedChanged
        Button1.Visible = True
    End Sub

    Private Sub ChkProprietà_CheckedChanged(sender As Object, e As EventArgs) Handles ChkBarraProprietà.CheckedChanged
        Button1.Visible = True
    End Sub

    Private Sub Button13_Click(sender As Object, e As EventArgs) Handles Button13.Click

        With FolderBrowserDialog1
            .Description = "Seleziona la cartella di Lavoro : dove salvare i file/progetti"

            .SelectedPath = txtDirLav.Text
            .ShowNewFolderButton = True

            Dim ris = .ShowDialog()
            If ris = DialogResult.OK Then
                ' A backslash is appended so the stored folder always ends with a separator.
                txtDirLav.Text = .SelectedPath & "\"
                Button1.Visible = True
            End If
        End With
    End Sub

    Private Sub Button15_Click(sender As Object, e As EventArgs) Handles Button15.Click
        With FolderBrowserDialog1
            .Description = "Seleziona la cartella Immagini : dove leggere o salvare i file Immagine"

            .SelectedPath = TxtDirImmagini.Text
            .ShowNewFolderButton = True

            Dim ris = .ShowDialog()
            If ris = DialogResult.OK Then
                ' Same trailing-separator rule as the working folder.
                TxtDirImmagini.Text = .SelectedPath & "\"
                Button1.Visible = True
            End If
        End With
    End Sub

    ''' <summary>
    ''' Builds the preview from the unsaved control values, not from My.Settings, so edits show
    ''' before saving. It needs DCdisplay.Output set, which the Paint handler does first.
    ''' Non-numeric grid fields keep DCdisplay's previous value; non-numeric light fields fall back
    ''' to the saved settings.
    ''' </summary>
    Private Sub DisegnaAnteprima()
        If IsNumeric(TextBox1.Text) Then DCdisplay.passoGrid = CSng(TextBox1.Text)
        If IsNumeric(TextBox2.Text) Then DCdisplay.zGrid = CSng(TextBox2.Text)
        If IsNumeric(TextBox3.Text) Then DCdisplay.xGridMin = CSng(TextBox3.Text)
        If IsNumeric(TextBox4.Text) Then DCdisplay.yGridMin = CSng(TextBox4.Text)
        If IsNumeric(TextBox5.Text) Then DCdisplay.xGridMax = CSng(TextBox5.Text)
        If IsNumeric(TextBox6.Text) Then DCdisplay.yGridMax = CSng(TextBox6.Text)
        DCdisplay.CarattereNvertici = lblCarattereVertici.Font


        DCdisplay.ColoreSfondo = Button5.BackColor
        DCdisplay.ColoreGrid = Button4.BackColor
        DCdisplay.Colore0Grid = Button6.BackColor

        DCdisplay.LuceAttiva = ChkLuce.Checked
        ' IsNumeric guards Single.Parse here, so partial input such as "-" while typing doesn't
        ' throw during a repaint.
        DCdisplay.LuceX = If(IsNumeric(TxtLuceX.Text), Single.Parse(TxtLuceX.Text), My.Settings.LuceX)
        DCdisplay.LuceY = If(IsNumeric(TxtLuceY.Text), Single.Parse(TxtLuceY.Text), My.Settings.LuceY)
        DCdisplay.LuceZ = If(IsNumeric(TxtLuceZ.Text), Single.Parse(TxtLuceZ.Text), My.Settings.LuceZ)

        DCdisplay.MinIntensitaLuce = MinLuce
        DCdisplay.MaxIntensitaLuce = MaxLuce
        DCdisplay.OmbraTerraAttiva = chkOmbraT.Checked
        DCdisplay.OmbraOggettiAttiva = ChkOmbraO.Checked
        DCdisplay.DisPuntoLuce = ChkDrawPluce.Checked


        DCdisplay.DisAssi = ChkAssi.Checked
        DCdisplay.DisGrid = ChkGrid.Checked
        DCdisplay.Ortho = ChkOrtho.Checked
        DCdisplay.MuoviOnGrid = ChkSnap.Checked

        If IsNumeric(TextBox7.Text) Then DCdisplay.DimensCursore = CSng(TextBox7.Text)
        DCdisplay.ColoreCursore = Button14.BackColor

        ' The image string is rebuilt only when scale and angle are all numeric; otherwise the
        ' last valid one stays. A fill that isn't an image clears it.
        If Strings.Left(TxtCampituraOggetti.Text, 8) = "Immagine" Then
            If IsNumeric(TxtScalaXImg.Text) AndAlso IsNumeric(TxtScalaYImg.Text) AndAlso IsNumeric(TxtAngImg.Text) Then
            Dim ScalaXImg As Single = CSng(TxtScalaXImg.Text)
            Dim ScalaYImg As Single = CSng(TxtScalaYImg.Text)
            Dim AngImg As Single = CSng(TxtAngImg.Text)
            DCdisplay.ImmagineOggetti = TxtFileImmagine.Text & ";" & Format(ScalaXImg, "0.00") & _
                           ";" & Format(ScalaYImg, "0.00") & _
                           ";" & Format(AngImg, "0.00") & _
                           ";" & CmbImageLayout.Text
            End If
        Else
            DCdisplay.ImmagineOggetti = ""
        End If


        DCdisplay.ImageLayout = CmbImageLayout.Text

        ' Order matters: clear, grid, objects, axes, cursor. Each layer paints over the earlier
        ' ones, so the axes and cursor stay visible over objects.
        DCdisplay.Output.Clear(Button5.BackColor)  'imposta colore di fondo

        If ChkGrid.Checked Then DisegnaGrigliaPianoZ(DCdisplay)

        DisegnaAnteprimaOggetti()

        If ChkAssi.Checked Then
            DisegnaAssi(New Point3D(0, 0, 0), 2, DCdisplay)
        End If

        ' Half-length of the cursor cross is the entered size × 20 pixels, or 20 when the text
        ' isn't numeric. For example, 1.5 gives 30 px on each side of posCursore.
        Dim DimPunto As Single
        If IsNumeric(TextBox7.Text) Then
            DimPunto = CSng(TextBox7.Text)
        Else
            DimPunto = 1
        End If
        DimPunto *= 20
        ' The pen is disposed right after the two strokes, since a new one is made on every
        ' repaint.
        Using matP As New Pen(Button14.BackColor, 1)
        DCdisplay.Output.DrawLine(matP, DCdisplay.posCursore.X - DimPunto, DCdisplay.posCursore.Y, DCdisplay.posCursore.X + DimPunto, DCdisplay.posCursore.Y)
        DCdisplay.Output.DrawLine(matP, DCdisplay.posCursore.X, DCdisplay.posCursore.Y - DimPunto, DCdisplay.posCursore.X, DCdisplay.posCursore.Y + DimPunto)
        End Using

    End Sub
End Class

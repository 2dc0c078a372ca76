' Edits one image placed in the 3D drawing, either an existing one chosen by IDImmagine or a new
' one, and previews it live. Load copies the object into the text boxes and sets up the view
' context DC. The TextChanged handlers write straight back into the Immagine object and invalidate
' the preview, whose Paint handler redraws grid, image, axes and a position label. Mouse drag
' rotates the preview and the wheel zooms it. The record button adds, modifies or deletes the
' object in the Immagini list and the database, inside an undo step unless an undo/redo replay is
' running; leaving without recording reloads the stored values from the database.
Imports System.Data.SQLite
Imports TORSALIN

''' <summary>
''' IDImmagine is -1 for a new image and otherwise the ID to look up in Immagini. serAnte holds the
''' object as serialized at load, because edits go into Immagine as they are typed and this is the
''' only record of the earlier state.
''' </summary>
Public Class FrmImmagine
    Public IDImmagine As Integer = -1
    Private Immagine As New Immagine
    Private datiModificati As Boolean = False
    Private DC As New DrawContext
    Private serAnte As String = ""

    Private Sub FrmImmagine_Load(sender As Object, e As EventArgs) Handles Me.Load
        ' Reuses the FrmOggetti position keys, which FormClosing saves; a saved Left of 0 or less
        ' keeps the default placement.
        If My.Settings.FrmOggetti_Left > 0 Then
            Me.Left = CInt(My.Settings.FrmOggetti_Left)
            Me.Top = CInt(My.Settings.FrmOggetti_Top)
        End If
        If IDImmagine > -1 Then
            ' Immagine is then the same instance held in Immagini, so edits change the shared
            ' object directly. The ID must be present, or Immagine becomes Nothing.
            Immagine = Immagini.FirstOrDefault(Function(o) o.ID = IDImmagine)
            Me.Text = Me.Text & " #" & Me.IDImmagine.ToString
            ' Snapshot taken before any edit; BtnRegistra rebuilds the pre-change object from it
            ' for the undo step.
            serAnte = ModUndoRedo.OggettoToString(Immagine)
        Else
            Immagine = New Immagine
            Me.Text = Me.Text & " #New"
            serAnte = ""
        End If
        MostraDatiImmagine()
        With DC
            .Output = Nothing
            .area = PicImmagine.Size
            ' Starting scale of 30 pixels per drawing unit.
            .percZoom = 3000 / 100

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
            .ImageLayout = My.Settings.ImageLayout
        End With

        ' Centres the preview on the image: with screen x = X0 + x·zoom, a 400 px wide box,
        ' rotated X of 2 and zoom 30 give X0 = 200 − 60 = 140, so the point lands at 200. Y is
        ' flipped, hence the plus sign.
        Dim PG = Ruota3Dglobale(Immagine.Posizione, DC)

        DC.X0 = 0.5 * PicImmagine.Width - PG.X * DC.percZoom
        DC.Y0 = 0.5 * PicImmagine.Height + PG.Y * DC.percZoom

        ' Filling the boxes in MostraDatiImmagine fires their TextChanged handlers, which set the
        ' flag; it is cleared here so that just opening the form does not trigger the unsaved-data
        ' prompt.
        datiModificati = False
        TxtFileImmagine.Select()

    End Sub

    Private Sub MostraDatiImmagine()
        TxtFileImmagine.Text = Immagine.NomeFile
        ' For a new image started by the draw command, the command's first point is shown instead
        ' of the object's position. Writing TxtX/Y/Z runs their TextChanged handlers, so that
        ' point also becomes Immagine.Posizione.
        If IDImmagine = "-1" And ComandoDisegno.Descr = "Disegna Immagine" Then
            TxtX.Text = ComandoDisegno.Punto1.X.ToString("0.###")
            TxtY.Text = ComandoDisegno.Punto1.Y.ToString("0.###")
            TxtZ.Text = ComandoDisegno.Punto1.Z.ToString("0.###")
        Else
            TxtX.Text = Immagine.Posizione.X.ToString("0.######")
            TxtY.Text = Immagine.Posizione.Y.ToString("0.######")
            TxtZ.Text = Immagine.Posizione.Z.ToString("0.######")
        End If
        TxtAlfa.Text = Immagine.Alfa.ToString("0.######")
        TxtBeta.Text = Immagine.Beta.ToString("0.######")
        TxtGamma.Text = Immagine.Gamma.ToString("0.######")
        ' A zero width or height leaves its box empty. TxtL/TxtH_TextChanged turn an empty box
        ' back into 0.
        If Not Immagine.Larghezza = 0 Then
            TxtL.Text = Immagine.Larghezza.ToString("0.######")
        End If
        If Not Immagine.Altezza = 0 Then
            TxtH.Text = Immagine.Altezza.ToString("0.######")
        End If
        TxtScalaXImg.Text = Immagine.ScalaX.ToString("0.######")
        TxtScalaYImg.Text = Immagine.ScalaY.ToString("0.######")
        TxtAngTrama.Text = Immagine.AngTrama.ToString("0.######")
        CmbImageLayout.Text = Immagine.Layout
    End Sub
    Private Sub BtnSfoglia_Click(sender As Object, e As EventArgs) Handles BtnSfoglia.Click
        OpenFileDialog1.InitialDirectory = ModD3d25.DirFileImage
        OpenFileDialog1.FileName = TxtFileImmagine.Text
        If OpenFileDialog1.ShowDialog() = DialogResult.OK Then
            ' Only the bare file name is stored, so the image is looked up in DirFileImage. A file
            ' picked elsewhere is copied there, overwriting one with the same name.
            If Not CopiaInDirFileImage(OpenFileDialog1.FileName, Me.Text) Then Exit Sub
            ' SafeFileName has no folder. Setting the text runs TxtFileImmagine_TextChanged, which
            ' stores the name and refreshes the pixel size.
            TxtFileImmagine.Text = OpenFileDialog1.SafeFileName
        End If
    End Sub
    Private Sub BtnRegistra_Click(sender As Object, e As EventArgs) Handles BtnRegistra.Click
        ' The action is chosen by the button caption, which the code opening the form must set to
        ' one of the listed texts.
        Select Case Me.BtnRegistra.Text
            Case "Registra", "Inserisci", "Aggiungi"
                ' During an undo/redo replay, only the list and the database are changed, so the
                ' replay does not record a new undo step.
                If ModUndoRedo.UndoRedoInCorso Then
                    Immagini.Add(Immagine)
                    DB_AggiungiImmagine(Immagine, -1, Nothing)
                Else
                    ModUndoRedo.BeginRigo("Aggiungi Immagine")
                    Immagini.Add(Immagine)
                    DB_AggiungiImmagine(Immagine, -1, Nothing)
                    ' The object is recorded after it has been added to the list and the database.
                    ModUndoRedo.AddCreatedPost(Immagine)
                End If

            Case "Modifica", "Registra Modifica"
                ' ProprietaInCorso also skips recording, so that path does its own undo
                ' bookkeeping.
                If ModUndoRedo.UndoRedoInCorso OrElse ModUndoRedo.ProprietaInCorso Then
                    DB_ModificaImmagine(Immagine, Nothing)
                Else
                    ModUndoRedo.BeginRigo("Modifica Immagine")
                    If Not String.IsNullOrWhiteSpace(serAnte) Then
                        ' The "before" state is rebuilt from the load snapshot, because Immagine
                        ' already holds the edits. If the snapshot is empty or cannot be rebuilt,
                        ' the current object is used, so before and after are the same.
                        Dim objAnte = ModUndoRedo.OggettoFromString(serAnte)
                        If objAnte IsNot Nothing Then
                            ModUndoRedo.AddModifiedAnte(objAnte)
                        Else
                            ModUndoRedo.AddModifiedAnte(Immagine)
                        End If
                    Else
                        ModUndoRedo.AddModifiedAnte(Immagine)
                    End If

                    DB_ModificaImmagine(Immagine, Nothing)

                    ModUndoRedo.AddModifiedPost(Immagine)
                End If

            Case "Elimina", "Conferma Elimina"
                If ModUndoRedo.UndoRedoInCorso Then
                    Immagini.Remove(Immagine)
                    DB_EliminaImmagine(IDImmagine, Nothing)
                Else
                    ModUndoRedo.BeginRigo("Elimina Immagine")
                    ' Same snapshot rule as Modify, so undoing the delete brings back the image as
                    ' it was stored, not as edited in the form.
                    If Not String.IsNullOrWhiteSpace(serAnte) Then
                        Dim objAnte = ModUndoRedo.OggettoFromString(serAnte)
                        If objAnte IsNot Nothing Then
                            ModUndoRedo.AddDeletedAnte(objAnte)
                        Else
                            ModUndoRedo.AddDeletedAnte(Immagine)
                        End If
                    Else
                        ModUndoRedo.AddDeletedAnte(Immagine)
                    End If

                    Immagini.Remove(Immagine)
                    DB_EliminaImmagine(IDImmagine, Nothing)

                End If
            Case Else
                MsgBox("Comando: " & Me.BtnRegistra.Text & " sconosciuto." & vbLf &
                       "Contattare DRAMEREL srl", MsgBoxStyle.Information, Me.Text)
                ' Leaves the form open with its modified flag unchanged.
                Exit Sub
        End Select

        ' Cleared so that FormClosing does not ask to discard data that was just recorded.
        datiModificati = False
        Me.Close()
    End Sub

    Private Sub Picimmagine_MouseDown(sender As Object, e As MouseEventArgs) Handles PicImmagine.MouseDown
        If e.Button = MouseButtons.Left Then
            DC.isDragging = True
            DC.lastMousePos = e.Location
        End If
    End Sub

    Private Sub Picimmagine_MouseMove(sender As Object, e As MouseEventArgs) Handles PicImmagine.MouseMove
        ' Horizontal motion turns around Y and vertical motion around X, at half a degree per
        ' pixel. angRotZ is only wrapped here.
        If DC.isDragging Then
            Dim dx = e.X - DC.lastMousePos.X
            Dim dy = e.Y - DC.lastMousePos.Y

            DC.angRotY += dx * 0.5F   ' Sensibilità regolabile
            DC.angRotX += dy * 0.5F

            ' Manteniamo gli angoli in intervallo 0–360
            DC.angRotX = (DC.angRotX + 360) Mod 360
            DC.angRotY = (DC.angRotY + 360) Mod 360
            DC.angRotZ = (DC.angRotZ + 360) Mod 360

            DC.lastMousePos = e.Location
            PicImmagine.Invalidate() ' richiede ridisegno Paint
        End If
    End Sub
    Private Sub Picimmagine_MouseUp(sender As Object, e As MouseEventArgs) Handles PicImmagine.MouseUp
        If e.Button = MouseButtons.Left Then
            DC.isDragging = False
        End If
    End Sub

    Private Sub Picimmagine_MouseWheel(sender As Object, e As MouseEventArgs) Handles PicImmagine.MouseWheel
        ' Each wheel notch scales the zoom by 1.1 or 0.9, whatever the size of Delta, and the
        ' result is clamped between percZoomMin and 100000.
        Dim oldZoom = DC.percZoom

        ' Differenza dell'origine dalla pos stampata
        Dim dx = e.X - DC.X0
        Dim dy = DC.Y0 - e.Y

        ' Variazione del fattore di zoom
        If e.Delta > 0 Then
            DC.percZoom *= 1.1F
        Else
            DC.percZoom *= 0.9F
        End If
        If DC.percZoom <= percZoomMin Then
            Beep()
            DC.percZoom = percZoomMin
        End If
        If DC.percZoom > 100000 Then
            Beep()
            DC.percZoom = 100000
        End If
        ' correggiamo X0 e Y0, in modo che il punto stampato dalla posizione del mouse
        ' non cambi, e quindi l'immagine zooma mantendo il punto sotto al mouse come
        ' se fosse "fissato" 
        DC.X0 = e.X - dx * (DC.percZoom / oldZoom)
        DC.Y0 = e.Y + dy * (DC.percZoom / oldZoom)

        PicImmagine.Invalidate()  '  richiede ridisegno Paint
    End Sub

    Private Sub Picimmagine_Paint(sender As Object, e As PaintEventArgs) Handles PicImmagine.Paint
        ' The drawing helpers draw on DC.Output. It is set from the Paint event, so it is valid
        ' only while the event runs.
        DC.Output = e.Graphics
        'Cancellazione
        If TxtFileImmagine.Text <> "" Then e.Graphics.Clear(My.Settings.ColoreSfondo)
        'Fine Cancellazione

        DisegnaimmagineInAnteprima()
    End Sub
    Private Sub TextBox_KeyPress(sender As Object, e As KeyPressEventArgs) Handles TxtX.KeyPress,
                                                                                      TxtY.KeyPress,
                                                                                      TxtZ.KeyPress,
                                                                                      TxtL.KeyPress,
                                                                                      TxtH.KeyPress,
                                                                                      TxtAlfa.KeyPress,
                                                                                      TxtBeta.KeyPress,
                                                                                      TxtGamma.KeyPress
        ' Turns a typed point into a comma, so IsNumeric/CDbl parse the value under a
        ' comma-decimal culture. Only these eight boxes are hooked; the scale and AngTrama boxes
        ' keep the point.
        If e.KeyChar = "."c Then e.KeyChar = ","c
    End Sub

    Private Sub DisegnaimmagineInAnteprima()
        ' The grid, light and image are drawn only once a file name is set.
        If Not TxtFileImmagine.Text = "" Then
            'Disegno La Griglia
            DisegnaGrigliaPianoZ(DC)
            'disegno L'immagine
            ' Luce
            If My.Settings.LuceAttiva Then
                Dim X0 As Single = My.Settings.LuceX
                Dim Y0 As Single = My.Settings.LuceY
                Dim Z0 As Single = My.Settings.LuceZ
                ' A light position of (0,0,0) in the settings means no fixed light. The light is
                ' then placed from the current view angles at a distance of 100 on each axis, so
                ' it follows the rotation.
                If X0 = 0 And Y0 = 0 And Z0 = 0 Then
                    ' Calcolare la posizione della luce in base alla vista assonometrica attuale
                    Dim posLuce = CalcolaPosizioneLuceDallaVista(
                            CSng(DC.angRotX),
                            CSng(DC.angRotY),
                            CSng(DC.angRotZ),
                            100.0F, 100.0F, 100.0F
                        )
                    ' Usa posLuce.X, posLuce.Y, posLuce.Z come posizione della fonte luminosa
                    X0 = CSng(posLuce.X)
                    Y0 = CSng(posLuce.Y)
                    Z0 = CSng(posLuce.Z)
                End If
                DC.LuceX = X0
                DC.LuceY = Y0
                DC.LuceZ = Z0
            End If
            Try
                ' Any exception from drawing the image is swallowed, so the axes and the position
                ' label are still painted.
                DisegnaImmagine(Immagine, DC, DC.ColoreSfondo, False)
            Catch
            End Try
        End If

        'Disegno Assi Cartesiani
        Dim pO As New Point3D(0, 0, 0)
        If DC.DisAssi Then DisegnaAssi(pO, 3, DC)
        'Disegno Coord. item in prima posizione
        Dim p3 = Immagine.Posizione
        Dim p = Proietta(Ruota3Dglobale(Immagine.Posizione, DC), DC)
        ' The label starts 85 px left of the projected position, with the coordinates one 10 px
        ' line below it.
        p.X = p.X - 85
        Using fnt As New Font("Arial", 8)
            DC.Output.DrawString("Posizione", fnt, Brushes.Black, p)
            p.Y = p.Y + 10
            DC.Output.DrawString(
                "(" & Format(p3.X, "0.00") & ";" &
                Format(p3.Y, "0.00") & ";" &
                Format(p3.Z, "0.00") & ")",
                fnt, Brushes.Black, p)
        End Using
        'disegno origine e linee quota
        Dim pB1 As PointF = Proietta(Ruota3Dglobale(pO, DC), DC)
        Dim pB2 As PointF = Proietta(Ruota3Dglobale(Immagine.Posizione, DC), DC)
        ' A grey line from the origin to the image position, with a dot of radius 0.5·zoom/100 px
        ' at the position (0.15 px at the starting zoom of 30).
        DC.Output.DrawLine(Pens.LightGray, pB1, pB2)
        Dim RR As Single = 0.5 * DC.percZoom / 100
        DC.Output.FillEllipse(Brushes.Black, pB2.X - RR, pB2.Y - RR, 2 * RR, 2 * RR)

    End Sub

    Private Sub FrmimmagineA_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        ' Sotto Mono il DialogResult OK del pulsante di registrazione chiude la scheda (FormClosing)
        ' prima del suo Click: chi registra non deve sentirsi chiedere di uscire senza salvare.
        If datiModificati AndAlso DialogResult <> DialogResult.OK Then
            If MsgBox("Attenzione!" & vbCrLf &
                      "I dati inseriti non sono stati registrati" & vbCrLf &
                      "Confermare l'uscita senza salvare?", vbExclamation + vbYesNo) = MsgBoxResult.No Then
                e.Cancel = True
                Exit Sub
            Else
                ' The edits went live into the shared object in Immagini, so the values are
                ' reloaded from the database to undo them.
                If IDImmagine > -1 Then
                    'ripristiniamo come era stata letta all'apertura del dialogo 
                    ' perchè l'utente ha annullato le modifiche apportate
                    Dim Lettura = DB_LeggiImmagine(IDImmagine, Nothing)
                    If Not Lettura Is Nothing Then
                        With Immagine
                            .Posizione = Lettura.Posizione
                            .NomeFile = Lettura.NomeFile
                            .Larghezza = Lettura.Larghezza
                            .Altezza = Lettura.Altezza
                            .Alfa = Lettura.Alfa
                            .Beta = Lettura.Beta
                            .Gamma = Lettura.Gamma
                            .Layout = Lettura.Layout
                            .ScalaX = Lettura.ScalaX
                            .ScalaY = Lettura.ScalaY
                            .AngTrama = Lettura.AngTrama
                        End With
                    Else
                        MsgBox("Attenzione!" & vbCrLf &
                                "L'immagine specificata non esiste nel database." & vbCrLf &
                                "Si consiglia di chiudere e riaprire il file.", MsgBoxStyle.Critical, "Database Corrupted")
                    End If
                Else
                    ' For a new image begun by the draw command, the cancellation is written to
                    ' the command history.
                    If ComandoDisegno.Descr = "Disegna Immagine" Then
                        ScriviComandoStorico(Space(15) & "Comando Annullato" & vbCr, Nothing)
                    End If
                End If
            End If
        End If

        ' Reached unless the user declines to leave. The position is saved under the same keys
        ' that Load reads.
        My.Settings.FrmOggetti_Left = Me.Left
        My.Settings.FrmOggetti_Top = Me.Top
        My.Settings.Save()
        OggettoAttivo = Nothing
    End Sub
    Private Sub BtnAnnulla_Click(sender As Object, e As EventArgs) Handles BtnAnnulla.Click
        Me.Close()
    End Sub

    Private Sub TxtX_TextChanged(sender As Object, e As EventArgs) Handles TxtX.TextChanged
        If IsNumeric(TxtX.Text) Then
            ' A text that is not numeric, such as a lone "-" while typing, keeps the previous
            ' value and does not mark the data as changed.
            Immagine.Posizione.X = CDbl(TxtX.Text)
            PicImmagine.Invalidate()
            datiModificati = True
        End If
    End Sub

    Private Sub TxtY_TextChanged(sender As Object, e As EventArgs) Handles TxtY.TextChanged
        If IsNumeric(TxtY.Text) Then
            Immagine.Posizione.Y = CDbl(TxtY.Text)
            PicImmagine.Invalidate()
            datiModificati = True
        End If
    End Sub

    Private Sub TxtZ_TextChanged(sender As Object, e As EventArgs) Handles TxtZ.TextChanged
        If IsNumeric(TxtZ.Text) Then
            Immagine.Posizione.Z = CDbl(TxtZ.Text)
            PicImmagine.Invalidate()
            datiModificati = True
        End If
    End Sub
    Private Sub TxtL_TextChanged(sender As Object, e As EventArgs) Handles TxtL.TextChanged
        If IsNumeric(TxtL.Text) Then
            Immagine.Larghezza = CSng(TxtL.Text)
        Else
            ' Unlike the other boxes, a non-numeric or empty text stores 0 and still marks a
            ' change. 0 is the value MostraDatiImmagine shows as an empty box.
            Immagine.Larghezza = 0
        End If
        PicImmagine.Invalidate()
        datiModificati = True
    End Sub
    Private Sub TxtH_TextChanged(sender As Object, e As EventArgs) Handles TxtH.TextChanged
        If IsNumeric(TxtH.Text) Then
            Immagine.Altezza = CSng(TxtH.Text)
        Else
            Immagine.Altezza = 0
        End If
        PicImmagine.Invalidate()
        datiModificati = True
    End Sub
    Private Sub TxtAlfa_TextChanged(sender As Object, e As EventArgs) Handles TxtAlfa.TextChanged
        If IsNumeric(TxtAlfa.Text) Then
            Immagine.Alfa = CSng(TxtAlfa.Text)
            PicImmagine.Invalidate()
            datiModificati = True
        End If
    End Sub

    Private Sub TxtBeta_TextChanged(sender As Object, e As EventArgs) Handles TxtBeta.TextChanged
        If IsNumeric(TxtBeta.Text) Then
            Immagine.Beta = CSng(TxtBeta.Text)
            PicImmagine.Invalidate()
            datiModificati = True
        End If
    End Sub

    Private Sub TxtGamma_TextChanged(sender As Object, e As EventArgs) Handles TxtGamma.TextChanged
        If IsNumeric(TxtGamma.Text) Then
            Immagine.Gamma = CSng(TxtGamma.Text)
            PicImmagine.Invalidate()
            datiModificati = True
        End If
    End Sub
    Private Sub TxtFileImmagine_TextChanged(sender As Object, e As EventArgs) Handles TxtFileImmagine.TextChanged
        Immagine.NomeFile = TxtFileImmagine.Text
        PicImmagine.Invalidate()
        datiModificati = True
        ShowDimensBmp()
    End Sub
    Private Sub ShowDimensBmp()
        ' The "?" placeholders stay when no image is found. The proportion buttons then read the
        ' size as 0.
        lblW.Text = "?"
        lblH.Text = "?"
        TextBox2.Text = "? m"
        TextBox1.Text = "? m"
        Dim fullPath = Immagine.NomeFile
        If Not String.IsNullOrWhiteSpace(fullPath) Then
            ' A bare name is resolved against DirFileImage, where BtnSfoglia puts picked files; a
            ' rooted path is used as it is.
            If Not System.IO.Path.IsPathRooted(fullPath) Then
                fullPath = System.IO.Path.Combine(ModD3d25.DirFileImage, fullPath)
            End If
            If System.IO.File.Exists(fullPath) Then
                Dim cachedImage = ImageCache.GetBitmapWithScale(fullPath)
                If cachedImage.Item1 IsNot Nothing Then
                    Dim w = cachedImage.Item1.Width
                    Dim h = cachedImage.Item1.Height
                    lblW.Text = w.ToString("0.#")
                    lblH.Text = h.ToString("0.#")
                    Dim dpiX = cachedImage.Item2
                    Dim dpiY = cachedImage.Item3
                    ' The pixel size is divided by the scale returned with the bitmap
                    ' (Item2/Item3): 2000 px at 1000 gives 2 m. A scale of 0 or less shows 0.
                    Dim widthInM As Single = If(dpiX > 0, w / dpiX, 0.0F)   ' in metri
                    Dim HeightInM As Single = If(dpiY > 0, h / dpiY, 0.0F)
                    TextBox2.Text = widthInM.ToString("0.###") & " m."
                    TextBox1.Text = HeightInM.ToString("0.###") & " m."
                End If
            End If
        End If
    End Sub
    Private Sub PictureBox1_Click(sender As Object, e As EventArgs) Handles PictureBox1.Click
        ' Proporziona L in base a H
        Dim w0 As Single = If(IsNumeric(lblW.Text), lblW.Text, 0)
        Dim h0 As Single = If(IsNumeric(lblH.Text), lblH.Text, 0)
        Dim h1 As Single = If(IsNumeric(TxtH.Text), TxtH.Text, 0)
        Dim W1 As Single = 0
        ' Keeps the pixel aspect ratio: an 800×600 image with H = 3 gives L = 3·800/600 = 4. An
        ' unknown size ("?") gives 0. The result is rounded to two decimals and passes through
        ' TxtL_TextChanged.
        If Not h0 = 0 Then W1 = h1 * w0 / h0
        TxtL.Text = W1.ToString("0.##")
    End Sub

    Private Sub PictureBox5_Click(sender As Object, e As EventArgs) Handles PictureBox5.Click
        ' Proporziona H in base a L
        Dim w0 As Single = If(IsNumeric(lblW.Text), lblW.Text, 0)
        Dim h0 As Single = If(IsNumeric(lblH.Text), lblH.Text, 0)
        Dim w1 As Single = If(IsNumeric(TxtL.Text), TxtL.Text, 0)
        Dim h1 As Single = 0
        ' Mirror of the L-from-H button: an 800×600 image with L = 4 gives H = 4·600/800 = 3.
        If Not w0 = 0 Then h1 = w1 * h0 / w0
        TxtH.Text = h1.ToString("0.##")
    End Sub

    Private Sub CmbImageLayout_SelectedIndexChanged(sender As Object, e As EventArgs) Handles CmbImageLayout.SelectedIndexChanged
        ' Uses the combo's text, which is also what MostraDatiImmagine writes back from
        ' Immagine.Layout.
        Immagine.Layout = CmbImageLayout.Text
        PicImmagine.Invalidate()
        datiModificati = True
    End Sub

    Private Sub TxtAngTrama_TextChanged(sender As Object, e As EventArgs) Handles TxtAngTrama.TextChanged
        If IsNumeric(TxtAngTrama.Text) Then
            Immagine.AngTrama = CSng(TxtAngTrama.Text)
            PicImmagine.Invalidate()
            datiModificati = True
        End If
    End Sub

    Private Sub TxtScalaXImg_TextChanged(sender As Object, e As EventArgs) Handles TxtScalaXImg.TextChanged
        If IsNumeric(TxtScalaXImg.Text) Then
            Immagine.ScalaX = CSng(TxtScalaXImg.Text)
            PicImmagine.Invalidate()
            datiModificati = True
        End If
    End Sub

    Private Sub TxtScalaYImg_TextChanged(sender As Object, e As EventArgs) Handles TxtScalaYImg.TextChanged
        If IsNumeric(TxtScalaYImg.Text) Then
            Immagine.ScalaY = CSng(TxtScalaYImg.Text)
            PicImmagine.Invalidate()
            datiModificati = True
        End If
    End Sub

    Private Sub PicImmagine_Click(sender As Object, e As EventArgs) Handles PicImmagine.Click

    End Sub

    Private Sub CmbImageLayout_TextChanged(sender As Object, e As EventArgs) Handles CmbImageLayout.TextChanged
        ' The scale boxes are tinted only when the layout text is exactly "Stira". The handler
        ' reacts to text changes, including those made by MostraDatiImmagine.
        TxtScalaXImg.BackColor = If(CmbImageLayout.Text = "Stira", Color.Lavender, SystemColors.Window)
        TxtScalaYImg.BackColor = If(CmbImageLayout.Text = "Stira", Color.Lavender, SystemColors.Window)
    End Sub
End Class

' Edits a single circle (Cerchio) and previews it in a 3D view that can be rotated and zoomed.
' When IDCerchio names a circle, the form takes that instance from ModD3d25.Cerchi; otherwise it
' starts a new one. Each control edit writes straight into Cerchio, sets datiModificati and
' invalidates PicCerchio, whose Paint handler redraws through the view state held in DC. Button1
' commits by its caption (add, modify or delete), updating the list and the database. Unless an
' undo/redo or property operation is already running, it also records an undo step, using the
' snapshot serAnte taken at load as the "before" state. Closing with unsaved edits either cancels,
' or reloads the stored circle from the database so the shown object drops the edits.
Imports TORSALIN

Public Class FrmCerchio
    ''' <summary>
    ''' -1 means a new circle; any other value is looked up in Load, so it must be set before the
    ''' form is shown.
    ''' </summary>
    Public IDCerchio As Integer = -1
    ''' <summary>
    ''' When editing, Load replaces this with the instance found in ModD3d25.Cerchi, so edits act on
    ''' that object before anything is saved.
    ''' </summary>
    Dim Cerchio As New Cerchio
    ''' <summary>
    ''' Set by every edit, reset after Load fills the controls and after a commit; FormClosing asks
    ''' before discarding only while it is True.
    ''' </summary>
    Private datiModificati As Boolean = False
    ''' <summary>
    ''' View state of the preview only: zoom (pixels per unit), screen origin X0/Y0, view rotation,
    ''' drag state and grid settings.
    ''' </summary>
    Private DC As New DrawContext
    ''' <summary>
    ''' Serialized state of the circle as loaded, used as the "before" image for undo; empty for a
    ''' new circle.
    ''' </summary>
    Dim serAnte As String = ""

    ''' <summary>
    ''' Closing still passes through FormClosing, which prompts if datiModificati is set.
    ''' </summary>
    Private Sub Button2_Click(sender As Object, e As EventArgs) Handles Button2.Click
        Me.Close()
    End Sub

    Private Sub FrmCerchio_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' The saved position is used only when the stored Left is positive, so a form saved at the
        ' screen's left edge reopens at its default place.
        If My.Settings.FrmOggetti_Left > 0 Then
            Me.Left = CInt(My.Settings.FrmOggetti_Left)
            Me.Top = CInt(My.Settings.FrmOggetti_Top)
        End If
        ' The image panel is laid over Panel3, just below the toolbar, and stays hidden until the
        ' image fill is chosen.
        PanelImmagine.Left = Panel3.Left
        PanelImmagine.Top = Panel3.Top + ToolStrip1.Top
        PanelImmagine.Visible = False

        If IDCerchio > -1 Then
            Cerchio = ModD3d25.Cerchi.FirstOrDefault(Function(o) o.ID = IDCerchio)
            Me.Text = Me.Text & " #" & IDCerchio.ToString
            ' Snapshot taken before any edit, so undo can restore the state as it was on opening.
            serAnte = ModUndoRedo.OggettoToString(Cerchio)
        Else
            Cerchio = New Cerchio
            Me.Text = Me.Text & " #New"
            serAnte = ""
        End If

        ' Filling the text boxes fires their TextChanged handlers, which set datiModificati; that
        ' is why it is reset to False at the end of Load.
        MostraDatiCerchio()
        With DC
            .Output = Nothing
            .area = PicCerchio.Size
            ' percZoom is the number of pixels per drawing unit, as the X0/Y0 formulas below show.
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
        ' Inizializza i parametri di zoom
        Dim proiettato As Point3D = ModD3d25.Ruota3Dglobale(Cerchio.Centro, DC)
        DC.X0 = 0.5 * PicCerchio.Width - proiettato.X * DC.percZoom
        DC.Y0 = 0.5 * PicCerchio.Height + proiettato.Y * DC.percZoom
        datiModificati = False
        TextBox1.Select()
    End Sub

    Private Sub MostraDatiCerchio()
        ' "0.######" shows up to six decimals with no trailing zeros, using the current culture's
        ' decimal separator.
        TextBox1.Text = Cerchio.Centro.X.ToString("0.######")
        TextBox2.Text = Cerchio.Centro.Y.ToString("0.######")
        TextBox3.Text = Cerchio.Centro.Z.ToString("0.######")
        TextBox4.Text = Cerchio.Raggio.ToString("0.######")
        CBtipoLin.Text = Cerchio.TipoLinea
        Button3.BackColor = Cerchio.ColoreLinea
        TextBox5.Text = Cerchio.SpessoreLinea.ToString("0.######")
        Button4.BackColor = Cerchio.ColoreRiempimento
        ' ImpostaCampitura also writes the value back into Cerchio.Campitura and repaints.
        ImpostaCampitura(Cerchio.Campitura)
        TextBox6.Text = Cerchio.Alfa.ToString("0.######")
        TextBox7.Text = Cerchio.Beta.ToString("0.######")
        TextBox8.Text = Cerchio.Gamma.ToString("0.######")
    End Sub

    ''' <summary>
    ''' Unchecks all four fill buttons, then checks one. Any value other than the three named fills,
    ''' including "Immagine" or an empty string, checks button 4.
    ''' </summary>
    Private Sub ImpostaCampitura(Tipo As String)
        ToolStripButton1.Checked = False
        ToolStripButton2.Checked = False
        ToolStripButton3.Checked = False
        ToolStripButton4.Checked = False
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
        If Tipo = "Immagine" Then
            TxtCampituraOggetti.Text = Tipo & " (" & Cerchio.Immagine & ")"
        Else
            TxtCampituraOggetti.Text = Tipo
        End If
        ' Called from Load, this reassigns the value just read; from the buttons it is where the
        ' new fill is stored.
        Cerchio.Campitura = Tipo
        PicCerchio.Invalidate()
    End Sub

    Private Sub ToolStripButton1_Click(sender As Object, e As EventArgs) Handles ToolStripButton1.Click
        datiModificati = True
        ImpostaCampitura("Trasparente")
    End Sub

    Private Sub ToolStripButton2_Click(sender As Object, e As EventArgs) Handles ToolStripButton2.Click
        datiModificati = True
        ImpostaCampitura("Semitrasparente")
    End Sub

    Private Sub ToolStripButton3_Click(sender As Object, e As EventArgs) Handles ToolStripButton3.Click
        datiModificati = True
        ImpostaCampitura("Opaco")
    End Sub

    ''' <summary>
    ''' Only opens the image panel, prefilled from the current Immagine string. The fill becomes
    ''' "Immagine" only when BtnApply is pressed, yet the form already counts as modified.
    ''' </summary>
    Private Sub ToolStripButton4_Click(sender As Object, e As EventArgs) Handles ToolStripButton4.Click
        datiModificati = True
        Dim campi() As String = New String() {}
        Dim BDati As String = Cerchio.Immagine
        If Not String.IsNullOrEmpty(BDati) Then
            Dim NomeImmagine As String
            Dim ScalaXImmagine As Single = 1
            Dim ScalaYImmagine As Single = 1
            Dim AlfaImmagine As Single = 0
            Dim LayoutImage As String = ""
            ' In bDati il formato può essere o solo la stringa con il nome del file, 
            ' oppure la stringa con il nome del file seguita da ";" e i vari campi: ScalaXImmagine;ScalaYImmagine;AlfaImmagine;ImageLayout
            ' NomeImmagine: stringa
            ' ScalaX: single - default 1.0
            ' ScalaY: single - default 1.0
            ' Alfa: single - default 0.0
            ' Layout: stringa = "Nessuna", "Ripeti", "Ripeti Specchiando", "Stira"
            campi = BDati.Split(";"c)
            ' Split returns at least one element for any non-empty string, so the name is always
            ' read. "a.png" alone leaves scales 1, Alfa 0 and layout empty, while
            ' "a.png;2;3;45;Stira" fills all five fields.
            If campi.Length > 0 Then
                NomeImmagine = campi(0)
                TxtFileImmagine.Text = NomeImmagine
            End If
            If campi.Length > 1 Then
                ' CSng parses with the current culture and throws InvalidCastException on a field
                ' that is not a number.
                ScalaXImmagine = CSng(campi(1))
            End If
            If campi.Length > 2 Then
                ScalaYImmagine = CSng(campi(2))
            End If
            If campi.Length > 3 Then
                AlfaImmagine = CSng(campi(3))
            End If
            If campi.Length > 4 Then
                LayoutImage = campi(4)
            End If
            ' A scale of zero or less falls back to 1, the same rule BtnApply applies.
            If ScalaXImmagine <= 0 Then ScalaXImmagine = 1
            If ScalaYImmagine <= 0 Then ScalaYImmagine = 1
            TxtScalaXImg.Text = CStr(ScalaXImmagine)
            TxtScalaYImg.Text = CStr(ScalaYImmagine)
            TxtAlfaImg.Text = CStr(AlfaImmagine)
            CmbImageLayout.Text = LayoutImage
        End If
        ' While the panel is open, Enter triggers BtnApply and Esc no longer closes the form;
        ' BtnApply restores both buttons.
        Me.AcceptButton = BtnApply
        Me.CancelButton = Nothing
        PanelImmagine.Visible = True
    End Sub

    Private Sub Button4_Click(sender As Object, e As EventArgs) Handles Button4.Click
        ' Fill colour; only an OK in the dialog changes the circle.
        ColorDialog1.Color = Button4.BackColor
        ColorDialog1.FullOpen = True
        If ColorDialog1.ShowDialog() = DialogResult.OK Then
            Cerchio.ColoreRiempimento = ColorDialog1.Color
            Button4.BackColor = Cerchio.ColoreRiempimento
            PicCerchio.Invalidate()
            datiModificati = True
        End If
    End Sub

    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        ' The caller sets Button1's caption, and the caption chooses the action.
        Select Case Button1.Text
            Case "Registra", "Inserisci", "Aggiungi"
                ' While undo/redo is running, the list and database are changed without recording
                ' a new step, so replaying history does not add to it.
                If ModUndoRedo.UndoRedoInCorso = True Then
                    ModD3d25.Cerchi.Add(Cerchio)
                    ModFileDB.DB_AggiungiCerchio(Cerchio, -1, Nothing)
                Else
                    ModUndoRedo.BeginRigo("Aggiungi Cerchio")
                    ModD3d25.Cerchi.Add(Cerchio)
                    ModFileDB.DB_AggiungiCerchio(Cerchio, -1, Nothing)
                    ModUndoRedo.AddCreatedPost(Cerchio)
                End If
            Case "Modifica", "Registra Modifica"
                ' A modify is also left unrecorded while a property operation is running.
                If ModUndoRedo.UndoRedoInCorso = True OrElse ModUndoRedo.ProprietaInCorso = True Then
                    ModFileDB.DB_ModificaCerchio(Cerchio, Nothing)
                Else
                    ModUndoRedo.BeginRigo("Modifica Cerchio")
                    ' The "before" state is rebuilt from serAnte. If the snapshot is empty or
                    ' cannot be read back, the current, already edited Cerchio is recorded
                    ' instead.
                    If Not String.IsNullOrWhiteSpace(serAnte) Then
                        Dim o As IOggettoDraw = ModUndoRedo.OggettoFromString(serAnte)
                        If o IsNot Nothing Then
                            ModUndoRedo.AddModifiedAnte(o)
                        Else
                            ModUndoRedo.AddModifiedAnte(Cerchio)
                        End If
                    Else
                        ModUndoRedo.AddModifiedAnte(Cerchio)
                    End If
                    ' A modify updates only the database; the list entry is not touched here.
                    ModFileDB.DB_ModificaCerchio(Cerchio, Nothing)
                    ModUndoRedo.AddModifiedPost(Cerchio)
                End If
            Case "Elimina", "Conferma Elimina"
                If ModUndoRedo.UndoRedoInCorso = True Then
                    ' The list removal uses the object, while the database delete uses IDCerchio.
                    ModD3d25.Cerchi.Remove(Cerchio)
                    ModFileDB.DB_EliminaCerchio(IDCerchio, Nothing)
                Else
                    ModUndoRedo.BeginRigo("Elimina Cerchio")
                    If Not String.IsNullOrWhiteSpace(serAnte) Then
                        Dim o As IOggettoDraw = ModUndoRedo.OggettoFromString(serAnte)
                        If o IsNot Nothing Then
                            ModUndoRedo.AddDeletedAnte(o)
                        Else
                            ModUndoRedo.AddDeletedAnte(Cerchio)
                        End If
                    Else
                        ModUndoRedo.AddDeletedAnte(Cerchio)
                    End If
                    ModD3d25.Cerchi.Remove(Cerchio)
                    ModFileDB.DB_EliminaCerchio(IDCerchio, Nothing)
                End If
            Case Else
                ' An unknown caption shows a message and returns without closing, leaving
                ' datiModificati as it is.
                MsgBox("Comando: " & Button1.Text & " sconosciuto." & vbLf & "Contattare Acme Software", MsgBoxStyle.Information, Me.Text)
                Exit Sub
        End Select
        ' Cleared so that the FormClosing triggered by Close does not ask to discard.
        datiModificati = False
        Me.Close()
    End Sub

    Private Sub PicCerchio_MouseDown(sender As Object, e As MouseEventArgs) Handles PicCerchio.MouseDown
        If e.Button = MouseButtons.Left Then
            ' A left-button drag starts here; MouseMove rotates the view from the last stored
            ' position.
            DC.isDragging = True
            DC.lastMousePos = e.Location
        End If
    End Sub

    Private Sub PicCerchio_MouseMove(sender As Object, e As MouseEventArgs) Handles PicCerchio.MouseMove
        If DC.isDragging Then
            Dim deltaX As Integer = e.X - DC.lastMousePos.X
            Dim deltaY As Integer = e.Y - DC.lastMousePos.Y
            ' Each pixel of drag turns the view 0.5°: horizontal drag turns it about Y, vertical
            ' about X. A 20 px move to the right adds 10° to angRotY.
            DC.angRotY += deltaX * 0.5F
            DC.angRotX += deltaY * 0.5F
            ' Brings each angle back into 0..360: -5 becomes (355) Mod 360 = 355, and 370 becomes
            ' 10. angRotZ does not change while dragging, but it is kept in range too.
            DC.angRotX = (DC.angRotX + 360) Mod 360
            DC.angRotY = (DC.angRotY + 360) Mod 360
            DC.angRotZ = (DC.angRotZ + 360) Mod 360
            DC.lastMousePos = e.Location
            PicCerchio.Invalidate()
        End If
    End Sub

    Private Sub PicCerchio_MouseUp(sender As Object, e As MouseEventArgs) Handles PicCerchio.MouseUp
        If e.Button = MouseButtons.Left Then
            DC.isDragging = False
        End If
    End Sub

    Private Sub PicCerchio_MouseWheel(sender As Object, e As MouseEventArgs) Handles PicCerchio.MouseWheel
        ' Zooms by 10% per wheel step while keeping the point under the cursor fixed on screen.
        Dim oldPercZoom As Double = DC.percZoom
        ' Cursor offset from the origin in pixels, with Y flipped to point upward.
        Dim mousePosX As Double = e.X - DC.X0
        Dim mousePosY As Double = DC.Y0 - e.Y
        If e.Delta > 0 Then
            DC.percZoom *= 1.1F
        Else
            DC.percZoom *= 0.9F
        End If
        ' The zoom is clamped between ModDraw3D.percZoomMin and 100000, with a beep when a limit
        ' is hit.
        If DC.percZoom <= ModDraw3D.percZoomMin Then
            Beep()
            DC.percZoom = ModDraw3D.percZoomMin
        End If
        If DC.percZoom > 100000 Then
            Beep()
            DC.percZoom = 100000
        End If
        ' The offset is scaled by the ratio of new to old zoom. With X0 = 100, cursor at 300 and
        ' zoom 30 to 33: offset 200, new X0 = 300 - 220 = 80. The ratio uses the clamped zoom, so
        ' the anchor still holds at the limits.
        DC.X0 = e.X - mousePosX * (DC.percZoom / oldPercZoom)
        DC.Y0 = e.Y + mousePosY * (DC.percZoom / oldPercZoom)
        PicCerchio.Invalidate()
    End Sub

    Private Sub PicCerchio_Paint(sender As Object, e As PaintEventArgs) Handles PicCerchio.Paint
        ' The Graphics object is valid only during this event, so DC.Output is refreshed on every
        ' paint.
        DC.Output = e.Graphics
        ' The background is cleared only when the radius field holds a non-zero number, the same
        ' test the preview uses before drawing the grid and circle.
        If IsNumeric(TextBox4.Text) AndAlso CSng(TextBox4.Text) <> CDbl("0") Then
            e.Graphics.Clear(My.Settings.ColoreSfondo)
        End If
        DisegnaCerchioInAnteprima()
    End Sub

    Private Sub TextBox_KeyPress(sender As Object, e As KeyPressEventArgs) Handles _
        TextBox1.KeyPress, TextBox2.KeyPress, TextBox3.KeyPress, TextBox4.KeyPress, TextBox5.KeyPress,
        TextBox6.KeyPress, TextBox7.KeyPress, TextBox8.KeyPress, TxtScalaXImg.KeyPress,
        TxtScalaYImg.KeyPress, TxtAlfaImg.KeyPress
        ' Verifica se il tasto premuto è un punto decimale
        If e.KeyChar = "."c Then
            ' Sostituisci il punto decimale con la virgola
            e.KeyChar = ","c
        End If
    End Sub

    Private Sub CBtipoLin_SelectedIndexChanged(sender As Object, e As EventArgs) Handles CBtipoLin.SelectedIndexChanged
        datiModificati = True
        ' The line type is stored as the combo box text, not as an index.
        Cerchio.TipoLinea = CBtipoLin.Text
    End Sub

    Private Sub TextBox1_TextChanged(sender As Object, e As EventArgs) Handles TextBox1.TextChanged
        ' Only numeric text is applied; while the box holds partial input such as "-" or "",
        ' Cerchio keeps its previous value. TextBox2 to TextBox8 follow the same pattern.
        If IsNumeric(TextBox1.Text) Then
            Cerchio.Centro.X = CDbl(TextBox1.Text)
            PicCerchio.Invalidate()
            datiModificati = True
        End If
    End Sub

    Private Sub TextBox2_TextChanged(sender As Object, e As EventArgs) Handles TextBox2.TextChanged
        If IsNumeric(TextBox2.Text) Then
            Cerchio.Centro.Y = CDbl(TextBox2.Text)
            PicCerchio.Invalidate()
            datiModificati = True
        End If
    End Sub

    Private Sub TextBox3_TextChanged(sender As Object, e As EventArgs) Handles TextBox3.TextChanged
        If IsNumeric(TextBox3.Text) Then
            Cerchio.Centro.Z = CDbl(TextBox3.Text)
            PicCerchio.Invalidate()
            datiModificati = True
        End If
    End Sub

    Private Sub TextBox4_TextChanged(sender As Object, e As EventArgs) Handles TextBox4.TextChanged
        If IsNumeric(TextBox4.Text) Then
            ' A radius of 0 makes the preview skip the grid and the circle itself.
            Cerchio.Raggio = CSng(TextBox4.Text)
            PicCerchio.Invalidate()
            datiModificati = True
        End If
    End Sub

    Private Sub TextBox5_TextChanged(sender As Object, e As EventArgs) Handles TextBox5.TextChanged
        If IsNumeric(TextBox5.Text) Then
            Cerchio.SpessoreLinea = CSng(TextBox5.Text)
            PicCerchio.Invalidate()
            datiModificati = True
        End If
    End Sub

    Private Sub TextBox6_TextChanged(sender As Object, e As EventArgs) Handles TextBox6.TextChanged
        If IsNumeric(TextBox6.Text) Then
            Cerchio.Alfa = CSng(TextBox6.Text)
            PicCerchio.Invalidate()
            datiModificati = True
        End If
    End Sub

    Private Sub TextBox7_TextChanged(sender As Object, e As EventArgs) Handles TextBox7.TextChanged
        If IsNumeric(TextBox7.Text) Then
            Cerchio.Beta = CSng(TextBox7.Text)
            PicCerchio.Invalidate()
            datiModificati = True
        End If
    End Sub

    Private Sub TextBox8_TextChanged(sender As Object, e As EventArgs) Handles TextBox8.TextChanged
        If IsNumeric(TextBox8.Text) Then
            Cerchio.Gamma = CSng(TextBox8.Text)
            PicCerchio.Invalidate()
            datiModificati = True
        End If
    End Sub

    Private Sub Button3_Click(sender As Object, e As EventArgs) Handles Button3.Click
        ' Line colour; same pattern as the fill colour button.
        ColorDialog1.Color = Button3.BackColor
        ColorDialog1.FullOpen = True
        If ColorDialog1.ShowDialog() = DialogResult.OK Then
            Cerchio.ColoreLinea = ColorDialog1.Color
            Button3.BackColor = Cerchio.ColoreLinea
            PicCerchio.Invalidate()
            datiModificati = True
        End If
    End Sub

    Private Sub PicCerchio_Click(sender As Object, e As EventArgs) Handles PicCerchio.Click
    End Sub

    ''' <summary>
    ''' Draws the grid and the lit circle only for a non-zero numeric radius. It always draws the
    ''' axes (if enabled), the centre label and a guide line from the origin to the centre.
    ''' </summary>
    Private Sub DisegnaCerchioInAnteprima()
        'Anteprima Cerchio
        If IsNumeric(TextBox4.Text) AndAlso CSng(TextBox4.Text) <> 0 Then
            ModD3d25.DisegnaGrigliaPianoZ(DC)
            Dim colCerchio As Color = Cerchio.ColoreRiempimento
            Dim intensitaLuce As Single = 1.0F
            ' Without active lighting, intensitaLuce stays 1 and the fill colour is used
            ' unchanged.
            If My.Settings.LuceAttiva Then
                Dim LuceX As Single = My.Settings.LuceX
                Dim LuceY As Single = My.Settings.LuceY
                Dim LuceZ As Single = My.Settings.LuceZ
                ' A light position of all zeros in settings means the light is derived from the
                ' current view angles at distance parameters 100, 100, 100.
                If LuceX = 0 And LuceY = 0 And LuceZ = 0 Then
                    Dim posLuce As Point3D = ModD3d25.CalcolaPosizioneLuceDallaVista(CSng(DC.angRotX), CSng(DC.angRotY), CSng(DC.angRotZ), 100, 100, 100)
                    LuceX = CSng(posLuce.X)
                    LuceY = CSng(posLuce.Y)
                    LuceZ = CSng(posLuce.Z)
                End If
                DC.LuceX = LuceX
                DC.LuceY = LuceY
                DC.LuceZ = LuceZ
                Dim Raggio As Single = Cerchio.Raggio
                Dim CentroLoc As Point3D = Cerchio.Centro
                ' Two points one radius from the centre along local X and Y. Their offsets are
                ' rotated by Alfa/Beta/Gamma and added back, so the three points span the circle's
                ' plane. Centre (1,2,0), radius 3, no rotation gives (4,2,0) and (1,5,0).
                Dim raggioLoc As Point3D = New Point3D(CentroLoc.X + Raggio, CentroLoc.Y, CentroLoc.Z)
                Dim raggio1Loc As Point3D = New Point3D(CentroLoc.X, CentroLoc.Y + Raggio, CentroLoc.Z)
                Dim rotRaggioLoc As Point3D = ModD3d25.Ruota3Dlocale(New Point3D(raggioLoc.X - CentroLoc.X, raggioLoc.Y - CentroLoc.Y, raggioLoc.Z - CentroLoc.Z), Cerchio.Alfa, Cerchio.Beta, Cerchio.Gamma)
                raggioLoc = New Point3D(CentroLoc.X + rotRaggioLoc.X, CentroLoc.Y + rotRaggioLoc.Y, CentroLoc.Z + rotRaggioLoc.Z)
                Dim rotRaggio1Loc As Point3D = ModD3d25.Ruota3Dlocale(New Point3D(raggio1Loc.X - CentroLoc.X, raggio1Loc.Y - CentroLoc.Y, raggio1Loc.Z - CentroLoc.Z), Cerchio.Alfa, Cerchio.Beta, Cerchio.Gamma)
                raggio1Loc = New Point3D(CentroLoc.X + rotRaggio1Loc.X, CentroLoc.Y + rotRaggio1Loc.Y, CentroLoc.Z + rotRaggio1Loc.Z)
                ' The normal and the light direction are both computed from view-rotated
                ' coordinates, so they are compared in the same space.
                Dim centroProiettato = ModD3d25.Ruota3Dglobale(CentroLoc, DC)
                Dim raggioProiettato = ModD3d25.Ruota3Dglobale(raggioLoc, DC)
                Dim raggio1Proiettato = ModD3d25.Ruota3Dglobale(raggio1Loc, DC)
                Dim normaleCerchio As Vector3D = ModD3d25.CalcolaNormale({centroProiettato, raggioProiettato, raggio1Proiettato})
                Dim puntoLuce As Point3D = New Point3D(LuceX, LuceY, LuceZ)
                Dim versoLuce As Vector3D = (New Vector3D(puntoLuce.X - centroProiettato.X, puntoLuce.Y - centroProiettato.Y, puntoLuce.Z - centroProiettato.Z)).Normalize
                ' Se il prodotto scalare tra normale e verso luce è negativo la normale viene invertita
                Dim prodotto As Double = Vector3D.Dot(normaleCerchio, versoLuce)
                ' Flipping the normal toward the light lights whichever face is turned to it, so
                ' the dot product used next is not negative.
                If prodotto < 0 Then
                    'voltata dalla parte opposta
                    normaleCerchio.X = -normaleCerchio.X
                    normaleCerchio.Y = -normaleCerchio.Y
                    normaleCerchio.Z = -normaleCerchio.Z
                End If
                ' The dot product has a floor of 0.2 and is then clamped to the settings'
                ' MinIntensitaLuce and MaxIntensitaLuce; a dot of 0.1 becomes 0.2 before that
                ' clamp.
                intensitaLuce = Math.Max(0.2F, CSng(Vector3D.Dot(normaleCerchio, versoLuce)))
                intensitaLuce = Math.Min(My.Settings.MaxIntensitaLuce, Math.Max(My.Settings.MinIntensitaLuce, intensitaLuce))
                colCerchio = ModD3d25.ApplicaIlluminazione(colCerchio, intensitaLuce)
            End If
            ModD3d25.DisegnaCerchio(Cerchio, colCerchio, DC, False)
        End If
        ' The axes are drawn from the world origin with length 3 only when DisAssi is set.
        Dim Assi As Point3D = New Point3D(0, 0, 0)
        If DC.DisAssi Then
            ModD3d25.DisegnaAssi(Assi, 3, DC)
        End If
        Dim puntoSel As Point3D = Cerchio.Centro
        Dim puntoProiettato As PointF = ModD3d25.Proietta(ModD3d25.Ruota3Dglobale(Cerchio.Centro, DC), DC)
        ' The label starts 60 px left of the projected centre and is moved down by radius × 1.01 ×
        ' zoom × cos(angRotX). Radius 2, zoom 30 and angRotX 300° give 2 × 1.01 × 30 × 0.5 = 30.3
        ' px.
        puntoProiettato.X -= 60
        puntoProiettato.Y = CSng(puntoProiettato.Y + Cerchio.Raggio * 1.01F * DC.percZoom * Math.Cos((DC.angRotX * Math.PI / 180)))
        Using fnt As New Font("Arial", 8)
            ' The label shows world coordinates of the centre, not screen coordinates, rounded to
            ' two decimals.
            DC.Output.DrawString("Centro (" & Format(puntoSel.X, "0.00") & ";" & Format(puntoSel.Y, "0.00") & ";" & Format(puntoSel.Z, "0.00") & ")", fnt, Brushes.Black, puntoProiettato)
        End Using
        puntoProiettato = ModD3d25.Proietta(ModD3d25.Ruota3Dglobale(Assi, DC), DC)
        Dim centroProiettato2D As PointF = ModD3d25.Proietta(ModD3d25.Ruota3Dglobale(Cerchio.Centro, DC), DC)
        ' A light grey line links the projected origin to the projected centre.
        DC.Output.DrawLine(Pens.LightGray, puntoProiettato, centroProiettato2D)
    End Sub

    Private Sub PicCerchio_LocationChanged(sender As Object, e As EventArgs) Handles PicCerchio.LocationChanged

    End Sub

    Private Sub FrmCerchioA_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        Dim i As Integer
        ' Under Mono the DialogResult of Button1 closes the form (FormClosing) before Button1_Click
        ' runs, so saving must not ask to discard.
        If datiModificati AndAlso Me.DialogResult <> Windows.Forms.DialogResult.OK Then
            i = MsgBox("Attenzione!" & vbCrLf &
                       "I dati inseriti non sono stati registrati" & vbCrLf &
                       "Confermare l'uscita senza salvare?",
                       MsgBoxStyle.Critical Or MsgBoxStyle.YesNo Or MsgBoxStyle.Question)
            If i = vbNo Then
                ' Cancelling the close also skips saving the window position below.
                e.Cancel = True
                Exit Sub
            Else
                ' A new circle (ID -1) has nothing stored to reload; its edits are simply dropped
                ' with the form.
                If IDCerchio > -1 Then
                    ' Ricarica il Cerchio dal db in modo che sullo schermo appaiano i dati registrati
                    Dim lineaLetta = ModFileDB.DB_LeggiCerchio(IDCerchio, Nothing)
                    ' sovrascrivi gli attributi di cerchio
                    If lineaLetta IsNot Nothing Then
                        ' Each stored attribute is copied onto the existing Cerchio object rather
                        ' than replacing the reference; the ID is not copied.
                        With Cerchio
                            .Centro = lineaLetta.Centro
                            .Raggio = lineaLetta.Raggio
                            .Alfa = lineaLetta.Alfa
                            .Beta = lineaLetta.Beta
                            .Gamma = lineaLetta.Gamma
                            .TipoLinea = lineaLetta.TipoLinea
                            .ColoreLinea = lineaLetta.ColoreLinea
                            .SpessoreLinea = lineaLetta.SpessoreLinea
                            .Campitura = lineaLetta.Campitura
                            .ColoreRiempimento = lineaLetta.ColoreRiempimento
                            .Immagine = lineaLetta.Immagine
                        End With
                    Else
                        ' The message appears when no stored circle has this ID; the object then
                        ' keeps the unsaved edits.
                        MsgBox("Attenzione!" & vbCrLf &
                               "Il Cerchio specificato non esiste nel database." & vbCrLf &
                               "Si consiglia di chiudere e riaprire il file.",
                               MsgBoxStyle.Critical, "Database Corrupted")
                    End If
                End If
            End If
        End If
        ' Reached only when the form really closes. Load reads this position back, provided Left
        ' is positive.
        My.Settings.FrmOggetti_Left = Me.Left
        My.Settings.FrmOggetti_Top = Me.Top
        My.Settings.Save()
        ' Clears the active object once the form is closed.
        ModD3d25.OggettoAttivo = Nothing
    End Sub


    ''' <summary>
    ''' Picks an image file and copies it into DirFileImage. If the copy fails, the previous file
    ''' name is kept.
    ''' </summary>
    Private Sub Button6_Click(sender As Object, e As EventArgs) Handles Button6.Click
        OpenFileDialog1.InitialDirectory = CStr(ModD3d25.DirFileImage)
        OpenFileDialog1.FileName = TxtFileImmagine.Text
        If OpenFileDialog1.ShowDialog() <> DialogResult.OK Then Exit Sub
        If OpenFileDialog1.FileName <> "" Then
            If Not CopiaInDirFileImage(OpenFileDialog1.FileName, Me.Text) Then Exit Sub
        End If
        ' Only the file name without a path is stored; BtnApply puts it at the start of the image
        ' descriptor.
        TxtFileImmagine.Text = OpenFileDialog1.SafeFileName
    End Sub

    ''' <summary>
    ''' Builds the descriptor "name;scaleX;scaleY;alfa;layout" that ToolStripButton4 parses.
    ''' Non-numeric fields fall back to 1, 1 and 0, and scales of zero or less become 1. "a.png", 2,
    ''' blank, 45 and Stira give "a.png;2.00;1.00;45.00;Stira", using the culture's decimal
    ''' separator.
    ''' </summary>
    Private Sub BtnApply_Click(sender As Object, e As EventArgs) Handles BtnApply.Click
        Dim Desc As String = TxtFileImmagine.Text
        Dim ScalaXImmagine As Single = 1
        Dim ScalaYImmagine As Single = 1
        Dim AlfaImmagine As Single = 0
        Dim LayoutImage As String = CmbImageLayout.Text
        If IsNumeric(TxtScalaXImg.Text) Then ScalaXImmagine = CSng(TxtScalaXImg.Text)
        If IsNumeric(TxtScalaYImg.Text) Then ScalaYImmagine = CSng(TxtScalaYImg.Text)
        If IsNumeric(TxtAlfaImg.Text) Then AlfaImmagine = CSng(TxtAlfaImg.Text)
        If ScalaXImmagine <= 0 Then ScalaXImmagine = 1
        If ScalaYImmagine <= 0 Then ScalaYImmagine = 1
        Desc = Desc & ";" & Format(ScalaXImmagine, "0.00") & ";" & Format(ScalaYImmagine, "0.00") & ";" & Format(AlfaImmagine, "0.00") & ";" & LayoutImage
        Cerchio.Immagine = Desc
        ' Immagine is set first so that the fill text shows the new descriptor.
        ImpostaCampitura("Immagine")
        PicCerchio.Invalidate()
        ' Restores the normal Enter and Esc buttons that ToolStripButton4 changed while the panel
        ' was open.
        Me.AcceptButton = Button1
        Me.CancelButton = Button2
        PanelImmagine.Visible = False
        datiModificati = True
    End Sub

    Private Sub TxtFileImmagine_TextChanged(sender As Object, e As EventArgs) Handles TxtFileImmagine.TextChanged
        ' Only repaints; Cerchio.Immagine does not change until BtnApply.
        PicCerchio.Invalidate()
    End Sub

    Private Sub CmbImageLayout_SelectedIndexChanged(sender As Object, e As EventArgs) Handles CmbImageLayout.SelectedIndexChanged
        ' With the "Stira" layout, both scale boxes are tinted lavender; every other layout
        ' restores the normal window colour.
        TxtScalaXImg.BackColor = If(CmbImageLayout.Text = "Stira", Color.Lavender, SystemColors.Window)
        TxtScalaYImg.BackColor = If(CmbImageLayout.Text = "Stira", Color.Lavender, SystemColors.Window)
    End Sub

    Private Sub TxtScalaXImg_TextChanged(sender As Object, e As EventArgs) Handles TxtScalaXImg.TextChanged
        ' Like TxtFileImmagine, the scale and angle boxes only trigger a repaint.
        PicCerchio.Invalidate()
    End Sub

    Private Sub TxtScalaYImg_TextChanged(sender As Object, e As EventArgs) Handles TxtScalaYImg.TextChanged
        PicCerchio.Invalidate()
    End Sub

    Private Sub TxtAlfaImg_TextChanged(sender As Object, e As EventArgs) Handles TxtAlfaImg.TextChanged
        PicCerchio.Invalidate()
    End Sub
End Class

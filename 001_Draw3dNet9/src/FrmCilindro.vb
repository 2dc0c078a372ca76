' Edits a single cylinder and shows a live 3D preview of it in PicCilindro. The cylinder is
' defined by two end points, a radius, three colours, a fill mode and two drawing flags. Load
' takes the cylinder whose ID matches IDCilindro from ModD3d25.Cilindri, or a new one, and keeps a
' serialized snapshot of it in serAnte. Every edit writes straight into that Cilindro object, sets
' datiModificati and invalidates the picture, whose Paint handler draws the scene through
' DisegnaOggetto. Button1 adds, modifies or deletes the cylinder according to its caption,
' recording undo steps unless an undo or redo is running. Closing with unsaved edits asks for
' confirmation and copies the stored values back from the database.
Option Explicit On
Imports TORSALIN
Imports System.Drawing.Drawing2D

Public Class FrmCilindro
    ''' <summary>
    ''' Set by the caller before Load runs. A value of -1 means a new cylinder; any other value
    ''' selects the cylinder to edit and is also the ID used when deleting and when reloading on
    ''' discard.
    ''' </summary>
    Public IDCilindro As Integer = -1
    ''' <summary>
    ''' Replaced in Load by the object found in ModD3d25.Cilindri or by a fresh instance, so the
    ''' initial instance created here is never drawn.
    ''' </summary>
    Private Cilindro As New Cilindro
    ''' <summary>
    ''' Set by every edit and cleared at the end of Load and after a commit. FormClosing reads it to
    ''' decide whether to ask before discarding.
    ''' </summary>
    Private datiModificati As Boolean = False
    ''' <summary>
    ''' Per-form view state: rotation angles, zoom, screen origin X0/Y0, drag state, light and the
    ''' Graphics to draw on. Because it is separate, rotating or zooming the preview leaves other
    ''' views unchanged.
    ''' </summary>
    Private DC As New DrawContext
    ''' <summary>
    ''' Snapshot taken by OggettoToString before any edit. Button1 deserializes it as the "before"
    ''' state for undo. It is empty for a new cylinder.
    ''' </summary>
    Dim serAnte As String = ""

    Private Sub Button2_Click(sender As Object, e As EventArgs) Handles Button2.Click
        Close()
    End Sub

    ''' <summary>
    ''' Faces are drawn only when the radius text is numeric and non-zero. The axes and the two
    ''' end-point labels are drawn in every case.
    ''' </summary>
    Private Sub DisegnaOggetto()
        If IsNumeric(TextBox7.Text) AndAlso CSng(TextBox7.Text) <> "0" Then
            Call ModD3d25.DisegnaGrigliaPianoZ(DC)

            Dim listaFacce As New HashSet(Of Faccia3D)
            ' The global zoom is set to this preview's zoom only for the ProiettaFacce call and
            ' then restored. Any code reading DCglobale.percZoom during projection therefore sees
            ' the preview's scale, and the main view keeps its own.
            Dim percZoomAnte As Double = ModD3d25.DCglobale.percZoom
            ModD3d25.DCglobale.percZoom = DC.percZoom
            Call ModD3d25.ProiettaFacce(listaFacce, Cilindro.GeneraFacce(-1), DC)
            ModD3d25.DCglobale.percZoom = percZoomAnte

            Dim luceX As Single = My.Settings.LuceX
            Dim luceY As Single = My.Settings.LuceY
            Dim luceZ As Single = My.Settings.LuceZ
            ' When all three light coordinates in the settings are zero, the light is placed
            ' relative to the current rotation from the offsets 100, 100, 100. It therefore
            ' follows the view as the user drags.
            If luceX = 0 And luceY = 0 And luceZ = 0 Then
                'calcola la posizione della luce rispetto la vista corrente
                Dim vLuce As Point3D = ModD3d25.CalcolaPosizioneLuceDallaVista(DC.angRotX, DC.angRotY, DC.angRotZ, 100, 100, 100)
                luceX = vLuce.X
                luceY = vLuce.Y
                luceZ = vLuce.Z
            End If
            DC.LuceX = luceX
            DC.LuceY = luceY
            DC.LuceZ = luceZ
            ' OggettoAttivo stays Nothing while the faces are drawn and is set to this cylinder
            ' only afterwards.
            ModD3d25.OggettoAttivo = Nothing
            ' Hidden faces are kept only when mostraNascoste is set. The rest are painted in
            ' descending MediaZ order: faces with larger mean depth go first and those with
            ' smaller depth are painted over them. ToList fixes the filtered set before sorting.
            For Each faccia As Faccia3D In listaFacce.Where(Function(f) f.mostraNascoste OrElse f.Visibile).ToList.OrderByDescending(Function(fx) fx.MediaZ)
                ' Faces whose projection produced no 2D points are skipped, so DisegnaFaccia
                ' always receives a non-empty polygon.
                If faccia.Punti2D IsNot Nothing AndAlso faccia.Punti2D.Length > 0 Then
                    Call ModD3d25.DisegnaFaccia(faccia, DC)
                End If
            Next
            ModD3d25.OggettoAttivo = Cilindro

        End If

        Dim puntoZ As New Point3D(0, 0, 0)
        If DC.DisAssi Then Call ModD3d25.DisegnaAssi(puntoZ, 3, DC)

        ' disegna punto test
        Dim P1 As Point3D = Cilindro.Punto1
        ' Each end point is rotated with the preview's angles, projected, then labelled with its
        ' coordinates to two decimals. A light gray line joins the projected origin to Punto1;
        ' Punto2 gets a label only.
        Dim pSuPic As PointF = ModD3d25.Proietta(ModD3d25.Ruota3Dglobale(P1, DC), DC)
        Using ft As New Font("Arial", 8)
            DC.Output.DrawString("(" & Format(P1.X, "0.00") & ";" & Format(P1.Y, "0.00") & ";" & Format(P1.Z, "0.00") & ")", ft, Brushes.Black, pSuPic)
        End Using
        Dim pZeroSuPic As PointF = ModD3d25.Proietta(ModD3d25.Ruota3Dglobale(puntoZ, DC), DC)
        DC.Output.DrawLine(Pens.LightGray, pZeroSuPic, pSuPic)

        Dim P2 As Point3D = Cilindro.Punto2
        pSuPic = ModD3d25.Proietta(ModD3d25.Ruota3Dglobale(P2, DC), DC)
        Using ft As New Font("Arial", 8)
            DC.Output.DrawString("(" & Format(P2.X, "0.00") & ";" & Format(P2.Y, "0.00") & ";" & Format(P2.Z, "0.00") & ")", ft, Brushes.Black, pSuPic)
        End Using

    End Sub

    ''' <summary>
    ''' Shared by all numeric fields. A typed period becomes a comma, so values are entered with a
    ''' comma decimal mark for the IsNumeric/CDbl/CSng conversions below.
    ''' </summary>
    Private Sub TextBox_KeyPress(sender As Object, e As KeyPressEventArgs) Handles TextBox7.KeyPress, TextBox6.KeyPress, TextBox5.KeyPress, TextBox4.KeyPress, TextBox3.KeyPress, TextBox2.KeyPress, TextBox1.KeyPress, TxtScalaYImg.KeyPress, TxtScalaXImg.KeyPress, TxtAlfaImg.KeyPress
        If e.KeyChar = "." Then e.KeyChar = ","
    End Sub

    ''' <summary>
    ''' The text-changed handlers apply a value only when the text is numeric. Partial input such as
    ''' "" or "-" leaves the previous value in Cilindro untouched until the text parses.
    ''' </summary>
    Private Sub TextBox1_TextChanged(sender As Object, e As EventArgs) Handles TextBox1.TextChanged
        If IsNumeric(TextBox1.Text) Then
            datiModificati = True
            Cilindro.Punto1.X = CDbl(TextBox1.Text)
            PicCilindro.Invalidate()
        End If
    End Sub

    Private Sub TextBox2_TextChanged(sender As Object, e As EventArgs) Handles TextBox2.TextChanged
        If IsNumeric(TextBox2.Text) Then
            datiModificati = True
            Cilindro.Punto1.Y = CDbl(TextBox2.Text)
            PicCilindro.Invalidate()
        End If
    End Sub

    Private Sub TextBox3_TextChanged(sender As Object, e As EventArgs) Handles TextBox3.TextChanged
        If IsNumeric(TextBox3.Text) Then
            datiModificati = True
            Cilindro.Punto1.Z = CDbl(TextBox3.Text)
            PicCilindro.Invalidate()
        End If
    End Sub

    Private Sub TextBox4_TextChanged(sender As Object, e As EventArgs) Handles TextBox4.TextChanged
        If IsNumeric(TextBox4.Text) Then
            datiModificati = True
            Cilindro.Punto2.X = CDbl(TextBox4.Text)
            PicCilindro.Invalidate()
        End If
    End Sub

    Private Sub TextBox5_TextChanged(sender As Object, e As EventArgs) Handles TextBox5.TextChanged
        If IsNumeric(TextBox5.Text) Then
            datiModificati = True
            Cilindro.Punto2.Y = CDbl(TextBox5.Text)
            PicCilindro.Invalidate()
        End If
    End Sub

    Private Sub TextBox6_TextChanged(sender As Object, e As EventArgs) Handles TextBox6.TextChanged
        If IsNumeric(TextBox6.Text) Then
            datiModificati = True
            Cilindro.Punto2.Z = CDbl(TextBox6.Text)
            PicCilindro.Invalidate()
        End If
    End Sub

    Private Sub TextBox7_TextChanged(sender As Object, e As EventArgs) Handles TextBox7.TextChanged
        If IsNumeric(TextBox7.Text) Then
            datiModificati = True
            Cilindro.Raggio = CDbl(TextBox7.Text)
            PicCilindro.Invalidate()
        End If
    End Sub

    ''' <summary>
    ''' The dialog opens on the button's current colour. Its Color is read back without checking the
    ''' dialog result, so datiModificati is set even when the colour stays the same.
    ''' </summary>
    Private Sub Button3_Click(sender As Object, e As EventArgs) Handles Button3.Click
        ColorDialog1.Color = Button3.BackColor
        ColorDialog1.FullOpen = True
        ColorDialog1.ShowDialog()
        Button3.BackColor = ColorDialog1.Color
        Cilindro.ColoreBaseSuperiore = Button3.BackColor
        datiModificati = True
        PicCilindro.Invalidate()
    End Sub

    Private Sub Button4_Click(sender As Object, e As EventArgs) Handles Button4.Click
        ColorDialog1.Color = Button4.BackColor
        ColorDialog1.FullOpen = True
        ColorDialog1.ShowDialog()
        Button4.BackColor = ColorDialog1.Color
        Cilindro.ColoreLati = Button4.BackColor
        datiModificati = True
        PicCilindro.Invalidate()
    End Sub

    Private Sub Button5_Click(sender As Object, e As EventArgs) Handles Button5.Click
        ColorDialog1.Color = Button5.BackColor
        ColorDialog1.FullOpen = True
        ColorDialog1.ShowDialog()
        Button5.BackColor = ColorDialog1.Color
        Cilindro.ColoreBaseInferiore = Button5.BackColor
        datiModificati = True
        PicCilindro.Invalidate()
    End Sub

    Private Sub FrmCilindro_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' The saved position is restored only when the stored Left is positive, so the first run
        ' keeps the designer position.
        If My.Settings.FrmOggetti_Left > 0 Then
            Me.Left = My.Settings.FrmOggetti_Left
            Me.Top = My.Settings.FrmOggetti_Top
        End If
        ' PanelImmagine is right-aligned with Panel6 and hidden; ToolStripButton4_Click shows it.
        PanelImmagine.Left = Panel6.Left + Panel6.Width - PanelImmagine.Width
        PanelImmagine.Top = Panel6.Top
        PanelImmagine.Visible = False
        If IDCilindro > -1 Then
            ' Cerca il Cilindro da modificare
            Cilindro = ModD3d25.Cilindri.FirstOrDefault(Function(o As Cilindro) o.ID = IDCilindro)

            Me.Text &= " #" & IDCilindro.ToString
            ' The snapshot is taken before MostraDatiCilindro runs, so it holds the untouched
            ' stored state.
            serAnte = OggettoToString(Cilindro)
        Else
            Cilindro = New Cilindro
            Me.Text &= " #New"
            serAnte = ""
        End If
        ' Filling the text boxes fires their TextChanged handlers, which write the same values
        ' back and set datiModificati, and ImpostaCampitura sets it too. That is why the flag is
        ' reset at the end of Load.
        Call MostraDatiCilindro()
        With DC
            .Output = Nothing
            .area = PicCilindro.Size
            ' The zoom scales the radius to about 30 screen units. For example, radius 5 gives
            ' zoom 6. A zero or negative radius falls back to 30.
            .percZoom = If(Cilindro.Raggio > 0, 30 / Cilindro.Raggio, 30)
            .xMouse = -10 : .yMouse = -10
            ' Angles are in degrees, the same 0–360 range MouseMove normalizes to.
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
        ' The midpoint of the two end points is rotated with the angles set just above, so this
        ' must follow the With block. The origin is shifted so that midpoint lands at the picture
        ' centre; Y is added because screen Y grows downward. Example: width 400, rotated centre X
        ' 2, zoom 6 gives X0 = 200 - 12 = 188.
        Dim centroOggetto As Point3D = ModD3d25.Ruota3Dglobale(0.5F * (Cilindro.Punto1 + Cilindro.Punto2), DC)
        DC.X0 = 0.5 * PicCilindro.Width - centroOggetto.X * DC.percZoom
        DC.Y0 = 0.5 * PicCilindro.Height + centroOggetto.Y * DC.percZoom
        datiModificati = False
        TextBox1.Select()
    End Sub

    ''' <summary>
    ''' The "0.######" format shows up to six decimals with no trailing zeros, so 2.5 shows one
    ''' decimal. The label texts set here also serve as toggle state for ToolStripButton5_Click and
    ''' ToolStripButton6_Click, so they must match the strings compared there exactly.
    ''' </summary>
    Private Sub MostraDatiCilindro()
        TextBox1.Text = Cilindro.Punto1.X.ToString("0.######")
        TextBox2.Text = Cilindro.Punto1.Y.ToString("0.######")
        TextBox3.Text = Cilindro.Punto1.Z.ToString("0.######")
        TextBox4.Text = Cilindro.Punto2.X.ToString("0.######")
        TextBox5.Text = Cilindro.Punto2.Y.ToString("0.######")
        TextBox6.Text = Cilindro.Punto2.Z.ToString("0.######")
        TextBox7.Text = Cilindro.Raggio.ToString("0.######")
        Button3.BackColor = Cilindro.ColoreBaseSuperiore
        Button4.BackColor = Cilindro.ColoreLati
        Button5.BackColor = Cilindro.ColoreBaseInferiore
        Call ImpostaCampitura(Cilindro.Campitura)
        If Cilindro.MostraFacceNascoste Then
            ToolStripButton5.Image = My.Resources.Cilindro2
            Label9.Text = "Disegna Facce non visibili"
        Else
            ToolStripButton5.Image = My.Resources.Cilindro3
            Label9.Text = "Non Disegnare Facce non visibili"
        End If
        If Cilindro.DisegnaLineeCostruzione Then
            ToolStripButton6.Image = My.Resources.Cilindro4
            Label1.Text = "Disegna Linee Costruzione"
        Else
            ToolStripButton6.Image = My.Resources.Cilindro2
            Label1.Text = "Non Disegnare Linee Costruzione"
        End If
    End Sub

    ''' <summary>
    ''' Exactly one fill button ends up checked. Any type other than the three named ones,
    ''' "Immagine" included, checks ToolStripButton4. Panel5 is visible only for the two transparent
    ''' modes. Calling this always marks the data as modified and repaints.
    ''' </summary>
    Private Sub ImpostaCampitura(Tipo As String)
        ToolStripButton1.Checked = False
        ToolStripButton2.Checked = False
        ToolStripButton3.Checked = False
        ToolStripButton4.Checked = False
        Select Case Tipo
            Case "Trasparente"
                ToolStripButton1.Checked = True
                Panel5.Visible = True
            Case "Semitrasparente"
                ToolStripButton2.Checked = True
                Panel5.Visible = True
            Case "Opaco"
                ToolStripButton3.Checked = True
                Panel5.Visible = False
            Case Else
                ToolStripButton4.Checked = True
                Panel5.Visible = False
        End Select
        If Tipo = "Immagine" Then
            TxtCampituraOggetti.Text = Tipo & " (" & Cilindro.Immagine & ")"
        Else
            TxtCampituraOggetti.Text = Tipo
        End If
        Cilindro.Campitura = Tipo
        datiModificati = True
        PicCilindro.Invalidate()
        ' lblMsgInvisibile is shown exactly when the fill is Trasparente and construction lines
        ' are off. ToolStripButton6_Click repeats the same test after toggling.
        If Cilindro.Campitura = "Trasparente" And Not Cilindro.DisegnaLineeCostruzione Then
            lblMsgInvisibile.Visible = True
        Else
            lblMsgInvisibile.Visible = False
        End If
    End Sub

    Private Sub ToolStripButton1_Click(sender As Object, e As EventArgs) Handles ToolStripButton1.Click
        Call ImpostaCampitura("Trasparente")
    End Sub

    Private Sub ToolStripButton2_Click(sender As Object, e As EventArgs) Handles ToolStripButton2.Click
        Call ImpostaCampitura("Semitrasparente")
    End Sub

    Private Sub ToolStripButton3_Click(sender As Object, e As EventArgs) Handles ToolStripButton3.Click
        Call ImpostaCampitura("Opaco")
    End Sub

    ''' <summary>
    ''' Campitura is not changed here. The image panel is only opened, prefilled by splitting
    ''' Cilindro.Immagine, and BtnApply_Click commits it. Example: "a.png;2;0;45;Stira" gives scale
    ''' X 2, scale Y 1 (zero is reset), angle 45 and layout Stira.
    ''' </summary>
    Private Sub ToolStripButton4_Click(sender As Object, e As EventArgs) Handles ToolStripButton4.Click
        datiModificati = True
        Dim xx() As String
        Dim strImg As String = Cilindro.Immagine
        If Not String.IsNullOrEmpty(strImg) Then
            Dim xScala As Single = 1, yScala As Single = 1, aTrama As Single = 0
            Dim LayoutMode As String = ""

            xx = strImg.Split(";"c)

            If xx.Length > 0 Then TxtFileImmagine.Text = xx(0)
            ' Fields 1 to 3 are converted implicitly from String to Single.
            If xx.Length > 1 Then xScala = xx(1)
            If xx.Length > 2 Then yScala = xx(2)
            If xx.Length > 3 Then aTrama = xx(3)
            If xx.Length > 4 Then LayoutMode = xx(4)

            If xScala <= 0 Then xScala = 1
            If yScala <= 0 Then yScala = 1
            TxtScalaXImg.Text = xScala
            TxtScalaYImg.Text = yScala
            TxtAlfaImg.Text = aTrama
            CmbImageLayout.Text = LayoutMode
        End If
        ' While the panel is open, Enter triggers BtnApply and Esc no longer closes the form.
        ' BtnApply_Click restores both.
        Me.AcceptButton = BtnApply
        Me.CancelButton = Nothing
        PanelImmagine.Visible = True
    End Sub

    ''' <summary>
    ''' The current label text decides the new state. The flag is then derived from the swapped
    ''' text, so label and Cilindro.MostraFacceNascoste stay in step.
    ''' </summary>
    Private Sub ToolStripButton5_Click(sender As Object, e As EventArgs) Handles ToolStripButton5.Click
        If Label9.Text = "Non Disegnare Facce non visibili" Then
            ToolStripButton5.Image = My.Resources.Cilindro2
            Label9.Text = "Disegna Facce non visibili"
        Else
            ToolStripButton5.Image = My.Resources.Cilindro3
            Label9.Text = "Non Disegnare Facce non visibili"
        End If
        Cilindro.MostraFacceNascoste = (Label9.Text = "Disegna Facce non visibili")
        datiModificati = True
        PicCilindro.Invalidate()
    End Sub

    ''' <summary>
    ''' The button caption selects the operation. During undo or redo, only the list and database
    ''' change and no history is written. Otherwise BeginRigo opens a step and the before/after
    ''' states are recorded around the database call, in that order.
    ''' </summary>
    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        Select Case Button1.Text
            Case "Registra", "Inserisci", "Aggiungi"
                If UndoRedoInCorso Then
                    ModD3d25.Cilindri.Add(Cilindro)
                    DB_AggiungiCilindro(Cilindro, -1, Nothing)
                Else
                    BeginRigo("Aggiungi Cilindro")
                    ModD3d25.Cilindri.Add(Cilindro)
                    DB_AggiungiCilindro(Cilindro, -1, Nothing)
                    AddCreatedPost(Cilindro)
                End If
            Case "Modifica", "Registra Modifica"
                ' A modify during ProprietaInCorso also skips history; add and delete do not test
                ' it.
                If UndoRedoInCorso OrElse ProprietaInCorso Then
                    DB_ModificaCilindro(Cilindro, Nothing)
                Else
                    BeginRigo("Modifica Cilindro")
                    ' The before state comes from the Load snapshot. If the snapshot is empty or
                    ' does not deserialize, the current object is recorded instead and already
                    ' holds the edited values.
                    If Not String.IsNullOrWhiteSpace(serAnte) Then
                        Dim ogg As IOggettoDraw = OggettoFromString(serAnte)
                        If ogg IsNot Nothing Then
                            AddModifiedAnte(ogg)
                        Else
                            AddModifiedAnte(Cilindro)
                        End If
                    Else
                        AddModifiedAnte(Cilindro)
                    End If
                    DB_ModificaCilindro(Cilindro, Nothing)
                    AddModifiedPost(Cilindro)
                End If
            Case "Elimina", "Conferma Elimina"
                If UndoRedoInCorso Then
                    ModD3d25.Cilindri.Remove(Cilindro)
                    DB_EliminaCilindro(IDCilindro, Nothing)
                Else
                    ' The deleted state is recorded before removal, so an undo can recreate the
                    ' cylinder.
                    BeginRigo("Elimina Cilindro")
                    If Not String.IsNullOrWhiteSpace(serAnte) Then
                        Dim ogg As IOggettoDraw = OggettoFromString(serAnte)
                        If ogg IsNot Nothing Then
                            AddDeletedAnte(ogg)
                        Else
                            AddDeletedAnte(Cilindro)
                        End If
                    Else
                        AddDeletedAnte(Cilindro)
                    End If
                    ModD3d25.Cilindri.Remove(Cilindro)
                    DB_EliminaCilindro(IDCilindro, Nothing)
                End If
            ' An unknown caption leaves the form open with datiModificati unchanged.
            Case Else
                MsgBox("Comando: " & Button1.Text & " sconosciuto." & vbLf & "Contattare Esempio Software", MsgBoxStyle.Information, Me.Text)
                Exit Sub
        End Select
        ' Cleared before Close so that FormClosing neither prompts nor reloads from the database.
        datiModificati = False
        Me.Close()
    End Sub

    ''' <summary>
    ''' Copies the side colour to both bases.
    ''' </summary>
    Private Sub Button17_Click(sender As Object, e As EventArgs) Handles Button17.Click
        Button3.BackColor = Button4.BackColor
        Button5.BackColor = Button4.BackColor
        Cilindro.ColoreBaseSuperiore = Button3.BackColor
        Cilindro.ColoreBaseInferiore = Button5.BackColor
        datiModificati = True
        PicCilindro.Invalidate()
    End Sub

    Private Sub ToolStripButton6_Click(sender As Object, e As EventArgs) Handles ToolStripButton6.Click
        If Label1.Text = "Non Disegnare Linee Costruzione" Then
            ToolStripButton6.Image = My.Resources.Cilindro4
            Label1.Text = "Disegna Linee Costruzione"
        Else
            ToolStripButton6.Image = My.Resources.Cilindro2
            Label1.Text = "Non Disegnare Linee Costruzione"
        End If
        Cilindro.DisegnaLineeCostruzione = (Label1.Text = "Disegna Linee Costruzione")
        datiModificati = True
        PicCilindro.Invalidate()
        If Cilindro.Campitura = "Trasparente" And Not Cilindro.DisegnaLineeCostruzione Then
            lblMsgInvisibile.Visible = True
        Else
            lblMsgInvisibile.Visible = False
        End If
    End Sub
    ''' <summary>
    ''' Only the left button starts a drag; the button position is stored as the reference for the
    ''' next move.
    ''' </summary>
    Private Sub PicCilindro_MouseDown(sender As Object, e As MouseEventArgs) Handles PicCilindro.MouseDown
        If e.Button = Windows.Forms.MouseButtons.Left Then
            DC.isDragging = True
            DC.lastMousePos = e.Location
        End If
    End Sub

    Private Sub PicCilindro_MouseMove(sender As Object, e As MouseEventArgs) Handles PicCilindro.MouseMove
        If DC.isDragging Then
            ' angolo di imbardata (yaw)
            Dim deltaX As Integer = e.X - DC.lastMousePos.X
            Dim deltaY As Integer = e.Y - DC.lastMousePos.Y

            ' Aggiorna gli angoli XY ZZ
            DC.angRotY += deltaX * 0.5F
            DC.angRotX += deltaY * 0.5F

            ' Normalizza gli angoli tra 0 e 360 gradi
            DC.angRotX = (DC.angRotX + 360) Mod 360
            DC.angRotY = (DC.angRotY + 360) Mod 360
            DC.angRotZ = (DC.angRotZ + 360) Mod 360

            DC.lastMousePos = e.Location

            ' Ridisegna la scena
            PicCilindro.Invalidate()
        End If
    End Sub

    Private Sub PictureBox1_MouseUp(sender As Object, e As MouseEventArgs) Handles PicCilindro.MouseUp
        If e.Button = Windows.Forms.MouseButtons.Left Then
            DC.isDragging = False
        End If
    End Sub

    ''' <summary>
    ''' The zoom changes by 10% per wheel notch and is clamped between ModDraw3D.percZoomMin and
    ''' 100000, beeping at either limit. The origin is then moved so the point under the cursor
    ''' stays put. Example: X0 100, cursor 300, zoom 6 to 6.6 gives new X0 = 300 - 200 × 1.1 = 80. Y
    ''' uses the opposite sign because screen Y grows downward.
    ''' </summary>
    Private Sub PicCilindro_MouseWheel(sender As Object, e As MouseEventArgs) Handles PicCilindro.MouseWheel
        Dim ZoomAnte As Double = DC.percZoom
        Dim deltaScreenX As Double = e.X - DC.X0
        Dim deltaScreenY As Double = DC.Y0 - e.Y
        If e.Delta > 0 Then
            DC.percZoom *= 1.1F
        Else
            DC.percZoom *= 0.9F
        End If
        If DC.percZoom <= ModDraw3D.percZoomMin Then
            Beep()
            DC.percZoom = ModDraw3D.percZoomMin
        End If
        If DC.percZoom > 100000 Then
            Beep()
            DC.percZoom = 100000
        End If

        DC.X0 = e.X - deltaScreenX * (DC.percZoom / ZoomAnte)
        DC.Y0 = e.Y + deltaScreenY * (DC.percZoom / ZoomAnte)
        PicCilindro.Invalidate()
    End Sub

    Private Sub PicCilindro_Paint(sender As Object, e As PaintEventArgs) Handles PicCilindro.Paint
        ' DrawContext output is re-pointed at this paint's Graphics every time, since that object
        ' is valid only during the event. The background is cleared only when the radius is valid;
        ' that is the same condition DisegnaOggetto uses for the faces.
        DC.Output = e.Graphics
        If IsNumeric(TextBox7.Text) AndAlso CSng(TextBox7.Text) <> "0" Then
            e.Graphics.Clear(My.Settings.ColoreSfondo)
        End If

        Call DisegnaOggetto()
    End Sub

    Private Sub FrmCilindro_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        ' Under Mono the DialogResult of Button1 closes the form (FormClosing) before Button1_Click
        ' runs, so saving must not ask to discard.
        If datiModificati AndAlso Me.DialogResult <> Windows.Forms.DialogResult.OK Then
            If MsgBox("Attenzione!" & vbCrLf & "I dati inseriti non sono stati registrati" & vbCrLf & "Confermare l'uscita senza salvare?", CType(vbYesNo + vbCritical + vbQuestion, MsgBoxStyle)) = MsgBoxResult.No Then
                e.Cancel = True
                Exit Sub
            Else
                ' A discarded edit of an existing cylinder is undone by copying every stored field
                ' back into the object held in ModD3d25.Cilindri. A new cylinder needs nothing,
                ' because it is only added to the list on commit.
                If IDCilindro > -1 Then
                    ' rilegge i puntI dal database
                    Dim CAllDB As Cilindro = ModFileDB.DB_LeggiCilindro(IDCilindro, Nothing)
                    If CAllDB IsNot Nothing Then
                        With Cilindro
                            .Campitura = CAllDB.Campitura
                            .ColoreBaseInferiore = CAllDB.ColoreBaseInferiore
                            .ColoreBaseSuperiore = CAllDB.ColoreBaseSuperiore
                            .ColoreLati = CAllDB.ColoreLati
                            .DisegnaLineeCostruzione = CAllDB.DisegnaLineeCostruzione
                            .Immagine = CAllDB.Immagine
                            .MostraFacceNascoste = CAllDB.MostraFacceNascoste
                            .Punto1 = CAllDB.Punto1
                            .Punto2 = CAllDB.Punto2
                            .Raggio = CAllDB.Raggio
                        End With
                    Else
                        MsgBox("Attenzione!" & vbCrLf & "Il cilindro specificato non esiste nel database." & vbCrLf & "Si consiglia di chiudere e riaprire il file.", MsgBoxStyle.Critical, "Database Corrupted")
                    End If
                End If
            End If
        End If
        ' The position is saved on every close that is not cancelled; the Exit Sub above skips it.
        My.Settings.FrmOggetti_Left = Me.Left
        My.Settings.FrmOggetti_Top = Me.Top
        My.Settings.Save()
        OggettoAttivo = Nothing
    End Sub

    Private Sub Button6_Click(sender As Object, e As EventArgs) Handles Button6.Click
        ' A cancelled dialog leaves TxtFileImmagine unchanged.
        OpenFileDialog1.InitialDirectory = ModD3d25.DirFileImage.ToString
        OpenFileDialog1.FileName = TxtFileImmagine.Text
        If OpenFileDialog1.ShowDialog(Me) <> DialogResult.OK Then Exit Sub
        ' Only the file name is kept; the image is copied into DirFileImage and referenced by name
        ' from there. A failed copy keeps the previous name.
        If OpenFileDialog1.FileName <> "" Then
            If CopiaInDirFileImage(OpenFileDialog1.FileName, Me.Text) Then TxtFileImmagine.Text = OpenFileDialog1.SafeFileName
        End If
    End Sub

    ''' <summary>
    ''' The string is built in the same order ToolStripButton4_Click splits it:
    ''' file;scaleX;scaleY;angle;layout, numbers to two decimals. Example: scales 1.5 and 0, angle
    ''' 30, layout Stira give "a.png;1.50;1.00;30.00;Stira" with the current decimal mark.
    ''' ImpostaCampitura then switches the fill to Immagine.
    ''' </summary>
    Private Sub BtnApply_Click(sender As Object, e As EventArgs) Handles BtnApply.Click
        Dim fImg As String = TxtFileImmagine.Text
        Dim xScala As Single = 1, yScala As Single = 1, aTrama As Single = 0
        Dim ImageLayout As String = CmbImageLayout.Text
        If IsNumeric(TxtScalaXImg.Text) Then xScala = CSng(TxtScalaXImg.Text)
        If IsNumeric(TxtScalaYImg.Text) Then yScala = CSng(TxtScalaYImg.Text)
        If IsNumeric(TxtAlfaImg.Text) Then aTrama = CSng(TxtAlfaImg.Text)
        If xScala <= 0 Then xScala = 1
        If yScala <= 0 Then yScala = 1
        fImg &= ";" & Format(xScala, "0.00") & ";" & Format(yScala, "0.00") & ";" & Format(aTrama, "0.00") & ";" & ImageLayout
        Cilindro.Immagine = fImg
        Call ImpostaCampitura("Immagine")
        PicCilindro.Invalidate()
        PanelImmagine.Visible = False
        ' These restore the default Enter and Esc buttons that ToolStripButton4_Click replaced.
        Me.AcceptButton = Button1
        Me.CancelButton = Button2
        datiModificati = True
    End Sub

    Private Sub PicCilindro_Click(sender As Object, e As EventArgs) Handles PicCilindro.Click

    End Sub

    Private Sub PanelImmagine_Paint(sender As Object, e As PaintEventArgs) Handles PanelImmagine.Paint

    End Sub

    Private Sub CmbImageLayout_SelectedIndexChanged(sender As Object, e As EventArgs) Handles CmbImageLayout.SelectedIndexChanged
        PicCilindro.Invalidate()
    End Sub

    Private Sub CmbImageLayout_TextChanged(sender As Object, e As EventArgs) Handles CmbImageLayout.TextChanged
        ' The two scale boxes are tinted Lavender only while the layout is Stira.
        TxtScalaXImg.BackColor = If(CmbImageLayout.Text = "Stira", Color.Lavender, SystemColors.Window)
        TxtScalaYImg.BackColor = If(CmbImageLayout.Text = "Stira", Color.Lavender, SystemColors.Window)
    End Sub

    Private Sub TxtFileImmagine_TextChanged(sender As Object, e As EventArgs) Handles TxtFileImmagine.TextChanged
        ' The image fields only trigger a repaint. Cilindro.Immagine itself changes only in
        ' BtnApply_Click.
        PicCilindro.Invalidate()
    End Sub

    Private Sub TxtScalaXImg_TextChanged(sender As Object, e As EventArgs) Handles TxtScalaXImg.TextChanged
        PicCilindro.Invalidate()
    End Sub

    Private Sub TxtScalaYImg_TextChanged(sender As Object, e As EventArgs) Handles TxtScalaYImg.TextChanged
        PicCilindro.Invalidate()
    End Sub

    Private Sub TxtAlfaImg_TextChanged(sender As Object, e As EventArgs) Handles TxtAlfaImg.TextChanged
        PicCilindro.Invalidate()
    End Sub

End Class

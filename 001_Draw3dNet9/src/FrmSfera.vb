' Edits one sphere (centre, radius, colour, fill mode, texture image and display flags) in a
' dialog with a live 3D preview drawn in PicSfera. Load picks the sphere from the Sfere list by
' IDSfera or creates a new one, fills the controls through MostraDatiSfera and sets up the view in
' DC. Each edit handler writes straight into the in-memory Sfera, sets datiModificati and
' invalidates the picture, so Paint redraws it through DisegnaSferaInAnteprima. Button1 acts on
' its own caption to insert, update or delete, and records undo steps unless an undo/redo or
' property operation is under way. When the form closes with unsaved changes the user may cancel;
' otherwise an existing sphere's fields are reloaded from the database, reverting the edits made
' in place.
Imports TORSALIN

Public Class FrmSfera
    ''' <summary>
    ''' Load reads it once. The delete path passes it to DB_EliminaSfera, so for an existing sphere
    ''' it must match the ID of the object edited here.
    ''' </summary>
    Public IDSfera As Integer = -1  'Id Sfera da Editare. Se -1 è un insert
    ''' <summary>
    ''' Replaced in Load. For an existing sphere this is the very instance held in Sfere, so every
    ''' edit changes the live object before saving, which is why FormClosing restores its fields
    ''' from the database.
    ''' </summary>
    Dim Sfera As New Sfera  'Sfera in memoria da modificare/aggiungere
    ''' <summary>
    ''' Set by every edit handler. Cleared at the end of Load, because filling the text boxes fires
    ''' TextChanged, and again after a completed Button1 action. FormClosing reads it to decide
    ''' whether to ask for confirmation.
    ''' </summary>
    Dim datiModificati As Boolean = False   'Indica se ci sono dati modificati
    ''' <summary>
    ''' View state for this preview only: zoom, origin X0/Y0, rotation angles, drag state, grid,
    ''' light and the Graphics to draw on. It is kept apart from DCglobale.
    ''' </summary>
    Dim DC As New DrawContext
    ''' <summary>
    ''' Snapshot taken at Load. Button1 rebuilds the pre-edit object from it for the undo record,
    ''' because by then Sfera has already been changed. It stays empty for a new sphere.
    ''' </summary>
    Dim serAnte As String = "" 'Memorizza l'oggetto prima delle modifiche per il Redo
    ''' <summary>
    ''' Only closes the form; the unsaved-changes prompt and the revert happen in FormClosing.
    ''' </summary>
    Private Sub Button2_Click(sender As Object, e As EventArgs) Handles Button2.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Called from Paint after DC.Output is set. Faces are drawn only when the radius text is
    ''' numeric and non-zero; the axes, the line from the origin to the centre and the centre label
    ''' are drawn in every case.
    ''' </summary>
    Private Sub DisegnaSferaInAnteprima()

        'Disegna la griglia
        If IsNumeric(TextBox4.Text) AndAlso CSng(TextBox4.Text) <> "0" Then
            DisegnaGrigliaPianoZ(DC)

            Dim tmpFacce As New HashSet(Of Faccia3D)
            'Scambia Temporaneamente Zoom con quello del disegno attivo, in modo da disegnare la Faccia del Cubo stessa dimensione del disegno Attivo
            Dim Zoom As Double = DCglobale.percZoom
            DCglobale.percZoom = DC.percZoom
            ' GeneraFacce(-1) supplies the sphere's faces, and ProiettaFacce works on the empty
            ' set tmpFacce with DC's view. The loop below reads Punti2D and MediaZ from tmpFacce.
            ProiettaFacce(tmpFacce, Sfera.GeneraFacce(-1), DC)
            ' Restored at once, so the global zoom is left as it was after projecting.
            DCglobale.percZoom = Zoom

            ' The light comes from saved settings and is copied into DC before any face is drawn.
            Dim lx As Single = My.Settings.LuceX
            Dim ly As Single = My.Settings.LuceY
            Dim lz As Single = My.Settings.LuceZ

            'Se tutte le componenti sono 0, nessuna luce è specificata, usa posizione Default
            If lx = 0 And ly = 0 And lz = 0 Then
                ' The fallback light is computed from the current view angles on every paint, so
                ' it moves with the view while dragging.
                Dim pt As Point3D = CalcolaPosizioneLuceDallaVista(DC.angRotX, DC.angRotY, DC.angRotZ, 100, 100, 100)
                lx = pt.X
                ly = pt.Y
                lz = pt.Z
            End If

            DC.LuceX = lx
            DC.LuceY = ly
            DC.LuceZ = lz

            ' OggettoAttivo is Nothing while the faces are drawn and is set to this sphere right
            ' after; keep this bracket around the drawing loop.
            OggettoAttivo = Nothing

            'Ordina per Z in modo da disegnare prima quelle più lontane
            Dim FacceVisibili = tmpFacce.Where(Function(f) f.mostraNascoste OrElse f.Visibile).ToList                               'Filtra Facce Visibili
            For Each f As Faccia3D In FacceVisibili.OrderByDescending(Function(fx) fx.MediaZ)
                ' Faces flagged mostraNascoste are kept even when not Visibile. A face whose
                ' Punti2D is Nothing or empty is skipped rather than drawn.
                If f.Punti2D IsNot Nothing AndAlso f.Punti2D.Length > 0 Then DisegnaFaccia(f, DC)
            Next

            OggettoAttivo = Sfera

        End If

        'Disegna assi
        Dim o As New Point3D(0, 0, 0)
        ' DisAssi is loaded from settings in Load.
        If DC.DisAssi Then
            DisegnaAssi(o, 3, DC)
        End If

        'Disegna Punto Asse
        Dim pa = Sfera.Centro
        ' The centre and the origin go through the same rotation and projection, so the grey line
        ' joins their on-screen positions.
        Dim p2D_pa = Proietta(Ruota3Dglobale(pa, DC), DC)   'Converto il punto asse in punto grafico
        Dim p2D_o = Proietta(Ruota3Dglobale(o, DC), DC)   'Converto il punto asse in punto grafico

        'Linea Centro - Sfera
        DC.Output.DrawLine(Pens.LightGray, p2D_o, p2D_pa)

        'Disegno Coordinate Centro Sfera
        p2D_pa.X = p2D_pa.X - 60
        ' Puts the label 60 px left of the centre and just below the projected outline, at radius
        ' × 1.01 × zoom. For example, radius 2 with percZoom 25 places it 50.5 px under the
        ' centre.
        p2D_pa.Y = p2D_pa.Y + (Sfera.Raggio * 1.01F * DC.percZoom)
        Using arial8 As New Font("Arial", 8.0)
            DC.Output.DrawString($"Centro ({Format(pa.X, "0.00")};{Format(pa.Y, "0.00")};{Format(pa.Z, "0.00")})", arial8, Brushes.Black, p2D_pa)
        End Using
    End Sub

    ''' <summary>
    ''' Each coordinate box writes to the sphere only when its text is numeric. Partial input such
    ''' as "-" keeps the previous value and does not mark the form as changed.
    ''' </summary>
    Private Sub TextBox1_TextChanged(sender As Object, e As EventArgs) Handles TextBox1.TextChanged
        'Verifica se è una coordinata X corretta
        If IsNumeric(TextBox1.Text) Then
            Sfera.Centro.X = CDbl(TextBox1.Text)
            PicSfera.Invalidate()
            datiModificati = True
        End If
    End Sub

    Private Sub TextBox2_TextChanged(sender As Object, e As EventArgs) Handles TextBox2.TextChanged
        'Verifica se è una coordinata Y corretta
        If IsNumeric(TextBox2.Text) Then
            Sfera.Centro.Y = CDbl(TextBox2.Text)
            PicSfera.Invalidate()
            datiModificati = True
        End If
    End Sub

    Private Sub TextBox3_TextChanged(sender As Object, e As EventArgs) Handles TextBox3.TextChanged
        'Verifica se è una coordinata Z corretta
        If IsNumeric(TextBox3.Text) Then
            Sfera.Centro.Z = CDbl(TextBox3.Text)
            PicSfera.Invalidate()
            datiModificati = True
        End If
    End Sub

    Private Sub TextBox4_TextChanged(sender As Object, e As EventArgs) Handles TextBox4.TextChanged
        'Verifica se è un Raggio Sfera corretto
        If IsNumeric(TextBox4.Text) Then
            ' Zero is accepted. The preview then skips the faces and Paint leaves the background
            ' uncleared.
            Sfera.Raggio = CSng(TextBox4.Text)
            PicSfera.Invalidate()
            datiModificati = True
        End If
    End Sub

    Private Sub Button3_Click(sender As Object, e As EventArgs) Handles Button3.Click
        ' The dialog opens on the current colour. Cancelling leaves both the sphere and the
        ' changed flag as they were.
        ColorDialog1.Color = Button3.BackColor
        ColorDialog1.FullOpen = True
        If ColorDialog1.ShowDialog = Windows.Forms.DialogResult.OK Then
            Me.Sfera.Colore = ColorDialog1.Color
            Button3.BackColor = Me.Sfera.Colore
            PicSfera.Invalidate()
            datiModificati = True
        End If
    End Sub

    ''' <summary>
    ''' The order matters. The sphere is chosen before MostraDatiSfera fills the boxes, and
    ''' datiModificati is reset only at the end, because the TextChanged handlers and
    ''' ImpostaCampitura triggered by that filling all set it.
    ''' </summary>
    Private Sub FrmSfera_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' The position is restored only when a positive Left was saved; FormClosing writes both
        ' values.
        If My.Settings.FrmOggetti_Left > 0 Then
            Me.Left = My.Settings.FrmOggetti_Left
            Me.Top = My.Settings.FrmOggetti_Top
        End If

        ' The image panel sits over Panel4 and stays hidden until the image-fill button opens it.
        PanelImmagine.Left = Panel4.Left
        PanelImmagine.Top = Panel4.Top
        PanelImmagine.Visible = False

        If IDSfera > -1 Then
            ' FirstOrDefault returns the list's own instance, so edits apply to it directly.
            Sfera = Sfere.FirstOrDefault(Function(o) o.ID = IDSfera)
            Me.Text = Me.Text & " #" & IDSfera.ToString
            serAnte = OggettoToString(Sfera) 'Memorizza l'oggetto prima delle modifiche per il Redo
        Else
            Sfera = New Sfera
            Me.Text = Me.Text & " #New"
            serAnte = ""
        End If

        MostraDatiSfera()

        With DC
            .Output = Nothing
            .area = PicSfera.Size
            If Sfera.Raggio > 0 Then
                ' Zoom is chosen so the radius spans about 50 pixels: radius 4 gives percZoom
                ' 12.5, and 4 × 12.5 = 50. A zero or negative radius falls back to 50.
                .percZoom = 50 / Sfera.Raggio
            Else
                .percZoom = 50
            End If
            .xMouse = -10
            .yMouse = -10
            ' Starting view angles. MouseMove keeps all three within 0–360.
            .angRotX = 300
            .angRotY = 0
            .angRotZ = 30

            'Carica Griglia
            .passoGrid = My.Settings.passoGrid
            .zGrid = My.Settings.zGrid
            .xGridMin = My.Settings.xGridMin
            .yGridMin = My.Settings.yGridMin
            .xGridMax = My.Settings.xGridMax
            .yGridMax = My.Settings.yGridMax

            .DisAssi = My.Settings.DisAssi

        End With

        'Centra Sfera
        Dim oggCentro As Point3D = Ruota3Dglobale(Sfera.Centro, DC)
        ' The origin is placed so the rotated centre lands mid-picture: X0 = width/2 − x·zoom and
        ' Y0 = height/2 + y·zoom, since screen Y grows downward. For example, width 400, rotated x
        ' 2 and zoom 12.5 give X0 = 200 − 25 = 175.
        DC.X0 = 0.5 * PicSfera.Width - oggCentro.X * DC.percZoom
        DC.Y0 = 0.5 * PicSfera.Height + oggCentro.Y * DC.percZoom
        datiModificati = False 'Annulla dati modificati

        TextBox1.Select()

    End Sub


    ''' <summary>
    ''' Copies the sphere into the controls. The format "0.######" shows up to six decimals without
    ''' trailing zeros. Setting the texts fires the TextChanged handlers, which write the same
    ''' values back.
    ''' </summary>
    Private Sub MostraDatiSfera()
        TextBox1.Text = Sfera.Centro.X.ToString("0.######")
        TextBox2.Text = Sfera.Centro.Y.ToString("0.######")
        TextBox3.Text = Sfera.Centro.Z.ToString("0.######")
        TextBox4.Text = Sfera.Raggio.ToString("0.######")

        Button3.BackColor = Sfera.Colore

        TxtCampituraOggetti.Text = Sfera.Campitura
        ' Syncs the fill toolbar and also flags a change; Load clears that flag afterwards.
        ImpostaCampitura(Sfera.Campitura)

        If Sfera.MostraFacceNascoste Then
            ToolStripButton5.Image = My.Resources.Cubo0
            Label9.Text = "Disegna Facce non visibili"
        Else
            ToolStripButton5.Image = My.Resources.Cubo
            Label9.Text = "Non Disegnare Facce non visibili"
        End If

        If Sfera.DisegnaLineeCostruzione Then
            ToolStripButton6.Image = My.Resources.Sfera1
            Label1.Text = "Disegna Linee di Costruzione"
        Else
            ToolStripButton6.Image = My.Resources.Sfera2
            Label1.Text = "Non Disegnare Linee di Costruzione"
        End If

    End Sub

    ''' <summary>
    ''' Makes the four fill buttons behave as a radio group and shows Panel5 only for the two
    ''' transparent modes. It stores the mode in the sphere, flags a change and redraws. Any string
    ''' other than the three named modes checks the image button but is stored as given.
    ''' </summary>
    Private Sub ImpostaCampitura(Tipo As String)

        ToolStripButton1.Checked = False
        ToolStripButton2.Checked = False
        ToolStripButton3.Checked = False
        ToolStripButton4.Checked = False

        Select Case Tipo
            Case "Trasparente" : ToolStripButton1.Checked = True : Panel5.Visible = True        'Non disegna nulla
            Case "Semitrasparente" : ToolStripButton2.Checked = True : Panel5.Visible = True   'Non riempire (mostra le facce nascoste)
            Case "Opaco" : ToolStripButton3.Checked = True : Panel5.Visible = False            'Riempi senza Trasparenza
            Case Else : ToolStripButton4.Checked = True : Panel5.Visible = False               'Da Immagine
        End Select

        If Tipo = "Immagine" Then
            TxtCampituraOggetti.Text = Tipo & " (" & Sfera.Immagine & ")"
        Else
            TxtCampituraOggetti.Text = Tipo
        End If

        Sfera.Campitura = Tipo
        datiModificati = True
        PicSfera.Invalidate()

        ' Warns that the sphere would show nothing: transparent fill with construction lines
        ' turned off.
        If Sfera.Campitura = "Trasparente" And Not Sfera.DisegnaLineeCostruzione Then
            lblMsgInvisibile.Visible = True
        Else
            lblMsgInvisibile.Visible = False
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
        ' Opens the image panel prefilled from Sfera.Immagine, which holds
        ' "file;scaleX;scaleY;alpha;layout" as written by BtnApply. Missing trailing fields keep
        ' their defaults, and non-positive scales become 1.
        datiModificati = True

        Dim Elem() As String = {}
        Dim tmpImage As String = Sfera.Immagine
        If Not String.IsNullOrEmpty(tmpImage) Then
            Dim Scala_X As Single = 1.0
            Dim Scala_Y As Single = 1.0
            Dim Alfa As Single = 0
            Dim Layout As String = ""
            ' For example, "tex.png;2;1;0;Tile" yields file tex.png, scales 2 and 1, alpha 0 and
            ' layout Tile.
            Elem = tmpImage.Split({";"c}, StringSplitOptions.None)
            If Elem.Length > 0 Then TxtFileImmagine.Text = Elem(0)
            If Elem.Length > 1 Then Scala_X = CSng(Elem(1))
            If Elem.Length > 2 Then Scala_Y = CSng(Elem(2))
            If Elem.Length > 3 Then Alfa = CSng(Elem(3))
            If Elem.Length > 4 Then Layout = Elem(4)
            If Scala_X <= 0 Then Scala_X = 1
            If Scala_Y <= 0 Then Scala_Y = 1
            TxtScalaXImg.Text = Scala_X
            TxtScalaYImg.Text = Scala_Y
            TxtAlfaImg.Text = Alfa
            CmbImageLayout.Text = Layout
        End If

        ' While the panel is open, Enter applies the image and Esc has no cancel button; BtnApply
        ' restores both.
        Me.AcceptButton = BtnApply
        Me.CancelButton = Nothing
        PanelImmagine.Visible = True

    End Sub

    Private Sub ToolStripButton5_Click(sender As Object, e As EventArgs) Handles ToolStripButton5.Click
        ' The label's caption is the toggle state. The flag stored on the sphere is derived from
        ' the caption after it flips.
        If Label9.Text = "Non Disegnare Facce non visibili" Then
            ToolStripButton5.Image = My.Resources.Sfera31
            Label9.Text = "Disegna Facce non visibili"
        Else
            ToolStripButton5.Image = My.Resources.Sfera1
            Label9.Text = "Non Disegnare Facce non visibili"
        End If

        Button1.Visible = True

        Sfera.MostraFacceNascoste = (Label9.Text = "Disegna Facce non visibili")
        datiModificati = True
        PicSfera.Invalidate()
    End Sub

    ''' <summary>
    ''' The caption decides the action, so whoever opens the form must set it to one of the listed
    ''' strings. Any other caption shows a message and leaves the form open. During undo/redo the
    ''' list and the database change without opening a new undo step, and ProprietaInCorso also
    ''' skips recording for updates.
    ''' </summary>
    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click

        Select Case Button1.Text

            Case "Registra", "Inserisci", "Aggiungi"        'INSERT Nuova Sfera

                If UndoRedoInCorso Then
                    Sfere.Add(Sfera)
                    DB_AggiungiSfera(Sfera, -1, Nothing)
                Else
                    ' The step is opened first, and the created object is recorded only after it
                    ' is added to the list and the database.
                    BeginRigo("Aggiungi Sfera")
                    Sfere.Add(Sfera)
                    DB_AggiungiSfera(Sfera, -1, Nothing)
                    AddCreatedPost(Sfera)
                End If

            Case "Modifica", "Registra Modifica"            'UPDATE Nuova Sfera

                If UndoRedoInCorso OrElse ProprietaInCorso Then
                    DB_ModificaSfera(Sfera, Nothing)
                Else
                    BeginRigo("Modifica Sfera")
                    ' The "before" image is the object rebuilt from serAnte. If that string is
                    ' empty or cannot be rebuilt, the already edited Sfera is recorded instead.
                    ' The "before" image is taken ahead of the database write and the "after" one
                    ' follows it.
                    If Not String.IsNullOrWhiteSpace(serAnte) Then 'Inserimento Anteprima
                        Dim ponti As IOggettoDraw = OggettoFromString(serAnte)
                        If ponti IsNot Nothing Then
                            AddModifiedAnte(ponti)
                        Else
                            AddModifiedAnte(Sfera)
                        End If
                    Else
                        AddModifiedAnte(Sfera)
                    End If
                    DB_ModificaSfera(Sfera, Nothing)
                    AddModifiedPost(Sfera)
                End If

            Case "Elimina", "Conferma Elimina"              'DELETE Nuova Sfera

                If UndoRedoInCorso Then
                    Sfere.Remove(Sfera)
                    DB_EliminaSfera(IDSfera, Nothing)
                Else
                    BeginRigo("Elimina Sfera")
                    ' Same snapshot rule as for updates; the sphere is removed only after its
                    ' "before" image is recorded.
                    If Not String.IsNullOrWhiteSpace(serAnte) Then 'Inserimento Anteprima
                        Dim ponti As IOggettoDraw = OggettoFromString(serAnte)
                        If ponti IsNot Nothing Then
                            AddDeletedAnte(ponti)
                        Else
                            AddDeletedAnte(Sfera)
                        End If
                    Else
                        AddDeletedAnte(Sfera)
                    End If
                    Sfere.Remove(Sfera)
                    DB_EliminaSfera(IDSfera, Nothing)
                End If

            Case Else
                MsgBox("Comando: " & Button1.Text & " sconosciuto." & vbLf & "Contattare l'assistenza Esempio", MsgBoxStyle.Information Or MsgBoxStyle.OkOnly, Me.Text)
                Exit Sub

        End Select

        ' Cleared so that FormClosing does not prompt after a completed action.
        datiModificati = False
        Me.Close()

    End Sub

    Private Sub PicSfera_MouseDown(sender As Object, e As MouseEventArgs) Handles PicSfera.MouseDown
        If e.Button = Windows.Forms.MouseButtons.Left Then
            DC.isDragging = True
            DC.lastMousePos = e.Location
        End If

    End Sub

    ''' <summary>
    ''' Half a degree per pixel: horizontal motion turns around Y and vertical motion around X.
    ''' Adding 360 before Mod turns a small negative angle positive, so −10 becomes 350. Dragging 30
    ''' px right from 350 gives 365, which wraps to 5.
    ''' </summary>
    Private Sub PicSfera_MouseMove(sender As Object, e As MouseEventArgs) Handles PicSfera.MouseMove
        If DC.isDragging Then
            Dim dx As Integer = e.X - DC.lastMousePos.X
            Dim dy As Integer = e.Y - DC.lastMousePos.Y
            DC.angRotY += dx * 0.5F
            DC.angRotX += dy * 0.5F
            DC.angRotX = (DC.angRotX + 360) Mod 360
            DC.angRotY = (DC.angRotY + 360) Mod 360
            DC.angRotZ = (DC.angRotZ + 360) Mod 360
            DC.lastMousePos = e.Location
            PicSfera.Invalidate()
        End If
    End Sub

    Private Sub PicSfera_MouseUp(sender As Object, e As MouseEventArgs) Handles PicSfera.MouseUp
        If e.Button = Windows.Forms.MouseButtons.Left Then
            DC.isDragging = False
        End If
    End Sub

    ''' <summary>
    ''' Zooms 10% per wheel step and keeps the point under the cursor fixed by scaling its offset
    ''' from the origin by the zoom ratio. For example, with X0 100, cursor x 300 and zoom 10 going
    ''' to 11, dxO 200 becomes 220, so X0 = 80. The Y offset is taken with the sign flipped because
    ''' screen Y grows downward.
    ''' </summary>
    Private Sub PicSfera_MouseWheel(sender As Object, e As MouseEventArgs) Handles PicSfera.MouseWheel
        'Blocca Wheel Infeirore al minim
        Dim precZoom As Double = DC.percZoom
        Dim dxO As Double = e.X - DC.X0       'distanza di X0 dal punto (origine del Sistema di Assi Cartesiani)
        Dim dyO As Double = DC.Y0 - e.Y       'distanza di Y0 dal punto

        If e.Delta > 0 Then
            DC.percZoom *= 1.1F
        Else
            DC.percZoom *= 0.9F
        End If

        'Controllo valori minimo e Massimo Zoom
        If DC.percZoom <= percZoomMin Then
            ' The clamps run before the recentring, so the ratio below uses the clamped zoom.
            Beep()
            DC.percZoom = percZoomMin
        End If
        If DC.percZoom > 100000 Then
            Beep()
            DC.percZoom = 100000
        End If

        'Centra sul Cursore
        DC.X0 = e.X - dxO * (DC.percZoom / precZoom)
        DC.Y0 = e.Y + dyO * (DC.percZoom / precZoom)

        PicSfera.Invalidate()
    End Sub

    Private Sub PicSfera_Paint(sender As Object, e As PaintEventArgs) Handles PicSfera.Paint
        ' The Graphics is valid only during this event, so it is assigned on every paint. The
        ' background is cleared only when the radius is usable.
        DC.Output = e.Graphics 'Assegna la grafica da usare dalla PictureBox
        If IsNumeric(TextBox4.Text) AndAlso CSng(TextBox4.Text) <> "0" Then e.Graphics.Clear(My.Settings.ColoreSfondo)
        DisegnaSferaInAnteprima()
    End Sub

    Private Sub TextBox_KeyPress(sender As Object, e As KeyPressEventArgs) Handles TextBox1.KeyPress, TextBox2.KeyPress, TextBox3.KeyPress, TextBox4.KeyPress, TxtScalaYImg.KeyPress, TxtScalaXImg.KeyPress, TxtAlfaImg.KeyPress
        ' The decimal separator is always entered as a comma in these boxes; IsNumeric and CSng
        ' parse them under the current culture.
        If e.KeyChar = "." Then e.KeyChar = ","
    End Sub

    Private Sub PicSfera_Click(sender As Object, e As EventArgs) Handles PicSfera.Click

    End Sub

    Private Sub ToolStripButton6_Click(sender As Object, e As EventArgs) Handles ToolStripButton6.Click
        ' Same caption-as-state toggle as the hidden-faces button. It then refreshes the
        ' invisible-sphere warning exactly as ImpostaCampitura does.
        If Label1.Text = "Non Disegnare Linee di Costruzione" Then
            ToolStripButton6.Image = My.Resources.Sfera1
            Label1.Text = "Disegna Linee di Costruzione"
        Else
            ToolStripButton6.Image = My.Resources.Sfera2
            Label1.Text = "Non Disegnare Linee di Costruzione"
        End If

        Sfera.DisegnaLineeCostruzione = (Label1.Text = "Disegna Linee di Costruzione")
        datiModificati = True
        PicSfera.Invalidate()

        If Sfera.Campitura = "Trasparente" And Not Sfera.DisegnaLineeCostruzione Then
            lblMsgInvisibile.Visible = True
        Else
            lblMsgInvisibile.Visible = False
        End If

    End Sub

    Private Sub FrmSfera_FormClosing(sender As Object, e As FormClosingEventArgs) Handles MyBase.FormClosing
        ' Sotto Mono il DialogResult di Button1 chiude la scheda (FormClosing) prima di Button1_Click:
        ' chi registra non deve sentirsi chiedere di uscire senza salvare.
        If datiModificati AndAlso Me.DialogResult <> Windows.Forms.DialogResult.OK Then
            If MsgBox("Attenzione!" & vbCrLf &
                   "I dati inseriti non sono stati registrati" & vbCrLf &
                   "Confermare l'uscita senza salvare?", vbExclamation + vbYesNo) = vbNo Then
                e.Cancel = True
                Exit Sub
            Else
                'Ripristina i dati dal DB
                If IDSfera > -1 Then
                    Dim SfDB As Sfera = DB_LeggiSfera(IDSfera, Nothing)
                    If SfDB IsNot Nothing Then
                        With Sfera
                            .Campitura = SfDB.Campitura
                            .Centro = SfDB.Centro
                            .Colore = SfDB.Colore
                            .DisegnaLineeCostruzione = SfDB.DisegnaLineeCostruzione
                            .Immagine = SfDB.Immagine
                            .MostraFacceNascoste = SfDB.MostraFacceNascoste
                            .Raggio = SfDB.Raggio
                        End With
                    Else
                        MsgBox("Attenzione!" & vbCrLf &
                               "La Sfera specificata non esiste nel database." & vbCrLf &
                               "Si consiglia di chiudere e riaprire il file.", vbCritical, "Database Corrupted")
                    End If
                End If

            End If
        End If

        ' Reached only when closing goes ahead; the cancel path exits above.
        My.Settings.FrmOggetti_Left = Me.Left
        My.Settings.FrmOggetti_Top = Me.Top
        My.Settings.Save()
        OggettoAttivo = Nothing

    End Sub

    Private Sub Button6_Click(sender As Object, e As EventArgs) Handles Button6.Click
        OpenFileDialog1.InitialDirectory = DirFileImage
        OpenFileDialog1.FileName = TxtFileImmagine.Text
        If OpenFileDialog1.ShowDialog() <> Windows.Forms.DialogResult.OK Then Exit Sub
        If Not OpenFileDialog1.FileName = "" Then
            ' The text box takes only the bare SafeFileName, and only when CopiaInDirFileImage
            ' reports success.
            If CopiaInDirFileImage(OpenFileDialog1.FileName, Me.Text) Then TxtFileImmagine.Text = OpenFileDialog1.SafeFileName
        End If
    End Sub

    Private Sub BtnApply_Click(sender As Object, e As EventArgs) Handles BtnApply.Click
        ' Builds the "file;scaleX;scaleY;alpha;layout" string that ToolStripButton4_Click reads
        ' back. Non-numeric entries fall back to 1, 1 and 0, and non-positive scales become 1; for
        ' example, scale X "0", scale Y "2" and alpha "x" store scales 1 and 2 with alpha 0, each
        ' written with two decimals.
        Dim tmpImage As String = TxtFileImmagine.Text
        Dim tmpScalaX As Single = 1
        Dim tmpScalaY As Single = 1
        Dim tmpAlfa As Single = 0
        Dim tmpLayout As String = CmbImageLayout.Text
        If IsNumeric(TxtScalaXImg.Text) Then tmpScalaX = CSng(TxtScalaXImg.Text)
        If IsNumeric(TxtScalaYImg.Text) Then tmpScalaY = CSng(TxtScalaYImg.Text)
        If IsNumeric(TxtAlfaImg.Text) Then tmpAlfa = CSng(TxtAlfaImg.Text)
        If tmpScalaX <= 0 Then tmpScalaX = 1
        If tmpScalaY <= 0 Then tmpScalaY = 1
        tmpImage = tmpImage & ";" & Format(tmpScalaX, "0.00") & ";" & Format(tmpScalaY, "0.00") & ";" & Format(tmpAlfa, "0.00") & ";" & tmpLayout

        Sfera.Immagine = tmpImage
        ' Switches the fill to image mode, flags a change and redraws. The lines after it give
        ' Enter and Esc back to Button1 and Button2.
        ImpostaCampitura("Immagine")
        PicSfera.Invalidate()
        Me.AcceptButton = Button1
        Me.CancelButton = Button2
        PanelImmagine.Visible = False
        datiModificati = True
    End Sub
End Class

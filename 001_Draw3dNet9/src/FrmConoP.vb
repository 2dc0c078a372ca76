' Edits one cone or pyramid, picking the shape from the word before "#" in the window title; the
' load handler then appends the object's ID or "New" to that title. Load takes the object from the
' Coni or Piramidi collection, or creates a new one, stores its serialized form in serAnte, fills
' the fields and sets up the view state in DC. Each field edit writes straight into that object
' and repaints PicConoP, whose Paint handler draws through DisegnaOggetto. Button1 adds, modifies
' or deletes according to its caption, updating the collection and the database and, outside
' undo/redo, the undo history. Closing with unsaved edits asks for confirmation, then copies the
' stored database values back into an existing object.
Imports TORSALIN

Public Class FrmConoP
    ''' <summary>
    ''' ID of the cone to edit, set before Load runs; -1 means a new cone. The delete branch also
    ''' uses it to pick the database row.
    ''' </summary>
    Public IDCono As Integer = -1
    ''' <summary>
    ''' Working cone, replaced in Load by the collection entry or a fresh instance; every cone field
    ''' handler writes into it.
    ''' </summary>
    Dim Cono As New Cono
    ''' <summary>
    ''' ID of the pyramid to edit, with the same -1 rule and delete use as IDCono.
    ''' </summary>
    Public IDPiramide As Integer = -1
    Dim Piramide As New Piramide

    ''' <summary>
    ''' Set by every edit made in the form; FormClosing prompts and
    ''' restores from the database only while it is True.
    ''' </summary>
    Dim datiModificati As Boolean = False
    ''' <summary>
    ''' View state shared by the handlers: rotation angles, zoom, origin X0/Y0, grid limits, light
    ''' and the Graphics of the current Paint. The mouse handlers change it and DisegnaOggetto reads
    ''' it.
    ''' </summary>
    Dim DC As New DrawContext
    ''' <summary>
    ''' Serialized snapshot of the object taken at load, empty for a new object. Button1 rebuilds
    ''' the pre-edit state from it for the undo history.
    ''' </summary>
    Dim serAnte As String = ""

    Private Sub Button2_Click(sender As Object, e As EventArgs) Handles Button2.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Draws the scene into DC.Output, so Paint must assign the Graphics before calling it. Faces
    ''' are generated, projected, lit, sorted and painted, then the axes and a marker for the base
    ''' center are added.
    ''' </summary>
    Private Sub DisegnaOggetto(g As Graphics, area As Size)

        ' A non-numeric or zero radius or base side skips the grid and every face. The axes and
        ' the base-center label below are still drawn.
        If IsNumeric(TextBox7.Text) AndAlso (CSng(TextBox7.Text) <> "0") Then
            DisegnaGrigliaPianoZ(DC)

            Dim facce As New HashSet(Of Faccia3D)
            ' GeneraFacce(-1) builds the faces of the current shape, and ProiettaFacce fills the
            ' set with their projections under DC's rotation and zoom.
            Select Case Trim(Split(Me.Text, "#")(0))
                Case "Cono"
                    ProiettaFacce(facce, Cono.GeneraFacce(-1), DC)
                Case "Piramide"
                    ProiettaFacce(facce, Piramide.GeneraFacce(-1), DC)
            End Select

            'gestione luce
            Dim LuceX As Single = My.Settings.LuceX
            Dim LuceY As Single = My.Settings.LuceY
            Dim LuceZ As Single = My.Settings.LuceZ
            ' All three settings at zero mean no fixed light. The light is then placed from the
            ' current view angles, so it follows the rotation.
            If LuceX = 0 And LuceY = 0 And LuceZ = 0 Then
                Dim vp As Point3D = CalcolaPosizioneLuceDallaVista(DC.angRotX, DC.angRotY, DC.angRotZ, 100, 100, 100)
                LuceX = vp.X
                LuceY = vp.Y
                LuceZ = vp.Z
            End If
            DC.LuceX = LuceX
            DC.LuceY = LuceY
            DC.LuceZ = LuceZ

            ' Cleared before drawing and set to the edited object only after every face has been
            ' painted.
            OggettoAttivo = Nothing

            ' Filtra le facce visibili
            Dim facciaVisibili = facce.Where(Function(f) f.mostraNascoste OrElse f.Visibile).ToList()

            ' Ordina per distanza dalla camera (più lontane prima)
            For Each F As Faccia3D In facciaVisibili.OrderByDescending(Function(fx) fx.MediaZ)
                ' Faces whose projection gave no 2D points are skipped instead of being passed to
                ' DisegnaFaccia.
                If F.Punti2D Is Nothing OrElse F.Punti2D.Length = 0 Then Continue For
                DisegnaFaccia(F, DC)
            Next

            Select Case Trim(Split(Me.Text, "#")(0))
                Case "Cono"
                    OggettoAttivo = Cono
                Case "Piramide"
                    OggettoAttivo = Piramide
            End Select

        End If
        'disegna gli assi
        Dim pcx As New Point3D(0, 0, 0)
        If DC.DisAssi Then
            DisegnaAssi(pcx, 3, DC)
        End If

        'disegna la linea dal centrobase al centro modello
        Dim pb As New Point3D(0, 0, 0)
        ' The marker starts at the origin and moves to the base center of the current shape.
        Select Case Trim(Split(Me.Text, "#")(0))
            Case "Cono"
                pb = Cono.CentroBase
            Case "Piramide"
                pb = Piramide.CentroBase
        End Select

        ' The base center is rotated and projected the same way as the faces, so its coordinate
        ' label sits on the drawn base. The light gray line then joins it to the projected origin.
        Dim pt1 As PointF = Proietta(Ruota3Dglobale(pb, DC), DC)
        Using fB As New Font("Arial", 8)
            DC.Output.DrawString("(" & Format(pb.X, "0.00") & ";" & Format(pb.Y, "0.00") & ";" & Format(pb.Z, "0.00") & ")", fB, Brushes.Black, pt1)
        End Using
        Dim ptZ As PointF = Proietta(Ruota3Dglobale(pcx, DC), DC)
        DC.Output.DrawLine(Pens.LightGray, ptZ, pt1)

    End Sub

    Private Sub TextBox_KeyPress(sender As Object, e As KeyPressEventArgs) Handles TextBox7.KeyPress, TextBox6.KeyPress, TextBox5.KeyPress, TextBox4.KeyPress, TextBox3.KeyPress, TextBox2.KeyPress, TextBox1.KeyPress, TxtScalaYImg.KeyPress, TxtScalaXImg.KeyPress, TxtAlfaImg.KeyPress
        ' Every typed period becomes a comma, so decimals reach IsNumeric and CDbl with a comma
        ' separator, which those functions read by the current culture.
        If e.KeyChar = "."c Then
            e.KeyChar = ","c
        End If
    End Sub

    Private Sub TextBox1_TextChanged(sender As Object, e As EventArgs) Handles TextBox1.TextChanged
        ' Non-numeric text, such as a lone minus sign while typing, is ignored, and the object
        ' keeps its last valid value.
        If IsNumeric(TextBox1.Text) Then
            Select Case Trim(Split(Me.Text, "#")(0))
                Case "Cono"
                    Cono.CentroBase.X = CDbl(TextBox1.Text)
                Case "Piramide"
                    Piramide.CentroBase.X = CDbl(TextBox1.Text)
            End Select
            PicConoP.Invalidate()
            datiModificati = True
        End If
    End Sub

    Private Sub TextBox2_TextChanged(sender As Object, e As EventArgs) Handles TextBox2.TextChanged
        If IsNumeric(TextBox2.Text) Then
            Select Case Trim(Split(Me.Text, "#")(0))
                Case "Cono"
                    Cono.CentroBase.Y = CDbl(TextBox2.Text)
                Case "Piramide"
                    Piramide.CentroBase.Y = CDbl(TextBox2.Text)
            End Select
            PicConoP.Invalidate()
            datiModificati = True
        End If
    End Sub

    Private Sub TextBox3_TextChanged(sender As Object, e As EventArgs) Handles TextBox3.TextChanged
        If IsNumeric(TextBox3.Text) Then
            Select Case Trim(Split(Me.Text, "#")(0))
                Case "Cono"
                    Cono.CentroBase.Z = CDbl(TextBox3.Text)
                Case "Piramide"
                    Piramide.CentroBase.Z = CDbl(TextBox3.Text)
            End Select
            PicConoP.Invalidate()
            datiModificati = True
        End If
    End Sub

    ''' <summary>
    ''' TextBox4 to TextBox6 hold the apex coordinates, in the same X, Y, Z order as TextBox1 to
    ''' TextBox3 for the base center.
    ''' </summary>
    Private Sub TextBox4_TextChanged(sender As Object, e As EventArgs) Handles TextBox4.TextChanged
        If IsNumeric(TextBox4.Text) Then
            Select Case Trim(Split(Me.Text, "#")(0))
                Case "Cono"
                    Cono.Vertice.X = CDbl(TextBox4.Text)
                Case "Piramide"
                    Piramide.Vertice.X = CDbl(TextBox4.Text)
            End Select
            PicConoP.Invalidate()
            datiModificati = True
        End If
    End Sub

    Private Sub TextBox5_TextChanged(sender As Object, e As EventArgs) Handles TextBox5.TextChanged
        If IsNumeric(TextBox5.Text) Then
            Select Case Trim(Split(Me.Text, "#")(0))
                Case "Cono"
                    Cono.Vertice.Y = CDbl(TextBox5.Text)
                Case "Piramide"
                    Piramide.Vertice.Y = CDbl(TextBox5.Text)
            End Select
            PicConoP.Invalidate()
            datiModificati = True
        End If
    End Sub

    Private Sub TextBox6_TextChanged(sender As Object, e As EventArgs) Handles TextBox6.TextChanged
        If IsNumeric(TextBox6.Text) Then
            Select Case Trim(Split(Me.Text, "#")(0))
                Case "Cono"
                    Cono.Vertice.Z = CDbl(TextBox6.Text)
                Case "Piramide"
                    Piramide.Vertice.Z = CDbl(TextBox6.Text)
            End Select
            PicConoP.Invalidate()
            datiModificati = True
        End If
    End Sub

    ''' <summary>
    ''' The same box is the radius for a cone and the base side for a pyramid. DisegnaOggetto also
    ''' reads its text to decide whether to draw the body at all.
    ''' </summary>
    Private Sub TextBox7_TextChanged(sender As Object, e As EventArgs) Handles TextBox7.TextChanged
        If IsNumeric(TextBox7.Text) Then
            Select Case Trim(Split(Me.Text, "#")(0))
                Case "Cono"
                    Cono.Raggio = CSng(TextBox7.Text)
                Case "Piramide"
                    Piramide.BaseLato = CSng(TextBox7.Text)
            End Select
            PicConoP.Invalidate()
            datiModificati = True
        End If
    End Sub

    Private Sub TextBox8_TextChanged(sender As Object, e As EventArgs) Handles TextBox8.TextChanged
        ' The angle field applies only to a pyramid. For a cone, the text is ignored.
        If IsNumeric(TextBox8.Text) AndAlso Trim(Split(Me.Text, "#")(0)) = "Piramide" Then
            Piramide.Angolo = CSng(TextBox8.Text)
            datiModificati = True
            PicConoP.Invalidate()
        End If
    End Sub
    Private Sub Button3_Click(sender As Object, e As EventArgs) Handles Button3.Click
        ' The dialog opens on the button's current colour. Its result is not checked, so on cancel
        ' that same colour is written back.
        ColorDialog1.Color = Button3.BackColor
        ColorDialog1.FullOpen = True
        ColorDialog1.ShowDialog()
        Button3.BackColor = ColorDialog1.Color
        datiModificati = True
        Select Case Trim(Split(Me.Text, "#")(0))
            Case "Cono"
                Cono.ColoreBase = ColorDialog1.Color
            Case "Piramide"
                Piramide.ColoreBase = ColorDialog1.Color
        End Select
        PicConoP.Invalidate()
    End Sub

    Private Sub Button5_Click(sender As Object, e As EventArgs) Handles Button5.Click
        ' Second colour: the lateral surface of a cone, or the sides of a pyramid.
        ColorDialog1.Color = Button5.BackColor
        ColorDialog1.FullOpen = True
        ColorDialog1.ShowDialog()
        Button5.BackColor = ColorDialog1.Color
        datiModificati = True
        Select Case Trim(Split(Me.Text, "#")(0))
            Case "Cono"
                Cono.ColoreLaterale = ColorDialog1.Color
            Case "Piramide"
                Piramide.ColoreLati = ColorDialog1.Color
        End Select
        PicConoP.Invalidate()
    End Sub

    Private Sub FrmConoP_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        'ripristina dimensioni
        If My.Settings.FrmOggetti_Left > 0 Then
            Me.Left = My.Settings.FrmOggetti_Left
            Me.Top = My.Settings.FrmOggetti_Top
        End If

        ' The image panel is aligned to the right edge of Panel6 and stays hidden until the image
        ' fill button opens it.
        PanelImmagine.Left = Panel6.Left + Panel6.Width - PanelImmagine.Width
        PanelImmagine.Top = Panel6.Top
        PanelImmagine.Visible = False

        'Carica i dati del Cono/Piramide
        Select Case Trim(Split(Me.Text, "#")(0))
            Case "Cono"
                ' An ID above -1 loads the existing entry and snapshots it into serAnte. Otherwise
                ' a fresh object is made, and the empty serAnte tells Button1 that no snapshot
                ' exists.
                If Me.IDCono > -1 Then
                    Cono = Coni.FirstOrDefault(Function(o) o.ID = Me.IDCono)
                    Me.Text &= " #" & Me.IDCono.ToString
                    serAnte = OggettoToString(Cono)
                Else
                    Cono = New Cono
                    Me.Text &= " #New"
                    serAnte = ""
                End If

                Panel7.Visible = True
            Case "Piramide"
                If Me.IDPiramide > -1 Then
                    Piramide = Piramidi.FirstOrDefault(Function(o) o.ID = Me.IDPiramide)
                    Me.Text &= " #" & Me.IDPiramide.ToString
                    serAnte = OggettoToString(Piramide)
                Else
                    Piramide = New Piramide
                    Me.Text &= " #New"
                    serAnte = ""
                End If
                Panel7.Visible = False
        End Select
        ' Filling the fields fires the TextChanged handlers and ImpostaCampitura, which all set
        ' datiModificati. That is why the flag is reset at the end of this handler.
        MostraOggetto()

        'Imposta il pannello grafico
        With DC
            ' Output stays Nothing until the first Paint supplies a Graphics. The starting view is
            ' zoom 30 with rotations of 300, 0 and 30 degrees.
            .Output = Nothing
            .area = PicConoP.Size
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
        'Centra il pannello sul punto del Cono
        Dim pCentro As New Point3D(0, 0, 0)
        Select Case Trim(Split(Me.Text, "#")(0))
            Case "Cono"
                pCentro = Ruota3Dglobale(Cono.CentroBase, DC)
            Case "Piramide"
                pCentro = Ruota3Dglobale(Piramide.CentroBase, DC)
        End Select
        ' The rotated base center is placed at the middle of the picture box. For example, width
        ' 600, pCentro.X 2 and zoom 30 give X0 = 300 - 60 = 240. Y is added because screen Y grows
        ' downward.
        DC.X0 = 0.5 * PicConoP.Width - pCentro.X * DC.percZoom
        DC.Y0 = 0.5 * PicConoP.Height + pCentro.Y * DC.percZoom


        datiModificati = False
        TextBox1.Select()
    End Sub


    ''' <summary>
    ''' Copies the object into the fields and sets the labels, icon and toggle images for the shape.
    ''' It runs once from Load, and its text assignments feed back through the TextChanged handlers.
    ''' </summary>
    Private Sub MostraOggetto()
        ' Carica i dati selezionati nella struttura utilizzata dal form
        Select Case Trim(Split(Me.Text, "#")(0))
            Case "Cono"
                Me.Icon = My.Resources.ConoI
                Label18.Text = "Raggio"
                Label13.Text = "R"
                Panel8.Visible = False
                TextBox1.Text = Cono.CentroBase.X.ToString("0.######")
                TextBox2.Text = Cono.CentroBase.Y.ToString("0.######")
                TextBox3.Text = Cono.CentroBase.Z.ToString("0.######")
                TextBox4.Text = Cono.Vertice.X.ToString("0.######")
                TextBox5.Text = Cono.Vertice.Y.ToString("0.######")
                TextBox6.Text = Cono.Vertice.Z.ToString("0.######")
                TextBox7.Text = Cono.Raggio.ToString("0.######")
                Button3.BackColor = Cono.ColoreBase
                Button5.BackColor = Cono.ColoreLaterale
                ImpostaCampitura(Cono.Campitura)
                ' The toggle state is kept in the label text, and ToolStripButton5_Click compares
                ' these exact strings later. Any change to the wording must be made in both
                ' places.
                If Cono.MostraFacceNascoste Then
                    ToolStripButton5.Image = My.Resources.Cubo0
                    Label9.Text = "Disegna Facce non visibili"
                Else
                    ToolStripButton5.Image = My.Resources.Cubo
                    Label9.Text = "Non Disegnare Facce non visibili"
                End If
                If Cono.DisegnaLineeCostruzione Then
                    ToolStripButton6.Image = My.Resources.Cilindro4
                    Label1.Text = "Disegna Linee Costruzione"
                Else
                    ToolStripButton6.Image = My.Resources.Cilindro2
                    Label1.Text = "Non Disegnare Linee Costruzione"
                End If
            ' For a pyramid, Label1 and ToolStripButton6 are not updated, and Panel8 is shown.
            Case "Piramide"
                Me.Icon = My.Resources.PiramideI
                Label18.Text = "Lato Base"
                Label13.Text = "L"
                Panel8.Visible = True
                TextBox1.Text = Piramide.CentroBase.X.ToString("0.######")
                TextBox2.Text = Piramide.CentroBase.Y.ToString("0.######")
                TextBox3.Text = Piramide.CentroBase.Z.ToString("0.######")
                TextBox4.Text = Piramide.Vertice.X.ToString("0.######")
                TextBox5.Text = Piramide.Vertice.Y.ToString("0.######")
                TextBox6.Text = Piramide.Vertice.Z.ToString("0.######")
                TextBox7.Text = Piramide.BaseLato.ToString("0.######")
                TextBox8.Text = Piramide.Angolo.ToString("0.######")
                Button3.BackColor = Piramide.ColoreBase
                Button5.BackColor = Piramide.ColoreLati
                ImpostaCampitura(Piramide.Campitura)
                If Piramide.MostraFacceNascoste Then
                    ToolStripButton5.Image = My.Resources.Cubo0
                    Label9.Text = "Disegna Facce non visibili"
                Else
                    ToolStripButton5.Image = My.Resources.Cubo
                    Label9.Text = "Non Disegnare Facce non visibili"
                End If
        End Select
    End Sub

    ''' <summary>
    ''' Sets the fill type: exactly one of the four fill buttons is checked, the fill name is shown,
    ''' and the value is written to the object's Campitura. The form is then marked modified and
    ''' repainted.
    ''' </summary>
    Private Sub ImpostaCampitura(Tipo As String)
        ToolStripButton1.Checked = False
        ToolStripButton2.Checked = False
        ToolStripButton3.Checked = False
        ToolStripButton4.Checked = False
        ' "Immagine" and any unrecognised value, including an empty one, fall to Case Else and
        ' check the image button. Panel5 is shown only for the two transparent fills.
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

        Select Case Trim(Split(Me.Text, "#")(0))
            Case "Cono"
                If Tipo = "Immagine" Then
                    ' An image fill shows the stored image string in brackets after its name.
                    TxtCampituraOggetti.Text = Tipo & " (" & Cono.Immagine & ")"
                Else
                    TxtCampituraOggetti.Text = Tipo
                End If
                Cono.Campitura = Tipo
                ' A transparent cone with no construction lines draws nothing visible, so the
                ' warning label is shown.
                If Cono.Campitura = "Trasparente" And Not Cono.DisegnaLineeCostruzione Then
                    lblMsgInvisibile.Visible = True
                Else
                    lblMsgInvisibile.Visible = False
                End If
            Case "Piramide"
                If Tipo = "Immagine" Then
                    TxtCampituraOggetti.Text = Tipo & " (" & Piramide.Immagine & ")"
                Else
                    TxtCampituraOggetti.Text = Tipo
                End If
                Piramide.Campitura = Tipo
        End Select

        PicConoP.Invalidate()
        datiModificati = True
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

    ''' <summary>
    ''' Opens the image panel preloaded from the stored string. The fill itself changes only when
    ''' BtnApply is pressed.
    ''' </summary>
    Private Sub ToolStripButton4_Click(sender As Object, e As EventArgs) Handles ToolStripButton4.Click
        datiModificati = True

        '--- estrae la stringa immagine: arrImg(0)=file; arrImg(1)=scalaX; arrImg(2)=scalaY; arrImg(3)=alfa; arrImg(4)=layout
        Dim arrImg() As String = {}
        Dim TmpStrImg As String = ""
        Select Case Trim(Split(Me.Text, "#")(0))
            Case "Cono"
                TmpStrImg = Cono.Immagine
            Case "Piramide"
                TmpStrImg = Piramide.Immagine
        End Select
        If String.IsNullOrEmpty(TmpStrImg) = False Then
            Dim ScalaXImg As Single = 1
            Dim ScalaYImg As Single = 1
            Dim AlfaImg As Single = 0
            Dim ImageLayout As String = ""

            ' Fields are file;scaleX;scaleY;alpha;layout, and missing trailing fields keep the
            ' defaults 1, 1, 0 and empty. For example, "a.png;2,00;0;45;Stira" gives scale X 2,
            ' scale Y 0 reset to 1, alpha 45 and layout Stira.
            arrImg = TmpStrImg.Split(";"c)

            ' With no stored image string, the panel fields keep whatever they held before.
            If arrImg.Length > 0 Then TxtFileImmagine.Text = arrImg(0)
            If arrImg.Length > 1 Then ScalaXImg = CSng(arrImg(1))
            If arrImg.Length > 2 Then ScalaYImg = CSng(arrImg(2))
            If arrImg.Length > 3 Then AlfaImg = CSng(arrImg(3))
            If arrImg.Length > 4 Then ImageLayout = arrImg(4)

            If ScalaXImg <= 0 Then ScalaXImg = 1
            If ScalaYImg <= 0 Then ScalaYImg = 1

            TxtScalaXImg.Text = ScalaXImg
            TxtScalaYImg.Text = ScalaYImg
            TxtAlfaImg.Text = AlfaImg
            CmbImageLayout.Text = ImageLayout
        End If

        'Disabilita i tasti di uscita
        Me.AcceptButton = BtnApply
        Me.CancelButton = Nothing
        PanelImmagine.Visible = True
    End Sub

    ''' <summary>
    ''' Flips the hidden-faces toggle using the label text as its state, then derives
    ''' MostraFacceNascoste from the new text.
    ''' </summary>
    Private Sub ToolStripButton5_Click(sender As Object, e As EventArgs) Handles ToolStripButton5.Click
        If Label9.Text = "Non Disegnare Facce non visibili" Then
            ToolStripButton5.Image = My.Resources.Cubo0
            Label9.Text = "Disegna Facce non visibili"
        Else
            ToolStripButton5.Image = My.Resources.Cubo
            Label9.Text = "Non Disegnare Facce non visibili"
        End If
        Select Case Trim(Split(Me.Text, "#")(0))
            Case "Cono"
                Cono.MostraFacceNascoste = Label9.Text = "Disegna Facce non visibili"
            Case "Piramide"
                Piramide.MostraFacceNascoste = Label9.Text = "Disegna Facce non visibili"
        End Select
        ' Changing this toggle also makes the commit button visible.
        Button1.Visible = True
        datiModificati = True
        PicConoP.Invalidate()
    End Sub

    Private Sub PicConoP_Click(sender As Object, e As EventArgs) Handles PicConoP.Click

    End Sub


    ''' <summary>
    ''' Flips the construction-lines toggle using the label text as its state. The flag is always
    ''' written to Cono, whatever shape the form edits.
    ''' </summary>
    Private Sub ToolStripButton6_Click(sender As Object, e As EventArgs) Handles ToolStripButton6.Click
        If Label1.Text = "Non Disegnare Linee Costruzione" Then
            ToolStripButton6.Image = My.Resources.Cilindro4
            Label1.Text = "Disegna Linee Costruzione"
        Else
            ToolStripButton6.Image = My.Resources.Cilindro2
            Label1.Text = "Non Disegnare Linee Costruzione"
        End If
        Cono.DisegnaLineeCostruzione = Label1.Text = "Disegna Linee Costruzione"
        datiModificati = True
        PicConoP.Invalidate()
        ' Refreshes the invisible-cone warning with the same test used in ImpostaCampitura.
        If Trim(Split(Me.Text, "#")(0)) = "Cono" Then
            If Cono.Campitura = "Trasparente" And Not Cono.DisegnaLineeCostruzione Then
                lblMsgInvisibile.Text = "CONO INVISIBILE" & vbLf & "Se Campitura 'Trasparente' e non Disegni Linee di Costruzione"
                lblMsgInvisibile.Visible = True
            Else
                lblMsgInvisibile.Visible = False
            End If
        End If
    End Sub

    ''' <summary>
    ''' Commits the edit according to Button1's caption. During undo/redo replay, the collection and
    ''' database change without any history entry. Otherwise, BeginRigo opens a history step and the
    ''' before and after states are recorded around the database write.
    ''' </summary>
    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        Dim tipo As String = Trim(Split(Me.Text, "#")(0))
        Select Case Button1.Text
            ' An add records only the created object, taken after the database insert.
            Case "Registra", "Inserisci", "Aggiungi"
                'riaggiunge l'oggetto
                If ModUndoRedo.UndoRedoInCorso Then
                    'Se Undo/Redo aggiunge senza tracciare transizione
                    Select Case tipo
                        Case "Cono"
                            Coni.Add(Cono)
                            DB_AggiungiCono(Cono, -1, Nothing)
                        Case "Piramide"
                            Piramidi.Add(Piramide)
                            DB_AggiungiPiramide(Piramide, -1, Nothing)
                    End Select
                Else
                    'Se Operazione Utente attiva Undo/Redo
                    BeginRigo("Aggiungi " & tipo)
                    Select Case tipo
                        Case "Cono"
                            Coni.Add(Cono)
                            DB_AggiungiCono(Cono, -1, Nothing)
                            AddCreatedPost(Cono)
                        Case "Piramide"
                            Piramidi.Add(Piramide)
                            DB_AggiungiPiramide(Piramide, -1, Nothing)
                            AddCreatedPost(Piramide)
                    End Select
                End If
            ' A modify also skips history while ProprietaInCorso is set.
            Case "Modifica", "Registra Modifica"
                'ripristina l'oggetto
                If ModUndoRedo.UndoRedoInCorso OrElse ModUndoRedo.ProprietaInCorso Then
                    'Se Undo/Redo modifica senza tracciare transizione
                    Select Case tipo
                        Case "Cono"
                            DB_ModificaCono(Cono, Nothing)
                        Case "Piramide"
                            DB_ModificaPiramide(Piramide, Nothing)
                    End Select
                Else
                    'Se Operazione Utente attiva Undo/Redo
                    BeginRigo("Modifica " & tipo)
                    ' The before-state comes from the snapshot taken at load, so undo returns the
                    ' object to its values before this form session. If there is no snapshot, or
                    ' it cannot be rebuilt, the edited object itself is recorded.
                    If Not String.IsNullOrWhiteSpace(serAnte) Then
                        Dim X As IOggettoDraw = OggettoFromString(serAnte)
                        If X IsNot Nothing Then
                            AddModifiedAnte(X)
                        Else
                            If tipo = "Cono" Then
                                AddModifiedAnte(Cono)
                            Else
                                AddModifiedAnte(Piramide)
                            End If
                        End If
                    Else
                        If tipo = "Cono" Then
                            AddModifiedAnte(Cono)
                        Else
                            AddModifiedAnte(Piramide)
                        End If
                    End If

                    Select Case tipo
                        Case "Cono"
                            DB_ModificaCono(Cono, Nothing)
                        Case "Piramide"
                            DB_ModificaPiramide(Piramide, Nothing)
                    End Select
                    ' The after-state is recorded after the database update.
                    If tipo = "Cono" Then
                        AddModifiedPost(Cono)
                    Else
                        AddModifiedPost(Piramide)
                    End If
                End If
            ' A delete records the before-state the same way as a modify. It removes the object
            ' from the collection and deletes the database row by the ID the form was opened with.
            Case "Elimina", "Conferma Elimina"
                'Cancella l'oggetto
                If ModUndoRedo.UndoRedoInCorso Then
                    Select Case tipo
                        Case "Cono"
                            Coni.Remove(Cono)
                            DB_EliminaCono(IDCono, Nothing)
                        Case "Piramide"
                            Piramidi.Remove(Piramide)
                            DB_EliminaPiramide(IDPiramide, Nothing)
                    End Select
                Else
                    BeginRigo("Elimina " & tipo)
                    If Not String.IsNullOrWhiteSpace(serAnte) Then
                        Dim X As IOggettoDraw = OggettoFromString(serAnte)
                        If X IsNot Nothing Then
                            AddDeletedAnte(X)
                        Else
                            If tipo = "Cono" Then
                                AddDeletedAnte(Cono)
                            Else
                                AddDeletedAnte(Piramide)
                            End If
                        End If
                    Else
                        If tipo = "Cono" Then
                            AddDeletedAnte(Cono)
                        Else
                            AddDeletedAnte(Piramide)
                        End If
                    End If

                    Select Case tipo
                        Case "Cono"
                            Coni.Remove(Cono)
                            DB_EliminaCono(IDCono, Nothing)
                        Case "Piramide"
                            Piramidi.Remove(Piramide)
                            DB_EliminaPiramide(IDPiramide, Nothing)
                    End Select
                End If
            ' An unknown caption shows a message and returns without closing, so the modified flag
            ' and the object stay as they are.
            Case Else
                MsgBox("Comando: " & Button1.Text & " sconosciuto." & vbLf & "Contattare DRAMEREL srl", MsgBoxStyle.Information + MsgBoxStyle.OkOnly, Me.Text)
                Exit Sub

        End Select

        'aggiorna
        datiModificati = False
        ' The flag is cleared first so that FormClosing does not ask about unsaved data.
        Me.Close()
    End Sub

    Private Sub PicConoP_MouseDown(sender As Object, e As MouseEventArgs) Handles PicConoP.MouseDown
        ' Only the left button starts a rotation drag, and MouseUp ends it.
        If e.Button = MouseButtons.Left Then
            DC.isDragging = True
            DC.lastMousePos = e.Location
        End If
    End Sub

    Private Sub PicConoP_MouseMove(sender As Object, e As MouseEventArgs) Handles PicConoP.MouseMove
        If DC.isDragging Then
            ' Calcolo della differenza tra la posizione attuale del mouse e quella precedente
            Dim dx As Integer = e.X - DC.lastMousePos.X
            Dim dy As Integer = e.Y - DC.lastMousePos.Y

            ' Aggiorna gli angoli di rotazione in base ai movimenti del mouse
            DC.angRotY += dx * 0.5F    'angolo sull'asse Y, cioè scorrimento sinistra/destra
            DC.angRotX += dy * 0.5F     'angolo sull'asse X, cioè scorrimento alto/basso

            'limita angRotX e angRotY a 360 gradi
            DC.angRotX = (DC.angRotX + 360) Mod 360
            DC.angRotY = (DC.angRotY + 360) Mod 360
            DC.angRotZ = (DC.angRotZ + 360) Mod 360

            ' Aggiorna la posizione precedente del mouse
            DC.lastMousePos = e.Location

            ' Ridisegna il Form con la nuova rotazione
            PicConoP.Invalidate()
        End If
    End Sub

    Private Sub PicConoP_MouseUp(sender As Object, e As MouseEventArgs) Handles PicConoP.MouseUp
        If e.Button = MouseButtons.Left Then
            DC.isDragging = False
        End If
    End Sub


    Private Sub PicConoP_Paint(sender As Object, e As PaintEventArgs) Handles PicConoP.Paint
        ' The Graphics must be stored in DC before DisegnaOggetto runs, because drawing goes
        ' through DC.Output. The background is cleared only when the size field is usable.
        DC.Output = e.Graphics
        If IsNumeric(TextBox7.Text) AndAlso (CSng(TextBox7.Text) <> "0") Then
            e.Graphics.Clear(My.Settings.ColoreSfondo)
        End If
        DisegnaOggetto(e.Graphics, PicConoP.Size)
    End Sub

    ''' <summary>
    ''' Zooms by 10 percent per wheel notch, keeping the model point under the cursor fixed.
    ''' </summary>
    Private Sub PicConoP_MouseWheel(sender As Object, e As MouseEventArgs) Handles PicConoP.MouseWheel
        Dim oldZoom As Double = DC.percZoom
        ' The cursor's offset from the origin, with Y measured upward.
        Dim vx As Double = e.X - DC.X0
        Dim vy As Double = DC.Y0 - e.Y
        ' Cambia lo zoom in base al valore del delta
        If e.Delta > 0 Then
            DC.percZoom *= 1.1F ' Aumenta lo zoom del 10%
        Else
            DC.percZoom *= 0.9F ' Diminuisce lo zoom del 10%
        End If
        ' Zoom is clamped to percZoomMin and 100000, with a beep when a limit is reached.
        If DC.percZoom <= ModDraw3D.percZoomMin Then Call Beep() : DC.percZoom = ModDraw3D.percZoomMin
        If DC.percZoom > 100000 Then Call Beep() : DC.percZoom = 100000
        'riposiziona il punto Origine in modo da tenere fermo il punto sotto al Mouse
        DC.X0 = e.X - (vx * (DC.percZoom / oldZoom))
        ' The offsets are scaled by the zoom ratio. For example, X0 100, cursor X 300 and zoom 30
        ' to 33 give vx 200 and a new X0 of 300 - 220 = 80.
        DC.Y0 = e.Y + (vy * (DC.percZoom / oldZoom))
        PicConoP.Invalidate()
    End Sub
    ''' <summary>
    ''' Fires for every close path, including the one at the end of Button1_Click.
    ''' </summary>
    Private Sub FrmConoP_FormClosing(sender As Object, e As FormClosingEventArgs) Handles MyBase.FormClosing
        ' Sotto Mono il DialogResult di Button1 chiude la scheda (FormClosing) prima di Button1_Click:
        ' chi registra non deve sentirsi chiedere di uscire senza salvare.
        If datiModificati AndAlso Me.DialogResult <> Windows.Forms.DialogResult.OK Then
            If MsgBox("Attenzione!" & vbCrLf & "I dati inseriti non sono stati registrati" & vbCrLf & "Confermare l'uscita senza salvare?", MsgBoxStyle.Question + MsgBoxStyle.Critical + MsgBoxStyle.YesNo) = MsgBoxResult.No Then
                ' Answering No keeps the form open and also skips saving the window position.
                e.Cancel = True
                Exit Sub
            Else
                ' Field edits were written straight into the object, so an existing object gets
                ' its stored values copied back from the database. A new object was never added to
                ' a collection, so nothing needs restoring.
                Select Case Trim(Split(Me.Text, "#")(0))
                    Case "Cono"
                        If IDCono > -1 Then
                            ' If the row cannot be read, the object keeps its edited values and
                            ' only a warning is shown.
                            Dim cono0 As Cono = DB_LeggiCono(IDCono, Nothing)
                            If cono0 IsNot Nothing Then
                                With Cono
                                    .Campitura = cono0.Campitura
                                    .CentroBase = cono0.CentroBase
                                    .ColoreBase = cono0.ColoreBase
                                    .ColoreLaterale = cono0.ColoreLaterale
                                    .DisegnaLineeCostruzione = cono0.DisegnaLineeCostruzione
                                    .Immagine = cono0.Immagine
                                    .MostraFacceNascoste = cono0.MostraFacceNascoste
                                    .Raggio = cono0.Raggio
                                    .Vertice = cono0.Vertice
                                End With
                            Else
                                MsgBox("Attenzione!" & vbCrLf & "Il Cono specificato non esiste nel database." & vbCrLf & "Si consiglia di chiudere e riaprire il file.", MsgBoxStyle.Critical + MsgBoxStyle.OkOnly, "Database Corrupted")
                            End If
                        End If
                    Case "Piramide"
                        If IDPiramide > -1 Then
                            Dim PPiramide0 As Piramide = DB_LeggiPiramide(IDPiramide, Nothing)
                            If PPiramide0 IsNot Nothing Then
                                With Piramide
                                    .Angolo = PPiramide0.Angolo
                                    .BaseLato = PPiramide0.BaseLato
                                    .Campitura = PPiramide0.Campitura
                                    .CentroBase = PPiramide0.CentroBase
                                    .ColoreBase = PPiramide0.ColoreBase
                                    .ColoreLati = PPiramide0.ColoreLati
                                    .Immagine = PPiramide0.Immagine
                                    .MostraFacceNascoste = PPiramide0.MostraFacceNascoste
                                    .Vertice = PPiramide0.Vertice
                                End With
                            Else
                                MsgBox("Attenzione!" & vbCrLf & "La Piramide specificata non esiste nel database." & vbCrLf & "Si consiglia di chiudere e riaprire il file.", MsgBoxStyle.Critical + MsgBoxStyle.OkOnly, "Database Corrupted")
                            End If
                        End If
                End Select
            End If
        End If

        'memorizza dimensioni
        My.Settings.FrmOggetti_Left = Me.Left
        ' The position is saved under the FrmOggetti keys, and the active object is cleared so
        ' nothing keeps pointing at this form's object.
        My.Settings.FrmOggetti_Top = Me.Top
        My.Settings.Save()
        OggettoAttivo = Nothing

    End Sub


    Private Sub Button6_Click(sender As Object, e As EventArgs) Handles Button6.Click
        ' The dialog starts in DirFileImage with the current image name preselected.
        OpenFileDialog1.InitialDirectory = DirFileImage
        OpenFileDialog1.FileName = TxtFileImmagine.Text
        If OpenFileDialog1.ShowDialog() <> DialogResult.OK Then Exit Sub
        ' Only the bare file name is kept, and the image is copied into DirFileImage, overwriting
        ' a file of the same name; a failed copy keeps the previous name. The name is appended
        ' directly, so DirFileImage must end with a path separator.
        If OpenFileDialog1.FileName = "" Then
        Else
            'copia l'immagine nella directory DrameRelImage
            If CopiaInDirFileImage(OpenFileDialog1.FileName, Me.Text) Then TxtFileImmagine.Text = OpenFileDialog1.SafeFileName
        End If
    End Sub

    ''' <summary>
    ''' Builds the image string in the same field order that ToolStripButton4 reads. Non-numeric
    ''' entries fall back to 1, 1 and 0, and non-positive scales become 1.
    ''' </summary>
    Private Sub BtnApply_Click(sender As Object, e As EventArgs) Handles BtnApply.Click

        Dim TmpStrImg As String = TxtFileImmagine.Text
        Dim ScalaXImg As Single = 1
        Dim ScalaYImg As Single = 1
        Dim AlfaImg As Single = 0
        Dim ImageLayout As String = CmbImageLayout.Text
        If IsNumeric(TxtScalaXImg.Text) Then ScalaXImg = CSng(TxtScalaXImg.Text)
        If IsNumeric(TxtScalaYImg.Text) Then ScalaYImg = CSng(TxtScalaYImg.Text)
        If IsNumeric(TxtAlfaImg.Text) Then AlfaImg = CSng(TxtAlfaImg.Text)
        If ScalaXImg <= 0 Then ScalaXImg = 1
        If ScalaYImg <= 0 Then ScalaYImg = 1
        ' Format "0.00" rounds to two decimals in the current culture. For example, file a.png,
        ' scale X "2", an empty scale Y, alpha 0 and layout Stira give
        ' "a.png;2,00;1,00;0,00;Stira" when the culture uses a decimal comma.
        TmpStrImg &= ";" & Format(ScalaXImg, "0.00") & ";" & Format(ScalaYImg, "0.00") & ";" & Format(AlfaImg, "0.00") & ";" & ImageLayout


        Select Case Trim(Split(Me.Text, "#")(0))
            Case "Cono"
                Cono.Immagine = TmpStrImg
            Case "Piramide"
                Piramide.Immagine = TmpStrImg
        End Select
        ' Switching the fill to image also writes Campitura and shows the new string in the fill
        ' text box.
        ImpostaCampitura("Immagine")
        PicConoP.Invalidate()

        'Riabilita i tasti di uscita
        Me.AcceptButton = Button1
        Me.CancelButton = Button2
        PanelImmagine.Visible = False
        datiModificati = True

    End Sub

    ''' <summary>
    ''' Clicking either label toggles just like its button. The handlers ignore sender and e, so
    ''' Nothing is passed for both.
    ''' </summary>
    Private Sub Label1_Click(sender As Object, e As EventArgs) Handles Label1.Click
        ToolStripButton6_Click(Nothing, Nothing)
    End Sub

    Private Sub Label9_Click(sender As Object, e As EventArgs) Handles Label9.Click
        ToolStripButton5_Click(Nothing, Nothing)
    End Sub

    ''' <summary>
    ''' Each change in the image panel repaints the preview.
    ''' </summary>
    Private Sub CmbImageLayout_SelectedIndexChanged(sender As Object, e As EventArgs) Handles CmbImageLayout.SelectedIndexChanged
        PicConoP.Invalidate()
    End Sub

    ''' <summary>
    ''' Colours both scale boxes the same way, so they always highlight or clear together.
    ''' </summary>
    Private Sub CmbImageLayout_TextChanged(sender As Object, e As EventArgs) Handles CmbImageLayout.TextChanged
        'evidenzia i testbox che sono da tenere per il layout "Stira"
        TxtScalaXImg.BackColor = If(CmbImageLayout.Text = "Stira", Color.Lavender, System.Drawing.SystemColors.Window)
        TxtScalaYImg.BackColor = If(CmbImageLayout.Text = "Stira", Color.Lavender, System.Drawing.SystemColors.Window)
    End Sub

    Private Sub TxtScalaXImg_TextChanged(sender As Object, e As EventArgs) Handles TxtScalaXImg.TextChanged
        PicConoP.Invalidate()
    End Sub

    Private Sub TxtFileImmagine_TextChanged(sender As Object, e As EventArgs) Handles TxtFileImmagine.TextChanged
        PicConoP.Invalidate()
    End Sub

    Private Sub TxtScalaYImg_TextChanged(sender As Object, e As EventArgs) Handles TxtScalaYImg.TextChanged
        PicConoP.Invalidate()
    End Sub

    Private Sub TxtAlfaImg_TextChanged(sender As Object, e As EventArgs) Handles TxtAlfaImg.TextChanged
        PicConoP.Invalidate()
    End Sub
End Class

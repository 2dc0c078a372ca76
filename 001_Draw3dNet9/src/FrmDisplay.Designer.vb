Partial Class FrmDisplay
    Inherits System.Windows.Forms.Form

    'NOTA: la procedura che segue è obbligatoria per Progettazione Windows Form
    'Può essere modificata in Progettazione Windows Form.  
    'Non modificarla nell'editor del codice.
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        components = New ComponentModel.Container()
        Dim DataGridViewCellStyle1 As DataGridViewCellStyle = New DataGridViewCellStyle()
        Dim DataGridViewCellStyle2 As DataGridViewCellStyle = New DataGridViewCellStyle()
        Dim DataGridViewCellStyle3 As DataGridViewCellStyle = New DataGridViewCellStyle()
        Dim DataGridViewCellStyle4 As DataGridViewCellStyle = New DataGridViewCellStyle()
        TabControl1 = New TabControl()
        Display_Draw = New TabPage()
        GroupBox2 = New GroupBox()
        PanelImmagine = New Panel()
        CmbImageLayout = New ComboBox()
        Label27 = New Label()
        TxtAngImg = New TextBox()
        Label28 = New Label()
        BtnApplyImg = New Button()
        Label29 = New Label()
        TxtScalaYImg = New TextBox()
        Label30 = New Label()
        TxtScalaXImg = New TextBox()
        Label31 = New Label()
        Button16 = New Button()
        TxtFileImmagine = New TextBox()
        GroupBox6 = New GroupBox()
        Panel1 = New Panel()
        Label18 = New Label()
        ToolStrip1 = New ToolStrip()
        ToolStripButton6 = New ToolStripButton()
        Panel2 = New Panel()
        Label2 = New Label()
        ToolStrip3 = New ToolStrip()
        ToolStripButton5 = New ToolStripButton()
        Panel4 = New Panel()
        ToolStrip4 = New ToolStrip()
        ToolStripButton1 = New ToolStripButton()
        ToolStripButton2 = New ToolStripButton()
        ToolStripButton3 = New ToolStripButton()
        ToolStripButton4 = New ToolStripButton()
        TxtCampituraOggetti = New TextBox()
        DgvParam = New DataGridView()
        GroupBox16 = New GroupBox()
        CheckVertCoord = New CheckBox()
        lblCarattereVertici = New Label()
        RadioButtonVertYes = New RadioButton()
        txtCarattereVertici = New TextBox()
        RadioButtonVertNO = New RadioButton()
        BtnVertici = New Button()
        RadioButtonVertOnlySel = New RadioButton()
        GroupBox5 = New GroupBox()
        Button3 = New Button()
        Label17 = New Label()
        Label20 = New Label()
        Button11 = New Button()
        Button12 = New Button()
        Label21 = New Label()
        Button17 = New Button()
        Display_Generale = New TabPage()
        GroupBox7 = New GroupBox()
        ChkOmbraO = New CheckBox()
        ChkDrawPluce = New CheckBox()
        chkOmbraT = New CheckBox()
        NUpDown1 = New NumericUpDown()
        Label22 = New Label()
        ChkLuce = New CheckBox()
        TxtLuceZ = New TextBox()
        Label14 = New Label()
        TxtLuceY = New TextBox()
        TxtLuceX = New TextBox()
        Label24 = New Label()
        Label25 = New Label()
        Label26 = New Label()
        Label23 = New Label()
        ChkSnap = New CheckBox()
        ChkGrid = New CheckBox()
        ChkAssi = New CheckBox()
        ChkOrtho = New CheckBox()
        GroupBox4 = New GroupBox()
        Button14 = New Button()
        TextBox7 = New TextBox()
        Label15 = New Label()
        Label19 = New Label()
        GroupBox3 = New GroupBox()
        Label16 = New Label()
        Button9 = New Button()
        Label11 = New Label()
        Label12 = New Label()
        Button7 = New Button()
        Button8 = New Button()
        Label13 = New Label()
        Button6 = New Button()
        Label10 = New Label()
        Label9 = New Label()
        Button5 = New Button()
        Button4 = New Button()
        Label5 = New Label()
        Button10 = New Button()
        GroupBox1 = New GroupBox()
        Label8 = New Label()
        Label6 = New Label()
        TextBox6 = New TextBox()
        TextBox5 = New TextBox()
        Label7 = New Label()
        TextBox3 = New TextBox()
        TextBox4 = New TextBox()
        TextBox2 = New TextBox()
        Label4 = New Label()
        TextBox1 = New TextBox()
        Label3 = New Label()
        Display_Impostazioni = New TabPage()
        GroupBox15 = New GroupBox()
        Button15 = New Button()
        TxtDirImmagini = New TextBox()
        Label34 = New Label()
        Button13 = New Button()
        txtDirLav = New TextBox()
        Label33 = New Label()
        GroupBox11 = New GroupBox()
        GroupBox14 = New GroupBox()
        ChkBarraProprietà = New CheckBox()
        GroupBox13 = New GroupBox()
        ChkBarraOrder = New CheckBox()
        ChkBarraOsnap = New CheckBox()
        ChkBarraElencoComandi = New CheckBox()
        ChkBarraEdita = New CheckBox()
        ChkBarraComandiDraw = New CheckBox()
        GroupBox12 = New GroupBox()
        ChkBarraCoordinate = New CheckBox()
        ChkBarraVista = New CheckBox()
        ChkBarraVisualizza = New CheckBox()
        ChkBarraObjDraw = New CheckBox()
        ChkBarraFile = New CheckBox()
        GroupBox10 = New GroupBox()
        ChkBarraOriz = New CheckBox()
        ChkBarraVert = New CheckBox()
        Panel3 = New Panel()
        Button1 = New Button()
        Button2 = New Button()
        ToolTip1 = New ToolTip(components)
        ColorDialog1 = New ColorDialog()
        OpenFileDialog1 = New OpenFileDialog()
        FolderBrowserDialog1 = New FolderBrowserDialog()
        Panel5 = New Panel()
        PictureBox1 = New PictureBox()
        FontDialog1 = New FontDialog()
        Oggetti = New DataGridViewTextBoxColumn()
        Spessore = New DataGridViewTextBoxColumn()
        Colore = New DataGridViewTextBoxColumn()
        TipoLinea = New DataGridViewComboBoxColumn()
        TabControl1.SuspendLayout()
        Display_Draw.SuspendLayout()
        GroupBox2.SuspendLayout()
        PanelImmagine.SuspendLayout()
        GroupBox6.SuspendLayout()
        Panel1.SuspendLayout()
        ToolStrip1.SuspendLayout()
        Panel2.SuspendLayout()
        ToolStrip3.SuspendLayout()
        Panel4.SuspendLayout()
        ToolStrip4.SuspendLayout()
        CType(DgvParam, ComponentModel.ISupportInitialize).BeginInit()
        GroupBox16.SuspendLayout()
        GroupBox5.SuspendLayout()
        Display_Generale.SuspendLayout()
        GroupBox7.SuspendLayout()
        CType(NUpDown1, ComponentModel.ISupportInitialize).BeginInit()
        GroupBox4.SuspendLayout()
        GroupBox3.SuspendLayout()
        GroupBox1.SuspendLayout()
        Display_Impostazioni.SuspendLayout()
        GroupBox15.SuspendLayout()
        GroupBox11.SuspendLayout()
        GroupBox14.SuspendLayout()
        GroupBox13.SuspendLayout()
        GroupBox12.SuspendLayout()
        GroupBox10.SuspendLayout()
        Panel3.SuspendLayout()
        Panel5.SuspendLayout()
        CType(PictureBox1, ComponentModel.ISupportInitialize).BeginInit()
        SuspendLayout()
        ' 
        ' TabControl1
        ' 
        TabControl1.Appearance = TabAppearance.FlatButtons
        TabControl1.Controls.Add(Display_Draw)
        TabControl1.Controls.Add(Display_Generale)
        TabControl1.Controls.Add(Display_Impostazioni)
        TabControl1.Dock = DockStyle.Top
        TabControl1.Location = New Point(0, 0)
        TabControl1.Margin = New Padding(4, 3, 4, 3)
        TabControl1.Name = "TabControl1"
        TabControl1.SelectedIndex = 0
        TabControl1.Size = New Size(564, 291)
        TabControl1.TabIndex = 1
        ' 
        ' Display_Draw
        ' 
        Display_Draw.BackColor = SystemColors.Control
        Display_Draw.BorderStyle = BorderStyle.FixedSingle
        Display_Draw.Controls.Add(GroupBox2)
        Display_Draw.Location = New Point(4, 27)
        Display_Draw.Margin = New Padding(4, 3, 4, 3)
        Display_Draw.Name = "Display_Draw"
        Display_Draw.Size = New Size(556, 260)
        Display_Draw.TabIndex = 2
        Display_Draw.Text = "Draw"
        ' 
        ' GroupBox2
        ' 
        GroupBox2.Controls.Add(PanelImmagine)
        GroupBox2.Controls.Add(GroupBox6)
        GroupBox2.Controls.Add(DgvParam)
        GroupBox2.Controls.Add(GroupBox16)
        GroupBox2.Controls.Add(GroupBox5)
        GroupBox2.ForeColor = Color.Blue
        GroupBox2.Location = New Point(5, 2)
        GroupBox2.Margin = New Padding(4, 3, 4, 3)
        GroupBox2.Name = "GroupBox2"
        GroupBox2.Padding = New Padding(4, 3, 4, 3)
        GroupBox2.Size = New Size(539, 248)
        GroupBox2.TabIndex = 10
        GroupBox2.TabStop = False
        GroupBox2.Text = "Parametri Default Nuovi Oggetti"
        ' 
        ' PanelImmagine
        ' 
        PanelImmagine.BackColor = Color.White
        PanelImmagine.BorderStyle = BorderStyle.FixedSingle
        PanelImmagine.Controls.Add(CmbImageLayout)
        PanelImmagine.Controls.Add(Label27)
        PanelImmagine.Controls.Add(TxtAngImg)
        PanelImmagine.Controls.Add(Label28)
        PanelImmagine.Controls.Add(BtnApplyImg)
        PanelImmagine.Controls.Add(Label29)
        PanelImmagine.Controls.Add(TxtScalaYImg)
        PanelImmagine.Controls.Add(Label30)
        PanelImmagine.Controls.Add(TxtScalaXImg)
        PanelImmagine.Controls.Add(Label31)
        PanelImmagine.Controls.Add(Button16)
        PanelImmagine.Controls.Add(TxtFileImmagine)
        PanelImmagine.ForeColor = Color.Black
        PanelImmagine.Location = New Point(424, 1)
        PanelImmagine.Margin = New Padding(4, 3, 4, 3)
        PanelImmagine.Name = "PanelImmagine"
        PanelImmagine.Size = New Size(397, 104)
        PanelImmagine.TabIndex = 32
        PanelImmagine.Visible = False
        ' 
        ' CmbImageLayout
        ' 
        CmbImageLayout.DropDownStyle = ComboBoxStyle.DropDownList
        CmbImageLayout.FormattingEnabled = True
        CmbImageLayout.Items.AddRange(New Object() {"Nessuna", "Ripeti", "Ripeti Specchiando", "Stira"})
        CmbImageLayout.Location = New Point(255, 35)
        CmbImageLayout.Name = "CmbImageLayout"
        CmbImageLayout.Size = New Size(121, 23)
        CmbImageLayout.TabIndex = 45
        ToolTip1.SetToolTip(CmbImageLayout, "Modalità Riempimento Oggetto con Immagine selezionata")
        ' 
        ' Label27
        ' 
        Label27.AutoSize = True
        Label27.ForeColor = Color.Black
        Label27.Location = New Point(171, 37)
        Label27.Margin = New Padding(4, 0, 4, 0)
        Label27.Name = "Label27"
        Label27.Size = New Size(78, 21)
        Label27.TabIndex = 44
        Label27.Text = "Image Layout"
        Label27.UseCompatibleTextRendering = True
        ' 
        ' TxtAngImg
        ' 
        TxtAngImg.BorderStyle = BorderStyle.FixedSingle
        TxtAngImg.Location = New Point(255, 66)
        TxtAngImg.Margin = New Padding(4, 3, 4, 3)
        TxtAngImg.Name = "TxtAngImg"
        TxtAngImg.Size = New Size(45, 23)
        TxtAngImg.TabIndex = 36
        TxtAngImg.Text = "0"
        TxtAngImg.TextAlign = HorizontalAlignment.Center
        ' 
        ' Label28
        ' 
        Label28.AutoSize = True
        Label28.Location = New Point(169, 71)
        Label28.Margin = New Padding(4, 0, 4, 0)
        Label28.Name = "Label28"
        Label28.Size = New Size(87, 15)
        Label28.TabIndex = 35
        Label28.Text = "angolo Trama °"
        ' 
        ' BtnApplyImg
        ' 
        BtnApplyImg.BackColor = SystemColors.Control
        BtnApplyImg.BackgroundImageLayout = ImageLayout.Zoom
        BtnApplyImg.ImageAlign = ContentAlignment.MiddleLeft
        BtnApplyImg.Location = New Point(308, 65)
        BtnApplyImg.Margin = New Padding(0)
        BtnApplyImg.Name = "BtnApplyImg"
        BtnApplyImg.Size = New Size(69, 25)
        BtnApplyImg.TabIndex = 3
        BtnApplyImg.Text = " Apply"
        BtnApplyImg.UseVisualStyleBackColor = False
        ' 
        ' Label29
        ' 
        Label29.AutoSize = True
        Label29.Location = New Point(6, 9)
        Label29.Margin = New Padding(4, 0, 4, 0)
        Label29.Name = "Label29"
        Label29.Size = New Size(81, 21)
        Label29.TabIndex = 31
        Label29.Text = "File Immagine"
        Label29.UseCompatibleTextRendering = True
        ' 
        ' TxtScalaYImg
        ' 
        TxtScalaYImg.BorderStyle = BorderStyle.FixedSingle
        TxtScalaYImg.Location = New Point(122, 67)
        TxtScalaYImg.Margin = New Padding(4, 3, 4, 3)
        TxtScalaYImg.Name = "TxtScalaYImg"
        TxtScalaYImg.Size = New Size(45, 23)
        TxtScalaYImg.TabIndex = 2
        TxtScalaYImg.Text = "1,00"
        TxtScalaYImg.TextAlign = HorizontalAlignment.Center
        ' 
        ' Label30
        ' 
        Label30.AutoSize = True
        Label30.Location = New Point(6, 71)
        Label30.Margin = New Padding(4, 0, 4, 0)
        Label30.Name = "Label30"
        Label30.Size = New Size(81, 15)
        Label30.TabIndex = 29
        Label30.Text = "Scala Verticale"
        ' 
        ' TxtScalaXImg
        ' 
        TxtScalaXImg.BorderStyle = BorderStyle.FixedSingle
        TxtScalaXImg.Location = New Point(122, 35)
        TxtScalaXImg.Margin = New Padding(4, 3, 4, 3)
        TxtScalaXImg.Name = "TxtScalaXImg"
        TxtScalaXImg.Size = New Size(45, 23)
        TxtScalaXImg.TabIndex = 1
        TxtScalaXImg.Text = "1,00"
        TxtScalaXImg.TextAlign = HorizontalAlignment.Center
        ' 
        ' Label31
        ' 
        Label31.AutoSize = True
        Label31.Location = New Point(6, 39)
        Label31.Margin = New Padding(4, 0, 4, 0)
        Label31.Name = "Label31"
        Label31.Size = New Size(96, 15)
        Label31.TabIndex = 27
        Label31.Text = "Scala Orizzontale"
        ' 
        ' Button16
        ' 
        Button16.BackgroundImage = My.Resources.Resources.Apri
        Button16.BackgroundImageLayout = ImageLayout.Zoom
        Button16.FlatAppearance.BorderSize = 0
        Button16.FlatStyle = FlatStyle.Flat
        Button16.Location = New Point(97, 2)
        Button16.Margin = New Padding(4, 3, 4, 3)
        Button16.Name = "Button16"
        Button16.Size = New Size(23, 23)
        Button16.TabIndex = 26
        Button16.UseVisualStyleBackColor = True
        ' 
        ' TxtFileImmagine
        ' 
        TxtFileImmagine.BackColor = Color.WhiteSmoke
        TxtFileImmagine.BorderStyle = BorderStyle.FixedSingle
        TxtFileImmagine.Location = New Point(122, 3)
        TxtFileImmagine.Margin = New Padding(4, 3, 4, 3)
        TxtFileImmagine.Name = "TxtFileImmagine"
        TxtFileImmagine.ReadOnly = True
        TxtFileImmagine.Size = New Size(254, 23)
        TxtFileImmagine.TabIndex = 0
        ' 
        ' GroupBox6
        ' 
        GroupBox6.Controls.Add(Panel1)
        GroupBox6.Controls.Add(Panel2)
        GroupBox6.Controls.Add(Panel4)
        GroupBox6.ForeColor = Color.Blue
        GroupBox6.Location = New Point(133, 120)
        GroupBox6.Margin = New Padding(4, 3, 4, 3)
        GroupBox6.Name = "GroupBox6"
        GroupBox6.Padding = New Padding(4, 3, 4, 3)
        GroupBox6.Size = New Size(245, 122)
        GroupBox6.TabIndex = 27
        GroupBox6.TabStop = False
        GroupBox6.Text = "Modalità di Visualizzazione"
        ' 
        ' Panel1
        ' 
        Panel1.Controls.Add(Label18)
        Panel1.Controls.Add(ToolStrip1)
        Panel1.Dock = DockStyle.Top
        Panel1.Location = New Point(4, 77)
        Panel1.Margin = New Padding(4, 3, 4, 3)
        Panel1.Name = "Panel1"
        Panel1.Size = New Size(237, 29)
        Panel1.TabIndex = 17
        ' 
        ' Label18
        ' 
        Label18.AutoSize = True
        Label18.ForeColor = Color.Black
        Label18.Location = New Point(34, 6)
        Label18.Margin = New Padding(4, 0, 4, 0)
        Label18.Name = "Label18"
        Label18.Size = New Size(149, 21)
        Label18.TabIndex = 19
        Label18.Text = "Disegna Linee Costruzione"
        Label18.UseCompatibleTextRendering = True
        ' 
        ' ToolStrip1
        ' 
        ToolStrip1.BackColor = Color.Transparent
        ToolStrip1.Dock = DockStyle.None
        ToolStrip1.GripStyle = ToolStripGripStyle.Hidden
        ToolStrip1.Items.AddRange(New ToolStripItem() {ToolStripButton6})
        ToolStrip1.Location = New Point(0, 0)
        ToolStrip1.Name = "ToolStrip1"
        ToolStrip1.Size = New Size(27, 25)
        ToolStrip1.TabIndex = 14
        ToolStrip1.Text = "ToolStrip7"
        ' 
        ' ToolStripButton6
        ' 
        ToolStripButton6.BackColor = SystemColors.Control
        ToolStripButton6.DisplayStyle = ToolStripItemDisplayStyle.Image
        ToolStripButton6.Image = My.Resources.Resources.Cilindro4
        ToolStripButton6.ImageTransparentColor = Color.Transparent
        ToolStripButton6.Margin = New Padding(0, 1, 1, 2)
        ToolStripButton6.Name = "ToolStripButton6"
        ToolStripButton6.Size = New Size(23, 22)
        ' 
        ' Panel2
        ' 
        Panel2.Controls.Add(Label2)
        Panel2.Controls.Add(ToolStrip3)
        Panel2.Dock = DockStyle.Top
        Panel2.Location = New Point(4, 48)
        Panel2.Margin = New Padding(4, 3, 4, 3)
        Panel2.Name = "Panel2"
        Panel2.Size = New Size(237, 29)
        Panel2.TabIndex = 16
        Panel2.Visible = False
        ' 
        ' Label2
        ' 
        Label2.AutoSize = True
        Label2.ForeColor = Color.Black
        Label2.Location = New Point(33, 7)
        Label2.Margin = New Padding(4, 0, 4, 0)
        Label2.Name = "Label2"
        Label2.Size = New Size(143, 15)
        Label2.TabIndex = 15
        Label2.Text = "Disegna Facce non Visibili"
        ' 
        ' ToolStrip3
        ' 
        ToolStrip3.BackColor = Color.Transparent
        ToolStrip3.Dock = DockStyle.None
        ToolStrip3.GripStyle = ToolStripGripStyle.Hidden
        ToolStrip3.Items.AddRange(New ToolStripItem() {ToolStripButton5})
        ToolStrip3.Location = New Point(0, 0)
        ToolStrip3.Name = "ToolStrip3"
        ToolStrip3.Size = New Size(27, 25)
        ToolStrip3.TabIndex = 14
        ToolStrip3.Text = "ToolStrip7"
        ' 
        ' ToolStripButton5
        ' 
        ToolStripButton5.BackColor = SystemColors.Control
        ToolStripButton5.DisplayStyle = ToolStripItemDisplayStyle.Image
        ToolStripButton5.Image = My.Resources.Resources.Cubo0
        ToolStripButton5.ImageTransparentColor = Color.Transparent
        ToolStripButton5.Margin = New Padding(0, 1, 1, 2)
        ToolStripButton5.Name = "ToolStripButton5"
        ToolStripButton5.Size = New Size(23, 22)
        ' 
        ' Panel4
        ' 
        Panel4.Controls.Add(ToolStrip4)
        Panel4.Controls.Add(TxtCampituraOggetti)
        Panel4.Dock = DockStyle.Top
        Panel4.Location = New Point(4, 19)
        Panel4.Margin = New Padding(4, 3, 4, 3)
        Panel4.Name = "Panel4"
        Panel4.Size = New Size(237, 29)
        Panel4.TabIndex = 18
        ' 
        ' ToolStrip4
        ' 
        ToolStrip4.BackColor = Color.Transparent
        ToolStrip4.Dock = DockStyle.None
        ToolStrip4.GripStyle = ToolStripGripStyle.Hidden
        ToolStrip4.Items.AddRange(New ToolStripItem() {ToolStripButton1, ToolStripButton2, ToolStripButton3, ToolStripButton4})
        ToolStrip4.Location = New Point(0, 0)
        ToolStrip4.Name = "ToolStrip4"
        ToolStrip4.Size = New Size(99, 25)
        ToolStrip4.TabIndex = 13
        ToolStrip4.Text = "ToolStrip7"
        ' 
        ' ToolStripButton1
        ' 
        ToolStripButton1.BackColor = Color.Transparent
        ToolStripButton1.CheckOnClick = True
        ToolStripButton1.DisplayStyle = ToolStripItemDisplayStyle.Image
        ToolStripButton1.Image = My.Resources.Resources.Cubo0
        ToolStripButton1.ImageTransparentColor = Color.Transparent
        ToolStripButton1.Margin = New Padding(0, 1, 1, 2)
        ToolStripButton1.Name = "ToolStripButton1"
        ToolStripButton1.Size = New Size(23, 22)
        ToolStripButton1.Text = "Trasparente"
        ' 
        ' ToolStripButton2
        ' 
        ToolStripButton2.BackColor = Color.Transparent
        ToolStripButton2.BackgroundImageLayout = ImageLayout.None
        ToolStripButton2.CheckOnClick = True
        ToolStripButton2.DisplayStyle = ToolStripItemDisplayStyle.Image
        ToolStripButton2.Image = My.Resources.Resources.Cubo3
        ToolStripButton2.ImageTransparentColor = Color.Transparent
        ToolStripButton2.Margin = New Padding(0, 1, 1, 2)
        ToolStripButton2.Name = "ToolStripButton2"
        ToolStripButton2.Size = New Size(23, 22)
        ToolStripButton2.Text = "SemiTrasparente"
        ToolStripButton2.ToolTipText = "SemiTrasparente"
        ' 
        ' ToolStripButton3
        ' 
        ToolStripButton3.BackColor = Color.Transparent
        ToolStripButton3.BackgroundImageLayout = ImageLayout.None
        ToolStripButton3.Checked = True
        ToolStripButton3.CheckOnClick = True
        ToolStripButton3.CheckState = CheckState.Checked
        ToolStripButton3.DisplayStyle = ToolStripItemDisplayStyle.Image
        ToolStripButton3.Image = My.Resources.Resources.Cubo2
        ToolStripButton3.ImageTransparentColor = Color.Transparent
        ToolStripButton3.Margin = New Padding(0, 1, 1, 2)
        ToolStripButton3.Name = "ToolStripButton3"
        ToolStripButton3.Size = New Size(23, 22)
        ToolStripButton3.Text = "Opaco"
        ' 
        ' ToolStripButton4
        ' 
        ToolStripButton4.BackgroundImageLayout = ImageLayout.Zoom
        ToolStripButton4.CheckOnClick = True
        ToolStripButton4.DisplayStyle = ToolStripItemDisplayStyle.Image
        ToolStripButton4.Image = My.Resources.Resources.Paint
        ToolStripButton4.ImageTransparentColor = Color.Transparent
        ToolStripButton4.Margin = New Padding(0, 1, 1, 2)
        ToolStripButton4.Name = "ToolStripButton4"
        ToolStripButton4.Size = New Size(23, 22)
        ToolStripButton4.Text = "Immagine"
        ' 
        ' TxtCampituraOggetti
        ' 
        TxtCampituraOggetti.BackColor = SystemColors.Control
        TxtCampituraOggetti.BorderStyle = BorderStyle.None
        TxtCampituraOggetti.Font = New Font("Microsoft Sans Serif", 8.25F, FontStyle.Italic, GraphicsUnit.Point, CByte(0))
        TxtCampituraOggetti.ForeColor = Color.Black
        TxtCampituraOggetti.ImeMode = ImeMode.On
        TxtCampituraOggetti.Location = New Point(111, 7)
        TxtCampituraOggetti.Margin = New Padding(4, 3, 4, 3)
        TxtCampituraOggetti.Name = "TxtCampituraOggetti"
        TxtCampituraOggetti.Size = New Size(121, 13)
        TxtCampituraOggetti.TabIndex = 15
        TxtCampituraOggetti.Text = "Opaco"
        ' 
        ' DgvParam
        ' 
        DgvParam.AllowUserToAddRows = False
        DgvParam.AllowUserToDeleteRows = False
        DgvParam.BackgroundColor = SystemColors.Control
        DgvParam.BorderStyle = BorderStyle.None
        DgvParam.ColumnHeadersHeightSizeMode = DataGridViewColumnHeadersHeightSizeMode.DisableResizing
        DgvParam.Columns.AddRange(New DataGridViewColumn() {Oggetti, Spessore, Colore, TipoLinea})
        DataGridViewCellStyle1.Alignment = DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle1.BackColor = SystemColors.Control
        DataGridViewCellStyle1.Font = New Font("Segoe UI", 9F)
        DataGridViewCellStyle1.ForeColor = Color.Blue
        DataGridViewCellStyle1.SelectionBackColor = SystemColors.Highlight
        DataGridViewCellStyle1.SelectionForeColor = SystemColors.HighlightText
        DataGridViewCellStyle1.WrapMode = DataGridViewTriState.False
        DgvParam.DefaultCellStyle = DataGridViewCellStyle1
        DgvParam.Location = New Point(14, 22)
        DgvParam.MultiSelect = False
        DgvParam.Name = "DgvParam"
        DgvParam.RowHeadersVisible = False
        DgvParam.RowHeadersWidth = 30
        DgvParam.RowTemplate.DefaultCellStyle.BackColor = SystemColors.Control
        DgvParam.SelectionMode = DataGridViewSelectionMode.CellSelect
        DgvParam.Size = New Size(518, 88)
        DgvParam.TabIndex = 31
        ' 
        ' GroupBox16
        ' 
        GroupBox16.Controls.Add(CheckVertCoord)
        GroupBox16.Controls.Add(lblCarattereVertici)
        GroupBox16.Controls.Add(RadioButtonVertYes)
        GroupBox16.Controls.Add(txtCarattereVertici)
        GroupBox16.Controls.Add(RadioButtonVertNO)
        GroupBox16.Controls.Add(BtnVertici)
        GroupBox16.Controls.Add(RadioButtonVertOnlySel)
        GroupBox16.ForeColor = Color.Blue
        GroupBox16.Location = New Point(377, 120)
        GroupBox16.Margin = New Padding(4, 3, 4, 3)
        GroupBox16.Name = "GroupBox16"
        GroupBox16.Padding = New Padding(4, 3, 4, 3)
        GroupBox16.Size = New Size(155, 111)
        GroupBox16.TabIndex = 30
        GroupBox16.TabStop = False
        GroupBox16.Text = "Disegna Numero Vertici"
        ' 
        ' CheckVertCoord
        ' 
        CheckVertCoord.AutoSize = True
        CheckVertCoord.ForeColor = Color.Black
        CheckVertCoord.Location = New Point(9, 55)
        CheckVertCoord.Name = "CheckVertCoord"
        CheckVertCoord.Size = New Size(139, 19)
        CheckVertCoord.TabIndex = 31
        CheckVertCoord.Text = "Scrivi Coordinate q.V."
        ToolTip1.SetToolTip(CheckVertCoord, "Scrivi coordinate quando Visualizzi Vertice")
        CheckVertCoord.UseVisualStyleBackColor = True
        ' 
        ' lblCarattereVertici
        ' 
        lblCarattereVertici.AutoSize = True
        lblCarattereVertici.Font = New Font("Arial", 8.25F, FontStyle.Regular, GraphicsUnit.Point, CByte(0))
        lblCarattereVertici.Location = New Point(125, 84)
        lblCarattereVertici.Margin = New Padding(4, 0, 4, 0)
        lblCarattereVertici.Name = "lblCarattereVertici"
        lblCarattereVertici.Size = New Size(39, 14)
        lblCarattereVertici.TabIndex = 30
        lblCarattereVertici.Text = "Label1"
        lblCarattereVertici.Visible = False
        ' 
        ' RadioButtonVertYes
        ' 
        RadioButtonVertYes.AutoSize = True
        RadioButtonVertYes.ForeColor = Color.Black
        RadioButtonVertYes.Location = New Point(9, 16)
        RadioButtonVertYes.Margin = New Padding(4, 3, 4, 3)
        RadioButtonVertYes.Name = "RadioButtonVertYes"
        RadioButtonVertYes.Size = New Size(34, 19)
        RadioButtonVertYes.TabIndex = 20
        RadioButtonVertYes.Text = "SI"
        RadioButtonVertYes.UseVisualStyleBackColor = True
        ' 
        ' txtCarattereVertici
        ' 
        txtCarattereVertici.BackColor = SystemColors.Control
        txtCarattereVertici.BorderStyle = BorderStyle.None
        txtCarattereVertici.Location = New Point(33, 84)
        txtCarattereVertici.Margin = New Padding(4, 3, 4, 3)
        txtCarattereVertici.Name = "txtCarattereVertici"
        txtCarattereVertici.Size = New Size(119, 16)
        txtCarattereVertici.TabIndex = 29
        txtCarattereVertici.Text = "Arial; 8 pt"
        ' 
        ' RadioButtonVertNO
        ' 
        RadioButtonVertNO.AutoSize = True
        RadioButtonVertNO.ForeColor = Color.Black
        RadioButtonVertNO.Location = New Point(73, 16)
        RadioButtonVertNO.Margin = New Padding(4, 3, 4, 3)
        RadioButtonVertNO.Name = "RadioButtonVertNO"
        RadioButtonVertNO.Size = New Size(43, 19)
        RadioButtonVertNO.TabIndex = 21
        RadioButtonVertNO.Text = "NO"
        RadioButtonVertNO.UseVisualStyleBackColor = True
        ' 
        ' BtnVertici
        ' 
        BtnVertici.FlatStyle = FlatStyle.Flat
        BtnVertici.Location = New Point(4, 80)
        BtnVertici.Margin = New Padding(4, 3, 4, 3)
        BtnVertici.Name = "BtnVertici"
        BtnVertici.Size = New Size(27, 23)
        BtnVertici.TabIndex = 28
        BtnVertici.Text = "A"
        ToolTip1.SetToolTip(BtnVertici, "Carattere")
        BtnVertici.UseVisualStyleBackColor = True
        ' 
        ' RadioButtonVertOnlySel
        ' 
        RadioButtonVertOnlySel.AutoSize = True
        RadioButtonVertOnlySel.Checked = True
        RadioButtonVertOnlySel.ForeColor = Color.Black
        RadioButtonVertOnlySel.Location = New Point(9, 34)
        RadioButtonVertOnlySel.Margin = New Padding(4, 3, 4, 3)
        RadioButtonVertOnlySel.Name = "RadioButtonVertOnlySel"
        RadioButtonVertOnlySel.Size = New Size(107, 19)
        RadioButtonVertOnlySel.TabIndex = 22
        RadioButtonVertOnlySel.TabStop = True
        RadioButtonVertOnlySel.Text = "Solo Selezionati"
        RadioButtonVertOnlySel.UseVisualStyleBackColor = True
        ' 
        ' GroupBox5
        ' 
        GroupBox5.Controls.Add(Button3)
        GroupBox5.Controls.Add(Label17)
        GroupBox5.Controls.Add(Label20)
        GroupBox5.Controls.Add(Button11)
        GroupBox5.Controls.Add(Button12)
        GroupBox5.Controls.Add(Label21)
        GroupBox5.Controls.Add(Button17)
        GroupBox5.ForeColor = Color.Blue
        GroupBox5.Location = New Point(7, 120)
        GroupBox5.Margin = New Padding(4, 3, 4, 3)
        GroupBox5.Name = "GroupBox5"
        GroupBox5.Padding = New Padding(4, 3, 4, 3)
        GroupBox5.Size = New Size(120, 111)
        GroupBox5.TabIndex = 26
        GroupBox5.TabStop = False
        GroupBox5.Text = "Colori Facce"
        ' 
        ' Button3
        ' 
        Button3.BackColor = Color.DeepSkyBlue
        Button3.FlatStyle = FlatStyle.Flat
        Button3.ForeColor = Color.Black
        Button3.Location = New Point(72, 80)
        Button3.Margin = New Padding(4, 3, 4, 3)
        Button3.Name = "Button3"
        Button3.Size = New Size(26, 23)
        Button3.TabIndex = 28
        Button3.UseVisualStyleBackColor = False
        ' 
        ' Label17
        ' 
        Label17.AutoSize = True
        Label17.ForeColor = Color.Black
        Label17.Location = New Point(7, 83)
        Label17.Margin = New Padding(4, 0, 4, 0)
        Label17.Name = "Label17"
        Label17.Size = New Size(51, 15)
        Label17.TabIndex = 27
        Label17.Text = "Inferiore"
        ' 
        ' Label20
        ' 
        Label20.AutoSize = True
        Label20.ForeColor = Color.Black
        Label20.Location = New Point(7, 25)
        Label20.Margin = New Padding(4, 0, 4, 0)
        Label20.Name = "Label20"
        Label20.Size = New Size(57, 15)
        Label20.TabIndex = 26
        Label20.Text = "Superiore"
        ' 
        ' Button11
        ' 
        Button11.BackColor = Color.DeepSkyBlue
        Button11.FlatStyle = FlatStyle.Flat
        Button11.ForeColor = Color.Black
        Button11.Location = New Point(72, 22)
        Button11.Margin = New Padding(4, 3, 4, 3)
        Button11.Name = "Button11"
        Button11.Size = New Size(26, 23)
        Button11.TabIndex = 24
        Button11.UseVisualStyleBackColor = False
        ' 
        ' Button12
        ' 
        Button12.BackColor = Color.DeepSkyBlue
        Button12.FlatStyle = FlatStyle.Flat
        Button12.ForeColor = Color.Black
        Button12.Location = New Point(72, 51)
        Button12.Margin = New Padding(4, 3, 4, 3)
        Button12.Name = "Button12"
        Button12.Size = New Size(26, 23)
        Button12.TabIndex = 25
        Button12.UseVisualStyleBackColor = False
        ' 
        ' Label21
        ' 
        Label21.AutoSize = True
        Label21.ForeColor = Color.Black
        Label21.Location = New Point(7, 54)
        Label21.Margin = New Padding(4, 0, 4, 0)
        Label21.Name = "Label21"
        Label21.Size = New Size(48, 15)
        Label21.TabIndex = 23
        Label21.Text = "Laterale"
        ' 
        ' Button17
        ' 
        Button17.BackColor = Color.Transparent
        Button17.FlatAppearance.BorderSize = 0
        Button17.FlatAppearance.MouseDownBackColor = Color.Silver
        Button17.FlatAppearance.MouseOverBackColor = Color.Silver
        Button17.FlatStyle = FlatStyle.Flat
        Button17.Font = New Font("Microsoft Sans Serif", 20.25F, FontStyle.Regular, GraphicsUnit.Point, CByte(0))
        Button17.ForeColor = Color.Black
        Button17.ImageAlign = ContentAlignment.MiddleLeft
        Button17.Location = New Point(94, 22)
        Button17.Margin = New Padding(0)
        Button17.Name = "Button17"
        Button17.Size = New Size(31, 80)
        Button17.TabIndex = 29
        Button17.Text = "}"
        Button17.TextAlign = ContentAlignment.MiddleLeft
        Button17.TextImageRelation = TextImageRelation.TextAboveImage
        Button17.UseCompatibleTextRendering = True
        Button17.UseVisualStyleBackColor = False
        ' 
        ' Display_Generale
        ' 
        Display_Generale.BackColor = SystemColors.Control
        Display_Generale.BorderStyle = BorderStyle.FixedSingle
        Display_Generale.Controls.Add(GroupBox7)
        Display_Generale.Controls.Add(ChkSnap)
        Display_Generale.Controls.Add(ChkGrid)
        Display_Generale.Controls.Add(ChkAssi)
        Display_Generale.Controls.Add(ChkOrtho)
        Display_Generale.Controls.Add(GroupBox4)
        Display_Generale.Controls.Add(GroupBox3)
        Display_Generale.Controls.Add(GroupBox1)
        Display_Generale.Location = New Point(4, 27)
        Display_Generale.Margin = New Padding(4, 3, 4, 3)
        Display_Generale.Name = "Display_Generale"
        Display_Generale.Padding = New Padding(4, 3, 4, 3)
        Display_Generale.Size = New Size(556, 260)
        Display_Generale.TabIndex = 0
        Display_Generale.Text = "Display"
        ' 
        ' GroupBox7
        ' 
        GroupBox7.Controls.Add(ChkOmbraO)
        GroupBox7.Controls.Add(ChkDrawPluce)
        GroupBox7.Controls.Add(chkOmbraT)
        GroupBox7.Controls.Add(NUpDown1)
        GroupBox7.Controls.Add(Label22)
        GroupBox7.Controls.Add(ChkLuce)
        GroupBox7.Controls.Add(TxtLuceZ)
        GroupBox7.Controls.Add(Label14)
        GroupBox7.Controls.Add(TxtLuceY)
        GroupBox7.Controls.Add(TxtLuceX)
        GroupBox7.Controls.Add(Label24)
        GroupBox7.Controls.Add(Label25)
        GroupBox7.Controls.Add(Label26)
        GroupBox7.Controls.Add(Label23)
        GroupBox7.ForeColor = Color.Blue
        GroupBox7.Location = New Point(267, 54)
        GroupBox7.Margin = New Padding(4, 3, 4, 3)
        GroupBox7.Name = "GroupBox7"
        GroupBox7.Padding = New Padding(4, 3, 4, 3)
        GroupBox7.Size = New Size(279, 119)
        GroupBox7.TabIndex = 44
        GroupBox7.TabStop = False
        GroupBox7.Text = "Sorgente Luminosa"
        ' 
        ' ChkOmbraO
        ' 
        ChkOmbraO.AutoSize = True
        ChkOmbraO.ForeColor = Color.Black
        ChkOmbraO.Location = New Point(201, 18)
        ChkOmbraO.Margin = New Padding(4, 3, 4, 3)
        ChkOmbraO.Name = "ChkOmbraO"
        ChkOmbraO.Size = New Size(72, 19)
        ChkOmbraO.TabIndex = 46
        ChkOmbraO.Text = "OmbraO"
        ToolTip1.SetToolTip(ChkOmbraO, "Ombra su Oggetti")
        ChkOmbraO.UseVisualStyleBackColor = True
        ' 
        ' ChkDrawPluce
        ' 
        ChkDrawPluce.AutoSize = True
        ChkDrawPluce.ForeColor = Color.Black
        ChkDrawPluce.Location = New Point(201, 63)
        ChkDrawPluce.Margin = New Padding(4, 3, 4, 3)
        ChkDrawPluce.Name = "ChkDrawPluce"
        ChkDrawPluce.Size = New Size(63, 19)
        ChkDrawPluce.TabIndex = 45
        ChkDrawPluce.Text = "Draw P"
        ToolTip1.SetToolTip(ChkDrawPluce, "Disegna Punto Luce")
        ChkDrawPluce.UseVisualStyleBackColor = True
        ' 
        ' chkOmbraT
        ' 
        chkOmbraT.AutoSize = True
        chkOmbraT.ForeColor = Color.Black
        chkOmbraT.Location = New Point(116, 18)
        chkOmbraT.Margin = New Padding(4, 3, 4, 3)
        chkOmbraT.Name = "chkOmbraT"
        chkOmbraT.Size = New Size(69, 19)
        chkOmbraT.TabIndex = 44
        chkOmbraT.Text = "OmbraT"
        ToolTip1.SetToolTip(chkOmbraT, "Ombra a Terra")
        chkOmbraT.UseVisualStyleBackColor = True
        ' 
        ' NUpDown1
        ' 
        NUpDown1.BorderStyle = BorderStyle.FixedSingle
        NUpDown1.DecimalPlaces = 1
        NUpDown1.Enabled = False
        NUpDown1.Location = New Point(88, 90)
        NUpDown1.Margin = New Padding(4, 3, 4, 3)
        NUpDown1.Name = "NUpDown1"
        NUpDown1.Size = New Size(61, 23)
        NUpDown1.TabIndex = 42
        NUpDown1.TextAlign = HorizontalAlignment.Center
        ' 
        ' Label22
        ' 
        Label22.AutoSize = True
        Label22.ForeColor = Color.Blue
        Label22.Location = New Point(1, 40)
        Label22.Margin = New Padding(4, 0, 4, 0)
        Label22.Name = "Label22"
        Label22.Size = New Size(114, 21)
        Label22.TabIndex = 41
        Label22.Text = "Posizione(LuceFissa)"
        Label22.UseCompatibleTextRendering = True
        ' 
        ' ChkLuce
        ' 
        ChkLuce.AutoSize = True
        ChkLuce.ForeColor = Color.Black
        ChkLuce.Location = New Point(6, 18)
        ChkLuce.Margin = New Padding(4, 3, 4, 3)
        ChkLuce.Name = "ChkLuce"
        ChkLuce.Size = New Size(103, 19)
        ChkLuce.TabIndex = 40
        ChkLuce.Text = "F5: Attiva Luce"
        ChkLuce.UseVisualStyleBackColor = True
        ' 
        ' TxtLuceZ
        ' 
        TxtLuceZ.BorderStyle = BorderStyle.FixedSingle
        TxtLuceZ.Enabled = False
        TxtLuceZ.Location = New Point(152, 61)
        TxtLuceZ.Margin = New Padding(4, 3, 4, 3)
        TxtLuceZ.Name = "TxtLuceZ"
        TxtLuceZ.Size = New Size(42, 23)
        TxtLuceZ.TabIndex = 38
        TxtLuceZ.Text = "1"
        TxtLuceZ.TextAlign = HorizontalAlignment.Center
        ' 
        ' Label14
        ' 
        Label14.AutoSize = True
        Label14.ForeColor = Color.Blue
        Label14.Location = New Point(8, 93)
        Label14.Margin = New Padding(4, 0, 4, 0)
        Label14.Name = "Label14"
        Label14.Size = New Size(71, 21)
        Label14.TabIndex = 27
        Label14.Text = "Intensità   %"
        Label14.UseCompatibleTextRendering = True
        ' 
        ' TxtLuceY
        ' 
        TxtLuceY.BorderStyle = BorderStyle.FixedSingle
        TxtLuceY.Enabled = False
        TxtLuceY.Location = New Point(88, 61)
        TxtLuceY.Margin = New Padding(4, 3, 4, 3)
        TxtLuceY.Name = "TxtLuceY"
        TxtLuceY.Size = New Size(42, 23)
        TxtLuceY.TabIndex = 37
        TxtLuceY.Text = "-1"
        TxtLuceY.TextAlign = HorizontalAlignment.Center
        ' 
        ' TxtLuceX
        ' 
        TxtLuceX.BorderStyle = BorderStyle.FixedSingle
        TxtLuceX.Enabled = False
        TxtLuceX.Location = New Point(24, 61)
        TxtLuceX.Margin = New Padding(4, 3, 4, 3)
        TxtLuceX.Name = "TxtLuceX"
        TxtLuceX.Size = New Size(42, 23)
        TxtLuceX.TabIndex = 33
        TxtLuceX.Text = "-1"
        TxtLuceX.TextAlign = HorizontalAlignment.Center
        ' 
        ' Label24
        ' 
        Label24.AutoSize = True
        Label24.ForeColor = Color.Black
        Label24.Location = New Point(136, 65)
        Label24.Margin = New Padding(4, 0, 4, 0)
        Label24.Name = "Label24"
        Label24.Size = New Size(14, 15)
        Label24.TabIndex = 36
        Label24.Text = "Z"
        ' 
        ' Label25
        ' 
        Label25.AutoSize = True
        Label25.ForeColor = Color.Black
        Label25.Location = New Point(8, 65)
        Label25.Margin = New Padding(4, 0, 4, 0)
        Label25.Name = "Label25"
        Label25.Size = New Size(14, 15)
        Label25.TabIndex = 35
        Label25.Text = "X"
        ' 
        ' Label26
        ' 
        Label26.AutoSize = True
        Label26.ForeColor = Color.Black
        Label26.Location = New Point(71, 65)
        Label26.Margin = New Padding(4, 0, 4, 0)
        Label26.Name = "Label26"
        Label26.Size = New Size(14, 15)
        Label26.TabIndex = 34
        Label26.Text = "Y"
        ' 
        ' Label23
        ' 
        Label23.AutoSize = True
        Label23.ForeColor = Color.Gray
        Label23.Location = New Point(139, 40)
        Label23.Margin = New Padding(4, 0, 4, 0)
        Label23.Name = "Label23"
        Label23.Size = New Size(125, 21)
        Label23.TabIndex = 43
        Label23.Text = "(0,0,0)=Luce Dinamica"
        Label23.UseCompatibleTextRendering = True
        ' 
        ' ChkSnap
        ' 
        ChkSnap.AutoSize = True
        ChkSnap.Location = New Point(273, 234)
        ChkSnap.Margin = New Padding(4, 3, 4, 3)
        ChkSnap.Name = "ChkSnap"
        ChkSnap.Size = New Size(238, 19)
        ChkSnap.TabIndex = 38
        ChkSnap.Text = "F9: Snaps (Aggancia Cursore alla Griglia)"
        ChkSnap.UseVisualStyleBackColor = True
        ' 
        ' ChkGrid
        ' 
        ChkGrid.AutoSize = True
        ChkGrid.Location = New Point(273, 196)
        ChkGrid.Margin = New Padding(4, 3, 4, 3)
        ChkGrid.Name = "ChkGrid"
        ChkGrid.Size = New Size(123, 19)
        ChkGrid.TabIndex = 41
        ChkGrid.Text = "F7: Disegna Griglia"
        ChkGrid.UseVisualStyleBackColor = True
        ' 
        ' ChkAssi
        ' 
        ChkAssi.AutoSize = True
        ChkAssi.Location = New Point(273, 177)
        ChkAssi.Margin = New Padding(4, 3, 4, 3)
        ChkAssi.Name = "ChkAssi"
        ChkAssi.Size = New Size(110, 19)
        ChkAssi.TabIndex = 40
        ChkAssi.Text = "F6: Disegna Assi"
        ChkAssi.UseVisualStyleBackColor = True
        ' 
        ' ChkOrtho
        ' 
        ChkOrtho.AutoSize = True
        ChkOrtho.Location = New Point(273, 216)
        ChkOrtho.Margin = New Padding(4, 3, 4, 3)
        ChkOrtho.Name = "ChkOrtho"
        ChkOrtho.Size = New Size(263, 19)
        ChkOrtho.TabIndex = 39
        ChkOrtho.Text = "F8: Ortho (Cursore a direzioni perpendicolari)"
        ChkOrtho.UseVisualStyleBackColor = True
        ' 
        ' GroupBox4
        ' 
        GroupBox4.Controls.Add(Button14)
        GroupBox4.Controls.Add(TextBox7)
        GroupBox4.Controls.Add(Label15)
        GroupBox4.Controls.Add(Label19)
        GroupBox4.ForeColor = Color.Blue
        GroupBox4.Location = New Point(6, 196)
        GroupBox4.Margin = New Padding(4, 3, 4, 3)
        GroupBox4.Name = "GroupBox4"
        GroupBox4.Padding = New Padding(4, 3, 4, 3)
        GroupBox4.Size = New Size(257, 52)
        GroupBox4.TabIndex = 28
        GroupBox4.TabStop = False
        GroupBox4.Text = "Cursore"
        ' 
        ' Button14
        ' 
        Button14.BackColor = Color.Black
        Button14.FlatStyle = FlatStyle.Flat
        Button14.ForeColor = Color.Black
        Button14.Location = New Point(211, 14)
        Button14.Margin = New Padding(4, 3, 4, 3)
        Button14.Name = "Button14"
        Button14.Size = New Size(26, 23)
        Button14.TabIndex = 19
        Button14.UseVisualStyleBackColor = False
        ' 
        ' TextBox7
        ' 
        TextBox7.BorderStyle = BorderStyle.FixedSingle
        TextBox7.Location = New Point(82, 16)
        TextBox7.Margin = New Padding(4, 3, 4, 3)
        TextBox7.Name = "TextBox7"
        TextBox7.Size = New Size(35, 23)
        TextBox7.TabIndex = 22
        TextBox7.Text = "1,00"
        TextBox7.TextAlign = HorizontalAlignment.Center
        ' 
        ' Label15
        ' 
        Label15.AutoSize = True
        Label15.ForeColor = Color.Black
        Label15.Location = New Point(7, 18)
        Label15.Margin = New Padding(4, 0, 4, 0)
        Label15.Name = "Label15"
        Label15.Size = New Size(70, 15)
        Label15.TabIndex = 21
        Label15.Text = "Dimensione"
        ' 
        ' Label19
        ' 
        Label19.AutoSize = True
        Label19.ForeColor = Color.Black
        Label19.Location = New Point(133, 18)
        Label19.Margin = New Padding(4, 0, 4, 0)
        Label19.Name = "Label19"
        Label19.Size = New Size(73, 15)
        Label19.TabIndex = 20
        Label19.Text = "Colore Linee"
        ' 
        ' GroupBox3
        ' 
        GroupBox3.Controls.Add(Label16)
        GroupBox3.Controls.Add(Button9)
        GroupBox3.Controls.Add(Label11)
        GroupBox3.Controls.Add(Label12)
        GroupBox3.Controls.Add(Button7)
        GroupBox3.Controls.Add(Button8)
        GroupBox3.Controls.Add(Label13)
        GroupBox3.Controls.Add(Button6)
        GroupBox3.Controls.Add(Label10)
        GroupBox3.Controls.Add(Label9)
        GroupBox3.Controls.Add(Button5)
        GroupBox3.Controls.Add(Button4)
        GroupBox3.Controls.Add(Label5)
        GroupBox3.Controls.Add(Button10)
        GroupBox3.ForeColor = Color.Blue
        GroupBox3.Location = New Point(5, 54)
        GroupBox3.Margin = New Padding(4, 3, 4, 3)
        GroupBox3.Name = "GroupBox3"
        GroupBox3.Padding = New Padding(4, 3, 4, 3)
        GroupBox3.Size = New Size(257, 119)
        GroupBox3.TabIndex = 25
        GroupBox3.TabStop = False
        GroupBox3.Text = "Colori"
        ' 
        ' Label16
        ' 
        Label16.AutoSize = True
        Label16.ForeColor = Color.Blue
        Label16.Location = New Point(133, 1)
        Label16.Margin = New Padding(4, 0, 4, 0)
        Label16.Name = "Label16"
        Label16.Size = New Size(89, 15)
        Label16.TabIndex = 30
        Label16.Text = "Barre Strumenti"
        ' 
        ' Button9
        ' 
        Button9.BackColor = Color.DeepSkyBlue
        Button9.FlatStyle = FlatStyle.Flat
        Button9.ForeColor = Color.Black
        Button9.Location = New Point(211, 82)
        Button9.Margin = New Padding(4, 3, 4, 3)
        Button9.Name = "Button9"
        Button9.Size = New Size(26, 23)
        Button9.TabIndex = 28
        Button9.UseVisualStyleBackColor = False
        ' 
        ' Label11
        ' 
        Label11.AutoSize = True
        Label11.ForeColor = Color.Black
        Label11.Location = New Point(133, 87)
        Label11.Margin = New Padding(4, 0, 4, 0)
        Label11.Name = "Label11"
        Label11.Size = New Size(51, 15)
        Label11.TabIndex = 27
        Label11.Text = "Inferiore"
        ' 
        ' Label12
        ' 
        Label12.AutoSize = True
        Label12.ForeColor = Color.Black
        Label12.Location = New Point(133, 25)
        Label12.Margin = New Padding(4, 0, 4, 0)
        Label12.Name = "Label12"
        Label12.Size = New Size(57, 15)
        Label12.TabIndex = 26
        Label12.Text = "Superiore"
        ' 
        ' Button7
        ' 
        Button7.BackColor = Color.DeepSkyBlue
        Button7.FlatStyle = FlatStyle.Flat
        Button7.ForeColor = Color.Black
        Button7.Location = New Point(211, 24)
        Button7.Margin = New Padding(4, 3, 4, 3)
        Button7.Name = "Button7"
        Button7.Size = New Size(26, 23)
        Button7.TabIndex = 24
        Button7.UseVisualStyleBackColor = False
        ' 
        ' Button8
        ' 
        Button8.BackColor = Color.DeepSkyBlue
        Button8.FlatStyle = FlatStyle.Flat
        Button8.ForeColor = Color.Black
        Button8.Location = New Point(211, 53)
        Button8.Margin = New Padding(4, 3, 4, 3)
        Button8.Name = "Button8"
        Button8.Size = New Size(26, 23)
        Button8.TabIndex = 25
        Button8.UseVisualStyleBackColor = False
        ' 
        ' Label13
        ' 
        Label13.AutoSize = True
        Label13.ForeColor = Color.Black
        Label13.Location = New Point(133, 58)
        Label13.Margin = New Padding(4, 0, 4, 0)
        Label13.Name = "Label13"
        Label13.Size = New Size(48, 15)
        Label13.TabIndex = 23
        Label13.Text = "Laterale"
        ' 
        ' Button6
        ' 
        Button6.BackColor = Color.Gray
        Button6.FlatStyle = FlatStyle.Flat
        Button6.ForeColor = Color.Black
        Button6.Location = New Point(79, 80)
        Button6.Margin = New Padding(4, 3, 4, 3)
        Button6.Name = "Button6"
        Button6.Size = New Size(26, 23)
        Button6.TabIndex = 22
        Button6.UseVisualStyleBackColor = False
        ' 
        ' Label10
        ' 
        Label10.AutoSize = True
        Label10.ForeColor = Color.Black
        Label10.Location = New Point(7, 84)
        Label10.Margin = New Padding(4, 0, 4, 0)
        Label10.Name = "Label10"
        Label10.Size = New Size(65, 15)
        Label10.TabIndex = 21
        Label10.Text = "Assi Griglia"
        ' 
        ' Label9
        ' 
        Label9.AutoSize = True
        Label9.ForeColor = Color.Black
        Label9.Location = New Point(7, 23)
        Label9.Margin = New Padding(4, 0, 4, 0)
        Label9.Name = "Label9"
        Label9.Size = New Size(45, 15)
        Label9.TabIndex = 20
        Label9.Text = "Sfondo"
        ' 
        ' Button5
        ' 
        Button5.BackColor = Color.White
        Button5.FlatStyle = FlatStyle.Flat
        Button5.ForeColor = Color.Black
        Button5.Location = New Point(79, 22)
        Button5.Margin = New Padding(4, 3, 4, 3)
        Button5.Name = "Button5"
        Button5.Size = New Size(26, 23)
        Button5.TabIndex = 19
        Button5.UseVisualStyleBackColor = False
        ' 
        ' Button4
        ' 
        Button4.BackColor = Color.LightGray
        Button4.FlatStyle = FlatStyle.Flat
        Button4.ForeColor = Color.Black
        Button4.Location = New Point(79, 51)
        Button4.Margin = New Padding(4, 3, 4, 3)
        Button4.Name = "Button4"
        Button4.Size = New Size(26, 23)
        Button4.TabIndex = 19
        Button4.UseVisualStyleBackColor = False
        ' 
        ' Label5
        ' 
        Label5.AutoSize = True
        Label5.ForeColor = Color.Black
        Label5.Location = New Point(7, 55)
        Label5.Margin = New Padding(4, 0, 4, 0)
        Label5.Name = "Label5"
        Label5.Size = New Size(41, 15)
        Label5.TabIndex = 4
        Label5.Text = "Griglia"
        ' 
        ' Button10
        ' 
        Button10.BackColor = Color.Transparent
        Button10.FlatAppearance.BorderSize = 0
        Button10.FlatAppearance.MouseDownBackColor = Color.Silver
        Button10.FlatAppearance.MouseOverBackColor = Color.Silver
        Button10.FlatStyle = FlatStyle.Flat
        Button10.Font = New Font("Microsoft Sans Serif", 20.25F, FontStyle.Regular, GraphicsUnit.Point, CByte(0))
        Button10.ForeColor = Color.Black
        Button10.ImageAlign = ContentAlignment.MiddleLeft
        Button10.Location = New Point(233, 24)
        Button10.Margin = New Padding(0)
        Button10.Name = "Button10"
        Button10.Size = New Size(40, 81)
        Button10.TabIndex = 29
        Button10.Text = "}"
        Button10.TextAlign = ContentAlignment.MiddleLeft
        Button10.TextImageRelation = TextImageRelation.TextAboveImage
        Button10.UseCompatibleTextRendering = True
        Button10.UseVisualStyleBackColor = False
        ' 
        ' GroupBox1
        ' 
        GroupBox1.Controls.Add(Label8)
        GroupBox1.Controls.Add(Label6)
        GroupBox1.Controls.Add(TextBox6)
        GroupBox1.Controls.Add(TextBox5)
        GroupBox1.Controls.Add(Label7)
        GroupBox1.Controls.Add(TextBox3)
        GroupBox1.Controls.Add(TextBox4)
        GroupBox1.Controls.Add(TextBox2)
        GroupBox1.Controls.Add(Label4)
        GroupBox1.Controls.Add(TextBox1)
        GroupBox1.Controls.Add(Label3)
        GroupBox1.ForeColor = Color.FromArgb(CByte(0), CByte(0), CByte(192))
        GroupBox1.Location = New Point(5, 2)
        GroupBox1.Margin = New Padding(4, 3, 4, 3)
        GroupBox1.Name = "GroupBox1"
        GroupBox1.Padding = New Padding(4, 3, 4, 3)
        GroupBox1.Size = New Size(541, 53)
        GroupBox1.TabIndex = 24
        GroupBox1.TabStop = False
        GroupBox1.Text = "Griglia"
        ' 
        ' Label8
        ' 
        Label8.AutoSize = True
        Label8.ForeColor = Color.Black
        Label8.Location = New Point(406, 24)
        Label8.Margin = New Padding(4, 0, 4, 0)
        Label8.Name = "Label8"
        Label8.Size = New Size(44, 15)
        Label8.TabIndex = 26
        Label8.Text = "Sup.Dx"
        ToolTip1.SetToolTip(Label8, "Upper Rigth")
        ' 
        ' Label6
        ' 
        Label6.AutoSize = True
        Label6.Location = New Point(270, 0)
        Label6.Margin = New Padding(4, 0, 4, 0)
        Label6.Name = "Label6"
        Label6.Size = New Size(37, 15)
        Label6.TabIndex = 20
        Label6.Text = "Limiti"
        ' 
        ' TextBox6
        ' 
        TextBox6.BorderStyle = BorderStyle.FixedSingle
        TextBox6.Location = New Point(489, 21)
        TextBox6.Margin = New Padding(4, 3, 4, 3)
        TextBox6.Name = "TextBox6"
        TextBox6.Size = New Size(38, 23)
        TextBox6.TabIndex = 25
        TextBox6.Text = "30"
        TextBox6.TextAlign = HorizontalAlignment.Center
        ToolTip1.SetToolTip(TextBox6, "Y2")
        ' 
        ' TextBox5
        ' 
        TextBox5.BorderStyle = BorderStyle.FixedSingle
        TextBox5.Location = New Point(453, 21)
        TextBox5.Margin = New Padding(4, 3, 4, 3)
        TextBox5.Name = "TextBox5"
        TextBox5.Size = New Size(37, 23)
        TextBox5.TabIndex = 24
        TextBox5.Text = "30"
        TextBox5.TextAlign = HorizontalAlignment.Center
        ToolTip1.SetToolTip(TextBox5, "X2")
        ' 
        ' Label7
        ' 
        Label7.AutoSize = True
        Label7.ForeColor = Color.Black
        Label7.Location = New Point(285, 24)
        Label7.Margin = New Padding(4, 0, 4, 0)
        Label7.Name = "Label7"
        Label7.Size = New Size(36, 15)
        Label7.TabIndex = 23
        Label7.Text = "Inf.Sx"
        ToolTip1.SetToolTip(Label7, "Lower Left")
        ' 
        ' TextBox3
        ' 
        TextBox3.BorderStyle = BorderStyle.FixedSingle
        TextBox3.Location = New Point(324, 21)
        TextBox3.Margin = New Padding(4, 3, 4, 3)
        TextBox3.Name = "TextBox3"
        TextBox3.Size = New Size(37, 23)
        TextBox3.TabIndex = 21
        TextBox3.Text = "-30"
        TextBox3.TextAlign = HorizontalAlignment.Center
        ToolTip1.SetToolTip(TextBox3, "X1")
        ' 
        ' TextBox4
        ' 
        TextBox4.BorderStyle = BorderStyle.FixedSingle
        TextBox4.Location = New Point(360, 21)
        TextBox4.Margin = New Padding(4, 3, 4, 3)
        TextBox4.Name = "TextBox4"
        TextBox4.Size = New Size(38, 23)
        TextBox4.TabIndex = 22
        TextBox4.Text = "-30"
        TextBox4.TextAlign = HorizontalAlignment.Center
        ToolTip1.SetToolTip(TextBox4, "Y1")
        ' 
        ' TextBox2
        ' 
        TextBox2.BorderStyle = BorderStyle.FixedSingle
        TextBox2.Location = New Point(192, 22)
        TextBox2.Margin = New Padding(4, 3, 4, 3)
        TextBox2.Name = "TextBox2"
        TextBox2.Size = New Size(39, 23)
        TextBox2.TabIndex = 3
        TextBox2.Text = "0"
        TextBox2.TextAlign = HorizontalAlignment.Center
        ' 
        ' Label4
        ' 
        Label4.AutoSize = True
        Label4.ForeColor = Color.Black
        Label4.Location = New Point(123, 25)
        Label4.Margin = New Padding(4, 0, 4, 0)
        Label4.Name = "Label4"
        Label4.Size = New Size(139, 15)
        Label4.TabIndex = 2
        Label4.Text = "Quota Zgrid              (F11)"
        ' 
        ' TextBox1
        ' 
        TextBox1.BorderStyle = BorderStyle.FixedSingle
        TextBox1.Location = New Point(83, 21)
        TextBox1.Margin = New Padding(4, 3, 4, 3)
        TextBox1.Name = "TextBox1"
        TextBox1.Size = New Size(35, 23)
        TextBox1.TabIndex = 1
        TextBox1.Text = "1"
        TextBox1.TextAlign = HorizontalAlignment.Center
        ' 
        ' Label3
        ' 
        Label3.AutoSize = True
        Label3.ForeColor = Color.Black
        Label3.Location = New Point(8, 24)
        Label3.Margin = New Padding(4, 0, 4, 0)
        Label3.Name = "Label3"
        Label3.Size = New Size(74, 15)
        Label3.TabIndex = 0
        Label3.Text = "Passo Griglia"
        ' 
        ' Display_Impostazioni
        ' 
        Display_Impostazioni.BorderStyle = BorderStyle.FixedSingle
        Display_Impostazioni.Controls.Add(GroupBox15)
        Display_Impostazioni.Controls.Add(GroupBox11)
        Display_Impostazioni.Controls.Add(GroupBox10)
        Display_Impostazioni.Location = New Point(4, 27)
        Display_Impostazioni.Margin = New Padding(4, 3, 4, 3)
        Display_Impostazioni.Name = "Display_Impostazioni"
        Display_Impostazioni.Size = New Size(556, 260)
        Display_Impostazioni.TabIndex = 4
        Display_Impostazioni.Text = "Impostazioni"
        Display_Impostazioni.UseVisualStyleBackColor = True
        ' 
        ' GroupBox15
        ' 
        GroupBox15.Controls.Add(Button15)
        GroupBox15.Controls.Add(TxtDirImmagini)
        GroupBox15.Controls.Add(Label34)
        GroupBox15.Controls.Add(Button13)
        GroupBox15.Controls.Add(txtDirLav)
        GroupBox15.Controls.Add(Label33)
        GroupBox15.ForeColor = Color.Blue
        GroupBox15.Location = New Point(7, 202)
        GroupBox15.Margin = New Padding(4, 3, 4, 3)
        GroupBox15.Name = "GroupBox15"
        GroupBox15.Padding = New Padding(4, 3, 4, 3)
        GroupBox15.Size = New Size(539, 47)
        GroupBox15.TabIndex = 43
        GroupBox15.TabStop = False
        GroupBox15.Text = "Directory"
        ' 
        ' Button15
        ' 
        Button15.BackgroundImageLayout = ImageLayout.Stretch
        Button15.Image = My.Resources.Resources.trova
        Button15.Location = New Point(504, 17)
        Button15.Margin = New Padding(4, 3, 4, 3)
        Button15.Name = "Button15"
        Button15.Size = New Size(28, 25)
        Button15.TabIndex = 5
        ToolTip1.SetToolTip(Button15, "Sfoglia")
        Button15.UseVisualStyleBackColor = True
        ' 
        ' TxtDirImmagini
        ' 
        TxtDirImmagini.BorderStyle = BorderStyle.FixedSingle
        TxtDirImmagini.Location = New Point(329, 18)
        TxtDirImmagini.Margin = New Padding(4, 3, 4, 3)
        TxtDirImmagini.Name = "TxtDirImmagini"
        TxtDirImmagini.Size = New Size(171, 23)
        TxtDirImmagini.TabIndex = 4
        ToolTip1.SetToolTip(TxtDirImmagini, "Directory in cui Salvare i File/Progetto")
        ' 
        ' Label34
        ' 
        Label34.AutoSize = True
        Label34.ForeColor = Color.Black
        Label34.Location = New Point(270, 22)
        Label34.Margin = New Padding(4, 0, 4, 0)
        Label34.Name = "Label34"
        Label34.Size = New Size(56, 21)
        Label34.TabIndex = 3
        Label34.Text = "Immagini"
        ToolTip1.SetToolTip(Label34, "Directory in cui Salvare i File/Progetto")
        Label34.UseCompatibleTextRendering = True
        ' 
        ' Button13
        ' 
        Button13.BackgroundImageLayout = ImageLayout.Stretch
        Button13.Image = My.Resources.Resources.trova
        Button13.Location = New Point(226, 17)
        Button13.Margin = New Padding(4, 3, 4, 3)
        Button13.Name = "Button13"
        Button13.Size = New Size(28, 25)
        Button13.TabIndex = 2
        ToolTip1.SetToolTip(Button13, "Sfoglia")
        Button13.UseVisualStyleBackColor = True
        ' 
        ' txtDirLav
        ' 
        txtDirLav.BorderStyle = BorderStyle.FixedSingle
        txtDirLav.Location = New Point(55, 18)
        txtDirLav.Margin = New Padding(4, 3, 4, 3)
        txtDirLav.Name = "txtDirLav"
        txtDirLav.Size = New Size(171, 23)
        txtDirLav.TabIndex = 1
        ToolTip1.SetToolTip(txtDirLav, "Directory in cui Salvare i File/Progetto")
        ' 
        ' Label33
        ' 
        Label33.AutoSize = True
        Label33.ForeColor = Color.Black
        Label33.Location = New Point(8, 22)
        Label33.Margin = New Padding(4, 0, 4, 0)
        Label33.Name = "Label33"
        Label33.Size = New Size(41, 21)
        Label33.TabIndex = 0
        Label33.Text = "Lavoro"
        ToolTip1.SetToolTip(Label33, "Directory in cui Salvare i File/Progetto")
        Label33.UseCompatibleTextRendering = True
        ' 
        ' GroupBox11
        ' 
        GroupBox11.Controls.Add(GroupBox14)
        GroupBox11.Controls.Add(GroupBox13)
        GroupBox11.Controls.Add(GroupBox12)
        GroupBox11.ForeColor = Color.Blue
        GroupBox11.Location = New Point(5, 2)
        GroupBox11.Margin = New Padding(4, 3, 4, 3)
        GroupBox11.Name = "GroupBox11"
        GroupBox11.Padding = New Padding(4, 3, 4, 3)
        GroupBox11.Size = New Size(545, 144)
        GroupBox11.TabIndex = 42
        GroupBox11.TabStop = False
        GroupBox11.Text = "Barre degli Strumenti"
        ' 
        ' GroupBox14
        ' 
        GroupBox14.Controls.Add(ChkBarraProprietà)
        GroupBox14.ForeColor = Color.FromArgb(CByte(0), CByte(0), CByte(192))
        GroupBox14.Location = New Point(188, 18)
        GroupBox14.Margin = New Padding(4, 3, 4, 3)
        GroupBox14.Name = "GroupBox14"
        GroupBox14.Padding = New Padding(4, 3, 4, 3)
        GroupBox14.Size = New Size(161, 121)
        GroupBox14.TabIndex = 46
        GroupBox14.TabStop = False
        GroupBox14.Text = "Barre Laterali"
        ' 
        ' ChkBarraProprietà
        ' 
        ChkBarraProprietà.AutoSize = True
        ChkBarraProprietà.ForeColor = Color.Black
        ChkBarraProprietà.Location = New Point(9, 23)
        ChkBarraProprietà.Margin = New Padding(4, 3, 4, 3)
        ChkBarraProprietà.Name = "ChkBarraProprietà"
        ChkBarraProprietà.Size = New Size(117, 19)
        ChkBarraProprietà.TabIndex = 47
        ChkBarraProprietà.Text = "Proprietà Oggetti"
        ChkBarraProprietà.UseVisualStyleBackColor = True
        ' 
        ' GroupBox13
        ' 
        GroupBox13.Controls.Add(ChkBarraOrder)
        GroupBox13.Controls.Add(ChkBarraOsnap)
        GroupBox13.Controls.Add(ChkBarraElencoComandi)
        GroupBox13.Controls.Add(ChkBarraEdita)
        GroupBox13.Controls.Add(ChkBarraComandiDraw)
        GroupBox13.ForeColor = Color.FromArgb(CByte(0), CByte(0), CByte(192))
        GroupBox13.Location = New Point(354, 18)
        GroupBox13.Margin = New Padding(4, 3, 4, 3)
        GroupBox13.Name = "GroupBox13"
        GroupBox13.Padding = New Padding(4, 3, 4, 3)
        GroupBox13.Size = New Size(188, 121)
        GroupBox13.TabIndex = 45
        GroupBox13.TabStop = False
        GroupBox13.Text = "Barre Inferiori"
        ' 
        ' ChkBarraOrder
        ' 
        ChkBarraOrder.AutoSize = True
        ChkBarraOrder.ForeColor = Color.Black
        ChkBarraOrder.Location = New Point(9, 80)
        ChkBarraOrder.Margin = New Padding(4, 3, 4, 3)
        ChkBarraOrder.Name = "ChkBarraOrder"
        ChkBarraOrder.Size = New Size(61, 19)
        ChkBarraOrder.TabIndex = 44
        ChkBarraOrder.Text = "zOrder"
        ChkBarraOrder.UseVisualStyleBackColor = True
        ' 
        ' ChkBarraOsnap
        ' 
        ChkBarraOsnap.AutoSize = True
        ChkBarraOsnap.ForeColor = Color.Black
        ChkBarraOsnap.Location = New Point(9, 61)
        ChkBarraOsnap.Margin = New Padding(4, 3, 4, 3)
        ChkBarraOsnap.Name = "ChkBarraOsnap"
        ChkBarraOsnap.Size = New Size(67, 19)
        ChkBarraOsnap.TabIndex = 43
        ChkBarraOsnap.Text = "Snap To"
        ChkBarraOsnap.UseVisualStyleBackColor = True
        ' 
        ' ChkBarraElencoComandi
        ' 
        ChkBarraElencoComandi.AutoSize = True
        ChkBarraElencoComandi.ForeColor = Color.Black
        ChkBarraElencoComandi.Location = New Point(9, 98)
        ChkBarraElencoComandi.Margin = New Padding(4, 3, 4, 3)
        ChkBarraElencoComandi.Name = "ChkBarraElencoComandi"
        ChkBarraElencoComandi.Size = New Size(157, 22)
        ChkBarraElencoComandi.TabIndex = 42
        ChkBarraElencoComandi.Text = "Elenco Comandi Eseguiti"
        ChkBarraElencoComandi.UseCompatibleTextRendering = True
        ChkBarraElencoComandi.UseVisualStyleBackColor = True
        ' 
        ' ChkBarraEdita
        ' 
        ChkBarraEdita.AutoSize = True
        ChkBarraEdita.ForeColor = Color.Black
        ChkBarraEdita.Location = New Point(9, 42)
        ChkBarraEdita.Margin = New Padding(4, 3, 4, 3)
        ChkBarraEdita.Name = "ChkBarraEdita"
        ChkBarraEdita.Size = New Size(52, 19)
        ChkBarraEdita.TabIndex = 39
        ChkBarraEdita.Text = "Edita"
        ChkBarraEdita.UseVisualStyleBackColor = True
        ' 
        ' ChkBarraComandiDraw
        ' 
        ChkBarraComandiDraw.AutoSize = True
        ChkBarraComandiDraw.ForeColor = Color.Black
        ChkBarraComandiDraw.Location = New Point(9, 23)
        ChkBarraComandiDraw.Margin = New Padding(4, 3, 4, 3)
        ChkBarraComandiDraw.Name = "ChkBarraComandiDraw"
        ChkBarraComandiDraw.Size = New Size(105, 19)
        ChkBarraComandiDraw.TabIndex = 38
        ChkBarraComandiDraw.Text = "Comandi Draw"
        ChkBarraComandiDraw.UseVisualStyleBackColor = True
        ' 
        ' GroupBox12
        ' 
        GroupBox12.Controls.Add(ChkBarraCoordinate)
        GroupBox12.Controls.Add(ChkBarraVista)
        GroupBox12.Controls.Add(ChkBarraVisualizza)
        GroupBox12.Controls.Add(ChkBarraObjDraw)
        GroupBox12.Controls.Add(ChkBarraFile)
        GroupBox12.ForeColor = Color.FromArgb(CByte(0), CByte(0), CByte(192))
        GroupBox12.Location = New Point(2, 18)
        GroupBox12.Margin = New Padding(4, 3, 4, 3)
        GroupBox12.Name = "GroupBox12"
        GroupBox12.Padding = New Padding(4, 3, 4, 3)
        GroupBox12.Size = New Size(180, 121)
        GroupBox12.TabIndex = 43
        GroupBox12.TabStop = False
        GroupBox12.Text = "Barre Superiori"
        ' 
        ' ChkBarraCoordinate
        ' 
        ChkBarraCoordinate.AutoSize = True
        ChkBarraCoordinate.ForeColor = Color.Black
        ChkBarraCoordinate.Location = New Point(12, 97)
        ChkBarraCoordinate.Margin = New Padding(4, 3, 4, 3)
        ChkBarraCoordinate.Name = "ChkBarraCoordinate"
        ChkBarraCoordinate.Size = New Size(86, 19)
        ChkBarraCoordinate.TabIndex = 44
        ChkBarraCoordinate.Text = "Info Mouse"
        ChkBarraCoordinate.UseVisualStyleBackColor = True
        ' 
        ' ChkBarraVista
        ' 
        ChkBarraVista.AutoSize = True
        ChkBarraVista.ForeColor = Color.Black
        ChkBarraVista.Location = New Point(12, 78)
        ChkBarraVista.Margin = New Padding(4, 3, 4, 3)
        ChkBarraVista.Name = "ChkBarraVista"
        ChkBarraVista.Size = New Size(77, 19)
        ChkBarraVista.TabIndex = 43
        ChkBarraVista.Text = "Tipo Vista"
        ChkBarraVista.UseVisualStyleBackColor = True
        ' 
        ' ChkBarraVisualizza
        ' 
        ChkBarraVisualizza.AutoSize = True
        ChkBarraVisualizza.ForeColor = Color.Black
        ChkBarraVisualizza.Location = New Point(12, 60)
        ChkBarraVisualizza.Margin = New Padding(4, 3, 4, 3)
        ChkBarraVisualizza.Name = "ChkBarraVisualizza"
        ChkBarraVisualizza.Size = New Size(76, 19)
        ChkBarraVisualizza.TabIndex = 42
        ChkBarraVisualizza.Text = "Visualizza"
        ChkBarraVisualizza.UseVisualStyleBackColor = True
        ' 
        ' ChkBarraObjDraw
        ' 
        ChkBarraObjDraw.AutoSize = True
        ChkBarraObjDraw.ForeColor = Color.Black
        ChkBarraObjDraw.Location = New Point(12, 42)
        ChkBarraObjDraw.Margin = New Padding(4, 3, 4, 3)
        ChkBarraObjDraw.Name = "ChkBarraObjDraw"
        ChkBarraObjDraw.Size = New Size(96, 19)
        ChkBarraObjDraw.TabIndex = 39
        ChkBarraObjDraw.Text = "Oggetti Draw"
        ChkBarraObjDraw.UseVisualStyleBackColor = True
        ' 
        ' ChkBarraFile
        ' 
        ChkBarraFile.AutoSize = True
        ChkBarraFile.ForeColor = Color.Black
        ChkBarraFile.Location = New Point(12, 23)
        ChkBarraFile.Margin = New Padding(4, 3, 4, 3)
        ChkBarraFile.Name = "ChkBarraFile"
        ChkBarraFile.Size = New Size(44, 19)
        ChkBarraFile.TabIndex = 38
        ChkBarraFile.Text = "File"
        ChkBarraFile.UseVisualStyleBackColor = True
        ' 
        ' GroupBox10
        ' 
        GroupBox10.Controls.Add(ChkBarraOriz)
        GroupBox10.Controls.Add(ChkBarraVert)
        GroupBox10.ForeColor = Color.Blue
        GroupBox10.Location = New Point(7, 145)
        GroupBox10.Margin = New Padding(4, 3, 4, 3)
        GroupBox10.Name = "GroupBox10"
        GroupBox10.Padding = New Padding(4, 3, 4, 3)
        GroupBox10.Size = New Size(539, 50)
        GroupBox10.TabIndex = 41
        GroupBox10.TabStop = False
        GroupBox10.Text = "Barre di Scorrimento"
        ' 
        ' ChkBarraOriz
        ' 
        ChkBarraOriz.AutoSize = True
        ChkBarraOriz.ForeColor = Color.Black
        ChkBarraOriz.Location = New Point(12, 22)
        ChkBarraOriz.Margin = New Padding(4, 3, 4, 3)
        ChkBarraOriz.Name = "ChkBarraOriz"
        ChkBarraOriz.Size = New Size(155, 19)
        ChkBarraOriz.TabIndex = 38
        ChkBarraOriz.Text = "Mostra Barra Orizzontale"
        ChkBarraOriz.UseVisualStyleBackColor = True
        ' 
        ' ChkBarraVert
        ' 
        ChkBarraVert.AutoSize = True
        ChkBarraVert.ForeColor = Color.Black
        ChkBarraVert.Location = New Point(195, 22)
        ChkBarraVert.Margin = New Padding(4, 3, 4, 3)
        ChkBarraVert.Name = "ChkBarraVert"
        ChkBarraVert.Size = New Size(140, 19)
        ChkBarraVert.TabIndex = 39
        ChkBarraVert.Text = "Mostra Barra Verticale"
        ChkBarraVert.UseVisualStyleBackColor = True
        ' 
        ' Panel3
        ' 
        Panel3.BackColor = SystemColors.ControlLight
        Panel3.Controls.Add(Button1)
        Panel3.Controls.Add(Button2)
        Panel3.Dock = DockStyle.Top
        Panel3.Location = New Point(0, 568)
        Panel3.Margin = New Padding(4, 3, 4, 3)
        Panel3.Name = "Panel3"
        Panel3.Size = New Size(564, 45)
        Panel3.TabIndex = 6
        ' 
        ' Button1
        ' 
        Button1.BackColor = SystemColors.Control
        Button1.DialogResult = DialogResult.OK
        Button1.FlatStyle = FlatStyle.System
        Button1.Location = New Point(316, 7)
        Button1.Margin = New Padding(4, 3, 4, 3)
        Button1.Name = "Button1"
        Button1.Size = New Size(111, 30)
        Button1.TabIndex = 3
        Button1.Text = "Applica"
        Button1.UseVisualStyleBackColor = False
        Button1.Visible = False
        ' 
        ' Button2
        ' 
        Button2.BackColor = SystemColors.Control
        Button2.DialogResult = DialogResult.Cancel
        Button2.FlatStyle = FlatStyle.System
        Button2.Location = New Point(434, 7)
        Button2.Margin = New Padding(4, 3, 4, 3)
        Button2.Name = "Button2"
        Button2.Size = New Size(111, 30)
        Button2.TabIndex = 4
        Button2.Text = "Esci"
        Button2.UseVisualStyleBackColor = False
        ' 
        ' OpenFileDialog1
        ' 
        OpenFileDialog1.FileName = "OpenFileDialog1"
        ' 
        ' Panel5
        ' 
        Panel5.Controls.Add(PictureBox1)
        Panel5.Dock = DockStyle.Top
        Panel5.Location = New Point(0, 291)
        Panel5.Margin = New Padding(4, 3, 4, 3)
        Panel5.Name = "Panel5"
        Panel5.Size = New Size(564, 277)
        Panel5.TabIndex = 31
        ' 
        ' PictureBox1
        ' 
        PictureBox1.BackColor = Color.White
        PictureBox1.BorderStyle = BorderStyle.FixedSingle
        PictureBox1.Cursor = Cursors.Cross
        PictureBox1.Location = New Point(5, 0)
        PictureBox1.Margin = New Padding(4, 3, 4, 3)
        PictureBox1.Name = "PictureBox1"
        PictureBox1.Size = New Size(554, 274)
        PictureBox1.TabIndex = 31
        PictureBox1.TabStop = False
        ' 
        ' Oggetti
        ' 
        DataGridViewCellStyle2.Alignment = DataGridViewContentAlignment.MiddleLeft
        Oggetti.DefaultCellStyle = DataGridViewCellStyle2
        Oggetti.Frozen = True
        Oggetti.HeaderText = "Oggetti"
        Oggetti.Name = "Oggetti"
        Oggetti.ReadOnly = True
        ' 
        ' Spessore
        ' 
        DataGridViewCellStyle3.Alignment = DataGridViewContentAlignment.MiddleLeft
        Spessore.DefaultCellStyle = DataGridViewCellStyle3
        Spessore.Frozen = True
        Spessore.HeaderText = "Spessore"
        Spessore.Name = "Spessore"
        ' 
        ' Colore
        ' 
        DataGridViewCellStyle4.Alignment = DataGridViewContentAlignment.MiddleLeft
        Colore.DefaultCellStyle = DataGridViewCellStyle4
        Colore.Frozen = True
        Colore.HeaderText = "Colore"
        Colore.Name = "Colore"
        Colore.Resizable = DataGridViewTriState.True
        Colore.SortMode = DataGridViewColumnSortMode.NotSortable
        ' 
        ' TipoLinea
        ' 
        TipoLinea.HeaderText = "Tipo"
        TipoLinea.Items.AddRange(New Object() {"Continua", "Tratteggiata", "Punteggiata", "Tratto-Punto", "Semitrasparente"})
        TipoLinea.Name = "TipoLinea"
        TipoLinea.Width = 200
        ' 
        ' FrmDisplay
        ' 
        AcceptButton = Button1
        AutoScaleDimensions = New SizeF(7F, 15F)
        AutoScaleMode = AutoScaleMode.Font
        CancelButton = Button2
        ClientSize = New Size(564, 614)
        Controls.Add(Panel3)
        Controls.Add(Panel5)
        Controls.Add(TabControl1)
        FormBorderStyle = FormBorderStyle.FixedToolWindow
        Margin = New Padding(4, 3, 4, 3)
        Name = "FrmDisplay"
        StartPosition = FormStartPosition.CenterScreen
        Text = "Entity Display"
        TabControl1.ResumeLayout(False)
        Display_Draw.ResumeLayout(False)
        GroupBox2.ResumeLayout(False)
        PanelImmagine.ResumeLayout(False)
        PanelImmagine.PerformLayout()
        GroupBox6.ResumeLayout(False)
        Panel1.ResumeLayout(False)
        Panel1.PerformLayout()
        ToolStrip1.ResumeLayout(False)
        ToolStrip1.PerformLayout()
        Panel2.ResumeLayout(False)
        Panel2.PerformLayout()
        ToolStrip3.ResumeLayout(False)
        ToolStrip3.PerformLayout()
        Panel4.ResumeLayout(False)
        Panel4.PerformLayout()
        ToolStrip4.ResumeLayout(False)
        ToolStrip4.PerformLayout()
        CType(DgvParam, ComponentModel.ISupportInitialize).EndInit()
        GroupBox16.ResumeLayout(False)
        GroupBox16.PerformLayout()
        GroupBox5.ResumeLayout(False)
        GroupBox5.PerformLayout()
        Display_Generale.ResumeLayout(False)
        Display_Generale.PerformLayout()
        GroupBox7.ResumeLayout(False)
        GroupBox7.PerformLayout()
        CType(NUpDown1, ComponentModel.ISupportInitialize).EndInit()
        GroupBox4.ResumeLayout(False)
        GroupBox4.PerformLayout()
        GroupBox3.ResumeLayout(False)
        GroupBox3.PerformLayout()
        GroupBox1.ResumeLayout(False)
        GroupBox1.PerformLayout()
        Display_Impostazioni.ResumeLayout(False)
        GroupBox15.ResumeLayout(False)
        GroupBox15.PerformLayout()
        GroupBox11.ResumeLayout(False)
        GroupBox14.ResumeLayout(False)
        GroupBox14.PerformLayout()
        GroupBox13.ResumeLayout(False)
        GroupBox13.PerformLayout()
        GroupBox12.ResumeLayout(False)
        GroupBox12.PerformLayout()
        GroupBox10.ResumeLayout(False)
        GroupBox10.PerformLayout()
        Panel3.ResumeLayout(False)
        Panel5.ResumeLayout(False)
        CType(PictureBox1, ComponentModel.ISupportInitialize).EndInit()
        ResumeLayout(False)
    End Sub
End Class

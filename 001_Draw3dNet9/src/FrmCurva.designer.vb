Partial Class FrmCurva
    Inherits System.Windows.Forms.Form

    'NOTA: la procedura che segue è richiesta da Progettazione Windows Form
    'Può essere modificata in Progettazione Windows Form.  
    'Non modificarla con l'editor del codice.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        components = New ComponentModel.Container()
        Panel2 = New Panel()
        TxtZa = New TextBox()
        Label10 = New Label()
        TxtYa = New TextBox()
        Label13 = New Label()
        TxtXa = New TextBox()
        Label14 = New Label()
        Label1 = New Label()
        Panel1 = New Panel()
        BtnColore = New Button()
        Label18 = New Label()
        TxtSpessore = New TextBox()
        Label2 = New Label()
        Panel3 = New Panel()
        PictureBox5 = New PictureBox()
        Label15 = New Label()
        PictureBox4 = New PictureBox()
        Label4 = New Label()
        PictureBox3 = New PictureBox()
        Label5 = New Label()
        PictureBox2 = New PictureBox()
        Label9 = New Label()
        PictureBox1 = New PictureBox()
        Label8 = New Label()
        Label6 = New Label()
        Panel4 = New Panel()
        Label23 = New Label()
        Label28 = New Label()
        txtXs = New TextBox()
        Label27 = New Label()
        txtYs = New TextBox()
        Label24 = New Label()
        txtZs = New TextBox()
        Label12 = New Label()
        TxtS0 = New TextBox()
        Label3 = New Label()
        TxtS1 = New TextBox()
        Label7 = New Label()
        TxtDS = New TextBox()
        Label11 = New Label()
        CmbTipoCurva = New ComboBox()
        BtnEqTipo = New Button()
        BtnVert = New Button()
        Button5 = New Button()
        txtErr = New TextBox()
        PanelEqTipo = New Panel()
        PicAnteprima = New PictureBox()
        PicCloseEqTipo = New PictureBox()
        Label16 = New Label()
        FlowLayoutPanel1 = New FlowLayoutPanel()
        PanelEqTipo1 = New Panel()
        Label17 = New Label()
        PicElica1 = New PictureBox()
        Label19 = New Label()
        TxtRaggioElica1 = New TextBox()
        Label20 = New Label()
        TxtPassoElica1 = New TextBox()
        RdbXElica1 = New RadioButton()
        RdbYElica1 = New RadioButton()
        RdbZElica1 = New RadioButton()
        Label21 = New Label()
        TxtEqXElica1 = New TextBox()
        Label22 = New Label()
        TxtEqYElica1 = New TextBox()
        Label25 = New Label()
        TxtEqZElica1 = New TextBox()
        txtMsgElica1 = New TextBox()
        BtnEqTipo1 = New Button()
        PanelEqTipo2 = New Panel()
        Label26 = New Label()
        PicElica2 = New PictureBox()
        Label29 = New Label()
        TxtRaggio0Elica2 = New TextBox()
        Label30 = New Label()
        TxtRaggio1Elica2 = New TextBox()
        Label34 = New Label()
        TxtPassoElica2 = New TextBox()
        Label35 = New Label()
        txtS1elica2 = New TextBox()
        RdbXElica2 = New RadioButton()
        RdbYElica2 = New RadioButton()
        RdbZElica2 = New RadioButton()
        Label31 = New Label()
        TxtEqXElica2 = New TextBox()
        Label32 = New Label()
        TxtEqYElica2 = New TextBox()
        Label33 = New Label()
        TxtEqZElica2 = New TextBox()
        txtMsgElica2 = New TextBox()
        BtnEqTipo2 = New Button()
        PanelEqTipo3 = New Panel()
        Label36 = New Label()
        PicElica3 = New PictureBox()
        Label37 = New Label()
        TxtAelica3 = New TextBox()
        Label38 = New Label()
        TxtBelica3 = New TextBox()
        Label39 = New Label()
        TxtLelica3 = New TextBox()
        RdbXElica3 = New RadioButton()
        RdbYElica3 = New RadioButton()
        RdbZElica3 = New RadioButton()
        Label40 = New Label()
        TxtEqXElica3 = New TextBox()
        Label41 = New Label()
        TxtEqYElica3 = New TextBox()
        Label42 = New Label()
        TxtEqZElica3 = New TextBox()
        TxtMsgElica3 = New TextBox()
        BtnEqTipo3 = New Button()
        PicCurva = New PictureBox()
        Panel6 = New Panel()
        Button1 = New Button()
        Button2 = New Button()
        Panel8 = New Panel()
        Button4 = New Button()
        TxtCampituraOggetti = New TextBox()
        ToolStrip1 = New ToolStrip()
        ToolStripButton1 = New ToolStripButton()
        ToolStripButton2 = New ToolStripButton()
        ToolStripButton3 = New ToolStripButton()
        ToolStripButton4 = New ToolStripButton()
        TextBox10 = New TextBox()
        CBtipoLin = New ComboBox()
        ColorDialog1 = New ColorDialog()
        ToolTip1 = New ToolTip(components)
        Panel2.SuspendLayout()
        Panel1.SuspendLayout()
        Panel3.SuspendLayout()
        CType(PictureBox5, ComponentModel.ISupportInitialize).BeginInit()
        CType(PictureBox4, ComponentModel.ISupportInitialize).BeginInit()
        CType(PictureBox3, ComponentModel.ISupportInitialize).BeginInit()
        CType(PictureBox2, ComponentModel.ISupportInitialize).BeginInit()
        CType(PictureBox1, ComponentModel.ISupportInitialize).BeginInit()
        Panel4.SuspendLayout()
        PanelEqTipo.SuspendLayout()
        CType(PicAnteprima, ComponentModel.ISupportInitialize).BeginInit()
        CType(PicCloseEqTipo, ComponentModel.ISupportInitialize).BeginInit()
        FlowLayoutPanel1.SuspendLayout()
        PanelEqTipo1.SuspendLayout()
        CType(PicElica1, ComponentModel.ISupportInitialize).BeginInit()
        PanelEqTipo2.SuspendLayout()
        CType(PicElica2, ComponentModel.ISupportInitialize).BeginInit()
        PanelEqTipo3.SuspendLayout()
        CType(PicElica3, ComponentModel.ISupportInitialize).BeginInit()
        CType(PicCurva, ComponentModel.ISupportInitialize).BeginInit()
        Panel6.SuspendLayout()
        Panel8.SuspendLayout()
        ToolStrip1.SuspendLayout()
        SuspendLayout()
        ' 
        ' Panel2
        ' 
        Panel2.BorderStyle = BorderStyle.FixedSingle
        Panel2.Controls.Add(TxtZa)
        Panel2.Controls.Add(Label10)
        Panel2.Controls.Add(TxtYa)
        Panel2.Controls.Add(Label13)
        Panel2.Controls.Add(TxtXa)
        Panel2.Controls.Add(Label14)
        Panel2.Controls.Add(Label1)
        Panel2.Location = New Point(14, 14)
        Panel2.Margin = New Padding(4, 3, 4, 3)
        Panel2.Name = "Panel2"
        Panel2.Size = New Size(186, 102)
        Panel2.TabIndex = 0
        ' 
        ' TxtZa
        ' 
        TxtZa.BorderStyle = BorderStyle.FixedSingle
        TxtZa.Location = New Point(92, 69)
        TxtZa.Margin = New Padding(4, 3, 4, 3)
        TxtZa.Name = "TxtZa"
        TxtZa.Size = New Size(76, 23)
        TxtZa.TabIndex = 2
        TxtZa.TextAlign = HorizontalAlignment.Center
        ' 
        ' Label10
        ' 
        Label10.AutoSize = True
        Label10.Location = New Point(4, 73)
        Label10.Margin = New Padding(4, 0, 4, 0)
        Label10.Name = "Label10"
        Label10.Size = New Size(68, 15)
        Label10.TabIndex = 13
        Label10.Text = "Quota     Z0"
        ' 
        ' TxtYa
        ' 
        TxtYa.BorderStyle = BorderStyle.FixedSingle
        TxtYa.Location = New Point(92, 45)
        TxtYa.Margin = New Padding(4, 3, 4, 3)
        TxtYa.Name = "TxtYa"
        TxtYa.Size = New Size(76, 23)
        TxtYa.TabIndex = 1
        TxtYa.TextAlign = HorizontalAlignment.Center
        ' 
        ' Label13
        ' 
        Label13.AutoSize = True
        Label13.Location = New Point(4, 48)
        Label13.Margin = New Padding(4, 0, 4, 0)
        Label13.Name = "Label13"
        Label13.Size = New Size(68, 15)
        Label13.TabIndex = 11
        Label13.Text = "Ordinata Y0"
        ' 
        ' TxtXa
        ' 
        TxtXa.BorderStyle = BorderStyle.FixedSingle
        TxtXa.Location = New Point(92, 21)
        TxtXa.Margin = New Padding(4, 3, 4, 3)
        TxtXa.Name = "TxtXa"
        TxtXa.Size = New Size(76, 23)
        TxtXa.TabIndex = 0
        TxtXa.TextAlign = HorizontalAlignment.Center
        ' 
        ' Label14
        ' 
        Label14.AutoSize = True
        Label14.Location = New Point(4, 24)
        Label14.Margin = New Padding(4, 0, 4, 0)
        Label14.Name = "Label14"
        Label14.Size = New Size(64, 15)
        Label14.TabIndex = 9
        Label14.Text = "Ascissa  X0"
        ' 
        ' Label1
        ' 
        Label1.AutoSize = True
        Label1.ForeColor = Color.Blue
        Label1.Location = New Point(4, 3)
        Label1.Margin = New Padding(4, 0, 4, 0)
        Label1.Name = "Label1"
        Label1.Size = New Size(101, 15)
        Label1.TabIndex = 2
        Label1.Text = "Punto Ancora P0"
        ' 
        ' Panel1
        ' 
        Panel1.BorderStyle = BorderStyle.FixedSingle
        Panel1.Controls.Add(BtnColore)
        Panel1.Controls.Add(Label18)
        Panel1.Controls.Add(TxtSpessore)
        Panel1.Controls.Add(Label2)
        Panel1.Location = New Point(14, 122)
        Panel1.Margin = New Padding(4, 3, 4, 3)
        Panel1.Name = "Panel1"
        Panel1.Size = New Size(186, 58)
        Panel1.TabIndex = 1
        ' 
        ' BtnColore
        ' 
        BtnColore.BackColor = Color.Black
        BtnColore.FlatStyle = FlatStyle.Flat
        BtnColore.Location = New Point(92, 4)
        BtnColore.Margin = New Padding(4, 3, 4, 3)
        BtnColore.Name = "BtnColore"
        BtnColore.Size = New Size(23, 21)
        BtnColore.TabIndex = 0
        BtnColore.UseVisualStyleBackColor = False
        ' 
        ' Label18
        ' 
        Label18.AutoSize = True
        Label18.ForeColor = Color.Blue
        Label18.Location = New Point(4, 7)
        Label18.Margin = New Padding(4, 0, 4, 0)
        Label18.Name = "Label18"
        Label18.Size = New Size(74, 15)
        Label18.TabIndex = 2
        Label18.Text = "Colore Linea"
        ' 
        ' TxtSpessore
        ' 
        TxtSpessore.BorderStyle = BorderStyle.FixedSingle
        TxtSpessore.Location = New Point(92, 29)
        TxtSpessore.Margin = New Padding(4, 3, 4, 3)
        TxtSpessore.Name = "TxtSpessore"
        TxtSpessore.Size = New Size(50, 23)
        TxtSpessore.TabIndex = 1
        TxtSpessore.TextAlign = HorizontalAlignment.Center
        ' 
        ' Label2
        ' 
        Label2.AutoSize = True
        Label2.ForeColor = Color.Blue
        Label2.Location = New Point(4, 32)
        Label2.Margin = New Padding(4, 0, 4, 0)
        Label2.Name = "Label2"
        Label2.Size = New Size(53, 15)
        Label2.TabIndex = 3
        Label2.Text = "Spessore"
        ' 
        ' Panel3
        ' 
        Panel3.BorderStyle = BorderStyle.FixedSingle
        Panel3.Controls.Add(PictureBox5)
        Panel3.Controls.Add(Label15)
        Panel3.Controls.Add(PictureBox4)
        Panel3.Controls.Add(Label4)
        Panel3.Controls.Add(PictureBox3)
        Panel3.Controls.Add(Label5)
        Panel3.Controls.Add(PictureBox2)
        Panel3.Controls.Add(Label9)
        Panel3.Controls.Add(PictureBox1)
        Panel3.Controls.Add(Label8)
        Panel3.Controls.Add(Label6)
        Panel3.Location = New Point(14, 186)
        Panel3.Margin = New Padding(4, 3, 4, 3)
        Panel3.Name = "Panel3"
        Panel3.Size = New Size(186, 158)
        Panel3.TabIndex = 2
        ' 
        ' PictureBox5
        ' 
        PictureBox5.Cursor = Cursors.Hand
        PictureBox5.Location = New Point(85, 127)
        PictureBox5.Margin = New Padding(4, 3, 4, 3)
        PictureBox5.Name = "PictureBox5"
        PictureBox5.Size = New Size(95, 23)
        PictureBox5.TabIndex = 10
        PictureBox5.TabStop = False
        ' 
        ' Label15
        ' 
        Label15.AutoSize = True
        Label15.Location = New Point(4, 131)
        Label15.Margin = New Padding(4, 0, 4, 0)
        Label15.Name = "Label15"
        Label15.Size = New Size(72, 15)
        Label15.TabIndex = 9
        Label15.Text = "Semitraspar."
        ' 
        ' PictureBox4
        ' 
        PictureBox4.Cursor = Cursors.Hand
        PictureBox4.Location = New Point(85, 101)
        PictureBox4.Margin = New Padding(4, 3, 4, 3)
        PictureBox4.Name = "PictureBox4"
        PictureBox4.Size = New Size(95, 23)
        PictureBox4.TabIndex = 8
        PictureBox4.TabStop = False
        ' 
        ' Label4
        ' 
        Label4.AutoSize = True
        Label4.Location = New Point(4, 105)
        Label4.Margin = New Padding(4, 0, 4, 0)
        Label4.Name = "Label4"
        Label4.Size = New Size(74, 15)
        Label4.TabIndex = 7
        Label4.Text = "Tratto-Punto"
        ' 
        ' PictureBox3
        ' 
        PictureBox3.Cursor = Cursors.Hand
        PictureBox3.Location = New Point(85, 75)
        PictureBox3.Margin = New Padding(4, 3, 4, 3)
        PictureBox3.Name = "PictureBox3"
        PictureBox3.Size = New Size(95, 23)
        PictureBox3.TabIndex = 6
        PictureBox3.TabStop = False
        ' 
        ' Label5
        ' 
        Label5.AutoSize = True
        Label5.Location = New Point(4, 79)
        Label5.Margin = New Padding(4, 0, 4, 0)
        Label5.Name = "Label5"
        Label5.Size = New Size(71, 15)
        Label5.TabIndex = 5
        Label5.Text = "Punteggiata"
        ' 
        ' PictureBox2
        ' 
        PictureBox2.Cursor = Cursors.Hand
        PictureBox2.Location = New Point(85, 49)
        PictureBox2.Margin = New Padding(4, 3, 4, 3)
        PictureBox2.Name = "PictureBox2"
        PictureBox2.Size = New Size(95, 23)
        PictureBox2.TabIndex = 4
        PictureBox2.TabStop = False
        ' 
        ' Label9
        ' 
        Label9.AutoSize = True
        Label9.Location = New Point(4, 53)
        Label9.Margin = New Padding(4, 0, 4, 0)
        Label9.Name = "Label9"
        Label9.Size = New Size(69, 15)
        Label9.TabIndex = 3
        Label9.Text = "Tratteggiata"
        ' 
        ' PictureBox1
        ' 
        PictureBox1.Cursor = Cursors.Hand
        PictureBox1.Location = New Point(85, 23)
        PictureBox1.Margin = New Padding(4, 3, 4, 3)
        PictureBox1.Name = "PictureBox1"
        PictureBox1.Size = New Size(95, 23)
        PictureBox1.TabIndex = 2
        PictureBox1.TabStop = False
        ' 
        ' Label8
        ' 
        Label8.AutoSize = True
        Label8.Location = New Point(4, 27)
        Label8.Margin = New Padding(4, 0, 4, 0)
        Label8.Name = "Label8"
        Label8.Size = New Size(56, 15)
        Label8.TabIndex = 1
        Label8.Text = "Continua"
        ' 
        ' Label6
        ' 
        Label6.AutoSize = True
        Label6.ForeColor = Color.Blue
        Label6.Location = New Point(4, 3)
        Label6.Margin = New Padding(4, 0, 4, 0)
        Label6.Name = "Label6"
        Label6.Size = New Size(61, 15)
        Label6.TabIndex = 0
        Label6.Text = "Tipo Linea"
        ' 
        ' Panel4
        ' 
        Panel4.BorderStyle = BorderStyle.FixedSingle
        Panel4.Controls.Add(Label23)
        Panel4.Controls.Add(Label28)
        Panel4.Controls.Add(txtXs)
        Panel4.Controls.Add(Label27)
        Panel4.Controls.Add(txtYs)
        Panel4.Controls.Add(Label24)
        Panel4.Controls.Add(txtZs)
        Panel4.Controls.Add(Label12)
        Panel4.Controls.Add(TxtS0)
        Panel4.Controls.Add(Label3)
        Panel4.Controls.Add(TxtS1)
        Panel4.Controls.Add(Label7)
        Panel4.Controls.Add(TxtDS)
        Panel4.Controls.Add(Label11)
        Panel4.Controls.Add(CmbTipoCurva)
        Panel4.Controls.Add(BtnEqTipo)
        Panel4.Controls.Add(BtnVert)
        Panel4.Controls.Add(Button5)
        Panel4.Controls.Add(txtErr)
        Panel4.Location = New Point(208, 14)
        Panel4.Margin = New Padding(4, 3, 4, 3)
        Panel4.Name = "Panel4"
        Panel4.Size = New Size(380, 330)
        Panel4.TabIndex = 3
        ' 
        ' Label23
        ' 
        Label23.AutoSize = True
        Label23.ForeColor = Color.Blue
        Label23.Location = New Point(4, 3)
        Label23.Margin = New Padding(4, 0, 4, 0)
        Label23.Name = "Label23"
        Label23.Size = New Size(215, 15)
        Label23.TabIndex = 20
        Label23.Text = "Equazioni parametriche (parametro s)"
        ' 
        ' Label28
        ' 
        Label28.AutoSize = True
        Label28.Location = New Point(4, 27)
        Label28.Margin = New Padding(4, 0, 4, 0)
        Label28.Name = "Label28"
        Label28.Size = New Size(38, 15)
        Label28.TabIndex = 21
        Label28.Text = "X(s) ="
        ' 
        ' txtXs
        ' 
        txtXs.BorderStyle = BorderStyle.FixedSingle
        txtXs.Location = New Point(52, 24)
        txtXs.Margin = New Padding(4, 3, 4, 3)
        txtXs.Name = "txtXs"
        txtXs.Size = New Size(318, 23)
        txtXs.TabIndex = 0
        ' 
        ' Label27
        ' 
        Label27.AutoSize = True
        Label27.Location = New Point(4, 55)
        Label27.Margin = New Padding(4, 0, 4, 0)
        Label27.Name = "Label27"
        Label27.Size = New Size(38, 15)
        Label27.TabIndex = 22
        Label27.Text = "Y(s) ="
        ' 
        ' txtYs
        ' 
        txtYs.BorderStyle = BorderStyle.FixedSingle
        txtYs.Location = New Point(52, 52)
        txtYs.Margin = New Padding(4, 3, 4, 3)
        txtYs.Name = "txtYs"
        txtYs.Size = New Size(318, 23)
        txtYs.TabIndex = 1
        ' 
        ' Label24
        ' 
        Label24.AutoSize = True
        Label24.Location = New Point(4, 83)
        Label24.Margin = New Padding(4, 0, 4, 0)
        Label24.Name = "Label24"
        Label24.Size = New Size(38, 15)
        Label24.TabIndex = 23
        Label24.Text = "Z(s) ="
        ' 
        ' txtZs
        ' 
        txtZs.BorderStyle = BorderStyle.FixedSingle
        txtZs.Location = New Point(52, 80)
        txtZs.Margin = New Padding(4, 3, 4, 3)
        txtZs.Name = "txtZs"
        txtZs.Size = New Size(318, 23)
        txtZs.TabIndex = 2
        ' 
        ' Label12
        ' 
        Label12.AutoSize = True
        Label12.Location = New Point(4, 114)
        Label12.Margin = New Padding(4, 0, 4, 0)
        Label12.Name = "Label12"
        Label12.Size = New Size(18, 15)
        Label12.TabIndex = 24
        Label12.Text = "s0"
        ' 
        ' TxtS0
        ' 
        TxtS0.BorderStyle = BorderStyle.FixedSingle
        TxtS0.Location = New Point(28, 111)
        TxtS0.Margin = New Padding(4, 3, 4, 3)
        TxtS0.Name = "TxtS0"
        TxtS0.Size = New Size(66, 23)
        TxtS0.TabIndex = 3
        TxtS0.TextAlign = HorizontalAlignment.Center
        ' 
        ' Label3
        ' 
        Label3.AutoSize = True
        Label3.Location = New Point(104, 114)
        Label3.Margin = New Padding(4, 0, 4, 0)
        Label3.Name = "Label3"
        Label3.Size = New Size(18, 15)
        Label3.TabIndex = 25
        Label3.Text = "s1"
        ' 
        ' TxtS1
        ' 
        TxtS1.BorderStyle = BorderStyle.FixedSingle
        TxtS1.Location = New Point(128, 111)
        TxtS1.Margin = New Padding(4, 3, 4, 3)
        TxtS1.Name = "TxtS1"
        TxtS1.Size = New Size(66, 23)
        TxtS1.TabIndex = 4
        TxtS1.TextAlign = HorizontalAlignment.Center
        ' 
        ' Label7
        ' 
        Label7.AutoSize = True
        Label7.Location = New Point(204, 114)
        Label7.Margin = New Padding(4, 0, 4, 0)
        Label7.Name = "Label7"
        Label7.Size = New Size(19, 15)
        Label7.TabIndex = 26
        Label7.Text = "ds"
        ' 
        ' TxtDS
        ' 
        TxtDS.BorderStyle = BorderStyle.FixedSingle
        TxtDS.Location = New Point(228, 111)
        TxtDS.Margin = New Padding(4, 3, 4, 3)
        TxtDS.Name = "TxtDS"
        TxtDS.Size = New Size(66, 23)
        TxtDS.TabIndex = 5
        TxtDS.TextAlign = HorizontalAlignment.Center
        ' 
        ' Label11
        ' 
        Label11.AutoSize = True
        Label11.Location = New Point(4, 145)
        Label11.Margin = New Padding(4, 0, 4, 0)
        Label11.Name = "Label11"
        Label11.Size = New Size(63, 15)
        Label11.TabIndex = 27
        Label11.Text = "Tipo Curva"
        ' 
        ' CmbTipoCurva
        ' 
        CmbTipoCurva.DropDownStyle = ComboBoxStyle.DropDownList
        CmbTipoCurva.FormattingEnabled = True
        CmbTipoCurva.Items.AddRange(New Object() {"Polilinea", "Bezier", "Catmull", "Spline"})
        CmbTipoCurva.Location = New Point(80, 141)
        CmbTipoCurva.Margin = New Padding(4, 3, 4, 3)
        CmbTipoCurva.Name = "CmbTipoCurva"
        CmbTipoCurva.Size = New Size(114, 23)
        CmbTipoCurva.TabIndex = 6
        ' 
        ' BtnEqTipo
        ' 
        BtnEqTipo.Location = New Point(204, 140)
        BtnEqTipo.Margin = New Padding(4, 3, 4, 3)
        BtnEqTipo.Name = "BtnEqTipo"
        BtnEqTipo.Size = New Size(166, 25)
        BtnEqTipo.TabIndex = 7
        BtnEqTipo.Text = "Equazioni tipo"
        BtnEqTipo.UseVisualStyleBackColor = True
        ' 
        ' BtnVert
        ' 
        BtnVert.Location = New Point(4, 171)
        BtnVert.Margin = New Padding(4, 3, 4, 3)
        BtnVert.Name = "BtnVert"
        BtnVert.Size = New Size(190, 25)
        BtnVert.TabIndex = 8
        BtnVert.Text = "Vertici"
        BtnVert.UseVisualStyleBackColor = True
        ' 
        ' Button5
        ' 
        Button5.Location = New Point(204, 171)
        Button5.Margin = New Padding(4, 3, 4, 3)
        Button5.Name = "Button5"
        Button5.Size = New Size(166, 25)
        Button5.TabIndex = 9
        Button5.Text = "Copia negli appunti"
        Button5.UseVisualStyleBackColor = True
        ' 
        ' txtErr
        ' 
        txtErr.BorderStyle = BorderStyle.FixedSingle
        txtErr.Location = New Point(4, 202)
        txtErr.Margin = New Padding(4, 3, 4, 3)
        txtErr.Multiline = True
        txtErr.Name = "txtErr"
        txtErr.ReadOnly = True
        txtErr.ScrollBars = ScrollBars.Vertical
        txtErr.Size = New Size(366, 120)
        txtErr.TabIndex = 10
        txtErr.TabStop = False
        ' 
        ' PanelEqTipo
        ' 
        PanelEqTipo.BorderStyle = BorderStyle.FixedSingle
        PanelEqTipo.Controls.Add(PicAnteprima)
        PanelEqTipo.Controls.Add(PicCloseEqTipo)
        PanelEqTipo.Controls.Add(Label16)
        PanelEqTipo.Controls.Add(FlowLayoutPanel1)
        PanelEqTipo.Location = New Point(208, 14)
        PanelEqTipo.Margin = New Padding(4, 3, 4, 3)
        PanelEqTipo.Name = "PanelEqTipo"
        PanelEqTipo.Size = New Size(380, 330)
        PanelEqTipo.TabIndex = 6
        PanelEqTipo.Visible = False
        ' 
        ' PicAnteprima
        ' 
        PicAnteprima.BackColor = Color.White
        PicAnteprima.BackgroundImageLayout = ImageLayout.Zoom
        PicAnteprima.BorderStyle = BorderStyle.FixedSingle
        PicAnteprima.Location = New Point(0, 0)
        PicAnteprima.Margin = New Padding(4, 3, 4, 3)
        PicAnteprima.Name = "PicAnteprima"
        PicAnteprima.Size = New Size(378, 328)
        PicAnteprima.TabIndex = 3
        PicAnteprima.TabStop = False
        PicAnteprima.Visible = False
        ' 
        ' PicCloseEqTipo
        ' 
        PicCloseEqTipo.BackgroundImage = My.Resources.Resources.chiudiX
        PicCloseEqTipo.BackgroundImageLayout = ImageLayout.Zoom
        PicCloseEqTipo.Cursor = Cursors.Hand
        PicCloseEqTipo.Location = New Point(354, 2)
        PicCloseEqTipo.Margin = New Padding(4, 3, 4, 3)
        PicCloseEqTipo.Name = "PicCloseEqTipo"
        PicCloseEqTipo.Size = New Size(20, 20)
        PicCloseEqTipo.TabIndex = 2
        PicCloseEqTipo.TabStop = False
        ToolTip1.SetToolTip(PicCloseEqTipo, "Chiudi")
        ' 
        ' Label16
        ' 
        Label16.AutoSize = True
        Label16.Font = New Font("Segoe UI", 9F, FontStyle.Bold)
        Label16.ForeColor = Color.Blue
        Label16.Location = New Point(4, 4)
        Label16.Margin = New Padding(4, 0, 4, 0)
        Label16.Name = "Label16"
        Label16.Size = New Size(89, 15)
        Label16.TabIndex = 1
        Label16.Text = "Equazioni Tipo"
        ' 
        ' FlowLayoutPanel1
        ' 
        FlowLayoutPanel1.AutoScroll = True
        FlowLayoutPanel1.Controls.Add(PanelEqTipo1)
        FlowLayoutPanel1.Controls.Add(PanelEqTipo2)
        FlowLayoutPanel1.Controls.Add(PanelEqTipo3)
        FlowLayoutPanel1.FlowDirection = FlowDirection.TopDown
        FlowLayoutPanel1.Location = New Point(0, 26)
        FlowLayoutPanel1.Margin = New Padding(4, 3, 4, 3)
        FlowLayoutPanel1.Name = "FlowLayoutPanel1"
        FlowLayoutPanel1.Size = New Size(378, 302)
        FlowLayoutPanel1.TabIndex = 0
        FlowLayoutPanel1.WrapContents = False
        ' 
        ' PanelEqTipo1
        ' 
        PanelEqTipo1.BorderStyle = BorderStyle.FixedSingle
        PanelEqTipo1.Controls.Add(Label17)
        PanelEqTipo1.Controls.Add(PicElica1)
        PanelEqTipo1.Controls.Add(Label19)
        PanelEqTipo1.Controls.Add(TxtRaggioElica1)
        PanelEqTipo1.Controls.Add(Label20)
        PanelEqTipo1.Controls.Add(TxtPassoElica1)
        PanelEqTipo1.Controls.Add(RdbXElica1)
        PanelEqTipo1.Controls.Add(RdbYElica1)
        PanelEqTipo1.Controls.Add(RdbZElica1)
        PanelEqTipo1.Controls.Add(Label21)
        PanelEqTipo1.Controls.Add(TxtEqXElica1)
        PanelEqTipo1.Controls.Add(Label22)
        PanelEqTipo1.Controls.Add(TxtEqYElica1)
        PanelEqTipo1.Controls.Add(Label25)
        PanelEqTipo1.Controls.Add(TxtEqZElica1)
        PanelEqTipo1.Controls.Add(txtMsgElica1)
        PanelEqTipo1.Controls.Add(BtnEqTipo1)
        PanelEqTipo1.Location = New Point(3, 3)
        PanelEqTipo1.Name = "PanelEqTipo1"
        PanelEqTipo1.Size = New Size(350, 222)
        PanelEqTipo1.TabIndex = 0
        ' 
        ' Label17
        ' 
        Label17.AutoSize = True
        Label17.Font = New Font("Segoe UI", 9F, FontStyle.Bold)
        Label17.ForeColor = Color.Blue
        Label17.Location = New Point(4, 4)
        Label17.Margin = New Padding(4, 0, 4, 0)
        Label17.Name = "Label17"
        Label17.Size = New Size(95, 15)
        Label17.TabIndex = 20
        Label17.Text = "Elica Cilindrica"
        ' 
        ' PicElica1
        ' 
        PicElica1.BackColor = Color.White
        PicElica1.BackgroundImage = My.Resources.Resources.Elica1
        PicElica1.BackgroundImageLayout = ImageLayout.Zoom
        PicElica1.BorderStyle = BorderStyle.FixedSingle
        PicElica1.Cursor = Cursors.Hand
        PicElica1.Location = New Point(248, 4)
        PicElica1.Margin = New Padding(4, 3, 4, 3)
        PicElica1.Name = "PicElica1"
        PicElica1.Size = New Size(96, 96)
        PicElica1.TabIndex = 21
        PicElica1.TabStop = False
        ToolTip1.SetToolTip(PicElica1, "Tenere premuto per ingrandire")
        ' 
        ' Label19
        ' 
        Label19.AutoSize = True
        Label19.Location = New Point(4, 30)
        Label19.Margin = New Padding(4, 0, 4, 0)
        Label19.Name = "Label19"
        Label19.Size = New Size(56, 15)
        Label19.TabIndex = 22
        Label19.Text = "Raggio R"
        ' 
        ' TxtRaggioElica1
        ' 
        TxtRaggioElica1.BorderStyle = BorderStyle.FixedSingle
        TxtRaggioElica1.Location = New Point(90, 27)
        TxtRaggioElica1.Margin = New Padding(4, 3, 4, 3)
        TxtRaggioElica1.Name = "TxtRaggioElica1"
        TxtRaggioElica1.Size = New Size(70, 23)
        TxtRaggioElica1.TabIndex = 0
        TxtRaggioElica1.TextAlign = HorizontalAlignment.Center
        ' 
        ' Label20
        ' 
        Label20.AutoSize = True
        Label20.Location = New Point(4, 57)
        Label20.Margin = New Padding(4, 0, 4, 0)
        Label20.Name = "Label20"
        Label20.Size = New Size(51, 15)
        Label20.TabIndex = 23
        Label20.Text = "Passo H"
        ' 
        ' TxtPassoElica1
        ' 
        TxtPassoElica1.BorderStyle = BorderStyle.FixedSingle
        TxtPassoElica1.Location = New Point(90, 54)
        TxtPassoElica1.Margin = New Padding(4, 3, 4, 3)
        TxtPassoElica1.Name = "TxtPassoElica1"
        TxtPassoElica1.Size = New Size(70, 23)
        TxtPassoElica1.TabIndex = 1
        TxtPassoElica1.TextAlign = HorizontalAlignment.Center
        ' 
        ' RdbXElica1
        ' 
        RdbXElica1.AutoSize = True
        RdbXElica1.Location = New Point(4, 82)
        RdbXElica1.Name = "RdbXElica1"
        RdbXElica1.Size = New Size(58, 19)
        RdbXElica1.TabIndex = 2
        RdbXElica1.Text = "Asse X"
        RdbXElica1.UseVisualStyleBackColor = True
        ' 
        ' RdbYElica1
        ' 
        RdbYElica1.AutoSize = True
        RdbYElica1.Location = New Point(68, 82)
        RdbYElica1.Name = "RdbYElica1"
        RdbYElica1.Size = New Size(58, 19)
        RdbYElica1.TabIndex = 3
        RdbYElica1.Text = "Asse Y"
        RdbYElica1.UseVisualStyleBackColor = True
        ' 
        ' RdbZElica1
        ' 
        RdbZElica1.AutoSize = True
        RdbZElica1.Checked = True
        RdbZElica1.Location = New Point(132, 82)
        RdbZElica1.Name = "RdbZElica1"
        RdbZElica1.Size = New Size(58, 19)
        RdbZElica1.TabIndex = 4
        RdbZElica1.TabStop = True
        RdbZElica1.Text = "Asse Z"
        RdbZElica1.UseVisualStyleBackColor = True
        ' 
        ' Label21
        ' 
        Label21.AutoSize = True
        Label21.Location = New Point(4, 112)
        Label21.Margin = New Padding(4, 0, 4, 0)
        Label21.Name = "Label21"
        Label21.Size = New Size(38, 15)
        Label21.TabIndex = 24
        Label21.Text = "X(s) ="
        ' 
        ' TxtEqXElica1
        ' 
        TxtEqXElica1.BorderStyle = BorderStyle.FixedSingle
        TxtEqXElica1.Location = New Point(50, 109)
        TxtEqXElica1.Margin = New Padding(4, 3, 4, 3)
        TxtEqXElica1.Name = "TxtEqXElica1"
        TxtEqXElica1.Size = New Size(294, 23)
        TxtEqXElica1.TabIndex = 5
        ' 
        ' Label22
        ' 
        Label22.AutoSize = True
        Label22.Location = New Point(4, 139)
        Label22.Margin = New Padding(4, 0, 4, 0)
        Label22.Name = "Label22"
        Label22.Size = New Size(38, 15)
        Label22.TabIndex = 25
        Label22.Text = "Y(s) ="
        ' 
        ' TxtEqYElica1
        ' 
        TxtEqYElica1.BorderStyle = BorderStyle.FixedSingle
        TxtEqYElica1.Location = New Point(50, 136)
        TxtEqYElica1.Margin = New Padding(4, 3, 4, 3)
        TxtEqYElica1.Name = "TxtEqYElica1"
        TxtEqYElica1.Size = New Size(294, 23)
        TxtEqYElica1.TabIndex = 6
        ' 
        ' Label25
        ' 
        Label25.AutoSize = True
        Label25.Location = New Point(4, 166)
        Label25.Margin = New Padding(4, 0, 4, 0)
        Label25.Name = "Label25"
        Label25.Size = New Size(38, 15)
        Label25.TabIndex = 26
        Label25.Text = "Z(s) ="
        ' 
        ' TxtEqZElica1
        ' 
        TxtEqZElica1.BorderStyle = BorderStyle.FixedSingle
        TxtEqZElica1.Location = New Point(50, 163)
        TxtEqZElica1.Margin = New Padding(4, 3, 4, 3)
        TxtEqZElica1.Name = "TxtEqZElica1"
        TxtEqZElica1.Size = New Size(294, 23)
        TxtEqZElica1.TabIndex = 7
        ' 
        ' txtMsgElica1
        ' 
        txtMsgElica1.BorderStyle = BorderStyle.None
        txtMsgElica1.ForeColor = Color.Red
        txtMsgElica1.Location = New Point(4, 195)
        txtMsgElica1.Margin = New Padding(4, 3, 4, 3)
        txtMsgElica1.Name = "txtMsgElica1"
        txtMsgElica1.ReadOnly = True
        txtMsgElica1.Size = New Size(236, 16)
        txtMsgElica1.TabIndex = 27
        txtMsgElica1.TabStop = False
        ' 
        ' BtnEqTipo1
        ' 
        BtnEqTipo1.Location = New Point(248, 191)
        BtnEqTipo1.Margin = New Padding(4, 3, 4, 3)
        BtnEqTipo1.Name = "BtnEqTipo1"
        BtnEqTipo1.Size = New Size(96, 25)
        BtnEqTipo1.TabIndex = 8
        BtnEqTipo1.Text = "Applica"
        BtnEqTipo1.UseVisualStyleBackColor = True
        ' 
        ' PanelEqTipo2
        ' 
        PanelEqTipo2.BorderStyle = BorderStyle.FixedSingle
        PanelEqTipo2.Controls.Add(Label26)
        PanelEqTipo2.Controls.Add(PicElica2)
        PanelEqTipo2.Controls.Add(Label29)
        PanelEqTipo2.Controls.Add(TxtRaggio0Elica2)
        PanelEqTipo2.Controls.Add(Label30)
        PanelEqTipo2.Controls.Add(TxtRaggio1Elica2)
        PanelEqTipo2.Controls.Add(Label34)
        PanelEqTipo2.Controls.Add(TxtPassoElica2)
        PanelEqTipo2.Controls.Add(Label35)
        PanelEqTipo2.Controls.Add(txtS1elica2)
        PanelEqTipo2.Controls.Add(RdbXElica2)
        PanelEqTipo2.Controls.Add(RdbYElica2)
        PanelEqTipo2.Controls.Add(RdbZElica2)
        PanelEqTipo2.Controls.Add(Label31)
        PanelEqTipo2.Controls.Add(TxtEqXElica2)
        PanelEqTipo2.Controls.Add(Label32)
        PanelEqTipo2.Controls.Add(TxtEqYElica2)
        PanelEqTipo2.Controls.Add(Label33)
        PanelEqTipo2.Controls.Add(TxtEqZElica2)
        PanelEqTipo2.Controls.Add(txtMsgElica2)
        PanelEqTipo2.Controls.Add(BtnEqTipo2)
        PanelEqTipo2.Location = New Point(3, 231)
        PanelEqTipo2.Name = "PanelEqTipo2"
        PanelEqTipo2.Size = New Size(350, 276)
        PanelEqTipo2.TabIndex = 1
        ' 
        ' Label26
        ' 
        Label26.AutoSize = True
        Label26.Font = New Font("Segoe UI", 9F, FontStyle.Bold)
        Label26.ForeColor = Color.Blue
        Label26.Location = New Point(4, 4)
        Label26.Margin = New Padding(4, 0, 4, 0)
        Label26.Name = "Label26"
        Label26.Size = New Size(77, 15)
        Label26.TabIndex = 20
        Label26.Text = "Elica Conica"
        ' 
        ' PicElica2
        ' 
        PicElica2.BackColor = Color.White
        PicElica2.BackgroundImage = My.Resources.Resources.Elica2
        PicElica2.BackgroundImageLayout = ImageLayout.Zoom
        PicElica2.BorderStyle = BorderStyle.FixedSingle
        PicElica2.Cursor = Cursors.Hand
        PicElica2.Location = New Point(248, 4)
        PicElica2.Margin = New Padding(4, 3, 4, 3)
        PicElica2.Name = "PicElica2"
        PicElica2.Size = New Size(96, 96)
        PicElica2.TabIndex = 21
        PicElica2.TabStop = False
        ToolTip1.SetToolTip(PicElica2, "Tenere premuto per ingrandire")
        ' 
        ' Label29
        ' 
        Label29.AutoSize = True
        Label29.Location = New Point(4, 30)
        Label29.Margin = New Padding(4, 0, 4, 0)
        Label29.Name = "Label29"
        Label29.Size = New Size(40, 15)
        Label29.TabIndex = 22
        Label29.Text = "R(s0)"
        ' 
        ' TxtRaggio0Elica2
        ' 
        TxtRaggio0Elica2.BorderStyle = BorderStyle.FixedSingle
        TxtRaggio0Elica2.Location = New Point(90, 27)
        TxtRaggio0Elica2.Margin = New Padding(4, 3, 4, 3)
        TxtRaggio0Elica2.Name = "TxtRaggio0Elica2"
        TxtRaggio0Elica2.Size = New Size(70, 23)
        TxtRaggio0Elica2.TabIndex = 0
        TxtRaggio0Elica2.TextAlign = HorizontalAlignment.Center
        ' 
        ' Label30
        ' 
        Label30.AutoSize = True
        Label30.Location = New Point(4, 57)
        Label30.Margin = New Padding(4, 0, 4, 0)
        Label30.Name = "Label30"
        Label30.Size = New Size(40, 15)
        Label30.TabIndex = 23
        Label30.Text = "R(s1)"
        ' 
        ' TxtRaggio1Elica2
        ' 
        TxtRaggio1Elica2.BorderStyle = BorderStyle.FixedSingle
        TxtRaggio1Elica2.Location = New Point(90, 54)
        TxtRaggio1Elica2.Margin = New Padding(4, 3, 4, 3)
        TxtRaggio1Elica2.Name = "TxtRaggio1Elica2"
        TxtRaggio1Elica2.Size = New Size(70, 23)
        TxtRaggio1Elica2.TabIndex = 1
        TxtRaggio1Elica2.TextAlign = HorizontalAlignment.Center
        ' 
        ' Label34
        ' 
        Label34.AutoSize = True
        Label34.Location = New Point(4, 84)
        Label34.Margin = New Padding(4, 0, 4, 0)
        Label34.Name = "Label34"
        Label34.Size = New Size(51, 15)
        Label34.TabIndex = 24
        Label34.Text = "Passo H"
        ' 
        ' TxtPassoElica2
        ' 
        TxtPassoElica2.BorderStyle = BorderStyle.FixedSingle
        TxtPassoElica2.Location = New Point(90, 81)
        TxtPassoElica2.Margin = New Padding(4, 3, 4, 3)
        TxtPassoElica2.Name = "TxtPassoElica2"
        TxtPassoElica2.Size = New Size(70, 23)
        TxtPassoElica2.TabIndex = 2
        TxtPassoElica2.TextAlign = HorizontalAlignment.Center
        ' 
        ' Label35
        ' 
        Label35.AutoSize = True
        Label35.Location = New Point(4, 111)
        Label35.Margin = New Padding(4, 0, 4, 0)
        Label35.Name = "Label35"
        Label35.Size = New Size(18, 15)
        Label35.TabIndex = 25
        Label35.Text = "s1"
        ' 
        ' txtS1elica2
        ' 
        txtS1elica2.BorderStyle = BorderStyle.FixedSingle
        txtS1elica2.Location = New Point(90, 108)
        txtS1elica2.Margin = New Padding(4, 3, 4, 3)
        txtS1elica2.Name = "txtS1elica2"
        txtS1elica2.Size = New Size(70, 23)
        txtS1elica2.TabIndex = 3
        txtS1elica2.TextAlign = HorizontalAlignment.Center
        ' 
        ' RdbXElica2
        ' 
        RdbXElica2.AutoSize = True
        RdbXElica2.Location = New Point(4, 137)
        RdbXElica2.Name = "RdbXElica2"
        RdbXElica2.Size = New Size(58, 19)
        RdbXElica2.TabIndex = 4
        RdbXElica2.Text = "Asse X"
        RdbXElica2.UseVisualStyleBackColor = True
        ' 
        ' RdbYElica2
        ' 
        RdbYElica2.AutoSize = True
        RdbYElica2.Location = New Point(68, 137)
        RdbYElica2.Name = "RdbYElica2"
        RdbYElica2.Size = New Size(58, 19)
        RdbYElica2.TabIndex = 5
        RdbYElica2.Text = "Asse Y"
        RdbYElica2.UseVisualStyleBackColor = True
        ' 
        ' RdbZElica2
        ' 
        RdbZElica2.AutoSize = True
        RdbZElica2.Checked = True
        RdbZElica2.Location = New Point(132, 137)
        RdbZElica2.Name = "RdbZElica2"
        RdbZElica2.Size = New Size(58, 19)
        RdbZElica2.TabIndex = 6
        RdbZElica2.TabStop = True
        RdbZElica2.Text = "Asse Z"
        RdbZElica2.UseVisualStyleBackColor = True
        ' 
        ' Label31
        ' 
        Label31.AutoSize = True
        Label31.Location = New Point(4, 167)
        Label31.Margin = New Padding(4, 0, 4, 0)
        Label31.Name = "Label31"
        Label31.Size = New Size(38, 15)
        Label31.TabIndex = 26
        Label31.Text = "X(s) ="
        ' 
        ' TxtEqXElica2
        ' 
        TxtEqXElica2.BorderStyle = BorderStyle.FixedSingle
        TxtEqXElica2.Location = New Point(50, 164)
        TxtEqXElica2.Margin = New Padding(4, 3, 4, 3)
        TxtEqXElica2.Name = "TxtEqXElica2"
        TxtEqXElica2.Size = New Size(294, 23)
        TxtEqXElica2.TabIndex = 7
        ' 
        ' Label32
        ' 
        Label32.AutoSize = True
        Label32.Location = New Point(4, 194)
        Label32.Margin = New Padding(4, 0, 4, 0)
        Label32.Name = "Label32"
        Label32.Size = New Size(38, 15)
        Label32.TabIndex = 27
        Label32.Text = "Y(s) ="
        ' 
        ' TxtEqYElica2
        ' 
        TxtEqYElica2.BorderStyle = BorderStyle.FixedSingle
        TxtEqYElica2.Location = New Point(50, 191)
        TxtEqYElica2.Margin = New Padding(4, 3, 4, 3)
        TxtEqYElica2.Name = "TxtEqYElica2"
        TxtEqYElica2.Size = New Size(294, 23)
        TxtEqYElica2.TabIndex = 8
        ' 
        ' Label33
        ' 
        Label33.AutoSize = True
        Label33.Location = New Point(4, 221)
        Label33.Margin = New Padding(4, 0, 4, 0)
        Label33.Name = "Label33"
        Label33.Size = New Size(38, 15)
        Label33.TabIndex = 28
        Label33.Text = "Z(s) ="
        ' 
        ' TxtEqZElica2
        ' 
        TxtEqZElica2.BorderStyle = BorderStyle.FixedSingle
        TxtEqZElica2.Location = New Point(50, 218)
        TxtEqZElica2.Margin = New Padding(4, 3, 4, 3)
        TxtEqZElica2.Name = "TxtEqZElica2"
        TxtEqZElica2.Size = New Size(294, 23)
        TxtEqZElica2.TabIndex = 9
        ' 
        ' txtMsgElica2
        ' 
        txtMsgElica2.BorderStyle = BorderStyle.None
        txtMsgElica2.ForeColor = Color.Red
        txtMsgElica2.Location = New Point(4, 250)
        txtMsgElica2.Margin = New Padding(4, 3, 4, 3)
        txtMsgElica2.Name = "txtMsgElica2"
        txtMsgElica2.ReadOnly = True
        txtMsgElica2.Size = New Size(236, 16)
        txtMsgElica2.TabIndex = 29
        txtMsgElica2.TabStop = False
        ' 
        ' BtnEqTipo2
        ' 
        BtnEqTipo2.Location = New Point(248, 246)
        BtnEqTipo2.Margin = New Padding(4, 3, 4, 3)
        BtnEqTipo2.Name = "BtnEqTipo2"
        BtnEqTipo2.Size = New Size(96, 25)
        BtnEqTipo2.TabIndex = 10
        BtnEqTipo2.Text = "Applica"
        BtnEqTipo2.UseVisualStyleBackColor = True
        ' 
        ' PanelEqTipo3
        ' 
        PanelEqTipo3.BorderStyle = BorderStyle.FixedSingle
        PanelEqTipo3.Controls.Add(Label36)
        PanelEqTipo3.Controls.Add(PicElica3)
        PanelEqTipo3.Controls.Add(Label37)
        PanelEqTipo3.Controls.Add(TxtAelica3)
        PanelEqTipo3.Controls.Add(Label38)
        PanelEqTipo3.Controls.Add(TxtBelica3)
        PanelEqTipo3.Controls.Add(Label39)
        PanelEqTipo3.Controls.Add(TxtLelica3)
        PanelEqTipo3.Controls.Add(RdbXElica3)
        PanelEqTipo3.Controls.Add(RdbYElica3)
        PanelEqTipo3.Controls.Add(RdbZElica3)
        PanelEqTipo3.Controls.Add(Label40)
        PanelEqTipo3.Controls.Add(TxtEqXElica3)
        PanelEqTipo3.Controls.Add(Label41)
        PanelEqTipo3.Controls.Add(TxtEqYElica3)
        PanelEqTipo3.Controls.Add(Label42)
        PanelEqTipo3.Controls.Add(TxtEqZElica3)
        PanelEqTipo3.Controls.Add(TxtMsgElica3)
        PanelEqTipo3.Controls.Add(BtnEqTipo3)
        PanelEqTipo3.Location = New Point(3, 513)
        PanelEqTipo3.Name = "PanelEqTipo3"
        PanelEqTipo3.Size = New Size(350, 254)
        PanelEqTipo3.TabIndex = 2
        ' 
        ' Label36
        ' 
        Label36.AutoSize = True
        Label36.Font = New Font("Segoe UI", 9F, FontStyle.Bold)
        Label36.ForeColor = Color.Blue
        Label36.Location = New Point(4, 4)
        Label36.Margin = New Padding(4, 0, 4, 0)
        Label36.Name = "Label36"
        Label36.Size = New Size(71, 15)
        Label36.TabIndex = 20
        Label36.Text = "Sinusoidale"
        ' 
        ' PicElica3
        ' 
        PicElica3.BackColor = Color.White
        PicElica3.BackgroundImage = My.Resources.Resources.Elica3
        PicElica3.BackgroundImageLayout = ImageLayout.Zoom
        PicElica3.BorderStyle = BorderStyle.FixedSingle
        PicElica3.Cursor = Cursors.Hand
        PicElica3.Location = New Point(248, 4)
        PicElica3.Margin = New Padding(4, 3, 4, 3)
        PicElica3.Name = "PicElica3"
        PicElica3.Size = New Size(96, 96)
        PicElica3.TabIndex = 21
        PicElica3.TabStop = False
        ToolTip1.SetToolTip(PicElica3, "Tenere premuto per ingrandire")
        ' 
        ' Label37
        ' 
        Label37.AutoSize = True
        Label37.Location = New Point(4, 30)
        Label37.Margin = New Padding(4, 0, 4, 0)
        Label37.Name = "Label37"
        Label37.Size = New Size(115, 15)
        Label37.TabIndex = 22
        Label37.Text = "Ampiezza Laterale A"
        ' 
        ' TxtAelica3
        ' 
        TxtAelica3.BorderStyle = BorderStyle.FixedSingle
        TxtAelica3.Location = New Point(140, 27)
        TxtAelica3.Margin = New Padding(4, 3, 4, 3)
        TxtAelica3.Name = "TxtAelica3"
        TxtAelica3.Size = New Size(70, 23)
        TxtAelica3.TabIndex = 0
        TxtAelica3.TextAlign = HorizontalAlignment.Center
        ' 
        ' Label38
        ' 
        Label38.AutoSize = True
        Label38.Location = New Point(4, 57)
        Label38.Margin = New Padding(4, 0, 4, 0)
        Label38.Name = "Label38"
        Label38.Size = New Size(121, 15)
        Label38.TabIndex = 23
        Label38.Text = "Ampiezza Verticale B"
        ' 
        ' TxtBelica3
        ' 
        TxtBelica3.BorderStyle = BorderStyle.FixedSingle
        TxtBelica3.Location = New Point(140, 54)
        TxtBelica3.Margin = New Padding(4, 3, 4, 3)
        TxtBelica3.Name = "TxtBelica3"
        TxtBelica3.Size = New Size(70, 23)
        TxtBelica3.TabIndex = 1
        TxtBelica3.TextAlign = HorizontalAlignment.Center
        ' 
        ' Label39
        ' 
        Label39.AutoSize = True
        Label39.Location = New Point(4, 84)
        Label39.Margin = New Padding(4, 0, 4, 0)
        Label39.Name = "Label39"
        Label39.Size = New Size(112, 15)
        Label39.TabIndex = 24
        Label39.Text = "Lunghezza d'onda L"
        ' 
        ' TxtLelica3
        ' 
        TxtLelica3.BorderStyle = BorderStyle.FixedSingle
        TxtLelica3.Location = New Point(140, 81)
        TxtLelica3.Margin = New Padding(4, 3, 4, 3)
        TxtLelica3.Name = "TxtLelica3"
        TxtLelica3.Size = New Size(70, 23)
        TxtLelica3.TabIndex = 2
        TxtLelica3.TextAlign = HorizontalAlignment.Center
        ' 
        ' RdbXElica3
        ' 
        RdbXElica3.AutoSize = True
        RdbXElica3.Location = New Point(4, 110)
        RdbXElica3.Name = "RdbXElica3"
        RdbXElica3.Size = New Size(58, 19)
        RdbXElica3.TabIndex = 3
        RdbXElica3.Text = "Asse X"
        RdbXElica3.UseVisualStyleBackColor = True
        ' 
        ' RdbYElica3
        ' 
        RdbYElica3.AutoSize = True
        RdbYElica3.Location = New Point(68, 110)
        RdbYElica3.Name = "RdbYElica3"
        RdbYElica3.Size = New Size(58, 19)
        RdbYElica3.TabIndex = 4
        RdbYElica3.Text = "Asse Y"
        RdbYElica3.UseVisualStyleBackColor = True
        ' 
        ' RdbZElica3
        ' 
        RdbZElica3.AutoSize = True
        RdbZElica3.Checked = True
        RdbZElica3.Location = New Point(132, 110)
        RdbZElica3.Name = "RdbZElica3"
        RdbZElica3.Size = New Size(58, 19)
        RdbZElica3.TabIndex = 5
        RdbZElica3.TabStop = True
        RdbZElica3.Text = "Asse Z"
        RdbZElica3.UseVisualStyleBackColor = True
        ' 
        ' Label40
        ' 
        Label40.AutoSize = True
        Label40.Location = New Point(4, 140)
        Label40.Margin = New Padding(4, 0, 4, 0)
        Label40.Name = "Label40"
        Label40.Size = New Size(38, 15)
        Label40.TabIndex = 25
        Label40.Text = "X(s) ="
        ' 
        ' TxtEqXElica3
        ' 
        TxtEqXElica3.BorderStyle = BorderStyle.FixedSingle
        TxtEqXElica3.Location = New Point(50, 137)
        TxtEqXElica3.Margin = New Padding(4, 3, 4, 3)
        TxtEqXElica3.Name = "TxtEqXElica3"
        TxtEqXElica3.Size = New Size(294, 23)
        TxtEqXElica3.TabIndex = 6
        ' 
        ' Label41
        ' 
        Label41.AutoSize = True
        Label41.Location = New Point(4, 167)
        Label41.Margin = New Padding(4, 0, 4, 0)
        Label41.Name = "Label41"
        Label41.Size = New Size(38, 15)
        Label41.TabIndex = 26
        Label41.Text = "Y(s) ="
        ' 
        ' TxtEqYElica3
        ' 
        TxtEqYElica3.BorderStyle = BorderStyle.FixedSingle
        TxtEqYElica3.Location = New Point(50, 164)
        TxtEqYElica3.Margin = New Padding(4, 3, 4, 3)
        TxtEqYElica3.Name = "TxtEqYElica3"
        TxtEqYElica3.Size = New Size(294, 23)
        TxtEqYElica3.TabIndex = 7
        ' 
        ' Label42
        ' 
        Label42.AutoSize = True
        Label42.Location = New Point(4, 194)
        Label42.Margin = New Padding(4, 0, 4, 0)
        Label42.Name = "Label42"
        Label42.Size = New Size(38, 15)
        Label42.TabIndex = 27
        Label42.Text = "Z(s) ="
        ' 
        ' TxtEqZElica3
        ' 
        TxtEqZElica3.BorderStyle = BorderStyle.FixedSingle
        TxtEqZElica3.Location = New Point(50, 191)
        TxtEqZElica3.Margin = New Padding(4, 3, 4, 3)
        TxtEqZElica3.Name = "TxtEqZElica3"
        TxtEqZElica3.Size = New Size(294, 23)
        TxtEqZElica3.TabIndex = 8
        ' 
        ' TxtMsgElica3
        ' 
        TxtMsgElica3.BorderStyle = BorderStyle.None
        TxtMsgElica3.ForeColor = Color.Red
        TxtMsgElica3.Location = New Point(4, 226)
        TxtMsgElica3.Margin = New Padding(4, 3, 4, 3)
        TxtMsgElica3.Name = "TxtMsgElica3"
        TxtMsgElica3.ReadOnly = True
        TxtMsgElica3.Size = New Size(236, 16)
        TxtMsgElica3.TabIndex = 28
        TxtMsgElica3.TabStop = False
        ' 
        ' BtnEqTipo3
        ' 
        BtnEqTipo3.Location = New Point(248, 222)
        BtnEqTipo3.Margin = New Padding(4, 3, 4, 3)
        BtnEqTipo3.Name = "BtnEqTipo3"
        BtnEqTipo3.Size = New Size(96, 25)
        BtnEqTipo3.TabIndex = 9
        BtnEqTipo3.Text = "Applica"
        BtnEqTipo3.UseVisualStyleBackColor = True
        ' 
        ' PicCurva
        ' 
        PicCurva.BackColor = Color.White
        PicCurva.BackgroundImage = My.Resources.Resources.IconaLarge
        PicCurva.BackgroundImageLayout = ImageLayout.Zoom
        PicCurva.BorderStyle = BorderStyle.FixedSingle
        PicCurva.Cursor = Cursors.Cross
        PicCurva.Location = New Point(596, 14)
        PicCurva.Margin = New Padding(4, 3, 4, 3)
        PicCurva.Name = "PicCurva"
        PicCurva.Size = New Size(300, 266)
        PicCurva.TabIndex = 4
        PicCurva.TabStop = False
        ' 
        ' Panel6
        ' 
        Panel6.BorderStyle = BorderStyle.FixedSingle
        Panel6.Controls.Add(Button1)
        Panel6.Controls.Add(Button2)
        Panel6.Location = New Point(596, 286)
        Panel6.Margin = New Padding(4, 3, 4, 3)
        Panel6.Name = "Panel6"
        Panel6.Size = New Size(300, 58)
        Panel6.TabIndex = 5
        ' 
        ' Button1
        ' 
        Button1.BackColor = Color.Transparent
        Button1.DialogResult = DialogResult.OK
        Button1.Location = New Point(8, 13)
        Button1.Margin = New Padding(4, 3, 4, 3)
        Button1.Name = "Button1"
        Button1.Padding = New Padding(2)
        Button1.Size = New Size(136, 29)
        Button1.TabIndex = 0
        Button1.Text = "Registra"
        Button1.UseVisualStyleBackColor = False
        ' 
        ' Button2
        ' 
        Button2.BackColor = Color.Transparent
        Button2.DialogResult = DialogResult.Cancel
        Button2.Location = New Point(154, 13)
        Button2.Margin = New Padding(4, 3, 4, 3)
        Button2.Name = "Button2"
        Button2.Padding = New Padding(2)
        Button2.Size = New Size(136, 29)
        Button2.TabIndex = 1
        Button2.Text = "Annulla"
        Button2.UseVisualStyleBackColor = False
        ' 
        ' Panel8
        ' 
        Panel8.BorderStyle = BorderStyle.FixedSingle
        Panel8.Controls.Add(Button4)
        Panel8.Controls.Add(TxtCampituraOggetti)
        Panel8.Controls.Add(ToolStrip1)
        Panel8.Controls.Add(TextBox10)
        Panel8.Controls.Add(CBtipoLin)
        Panel8.Location = New Point(208, 350)
        Panel8.Margin = New Padding(4, 3, 4, 3)
        Panel8.Name = "Panel8"
        Panel8.Size = New Size(380, 54)
        Panel8.TabIndex = 7
        Panel8.Visible = False
        ' 
        ' Button4
        ' 
        Button4.BackColor = Color.Yellow
        Button4.FlatStyle = FlatStyle.Flat
        Button4.Location = New Point(250, 4)
        Button4.Margin = New Padding(4, 3, 4, 3)
        Button4.Name = "Button4"
        Button4.Size = New Size(23, 21)
        Button4.TabIndex = 3
        Button4.UseVisualStyleBackColor = False
        ' 
        ' TxtCampituraOggetti
        ' 
        TxtCampituraOggetti.BackColor = SystemColors.Control
        TxtCampituraOggetti.BorderStyle = BorderStyle.None
        TxtCampituraOggetti.Font = New Font("Microsoft Sans Serif", 8.25F, FontStyle.Italic, GraphicsUnit.Point, CByte(0))
        TxtCampituraOggetti.ForeColor = Color.Black
        TxtCampituraOggetti.Location = New Point(4, 33)
        TxtCampituraOggetti.Margin = New Padding(4, 3, 4, 3)
        TxtCampituraOggetti.Name = "TxtCampituraOggetti"
        TxtCampituraOggetti.Size = New Size(370, 13)
        TxtCampituraOggetti.TabIndex = 4
        TxtCampituraOggetti.Text = "Opaco"
        ' 
        ' ToolStrip1
        ' 
        ToolStrip1.BackColor = Color.Transparent
        ToolStrip1.Dock = DockStyle.None
        ToolStrip1.GripStyle = ToolStripGripStyle.Hidden
        ToolStrip1.Items.AddRange(New ToolStripItem() {ToolStripButton1, ToolStripButton2, ToolStripButton3, ToolStripButton4})
        ToolStrip1.Location = New Point(150, 2)
        ToolStrip1.Name = "ToolStrip1"
        ToolStrip1.Padding = New Padding(0)
        ToolStrip1.Size = New Size(94, 25)
        ToolStrip1.TabIndex = 2
        ToolStrip1.Text = "ToolStrip1"
        ' 
        ' ToolStripButton1
        ' 
        ToolStripButton1.DisplayStyle = ToolStripItemDisplayStyle.Image
        ToolStripButton1.Image = My.Resources.Resources.Sfera2
        ToolStripButton1.ImageTransparentColor = Color.Transparent
        ToolStripButton1.Margin = New Padding(0, 0, 0, 2)
        ToolStripButton1.Name = "ToolStripButton1"
        ToolStripButton1.Size = New Size(23, 23)
        ToolStripButton1.Text = "Trasparente"
        ' 
        ' ToolStripButton2
        ' 
        ToolStripButton2.DisplayStyle = ToolStripItemDisplayStyle.Image
        ToolStripButton2.Image = My.Resources.Resources.Sfera1
        ToolStripButton2.ImageTransparentColor = Color.Transparent
        ToolStripButton2.Margin = New Padding(0, 0, 0, 2)
        ToolStripButton2.Name = "ToolStripButton2"
        ToolStripButton2.Size = New Size(23, 23)
        ToolStripButton2.Text = "Semitrasparente"
        ' 
        ' ToolStripButton3
        ' 
        ToolStripButton3.DisplayStyle = ToolStripItemDisplayStyle.Image
        ToolStripButton3.Image = My.Resources.Resources.Sfera3
        ToolStripButton3.ImageTransparentColor = Color.Transparent
        ToolStripButton3.Margin = New Padding(0, 0, 0, 2)
        ToolStripButton3.Name = "ToolStripButton3"
        ToolStripButton3.Size = New Size(23, 23)
        ToolStripButton3.Text = "Opaco"
        ' 
        ' ToolStripButton4
        ' 
        ToolStripButton4.DisplayStyle = ToolStripItemDisplayStyle.Image
        ToolStripButton4.Image = My.Resources.Resources.Paint
        ToolStripButton4.ImageTransparentColor = Color.Transparent
        ToolStripButton4.Margin = New Padding(0, 0, 0, 2)
        ToolStripButton4.Name = "ToolStripButton4"
        ToolStripButton4.Size = New Size(23, 23)
        ToolStripButton4.Text = "Immagine"
        ' 
        ' TextBox10
        ' 
        TextBox10.BorderStyle = BorderStyle.FixedSingle
        TextBox10.Location = New Point(290, 4)
        TextBox10.Margin = New Padding(4, 3, 4, 3)
        TextBox10.Name = "TextBox10"
        TextBox10.Size = New Size(42, 23)
        TextBox10.TabIndex = 1
        TextBox10.Text = "0"
        TextBox10.TextAlign = HorizontalAlignment.Center
        ' 
        ' CBtipoLin
        ' 
        CBtipoLin.DropDownStyle = ComboBoxStyle.DropDownList
        CBtipoLin.FormattingEnabled = True
        CBtipoLin.Items.AddRange(New Object() {"Continua", "Tratteggiata", "Punteggiata", "Tratto-Punto", "Semitrasparente"})
        CBtipoLin.Location = New Point(4, 4)
        CBtipoLin.Margin = New Padding(4, 3, 4, 3)
        CBtipoLin.Name = "CBtipoLin"
        CBtipoLin.Size = New Size(122, 23)
        CBtipoLin.TabIndex = 0
        ' 
        ' ToolTip1
        ' 
        ToolTip1.SetToolTip(BtnEqTipo, "Equazioni di curve tipo (eliche, sinusoide)")
        ToolTip1.SetToolTip(BtnVert, "Elenca i vertici della curva")
        ToolTip1.SetToolTip(Button5, "Copia la curva negli appunti")
        ' 
        ' FrmCurva
        ' 
        AcceptButton = Button1
        AutoScaleDimensions = New SizeF(7F, 15F)
        AutoScaleMode = AutoScaleMode.Font
        CancelButton = Button2
        ClientSize = New Size(910, 356)
        Controls.Add(PanelEqTipo)
        Controls.Add(Panel8)
        Controls.Add(Panel6)
        Controls.Add(PicCurva)
        Controls.Add(Panel4)
        Controls.Add(Panel3)
        Controls.Add(Panel1)
        Controls.Add(Panel2)
        FormBorderStyle = FormBorderStyle.FixedDialog
        Margin = New Padding(4, 3, 4, 3)
        MaximizeBox = False
        MinimizeBox = False
        Name = "FrmCurva"
        StartPosition = FormStartPosition.CenterScreen
        Text = "Curva"
        Panel2.ResumeLayout(False)
        Panel2.PerformLayout()
        Panel1.ResumeLayout(False)
        Panel1.PerformLayout()
        Panel3.ResumeLayout(False)
        Panel3.PerformLayout()
        CType(PictureBox5, ComponentModel.ISupportInitialize).EndInit()
        CType(PictureBox4, ComponentModel.ISupportInitialize).EndInit()
        CType(PictureBox3, ComponentModel.ISupportInitialize).EndInit()
        CType(PictureBox2, ComponentModel.ISupportInitialize).EndInit()
        CType(PictureBox1, ComponentModel.ISupportInitialize).EndInit()
        Panel4.ResumeLayout(False)
        Panel4.PerformLayout()
        PanelEqTipo.ResumeLayout(False)
        PanelEqTipo.PerformLayout()
        CType(PicAnteprima, ComponentModel.ISupportInitialize).EndInit()
        CType(PicCloseEqTipo, ComponentModel.ISupportInitialize).EndInit()
        FlowLayoutPanel1.ResumeLayout(False)
        PanelEqTipo1.ResumeLayout(False)
        PanelEqTipo1.PerformLayout()
        CType(PicElica1, ComponentModel.ISupportInitialize).EndInit()
        PanelEqTipo2.ResumeLayout(False)
        PanelEqTipo2.PerformLayout()
        CType(PicElica2, ComponentModel.ISupportInitialize).EndInit()
        PanelEqTipo3.ResumeLayout(False)
        PanelEqTipo3.PerformLayout()
        CType(PicElica3, ComponentModel.ISupportInitialize).EndInit()
        CType(PicCurva, ComponentModel.ISupportInitialize).EndInit()
        Panel6.ResumeLayout(False)
        Panel8.ResumeLayout(False)
        Panel8.PerformLayout()
        ToolStrip1.ResumeLayout(False)
        ToolStrip1.PerformLayout()
        ResumeLayout(False)
    End Sub

    Friend WithEvents Panel2 As Panel
    Friend WithEvents TxtZa As TextBox
    Friend WithEvents Label10 As Label
    Friend WithEvents TxtYa As TextBox
    Friend WithEvents Label13 As Label
    Friend WithEvents TxtXa As TextBox
    Friend WithEvents Label14 As Label
    Friend WithEvents Label1 As Label
    Friend WithEvents Button4 As Button
    Public WithEvents TxtCampituraOggetti As TextBox
    Friend WithEvents ToolStrip1 As ToolStrip
    Friend WithEvents ToolStripButton1 As ToolStripButton
    Friend WithEvents ToolStripButton2 As ToolStripButton
    Friend WithEvents ToolStripButton3 As ToolStripButton
    Friend WithEvents ToolStripButton4 As ToolStripButton
    Friend WithEvents TextBox10 As TextBox
    Friend WithEvents CBtipoLin As ComboBox
    Friend WithEvents Panel4 As Panel
    Friend WithEvents txtErr As TextBox
    Friend WithEvents Label23 As Label
    Friend WithEvents txtZs As TextBox
    Friend WithEvents Label24 As Label
    Friend WithEvents txtYs As TextBox
    Friend WithEvents Label27 As Label
    Friend WithEvents txtXs As TextBox
    Friend WithEvents Label28 As Label
    Friend WithEvents PicCurva As PictureBox
    Friend WithEvents Panel1 As Panel
    Friend WithEvents BtnColore As Button
    Friend WithEvents Label18 As Label
    Friend WithEvents TxtSpessore As TextBox
    Friend WithEvents Label2 As Label
    Friend WithEvents Panel3 As Panel
    Friend WithEvents PictureBox5 As PictureBox
    Friend WithEvents Label15 As Label
    Friend WithEvents PictureBox4 As PictureBox
    Friend WithEvents Label4 As Label
    Friend WithEvents PictureBox3 As PictureBox
    Friend WithEvents Label5 As Label
    Friend WithEvents PictureBox2 As PictureBox
    Friend WithEvents Label9 As Label
    Friend WithEvents PictureBox1 As PictureBox
    Friend WithEvents Label8 As Label
    Friend WithEvents Label6 As Label
    Friend WithEvents Panel6 As Panel
    Friend WithEvents Button2 As Button
    Friend WithEvents Button1 As Button
    Friend WithEvents Label3 As Label
    Friend WithEvents TxtS1 As TextBox
    Friend WithEvents Label7 As Label
End Class

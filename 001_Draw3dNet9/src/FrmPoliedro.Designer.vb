<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FrmPoliedro
    Inherits System.Windows.Forms.Form

    Friend WithEvents TxtDescr As System.Windows.Forms.TextBox
    Friend WithEvents BtnColore As System.Windows.Forms.Button
    Friend WithEvents ColorDialog1 As System.Windows.Forms.ColorDialog
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FrmPoliedro))
        Me.TxtDescr = New System.Windows.Forms.TextBox()
        Me.BtnColore = New System.Windows.Forms.Button()
        Me.ColorDialog1 = New System.Windows.Forms.ColorDialog()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.ListViewFacce = New System.Windows.Forms.ListView()
        Me.Nfaccia = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.ColIndici = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.TextBox5 = New System.Windows.Forms.TextBox()
        Me.CBtipoLin = New System.Windows.Forms.ComboBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Button3 = New System.Windows.Forms.Button()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Panel2 = New System.Windows.Forms.Panel()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.ToolStrip2 = New System.Windows.Forms.ToolStrip()
        Me.ToolStripButton5 = New System.Windows.Forms.ToolStripButton()
        Me.TxtCampituraOggetti = New System.Windows.Forms.TextBox()
        Me.ToolStrip1 = New System.Windows.Forms.ToolStrip()
        Me.ToolStripButton1 = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripButton2 = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripButton3 = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripButton4 = New System.Windows.Forms.ToolStripButton()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.PanelImmagine = New System.Windows.Forms.Panel()
        Me.CmbImageLayout = New System.Windows.Forms.ComboBox()
        Me.Label16 = New System.Windows.Forms.Label()
        Me.TxtAlfaImg = New System.Windows.Forms.TextBox()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.BtnApply = New System.Windows.Forms.Button()
        Me.TxtScalaYImg = New System.Windows.Forms.TextBox()
        Me.Label20 = New System.Windows.Forms.Label()
        Me.TxtScalaXImg = New System.Windows.Forms.TextBox()
        Me.Label21 = New System.Windows.Forms.Label()
        Me.Button6 = New System.Windows.Forms.Button()
        Me.TxtFileImmagine = New System.Windows.Forms.TextBox()
        Me.Label19 = New System.Windows.Forms.Label()
        Me.Panel3 = New System.Windows.Forms.Panel()
        Me.ListViewVertici = New System.Windows.Forms.ListView()
        Me.Indice = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.X = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.Y = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.Z = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.Panel4 = New System.Windows.Forms.Panel()
        Me.TxtX = New System.Windows.Forms.TextBox()
        Me.TxtY = New System.Windows.Forms.TextBox()
        Me.TxtZ = New System.Windows.Forms.TextBox()
        Me.BtnAnnullaVertice = New System.Windows.Forms.Button()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.BtnRegVertice = New System.Windows.Forms.Button()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.TSvertici = New System.Windows.Forms.ToolStrip()
        Me.TSaddVertice = New System.Windows.Forms.ToolStripButton()
        Me.TSModVertice = New System.Windows.Forms.ToolStripButton()
        Me.TSdelVertice = New System.Windows.Forms.ToolStripButton()
        Me.Panel6 = New System.Windows.Forms.Panel()
        Me.Panel10 = New System.Windows.Forms.Panel()
        Me.TxtFaccia = New System.Windows.Forms.TextBox()
        Me.Label15 = New System.Windows.Forms.Label()
        Me.BtnAnnullaFaccia = New System.Windows.Forms.Button()
        Me.BtnRegFaccia = New System.Windows.Forms.Button()
        Me.TSfacce = New System.Windows.Forms.ToolStrip()
        Me.TSaddFaccia = New System.Windows.Forms.ToolStripButton()
        Me.TSmodFaccia = New System.Windows.Forms.ToolStripButton()
        Me.TSdelFaccia = New System.Windows.Forms.ToolStripButton()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.PicOggetto = New System.Windows.Forms.PictureBox()
        Me.Panel7 = New System.Windows.Forms.Panel()
        Me.PictureBox4 = New System.Windows.Forms.PictureBox()
        Me.PictureBox3 = New System.Windows.Forms.PictureBox()
        Me.Label12 = New System.Windows.Forms.Label()
        Me.TxtGamma = New System.Windows.Forms.TextBox()
        Me.PictureBox2 = New System.Windows.Forms.PictureBox()
        Me.Label13 = New System.Windows.Forms.Label()
        Me.TxtBeta = New System.Windows.Forms.TextBox()
        Me.Label18 = New System.Windows.Forms.Label()
        Me.TxtAlfa = New System.Windows.Forms.TextBox()
        Me.Label14 = New System.Windows.Forms.Label()
        Me.Panel11 = New System.Windows.Forms.Panel()
        Me.BtnAnnulla = New System.Windows.Forms.Button()
        Me.BtnRegistra = New System.Windows.Forms.Button()
        Me.OpenFileDialog1 = New System.Windows.Forms.OpenFileDialog()
        Me.Panel1.SuspendLayout()
        Me.Panel2.SuspendLayout()
        Me.ToolStrip2.SuspendLayout()
        Me.ToolStrip1.SuspendLayout()
        Me.PanelImmagine.SuspendLayout()
        Me.Panel3.SuspendLayout()
        Me.Panel4.SuspendLayout()
        Me.TSvertici.SuspendLayout()
        Me.Panel6.SuspendLayout()
        Me.Panel10.SuspendLayout()
        Me.TSfacce.SuspendLayout()
        CType(Me.PicOggetto, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Panel7.SuspendLayout()
        CType(Me.PictureBox4, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PictureBox3, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PictureBox2, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Panel11.SuspendLayout()
        Me.SuspendLayout()
        '
        'TxtDescr
        '
        Me.TxtDescr.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.TxtDescr.Location = New System.Drawing.Point(167, 11)
        Me.TxtDescr.Name = "TxtDescr"
        Me.TxtDescr.Size = New System.Drawing.Size(304, 23)
        Me.TxtDescr.TabIndex = 10
        '
        'BtnColore
        '
        Me.BtnColore.BackColor = System.Drawing.Color.Blue
        Me.BtnColore.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.BtnColore.Location = New System.Drawing.Point(227, 29)
        Me.BtnColore.Name = "BtnColore"
        Me.BtnColore.Size = New System.Drawing.Size(23, 21)
        Me.BtnColore.TabIndex = 19
        Me.BtnColore.UseVisualStyleBackColor = False
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(7, 14)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(166, 21)
        Me.Label1.TabIndex = 23
        Me.Label1.Text = "Tipo di Oggetto / Descrizione"
        Me.Label1.UseCompatibleTextRendering = True
        '
        'ListViewFacce
        '
        Me.ListViewFacce.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.ListViewFacce.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.Nfaccia, Me.ColIndici})
        Me.ListViewFacce.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ListViewFacce.FullRowSelect = True
        Me.ListViewFacce.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.Nonclickable
        Me.ListViewFacce.Location = New System.Drawing.Point(0, 21)
        Me.ListViewFacce.Name = "ListViewFacce"
        Me.ListViewFacce.Size = New System.Drawing.Size(262, 107)
        Me.ListViewFacce.TabIndex = 7
        Me.ListViewFacce.UseCompatibleStateImageBehavior = False
        Me.ListViewFacce.View = System.Windows.Forms.View.Details
        '
        'Nfaccia
        '
        Me.Nfaccia.Text = "N."
        Me.Nfaccia.Width = 40
        '
        'ColIndici
        '
        Me.ColIndici.Text = "Indici Vertici"
        Me.ColIndici.Width = 200
        '
        'Panel1
        '
        Me.Panel1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel1.Controls.Add(Me.TextBox5)
        Me.Panel1.Controls.Add(Me.CBtipoLin)
        Me.Panel1.Controls.Add(Me.Label3)
        Me.Panel1.Controls.Add(Me.Button3)
        Me.Panel1.Controls.Add(Me.Label4)
        Me.Panel1.Controls.Add(Me.Label5)
        Me.Panel1.Controls.Add(Me.Panel2)
        Me.Panel1.Controls.Add(Me.TxtCampituraOggetti)
        Me.Panel1.Controls.Add(Me.ToolStrip1)
        Me.Panel1.Controls.Add(Me.Label2)
        Me.Panel1.Controls.Add(Me.BtnColore)
        Me.Panel1.Controls.Add(Me.Label8)
        Me.Panel1.Location = New System.Drawing.Point(119, 247)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(353, 108)
        Me.Panel1.TabIndex = 35
        '
        'TextBox5
        '
        Me.TextBox5.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.TextBox5.Location = New System.Drawing.Point(309, 5)
        Me.TextBox5.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.TextBox5.Name = "TextBox5"
        Me.TextBox5.Size = New System.Drawing.Size(33, 23)
        Me.TextBox5.TabIndex = 40
        Me.TextBox5.Text = "0"
        Me.TextBox5.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'CBtipoLin
        '
        Me.CBtipoLin.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.CBtipoLin.FormattingEnabled = True
        Me.CBtipoLin.Items.AddRange(New Object() {"Continua", "Tratteggiata", "Punteggiata", "Tratto-Punto", "Semitrasparente"})
        Me.CBtipoLin.Location = New System.Drawing.Point(68, 3)
        Me.CBtipoLin.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.CBtipoLin.Name = "CBtipoLin"
        Me.CBtipoLin.Size = New System.Drawing.Size(110, 23)
        Me.CBtipoLin.TabIndex = 38
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.ForeColor = System.Drawing.Color.Blue
        Me.Label3.Location = New System.Drawing.Point(1, 7)
        Me.Label3.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(65, 15)
        Me.Label3.TabIndex = 41
        Me.Label3.Text = "Tipo Bordo"
        '
        'Button3
        '
        Me.Button3.BackColor = System.Drawing.Color.LightGray
        Me.Button3.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Button3.Location = New System.Drawing.Point(227, 5)
        Me.Button3.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.Button3.Name = "Button3"
        Me.Button3.Size = New System.Drawing.Size(23, 21)
        Me.Button3.TabIndex = 39
        Me.Button3.UseVisualStyleBackColor = False
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.ForeColor = System.Drawing.Color.Blue
        Me.Label4.Location = New System.Drawing.Point(182, 7)
        Me.Label4.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(40, 21)
        Me.Label4.TabIndex = 37
        Me.Label4.Text = "Colore"
        Me.Label4.UseCompatibleTextRendering = True
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.ForeColor = System.Drawing.Color.Blue
        Me.Label5.Location = New System.Drawing.Point(257, 6)
        Me.Label5.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(53, 21)
        Me.Label5.TabIndex = 42
        Me.Label5.Text = "Spessore"
        Me.Label5.UseCompatibleTextRendering = True
        '
        'Panel2
        '
        Me.Panel2.Controls.Add(Me.Label9)
        Me.Panel2.Controls.Add(Me.ToolStrip2)
        Me.Panel2.Location = New System.Drawing.Point(3, 73)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(339, 25)
        Me.Panel2.TabIndex = 16
        Me.Panel2.Visible = False
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Location = New System.Drawing.Point(30, 6)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(143, 15)
        Me.Label9.TabIndex = 15
        Me.Label9.Text = "Disegna Facce non Visibili"
        '
        'ToolStrip2
        '
        Me.ToolStrip2.BackColor = System.Drawing.Color.Transparent
        Me.ToolStrip2.Dock = System.Windows.Forms.DockStyle.None
        Me.ToolStrip2.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.ToolStrip2.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripButton5})
        Me.ToolStrip2.Location = New System.Drawing.Point(2, 1)
        Me.ToolStrip2.Name = "ToolStrip2"
        Me.ToolStrip2.Size = New System.Drawing.Size(27, 25)
        Me.ToolStrip2.TabIndex = 14
        Me.ToolStrip2.Text = "ToolStrip7"
        '
        'ToolStripButton5
        '
        Me.ToolStripButton5.BackColor = System.Drawing.SystemColors.Control
        Me.ToolStripButton5.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripButton5.Image = My.Resources.Resources.Cubo0
        Me.ToolStripButton5.ImageTransparentColor = System.Drawing.Color.Transparent
        Me.ToolStripButton5.Margin = New System.Windows.Forms.Padding(0, 1, 1, 2)
        Me.ToolStripButton5.Name = "ToolStripButton5"
        Me.ToolStripButton5.Size = New System.Drawing.Size(23, 22)
        '
        'TxtCampituraOggetti
        '
        Me.TxtCampituraOggetti.BackColor = System.Drawing.SystemColors.Control
        Me.TxtCampituraOggetti.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.TxtCampituraOggetti.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Italic, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TxtCampituraOggetti.ForeColor = System.Drawing.Color.Black
        Me.TxtCampituraOggetti.ImeMode = System.Windows.Forms.ImeMode.[On]
        Me.TxtCampituraOggetti.Location = New System.Drawing.Point(3, 54)
        Me.TxtCampituraOggetti.Name = "TxtCampituraOggetti"
        Me.TxtCampituraOggetti.Size = New System.Drawing.Size(339, 13)
        Me.TxtCampituraOggetti.TabIndex = 15
        Me.TxtCampituraOggetti.Text = "Opaco"
        '
        'ToolStrip1
        '
        Me.ToolStrip1.BackColor = System.Drawing.Color.Transparent
        Me.ToolStrip1.Dock = System.Windows.Forms.DockStyle.None
        Me.ToolStrip1.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.ToolStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripButton1, Me.ToolStripButton2, Me.ToolStripButton3, Me.ToolStripButton4})
        Me.ToolStrip1.Location = New System.Drawing.Point(79, 27)
        Me.ToolStrip1.Name = "ToolStrip1"
        Me.ToolStrip1.Size = New System.Drawing.Size(99, 25)
        Me.ToolStrip1.TabIndex = 13
        Me.ToolStrip1.Text = "ToolStrip7"
        '
        'ToolStripButton1
        '
        Me.ToolStripButton1.BackColor = System.Drawing.SystemColors.Control
        Me.ToolStripButton1.CheckOnClick = True
        Me.ToolStripButton1.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripButton1.Image = My.Resources.Resources.Cubo2
        Me.ToolStripButton1.ImageTransparentColor = System.Drawing.Color.Transparent
        Me.ToolStripButton1.Margin = New System.Windows.Forms.Padding(0, 1, 1, 2)
        Me.ToolStripButton1.Name = "ToolStripButton1"
        Me.ToolStripButton1.Size = New System.Drawing.Size(23, 22)
        Me.ToolStripButton1.Text = "Trasparente"
        '
        'ToolStripButton2
        '
        Me.ToolStripButton2.BackColor = System.Drawing.SystemColors.Control
        Me.ToolStripButton2.BackgroundImageLayout = System.Windows.Forms.ImageLayout.None
        Me.ToolStripButton2.CheckOnClick = True
        Me.ToolStripButton2.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripButton2.Image = My.Resources.Resources.Cubo3
        Me.ToolStripButton2.ImageTransparentColor = System.Drawing.Color.Transparent
        Me.ToolStripButton2.Margin = New System.Windows.Forms.Padding(0, 1, 1, 2)
        Me.ToolStripButton2.Name = "ToolStripButton2"
        Me.ToolStripButton2.Size = New System.Drawing.Size(23, 22)
        Me.ToolStripButton2.Text = "SemiTrasparente"
        Me.ToolStripButton2.ToolTipText = "SemiTrasparente"
        '
        'ToolStripButton3
        '
        Me.ToolStripButton3.BackColor = System.Drawing.SystemColors.Control
        Me.ToolStripButton3.BackgroundImageLayout = System.Windows.Forms.ImageLayout.None
        Me.ToolStripButton3.CheckOnClick = True
        Me.ToolStripButton3.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripButton3.Image = My.Resources.Resources.Cubo2
        Me.ToolStripButton3.ImageTransparentColor = System.Drawing.Color.Transparent
        Me.ToolStripButton3.Margin = New System.Windows.Forms.Padding(0, 1, 1, 2)
        Me.ToolStripButton3.Name = "ToolStripButton3"
        Me.ToolStripButton3.Size = New System.Drawing.Size(23, 22)
        Me.ToolStripButton3.Text = "Opaco"
        '
        'ToolStripButton4
        '
        Me.ToolStripButton4.BackColor = System.Drawing.SystemColors.Control
        Me.ToolStripButton4.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Zoom
        Me.ToolStripButton4.CheckOnClick = True
        Me.ToolStripButton4.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripButton4.Image = My.Resources.Resources.Paint
        Me.ToolStripButton4.ImageTransparentColor = System.Drawing.Color.Transparent
        Me.ToolStripButton4.Margin = New System.Windows.Forms.Padding(0, 1, 1, 2)
        Me.ToolStripButton4.Name = "ToolStripButton4"
        Me.ToolStripButton4.Size = New System.Drawing.Size(23, 22)
        Me.ToolStripButton4.Text = "Immagine"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.ForeColor = System.Drawing.Color.Blue
        Me.Label2.Location = New System.Drawing.Point(181, 30)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(40, 21)
        Me.Label2.TabIndex = 36
        Me.Label2.Text = "Colore"
        Me.Label2.UseCompatibleTextRendering = True
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.ForeColor = System.Drawing.Color.Blue
        Me.Label8.Location = New System.Drawing.Point(1, 30)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(78, 21)
        Me.Label8.TabIndex = 3
        Me.Label8.Text = "Riempimento"
        Me.Label8.UseCompatibleTextRendering = True
        '
        'PanelImmagine
        '
        Me.PanelImmagine.BackColor = System.Drawing.Color.White
        Me.PanelImmagine.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.PanelImmagine.Controls.Add(Me.CmbImageLayout)
        Me.PanelImmagine.Controls.Add(Me.Label16)
        Me.PanelImmagine.Controls.Add(Me.TxtAlfaImg)
        Me.PanelImmagine.Controls.Add(Me.Label7)
        Me.PanelImmagine.Controls.Add(Me.BtnApply)
        Me.PanelImmagine.Controls.Add(Me.TxtScalaYImg)
        Me.PanelImmagine.Controls.Add(Me.Label20)
        Me.PanelImmagine.Controls.Add(Me.TxtScalaXImg)
        Me.PanelImmagine.Controls.Add(Me.Label21)
        Me.PanelImmagine.Controls.Add(Me.Button6)
        Me.PanelImmagine.Controls.Add(Me.TxtFileImmagine)
        Me.PanelImmagine.Controls.Add(Me.Label19)
        Me.PanelImmagine.Location = New System.Drawing.Point(7, 51)
        Me.PanelImmagine.Name = "PanelImmagine"
        Me.PanelImmagine.Size = New System.Drawing.Size(361, 111)
        Me.PanelImmagine.TabIndex = 46
        Me.PanelImmagine.Visible = False
        '
        'CmbImageLayout
        '
        Me.CmbImageLayout.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.CmbImageLayout.FormattingEnabled = True
        Me.CmbImageLayout.Items.AddRange(New Object() {"Nessuna", "Ripeti", "Ripeti Specchiando", "Stira"})
        Me.CmbImageLayout.Location = New System.Drawing.Point(244, 36)
        Me.CmbImageLayout.Name = "CmbImageLayout"
        Me.CmbImageLayout.Size = New System.Drawing.Size(102, 23)
        Me.CmbImageLayout.TabIndex = 44
        '
        'Label16
        '
        Me.Label16.AutoSize = True
        Me.Label16.ForeColor = System.Drawing.Color.Black
        Me.Label16.Location = New System.Drawing.Point(150, 39)
        Me.Label16.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label16.Name = "Label16"
        Me.Label16.Size = New System.Drawing.Size(78, 21)
        Me.Label16.TabIndex = 43
        Me.Label16.Text = "Image Layout"
        Me.Label16.UseCompatibleTextRendering = True
        '
        'TxtAlfaImg
        '
        Me.TxtAlfaImg.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.TxtAlfaImg.Location = New System.Drawing.Point(200, 72)
        Me.TxtAlfaImg.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.TxtAlfaImg.Name = "TxtAlfaImg"
        Me.TxtAlfaImg.Size = New System.Drawing.Size(39, 23)
        Me.TxtAlfaImg.TabIndex = 36
        Me.TxtAlfaImg.Text = "0"
        Me.TxtAlfaImg.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(150, 76)
        Me.Label7.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(53, 15)
        Me.Label7.TabIndex = 35
        Me.Label7.Text = "a° Trama"
        '
        'BtnApply
        '
        Me.BtnApply.Location = New System.Drawing.Point(244, 69)
        Me.BtnApply.Name = "BtnApply"
        Me.BtnApply.Size = New System.Drawing.Size(102, 28)
        Me.BtnApply.TabIndex = 32
        Me.BtnApply.Text = "Apply"
        Me.BtnApply.UseVisualStyleBackColor = True
        '
        'TxtScalaYImg
        '
        Me.TxtScalaYImg.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.TxtScalaYImg.Location = New System.Drawing.Point(105, 72)
        Me.TxtScalaYImg.Name = "TxtScalaYImg"
        Me.TxtScalaYImg.Size = New System.Drawing.Size(39, 23)
        Me.TxtScalaYImg.TabIndex = 30
        Me.TxtScalaYImg.Text = "1,00"
        Me.TxtScalaYImg.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Label20
        '
        Me.Label20.AutoSize = True
        Me.Label20.Location = New System.Drawing.Point(5, 76)
        Me.Label20.Name = "Label20"
        Me.Label20.Size = New System.Drawing.Size(81, 15)
        Me.Label20.TabIndex = 29
        Me.Label20.Text = "Scala Verticale"
        '
        'TxtScalaXImg
        '
        Me.TxtScalaXImg.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.TxtScalaXImg.Location = New System.Drawing.Point(105, 36)
        Me.TxtScalaXImg.Name = "TxtScalaXImg"
        Me.TxtScalaXImg.Size = New System.Drawing.Size(39, 23)
        Me.TxtScalaXImg.TabIndex = 28
        Me.TxtScalaXImg.Text = "1,00"
        Me.TxtScalaXImg.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Label21
        '
        Me.Label21.AutoSize = True
        Me.Label21.Location = New System.Drawing.Point(5, 39)
        Me.Label21.Name = "Label21"
        Me.Label21.Size = New System.Drawing.Size(96, 15)
        Me.Label21.TabIndex = 27
        Me.Label21.Text = "Scala Orizzontale"
        '
        'Button6
        '
        Me.Button6.BackgroundImage = My.Resources.Resources.Apri
        Me.Button6.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Zoom
        Me.Button6.FlatAppearance.BorderSize = 0
        Me.Button6.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Button6.Location = New System.Drawing.Point(84, 6)
        Me.Button6.Name = "Button6"
        Me.Button6.Size = New System.Drawing.Size(20, 20)
        Me.Button6.TabIndex = 26
        Me.Button6.UseVisualStyleBackColor = True
        '
        'TxtFileImmagine
        '
        Me.TxtFileImmagine.BackColor = System.Drawing.Color.WhiteSmoke
        Me.TxtFileImmagine.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.TxtFileImmagine.Location = New System.Drawing.Point(105, 7)
        Me.TxtFileImmagine.Name = "TxtFileImmagine"
        Me.TxtFileImmagine.ReadOnly = True
        Me.TxtFileImmagine.Size = New System.Drawing.Size(241, 23)
        Me.TxtFileImmagine.TabIndex = 25
        '
        'Label19
        '
        Me.Label19.AutoSize = True
        Me.Label19.Location = New System.Drawing.Point(5, 10)
        Me.Label19.Name = "Label19"
        Me.Label19.Size = New System.Drawing.Size(81, 21)
        Me.Label19.TabIndex = 31
        Me.Label19.Text = "File Immagine"
        Me.Label19.UseCompatibleTextRendering = True
        '
        'Panel3
        '
        Me.Panel3.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel3.Controls.Add(Me.ListViewVertici)
        Me.Panel3.Controls.Add(Me.Panel4)
        Me.Panel3.Controls.Add(Me.Label10)
        Me.Panel3.Controls.Add(Me.TSvertici)
        Me.Panel3.Location = New System.Drawing.Point(7, 36)
        Me.Panel3.Name = "Panel3"
        Me.Panel3.Size = New System.Drawing.Size(198, 205)
        Me.Panel3.TabIndex = 37
        '
        'ListViewVertici
        '
        Me.ListViewVertici.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.ListViewVertici.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.Indice, Me.X, Me.Y, Me.Z})
        Me.ListViewVertici.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ListViewVertici.FullRowSelect = True
        Me.ListViewVertici.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.Nonclickable
        Me.ListViewVertici.Location = New System.Drawing.Point(0, 21)
        Me.ListViewVertici.Name = "ListViewVertici"
        Me.ListViewVertici.Size = New System.Drawing.Size(196, 107)
        Me.ListViewVertici.TabIndex = 30
        Me.ListViewVertici.UseCompatibleStateImageBehavior = False
        Me.ListViewVertici.View = System.Windows.Forms.View.Details
        '
        'Indice
        '
        Me.Indice.Text = "Indice"
        Me.Indice.Width = 50
        '
        'X
        '
        Me.X.Text = "x"
        Me.X.Width = 40
        '
        'Y
        '
        Me.Y.Text = "y"
        Me.Y.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.Y.Width = 40
        '
        'Z
        '
        Me.Z.Text = "z"
        Me.Z.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.Z.Width = 40
        '
        'Panel4
        '
        Me.Panel4.BackColor = System.Drawing.Color.LightSkyBlue
        Me.Panel4.Controls.Add(Me.TxtX)
        Me.Panel4.Controls.Add(Me.TxtY)
        Me.Panel4.Controls.Add(Me.TxtZ)
        Me.Panel4.Controls.Add(Me.BtnAnnullaVertice)
        Me.Panel4.Controls.Add(Me.Label6)
        Me.Panel4.Controls.Add(Me.BtnRegVertice)
        Me.Panel4.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.Panel4.Location = New System.Drawing.Point(0, 128)
        Me.Panel4.Name = "Panel4"
        Me.Panel4.Size = New System.Drawing.Size(196, 50)
        Me.Panel4.TabIndex = 42
        Me.Panel4.Visible = False
        '
        'TxtX
        '
        Me.TxtX.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.TxtX.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.TxtX.Location = New System.Drawing.Point(49, 3)
        Me.TxtX.Name = "TxtX"
        Me.TxtX.Size = New System.Drawing.Size(44, 23)
        Me.TxtX.TabIndex = 4
        Me.TxtX.Text = "0"
        Me.TxtX.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'TxtY
        '
        Me.TxtY.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.TxtY.Location = New System.Drawing.Point(91, 3)
        Me.TxtY.Name = "TxtY"
        Me.TxtY.Size = New System.Drawing.Size(42, 23)
        Me.TxtY.TabIndex = 6
        Me.TxtY.Text = "0"
        Me.TxtY.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'TxtZ
        '
        Me.TxtZ.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.TxtZ.Location = New System.Drawing.Point(132, 3)
        Me.TxtZ.Name = "TxtZ"
        Me.TxtZ.Size = New System.Drawing.Size(42, 23)
        Me.TxtZ.TabIndex = 8
        Me.TxtZ.Text = "0"
        Me.TxtZ.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'BtnAnnullaVertice
        '
        Me.BtnAnnullaVertice.BackColor = System.Drawing.SystemColors.Control
        Me.BtnAnnullaVertice.Location = New System.Drawing.Point(122, 24)
        Me.BtnAnnullaVertice.Name = "BtnAnnullaVertice"
        Me.BtnAnnullaVertice.Size = New System.Drawing.Size(53, 23)
        Me.BtnAnnullaVertice.TabIndex = 31
        Me.BtnAnnullaVertice.Text = "Chiudi"
        Me.BtnAnnullaVertice.UseVisualStyleBackColor = False
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.ForeColor = System.Drawing.Color.Blue
        Me.Label6.Location = New System.Drawing.Point(10, 6)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(13, 15)
        Me.Label6.TabIndex = 32
        Me.Label6.Text = "0"
        '
        'BtnRegVertice
        '
        Me.BtnRegVertice.BackColor = System.Drawing.SystemColors.Control
        Me.BtnRegVertice.Location = New System.Drawing.Point(48, 24)
        Me.BtnRegVertice.Name = "BtnRegVertice"
        Me.BtnRegVertice.Size = New System.Drawing.Size(73, 23)
        Me.BtnRegVertice.TabIndex = 30
        Me.BtnRegVertice.Text = "Aggiungi"
        Me.BtnRegVertice.UseVisualStyleBackColor = False
        '
        'Label10
        '
        Me.Label10.AutoSize = True
        Me.Label10.Dock = System.Windows.Forms.DockStyle.Top
        Me.Label10.Location = New System.Drawing.Point(0, 0)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(39, 21)
        Me.Label10.TabIndex = 37
        Me.Label10.Text = "Vertici"
        Me.Label10.UseCompatibleTextRendering = True
        '
        'TSvertici
        '
        Me.TSvertici.BackColor = System.Drawing.Color.Transparent
        Me.TSvertici.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.TSvertici.Font = New System.Drawing.Font("Segoe UI", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TSvertici.GripMargin = New System.Windows.Forms.Padding(0)
        Me.TSvertici.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.TSaddVertice, Me.TSModVertice, Me.TSdelVertice})
        Me.TSvertici.Location = New System.Drawing.Point(0, 178)
        Me.TSvertici.Name = "TSvertici"
        Me.TSvertici.Padding = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.TSvertici.RenderMode = System.Windows.Forms.ToolStripRenderMode.System
        Me.TSvertici.Size = New System.Drawing.Size(196, 25)
        Me.TSvertici.TabIndex = 39
        '
        'TSaddVertice
        '
        Me.TSaddVertice.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.TSaddVertice.Image = My.Resources.Resources.Polilinea1
        Me.TSaddVertice.ImageTransparentColor = System.Drawing.Color.Transparent
        Me.TSaddVertice.Margin = New System.Windows.Forms.Padding(0)
        Me.TSaddVertice.Name = "TSaddVertice"
        Me.TSaddVertice.Size = New System.Drawing.Size(23, 25)
        Me.TSaddVertice.Text = "Aggiungi"
        Me.TSaddVertice.ToolTipText = "Aggiungi Vertice"
        '
        'TSModVertice
        '
        Me.TSModVertice.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.TSModVertice.Image = My.Resources.Resources.PolilineaMod
        Me.TSModVertice.ImageTransparentColor = System.Drawing.Color.Transparent
        Me.TSModVertice.Margin = New System.Windows.Forms.Padding(0)
        Me.TSModVertice.Name = "TSModVertice"
        Me.TSModVertice.Size = New System.Drawing.Size(23, 25)
        Me.TSModVertice.Text = "Modifica"
        Me.TSModVertice.ToolTipText = "Modifica"
        '
        'TSdelVertice
        '
        Me.TSdelVertice.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.TSdelVertice.Image = My.Resources.Resources.PolilineaDel
        Me.TSdelVertice.ImageTransparentColor = System.Drawing.Color.Transparent
        Me.TSdelVertice.Margin = New System.Windows.Forms.Padding(0)
        Me.TSdelVertice.Name = "TSdelVertice"
        Me.TSdelVertice.Size = New System.Drawing.Size(23, 25)
        Me.TSdelVertice.Text = "Rimuovi"
        Me.TSdelVertice.ToolTipText = "Rimuovi"
        '
        'Panel6
        '
        Me.Panel6.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel6.Controls.Add(Me.ListViewFacce)
        Me.Panel6.Controls.Add(Me.Panel10)
        Me.Panel6.Controls.Add(Me.TSfacce)
        Me.Panel6.Controls.Add(Me.Label11)
        Me.Panel6.Location = New System.Drawing.Point(208, 36)
        Me.Panel6.Name = "Panel6"
        Me.Panel6.Size = New System.Drawing.Size(264, 205)
        Me.Panel6.TabIndex = 39
        '
        'Panel10
        '
        Me.Panel10.BackColor = System.Drawing.Color.LightSkyBlue
        Me.Panel10.Controls.Add(Me.TxtFaccia)
        Me.Panel10.Controls.Add(Me.Label15)
        Me.Panel10.Controls.Add(Me.BtnAnnullaFaccia)
        Me.Panel10.Controls.Add(Me.BtnRegFaccia)
        Me.Panel10.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.Panel10.Location = New System.Drawing.Point(0, 128)
        Me.Panel10.Name = "Panel10"
        Me.Panel10.Size = New System.Drawing.Size(262, 50)
        Me.Panel10.TabIndex = 39
        Me.Panel10.Visible = False
        '
        'TxtFaccia
        '
        Me.TxtFaccia.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.TxtFaccia.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.TxtFaccia.Location = New System.Drawing.Point(44, 3)
        Me.TxtFaccia.Name = "TxtFaccia"
        Me.TxtFaccia.Size = New System.Drawing.Size(199, 23)
        Me.TxtFaccia.TabIndex = 4
        Me.TxtFaccia.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Label15
        '
        Me.Label15.AutoSize = True
        Me.Label15.ForeColor = System.Drawing.Color.Blue
        Me.Label15.Location = New System.Drawing.Point(10, 6)
        Me.Label15.Name = "Label15"
        Me.Label15.Size = New System.Drawing.Size(13, 15)
        Me.Label15.TabIndex = 32
        Me.Label15.Text = "0"
        '
        'BtnAnnullaFaccia
        '
        Me.BtnAnnullaFaccia.BackColor = System.Drawing.SystemColors.Control
        Me.BtnAnnullaFaccia.Location = New System.Drawing.Point(151, 24)
        Me.BtnAnnullaFaccia.Name = "BtnAnnullaFaccia"
        Me.BtnAnnullaFaccia.Size = New System.Drawing.Size(93, 23)
        Me.BtnAnnullaFaccia.TabIndex = 31
        Me.BtnAnnullaFaccia.Text = "Chiudi"
        Me.BtnAnnullaFaccia.UseVisualStyleBackColor = False
        '
        'BtnRegFaccia
        '
        Me.BtnRegFaccia.BackColor = System.Drawing.SystemColors.Control
        Me.BtnRegFaccia.Location = New System.Drawing.Point(43, 24)
        Me.BtnRegFaccia.Name = "BtnRegFaccia"
        Me.BtnRegFaccia.Size = New System.Drawing.Size(102, 23)
        Me.BtnRegFaccia.TabIndex = 30
        Me.BtnRegFaccia.Text = "Aggiungi"
        Me.BtnRegFaccia.UseVisualStyleBackColor = False
        '
        'TSfacce
        '
        Me.TSfacce.BackColor = System.Drawing.Color.Transparent
        Me.TSfacce.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.TSfacce.Font = New System.Drawing.Font("Segoe UI", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TSfacce.GripMargin = New System.Windows.Forms.Padding(0)
        Me.TSfacce.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.TSaddFaccia, Me.TSmodFaccia, Me.TSdelFaccia})
        Me.TSfacce.Location = New System.Drawing.Point(0, 178)
        Me.TSfacce.Name = "TSfacce"
        Me.TSfacce.Padding = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.TSfacce.RenderMode = System.Windows.Forms.ToolStripRenderMode.System
        Me.TSfacce.Size = New System.Drawing.Size(262, 25)
        Me.TSfacce.TabIndex = 38
        '
        'TSaddFaccia
        '
        Me.TSaddFaccia.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.TSaddFaccia.Image = My.Resources.Resources.Polilinea
        Me.TSaddFaccia.ImageTransparentColor = System.Drawing.Color.Transparent
        Me.TSaddFaccia.Margin = New System.Windows.Forms.Padding(0)
        Me.TSaddFaccia.Name = "TSaddFaccia"
        Me.TSaddFaccia.Size = New System.Drawing.Size(23, 25)
        Me.TSaddFaccia.Text = "Aggiungi"
        Me.TSaddFaccia.ToolTipText = "Aggiungi Faccia"
        '
        'TSmodFaccia
        '
        Me.TSmodFaccia.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.TSmodFaccia.Image = My.Resources.Resources.PolilineaMod
        Me.TSmodFaccia.ImageTransparentColor = System.Drawing.Color.Transparent
        Me.TSmodFaccia.Margin = New System.Windows.Forms.Padding(0)
        Me.TSmodFaccia.Name = "TSmodFaccia"
        Me.TSmodFaccia.Size = New System.Drawing.Size(23, 25)
        Me.TSmodFaccia.Text = "Modifica"
        Me.TSmodFaccia.ToolTipText = "Modifica"
        '
        'TSdelFaccia
        '
        Me.TSdelFaccia.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.TSdelFaccia.Image = My.Resources.Resources.PolilineaDel
        Me.TSdelFaccia.ImageTransparentColor = System.Drawing.Color.Transparent
        Me.TSdelFaccia.Margin = New System.Windows.Forms.Padding(0)
        Me.TSdelFaccia.Name = "TSdelFaccia"
        Me.TSdelFaccia.Size = New System.Drawing.Size(23, 25)
        Me.TSdelFaccia.Text = "Rimuovi"
        Me.TSdelFaccia.ToolTipText = "Rimuovi"
        '
        'Label11
        '
        Me.Label11.AutoSize = True
        Me.Label11.Dock = System.Windows.Forms.DockStyle.Top
        Me.Label11.Location = New System.Drawing.Point(0, 0)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(35, 21)
        Me.Label11.TabIndex = 37
        Me.Label11.Text = "Facce"
        Me.Label11.UseCompatibleTextRendering = True
        '
        'PicOggetto
        '
        Me.PicOggetto.BackColor = System.Drawing.Color.White
        Me.PicOggetto.BackgroundImage = My.Resources.Resources.IconaLarge
        Me.PicOggetto.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.PicOggetto.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.PicOggetto.Cursor = System.Windows.Forms.Cursors.Cross
        Me.PicOggetto.Location = New System.Drawing.Point(480, 11)
        Me.PicOggetto.Name = "PicOggetto"
        Me.PicOggetto.Size = New System.Drawing.Size(230, 230)
        Me.PicOggetto.TabIndex = 43
        Me.PicOggetto.TabStop = False
        '
        'Panel7
        '
        Me.Panel7.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel7.Controls.Add(Me.PictureBox4)
        Me.Panel7.Controls.Add(Me.PictureBox3)
        Me.Panel7.Controls.Add(Me.Label12)
        Me.Panel7.Controls.Add(Me.TxtGamma)
        Me.Panel7.Controls.Add(Me.PictureBox2)
        Me.Panel7.Controls.Add(Me.Label13)
        Me.Panel7.Controls.Add(Me.TxtBeta)
        Me.Panel7.Controls.Add(Me.Label18)
        Me.Panel7.Controls.Add(Me.TxtAlfa)
        Me.Panel7.Controls.Add(Me.Label14)
        Me.Panel7.Location = New System.Drawing.Point(7, 247)
        Me.Panel7.Name = "Panel7"
        Me.Panel7.Size = New System.Drawing.Size(106, 108)
        Me.Panel7.TabIndex = 44
        '
        'PictureBox4
        '
        Me.PictureBox4.BackgroundImage = My.Resources.Resources.ruotaZ
        Me.PictureBox4.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Zoom
        Me.PictureBox4.Location = New System.Drawing.Point(6, 75)
        Me.PictureBox4.Name = "PictureBox4"
        Me.PictureBox4.Size = New System.Drawing.Size(20, 20)
        Me.PictureBox4.TabIndex = 25
        Me.PictureBox4.TabStop = False
        '
        'PictureBox3
        '
        Me.PictureBox3.BackgroundImage = My.Resources.Resources.ruotaY
        Me.PictureBox3.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Zoom
        Me.PictureBox3.Location = New System.Drawing.Point(6, 51)
        Me.PictureBox3.Name = "PictureBox3"
        Me.PictureBox3.Size = New System.Drawing.Size(20, 20)
        Me.PictureBox3.TabIndex = 24
        Me.PictureBox3.TabStop = False
        '
        'Label12
        '
        Me.Label12.AutoSize = True
        Me.Label12.Font = New System.Drawing.Font("Symbol", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(2, Byte))
        Me.Label12.Location = New System.Drawing.Point(31, 78)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(12, 15)
        Me.Label12.TabIndex = 23
        Me.Label12.Text = "g"
        '
        'TxtGamma
        '
        Me.TxtGamma.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.TxtGamma.Location = New System.Drawing.Point(45, 75)
        Me.TxtGamma.Name = "TxtGamma"
        Me.TxtGamma.Size = New System.Drawing.Size(54, 23)
        Me.TxtGamma.TabIndex = 22
        Me.TxtGamma.Text = "0"
        Me.TxtGamma.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'PictureBox2
        '
        Me.PictureBox2.BackgroundImage = My.Resources.Resources.ruotaX
        Me.PictureBox2.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Zoom
        Me.PictureBox2.Location = New System.Drawing.Point(6, 27)
        Me.PictureBox2.Name = "PictureBox2"
        Me.PictureBox2.Size = New System.Drawing.Size(20, 20)
        Me.PictureBox2.TabIndex = 21
        Me.PictureBox2.TabStop = False
        '
        'Label13
        '
        Me.Label13.AutoSize = True
        Me.Label13.Font = New System.Drawing.Font("Symbol", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(2, Byte))
        Me.Label13.Location = New System.Drawing.Point(31, 54)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(14, 15)
        Me.Label13.TabIndex = 7
        Me.Label13.Text = "b"
        '
        'TxtBeta
        '
        Me.TxtBeta.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.TxtBeta.Location = New System.Drawing.Point(45, 51)
        Me.TxtBeta.Name = "TxtBeta"
        Me.TxtBeta.Size = New System.Drawing.Size(54, 23)
        Me.TxtBeta.TabIndex = 6
        Me.TxtBeta.Text = "0"
        Me.TxtBeta.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Label18
        '
        Me.Label18.AutoSize = True
        Me.Label18.ForeColor = System.Drawing.Color.Blue
        Me.Label18.Location = New System.Drawing.Point(0, 7)
        Me.Label18.Name = "Label18"
        Me.Label18.Size = New System.Drawing.Size(97, 15)
        Me.Label18.TabIndex = 2
        Me.Label18.Text = "Angoli rotazione "
        '
        'TxtAlfa
        '
        Me.TxtAlfa.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.TxtAlfa.Location = New System.Drawing.Point(45, 27)
        Me.TxtAlfa.Name = "TxtAlfa"
        Me.TxtAlfa.Size = New System.Drawing.Size(54, 23)
        Me.TxtAlfa.TabIndex = 4
        Me.TxtAlfa.Text = "0"
        Me.TxtAlfa.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Label14
        '
        Me.Label14.AutoSize = True
        Me.Label14.Font = New System.Drawing.Font("Symbol", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(2, Byte))
        Me.Label14.Location = New System.Drawing.Point(31, 29)
        Me.Label14.Name = "Label14"
        Me.Label14.Size = New System.Drawing.Size(15, 15)
        Me.Label14.TabIndex = 3
        Me.Label14.Text = "a"
        '
        'Panel11
        '
        Me.Panel11.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel11.Controls.Add(Me.BtnAnnulla)
        Me.Panel11.Controls.Add(Me.BtnRegistra)
        Me.Panel11.Location = New System.Drawing.Point(480, 247)
        Me.Panel11.Name = "Panel11"
        Me.Panel11.Size = New System.Drawing.Size(230, 108)
        Me.Panel11.TabIndex = 45
        '
        'BtnAnnulla
        '
        Me.BtnAnnulla.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.BtnAnnulla.Location = New System.Drawing.Point(49, 57)
        Me.BtnAnnulla.Name = "BtnAnnulla"
        Me.BtnAnnulla.Size = New System.Drawing.Size(143, 23)
        Me.BtnAnnulla.TabIndex = 1
        Me.BtnAnnulla.Text = "Esci"
        Me.BtnAnnulla.UseVisualStyleBackColor = True
        '
        'BtnRegistra
        '
        Me.BtnRegistra.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.BtnRegistra.Location = New System.Drawing.Point(49, 28)
        Me.BtnRegistra.Name = "BtnRegistra"
        Me.BtnRegistra.Size = New System.Drawing.Size(143, 23)
        Me.BtnRegistra.TabIndex = 0
        Me.BtnRegistra.Text = "Registra"
        Me.BtnRegistra.UseVisualStyleBackColor = True
        '
        'OpenFileDialog1
        '
        Me.OpenFileDialog1.FileName = "OpenFileDialog1"
        '
        'FrmPoliedro
        '
        Me.AcceptButton = Me.BtnRegistra
        Me.CancelButton = Me.BtnAnnulla
        Me.ClientSize = New System.Drawing.Size(716, 359)
        Me.Controls.Add(Me.PanelImmagine)
        Me.Controls.Add(Me.Panel11)
        Me.Controls.Add(Me.Panel7)
        Me.Controls.Add(Me.PicOggetto)
        Me.Controls.Add(Me.Panel6)
        Me.Controls.Add(Me.Panel3)
        Me.Controls.Add(Me.Panel1)
        Me.Controls.Add(Me.TxtDescr)
        Me.Controls.Add(Me.Label1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FrmPoliedro"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Poliedro"
        Me.Panel1.ResumeLayout(False)
        Me.Panel1.PerformLayout()
        Me.Panel2.ResumeLayout(False)
        Me.Panel2.PerformLayout()
        Me.ToolStrip2.ResumeLayout(False)
        Me.ToolStrip2.PerformLayout()
        Me.ToolStrip1.ResumeLayout(False)
        Me.ToolStrip1.PerformLayout()
        Me.PanelImmagine.ResumeLayout(False)
        Me.PanelImmagine.PerformLayout()
        Me.Panel3.ResumeLayout(False)
        Me.Panel3.PerformLayout()
        Me.Panel4.ResumeLayout(False)
        Me.Panel4.PerformLayout()
        Me.TSvertici.ResumeLayout(False)
        Me.TSvertici.PerformLayout()
        Me.Panel6.ResumeLayout(False)
        Me.Panel6.PerformLayout()
        Me.Panel10.ResumeLayout(False)
        Me.Panel10.PerformLayout()
        Me.TSfacce.ResumeLayout(False)
        Me.TSfacce.PerformLayout()
        CType(Me.PicOggetto, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Panel7.ResumeLayout(False)
        Me.Panel7.PerformLayout()
        CType(Me.PictureBox4, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PictureBox3, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PictureBox2, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Panel11.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Label1 As Label
    Friend WithEvents ListViewFacce As ListView
    Friend WithEvents ColIndici As ColumnHeader
    Friend WithEvents Panel1 As Panel
    Friend WithEvents Panel2 As Panel
    Friend WithEvents Label9 As Label
    Friend WithEvents ToolStrip2 As ToolStrip
    Friend WithEvents ToolStripButton5 As ToolStripButton
    Public WithEvents TxtCampituraOggetti As TextBox
    Friend WithEvents ToolStrip1 As ToolStrip
    Friend WithEvents ToolStripButton1 As ToolStripButton
    Friend WithEvents ToolStripButton2 As ToolStripButton
    Friend WithEvents ToolStripButton3 As ToolStripButton
    Friend WithEvents ToolStripButton4 As ToolStripButton
    Friend WithEvents Label8 As Label
    Friend WithEvents Label2 As Label
    Friend WithEvents Panel3 As Panel
    Friend WithEvents TSvertici As ToolStrip
    Friend WithEvents TSaddVertice As ToolStripButton
    Friend WithEvents TSModVertice As ToolStripButton
    Friend WithEvents TSdelVertice As ToolStripButton
    Friend WithEvents Label10 As Label
    Friend WithEvents ListViewVertici As ListView
    Friend WithEvents Indice As ColumnHeader
    Friend WithEvents X As ColumnHeader
    Friend WithEvents Y As ColumnHeader
    Friend WithEvents Z As ColumnHeader
    Friend WithEvents Panel6 As Panel
    Friend WithEvents TSfacce As ToolStrip
    Friend WithEvents TSaddFaccia As ToolStripButton
    Friend WithEvents TSmodFaccia As ToolStripButton
    Friend WithEvents TSdelFaccia As ToolStripButton
    Friend WithEvents Label11 As Label
    Friend WithEvents Nfaccia As ColumnHeader
    Friend WithEvents PicOggetto As PictureBox
    Friend WithEvents Panel7 As Panel
    Friend WithEvents PictureBox4 As PictureBox
    Friend WithEvents PictureBox3 As PictureBox
    Friend WithEvents Label12 As Label
    Friend WithEvents TxtGamma As TextBox
    Friend WithEvents PictureBox2 As PictureBox
    Friend WithEvents Label13 As Label
    Friend WithEvents TxtBeta As TextBox
    Friend WithEvents Label18 As Label
    Friend WithEvents TxtAlfa As TextBox
    Friend WithEvents Label14 As Label
    Friend WithEvents Panel11 As Panel
    Friend WithEvents BtnAnnulla As Button
    Friend WithEvents BtnRegistra As Button
    Friend WithEvents OpenFileDialog1 As OpenFileDialog
    Friend WithEvents Panel4 As Panel
    Friend WithEvents BtnAnnullaVertice As Button
    Friend WithEvents Label6 As Label
    Friend WithEvents BtnRegVertice As Button
    Friend WithEvents TxtX As TextBox
    Friend WithEvents TxtY As TextBox
    Friend WithEvents TxtZ As TextBox
    Friend WithEvents Panel10 As Panel
    Friend WithEvents Label15 As Label
    Friend WithEvents BtnAnnullaFaccia As Button
    Friend WithEvents BtnRegFaccia As Button
    Friend WithEvents TxtFaccia As TextBox
    Friend WithEvents PanelImmagine As Panel
    Friend WithEvents BtnApply As Button
    Friend WithEvents Label19 As Label
    Friend WithEvents TxtScalaYImg As TextBox
    Friend WithEvents Label20 As Label
    Friend WithEvents TxtScalaXImg As TextBox
    Friend WithEvents Label21 As Label
    Friend WithEvents Button6 As Button
    Friend WithEvents TxtFileImmagine As TextBox
    Friend WithEvents TextBox5 As TextBox
    Friend WithEvents CBtipoLin As ComboBox
    Friend WithEvents Label3 As Label
    Friend WithEvents Button3 As Button
    Friend WithEvents Label4 As Label
    Friend WithEvents Label5 As Label
    Friend WithEvents TxtAlfaImg As TextBox
    Friend WithEvents Label7 As Label
    Friend WithEvents CmbImageLayout As ComboBox
    Friend WithEvents Label16 As Label
End Class

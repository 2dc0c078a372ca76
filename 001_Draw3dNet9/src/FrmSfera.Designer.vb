<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class FrmSfera
    Inherits System.Windows.Forms.Form

    'Form esegue l'override del metodo Dispose per pulire l'elenco dei componenti.
    <System.Diagnostics.DebuggerNonUserCode()>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Richiesto da Progettazione Windows Form
    Private components As System.ComponentModel.IContainer

    'NOTA: la procedura che segue è richiesta da Progettazione Windows Form
    'Può essere modificata in Progettazione Windows Form.  
    'Non modificarla mediante l'editor del codice.
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FrmSfera))
        Button2 = New System.Windows.Forms.Button()
        Button1 = New System.Windows.Forms.Button()
        Panel4 = New System.Windows.Forms.Panel()
        Panel7 = New System.Windows.Forms.Panel()
        Label1 = New System.Windows.Forms.Label()
        ToolStrip3 = New System.Windows.Forms.ToolStrip()
        ToolStripButton6 = New System.Windows.Forms.ToolStripButton()
        Panel5 = New System.Windows.Forms.Panel()
        Label9 = New System.Windows.Forms.Label()
        ToolStrip2 = New System.Windows.Forms.ToolStrip()
        ToolStripButton5 = New System.Windows.Forms.ToolStripButton()
        TxtCampituraOggetti = New System.Windows.Forms.TextBox()
        ToolStrip1 = New System.Windows.Forms.ToolStrip()
        ToolStripButton1 = New System.Windows.Forms.ToolStripButton()
        ToolStripButton2 = New System.Windows.Forms.ToolStripButton()
        ToolStripButton3 = New System.Windows.Forms.ToolStripButton()
        ToolStripButton4 = New System.Windows.Forms.ToolStripButton()
        Label8 = New System.Windows.Forms.Label()
        Button3 = New System.Windows.Forms.Button()
        Label14 = New System.Windows.Forms.Label()
        Panel1 = New System.Windows.Forms.Panel()
        TextBox4 = New System.Windows.Forms.TextBox()
        Label7 = New System.Windows.Forms.Label()
        Label6 = New System.Windows.Forms.Label()
        TextBox3 = New System.Windows.Forms.TextBox()
        Label5 = New System.Windows.Forms.Label()
        TextBox2 = New System.Windows.Forms.TextBox()
        Label4 = New System.Windows.Forms.Label()
        Label2 = New System.Windows.Forms.Label()
        TextBox1 = New System.Windows.Forms.TextBox()
        Label3 = New System.Windows.Forms.Label()
        PicSfera = New System.Windows.Forms.PictureBox()
        OpenFileDialog1 = New System.Windows.Forms.OpenFileDialog()
        ColorDialog1 = New System.Windows.Forms.ColorDialog()
        PanelImmagine = New System.Windows.Forms.Panel()
        TxtAlfaImg = New System.Windows.Forms.TextBox()
        Label10 = New System.Windows.Forms.Label()
        BtnApply = New System.Windows.Forms.Button()
        Label19 = New System.Windows.Forms.Label()
        TxtScalaYImg = New System.Windows.Forms.TextBox()
        Label20 = New System.Windows.Forms.Label()
        TxtScalaXImg = New System.Windows.Forms.TextBox()
        Label21 = New System.Windows.Forms.Label()
        Button6 = New System.Windows.Forms.Button()
        TxtFileImmagine = New System.Windows.Forms.TextBox()
        lblMsgInvisibile = New System.Windows.Forms.Label()
        CmbImageLayout = New System.Windows.Forms.ComboBox()
        Label16 = New System.Windows.Forms.Label()
        Panel4.SuspendLayout()
        Panel7.SuspendLayout()
        ToolStrip3.SuspendLayout()
        Panel5.SuspendLayout()
        ToolStrip2.SuspendLayout()
        ToolStrip1.SuspendLayout()
        Panel1.SuspendLayout()
        CType(PicSfera, ComponentModel.ISupportInitialize).BeginInit()
        PanelImmagine.SuspendLayout()
        SuspendLayout()
        ' 
        ' Button2
        ' 
        Button2.DialogResult = DialogResult.Cancel
        Button2.ImageAlign = ContentAlignment.MiddleLeft
        Button2.Location = New Point(206, 105)
        Button2.Margin = New Padding(4, 3, 4, 3)
        Button2.Name = "Button2"
        Button2.Padding = New Padding(2)
        Button2.Size = New Size(112, 29)
        Button2.TabIndex = 1
        Button2.Text = "Esci"
        Button2.UseVisualStyleBackColor = True
        ' 
        ' Button1
        ' 
        Button1.DialogResult = DialogResult.OK
        Button1.ImageAlign = ContentAlignment.MiddleLeft
        Button1.Location = New Point(78, 105)
        Button1.Margin = New Padding(4, 3, 4, 3)
        Button1.Name = "Button1"
        Button1.Padding = New Padding(2)
        Button1.Size = New Size(112, 29)
        Button1.TabIndex = 0
        Button1.Text = "Registra"
        Button1.UseVisualStyleBackColor = True
        ' 
        ' Panel4
        ' 
        Panel4.BorderStyle = BorderStyle.FixedSingle
        Panel4.Controls.Add(Panel7)
        Panel4.Controls.Add(Panel5)
        Panel4.Controls.Add(Button2)
        Panel4.Controls.Add(TxtCampituraOggetti)
        Panel4.Controls.Add(Button1)
        Panel4.Controls.Add(ToolStrip1)
        Panel4.Controls.Add(Label8)
        Panel4.Location = New Point(14, 225)
        Panel4.Margin = New Padding(4, 3, 4, 3)
        Panel4.Name = "Panel4"
        Panel4.Size = New Size(392, 140)
        Panel4.TabIndex = 14
        ' 
        ' Panel7
        ' 
        Panel7.Controls.Add(Label1)
        Panel7.Controls.Add(ToolStrip3)
        Panel7.Location = New Point(6, 45)
        Panel7.Margin = New Padding(4, 3, 4, 3)
        Panel7.Name = "Panel7"
        Panel7.Size = New Size(380, 29)
        Panel7.TabIndex = 19
        ' 
        ' Label1
        ' 
        Label1.AutoSize = True
        Label1.ForeColor = Color.Black
        Label1.Location = New Point(31, 5)
        Label1.Margin = New Padding(4, 0, 4, 0)
        Label1.Name = "Label1"
        Label1.Size = New Size(162, 21)
        Label1.TabIndex = 19
        Label1.Text = "Disegna Linee di Costruzione"
        Label1.UseCompatibleTextRendering = True
        ' 
        ' ToolStrip3
        ' 
        ToolStrip3.BackColor = Color.Transparent
        ToolStrip3.Dock = DockStyle.None
        ToolStrip3.GripStyle = ToolStripGripStyle.Hidden
        ToolStrip3.Items.AddRange(New ToolStripItem() {ToolStripButton6})
        ToolStrip3.Location = New Point(2, 0)
        ToolStrip3.Name = "ToolStrip3"
        ToolStrip3.Size = New Size(27, 25)
        ToolStrip3.TabIndex = 14
        ToolStrip3.Text = "ToolStrip7"
        ' 
        ' ToolStripButton6
        ' 
        ToolStripButton6.BackColor = SystemColors.Control
        ToolStripButton6.DisplayStyle = ToolStripItemDisplayStyle.Image
        ToolStripButton6.Image = My.Resources.Resources.Sfera1
        ToolStripButton6.ImageTransparentColor = Color.Transparent
        ToolStripButton6.Margin = New Padding(0, 1, 1, 2)
        ToolStripButton6.Name = "ToolStripButton6"
        ToolStripButton6.Size = New Size(23, 22)
        ' 
        ' Panel5
        ' 
        Panel5.Controls.Add(Label9)
        Panel5.Controls.Add(ToolStrip2)
        Panel5.Location = New Point(6, 73)
        Panel5.Margin = New Padding(4, 3, 4, 3)
        Panel5.Name = "Panel5"
        Panel5.Size = New Size(380, 29)
        Panel5.TabIndex = 17
        Panel5.Visible = False
        ' 
        ' Label9
        ' 
        Label9.AutoSize = True
        Label9.Location = New Point(31, 6)
        Label9.Margin = New Padding(4, 0, 4, 0)
        Label9.Name = "Label9"
        Label9.Size = New Size(143, 15)
        Label9.TabIndex = 15
        Label9.Text = "Disegna Facce non Visibili"
        ' 
        ' ToolStrip2
        ' 
        ToolStrip2.BackColor = Color.Transparent
        ToolStrip2.Dock = DockStyle.None
        ToolStrip2.GripStyle = ToolStripGripStyle.Hidden
        ToolStrip2.Items.AddRange(New ToolStripItem() {ToolStripButton5})
        ToolStrip2.Location = New Point(2, 0)
        ToolStrip2.Name = "ToolStrip2"
        ToolStrip2.Size = New Size(27, 25)
        ToolStrip2.TabIndex = 14
        ToolStrip2.Text = "ToolStrip7"
        ' 
        ' ToolStripButton5
        ' 
        ToolStripButton5.BackColor = SystemColors.Control
        ToolStripButton5.DisplayStyle = ToolStripItemDisplayStyle.Image
        ToolStripButton5.Image = My.Resources.Resources.Sfera31
        ToolStripButton5.ImageTransparentColor = Color.Transparent
        ToolStripButton5.Margin = New Padding(0, 1, 1, 2)
        ToolStripButton5.Name = "ToolStripButton5"
        ToolStripButton5.Size = New Size(23, 22)
        ' 
        ' TxtCampituraOggetti
        ' 
        TxtCampituraOggetti.BackColor = SystemColors.Control
        TxtCampituraOggetti.BorderStyle = BorderStyle.None
        TxtCampituraOggetti.Font = New Font("Microsoft Sans Serif", 8.25F, FontStyle.Italic, GraphicsUnit.Point, CByte(0))
        TxtCampituraOggetti.ForeColor = Color.RoyalBlue
        TxtCampituraOggetti.ImeMode = ImeMode.On
        TxtCampituraOggetti.Location = New Point(9, 28)
        TxtCampituraOggetti.Margin = New Padding(4, 3, 4, 3)
        TxtCampituraOggetti.Name = "TxtCampituraOggetti"
        TxtCampituraOggetti.Size = New Size(302, 13)
        TxtCampituraOggetti.TabIndex = 15
        TxtCampituraOggetti.Text = "Opaco"
        ' 
        ' ToolStrip1
        ' 
        ToolStrip1.BackColor = Color.Transparent
        ToolStrip1.Dock = DockStyle.None
        ToolStrip1.GripStyle = ToolStripGripStyle.Hidden
        ToolStrip1.Items.AddRange(New ToolStripItem() {ToolStripButton1, ToolStripButton2, ToolStripButton3, ToolStripButton4})
        ToolStrip1.Location = New Point(212, 0)
        ToolStrip1.Name = "ToolStrip1"
        ToolStrip1.Size = New Size(99, 25)
        ToolStrip1.TabIndex = 13
        ToolStrip1.Text = "ToolStrip7"
        ' 
        ' ToolStripButton1
        ' 
        ToolStripButton1.BackColor = SystemColors.Control
        ToolStripButton1.DisplayStyle = ToolStripItemDisplayStyle.Image
        ToolStripButton1.Image = My.Resources.Resources.Sfera2
        ToolStripButton1.ImageTransparentColor = Color.Transparent
        ToolStripButton1.Margin = New Padding(0, 1, 1, 2)
        ToolStripButton1.Name = "ToolStripButton1"
        ToolStripButton1.Size = New Size(23, 22)
        ToolStripButton1.Text = "Trasparente"
        ' 
        ' ToolStripButton2
        ' 
        ToolStripButton2.BackColor = SystemColors.Control
        ToolStripButton2.BackgroundImageLayout = ImageLayout.None
        ToolStripButton2.DisplayStyle = ToolStripItemDisplayStyle.Image
        ToolStripButton2.Image = My.Resources.Resources.Sfera1
        ToolStripButton2.ImageTransparentColor = Color.Transparent
        ToolStripButton2.Margin = New Padding(0, 1, 1, 2)
        ToolStripButton2.Name = "ToolStripButton2"
        ToolStripButton2.Size = New Size(23, 22)
        ToolStripButton2.Text = "SemiTrasparente"
        ToolStripButton2.ToolTipText = "SemiTrasparente"
        ' 
        ' ToolStripButton3
        ' 
        ToolStripButton3.BackColor = SystemColors.Control
        ToolStripButton3.BackgroundImageLayout = ImageLayout.None
        ToolStripButton3.Checked = True
        ToolStripButton3.CheckState = CheckState.Checked
        ToolStripButton3.DisplayStyle = ToolStripItemDisplayStyle.Image
        ToolStripButton3.Image = My.Resources.Resources.Sfera3
        ToolStripButton3.ImageTransparentColor = Color.Transparent
        ToolStripButton3.Margin = New Padding(0, 1, 1, 2)
        ToolStripButton3.Name = "ToolStripButton3"
        ToolStripButton3.Size = New Size(23, 22)
        ToolStripButton3.Text = "Opaco"
        ' 
        ' ToolStripButton4
        ' 
        ToolStripButton4.BackgroundImageLayout = ImageLayout.Zoom
        ToolStripButton4.DisplayStyle = ToolStripItemDisplayStyle.Image
        ToolStripButton4.Image = My.Resources.Resources.Paint
        ToolStripButton4.ImageTransparentColor = Color.Transparent
        ToolStripButton4.Margin = New Padding(0, 1, 1, 2)
        ToolStripButton4.Name = "ToolStripButton4"
        ToolStripButton4.Size = New Size(23, 22)
        ToolStripButton4.Text = "Immagine"
        ' 
        ' Label8
        ' 
        Label8.AutoSize = True
        Label8.Location = New Point(7, 7)
        Label8.Margin = New Padding(4, 0, 4, 0)
        Label8.Name = "Label8"
        Label8.Size = New Size(185, 21)
        Label8.TabIndex = 3
        Label8.Text = "Modalità di Visualizzazione Facce"
        Label8.UseCompatibleTextRendering = True
        ' 
        ' Button3
        ' 
        Button3.BackColor = Color.LightGray
        Button3.FlatStyle = FlatStyle.Flat
        Button3.Location = New Point(62, 152)
        Button3.Margin = New Padding(4, 3, 4, 3)
        Button3.Name = "Button3"
        Button3.Size = New Size(26, 21)
        Button3.TabIndex = 12
        Button3.UseVisualStyleBackColor = False
        ' 
        ' Label14
        ' 
        Label14.AutoSize = True
        Label14.ForeColor = Color.Blue
        Label14.Location = New Point(6, 155)
        Label14.Margin = New Padding(4, 0, 4, 0)
        Label14.Name = "Label14"
        Label14.Size = New Size(42, 15)
        Label14.TabIndex = 2
        Label14.Text = "Colore"
        ' 
        ' Panel1
        ' 
        Panel1.BorderStyle = BorderStyle.FixedSingle
        Panel1.Controls.Add(TextBox4)
        Panel1.Controls.Add(Label7)
        Panel1.Controls.Add(Button3)
        Panel1.Controls.Add(Label6)
        Panel1.Controls.Add(TextBox3)
        Panel1.Controls.Add(Label5)
        Panel1.Controls.Add(TextBox2)
        Panel1.Controls.Add(Label14)
        Panel1.Controls.Add(Label4)
        Panel1.Controls.Add(Label2)
        Panel1.Controls.Add(TextBox1)
        Panel1.Controls.Add(Label3)
        Panel1.Location = New Point(14, 14)
        Panel1.Margin = New Padding(4, 3, 4, 3)
        Panel1.Name = "Panel1"
        Panel1.Size = New Size(175, 207)
        Panel1.TabIndex = 11
        ' 
        ' TextBox4
        ' 
        TextBox4.BorderStyle = BorderStyle.FixedSingle
        TextBox4.Location = New Point(62, 122)
        TextBox4.Margin = New Padding(4, 3, 4, 3)
        TextBox4.Name = "TextBox4"
        TextBox4.Size = New Size(76, 23)
        TextBox4.TabIndex = 11
        TextBox4.TextAlign = HorizontalAlignment.Center
        ' 
        ' Label7
        ' 
        Label7.AutoSize = True
        Label7.Location = New Point(36, 126)
        Label7.Margin = New Padding(4, 0, 4, 0)
        Label7.Name = "Label7"
        Label7.Size = New Size(14, 15)
        Label7.TabIndex = 10
        Label7.Text = "R"
        ' 
        ' Label6
        ' 
        Label6.AutoSize = True
        Label6.ForeColor = Color.Blue
        Label6.Location = New Point(6, 102)
        Label6.Margin = New Padding(4, 0, 4, 0)
        Label6.Name = "Label6"
        Label6.Size = New Size(44, 15)
        Label6.TabIndex = 9
        Label6.Text = "Raggio"
        ' 
        ' TextBox3
        ' 
        TextBox3.BorderStyle = BorderStyle.FixedSingle
        TextBox3.Location = New Point(62, 73)
        TextBox3.Margin = New Padding(4, 3, 4, 3)
        TextBox3.Name = "TextBox3"
        TextBox3.Size = New Size(76, 23)
        TextBox3.TabIndex = 8
        TextBox3.Text = "0"
        TextBox3.TextAlign = HorizontalAlignment.Center
        ' 
        ' Label5
        ' 
        Label5.AutoSize = True
        Label5.Location = New Point(36, 76)
        Label5.Margin = New Padding(4, 0, 4, 0)
        Label5.Name = "Label5"
        Label5.Size = New Size(21, 15)
        Label5.TabIndex = 7
        Label5.Text = "Zo"
        ' 
        ' TextBox2
        ' 
        TextBox2.BorderStyle = BorderStyle.FixedSingle
        TextBox2.Location = New Point(62, 48)
        TextBox2.Margin = New Padding(4, 3, 4, 3)
        TextBox2.Name = "TextBox2"
        TextBox2.Size = New Size(76, 23)
        TextBox2.TabIndex = 6
        TextBox2.Text = "0"
        TextBox2.TextAlign = HorizontalAlignment.Center
        ' 
        ' Label4
        ' 
        Label4.AutoSize = True
        Label4.Location = New Point(36, 52)
        Label4.Margin = New Padding(4, 0, 4, 0)
        Label4.Name = "Label4"
        Label4.Size = New Size(20, 15)
        Label4.TabIndex = 5
        Label4.Text = "Yo"
        ' 
        ' Label2
        ' 
        Label2.AutoSize = True
        Label2.ForeColor = Color.Blue
        Label2.Location = New Point(-1, 3)
        Label2.Margin = New Padding(4, 0, 4, 0)
        Label2.Name = "Label2"
        Label2.Size = New Size(125, 15)
        Label2.TabIndex = 2
        Label2.Text = "Posizione Centro Sfera"
        ' 
        ' TextBox1
        ' 
        TextBox1.BorderStyle = BorderStyle.FixedSingle
        TextBox1.Location = New Point(62, 24)
        TextBox1.Margin = New Padding(4, 3, 4, 3)
        TextBox1.Name = "TextBox1"
        TextBox1.Size = New Size(76, 23)
        TextBox1.TabIndex = 4
        TextBox1.Text = "0"
        TextBox1.TextAlign = HorizontalAlignment.Center
        ' 
        ' Label3
        ' 
        Label3.AutoSize = True
        Label3.Location = New Point(36, 28)
        Label3.Margin = New Padding(4, 0, 4, 0)
        Label3.Name = "Label3"
        Label3.Size = New Size(21, 15)
        Label3.TabIndex = 3
        Label3.Text = "Xo"
        ' 
        ' PicSfera
        ' 
        PicSfera.Anchor = AnchorStyles.Top Or AnchorStyles.Bottom
        PicSfera.BackColor = Color.White
        PicSfera.BackgroundImage = My.Resources.Resources.IconaLarge
        PicSfera.BackgroundImageLayout = ImageLayout.Zoom
        PicSfera.BorderStyle = BorderStyle.FixedSingle
        PicSfera.Cursor = Cursors.Cross
        PicSfera.Location = New Point(196, 14)
        PicSfera.Margin = New Padding(4, 3, 4, 3)
        PicSfera.Name = "PicSfera"
        PicSfera.Size = New Size(210, 207)
        PicSfera.TabIndex = 17
        PicSfera.TabStop = False
        ' 
        ' OpenFileDialog1
        ' 
        OpenFileDialog1.FileName = "OpenFileDialog1"
        ' 
        ' PanelImmagine
        ' 
        PanelImmagine.BackColor = Color.White
        PanelImmagine.BorderStyle = BorderStyle.FixedSingle
        PanelImmagine.Controls.Add(CmbImageLayout)
        PanelImmagine.Controls.Add(Label16)
        PanelImmagine.Controls.Add(TxtAlfaImg)
        PanelImmagine.Controls.Add(Label10)
        PanelImmagine.Controls.Add(BtnApply)
        PanelImmagine.Controls.Add(Label19)
        PanelImmagine.Controls.Add(TxtScalaYImg)
        PanelImmagine.Controls.Add(Label20)
        PanelImmagine.Controls.Add(TxtScalaXImg)
        PanelImmagine.Controls.Add(Label21)
        PanelImmagine.Controls.Add(Button6)
        PanelImmagine.Controls.Add(TxtFileImmagine)
        PanelImmagine.Location = New Point(9, 91)
        PanelImmagine.Margin = New Padding(4, 3, 4, 3)
        PanelImmagine.Name = "PanelImmagine"
        PanelImmagine.Size = New Size(392, 140)
        PanelImmagine.TabIndex = 18
        PanelImmagine.Visible = False
        ' 
        ' TxtAlfaImg
        ' 
        TxtAlfaImg.BorderStyle = BorderStyle.FixedSingle
        TxtAlfaImg.Location = New Point(231, 79)
        TxtAlfaImg.Margin = New Padding(4, 3, 4, 3)
        TxtAlfaImg.Name = "TxtAlfaImg"
        TxtAlfaImg.Size = New Size(45, 23)
        TxtAlfaImg.TabIndex = 36
        TxtAlfaImg.Text = "0"
        TxtAlfaImg.TextAlign = HorizontalAlignment.Center
        ' 
        ' Label10
        ' 
        Label10.AutoSize = True
        Label10.Location = New Point(180, 83)
        Label10.Margin = New Padding(4, 0, 4, 0)
        Label10.Name = "Label10"
        Label10.Size = New Size(53, 15)
        Label10.TabIndex = 35
        Label10.Text = "a° Trama"
        ' 
        ' BtnApply
        ' 
        BtnApply.Location = New Point(274, 78)
        BtnApply.Margin = New Padding(4, 3, 4, 3)
        BtnApply.Name = "BtnApply"
        BtnApply.Size = New Size(103, 24)
        BtnApply.TabIndex = 32
        BtnApply.Text = "Apply"
        BtnApply.UseVisualStyleBackColor = True
        ' 
        ' Label19
        ' 
        Label19.AutoSize = True
        Label19.Location = New Point(6, 17)
        Label19.Margin = New Padding(4, 0, 4, 0)
        Label19.Name = "Label19"
        Label19.Size = New Size(81, 21)
        Label19.TabIndex = 31
        Label19.Text = "File Immagine"
        Label19.UseCompatibleTextRendering = True
        ' 
        ' TxtScalaYImg
        ' 
        TxtScalaYImg.BorderStyle = BorderStyle.FixedSingle
        TxtScalaYImg.Location = New Point(122, 78)
        TxtScalaYImg.Margin = New Padding(4, 3, 4, 3)
        TxtScalaYImg.Name = "TxtScalaYImg"
        TxtScalaYImg.Size = New Size(45, 23)
        TxtScalaYImg.TabIndex = 30
        TxtScalaYImg.Text = "1,00"
        TxtScalaYImg.TextAlign = HorizontalAlignment.Center
        ' 
        ' Label20
        ' 
        Label20.AutoSize = True
        Label20.Location = New Point(9, 80)
        Label20.Margin = New Padding(4, 0, 4, 0)
        Label20.Name = "Label20"
        Label20.Size = New Size(81, 15)
        Label20.TabIndex = 29
        Label20.Text = "Scala Verticale"
        ' 
        ' TxtScalaXImg
        ' 
        TxtScalaXImg.BorderStyle = BorderStyle.FixedSingle
        TxtScalaXImg.Location = New Point(122, 47)
        TxtScalaXImg.Margin = New Padding(4, 3, 4, 3)
        TxtScalaXImg.Name = "TxtScalaXImg"
        TxtScalaXImg.Size = New Size(45, 23)
        TxtScalaXImg.TabIndex = 28
        TxtScalaXImg.Text = "1,00"
        TxtScalaXImg.TextAlign = HorizontalAlignment.Center
        ' 
        ' Label21
        ' 
        Label21.AutoSize = True
        Label21.Location = New Point(6, 51)
        Label21.Margin = New Padding(4, 0, 4, 0)
        Label21.Name = "Label21"
        Label21.Size = New Size(96, 15)
        Label21.TabIndex = 27
        Label21.Text = "Scala Orizzontale"
        ' 
        ' Button6
        ' 
        Button6.BackgroundImage = My.Resources.Resources.Apri
        Button6.BackgroundImageLayout = ImageLayout.Zoom
        Button6.FlatAppearance.BorderSize = 0
        Button6.FlatStyle = FlatStyle.Flat
        Button6.Location = New Point(97, 13)
        Button6.Margin = New Padding(4, 3, 4, 3)
        Button6.Name = "Button6"
        Button6.Size = New Size(23, 23)
        Button6.TabIndex = 26
        Button6.UseVisualStyleBackColor = True
        ' 
        ' TxtFileImmagine
        ' 
        TxtFileImmagine.BackColor = Color.WhiteSmoke
        TxtFileImmagine.BorderStyle = BorderStyle.FixedSingle
        TxtFileImmagine.Location = New Point(122, 14)
        TxtFileImmagine.Margin = New Padding(4, 3, 4, 3)
        TxtFileImmagine.Name = "TxtFileImmagine"
        TxtFileImmagine.ReadOnly = True
        TxtFileImmagine.Size = New Size(254, 23)
        TxtFileImmagine.TabIndex = 25
        ' 
        ' lblMsgInvisibile
        ' 
        lblMsgInvisibile.BackColor = Color.Aquamarine
        lblMsgInvisibile.ForeColor = Color.Black
        lblMsgInvisibile.Location = New Point(227, 257)
        lblMsgInvisibile.Margin = New Padding(4, 0, 4, 0)
        lblMsgInvisibile.Name = "lblMsgInvisibile"
        lblMsgInvisibile.Size = New Size(174, 74)
        lblMsgInvisibile.TabIndex = 20
        lblMsgInvisibile.Text = "SFERA INVISIBILE" & vbCrLf & "Se Campitura ""Trasparente"" e non Disegni Linee di Costruzione" & vbCrLf
        lblMsgInvisibile.Visible = False
        ' 
        ' CmbImageLayout
        ' 
        CmbImageLayout.DropDownStyle = ComboBoxStyle.DropDownList
        CmbImageLayout.FormattingEnabled = True
        CmbImageLayout.Items.AddRange(New Object() {"Nessuna", "Ripeti", "Ripeti Specchiando", "Stira"})
        CmbImageLayout.Location = New Point(274, 47)
        CmbImageLayout.Name = "CmbImageLayout"
        CmbImageLayout.Size = New Size(102, 23)
        CmbImageLayout.TabIndex = 46
        ' 
        ' Label16
        ' 
        Label16.AutoSize = True
        Label16.ForeColor = Color.Black
        Label16.Location = New Point(180, 50)
        Label16.Margin = New Padding(4, 0, 4, 0)
        Label16.Name = "Label16"
        Label16.Size = New Size(78, 21)
        Label16.TabIndex = 45
        Label16.Text = "Image Layout"
        Label16.UseCompatibleTextRendering = True
        ' 
        ' FrmSfera
        ' 
        AcceptButton = Button1
        AutoScaleDimensions = New SizeF(7F, 15F)
        AutoScaleMode = AutoScaleMode.Font
        CancelButton = Button2
        ClientSize = New Size(420, 380)
        Controls.Add(lblMsgInvisibile)
        Controls.Add(PanelImmagine)
        Controls.Add(PicSfera)
        Controls.Add(Panel4)
        Controls.Add(Panel1)
        FormBorderStyle = FormBorderStyle.FixedDialog
        Icon = CType(resources.GetObject("$this.Icon"), Icon)
        Margin = New Padding(4, 3, 4, 3)
        MaximizeBox = False
        MinimizeBox = False
        Name = "FrmSfera"
        StartPosition = FormStartPosition.CenterScreen
        Text = "Sfera"
        Panel4.ResumeLayout(False)
        Panel4.PerformLayout()
        Panel7.ResumeLayout(False)
        Panel7.PerformLayout()
        ToolStrip3.ResumeLayout(False)
        ToolStrip3.PerformLayout()
        Panel5.ResumeLayout(False)
        Panel5.PerformLayout()
        ToolStrip2.ResumeLayout(False)
        ToolStrip2.PerformLayout()
        ToolStrip1.ResumeLayout(False)
        ToolStrip1.PerformLayout()
        Panel1.ResumeLayout(False)
        Panel1.PerformLayout()
        CType(PicSfera, ComponentModel.ISupportInitialize).EndInit()
        PanelImmagine.ResumeLayout(False)
        PanelImmagine.PerformLayout()
        ResumeLayout(False)
    End Sub

    Friend WithEvents Button2 As Button
    Friend WithEvents Button1 As Button
    Friend WithEvents Panel4 As Panel
    Public WithEvents TxtCampituraOggetti As TextBox
    Friend WithEvents ToolStrip1 As ToolStrip
    Friend WithEvents ToolStripButton1 As ToolStripButton
    Friend WithEvents ToolStripButton2 As ToolStripButton
    Friend WithEvents ToolStripButton3 As ToolStripButton
    Friend WithEvents ToolStripButton4 As ToolStripButton
    Friend WithEvents Label8 As Label
    Friend WithEvents Button3 As Button
    Friend WithEvents Label14 As Label
    Friend WithEvents Panel1 As Panel
    Friend WithEvents TextBox4 As TextBox
    Friend WithEvents Label7 As Label
    Friend WithEvents Label6 As Label
    Friend WithEvents TextBox3 As TextBox
    Friend WithEvents Label5 As Label
    Friend WithEvents TextBox2 As TextBox
    Friend WithEvents Label4 As Label
    Friend WithEvents Label2 As Label
    Friend WithEvents TextBox1 As TextBox
    Friend WithEvents Label3 As Label
    Friend WithEvents PicSfera As PictureBox
    Friend WithEvents OpenFileDialog1 As OpenFileDialog
    Friend WithEvents ColorDialog1 As ColorDialog
    Friend WithEvents Panel5 As Panel
    Friend WithEvents Label9 As Label
    Friend WithEvents ToolStrip2 As ToolStrip
    Friend WithEvents ToolStripButton5 As ToolStripButton
    Friend WithEvents Panel7 As Panel
    Friend WithEvents Label1 As Label
    Friend WithEvents ToolStrip3 As ToolStrip
    Friend WithEvents ToolStripButton6 As ToolStripButton
    Friend WithEvents PanelImmagine As Panel
    Friend WithEvents BtnApply As Button
    Friend WithEvents Label19 As Label
    Friend WithEvents TxtScalaYImg As TextBox
    Friend WithEvents Label20 As Label
    Friend WithEvents TxtScalaXImg As TextBox
    Friend WithEvents Label21 As Label
    Friend WithEvents Button6 As Button
    Friend WithEvents TxtFileImmagine As TextBox
    Friend WithEvents lblMsgInvisibile As Label
    Friend WithEvents TxtAlfaImg As TextBox
    Friend WithEvents Label10 As Label
    Friend WithEvents CmbImageLayout As ComboBox
    Friend WithEvents Label16 As Label
End Class

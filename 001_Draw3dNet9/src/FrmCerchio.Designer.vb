<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FrmCerchio
    Inherits System.Windows.Forms.Form

    'Form esegue l'override del metodo Dispose per pulire l'elenco dei componenti.
    <System.Diagnostics.DebuggerNonUserCode()> _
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
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As ComponentModel.ComponentResourceManager = New ComponentModel.ComponentResourceManager(GetType(FrmCerchio))
        Me.PicCerchio = New PictureBox()
        Me.TxtCampituraOggetti = New TextBox()
        Me.Panel1 = New Panel()
        Me.PictureBox4 = New PictureBox()
        Me.TextBox4 = New TextBox()
        Me.Label7 = New Label()
        Me.Label10 = New Label()
        Me.PictureBox3 = New PictureBox()
        Me.Label6 = New Label()
        Me.TextBox8 = New TextBox()
        Me.Label11 = New Label()
        Me.TextBox7 = New TextBox()
        Me.PictureBox2 = New PictureBox()
        Me.Label18 = New Label()
        Me.TextBox6 = New TextBox()
        Me.Label12 = New Label()
        Me.TextBox3 = New TextBox()
        Me.Label5 = New Label()
        Me.TextBox2 = New TextBox()
        Me.Label4 = New Label()
        Me.Label2 = New Label()
        Me.TextBox1 = New TextBox()
        Me.Label3 = New Label()
        Me.TextBox5 = New TextBox()
        Me.Button4 = New Button()
        Me.CBtipoLin = New ComboBox()
        Me.Label1 = New Label()
        Me.ToolStrip1 = New ToolStrip()
        Me.ToolStripButton1 = New ToolStripButton()
        Me.ToolStripButton2 = New ToolStripButton()
        Me.ToolStripButton3 = New ToolStripButton()
        Me.ToolStripButton4 = New ToolStripButton()
        Me.Label8 = New Label()
        Me.Button3 = New Button()
        Me.Label14 = New Label()
        Me.Label9 = New Label()
        Me.Button2 = New Button()
        Me.Button1 = New Button()
        Me.ColorDialog1 = New ColorDialog()
        Me.OpenFileDialog1 = New OpenFileDialog()
        Me.Panel3 = New Panel()
        Me.Label13 = New Label()
        Me.PanelImmagine = New Panel()
        Me.CmbImageLayout = New ComboBox()
        Me.Label16 = New Label()
        Me.Label15 = New Label()
        Me.TxtAlfaImg = New TextBox()
        Me.BtnApply = New Button()
        Me.Label19 = New Label()
        Me.TxtScalaYImg = New TextBox()
        Me.Label20 = New Label()
        Me.TxtScalaXImg = New TextBox()
        Me.Label21 = New Label()
        Me.Button6 = New Button()
        Me.TxtFileImmagine = New TextBox()
        CType(Me.PicCerchio, ComponentModel.ISupportInitialize).BeginInit()
        Me.Panel1.SuspendLayout()
        CType(Me.PictureBox4, ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PictureBox3, ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PictureBox2, ComponentModel.ISupportInitialize).BeginInit()
        Me.ToolStrip1.SuspendLayout()
        Me.Panel3.SuspendLayout()
        Me.PanelImmagine.SuspendLayout()
        Me.SuspendLayout()
        '
        'PicCerchio
        '
        Me.PicCerchio.BackColor = Color.White
        Me.PicCerchio.BackgroundImage = My.Resources.Resources.IconaLarge
        Me.PicCerchio.BackgroundImageLayout = ImageLayout.Zoom
        Me.PicCerchio.BorderStyle = BorderStyle.FixedSingle
        Me.PicCerchio.Cursor = Cursors.Cross
        Me.PicCerchio.Location = New Point(173, 7)
        Me.PicCerchio.Margin = New Padding(4, 3, 4, 3)
        Me.PicCerchio.Name = "PicCerchio"
        Me.PicCerchio.Size = New Size(232, 239)
        Me.PicCerchio.TabIndex = 20
        Me.PicCerchio.TabStop = False
        '
        'TxtCampituraOggetti
        '
        Me.TxtCampituraOggetti.BackColor = SystemColors.Control
        Me.TxtCampituraOggetti.BorderStyle = BorderStyle.None
        Me.TxtCampituraOggetti.Font = New Font("Microsoft Sans Serif", 8.25F, FontStyle.Italic, GraphicsUnit.Point, CType(0, Byte))
        Me.TxtCampituraOggetti.ForeColor = Color.Black
        Me.TxtCampituraOggetti.ImeMode = ImeMode.On
        Me.TxtCampituraOggetti.Location = New Point(0, 63)
        Me.TxtCampituraOggetti.Margin = New Padding(4, 3, 4, 3)
        Me.TxtCampituraOggetti.Name = "TxtCampituraOggetti"
        Me.TxtCampituraOggetti.Size = New Size(391, 13)
        Me.TxtCampituraOggetti.TabIndex = 15
        Me.TxtCampituraOggetti.Text = "Opaco"
        '
        'Panel1
        '
        Me.Panel1.BorderStyle = BorderStyle.FixedSingle
        Me.Panel1.Controls.Add(Me.PictureBox4)
        Me.Panel1.Controls.Add(Me.TextBox4)
        Me.Panel1.Controls.Add(Me.Label7)
        Me.Panel1.Controls.Add(Me.Label10)
        Me.Panel1.Controls.Add(Me.PictureBox3)
        Me.Panel1.Controls.Add(Me.Label6)
        Me.Panel1.Controls.Add(Me.TextBox8)
        Me.Panel1.Controls.Add(Me.Label11)
        Me.Panel1.Controls.Add(Me.TextBox7)
        Me.Panel1.Controls.Add(Me.PictureBox2)
        Me.Panel1.Controls.Add(Me.Label18)
        Me.Panel1.Controls.Add(Me.TextBox6)
        Me.Panel1.Controls.Add(Me.Label12)
        Me.Panel1.Controls.Add(Me.TextBox3)
        Me.Panel1.Controls.Add(Me.Label5)
        Me.Panel1.Controls.Add(Me.TextBox2)
        Me.Panel1.Controls.Add(Me.Label4)
        Me.Panel1.Controls.Add(Me.Label2)
        Me.Panel1.Controls.Add(Me.TextBox1)
        Me.Panel1.Controls.Add(Me.Label3)
        Me.Panel1.Location = New Point(6, 7)
        Me.Panel1.Margin = New Padding(4, 3, 4, 3)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New Size(160, 239)
        Me.Panel1.TabIndex = 18
        '
        'PictureBox4
        '
        Me.PictureBox4.BackgroundImage = My.Resources.Resources.ruotaZ
        Me.PictureBox4.BackgroundImageLayout = ImageLayout.Zoom
        Me.PictureBox4.Location = New Point(9, 210)
        Me.PictureBox4.Margin = New Padding(4, 3, 4, 3)
        Me.PictureBox4.Name = "PictureBox4"
        Me.PictureBox4.Size = New Size(23, 23)
        Me.PictureBox4.TabIndex = 38
        Me.PictureBox4.TabStop = False
        '
        'TextBox4
        '
        Me.TextBox4.BorderStyle = BorderStyle.FixedSingle
        Me.TextBox4.Location = New Point(55, 115)
        Me.TextBox4.Margin = New Padding(4, 3, 4, 3)
        Me.TextBox4.Name = "TextBox4"
        Me.TextBox4.Size = New Size(67, 23)
        Me.TextBox4.TabIndex = 28
        Me.TextBox4.Text = "0"
        Me.TextBox4.TextAlign = HorizontalAlignment.Center
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Location = New Point(30, 118)
        Me.Label7.Margin = New Padding(4, 0, 4, 0)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New Size(14, 15)
        Me.Label7.TabIndex = 34
        Me.Label7.Text = "R"
        '
        'Label10
        '
        Me.Label10.AutoSize = True
        Me.Label10.Font = New Font("Symbol", 9.0!, FontStyle.Regular, GraphicsUnit.Point, CType(2, Byte))
        Me.Label10.Location = New Point(38, 213)
        Me.Label10.Margin = New Padding(4, 0, 4, 0)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New Size(12, 15)
        Me.Label10.TabIndex = 36
        Me.Label10.Text = "g"
        '
        'PictureBox3
        '
        Me.PictureBox3.BackgroundImage = My.Resources.Resources.ruotaY
        Me.PictureBox3.BackgroundImageLayout = ImageLayout.Zoom
        Me.PictureBox3.Location = New Point(9, 185)
        Me.PictureBox3.Margin = New Padding(4, 3, 4, 3)
        Me.PictureBox3.Name = "PictureBox3"
        Me.PictureBox3.Size = New Size(24, 23)
        Me.PictureBox3.TabIndex = 37
        Me.PictureBox3.TabStop = False
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.ForeColor = Color.Blue
        Me.Label6.Location = New Point(-1, 99)
        Me.Label6.Margin = New Padding(4, 0, 4, 0)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New Size(44, 15)
        Me.Label6.TabIndex = 33
        Me.Label6.Text = "Raggio"
        '
        'TextBox8
        '
        Me.TextBox8.BorderStyle = BorderStyle.FixedSingle
        Me.TextBox8.Location = New Point(55, 210)
        Me.TextBox8.Margin = New Padding(4, 3, 4, 3)
        Me.TextBox8.Name = "TextBox8"
        Me.TextBox8.Size = New Size(67, 23)
        Me.TextBox8.TabIndex = 31
        Me.TextBox8.Text = "0"
        Me.TextBox8.TextAlign = HorizontalAlignment.Center
        '
        'Label11
        '
        Me.Label11.AutoSize = True
        Me.Label11.Font = New Font("Symbol", 9.0!, FontStyle.Regular, GraphicsUnit.Point, CType(2, Byte))
        Me.Label11.Location = New Point(38, 188)
        Me.Label11.Margin = New Padding(4, 0, 4, 0)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New Size(14, 15)
        Me.Label11.TabIndex = 32
        Me.Label11.Text = "b"
        '
        'TextBox7
        '
        Me.TextBox7.BorderStyle = BorderStyle.FixedSingle
        Me.TextBox7.Location = New Point(55, 185)
        Me.TextBox7.Margin = New Padding(4, 3, 4, 3)
        Me.TextBox7.Name = "TextBox7"
        Me.TextBox7.Size = New Size(67, 23)
        Me.TextBox7.TabIndex = 30
        Me.TextBox7.Text = "0"
        Me.TextBox7.TextAlign = HorizontalAlignment.Center
        '
        'PictureBox2
        '
        Me.PictureBox2.BackgroundImage = My.Resources.Resources.ruotaX
        Me.PictureBox2.BackgroundImageLayout = ImageLayout.Zoom
        Me.PictureBox2.Location = New Point(10, 160)
        Me.PictureBox2.Margin = New Padding(4, 3, 4, 3)
        Me.PictureBox2.Name = "PictureBox2"
        Me.PictureBox2.Size = New Size(23, 23)
        Me.PictureBox2.TabIndex = 35
        Me.PictureBox2.TabStop = False
        '
        'Label18
        '
        Me.Label18.AutoSize = True
        Me.Label18.ForeColor = Color.Blue
        Me.Label18.Location = New Point(4, 141)
        Me.Label18.Margin = New Padding(4, 0, 4, 0)
        Me.Label18.Name = "Label18"
        Me.Label18.Size = New Size(97, 15)
        Me.Label18.TabIndex = 26
        Me.Label18.Text = "Angoli rotazione "
        '
        'TextBox6
        '
        Me.TextBox6.BorderStyle = BorderStyle.FixedSingle
        Me.TextBox6.Location = New Point(55, 160)
        Me.TextBox6.Margin = New Padding(4, 3, 4, 3)
        Me.TextBox6.Name = "TextBox6"
        Me.TextBox6.Size = New Size(67, 23)
        Me.TextBox6.TabIndex = 29
        Me.TextBox6.Text = "0"
        Me.TextBox6.TextAlign = HorizontalAlignment.Center
        '
        'Label12
        '
        Me.Label12.AutoSize = True
        Me.Label12.Font = New Font("Symbol", 9.0!, FontStyle.Regular, GraphicsUnit.Point, CType(2, Byte))
        Me.Label12.Location = New Point(38, 163)
        Me.Label12.Margin = New Padding(4, 0, 4, 0)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New Size(15, 15)
        Me.Label12.TabIndex = 27
        Me.Label12.Text = "a"
        '
        'TextBox3
        '
        Me.TextBox3.BorderStyle = BorderStyle.FixedSingle
        Me.TextBox3.Location = New Point(55, 72)
        Me.TextBox3.Margin = New Padding(4, 3, 4, 3)
        Me.TextBox3.Name = "TextBox3"
        Me.TextBox3.Size = New Size(67, 23)
        Me.TextBox3.TabIndex = 3
        Me.TextBox3.Text = "0"
        Me.TextBox3.TextAlign = HorizontalAlignment.Center
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New Point(29, 75)
        Me.Label5.Margin = New Padding(4, 0, 4, 0)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New Size(21, 15)
        Me.Label5.TabIndex = 7
        Me.Label5.Text = "Zo"
        '
        'TextBox2
        '
        Me.TextBox2.BorderStyle = BorderStyle.FixedSingle
        Me.TextBox2.Location = New Point(55, 47)
        Me.TextBox2.Margin = New Padding(4, 3, 4, 3)
        Me.TextBox2.Name = "TextBox2"
        Me.TextBox2.Size = New Size(67, 23)
        Me.TextBox2.TabIndex = 2
        Me.TextBox2.Text = "0"
        Me.TextBox2.TextAlign = HorizontalAlignment.Center
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New Point(29, 51)
        Me.Label4.Margin = New Padding(4, 0, 4, 0)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New Size(20, 15)
        Me.Label4.TabIndex = 5
        Me.Label4.Text = "Yo"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.ForeColor = Color.Blue
        Me.Label2.Location = New Point(0, 3)
        Me.Label2.Margin = New Padding(4, 0, 4, 0)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New Size(87, 15)
        Me.Label2.TabIndex = 2
        Me.Label2.Text = "Centro Cerchio"
        '
        'TextBox1
        '
        Me.TextBox1.BorderStyle = BorderStyle.FixedSingle
        Me.TextBox1.Location = New Point(55, 23)
        Me.TextBox1.Margin = New Padding(4, 3, 4, 3)
        Me.TextBox1.Name = "TextBox1"
        Me.TextBox1.Size = New Size(67, 23)
        Me.TextBox1.TabIndex = 1
        Me.TextBox1.Text = "0"
        Me.TextBox1.TextAlign = HorizontalAlignment.Center
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New Point(29, 27)
        Me.Label3.Margin = New Padding(4, 0, 4, 0)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New Size(21, 15)
        Me.Label3.TabIndex = 3
        Me.Label3.Text = "Xo"
        '
        'TextBox5
        '
        Me.TextBox5.BorderStyle = BorderStyle.FixedSingle
        Me.TextBox5.Location = New Point(338, 5)
        Me.TextBox5.Margin = New Padding(4, 3, 4, 3)
        Me.TextBox5.Name = "TextBox5"
        Me.TextBox5.Size = New Size(52, 23)
        Me.TextBox5.TabIndex = 10
        Me.TextBox5.Text = "0"
        Me.TextBox5.TextAlign = HorizontalAlignment.Center
        '
        'Button4
        '
        Me.Button4.BackColor = Color.Yellow
        Me.Button4.FlatStyle = FlatStyle.Flat
        Me.Button4.Location = New Point(246, 36)
        Me.Button4.Margin = New Padding(4, 3, 4, 3)
        Me.Button4.Name = "Button4"
        Me.Button4.Size = New Size(23, 21)
        Me.Button4.TabIndex = 20
        Me.Button4.UseVisualStyleBackColor = False
        '
        'CBtipoLin
        '
        Me.CBtipoLin.DropDownStyle = ComboBoxStyle.DropDownList
        Me.CBtipoLin.FormattingEnabled = True
        Me.CBtipoLin.Items.AddRange(New Object() {"Continua", "Tratteggiata", "Punteggiata", "Tratto-Punto", "Semitrasparente"})
        Me.CBtipoLin.Location = New Point(71, 3)
        Me.CBtipoLin.Margin = New Padding(4, 3, 4, 3)
        Me.CBtipoLin.Name = "CBtipoLin"
        Me.CBtipoLin.Size = New Size(118, 23)
        Me.CBtipoLin.TabIndex = 8
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.ForeColor = Color.Blue
        Me.Label1.Location = New Point(0, 7)
        Me.Label1.Margin = New Padding(4, 0, 4, 0)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New Size(60, 21)
        Me.Label1.TabIndex = 16
        Me.Label1.Text = "Tipo Linea"
        Me.Label1.UseCompatibleTextRendering = True
        '
        'ToolStrip1
        '
        Me.ToolStrip1.BackColor = Color.Transparent
        Me.ToolStrip1.Dock = DockStyle.None
        Me.ToolStrip1.GripStyle = ToolStripGripStyle.Hidden
        Me.ToolStrip1.Items.AddRange(New ToolStripItem() {Me.ToolStripButton1, Me.ToolStripButton2, Me.ToolStripButton3, Me.ToolStripButton4})
        Me.ToolStrip1.Location = New Point(86, 33)
        Me.ToolStrip1.Name = "ToolStrip1"
        Me.ToolStrip1.Padding = New Padding(0)
        Me.ToolStrip1.Size = New Size(94, 25)
        Me.ToolStrip1.TabIndex = 11
        Me.ToolStrip1.Text = "ToolStrip7"
        '
        'ToolStripButton1
        '
        Me.ToolStripButton1.BackColor = SystemColors.Control
        Me.ToolStripButton1.DisplayStyle = ToolStripItemDisplayStyle.Image
        Me.ToolStripButton1.Image = My.Resources.Resources.Sfera2
        Me.ToolStripButton1.ImageTransparentColor = Color.Transparent
        Me.ToolStripButton1.Margin = New Padding(0, 2, 0, 2)
        Me.ToolStripButton1.Name = "ToolStripButton1"
        Me.ToolStripButton1.Size = New Size(23, 21)
        Me.ToolStripButton1.Text = "Trasparente"
        '
        'ToolStripButton2
        '
        Me.ToolStripButton2.DisplayStyle = ToolStripItemDisplayStyle.Image
        Me.ToolStripButton2.Image = My.Resources.Resources.Sfera1
        Me.ToolStripButton2.ImageTransparentColor = Color.Transparent
        Me.ToolStripButton2.Margin = New Padding(0, 2, 0, 2)
        Me.ToolStripButton2.Name = "ToolStripButton2"
        Me.ToolStripButton2.Size = New Size(23, 21)
        Me.ToolStripButton2.Text = "Semitrasparente"
        '
        'ToolStripButton3
        '
        Me.ToolStripButton3.BackColor = Color.Transparent
        Me.ToolStripButton3.DisplayStyle = ToolStripItemDisplayStyle.Image
        Me.ToolStripButton3.Image = My.Resources.Resources.Sfera3
        Me.ToolStripButton3.ImageTransparentColor = Color.Transparent
        Me.ToolStripButton3.Margin = New Padding(0, 2, 0, 2)
        Me.ToolStripButton3.Name = "ToolStripButton3"
        Me.ToolStripButton3.Size = New Size(23, 21)
        Me.ToolStripButton3.Text = "Opaco"
        '
        'ToolStripButton4
        '
        Me.ToolStripButton4.BackgroundImageLayout = ImageLayout.Zoom
        Me.ToolStripButton4.DisplayStyle = ToolStripItemDisplayStyle.Image
        Me.ToolStripButton4.Image = My.Resources.Resources.Paint
        Me.ToolStripButton4.ImageTransparentColor = Color.Transparent
        Me.ToolStripButton4.Margin = New Padding(0, 2, 0, 2)
        Me.ToolStripButton4.Name = "ToolStripButton4"
        Me.ToolStripButton4.Size = New Size(23, 21)
        Me.ToolStripButton4.Text = "Immagine"
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.ForeColor = Color.Blue
        Me.Label8.Location = New Point(0, 39)
        Me.Label8.Margin = New Padding(4, 0, 4, 0)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New Size(78, 21)
        Me.Label8.TabIndex = 14
        Me.Label8.Text = "Riempimento"
        Me.Label8.UseCompatibleTextRendering = True
        '
        'Button3
        '
        Me.Button3.BackColor = Color.LightGray
        Me.Button3.FlatStyle = FlatStyle.Flat
        Me.Button3.Location = New Point(246, 5)
        Me.Button3.Margin = New Padding(4, 3, 4, 3)
        Me.Button3.Name = "Button3"
        Me.Button3.Size = New Size(23, 21)
        Me.Button3.TabIndex = 9
        Me.Button3.UseVisualStyleBackColor = False
        '
        'Label14
        '
        Me.Label14.AutoSize = True
        Me.Label14.ForeColor = Color.Blue
        Me.Label14.Location = New Point(201, 7)
        Me.Label14.Margin = New Padding(4, 0, 4, 0)
        Me.Label14.Name = "Label14"
        Me.Label14.Size = New Size(40, 21)
        Me.Label14.TabIndex = 2
        Me.Label14.Text = "Colore"
        Me.Label14.UseCompatibleTextRendering = True
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.ForeColor = Color.Blue
        Me.Label9.Location = New Point(274, 7)
        Me.Label9.Margin = New Padding(4, 0, 4, 0)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New Size(53, 21)
        Me.Label9.TabIndex = 21
        Me.Label9.Text = "Spessore"
        Me.Label9.UseCompatibleTextRendering = True
        '
        'Button2
        '
        Me.Button2.DialogResult = DialogResult.Cancel
        Me.Button2.ImageAlign = ContentAlignment.MiddleLeft
        Me.Button2.Location = New Point(312, 342)
        Me.Button2.Margin = New Padding(4, 3, 4, 3)
        Me.Button2.Name = "Button2"
        Me.Button2.Padding = New Padding(2)
        Me.Button2.Size = New Size(93, 29)
        Me.Button2.TabIndex = 13
        Me.Button2.Text = "Esci"
        Me.Button2.UseVisualStyleBackColor = True
        '
        'Button1
        '
        Me.Button1.DialogResult = DialogResult.OK
        Me.Button1.ImageAlign = ContentAlignment.MiddleLeft
        Me.Button1.Location = New Point(192, 342)
        Me.Button1.Margin = New Padding(4, 3, 4, 3)
        Me.Button1.Name = "Button1"
        Me.Button1.Padding = New Padding(2)
        Me.Button1.Size = New Size(112, 29)
        Me.Button1.TabIndex = 12
        Me.Button1.Text = "Registra"
        Me.Button1.UseVisualStyleBackColor = True
        '
        'OpenFileDialog1
        '
        Me.OpenFileDialog1.FileName = "OpenFileDialog1"
        '
        'Panel3
        '
        Me.Panel3.BorderStyle = BorderStyle.FixedSingle
        Me.Panel3.Controls.Add(Me.Label13)
        Me.Panel3.Controls.Add(Me.Button4)
        Me.Panel3.Controls.Add(Me.TxtCampituraOggetti)
        Me.Panel3.Controls.Add(Me.TextBox5)
        Me.Panel3.Controls.Add(Me.ToolStrip1)
        Me.Panel3.Controls.Add(Me.CBtipoLin)
        Me.Panel3.Controls.Add(Me.Label1)
        Me.Panel3.Controls.Add(Me.Label8)
        Me.Panel3.Controls.Add(Me.Button3)
        Me.Panel3.Controls.Add(Me.Label14)
        Me.Panel3.Controls.Add(Me.Label9)
        Me.Panel3.Location = New Point(6, 249)
        Me.Panel3.Margin = New Padding(4, 3, 4, 3)
        Me.Panel3.Name = "Panel3"
        Me.Panel3.Size = New Size(399, 85)
        Me.Panel3.TabIndex = 24
        '
        'Label13
        '
        Me.Label13.AutoSize = True
        Me.Label13.ForeColor = Color.Blue
        Me.Label13.Location = New Point(201, 39)
        Me.Label13.Margin = New Padding(4, 0, 4, 0)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New Size(40, 21)
        Me.Label13.TabIndex = 22
        Me.Label13.Text = "Colore"
        Me.Label13.UseCompatibleTextRendering = True
        '
        'PanelImmagine
        '
        Me.PanelImmagine.BackColor = Color.White
        Me.PanelImmagine.BorderStyle = BorderStyle.FixedSingle
        Me.PanelImmagine.Controls.Add(Me.CmbImageLayout)
        Me.PanelImmagine.Controls.Add(Me.Label16)
        Me.PanelImmagine.Controls.Add(Me.Label15)
        Me.PanelImmagine.Controls.Add(Me.TxtAlfaImg)
        Me.PanelImmagine.Controls.Add(Me.BtnApply)
        Me.PanelImmagine.Controls.Add(Me.Label19)
        Me.PanelImmagine.Controls.Add(Me.TxtScalaYImg)
        Me.PanelImmagine.Controls.Add(Me.Label20)
        Me.PanelImmagine.Controls.Add(Me.TxtScalaXImg)
        Me.PanelImmagine.Controls.Add(Me.Label21)
        Me.PanelImmagine.Controls.Add(Me.Button6)
        Me.PanelImmagine.Controls.Add(Me.TxtFileImmagine)
        Me.PanelImmagine.Location = New Point(1, 53)
        Me.PanelImmagine.Margin = New Padding(4, 3, 4, 3)
        Me.PanelImmagine.Name = "PanelImmagine"
        Me.PanelImmagine.Size = New Size(399, 87)
        Me.PanelImmagine.TabIndex = 25
        Me.PanelImmagine.Visible = False
        '
        'CmbImageLayout
        '
        Me.CmbImageLayout.DropDownStyle = ComboBoxStyle.DropDownList
        Me.CmbImageLayout.FormattingEnabled = True
        Me.CmbImageLayout.Items.AddRange(New Object() {"Nessuna", "Ripeti", "Ripeti Specchiando", "Stira"})
        Me.CmbImageLayout.Location = New Point(288, 28)
        Me.CmbImageLayout.Name = "CmbImageLayout"
        Me.CmbImageLayout.Size = New Size(102, 23)
        Me.CmbImageLayout.TabIndex = 40
        '
        'Label16
        '
        Me.Label16.AutoSize = True
        Me.Label16.ForeColor = Color.Black
        Me.Label16.Location = New Point(178, 33)
        Me.Label16.Margin = New Padding(4, 0, 4, 0)
        Me.Label16.Name = "Label16"
        Me.Label16.Size = New Size(78, 21)
        Me.Label16.TabIndex = 39
        Me.Label16.Text = "Image Layout"
        Me.Label16.UseCompatibleTextRendering = True
        '
        'Label15
        '
        Me.Label15.AutoSize = True
        Me.Label15.Location = New Point(178, 60)
        Me.Label15.Margin = New Padding(4, 0, 4, 0)
        Me.Label15.Name = "Label15"
        Me.Label15.Size = New Size(53, 15)
        Me.Label15.TabIndex = 38
        Me.Label15.Text = "a° Trama"
        '
        'TxtAlfaImg
        '
        Me.TxtAlfaImg.BorderStyle = BorderStyle.FixedSingle
        Me.TxtAlfaImg.Location = New Point(235, 56)
        Me.TxtAlfaImg.Margin = New Padding(4, 3, 4, 3)
        Me.TxtAlfaImg.Name = "TxtAlfaImg"
        Me.TxtAlfaImg.Size = New Size(45, 23)
        Me.TxtAlfaImg.TabIndex = 36
        Me.TxtAlfaImg.Text = "0"
        Me.TxtAlfaImg.TextAlign = HorizontalAlignment.Center
        '
        'BtnApply
        '
        Me.BtnApply.Location = New Point(288, 55)
        Me.BtnApply.Margin = New Padding(4, 3, 4, 3)
        Me.BtnApply.Name = "BtnApply"
        Me.BtnApply.Size = New Size(103, 24)
        Me.BtnApply.TabIndex = 32
        Me.BtnApply.Text = "Apply"
        Me.BtnApply.UseVisualStyleBackColor = True
        '
        'Label19
        '
        Me.Label19.AutoSize = True
        Me.Label19.Location = New Point(6, 8)
        Me.Label19.Margin = New Padding(4, 0, 4, 0)
        Me.Label19.Name = "Label19"
        Me.Label19.Size = New Size(81, 21)
        Me.Label19.TabIndex = 31
        Me.Label19.Text = "File Immagine"
        Me.Label19.UseCompatibleTextRendering = True
        '
        'TxtScalaYImg
        '
        Me.TxtScalaYImg.BorderStyle = BorderStyle.FixedSingle
        Me.TxtScalaYImg.Location = New Point(122, 56)
        Me.TxtScalaYImg.Margin = New Padding(4, 3, 4, 3)
        Me.TxtScalaYImg.Name = "TxtScalaYImg"
        Me.TxtScalaYImg.Size = New Size(45, 23)
        Me.TxtScalaYImg.TabIndex = 30
        Me.TxtScalaYImg.Text = "1,00"
        Me.TxtScalaYImg.TextAlign = HorizontalAlignment.Center
        '
        'Label20
        '
        Me.Label20.AutoSize = True
        Me.Label20.Location = New Point(6, 60)
        Me.Label20.Margin = New Padding(4, 0, 4, 0)
        Me.Label20.Name = "Label20"
        Me.Label20.Size = New Size(81, 15)
        Me.Label20.TabIndex = 29
        Me.Label20.Text = "Scala Verticale"
        '
        'TxtScalaXImg
        '
        Me.TxtScalaXImg.BorderStyle = BorderStyle.FixedSingle
        Me.TxtScalaXImg.Location = New Point(122, 29)
        Me.TxtScalaXImg.Margin = New Padding(4, 3, 4, 3)
        Me.TxtScalaXImg.Name = "TxtScalaXImg"
        Me.TxtScalaXImg.Size = New Size(45, 23)
        Me.TxtScalaXImg.TabIndex = 28
        Me.TxtScalaXImg.Text = "1,00"
        Me.TxtScalaXImg.TextAlign = HorizontalAlignment.Center
        '
        'Label21
        '
        Me.Label21.AutoSize = True
        Me.Label21.Location = New Point(6, 33)
        Me.Label21.Margin = New Padding(4, 0, 4, 0)
        Me.Label21.Name = "Label21"
        Me.Label21.Size = New Size(96, 15)
        Me.Label21.TabIndex = 27
        Me.Label21.Text = "Scala Orizzontale"
        '
        'Button6
        '
        Me.Button6.BackgroundImage = My.Resources.Resources.Apri
        Me.Button6.BackgroundImageLayout = ImageLayout.Zoom
        Me.Button6.FlatAppearance.BorderSize = 0
        Me.Button6.FlatStyle = FlatStyle.Flat
        Me.Button6.Location = New Point(97, 1)
        Me.Button6.Margin = New Padding(4, 3, 4, 3)
        Me.Button6.Name = "Button6"
        Me.Button6.Size = New Size(23, 23)
        Me.Button6.TabIndex = 26
        Me.Button6.UseVisualStyleBackColor = True
        '
        'TxtFileImmagine
        '
        Me.TxtFileImmagine.BackColor = Color.WhiteSmoke
        Me.TxtFileImmagine.BorderStyle = BorderStyle.FixedSingle
        Me.TxtFileImmagine.Location = New Point(122, 2)
        Me.TxtFileImmagine.Margin = New Padding(4, 3, 4, 3)
        Me.TxtFileImmagine.Name = "TxtFileImmagine"
        Me.TxtFileImmagine.ReadOnly = True
        Me.TxtFileImmagine.Size = New Size(268, 23)
        Me.TxtFileImmagine.TabIndex = 25
        '
        'FrmCerchio
        '
        Me.AcceptButton = Me.Button1
        Me.AutoScaleDimensions = New SizeF(7.0!, 15.0!)
        Me.AutoScaleMode = AutoScaleMode.Font
        Me.CancelButton = Me.Button2
        Me.ClientSize = New Size(413, 375)
        Me.Controls.Add(Me.PanelImmagine)
        Me.Controls.Add(Me.Panel3)
        Me.Controls.Add(Me.Button2)
        Me.Controls.Add(Me.Button1)
        Me.Controls.Add(Me.PicCerchio)
        Me.Controls.Add(Me.Panel1)
        Me.FormBorderStyle = FormBorderStyle.FixedDialog
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Margin = New Padding(4, 3, 4, 3)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FrmCerchio"
        Me.StartPosition = FormStartPosition.CenterScreen
        Me.Text = "Cerchio"
        CType(Me.PicCerchio, ComponentModel.ISupportInitialize).EndInit()
        Me.Panel1.ResumeLayout(False)
        Me.Panel1.PerformLayout()
        CType(Me.PictureBox4, ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PictureBox3, ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PictureBox2, ComponentModel.ISupportInitialize).EndInit()
        Me.ToolStrip1.ResumeLayout(False)
        Me.ToolStrip1.PerformLayout()
        Me.Panel3.ResumeLayout(False)
        Me.Panel3.PerformLayout()
        Me.PanelImmagine.ResumeLayout(False)
        Me.PanelImmagine.PerformLayout()
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents PicCerchio As PictureBox
    Public WithEvents TxtCampituraOggetti As TextBox
    Friend WithEvents Panel1 As Panel
    Friend WithEvents ToolStrip1 As ToolStrip
    Friend WithEvents ToolStripButton1 As ToolStripButton
    Friend WithEvents ToolStripButton4 As ToolStripButton
    Friend WithEvents Label8 As Label
    Friend WithEvents Button3 As Button
    Friend WithEvents TextBox3 As TextBox
    Friend WithEvents Label5 As Label
    Friend WithEvents TextBox2 As TextBox
    Friend WithEvents Label14 As Label
    Friend WithEvents Label4 As Label
    Friend WithEvents Label2 As Label
    Friend WithEvents TextBox1 As TextBox
    Friend WithEvents Label3 As Label
    Friend WithEvents Button2 As Button
    Friend WithEvents Button1 As Button
    Friend WithEvents ColorDialog1 As ColorDialog
    Friend WithEvents OpenFileDialog1 As OpenFileDialog
    Friend WithEvents Label1 As Label
    Friend WithEvents CBtipoLin As ComboBox
    Friend WithEvents Button4 As Button
    Friend WithEvents TextBox5 As TextBox
    Friend WithEvents Label9 As Label
    Friend WithEvents Panel3 As Panel
    Friend WithEvents ToolStripButton2 As ToolStripButton
    Friend WithEvents ToolStripButton3 As ToolStripButton
    Friend WithEvents Label13 As Label
    Friend WithEvents PictureBox4 As PictureBox
    Friend WithEvents TextBox4 As TextBox
    Friend WithEvents Label7 As Label
    Friend WithEvents Label10 As Label
    Friend WithEvents PictureBox3 As PictureBox
    Friend WithEvents Label6 As Label
    Friend WithEvents TextBox8 As TextBox
    Friend WithEvents Label11 As Label
    Friend WithEvents TextBox7 As TextBox
    Friend WithEvents PictureBox2 As PictureBox
    Friend WithEvents Label18 As Label
    Friend WithEvents TextBox6 As TextBox
    Friend WithEvents Label12 As Label
    Friend WithEvents PanelImmagine As Panel
    Friend WithEvents BtnApply As Button
    Friend WithEvents Label19 As Label
    Friend WithEvents TxtScalaYImg As TextBox
    Friend WithEvents Label20 As Label
    Friend WithEvents TxtScalaXImg As TextBox
    Friend WithEvents Label21 As Label
    Friend WithEvents Button6 As Button
    Friend WithEvents TxtFileImmagine As TextBox
    Friend WithEvents TxtAlfaImg As TextBox
    Friend WithEvents CmbImageLayout As ComboBox
    Friend WithEvents Label16 As Label
    Friend WithEvents Label15 As Label
End Class

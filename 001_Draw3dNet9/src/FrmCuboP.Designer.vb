<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class FrmCuboP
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
        Panel1 = New System.Windows.Forms.Panel()
        Label2 = New System.Windows.Forms.Label()
        Label3 = New System.Windows.Forms.Label()
        TextBox1 = New System.Windows.Forms.TextBox()
        Label4 = New System.Windows.Forms.Label()
        TextBox2 = New System.Windows.Forms.TextBox()
        Label5 = New System.Windows.Forms.Label()
        TextBox3 = New System.Windows.Forms.TextBox()
        Label6 = New System.Windows.Forms.Label()
        Label7 = New System.Windows.Forms.Label()
        TextBox7 = New System.Windows.Forms.TextBox()
        Label11 = New System.Windows.Forms.Label()
        TextBox8 = New System.Windows.Forms.TextBox()
        Label12 = New System.Windows.Forms.Label()
        TextBox9 = New System.Windows.Forms.TextBox()
        Label13 = New System.Windows.Forms.Label()
        Label14 = New System.Windows.Forms.Label()
        TextBox4 = New System.Windows.Forms.TextBox()
        Label15 = New System.Windows.Forms.Label()
        TextBox5 = New System.Windows.Forms.TextBox()
        Label16 = New System.Windows.Forms.Label()
        TextBox6 = New System.Windows.Forms.TextBox()
        PicCuboP = New System.Windows.Forms.PictureBox()
        Panel2 = New System.Windows.Forms.Panel()
        Label17 = New System.Windows.Forms.Label()
        Label18 = New System.Windows.Forms.Label()
        Button3 = New System.Windows.Forms.Button()
        Label19 = New System.Windows.Forms.Label()
        Button4 = New System.Windows.Forms.Button()
        Label20 = New System.Windows.Forms.Label()
        Button5 = New System.Windows.Forms.Button()
        Panel4 = New System.Windows.Forms.Panel()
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
        Button1 = New System.Windows.Forms.Button()
        Button2 = New System.Windows.Forms.Button()
        PanelImmagine = New System.Windows.Forms.Panel()
        CmbImageLayout = New System.Windows.Forms.ComboBox()
        Label24 = New System.Windows.Forms.Label()
        TxtAlfaImg = New System.Windows.Forms.TextBox()
        Label10 = New System.Windows.Forms.Label()
        BtnApply = New System.Windows.Forms.Button()
        Label21 = New System.Windows.Forms.Label()
        TxtScalaYImg = New System.Windows.Forms.TextBox()
        Label22 = New System.Windows.Forms.Label()
        TxtScalaXImg = New System.Windows.Forms.TextBox()
        Label23 = New System.Windows.Forms.Label()
        Button6 = New System.Windows.Forms.Button()
        TxtFileImmagine = New System.Windows.Forms.TextBox()
        OpenFileDialog1 = New System.Windows.Forms.OpenFileDialog()
        ColorDialog1 = New System.Windows.Forms.ColorDialog()
        Panel1.SuspendLayout()
        Panel2.SuspendLayout()
        Panel4.SuspendLayout()
        Panel5.SuspendLayout()
        PanelImmagine.SuspendLayout()
        ToolStrip1.SuspendLayout()
        ToolStrip2.SuspendLayout()
        CType(PicCuboP, ComponentModel.ISupportInitialize).BeginInit()
        SuspendLayout()
        ' 
        ' Panel1
        ' 
        Panel1.BorderStyle = BorderStyle.FixedSingle
        Panel1.Controls.Add(Label2)
        Panel1.Controls.Add(Label3)
        Panel1.Controls.Add(TextBox1)
        Panel1.Controls.Add(Label4)
        Panel1.Controls.Add(TextBox2)
        Panel1.Controls.Add(Label5)
        Panel1.Controls.Add(TextBox3)
        Panel1.Controls.Add(Label6)
        Panel1.Controls.Add(Label7)
        Panel1.Controls.Add(TextBox7)
        Panel1.Controls.Add(Label11)
        Panel1.Controls.Add(TextBox8)
        Panel1.Controls.Add(Label12)
        Panel1.Controls.Add(TextBox9)
        Panel1.Controls.Add(Label13)
        Panel1.Controls.Add(Label14)
        Panel1.Controls.Add(TextBox4)
        Panel1.Controls.Add(Label15)
        Panel1.Controls.Add(TextBox5)
        Panel1.Controls.Add(Label16)
        Panel1.Controls.Add(TextBox6)
        Panel1.Location = New Point(14, 14)
        Panel1.Margin = New Padding(4, 3, 4, 3)
        Panel1.Name = "Panel1"
        Panel1.Size = New Size(175, 300)
        Panel1.TabIndex = 0
        ' 
        ' Label2
        ' 
        Label2.AutoSize = True
        Label2.ForeColor = Color.Blue
        Label2.Location = New Point(-1, 3)
        Label2.Margin = New Padding(4, 0, 4, 0)
        Label2.Name = "Label2"
        Label2.Size = New Size(57, 15)
        Label2.TabIndex = 0
        Label2.Text = "Posizione"
        ' 
        ' Label3
        ' 
        Label3.AutoSize = True
        Label3.Location = New Point(6, 28)
        Label3.Margin = New Padding(4, 0, 4, 0)
        Label3.Name = "Label3"
        Label3.Size = New Size(60, 15)
        Label3.TabIndex = 1
        Label3.Text = "Ascissa  X"
        ' 
        ' TextBox1
        ' 
        TextBox1.BorderStyle = BorderStyle.FixedSingle
        TextBox1.Location = New Point(86, 24)
        TextBox1.Margin = New Padding(4, 3, 4, 3)
        TextBox1.Name = "TextBox1"
        TextBox1.Size = New Size(76, 23)
        TextBox1.TabIndex = 2
        TextBox1.Text = "0"
        TextBox1.TextAlign = HorizontalAlignment.Center
        ' 
        ' Label4
        ' 
        Label4.AutoSize = True
        Label4.Location = New Point(6, 52)
        Label4.Margin = New Padding(4, 0, 4, 0)
        Label4.Name = "Label4"
        Label4.Size = New Size(60, 15)
        Label4.TabIndex = 3
        Label4.Text = "Ordinata Y"
        ' 
        ' TextBox2
        ' 
        TextBox2.BorderStyle = BorderStyle.FixedSingle
        TextBox2.Location = New Point(86, 48)
        TextBox2.Margin = New Padding(4, 3, 4, 3)
        TextBox2.Name = "TextBox2"
        TextBox2.Size = New Size(76, 23)
        TextBox2.TabIndex = 4
        TextBox2.Text = "0"
        TextBox2.TextAlign = HorizontalAlignment.Center
        ' 
        ' Label5
        ' 
        Label5.AutoSize = True
        Label5.Location = New Point(6, 76)
        Label5.Margin = New Padding(4, 0, 4, 0)
        Label5.Name = "Label5"
        Label5.Size = New Size(60, 15)
        Label5.TabIndex = 5
        Label5.Text = "Quota     Z"
        ' 
        ' TextBox3
        ' 
        TextBox3.BorderStyle = BorderStyle.FixedSingle
        TextBox3.Location = New Point(86, 72)
        TextBox3.Margin = New Padding(4, 3, 4, 3)
        TextBox3.Name = "TextBox3"
        TextBox3.Size = New Size(76, 23)
        TextBox3.TabIndex = 6
        TextBox3.Text = "0"
        TextBox3.TextAlign = HorizontalAlignment.Center
        ' 
        ' Label6
        ' 
        Label6.AutoSize = True
        Label6.ForeColor = Color.Blue
        Label6.Location = New Point(-1, 102)
        Label6.Margin = New Padding(4, 0, 4, 0)
        Label6.Name = "Label6"
        Label6.Size = New Size(65, 15)
        Label6.TabIndex = 7
        Label6.Text = "Dimensioni"
        ' 
        ' Label7
        ' 
        Label7.AutoSize = True
        Label7.Location = New Point(6, 127)
        Label7.Margin = New Padding(4, 0, 4, 0)
        Label7.Name = "Label7"
        Label7.Size = New Size(60, 15)
        Label7.TabIndex = 8
        Label7.Text = "Lato        L"
        ' 
        ' TextBox7
        ' 
        TextBox7.BorderStyle = BorderStyle.FixedSingle
        TextBox7.Location = New Point(86, 123)
        TextBox7.Margin = New Padding(4, 3, 4, 3)
        TextBox7.Name = "TextBox7"
        TextBox7.Size = New Size(76, 23)
        TextBox7.TabIndex = 9
        TextBox7.Text = "0"
        TextBox7.TextAlign = HorizontalAlignment.Center
        ' 
        ' Label11
        ' 
        Label11.AutoSize = True
        Label11.Location = New Point(6, 151)
        Label11.Margin = New Padding(4, 0, 4, 0)
        Label11.Name = "Label11"
        Label11.Size = New Size(60, 15)
        Label11.TabIndex = 10
        Label11.Text = "Larghezza"
        ' 
        ' TextBox8
        ' 
        TextBox8.BorderStyle = BorderStyle.FixedSingle
        TextBox8.Location = New Point(86, 147)
        TextBox8.Margin = New Padding(4, 3, 4, 3)
        TextBox8.Name = "TextBox8"
        TextBox8.Size = New Size(76, 23)
        TextBox8.TabIndex = 11
        TextBox8.Text = "0"
        TextBox8.TextAlign = HorizontalAlignment.Center
        ' 
        ' Label12
        ' 
        Label12.AutoSize = True
        Label12.Location = New Point(6, 175)
        Label12.Margin = New Padding(4, 0, 4, 0)
        Label12.Name = "Label12"
        Label12.Size = New Size(60, 15)
        Label12.TabIndex = 12
        Label12.Text = "Altezza"
        ' 
        ' TextBox9
        ' 
        TextBox9.BorderStyle = BorderStyle.FixedSingle
        TextBox9.Location = New Point(86, 171)
        TextBox9.Margin = New Padding(4, 3, 4, 3)
        TextBox9.Name = "TextBox9"
        TextBox9.Size = New Size(76, 23)
        TextBox9.TabIndex = 13
        TextBox9.Text = "0"
        TextBox9.TextAlign = HorizontalAlignment.Center
        ' 
        ' Label13
        ' 
        Label13.AutoSize = True
        Label13.ForeColor = Color.Blue
        Label13.Location = New Point(-1, 201)
        Label13.Margin = New Padding(4, 0, 4, 0)
        Label13.Name = "Label13"
        Label13.Size = New Size(98, 15)
        Label13.TabIndex = 14
        Label13.Text = "Angoli rotazione"
        ' 
        ' Label14
        ' 
        Label14.AutoSize = True
        Label14.Location = New Point(6, 226)
        Label14.Margin = New Padding(4, 0, 4, 0)
        Label14.Name = "Label14"
        Label14.Size = New Size(60, 15)
        Label14.TabIndex = 15
        Label14.Text = "Alfa"
        ' 
        ' TextBox4
        ' 
        TextBox4.BorderStyle = BorderStyle.FixedSingle
        TextBox4.Location = New Point(86, 222)
        TextBox4.Margin = New Padding(4, 3, 4, 3)
        TextBox4.Name = "TextBox4"
        TextBox4.Size = New Size(76, 23)
        TextBox4.TabIndex = 16
        TextBox4.Text = "0"
        TextBox4.TextAlign = HorizontalAlignment.Center
        ' 
        ' Label15
        ' 
        Label15.AutoSize = True
        Label15.Location = New Point(6, 250)
        Label15.Margin = New Padding(4, 0, 4, 0)
        Label15.Name = "Label15"
        Label15.Size = New Size(60, 15)
        Label15.TabIndex = 17
        Label15.Text = "Beta"
        ' 
        ' TextBox5
        ' 
        TextBox5.BorderStyle = BorderStyle.FixedSingle
        TextBox5.Location = New Point(86, 246)
        TextBox5.Margin = New Padding(4, 3, 4, 3)
        TextBox5.Name = "TextBox5"
        TextBox5.Size = New Size(76, 23)
        TextBox5.TabIndex = 18
        TextBox5.Text = "0"
        TextBox5.TextAlign = HorizontalAlignment.Center
        ' 
        ' Label16
        ' 
        Label16.AutoSize = True
        Label16.Location = New Point(6, 274)
        Label16.Margin = New Padding(4, 0, 4, 0)
        Label16.Name = "Label16"
        Label16.Size = New Size(60, 15)
        Label16.TabIndex = 19
        Label16.Text = "Gamma"
        ' 
        ' TextBox6
        ' 
        TextBox6.BorderStyle = BorderStyle.FixedSingle
        TextBox6.Location = New Point(86, 270)
        TextBox6.Margin = New Padding(4, 3, 4, 3)
        TextBox6.Name = "TextBox6"
        TextBox6.Size = New Size(76, 23)
        TextBox6.TabIndex = 20
        TextBox6.Text = "0"
        TextBox6.TextAlign = HorizontalAlignment.Center
        ' 
        ' PicCuboP
        ' 
        PicCuboP.BackColor = Color.White
        PicCuboP.BackgroundImage = My.Resources.Resources.IconaLarge
        PicCuboP.BackgroundImageLayout = ImageLayout.Zoom
        PicCuboP.BorderStyle = BorderStyle.FixedSingle
        PicCuboP.Cursor = Cursors.Cross
        PicCuboP.Location = New Point(196, 14)
        PicCuboP.Margin = New Padding(4, 3, 4, 3)
        PicCuboP.Name = "PicCuboP"
        PicCuboP.Size = New Size(210, 207)
        PicCuboP.TabIndex = 1
        PicCuboP.TabStop = False
        ' 
        ' Panel2
        ' 
        Panel2.BorderStyle = BorderStyle.FixedSingle
        Panel2.Controls.Add(Label17)
        Panel2.Controls.Add(Label18)
        Panel2.Controls.Add(Button3)
        Panel2.Controls.Add(Label19)
        Panel2.Controls.Add(Button4)
        Panel2.Controls.Add(Label20)
        Panel2.Controls.Add(Button5)
        Panel2.Location = New Point(196, 225)
        Panel2.Margin = New Padding(4, 3, 4, 3)
        Panel2.Name = "Panel2"
        Panel2.Size = New Size(210, 89)
        Panel2.TabIndex = 2
        ' 
        ' Label17
        ' 
        Label17.AutoSize = True
        Label17.ForeColor = Color.Blue
        Label17.Location = New Point(-1, 3)
        Label17.Margin = New Padding(4, 0, 4, 0)
        Label17.Name = "Label17"
        Label17.Size = New Size(40, 15)
        Label17.TabIndex = 0
        Label17.Text = "Colori"
        ' 
        ' Label18
        ' 
        Label18.AutoSize = True
        Label18.Location = New Point(6, 24)
        Label18.Margin = New Padding(4, 0, 4, 0)
        Label18.Name = "Label18"
        Label18.Size = New Size(90, 15)
        Label18.TabIndex = 1
        Label18.Text = "Faccia Inferiore"
        ' 
        ' Button3
        ' 
        Button3.BackColor = Color.LightGray
        Button3.FlatStyle = FlatStyle.Flat
        Button3.Location = New Point(170, 21)
        Button3.Margin = New Padding(4, 3, 4, 3)
        Button3.Name = "Button3"
        Button3.Size = New Size(26, 21)
        Button3.TabIndex = 2
        Button3.UseVisualStyleBackColor = False
        ' 
        ' Label19
        ' 
        Label19.AutoSize = True
        Label19.Location = New Point(6, 46)
        Label19.Margin = New Padding(4, 0, 4, 0)
        Label19.Name = "Label19"
        Label19.Size = New Size(94, 15)
        Label19.TabIndex = 3
        Label19.Text = "Faccia Superiore"
        ' 
        ' Button4
        ' 
        Button4.BackColor = Color.LightGray
        Button4.FlatStyle = FlatStyle.Flat
        Button4.Location = New Point(170, 43)
        Button4.Margin = New Padding(4, 3, 4, 3)
        Button4.Name = "Button4"
        Button4.Size = New Size(26, 21)
        Button4.TabIndex = 4
        Button4.UseVisualStyleBackColor = False
        ' 
        ' Label20
        ' 
        Label20.AutoSize = True
        Label20.Location = New Point(6, 68)
        Label20.Margin = New Padding(4, 0, 4, 0)
        Label20.Name = "Label20"
        Label20.Size = New Size(78, 15)
        Label20.TabIndex = 5
        Label20.Text = "Facce Laterali"
        ' 
        ' Button5
        ' 
        Button5.BackColor = Color.LightGray
        Button5.FlatStyle = FlatStyle.Flat
        Button5.Location = New Point(170, 65)
        Button5.Margin = New Padding(4, 3, 4, 3)
        Button5.Name = "Button5"
        Button5.Size = New Size(26, 21)
        Button5.TabIndex = 6
        Button5.UseVisualStyleBackColor = False
        ' 
        ' Panel4
        ' 
        Panel4.BorderStyle = BorderStyle.FixedSingle
        Panel4.Controls.Add(Panel5)
        Panel4.Controls.Add(Button2)
        Panel4.Controls.Add(TxtCampituraOggetti)
        Panel4.Controls.Add(Button1)
        Panel4.Controls.Add(ToolStrip1)
        Panel4.Controls.Add(Label8)
        Panel4.Location = New Point(14, 320)
        Panel4.Margin = New Padding(4, 3, 4, 3)
        Panel4.Name = "Panel4"
        Panel4.Size = New Size(392, 140)
        Panel4.TabIndex = 3
        ' 
        ' Panel5
        ' 
        Panel5.Controls.Add(Label9)
        Panel5.Controls.Add(ToolStrip2)
        Panel5.Location = New Point(6, 47)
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
        ToolStripButton5.Image = My.Resources.Resources.Cubo0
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
        TxtCampituraOggetti.Location = New Point(9, 28)
        TxtCampituraOggetti.Margin = New Padding(4, 3, 4, 3)
        TxtCampituraOggetti.Name = "TxtCampituraOggetti"
        TxtCampituraOggetti.ReadOnly = True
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
        ToolStrip1.TabIndex = 14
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
        ToolStripButton2.DisplayStyle = ToolStripItemDisplayStyle.Image
        ToolStripButton2.Image = My.Resources.Resources.Sfera1
        ToolStripButton2.ImageTransparentColor = Color.Transparent
        ToolStripButton2.Margin = New Padding(0, 1, 1, 2)
        ToolStripButton2.Name = "ToolStripButton2"
        ToolStripButton2.Size = New Size(23, 22)
        ToolStripButton2.Text = "Semitrasparente"
        ' 
        ' ToolStripButton3
        ' 
        ToolStripButton3.BackColor = SystemColors.Control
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
        ToolStripButton4.BackColor = SystemColors.Control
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
        Label8.Size = New Size(185, 15)
        Label8.TabIndex = 3
        Label8.Text = "Modalità di Visualizzazione Facce"
        ' 
        ' Button1
        ' 
        Button1.DialogResult = DialogResult.OK
        Button1.ImageAlign = ContentAlignment.MiddleLeft
        Button1.Location = New Point(140, 105)
        Button1.Margin = New Padding(4, 3, 4, 3)
        Button1.Name = "Button1"
        Button1.Padding = New Padding(2)
        Button1.Size = New Size(112, 29)
        Button1.TabIndex = 0
        Button1.Text = "Registra"
        Button1.UseVisualStyleBackColor = True
        ' 
        ' Button2
        ' 
        Button2.DialogResult = DialogResult.Cancel
        Button2.ImageAlign = ContentAlignment.MiddleLeft
        Button2.Location = New Point(268, 105)
        Button2.Margin = New Padding(4, 3, 4, 3)
        Button2.Name = "Button2"
        Button2.Padding = New Padding(2)
        Button2.Size = New Size(112, 29)
        Button2.TabIndex = 1
        Button2.Text = "Esci"
        Button2.UseVisualStyleBackColor = True
        ' 
        ' PanelImmagine
        ' 
        PanelImmagine.BorderStyle = BorderStyle.FixedSingle
        PanelImmagine.BackColor = Color.White
        PanelImmagine.Controls.Add(CmbImageLayout)
        PanelImmagine.Controls.Add(Label24)
        PanelImmagine.Controls.Add(TxtAlfaImg)
        PanelImmagine.Controls.Add(Label10)
        PanelImmagine.Controls.Add(BtnApply)
        PanelImmagine.Controls.Add(Label21)
        PanelImmagine.Controls.Add(TxtScalaYImg)
        PanelImmagine.Controls.Add(Label22)
        PanelImmagine.Controls.Add(TxtScalaXImg)
        PanelImmagine.Controls.Add(Label23)
        PanelImmagine.Controls.Add(Button6)
        PanelImmagine.Controls.Add(TxtFileImmagine)
        PanelImmagine.Location = New Point(14, 320)
        PanelImmagine.Margin = New Padding(4, 3, 4, 3)
        PanelImmagine.Name = "PanelImmagine"
        PanelImmagine.Size = New Size(392, 140)
        PanelImmagine.TabIndex = 4
        PanelImmagine.Visible = False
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
        ' Label24
        ' 
        Label24.AutoSize = True
        Label24.Location = New Point(180, 50)
        Label24.Margin = New Padding(4, 0, 4, 0)
        Label24.Name = "Label24"
        Label24.Size = New Size(78, 15)
        Label24.TabIndex = 45
        Label24.Text = "Image Layout"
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
        BtnApply.Location = New Point(284, 78)
        BtnApply.Margin = New Padding(4, 3, 4, 3)
        BtnApply.Name = "BtnApply"
        BtnApply.Size = New Size(93, 24)
        BtnApply.TabIndex = 32
        BtnApply.Text = "Apply"
        BtnApply.UseVisualStyleBackColor = True
        ' 
        ' Label21
        ' 
        Label21.AutoSize = True
        Label21.Location = New Point(6, 17)
        Label21.Margin = New Padding(4, 0, 4, 0)
        Label21.Name = "Label21"
        Label21.Size = New Size(81, 15)
        Label21.TabIndex = 31
        Label21.Text = "File Immagine"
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
        ' Label22
        ' 
        Label22.AutoSize = True
        Label22.Location = New Point(9, 80)
        Label22.Margin = New Padding(4, 0, 4, 0)
        Label22.Name = "Label22"
        Label22.Size = New Size(81, 15)
        Label22.TabIndex = 29
        Label22.Text = "Scala Verticale"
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
        ' Label23
        ' 
        Label23.AutoSize = True
        Label23.Location = New Point(6, 51)
        Label23.Margin = New Padding(4, 0, 4, 0)
        Label23.Name = "Label23"
        Label23.Size = New Size(96, 15)
        Label23.TabIndex = 27
        Label23.Text = "Scala Orizzontale"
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
        ' OpenFileDialog1
        ' 
        OpenFileDialog1.FileName = "OpenFileDialog1"
        ' 
        ' FrmCuboP
        ' 
        AcceptButton = Button1
        AutoScaleDimensions = New SizeF(7F, 15F)
        AutoScaleMode = AutoScaleMode.Font
        CancelButton = Button2
        ClientSize = New Size(420, 474)
        Controls.Add(PanelImmagine)
        Controls.Add(Panel4)
        Controls.Add(Panel2)
        Controls.Add(PicCuboP)
        Controls.Add(Panel1)
        FormBorderStyle = FormBorderStyle.FixedDialog
        Icon = My.Resources.Resources.CuboI
        Margin = New Padding(4, 3, 4, 3)
        MaximizeBox = False
        MinimizeBox = False
        Name = "FrmCuboP"
        StartPosition = FormStartPosition.CenterScreen
        Text = "Cubo/Parallelepipedo"
        Panel1.ResumeLayout(False)
        Panel1.PerformLayout()
        Panel2.ResumeLayout(False)
        Panel2.PerformLayout()
        Panel4.ResumeLayout(False)
        Panel4.PerformLayout()
        Panel5.ResumeLayout(False)
        Panel5.PerformLayout()
        PanelImmagine.ResumeLayout(False)
        PanelImmagine.PerformLayout()
        ToolStrip1.ResumeLayout(False)
        ToolStrip1.PerformLayout()
        ToolStrip2.ResumeLayout(False)
        ToolStrip2.PerformLayout()
        CType(PicCuboP, ComponentModel.ISupportInitialize).EndInit()
        ResumeLayout(False)
    End Sub

    Friend WithEvents Panel1 As Panel
    Friend WithEvents Label2 As Label
    Friend WithEvents Label3 As Label
    Friend WithEvents TextBox1 As TextBox
    Friend WithEvents Label4 As Label
    Friend WithEvents TextBox2 As TextBox
    Friend WithEvents Label5 As Label
    Friend WithEvents TextBox3 As TextBox
    Friend WithEvents Label6 As Label
    Friend WithEvents Label7 As Label
    Friend WithEvents TextBox7 As TextBox
    Friend WithEvents Label11 As Label
    Friend WithEvents TextBox8 As TextBox
    Friend WithEvents Label12 As Label
    Friend WithEvents TextBox9 As TextBox
    Friend WithEvents Label13 As Label
    Friend WithEvents Label14 As Label
    Friend WithEvents TextBox4 As TextBox
    Friend WithEvents Label15 As Label
    Friend WithEvents TextBox5 As TextBox
    Friend WithEvents Label16 As Label
    Friend WithEvents TextBox6 As TextBox
    Friend WithEvents PicCuboP As PictureBox
    Friend WithEvents Panel2 As Panel
    Friend WithEvents Label17 As Label
    Friend WithEvents Label18 As Label
    Friend WithEvents Button3 As Button
    Friend WithEvents Label19 As Label
    Friend WithEvents Button4 As Button
    Friend WithEvents Label20 As Label
    Friend WithEvents Button5 As Button
    Friend WithEvents Panel4 As Panel
    Friend WithEvents Panel5 As Panel
    Friend WithEvents Label9 As Label
    Friend WithEvents ToolStrip2 As ToolStrip
    Friend WithEvents ToolStripButton5 As ToolStripButton
    Friend WithEvents TxtCampituraOggetti As TextBox
    Friend WithEvents ToolStrip1 As ToolStrip
    Friend WithEvents ToolStripButton1 As ToolStripButton
    Friend WithEvents ToolStripButton2 As ToolStripButton
    Friend WithEvents ToolStripButton3 As ToolStripButton
    Friend WithEvents ToolStripButton4 As ToolStripButton
    Friend WithEvents Label8 As Label
    Friend WithEvents Button1 As Button
    Friend WithEvents Button2 As Button
    Friend WithEvents PanelImmagine As Panel
    Friend WithEvents CmbImageLayout As ComboBox
    Friend WithEvents Label24 As Label
    Friend WithEvents TxtAlfaImg As TextBox
    Friend WithEvents Label10 As Label
    Friend WithEvents BtnApply As Button
    Friend WithEvents Label21 As Label
    Friend WithEvents TxtScalaYImg As TextBox
    Friend WithEvents Label22 As Label
    Friend WithEvents TxtScalaXImg As TextBox
    Friend WithEvents Label23 As Label
    Friend WithEvents Button6 As Button
    Friend WithEvents TxtFileImmagine As TextBox
    Friend WithEvents OpenFileDialog1 As OpenFileDialog
    Friend WithEvents ColorDialog1 As ColorDialog
End Class

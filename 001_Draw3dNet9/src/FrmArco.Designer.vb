<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FrmArco
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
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

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        PanelImmagine = New Panel()
        CmbImageLayout = New ComboBox()
        Label22 = New Label()
        TxtAlfaImg = New TextBox()
        Label17 = New Label()
        BtnApply = New Button()
        Label19 = New Label()
        TxtScalaYImg = New TextBox()
        Label20 = New Label()
        TxtScalaXImg = New TextBox()
        Label21 = New Label()
        Button6 = New Button()
        TxtFileImmagine = New TextBox()
        PicArco = New PictureBox()
        Panel2 = New Panel()
        TextBox9 = New TextBox()
        Label10 = New Label()
        TextBox8 = New TextBox()
        Label13 = New Label()
        TextBox7 = New TextBox()
        Label14 = New Label()
        Label18 = New Label()
        Panel1 = New Panel()
        TextBox6 = New TextBox()
        Label12 = New Label()
        TextBox5 = New TextBox()
        Label11 = New Label()
        TextBox4 = New TextBox()
        Label7 = New Label()
        Label6 = New Label()
        TextBox3 = New TextBox()
        Label5 = New Label()
        TextBox2 = New TextBox()
        Label4 = New Label()
        Label2 = New Label()
        TextBox1 = New TextBox()
        Label3 = New Label()
        Panel6 = New Panel()
        lblMsgArcoInvisibile = New Label()
        Button2 = New Button()
        Button1 = New Button()
        Panel3 = New Panel()
        Label1 = New Label()
        Button4 = New Button()
        TxtCampituraOggetti = New TextBox()
        ToolStrip1 = New ToolStrip()
        ToolStripButton1 = New ToolStripButton()
        ToolStripButton2 = New ToolStripButton()
        ToolStripButton3 = New ToolStripButton()
        ToolStripButton4 = New ToolStripButton()
        Label8 = New Label()
        TextBox10 = New TextBox()
        CBtipoLin = New ComboBox()
        Label9 = New Label()
        Button3 = New Button()
        Label15 = New Label()
        Label16 = New Label()
        OpenFileDialog1 = New OpenFileDialog()
        ColorDialog1 = New ColorDialog()
        PanelImmagine.SuspendLayout()
        CType(PicArco, ComponentModel.ISupportInitialize).BeginInit()
        Panel2.SuspendLayout()
        Panel1.SuspendLayout()
        Panel6.SuspendLayout()
        Panel3.SuspendLayout()
        ToolStrip1.SuspendLayout()
        SuspendLayout()
        ' 
        ' PanelImmagine
        ' 
        PanelImmagine.BackColor = Color.White
        PanelImmagine.BorderStyle = BorderStyle.FixedSingle
        PanelImmagine.Controls.Add(CmbImageLayout)
        PanelImmagine.Controls.Add(Label22)
        PanelImmagine.Controls.Add(TxtAlfaImg)
        PanelImmagine.Controls.Add(Label17)
        PanelImmagine.Controls.Add(BtnApply)
        PanelImmagine.Controls.Add(Label19)
        PanelImmagine.Controls.Add(TxtScalaYImg)
        PanelImmagine.Controls.Add(Label20)
        PanelImmagine.Controls.Add(TxtScalaXImg)
        PanelImmagine.Controls.Add(Label21)
        PanelImmagine.Controls.Add(Button6)
        PanelImmagine.Controls.Add(TxtFileImmagine)
        PanelImmagine.Location = New Point(3, 193)
        PanelImmagine.Margin = New Padding(4, 3, 4, 3)
        PanelImmagine.Name = "PanelImmagine"
        PanelImmagine.Size = New Size(399, 104)
        PanelImmagine.TabIndex = 23
        PanelImmagine.Visible = False
        ' 
        ' CmbImageLayout
        ' 
        CmbImageLayout.DropDownStyle = ComboBoxStyle.DropDownList
        CmbImageLayout.FormattingEnabled = True
        CmbImageLayout.Items.AddRange(New Object() {"Nessuna", "Ripeti", "Ripeti Specchiando", "Stira"})
        CmbImageLayout.Location = New Point(274, 34)
        CmbImageLayout.Name = "CmbImageLayout"
        CmbImageLayout.Size = New Size(102, 23)
        CmbImageLayout.TabIndex = 45
        ' 
        ' Label22
        ' 
        Label22.AutoSize = True
        Label22.ForeColor = Color.Black
        Label22.Location = New Point(171, 37)
        Label22.Margin = New Padding(4, 0, 4, 0)
        Label22.Name = "Label22"
        Label22.Size = New Size(78, 21)
        Label22.TabIndex = 44
        Label22.Text = "Image Layout"
        Label22.UseCompatibleTextRendering = True
        ' 
        ' TxtAlfaImg
        ' 
        TxtAlfaImg.BorderStyle = BorderStyle.FixedSingle
        TxtAlfaImg.Location = New Point(225, 67)
        TxtAlfaImg.Margin = New Padding(4, 3, 4, 3)
        TxtAlfaImg.Name = "TxtAlfaImg"
        TxtAlfaImg.Size = New Size(45, 23)
        TxtAlfaImg.TabIndex = 36
        TxtAlfaImg.Text = "0"
        TxtAlfaImg.TextAlign = HorizontalAlignment.Center
        ' 
        ' Label17
        ' 
        Label17.AutoSize = True
        Label17.Location = New Point(169, 71)
        Label17.Margin = New Padding(4, 0, 4, 0)
        Label17.Name = "Label17"
        Label17.Size = New Size(53, 15)
        Label17.TabIndex = 35
        Label17.Text = "a° Trama"
        ' 
        ' BtnApply
        ' 
        BtnApply.Location = New Point(274, 66)
        BtnApply.Margin = New Padding(4, 3, 4, 3)
        BtnApply.Name = "BtnApply"
        BtnApply.Size = New Size(103, 24)
        BtnApply.TabIndex = 3
        BtnApply.Text = "Apply"
        BtnApply.UseVisualStyleBackColor = True
        ' 
        ' Label19
        ' 
        Label19.AutoSize = True
        Label19.Location = New Point(6, 9)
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
        TxtScalaYImg.Location = New Point(122, 67)
        TxtScalaYImg.Margin = New Padding(4, 3, 4, 3)
        TxtScalaYImg.Name = "TxtScalaYImg"
        TxtScalaYImg.Size = New Size(45, 23)
        TxtScalaYImg.TabIndex = 2
        TxtScalaYImg.Text = "1,00"
        TxtScalaYImg.TextAlign = HorizontalAlignment.Center
        ' 
        ' Label20
        ' 
        Label20.AutoSize = True
        Label20.Location = New Point(6, 71)
        Label20.Margin = New Padding(4, 0, 4, 0)
        Label20.Name = "Label20"
        Label20.Size = New Size(81, 15)
        Label20.TabIndex = 29
        Label20.Text = "Scala Verticale"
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
        ' Label21
        ' 
        Label21.AutoSize = True
        Label21.Location = New Point(6, 39)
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
        Button6.Location = New Point(97, 2)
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
        TxtFileImmagine.Location = New Point(122, 3)
        TxtFileImmagine.Margin = New Padding(4, 3, 4, 3)
        TxtFileImmagine.Name = "TxtFileImmagine"
        TxtFileImmagine.ReadOnly = True
        TxtFileImmagine.Size = New Size(254, 23)
        TxtFileImmagine.TabIndex = 0
        ' 
        ' PicArco
        ' 
        PicArco.BackColor = Color.White
        PicArco.BackgroundImage = My.Resources.Resources.IconaLarge
        PicArco.BackgroundImageLayout = ImageLayout.Zoom
        PicArco.BorderStyle = BorderStyle.FixedSingle
        PicArco.Cursor = Cursors.Cross
        PicArco.Location = New Point(208, 123)
        PicArco.Margin = New Padding(4, 3, 4, 3)
        PicArco.Name = "PicArco"
        PicArco.Size = New Size(221, 219)
        PicArco.TabIndex = 22
        PicArco.TabStop = False
        ' 
        ' Panel2
        ' 
        Panel2.BorderStyle = BorderStyle.FixedSingle
        Panel2.Controls.Add(TextBox9)
        Panel2.Controls.Add(Label10)
        Panel2.Controls.Add(TextBox8)
        Panel2.Controls.Add(Label13)
        Panel2.Controls.Add(TextBox7)
        Panel2.Controls.Add(Label14)
        Panel2.Controls.Add(Label18)
        Panel2.Location = New Point(14, 14)
        Panel2.Margin = New Padding(4, 3, 4, 3)
        Panel2.Name = "Panel2"
        Panel2.Size = New Size(186, 102)
        Panel2.TabIndex = 19
        ' 
        ' TextBox9
        ' 
        TextBox9.BorderStyle = BorderStyle.FixedSingle
        TextBox9.Location = New Point(92, 69)
        TextBox9.Margin = New Padding(4, 3, 4, 3)
        TextBox9.Name = "TextBox9"
        TextBox9.Size = New Size(76, 23)
        TextBox9.TabIndex = 2
        TextBox9.TextAlign = HorizontalAlignment.Center
        ' 
        ' Label10
        ' 
        Label10.AutoSize = True
        Label10.Location = New Point(4, 73)
        Label10.Margin = New Padding(4, 0, 4, 0)
        Label10.Name = "Label10"
        Label10.Size = New Size(68, 15)
        Label10.TabIndex = 13
        Label10.Text = "Quota     Zc"
        ' 
        ' TextBox8
        ' 
        TextBox8.BorderStyle = BorderStyle.FixedSingle
        TextBox8.Location = New Point(92, 45)
        TextBox8.Margin = New Padding(4, 3, 4, 3)
        TextBox8.Name = "TextBox8"
        TextBox8.Size = New Size(76, 23)
        TextBox8.TabIndex = 1
        TextBox8.TextAlign = HorizontalAlignment.Center
        ' 
        ' Label13
        ' 
        Label13.AutoSize = True
        Label13.Location = New Point(4, 48)
        Label13.Margin = New Padding(4, 0, 4, 0)
        Label13.Name = "Label13"
        Label13.Size = New Size(68, 15)
        Label13.TabIndex = 11
        Label13.Text = "Ordinata Yc"
        ' 
        ' TextBox7
        ' 
        TextBox7.BorderStyle = BorderStyle.FixedSingle
        TextBox7.Location = New Point(92, 21)
        TextBox7.Margin = New Padding(4, 3, 4, 3)
        TextBox7.Name = "TextBox7"
        TextBox7.Size = New Size(76, 23)
        TextBox7.TabIndex = 0
        TextBox7.TextAlign = HorizontalAlignment.Center
        ' 
        ' Label14
        ' 
        Label14.AutoSize = True
        Label14.Location = New Point(4, 24)
        Label14.Margin = New Padding(4, 0, 4, 0)
        Label14.Name = "Label14"
        Label14.Size = New Size(64, 15)
        Label14.TabIndex = 9
        Label14.Text = "Ascissa  Xc"
        ' 
        ' Label18
        ' 
        Label18.AutoSize = True
        Label18.ForeColor = Color.Blue
        Label18.Location = New Point(4, 3)
        Label18.Margin = New Padding(4, 0, 4, 0)
        Label18.Name = "Label18"
        Label18.Size = New Size(43, 15)
        Label18.TabIndex = 2
        Label18.Text = "Centro"
        ' 
        ' Panel1
        ' 
        Panel1.BorderStyle = BorderStyle.FixedSingle
        Panel1.Controls.Add(TextBox6)
        Panel1.Controls.Add(Label12)
        Panel1.Controls.Add(TextBox5)
        Panel1.Controls.Add(Label11)
        Panel1.Controls.Add(TextBox4)
        Panel1.Controls.Add(Label7)
        Panel1.Controls.Add(Label6)
        Panel1.Controls.Add(TextBox3)
        Panel1.Controls.Add(Label5)
        Panel1.Controls.Add(TextBox2)
        Panel1.Controls.Add(Label4)
        Panel1.Controls.Add(Label2)
        Panel1.Controls.Add(TextBox1)
        Panel1.Controls.Add(Label3)
        Panel1.Location = New Point(14, 123)
        Panel1.Margin = New Padding(4, 3, 4, 3)
        Panel1.Name = "Panel1"
        Panel1.Size = New Size(186, 219)
        Panel1.TabIndex = 18
        ' 
        ' TextBox6
        ' 
        TextBox6.BorderStyle = BorderStyle.FixedSingle
        TextBox6.Location = New Point(94, 181)
        TextBox6.Margin = New Padding(4, 3, 4, 3)
        TextBox6.Name = "TextBox6"
        TextBox6.Size = New Size(76, 23)
        TextBox6.TabIndex = 8
        TextBox6.TextAlign = HorizontalAlignment.Center
        ' 
        ' Label12
        ' 
        Label12.AutoSize = True
        Label12.Location = New Point(6, 185)
        Label12.Margin = New Padding(4, 0, 4, 0)
        Label12.Name = "Label12"
        Label12.Size = New Size(68, 15)
        Label12.TabIndex = 14
        Label12.Text = "Quota     Z2"
        ' 
        ' TextBox5
        ' 
        TextBox5.BorderStyle = BorderStyle.FixedSingle
        TextBox5.Location = New Point(94, 155)
        TextBox5.Margin = New Padding(4, 3, 4, 3)
        TextBox5.Name = "TextBox5"
        TextBox5.Size = New Size(76, 23)
        TextBox5.TabIndex = 7
        TextBox5.TextAlign = HorizontalAlignment.Center
        ' 
        ' Label11
        ' 
        Label11.AutoSize = True
        Label11.Location = New Point(6, 158)
        Label11.Margin = New Padding(4, 0, 4, 0)
        Label11.Name = "Label11"
        Label11.Size = New Size(69, 15)
        Label11.TabIndex = 12
        Label11.Text = "Ordinata Y2"
        ' 
        ' TextBox4
        ' 
        TextBox4.BorderStyle = BorderStyle.FixedSingle
        TextBox4.Location = New Point(94, 128)
        TextBox4.Margin = New Padding(4, 3, 4, 3)
        TextBox4.Name = "TextBox4"
        TextBox4.Size = New Size(76, 23)
        TextBox4.TabIndex = 6
        TextBox4.TextAlign = HorizontalAlignment.Center
        ' 
        ' Label7
        ' 
        Label7.AutoSize = True
        Label7.Location = New Point(6, 132)
        Label7.Margin = New Padding(4, 0, 4, 0)
        Label7.Name = "Label7"
        Label7.Size = New Size(64, 15)
        Label7.TabIndex = 10
        Label7.Text = "Ascissa  X2"
        ' 
        ' Label6
        ' 
        Label6.AutoSize = True
        Label6.ForeColor = Color.Blue
        Label6.Location = New Point(4, 107)
        Label6.Margin = New Padding(4, 0, 4, 0)
        Label6.Name = "Label6"
        Label6.Size = New Size(73, 15)
        Label6.TabIndex = 9
        Label6.Text = "Punto Finale"
        ' 
        ' TextBox3
        ' 
        TextBox3.BorderStyle = BorderStyle.FixedSingle
        TextBox3.Location = New Point(94, 74)
        TextBox3.Margin = New Padding(4, 3, 4, 3)
        TextBox3.Name = "TextBox3"
        TextBox3.Size = New Size(76, 23)
        TextBox3.TabIndex = 5
        TextBox3.TextAlign = HorizontalAlignment.Center
        ' 
        ' Label5
        ' 
        Label5.AutoSize = True
        Label5.Location = New Point(6, 77)
        Label5.Margin = New Padding(4, 0, 4, 0)
        Label5.Name = "Label5"
        Label5.Size = New Size(68, 15)
        Label5.TabIndex = 7
        Label5.Text = "Quota     Z1"
        ' 
        ' TextBox2
        ' 
        TextBox2.BorderStyle = BorderStyle.FixedSingle
        TextBox2.Location = New Point(94, 50)
        TextBox2.Margin = New Padding(4, 3, 4, 3)
        TextBox2.Name = "TextBox2"
        TextBox2.Size = New Size(76, 23)
        TextBox2.TabIndex = 4
        TextBox2.TextAlign = HorizontalAlignment.Center
        ' 
        ' Label4
        ' 
        Label4.AutoSize = True
        Label4.Location = New Point(6, 53)
        Label4.Margin = New Padding(4, 0, 4, 0)
        Label4.Name = "Label4"
        Label4.Size = New Size(69, 15)
        Label4.TabIndex = 5
        Label4.Text = "Ordinata Y1"
        ' 
        ' Label2
        ' 
        Label2.AutoSize = True
        Label2.ForeColor = Color.Blue
        Label2.Location = New Point(4, 3)
        Label2.Margin = New Padding(4, 0, 4, 0)
        Label2.Name = "Label2"
        Label2.Size = New Size(78, 15)
        Label2.TabIndex = 2
        Label2.Text = "Punto Iniziale"
        ' 
        ' TextBox1
        ' 
        TextBox1.BorderStyle = BorderStyle.FixedSingle
        TextBox1.Location = New Point(94, 25)
        TextBox1.Margin = New Padding(4, 3, 4, 3)
        TextBox1.Name = "TextBox1"
        TextBox1.Size = New Size(76, 23)
        TextBox1.TabIndex = 3
        TextBox1.TextAlign = HorizontalAlignment.Center
        ' 
        ' Label3
        ' 
        Label3.AutoSize = True
        Label3.Location = New Point(6, 29)
        Label3.Margin = New Padding(4, 0, 4, 0)
        Label3.Name = "Label3"
        Label3.Size = New Size(64, 15)
        Label3.TabIndex = 3
        Label3.Text = "Ascissa  X1"
        ' 
        ' Panel6
        ' 
        Panel6.BorderStyle = BorderStyle.FixedSingle
        Panel6.Controls.Add(lblMsgArcoInvisibile)
        Panel6.Controls.Add(Button2)
        Panel6.Controls.Add(Button1)
        Panel6.Location = New Point(436, 125)
        Panel6.Margin = New Padding(4, 3, 4, 3)
        Panel6.Name = "Panel6"
        Panel6.Size = New Size(174, 218)
        Panel6.TabIndex = 21
        ' 
        ' lblMsgArcoInvisibile
        ' 
        lblMsgArcoInvisibile.BackColor = Color.Aquamarine
        lblMsgArcoInvisibile.ForeColor = Color.Black
        lblMsgArcoInvisibile.Location = New Point(2, 3)
        lblMsgArcoInvisibile.Margin = New Padding(4, 0, 4, 0)
        lblMsgArcoInvisibile.Name = "lblMsgArcoInvisibile"
        lblMsgArcoInvisibile.Size = New Size(170, 68)
        lblMsgArcoInvisibile.TabIndex = 10
        lblMsgArcoInvisibile.Text = "ARCO INVISIBILE" & vbCrLf & "Se TipoLinea = ""Nessuna"" e Campitura = ""Trasparente""" & vbCrLf
        lblMsgArcoInvisibile.Visible = False
        ' 
        ' Button2
        ' 
        Button2.BackColor = Color.Transparent
        Button2.DialogResult = DialogResult.Cancel
        Button2.ImageAlign = ContentAlignment.MiddleLeft
        Button2.Location = New Point(4, 118)
        Button2.Margin = New Padding(4, 3, 4, 3)
        Button2.Name = "Button2"
        Button2.Padding = New Padding(2)
        Button2.Size = New Size(161, 29)
        Button2.TabIndex = 1
        Button2.Text = "Esci"
        Button2.UseVisualStyleBackColor = False
        ' 
        ' Button1
        ' 
        Button1.BackColor = Color.Transparent
        Button1.DialogResult = DialogResult.OK
        Button1.ImageAlign = ContentAlignment.MiddleLeft
        Button1.Location = New Point(4, 77)
        Button1.Margin = New Padding(4, 3, 4, 3)
        Button1.Name = "Button1"
        Button1.Padding = New Padding(2)
        Button1.Size = New Size(161, 29)
        Button1.TabIndex = 0
        Button1.Text = "Registra"
        Button1.UseVisualStyleBackColor = False
        ' 
        ' Panel3
        ' 
        Panel3.BorderStyle = BorderStyle.FixedSingle
        Panel3.Controls.Add(Label1)
        Panel3.Controls.Add(Button4)
        Panel3.Controls.Add(TxtCampituraOggetti)
        Panel3.Controls.Add(ToolStrip1)
        Panel3.Controls.Add(Label8)
        Panel3.Controls.Add(TextBox10)
        Panel3.Controls.Add(CBtipoLin)
        Panel3.Controls.Add(Label9)
        Panel3.Controls.Add(Button3)
        Panel3.Controls.Add(Label15)
        Panel3.Controls.Add(Label16)
        Panel3.Location = New Point(208, 14)
        Panel3.Margin = New Padding(4, 3, 4, 3)
        Panel3.Name = "Panel3"
        Panel3.Size = New Size(402, 102)
        Panel3.TabIndex = 30
        ' 
        ' Label1
        ' 
        Label1.AutoSize = True
        Label1.ForeColor = Color.Blue
        Label1.Location = New Point(204, 51)
        Label1.Margin = New Padding(4, 0, 4, 0)
        Label1.Name = "Label1"
        Label1.Size = New Size(40, 21)
        Label1.TabIndex = 27
        Label1.Text = "Colore"
        Label1.UseCompatibleTextRendering = True
        ' 
        ' Button4
        ' 
        Button4.BackColor = Color.Yellow
        Button4.FlatStyle = FlatStyle.Flat
        Button4.Location = New Point(250, 49)
        Button4.Margin = New Padding(4, 3, 4, 3)
        Button4.Name = "Button4"
        Button4.Size = New Size(23, 21)
        Button4.TabIndex = 26
        Button4.UseVisualStyleBackColor = False
        ' 
        ' TxtCampituraOggetti
        ' 
        TxtCampituraOggetti.BackColor = SystemColors.Control
        TxtCampituraOggetti.BorderStyle = BorderStyle.None
        TxtCampituraOggetti.Font = New Font("Microsoft Sans Serif", 8.25F, FontStyle.Italic, GraphicsUnit.Point, CByte(0))
        TxtCampituraOggetti.ForeColor = Color.Black
        TxtCampituraOggetti.ImeMode = ImeMode.On
        TxtCampituraOggetti.Location = New Point(4, 75)
        TxtCampituraOggetti.Margin = New Padding(4, 3, 4, 3)
        TxtCampituraOggetti.Name = "TxtCampituraOggetti"
        TxtCampituraOggetti.Size = New Size(391, 13)
        TxtCampituraOggetti.TabIndex = 25
        TxtCampituraOggetti.Text = "Opaco"
        ' 
        ' ToolStrip1
        ' 
        ToolStrip1.BackColor = Color.Transparent
        ToolStrip1.Dock = DockStyle.None
        ToolStrip1.GripStyle = ToolStripGripStyle.Hidden
        ToolStrip1.Items.AddRange(New ToolStripItem() {ToolStripButton1, ToolStripButton2, ToolStripButton3, ToolStripButton4})
        ToolStrip1.Location = New Point(85, 46)
        ToolStrip1.Name = "ToolStrip1"
        ToolStrip1.Padding = New Padding(0)
        ToolStrip1.Size = New Size(94, 25)
        ToolStrip1.TabIndex = 23
        ToolStrip1.Text = "ToolStrip7"
        ' 
        ' ToolStripButton1
        ' 
        ToolStripButton1.BackColor = SystemColors.Control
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
        ToolStripButton3.BackColor = Color.Transparent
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
        ToolStripButton4.BackgroundImageLayout = ImageLayout.Zoom
        ToolStripButton4.DisplayStyle = ToolStripItemDisplayStyle.Image
        ToolStripButton4.Image = My.Resources.Resources.Paint
        ToolStripButton4.ImageTransparentColor = Color.Transparent
        ToolStripButton4.Margin = New Padding(0, 0, 0, 2)
        ToolStripButton4.Name = "ToolStripButton4"
        ToolStripButton4.Size = New Size(23, 23)
        ToolStripButton4.Text = "Immagine"
        ' 
        ' Label8
        ' 
        Label8.AutoSize = True
        Label8.ForeColor = Color.Blue
        Label8.Location = New Point(4, 51)
        Label8.Margin = New Padding(4, 0, 4, 0)
        Label8.Name = "Label8"
        Label8.Size = New Size(78, 21)
        Label8.TabIndex = 24
        Label8.Text = "Riempimento"
        Label8.UseCompatibleTextRendering = True
        ' 
        ' TextBox10
        ' 
        TextBox10.BorderStyle = BorderStyle.FixedSingle
        TextBox10.Location = New Point(350, 21)
        TextBox10.Margin = New Padding(4, 3, 4, 3)
        TextBox10.Name = "TextBox10"
        TextBox10.Size = New Size(42, 23)
        TextBox10.TabIndex = 11
        TextBox10.Text = "0"
        TextBox10.TextAlign = HorizontalAlignment.Center
        ' 
        ' CBtipoLin
        ' 
        CBtipoLin.DropDownStyle = ComboBoxStyle.DropDownList
        CBtipoLin.FormattingEnabled = True
        CBtipoLin.Items.AddRange(New Object() {"", "Continua", "Tratteggiata", "Punteggiata", "Tratto-Punto", "Semitrasparente"})
        CBtipoLin.Location = New Point(71, 20)
        CBtipoLin.Margin = New Padding(4, 3, 4, 3)
        CBtipoLin.Name = "CBtipoLin"
        CBtipoLin.Size = New Size(122, 23)
        CBtipoLin.TabIndex = 9
        ' 
        ' Label9
        ' 
        Label9.AutoSize = True
        Label9.ForeColor = Color.Blue
        Label9.Location = New Point(4, 23)
        Label9.Margin = New Padding(4, 0, 4, 0)
        Label9.Name = "Label9"
        Label9.Size = New Size(61, 15)
        Label9.TabIndex = 16
        Label9.Text = "Tipo Linea"
        ' 
        ' Button3
        ' 
        Button3.BackColor = Color.LightGray
        Button3.FlatStyle = FlatStyle.Flat
        Button3.Location = New Point(250, 21)
        Button3.Margin = New Padding(4, 3, 4, 3)
        Button3.Name = "Button3"
        Button3.Size = New Size(23, 21)
        Button3.TabIndex = 10
        Button3.UseVisualStyleBackColor = False
        ' 
        ' Label15
        ' 
        Label15.AutoSize = True
        Label15.ForeColor = Color.Blue
        Label15.Location = New Point(204, 24)
        Label15.Margin = New Padding(4, 0, 4, 0)
        Label15.Name = "Label15"
        Label15.Size = New Size(40, 21)
        Label15.TabIndex = 2
        Label15.Text = "Colore"
        Label15.UseCompatibleTextRendering = True
        ' 
        ' Label16
        ' 
        Label16.AutoSize = True
        Label16.ForeColor = Color.Blue
        Label16.Location = New Point(287, 24)
        Label16.Margin = New Padding(4, 0, 4, 0)
        Label16.Name = "Label16"
        Label16.Size = New Size(53, 21)
        Label16.TabIndex = 21
        Label16.Text = "Spessore"
        Label16.UseCompatibleTextRendering = True
        ' 
        ' OpenFileDialog1
        ' 
        OpenFileDialog1.FileName = "OpenFileDialog1"
        ' 
        ' FrmArco
        ' 
        AcceptButton = Button1
        AutoScaleDimensions = New SizeF(7F, 15F)
        AutoScaleMode = AutoScaleMode.Font
        CancelButton = Button2
        ClientSize = New Size(623, 355)
        Controls.Add(PanelImmagine)
        Controls.Add(Panel3)
        Controls.Add(PicArco)
        Controls.Add(Panel2)
        Controls.Add(Panel1)
        Controls.Add(Panel6)
        FormBorderStyle = FormBorderStyle.FixedDialog
        Margin = New Padding(4, 3, 4, 3)
        MaximizeBox = False
        MinimizeBox = False
        Name = "FrmArco"
        Text = "Arco"
        PanelImmagine.ResumeLayout(False)
        PanelImmagine.PerformLayout()
        CType(PicArco, ComponentModel.ISupportInitialize).EndInit()
        Panel2.ResumeLayout(False)
        Panel2.PerformLayout()
        Panel1.ResumeLayout(False)
        Panel1.PerformLayout()
        Panel6.ResumeLayout(False)
        Panel3.ResumeLayout(False)
        Panel3.PerformLayout()
        ToolStrip1.ResumeLayout(False)
        ToolStrip1.PerformLayout()
        ResumeLayout(False)
    End Sub
    Friend WithEvents PanelImmagine As Panel
    Friend WithEvents BtnApply As Button
    Friend WithEvents Label19 As Label
    Friend WithEvents TxtScalaYImg As TextBox
    Friend WithEvents Label20 As Label
    Friend WithEvents TxtScalaXImg As TextBox
    Friend WithEvents Label21 As Label
    Friend WithEvents Button6 As Button
    Friend WithEvents TxtFileImmagine As TextBox
    Friend WithEvents PicArco As PictureBox
    Friend WithEvents Panel2 As Panel
    Friend WithEvents Label18 As Label
    Friend WithEvents Panel1 As Panel
    Friend WithEvents TextBox6 As TextBox
    Friend WithEvents Label12 As Label
    Friend WithEvents TextBox5 As TextBox
    Friend WithEvents Label11 As Label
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
    Friend WithEvents Panel6 As Panel
    Friend WithEvents Button2 As Button
    Friend WithEvents Button1 As Button
    Friend WithEvents TextBox9 As TextBox
    Friend WithEvents Label10 As Label
    Friend WithEvents TextBox8 As TextBox
    Friend WithEvents Label13 As Label
    Friend WithEvents TextBox7 As TextBox
    Friend WithEvents Label14 As Label
    Friend WithEvents Panel3 As Panel
    Friend WithEvents Label1 As Label
    Friend WithEvents Button4 As Button
    Public WithEvents TxtCampituraOggetti As TextBox
    Friend WithEvents ToolStrip1 As ToolStrip
    Friend WithEvents ToolStripButton1 As ToolStripButton
    Friend WithEvents ToolStripButton2 As ToolStripButton
    Friend WithEvents ToolStripButton3 As ToolStripButton
    Friend WithEvents ToolStripButton4 As ToolStripButton
    Friend WithEvents Label8 As Label
    Friend WithEvents TextBox10 As TextBox
    Friend WithEvents CBtipoLin As ComboBox
    Friend WithEvents Label9 As Label
    Friend WithEvents Button3 As Button
    Friend WithEvents Label15 As Label
    Friend WithEvents Label16 As Label
    Friend WithEvents OpenFileDialog1 As OpenFileDialog
    Friend WithEvents ColorDialog1 As ColorDialog
    Friend WithEvents lblMsgArcoInvisibile As Label
    Friend WithEvents TxtAlfaImg As TextBox
    Friend WithEvents Label17 As Label
    Friend WithEvents CmbImageLayout As ComboBox
    Friend WithEvents Label22 As Label
End Class

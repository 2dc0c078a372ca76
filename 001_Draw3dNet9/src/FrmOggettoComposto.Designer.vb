Partial Class FrmOggettoComposto
    Inherits System.Windows.Forms.Form

    'NOTA: la procedura che segue è richiesta da Progettazione Windows Form
    'Può essere modificata in Progettazione Windows Form.  
    'Non modificarla con l'editor del codice.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        components = New ComponentModel.Container()
        Label1 = New Label()
        TxtDescr = New TextBox()
        Panel1 = New Panel()
        TxtZ = New TextBox()
        Label5 = New Label()
        TxtY = New TextBox()
        Label4 = New Label()
        TxtX = New TextBox()
        Label3 = New Label()
        Label2 = New Label()
        Panel7 = New Panel()
        PictureBox4 = New PictureBox()
        PictureBox3 = New PictureBox()
        Label12 = New Label()
        TxtGamma = New TextBox()
        PictureBox2 = New PictureBox()
        Label13 = New Label()
        TxtBeta = New TextBox()
        Label18 = New Label()
        TxtAlfa = New TextBox()
        Label14 = New Label()
        BtnRegistra = New Button()
        BtnAnnulla = New Button()
        PicOggetto = New PictureBox()
        Panel6 = New Panel()
        ListViewFigli = New ListView()
        ColIDFigli = New ColumnHeader()
        ColTipoFigli = New ColumnHeader()
        ColInfoFigli = New ColumnHeader()
        Nfaccia = New ColumnHeader()
        TSfigli = New ToolStrip()
        TSaddOggettoFiglio = New ToolStripButton()
        TSmodOggettoFiglio = New ToolStripButton()
        TSdelOggettoFiglio = New ToolStripButton()
        ToolStripSeparator1 = New ToolStripSeparator()
        ToolStripLabel1 = New ToolStripLabel()
        TSVisFigli = New ToolStripButton()
        ToolStripSeparator2 = New ToolStripSeparator()
        TSselFigli = New ToolStripButton()
        TSdeselFigli = New ToolStripButton()
        Label11 = New Label()
        Panel4 = New Panel()
        ListViewTipiBase = New ListView()
        ColIDTipiBase = New ColumnHeader()
        ColInfoTipiBase = New ColumnHeader()
        Label7 = New Label()
        CmbTipiBase = New ComboBox()
        BtnSel = New Button()
        Button1 = New Button()
        Panel5 = New Panel()
        PanelImmagine = New Panel()
        Label30 = New Label()
        Button9 = New Button()
        TxtFileImmagine = New TextBox()
        Label29 = New Label()
        TxtScalaXImg = New TextBox()
        Label26 = New Label()
        CmbImageLayout = New ComboBox()
        Label28 = New Label()
        TxtScalaYImg = New TextBox()
        Label27 = New Label()
        TxtAlfaImg = New TextBox()
        BtnApply = New Button()
        Label22 = New Label()
        Label21 = New Label()
        ComboBox1 = New ComboBox()
        Label20 = New Label()
        Button7 = New Button()
        Label19 = New Label()
        TextBox1 = New TextBox()
        Label25 = New Label()
        ToolStrip4 = New ToolStrip()
        ToolStripButton1 = New ToolStripButton()
        ToolStripButton2 = New ToolStripButton()
        ToolStripButton3 = New ToolStripButton()
        ToolStripButton4 = New ToolStripButton()
        lblCampitura = New Label()
        lblImmagine = New Label()
        Label24 = New Label()
        Button8 = New Button()
        Panel8 = New Panel()
        ToolStrip3 = New ToolStrip()
        ToolStripButton5 = New ToolStripButton()
        Label23 = New Label()
        BtnApplyVisFigli = New Button()
        Button5 = New Button()
        ToolTip1 = New ToolTip(components)
        ColorDialog1 = New ColorDialog()
        OpenFileDialog1 = New OpenFileDialog()
        Panel1.SuspendLayout()
        Panel7.SuspendLayout()
        CType(PictureBox4, ComponentModel.ISupportInitialize).BeginInit()
        CType(PictureBox3, ComponentModel.ISupportInitialize).BeginInit()
        CType(PictureBox2, ComponentModel.ISupportInitialize).BeginInit()
        CType(PicOggetto, ComponentModel.ISupportInitialize).BeginInit()
        Panel6.SuspendLayout()
        TSfigli.SuspendLayout()
        Panel4.SuspendLayout()
        Panel5.SuspendLayout()
        PanelImmagine.SuspendLayout()
        ToolStrip4.SuspendLayout()
        Panel8.SuspendLayout()
        ToolStrip3.SuspendLayout()
        SuspendLayout()
        ' 
        ' Label1
        ' 
        Label1.AutoSize = True
        Label1.ForeColor = Color.Blue
        Label1.Location = New Point(12, 15)
        Label1.Margin = New Padding(4, 0, 4, 0)
        Label1.Name = "Label1"
        Label1.Size = New Size(67, 15)
        Label1.TabIndex = 10
        Label1.Text = "Descrizione"
        ' 
        ' TxtDescr
        ' 
        TxtDescr.BorderStyle = BorderStyle.FixedSingle
        TxtDescr.Location = New Point(96, 12)
        TxtDescr.Margin = New Padding(4, 3, 4, 3)
        TxtDescr.Name = "TxtDescr"
        TxtDescr.Size = New Size(410, 23)
        TxtDescr.TabIndex = 0
        ' 
        ' Panel1
        ' 
        Panel1.BorderStyle = BorderStyle.FixedSingle
        Panel1.Controls.Add(TxtZ)
        Panel1.Controls.Add(Label5)
        Panel1.Controls.Add(TxtY)
        Panel1.Controls.Add(Label4)
        Panel1.Controls.Add(TxtX)
        Panel1.Controls.Add(Label3)
        Panel1.Controls.Add(Label2)
        Panel1.Location = New Point(12, 44)
        Panel1.Margin = New Padding(4, 3, 4, 3)
        Panel1.Name = "Panel1"
        Panel1.Size = New Size(186, 102)
        Panel1.TabIndex = 1
        ' 
        ' TxtZ
        ' 
        TxtZ.BorderStyle = BorderStyle.FixedSingle
        TxtZ.Location = New Point(92, 69)
        TxtZ.Margin = New Padding(4, 3, 4, 3)
        TxtZ.Name = "TxtZ"
        TxtZ.Size = New Size(76, 23)
        TxtZ.TabIndex = 2
        TxtZ.TextAlign = HorizontalAlignment.Center
        ' 
        ' Label5
        ' 
        Label5.AutoSize = True
        Label5.Location = New Point(4, 73)
        Label5.Margin = New Padding(4, 0, 4, 0)
        Label5.Name = "Label5"
        Label5.Size = New Size(68, 15)
        Label5.TabIndex = 13
        Label5.Text = "Quota     Zc"
        ' 
        ' TxtY
        ' 
        TxtY.BorderStyle = BorderStyle.FixedSingle
        TxtY.Location = New Point(92, 45)
        TxtY.Margin = New Padding(4, 3, 4, 3)
        TxtY.Name = "TxtY"
        TxtY.Size = New Size(76, 23)
        TxtY.TabIndex = 1
        TxtY.TextAlign = HorizontalAlignment.Center
        ' 
        ' Label4
        ' 
        Label4.AutoSize = True
        Label4.Location = New Point(4, 48)
        Label4.Margin = New Padding(4, 0, 4, 0)
        Label4.Name = "Label4"
        Label4.Size = New Size(68, 15)
        Label4.TabIndex = 11
        Label4.Text = "Ordinata Yc"
        ' 
        ' TxtX
        ' 
        TxtX.BorderStyle = BorderStyle.FixedSingle
        TxtX.Location = New Point(92, 21)
        TxtX.Margin = New Padding(4, 3, 4, 3)
        TxtX.Name = "TxtX"
        TxtX.Size = New Size(76, 23)
        TxtX.TabIndex = 0
        TxtX.TextAlign = HorizontalAlignment.Center
        ' 
        ' Label3
        ' 
        Label3.AutoSize = True
        Label3.Location = New Point(4, 24)
        Label3.Margin = New Padding(4, 0, 4, 0)
        Label3.Name = "Label3"
        Label3.Size = New Size(64, 15)
        Label3.TabIndex = 9
        Label3.Text = "Ascissa  Xc"
        ' 
        ' Label2
        ' 
        Label2.AutoSize = True
        Label2.ForeColor = Color.Blue
        Label2.Location = New Point(4, 3)
        Label2.Margin = New Padding(4, 0, 4, 0)
        Label2.Name = "Label2"
        Label2.Size = New Size(43, 15)
        Label2.TabIndex = 8
        Label2.Text = "Centro"
        ' 
        ' Panel7
        ' 
        Panel7.BorderStyle = BorderStyle.FixedSingle
        Panel7.Controls.Add(PictureBox4)
        Panel7.Controls.Add(PictureBox3)
        Panel7.Controls.Add(Label12)
        Panel7.Controls.Add(TxtGamma)
        Panel7.Controls.Add(PictureBox2)
        Panel7.Controls.Add(Label13)
        Panel7.Controls.Add(TxtBeta)
        Panel7.Controls.Add(Label18)
        Panel7.Controls.Add(TxtAlfa)
        Panel7.Controls.Add(Label14)
        Panel7.Location = New Point(12, 152)
        Panel7.Margin = New Padding(4, 3, 4, 3)
        Panel7.Name = "Panel7"
        Panel7.Size = New Size(186, 108)
        Panel7.TabIndex = 2
        ' 
        ' PictureBox4
        ' 
        PictureBox4.BackgroundImage = My.Resources.Resources.ruotaZ
        PictureBox4.BackgroundImageLayout = ImageLayout.Zoom
        PictureBox4.Location = New Point(6, 75)
        PictureBox4.Name = "PictureBox4"
        PictureBox4.Size = New Size(20, 20)
        PictureBox4.TabIndex = 25
        PictureBox4.TabStop = False
        ' 
        ' PictureBox3
        ' 
        PictureBox3.BackgroundImage = My.Resources.Resources.ruotaY
        PictureBox3.BackgroundImageLayout = ImageLayout.Zoom
        PictureBox3.Location = New Point(6, 51)
        PictureBox3.Name = "PictureBox3"
        PictureBox3.Size = New Size(20, 20)
        PictureBox3.TabIndex = 24
        PictureBox3.TabStop = False
        ' 
        ' Label12
        ' 
        Label12.AutoSize = True
        Label12.Location = New Point(34, 78)
        Label12.Name = "Label12"
        Label12.Size = New Size(13, 15)
        Label12.TabIndex = 23
        Label12.Text = "γ"
        ' 
        ' TxtGamma
        ' 
        TxtGamma.BorderStyle = BorderStyle.FixedSingle
        TxtGamma.Location = New Point(92, 75)
        TxtGamma.Name = "TxtGamma"
        TxtGamma.Size = New Size(76, 23)
        TxtGamma.TabIndex = 2
        TxtGamma.TextAlign = HorizontalAlignment.Center
        ' 
        ' PictureBox2
        ' 
        PictureBox2.BackgroundImage = My.Resources.Resources.ruotaX
        PictureBox2.BackgroundImageLayout = ImageLayout.Zoom
        PictureBox2.Location = New Point(6, 27)
        PictureBox2.Name = "PictureBox2"
        PictureBox2.Size = New Size(20, 20)
        PictureBox2.TabIndex = 21
        PictureBox2.TabStop = False
        ' 
        ' Label13
        ' 
        Label13.AutoSize = True
        Label13.Location = New Point(34, 54)
        Label13.Name = "Label13"
        Label13.Size = New Size(13, 15)
        Label13.TabIndex = 7
        Label13.Text = "β"
        ' 
        ' TxtBeta
        ' 
        TxtBeta.BorderStyle = BorderStyle.FixedSingle
        TxtBeta.Location = New Point(92, 51)
        TxtBeta.Name = "TxtBeta"
        TxtBeta.Size = New Size(76, 23)
        TxtBeta.TabIndex = 1
        TxtBeta.TextAlign = HorizontalAlignment.Center
        ' 
        ' Label18
        ' 
        Label18.AutoSize = True
        Label18.ForeColor = Color.Blue
        Label18.Location = New Point(4, 5)
        Label18.Name = "Label18"
        Label18.Size = New Size(97, 15)
        Label18.TabIndex = 5
        Label18.Text = "Angoli rotazione"
        ' 
        ' TxtAlfa
        ' 
        TxtAlfa.BorderStyle = BorderStyle.FixedSingle
        TxtAlfa.Location = New Point(92, 27)
        TxtAlfa.Name = "TxtAlfa"
        TxtAlfa.Size = New Size(76, 23)
        TxtAlfa.TabIndex = 0
        TxtAlfa.TextAlign = HorizontalAlignment.Center
        ' 
        ' Label14
        ' 
        Label14.AutoSize = True
        Label14.Location = New Point(34, 30)
        Label14.Name = "Label14"
        Label14.Size = New Size(13, 15)
        Label14.TabIndex = 3
        Label14.Text = "α"
        ' 
        ' BtnRegistra
        ' 
        BtnRegistra.DialogResult = DialogResult.OK
        BtnRegistra.Location = New Point(12, 272)
        BtnRegistra.Margin = New Padding(4, 3, 4, 3)
        BtnRegistra.Name = "BtnRegistra"
        BtnRegistra.Size = New Size(186, 29)
        BtnRegistra.TabIndex = 3
        BtnRegistra.Text = "Registra"
        BtnRegistra.UseVisualStyleBackColor = True
        ' 
        ' BtnAnnulla
        ' 
        BtnAnnulla.DialogResult = DialogResult.Cancel
        BtnAnnulla.Location = New Point(12, 309)
        BtnAnnulla.Margin = New Padding(4, 3, 4, 3)
        BtnAnnulla.Name = "BtnAnnulla"
        BtnAnnulla.Size = New Size(186, 29)
        BtnAnnulla.TabIndex = 4
        BtnAnnulla.Text = "Annulla"
        BtnAnnulla.UseVisualStyleBackColor = True
        ' 
        ' PicOggetto
        ' 
        PicOggetto.BackColor = Color.White
        PicOggetto.BackgroundImage = My.Resources.Resources.IconaLarge
        PicOggetto.BackgroundImageLayout = ImageLayout.Zoom
        PicOggetto.BorderStyle = BorderStyle.FixedSingle
        PicOggetto.Cursor = Cursors.Cross
        PicOggetto.Location = New Point(206, 44)
        PicOggetto.Margin = New Padding(4, 3, 4, 3)
        PicOggetto.Name = "PicOggetto"
        PicOggetto.Size = New Size(300, 300)
        PicOggetto.TabIndex = 11
        PicOggetto.TabStop = False
        ' 
        ' Panel6
        ' 
        Panel6.BorderStyle = BorderStyle.FixedSingle
        Panel6.Controls.Add(ListViewFigli)
        Panel6.Controls.Add(TSfigli)
        Panel6.Controls.Add(Label11)
        Panel6.Location = New Point(514, 12)
        Panel6.Margin = New Padding(4, 3, 4, 3)
        Panel6.Name = "Panel6"
        Panel6.Size = New Size(300, 332)
        Panel6.TabIndex = 5
        ' 
        ' ListViewFigli
        ' 
        ListViewFigli.BorderStyle = BorderStyle.FixedSingle
        ListViewFigli.Columns.AddRange(New ColumnHeader() {ColIDFigli, ColTipoFigli, ColInfoFigli})
        ListViewFigli.Dock = DockStyle.Fill
        ListViewFigli.FullRowSelect = True
        ListViewFigli.HideSelection = False
        ListViewFigli.Location = New Point(0, 21)
        ListViewFigli.Margin = New Padding(4, 3, 4, 3)
        ListViewFigli.Name = "ListViewFigli"
        ListViewFigli.Size = New Size(298, 284)
        ListViewFigli.TabIndex = 0
        ListViewFigli.UseCompatibleStateImageBehavior = False
        ListViewFigli.View = View.Details
        ' 
        ' ColIDFigli
        ' 
        ColIDFigli.Text = "ID"
        ColIDFigli.Width = 40
        ' 
        ' ColTipoFigli
        ' 
        ColTipoFigli.Text = "Tipo"
        ColTipoFigli.Width = 90
        ' 
        ' ColInfoFigli
        ' 
        ColInfoFigli.Text = "Info"
        ColInfoFigli.Width = 300
        ' 
        ' Nfaccia
        ' 
        Nfaccia.Text = "N."
        Nfaccia.Width = 30
        ' 
        ' TSfigli
        ' 
        TSfigli.BackColor = Color.Transparent
        TSfigli.Dock = DockStyle.Bottom
        TSfigli.Font = New Font("Segoe UI", 9F, FontStyle.Regular, GraphicsUnit.Point, CByte(0))
        TSfigli.GripStyle = ToolStripGripStyle.Hidden
        TSfigli.Items.AddRange(New ToolStripItem() {TSaddOggettoFiglio, TSmodOggettoFiglio, TSdelOggettoFiglio, ToolStripSeparator1, ToolStripLabel1, TSVisFigli, ToolStripSeparator2, TSselFigli, TSdeselFigli})
        TSfigli.Location = New Point(0, 305)
        TSfigli.Name = "TSfigli"
        TSfigli.Padding = New Padding(2, 0, 2, 0)
        TSfigli.RenderMode = ToolStripRenderMode.System
        TSfigli.Size = New Size(298, 25)
        TSfigli.TabIndex = 1
        ' 
        ' TSaddOggettoFiglio
        ' 
        TSaddOggettoFiglio.DisplayStyle = ToolStripItemDisplayStyle.Image
        TSaddOggettoFiglio.Image = My.Resources.Resources.Polilinea
        TSaddOggettoFiglio.ImageTransparentColor = Color.Transparent
        TSaddOggettoFiglio.Margin = New Padding(0)
        TSaddOggettoFiglio.Name = "TSaddOggettoFiglio"
        TSaddOggettoFiglio.Size = New Size(23, 25)
        TSaddOggettoFiglio.Text = "Aggiungi"
        TSaddOggettoFiglio.ToolTipText = "Aggiungi Oggetti Figli"
        ' 
        ' TSmodOggettoFiglio
        ' 
        TSmodOggettoFiglio.DisplayStyle = ToolStripItemDisplayStyle.Image
        TSmodOggettoFiglio.Image = My.Resources.Resources.PolilineaMod
        TSmodOggettoFiglio.ImageTransparentColor = Color.Transparent
        TSmodOggettoFiglio.Margin = New Padding(0)
        TSmodOggettoFiglio.Name = "TSmodOggettoFiglio"
        TSmodOggettoFiglio.Size = New Size(23, 25)
        TSmodOggettoFiglio.Text = "Modifica"
        TSmodOggettoFiglio.ToolTipText = "Modifica Oggetto Figlio"
        ' 
        ' TSdelOggettoFiglio
        ' 
        TSdelOggettoFiglio.DisplayStyle = ToolStripItemDisplayStyle.Image
        TSdelOggettoFiglio.Image = My.Resources.Resources.PolilineaDel
        TSdelOggettoFiglio.ImageTransparentColor = Color.Transparent
        TSdelOggettoFiglio.Margin = New Padding(0)
        TSdelOggettoFiglio.Name = "TSdelOggettoFiglio"
        TSdelOggettoFiglio.Size = New Size(23, 25)
        TSdelOggettoFiglio.Text = "Rimuovi"
        TSdelOggettoFiglio.ToolTipText = "Rimuovi Oggetti Figli"
        ' 
        ' ToolStripSeparator1
        ' 
        ToolStripSeparator1.Name = "ToolStripSeparator1"
        ToolStripSeparator1.Size = New Size(6, 25)
        ' 
        ' ToolStripLabel1
        ' 
        ToolStripLabel1.Name = "ToolStripLabel1"
        ToolStripLabel1.Size = New Size(56, 22)
        ToolStripLabel1.Text = "Proprietà"
        ' 
        ' TSVisFigli
        ' 
        TSVisFigli.DisplayStyle = ToolStripItemDisplayStyle.Image
        TSVisFigli.Image = My.Resources.Resources.Proprieta
        TSVisFigli.ImageTransparentColor = Color.Transparent
        TSVisFigli.Margin = New Padding(0)
        TSVisFigli.Name = "TSVisFigli"
        TSVisFigli.Size = New Size(23, 25)
        TSVisFigli.Text = "Proprietà"
        TSVisFigli.ToolTipText = "Modifica Proprietà dei Figli selezionati"
        ' 
        ' ToolStripSeparator2
        ' 
        ToolStripSeparator2.Name = "ToolStripSeparator2"
        ToolStripSeparator2.Size = New Size(6, 25)
        ' 
        ' TSselFigli
        ' 
        TSselFigli.DisplayStyle = ToolStripItemDisplayStyle.Text
        TSselFigli.Margin = New Padding(0)
        TSselFigli.Name = "TSselFigli"
        TSselFigli.Size = New Size(36, 25)
        TSselFigli.Text = "Tutti"
        TSselFigli.ToolTipText = "Seleziona tutti i Figli"
        ' 
        ' TSdeselFigli
        ' 
        TSdeselFigli.DisplayStyle = ToolStripItemDisplayStyle.Text
        TSdeselFigli.Margin = New Padding(0)
        TSdeselFigli.Name = "TSdeselFigli"
        TSdeselFigli.Size = New Size(56, 25)
        TSdeselFigli.Text = "Nessuno"
        TSdeselFigli.ToolTipText = "Deseleziona tutti i Figli"
        ' 
        ' Label11
        ' 
        Label11.BackColor = SystemColors.ControlLight
        Label11.Dock = DockStyle.Top
        Label11.ForeColor = Color.Blue
        Label11.Location = New Point(0, 0)
        Label11.Margin = New Padding(4, 0, 4, 0)
        Label11.Name = "Label11"
        Label11.Size = New Size(298, 21)
        Label11.TabIndex = 2
        Label11.Text = "Oggetti figli: 0"
        Label11.TextAlign = ContentAlignment.MiddleLeft
        ' 
        ' Panel4
        ' 
        Panel4.BackColor = Color.LightSkyBlue
        Panel4.Controls.Add(ListViewTipiBase)
        Panel4.Controls.Add(Label7)
        Panel4.Controls.Add(CmbTipiBase)
        Panel4.Controls.Add(BtnSel)
        Panel4.Controls.Add(Button1)
        Panel4.Location = New Point(514, 33)
        Panel4.Margin = New Padding(4, 3, 4, 3)
        Panel4.Name = "Panel4"
        Panel4.Size = New Size(298, 309)
        Panel4.TabIndex = 6
        Panel4.Visible = False
        ' 
        ' ListViewTipiBase
        ' 
        ListViewTipiBase.BorderStyle = BorderStyle.FixedSingle
        ListViewTipiBase.Columns.AddRange(New ColumnHeader() {ColIDTipiBase, ColInfoTipiBase})
        ListViewTipiBase.FullRowSelect = True
        ListViewTipiBase.HideSelection = False
        ListViewTipiBase.Location = New Point(0, 62)
        ListViewTipiBase.Margin = New Padding(4, 3, 4, 3)
        ListViewTipiBase.Name = "ListViewTipiBase"
        ListViewTipiBase.Size = New Size(298, 247)
        ListViewTipiBase.TabIndex = 2
        ListViewTipiBase.UseCompatibleStateImageBehavior = False
        ListViewTipiBase.View = View.Details
        ' 
        ' ColIDTipiBase
        ' 
        ColIDTipiBase.Text = "ID"
        ColIDTipiBase.Width = 40
        ' 
        ' ColInfoTipiBase
        ' 
        ColInfoTipiBase.Text = "Info"
        ColInfoTipiBase.Width = 350
        ' 
        ' Label7
        ' 
        Label7.AutoSize = True
        Label7.Location = New Point(4, 9)
        Label7.Margin = New Padding(4, 0, 4, 0)
        Label7.Name = "Label7"
        Label7.Size = New Size(76, 15)
        Label7.TabIndex = 4
        Label7.Text = "Tipo oggetto"
        ' 
        ' CmbTipiBase
        ' 
        CmbTipiBase.DropDownStyle = ComboBoxStyle.DropDownList
        CmbTipiBase.FormattingEnabled = True
        CmbTipiBase.Location = New Point(92, 5)
        CmbTipiBase.Margin = New Padding(4, 3, 4, 3)
        CmbTipiBase.Name = "CmbTipiBase"
        CmbTipiBase.Size = New Size(198, 23)
        CmbTipiBase.TabIndex = 0
        ' 
        ' BtnSel
        ' 
        BtnSel.BackColor = SystemColors.Control
        BtnSel.Location = New Point(4, 33)
        BtnSel.Margin = New Padding(4, 3, 4, 3)
        BtnSel.Name = "BtnSel"
        BtnSel.Size = New Size(180, 27)
        BtnSel.TabIndex = 1
        BtnSel.Text = "Seleziona"
        BtnSel.UseVisualStyleBackColor = False
        ' 
        ' Button1
        ' 
        Button1.BackColor = SystemColors.Control
        Button1.Location = New Point(190, 33)
        Button1.Margin = New Padding(4, 3, 4, 3)
        Button1.Name = "Button1"
        Button1.Size = New Size(100, 27)
        Button1.TabIndex = 3
        Button1.Text = "Chiudi"
        Button1.UseVisualStyleBackColor = False
        ' 
        ' Panel5
        ' 
        Panel5.BackColor = Color.LightSkyBlue
        Panel5.Controls.Add(PanelImmagine)
        Panel5.Controls.Add(Label22)
        Panel5.Controls.Add(Label21)
        Panel5.Controls.Add(ComboBox1)
        Panel5.Controls.Add(Label20)
        Panel5.Controls.Add(Button7)
        Panel5.Controls.Add(Label19)
        Panel5.Controls.Add(TextBox1)
        Panel5.Controls.Add(Label25)
        Panel5.Controls.Add(ToolStrip4)
        Panel5.Controls.Add(lblCampitura)
        Panel5.Controls.Add(lblImmagine)
        Panel5.Controls.Add(Label24)
        Panel5.Controls.Add(Button8)
        Panel5.Controls.Add(Panel8)
        Panel5.Controls.Add(BtnApplyVisFigli)
        Panel5.Controls.Add(Button5)
        Panel5.Location = New Point(514, 33)
        Panel5.Margin = New Padding(4, 3, 4, 3)
        Panel5.Name = "Panel5"
        Panel5.Size = New Size(298, 309)
        Panel5.TabIndex = 7
        Panel5.Visible = False
        ' 
        ' PanelImmagine
        ' 
        PanelImmagine.BackColor = Color.White
        PanelImmagine.BorderStyle = BorderStyle.FixedSingle
        PanelImmagine.Controls.Add(Label30)
        PanelImmagine.Controls.Add(Button9)
        PanelImmagine.Controls.Add(TxtFileImmagine)
        PanelImmagine.Controls.Add(Label29)
        PanelImmagine.Controls.Add(TxtScalaXImg)
        PanelImmagine.Controls.Add(Label26)
        PanelImmagine.Controls.Add(CmbImageLayout)
        PanelImmagine.Controls.Add(Label28)
        PanelImmagine.Controls.Add(TxtScalaYImg)
        PanelImmagine.Controls.Add(Label27)
        PanelImmagine.Controls.Add(TxtAlfaImg)
        PanelImmagine.Controls.Add(BtnApply)
        PanelImmagine.Location = New Point(0, 106)
        PanelImmagine.Margin = New Padding(4, 3, 4, 3)
        PanelImmagine.Name = "PanelImmagine"
        PanelImmagine.Size = New Size(296, 116)
        PanelImmagine.TabIndex = 20
        PanelImmagine.Visible = False
        ' 
        ' Label30
        ' 
        Label30.AutoSize = True
        Label30.Location = New Point(4, 7)
        Label30.Margin = New Padding(4, 0, 4, 0)
        Label30.Name = "Label30"
        Label30.Size = New Size(81, 15)
        Label30.TabIndex = 31
        Label30.Text = "File Immagine"
        ' 
        ' Button9
        ' 
        Button9.BackgroundImage = My.Resources.Resources.Apri
        Button9.BackgroundImageLayout = ImageLayout.Zoom
        Button9.FlatAppearance.BorderSize = 0
        Button9.FlatStyle = FlatStyle.Flat
        Button9.Location = New Point(92, 3)
        Button9.Margin = New Padding(4, 3, 4, 3)
        Button9.Name = "Button9"
        Button9.Size = New Size(23, 23)
        Button9.TabIndex = 26
        Button9.UseVisualStyleBackColor = True
        ' 
        ' TxtFileImmagine
        ' 
        TxtFileImmagine.BackColor = Color.WhiteSmoke
        TxtFileImmagine.BorderStyle = BorderStyle.FixedSingle
        TxtFileImmagine.Location = New Point(118, 3)
        TxtFileImmagine.Margin = New Padding(4, 3, 4, 3)
        TxtFileImmagine.Name = "TxtFileImmagine"
        TxtFileImmagine.ReadOnly = True
        TxtFileImmagine.Size = New Size(172, 23)
        TxtFileImmagine.TabIndex = 0
        ' 
        ' Label29
        ' 
        Label29.AutoSize = True
        Label29.Location = New Point(4, 36)
        Label29.Margin = New Padding(4, 0, 4, 0)
        Label29.Name = "Label29"
        Label29.Size = New Size(71, 15)
        Label29.TabIndex = 27
        Label29.Text = "Scala Orizz."
        ' 
        ' TxtScalaXImg
        ' 
        TxtScalaXImg.BorderStyle = BorderStyle.FixedSingle
        TxtScalaXImg.Location = New Point(92, 33)
        TxtScalaXImg.Margin = New Padding(4, 3, 4, 3)
        TxtScalaXImg.Name = "TxtScalaXImg"
        TxtScalaXImg.Size = New Size(45, 23)
        TxtScalaXImg.TabIndex = 1
        TxtScalaXImg.Text = "1,00"
        TxtScalaXImg.TextAlign = HorizontalAlignment.Center
        ' 
        ' Label26
        ' 
        Label26.AutoSize = True
        Label26.Location = New Point(146, 36)
        Label26.Margin = New Padding(4, 0, 4, 0)
        Label26.Name = "Label26"
        Label26.Size = New Size(43, 15)
        Label26.TabIndex = 44
        Label26.Text = "Layout"
        ' 
        ' CmbImageLayout
        ' 
        CmbImageLayout.DropDownStyle = ComboBoxStyle.DropDownList
        CmbImageLayout.FormattingEnabled = True
        CmbImageLayout.Items.AddRange(New Object() {"Nessuna", "Ripeti", "Ripeti Specchiando", "Stira"})
        CmbImageLayout.Location = New Point(196, 33)
        CmbImageLayout.Name = "CmbImageLayout"
        CmbImageLayout.Size = New Size(94, 23)
        CmbImageLayout.TabIndex = 2
        ' 
        ' Label28
        ' 
        Label28.AutoSize = True
        Label28.Location = New Point(4, 64)
        Label28.Margin = New Padding(4, 0, 4, 0)
        Label28.Name = "Label28"
        Label28.Size = New Size(66, 15)
        Label28.TabIndex = 29
        Label28.Text = "Scala Vert."
        ' 
        ' TxtScalaYImg
        ' 
        TxtScalaYImg.BorderStyle = BorderStyle.FixedSingle
        TxtScalaYImg.Location = New Point(92, 61)
        TxtScalaYImg.Margin = New Padding(4, 3, 4, 3)
        TxtScalaYImg.Name = "TxtScalaYImg"
        TxtScalaYImg.Size = New Size(45, 23)
        TxtScalaYImg.TabIndex = 3
        TxtScalaYImg.Text = "1,00"
        TxtScalaYImg.TextAlign = HorizontalAlignment.Center
        ' 
        ' Label27
        ' 
        Label27.AutoSize = True
        Label27.Location = New Point(146, 64)
        Label27.Margin = New Padding(4, 0, 4, 0)
        Label27.Name = "Label27"
        Label27.Size = New Size(53, 15)
        Label27.TabIndex = 35
        Label27.Text = "a° Trama"
        ' 
        ' TxtAlfaImg
        ' 
        TxtAlfaImg.BorderStyle = BorderStyle.FixedSingle
        TxtAlfaImg.Location = New Point(245, 61)
        TxtAlfaImg.Margin = New Padding(4, 3, 4, 3)
        TxtAlfaImg.Name = "TxtAlfaImg"
        TxtAlfaImg.Size = New Size(45, 23)
        TxtAlfaImg.TabIndex = 4
        TxtAlfaImg.Text = "0"
        TxtAlfaImg.TextAlign = HorizontalAlignment.Center
        ' 
        ' BtnApply
        ' 
        BtnApply.Location = New Point(187, 88)
        BtnApply.Margin = New Padding(4, 3, 4, 3)
        BtnApply.Name = "BtnApply"
        BtnApply.Size = New Size(103, 24)
        BtnApply.TabIndex = 5
        BtnApply.Text = "Apply"
        BtnApply.UseVisualStyleBackColor = True
        ' 
        ' Label22
        ' 
        Label22.AutoSize = True
        Label22.ForeColor = Color.Blue
        Label22.Location = New Point(4, 4)
        Label22.Margin = New Padding(4, 0, 4, 0)
        Label22.Name = "Label22"
        Label22.Size = New Size(37, 15)
        Label22.TabIndex = 10
        Label22.Text = "Bordo"
        ' 
        ' Label21
        ' 
        Label21.AutoSize = True
        Label21.Location = New Point(4, 28)
        Label21.Margin = New Padding(4, 0, 4, 0)
        Label21.Name = "Label21"
        Label21.Size = New Size(61, 15)
        Label21.TabIndex = 11
        Label21.Text = "Tipo Linea"
        ' 
        ' ComboBox1
        ' 
        ComboBox1.DropDownStyle = ComboBoxStyle.DropDownList
        ComboBox1.FormattingEnabled = True
        ComboBox1.Items.AddRange(New Object() {"Continua", "Tratteggiata", "Punteggiata", "Tratto-Punto", "Semitrasparente"})
        ComboBox1.Location = New Point(92, 25)
        ComboBox1.Margin = New Padding(4, 3, 4, 3)
        ComboBox1.Name = "ComboBox1"
        ComboBox1.Size = New Size(130, 23)
        ComboBox1.TabIndex = 0
        ' 
        ' Label20
        ' 
        Label20.AutoSize = True
        Label20.Location = New Point(4, 57)
        Label20.Margin = New Padding(4, 0, 4, 0)
        Label20.Name = "Label20"
        Label20.Size = New Size(40, 15)
        Label20.TabIndex = 12
        Label20.Text = "Colore"
        ' 
        ' Button7
        ' 
        Button7.BackColor = SystemColors.Control
        Button7.FlatStyle = FlatStyle.Flat
        Button7.Location = New Point(92, 54)
        Button7.Margin = New Padding(4, 3, 4, 3)
        Button7.Name = "Button7"
        Button7.Size = New Size(23, 21)
        Button7.TabIndex = 1
        Button7.UseVisualStyleBackColor = False
        ' 
        ' Label19
        ' 
        Label19.AutoSize = True
        Label19.Location = New Point(130, 57)
        Label19.Margin = New Padding(4, 0, 4, 0)
        Label19.Name = "Label19"
        Label19.Size = New Size(53, 15)
        Label19.TabIndex = 13
        Label19.Text = "Spessore"
        ' 
        ' TextBox1
        ' 
        TextBox1.BorderStyle = BorderStyle.FixedSingle
        TextBox1.Location = New Point(190, 54)
        TextBox1.Margin = New Padding(4, 3, 4, 3)
        TextBox1.Name = "TextBox1"
        TextBox1.Size = New Size(45, 23)
        TextBox1.TabIndex = 2
        TextBox1.TextAlign = HorizontalAlignment.Center
        ' 
        ' Label25
        ' 
        Label25.AutoSize = True
        Label25.ForeColor = Color.Blue
        Label25.Location = New Point(4, 88)
        Label25.Margin = New Padding(4, 0, 4, 0)
        Label25.Name = "Label25"
        Label25.Size = New Size(75, 15)
        Label25.TabIndex = 14
        Label25.Text = "Riempimento"
        ' 
        ' ToolStrip4
        ' 
        ToolStrip4.BackColor = Color.Transparent
        ToolStrip4.Dock = DockStyle.None
        ToolStrip4.GripStyle = ToolStripGripStyle.Hidden
        ToolStrip4.Items.AddRange(New ToolStripItem() {ToolStripButton1, ToolStripButton2, ToolStripButton3, ToolStripButton4})
        ToolStrip4.Location = New Point(4, 106)
        ToolStrip4.Name = "ToolStrip4"
        ToolStrip4.Padding = New Padding(0)
        ToolStrip4.Size = New Size(96, 25)
        ToolStrip4.TabIndex = 3
        ToolStrip4.Text = "ToolStrip4"
        ' 
        ' ToolStripButton1
        ' 
        ToolStripButton1.BackColor = SystemColors.Control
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
        ToolStripButton2.BackColor = SystemColors.Control
        ToolStripButton2.DisplayStyle = ToolStripItemDisplayStyle.Image
        ToolStripButton2.Image = My.Resources.Resources.Cubo3
        ToolStripButton2.ImageTransparentColor = Color.Transparent
        ToolStripButton2.Margin = New Padding(0, 1, 1, 2)
        ToolStripButton2.Name = "ToolStripButton2"
        ToolStripButton2.Size = New Size(23, 22)
        ToolStripButton2.Text = "Semitrasparente"
        ' 
        ' ToolStripButton3
        ' 
        ToolStripButton3.BackColor = SystemColors.Control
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
        ToolStripButton4.BackColor = SystemColors.Control
        ToolStripButton4.DisplayStyle = ToolStripItemDisplayStyle.Image
        ToolStripButton4.Image = My.Resources.Resources.Paint
        ToolStripButton4.ImageTransparentColor = Color.Transparent
        ToolStripButton4.Margin = New Padding(0, 1, 1, 2)
        ToolStripButton4.Name = "ToolStripButton4"
        ToolStripButton4.Size = New Size(23, 22)
        ToolStripButton4.Text = "Immagine"
        ' 
        ' lblCampitura
        ' 
        lblCampitura.AutoSize = True
        lblCampitura.Font = New Font("Segoe UI", 9F, FontStyle.Italic, GraphicsUnit.Point, CByte(0))
        lblCampitura.Location = New Point(104, 111)
        lblCampitura.Margin = New Padding(4, 0, 4, 0)
        lblCampitura.Name = "lblCampitura"
        lblCampitura.Size = New Size(0, 15)
        lblCampitura.TabIndex = 15
        ' 
        ' lblImmagine
        ' 
        lblImmagine.AutoSize = True
        lblImmagine.Font = New Font("Segoe UI", 9F, FontStyle.Italic, GraphicsUnit.Point, CByte(0))
        lblImmagine.Location = New Point(170, 111)
        lblImmagine.Margin = New Padding(4, 0, 4, 0)
        lblImmagine.Name = "lblImmagine"
        lblImmagine.Size = New Size(0, 15)
        lblImmagine.TabIndex = 16
        lblImmagine.Visible = False
        ' 
        ' Label24
        ' 
        Label24.AutoSize = True
        Label24.Location = New Point(4, 141)
        Label24.Margin = New Padding(4, 0, 4, 0)
        Label24.Name = "Label24"
        Label24.Size = New Size(40, 15)
        Label24.TabIndex = 17
        Label24.Text = "Colore"
        ' 
        ' Button8
        ' 
        Button8.BackColor = SystemColors.Control
        Button8.FlatStyle = FlatStyle.Flat
        Button8.Location = New Point(92, 138)
        Button8.Margin = New Padding(4, 3, 4, 3)
        Button8.Name = "Button8"
        Button8.Size = New Size(23, 21)
        Button8.TabIndex = 4
        Button8.UseVisualStyleBackColor = False
        ' 
        ' Panel8
        ' 
        Panel8.Controls.Add(ToolStrip3)
        Panel8.Controls.Add(Label23)
        Panel8.Location = New Point(4, 166)
        Panel8.Margin = New Padding(4, 3, 4, 3)
        Panel8.Name = "Panel8"
        Panel8.Size = New Size(286, 27)
        Panel8.TabIndex = 5
        ' 
        ' ToolStrip3
        ' 
        ToolStrip3.BackColor = Color.Transparent
        ToolStrip3.Dock = DockStyle.None
        ToolStrip3.GripStyle = ToolStripGripStyle.Hidden
        ToolStrip3.Items.AddRange(New ToolStripItem() {ToolStripButton5})
        ToolStrip3.Location = New Point(0, 1)
        ToolStrip3.Name = "ToolStrip3"
        ToolStrip3.Size = New Size(27, 25)
        ToolStrip3.TabIndex = 0
        ToolStrip3.Text = "ToolStrip3"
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
        ToolStripButton5.Text = "Facce non visibili"
        ' 
        ' Label23
        ' 
        Label23.AutoSize = True
        Label23.Cursor = Cursors.Hand
        Label23.Location = New Point(30, 6)
        Label23.Margin = New Padding(4, 0, 4, 0)
        Label23.Name = "Label23"
        Label23.Size = New Size(143, 15)
        Label23.TabIndex = 1
        Label23.Text = "Disegna Facce non visibili"
        ' 
        ' BtnApplyVisFigli
        ' 
        BtnApplyVisFigli.BackColor = SystemColors.Control
        BtnApplyVisFigli.Location = New Point(4, 230)
        BtnApplyVisFigli.Margin = New Padding(4, 3, 4, 3)
        BtnApplyVisFigli.Name = "BtnApplyVisFigli"
        BtnApplyVisFigli.Size = New Size(180, 27)
        BtnApplyVisFigli.TabIndex = 6
        BtnApplyVisFigli.Text = "Applica ai Figli selezionati"
        BtnApplyVisFigli.UseVisualStyleBackColor = False
        ' 
        ' Button5
        ' 
        Button5.BackColor = SystemColors.Control
        Button5.Location = New Point(190, 230)
        Button5.Margin = New Padding(4, 3, 4, 3)
        Button5.Name = "Button5"
        Button5.Size = New Size(100, 27)
        Button5.TabIndex = 7
        Button5.Text = "Chiudi"
        Button5.UseVisualStyleBackColor = False
        ' 
        ' OpenFileDialog1
        ' 
        OpenFileDialog1.FileName = "OpenFileDialog1"
        ' 
        ' FrmOggettoComposto
        ' 
        AutoScaleDimensions = New SizeF(7F, 15F)
        AutoScaleMode = AutoScaleMode.Font
        CancelButton = BtnAnnulla
        ClientSize = New Size(826, 356)
        Controls.Add(Panel5)
        Controls.Add(Panel4)
        Controls.Add(Panel6)
        Controls.Add(PicOggetto)
        Controls.Add(BtnAnnulla)
        Controls.Add(BtnRegistra)
        Controls.Add(Panel7)
        Controls.Add(Panel1)
        Controls.Add(TxtDescr)
        Controls.Add(Label1)
        FormBorderStyle = FormBorderStyle.FixedDialog
        Margin = New Padding(4, 3, 4, 3)
        MaximizeBox = False
        MinimizeBox = False
        Name = "FrmOggettoComposto"
        StartPosition = FormStartPosition.CenterScreen
        Text = "Oggetto Composto"
        Panel1.ResumeLayout(False)
        Panel1.PerformLayout()
        Panel7.ResumeLayout(False)
        Panel7.PerformLayout()
        CType(PictureBox4, ComponentModel.ISupportInitialize).EndInit()
        CType(PictureBox3, ComponentModel.ISupportInitialize).EndInit()
        CType(PictureBox2, ComponentModel.ISupportInitialize).EndInit()
        CType(PicOggetto, ComponentModel.ISupportInitialize).EndInit()
        Panel6.ResumeLayout(False)
        Panel6.PerformLayout()
        TSfigli.ResumeLayout(False)
        TSfigli.PerformLayout()
        Panel4.ResumeLayout(False)
        Panel4.PerformLayout()
        Panel5.ResumeLayout(False)
        Panel5.PerformLayout()
        PanelImmagine.ResumeLayout(False)
        PanelImmagine.PerformLayout()
        ToolStrip4.ResumeLayout(False)
        ToolStrip4.PerformLayout()
        Panel8.ResumeLayout(False)
        Panel8.PerformLayout()
        ToolStrip3.ResumeLayout(False)
        ToolStrip3.PerformLayout()
        ResumeLayout(False)
        PerformLayout()
    End Sub

    Friend WithEvents Panel1 As Panel
    Friend WithEvents TxtZ As TextBox
    Friend WithEvents Label5 As Label
    Friend WithEvents TxtY As TextBox
    Friend WithEvents Label4 As Label
    Friend WithEvents Label2 As Label
    Friend WithEvents TxtX As TextBox
    Friend WithEvents Label3 As Label
    Friend WithEvents Panel6 As Panel
    Friend WithEvents TSfigli As ToolStrip
    Friend WithEvents TSaddOggettoFiglio As ToolStripButton
    Friend WithEvents TSdelOggettoFiglio As ToolStripButton
    Friend WithEvents Label11 As Label
    Friend WithEvents TxtDescr As TextBox
    Friend WithEvents Label1 As Label
    Friend WithEvents ColIDFigli As ColumnHeader
    Friend WithEvents PicOggetto As PictureBox
    Friend WithEvents BtnAnnulla As Button
    Friend WithEvents BtnRegistra As Button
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
    Friend WithEvents Panel4 As Panel
    Friend WithEvents CmbTipiBase As ComboBox
    Friend WithEvents Label7 As Label
    Friend WithEvents ListViewFigli As ListView
    Friend WithEvents Nfaccia As ColumnHeader
    Friend WithEvents ColTipoFigli As ColumnHeader
    Friend WithEvents ColInfoFigli As ColumnHeader
    Friend WithEvents ListViewTipiBase As ListView
    Friend WithEvents ColIDTipiBase As ColumnHeader
    Friend WithEvents ColInfoTipiBase As ColumnHeader
    Friend WithEvents TSmodOggettoFiglio As ToolStripButton
    Friend WithEvents ToolTip1 As ToolTip
    Friend WithEvents BtnSel As Button
    Friend WithEvents Button1 As Button
    Friend WithEvents ToolStripSeparator1 As ToolStripSeparator
    Friend WithEvents ToolStripLabel1 As ToolStripLabel
    Friend WithEvents TSVisFigli As ToolStripButton
    Friend WithEvents ToolStripSeparator2 As ToolStripSeparator
    Friend WithEvents Panel5 As Panel
End Class

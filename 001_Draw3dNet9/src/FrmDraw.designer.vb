Partial Class FrmDraw
    Inherits System.Windows.Forms.Form

    'Form esegue l'override del metodo Dispose per pulire l'elenco dei componenti.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing Then
                If components IsNot Nothing Then components.Dispose()
                ' Il Bitmap del disegno tiene risorse GDI+: lo libero con la form.
                If bmpDraw IsNot Nothing Then bmpDraw.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'NOTA: la procedura che segue è richiesta da Progettazione Windows Form
    'Può essere modificata in Progettazione Windows Form.  
    'Non modificarla mediante l'editor del codice.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.FlowLayoutPanel1 = New FlowLayoutPanel()
        Me.PanelFile = New Panel()
        Me.TSfile = New ToolStrip()
        Me.ToolStripLabel2 = New ToolStripLabel()
        Me.TShome = New ToolStripButton()
        Me.TSnuovo = New ToolStripButton()
        Me.TSapri = New ToolStripButton()
        Me.TSsalvaConNome = New ToolStripButton()
        Me.TSchiudi = New ToolStripButton()
        Me.TSDatabase = New ToolStripButton()
        Me.TSesci = New ToolStripButton()
        Me.PanelObjDraw = New Panel()
        Me.TSoggetti = New ToolStrip()
        Me.TSDDinsertObj3D = New ToolStripDropDownButton()
        Me.LineaToolStripMenuItem = New ToolStripMenuItem()
        Me.PolilineaToolStripMenuItem = New ToolStripMenuItem()
        Me.CurvaToolStripMenuItem = New ToolStripMenuItem()
        Me.SuperficieToolStripMenuItem = New ToolStripMenuItem()
        Me.CerchioToolStripMenuItem = New ToolStripMenuItem()
        Me.ArcoToolStripMenuItem = New ToolStripMenuItem()
        Me.TestoToolStripMenuItem = New ToolStripMenuItem()
        Me.ImmagineToolStripMenuItem = New ToolStripMenuItem()
        Me.QuotaToolStripMenuItem = New ToolStripMenuItem()
        Me.ToolStripSeparator3 = New ToolStripSeparator()
        Me.CuboToolStripMenuItem = New ToolStripMenuItem()
        Me.SferaToolStripMenuItem = New ToolStripMenuItem()
        Me.CilindroToolStripMenuItem = New ToolStripMenuItem()
        Me.PiramideToolStripMenuItem = New ToolStripMenuItem()
        Me.ConoToolStripMenuItem = New ToolStripMenuItem()
        Me.ParallelepipedoToolStripMenuItem = New ToolStripMenuItem()
        Me.PoliedroToolStripMenuItem = New ToolStripMenuItem()
        Me.ToolStripMenuItem3 = New ToolStripSeparator()
        Me.OggettoCompostoToolStripMenuItem = New ToolStripMenuItem()
        Me.CreaOggettoComposto = New ToolStripMenuItem()
        Me.ImportOggettoComposto = New ToolStripMenuItem()
        Me.PanelVisualizza = New Panel()
        Me.TSvisualizza = New ToolStrip()
        Me.ToolStripLabel1 = New ToolStripLabel()
        Me.TSluce = New ToolStripButton()
        Me.TSassi = New ToolStripButton()
        Me.TSgriglia = New ToolStripButton()
        Me.TSorto = New ToolStripButton()
        Me.TSsnap = New ToolStripButton()
        Me.TSEntityDisplay = New ToolStripButton()
        Me.TSvisibilita = New ToolStripDropDownButton()
        Me.VisualizzaTutto = New ToolStripMenuItem()
        Me.NascondiTutto = New ToolStripMenuItem()
        Me.NascondiSelect = New ToolStripMenuItem()
        Me.ToolStripMenuItem1 = New ToolStripSeparator()
        Me.ViewLinee = New ToolStripMenuItem()
        Me.ViewPolilinee = New ToolStripMenuItem()
        Me.ViewCurve = New ToolStripMenuItem()
        Me.ViewSuperfici = New ToolStripMenuItem()
        Me.ViewCerchi = New ToolStripMenuItem()
        Me.ViewArchi = New ToolStripMenuItem()
        Me.ViewTesti = New ToolStripMenuItem()
        Me.ViewImmagini = New ToolStripMenuItem()
        Me.ViewQuote = New ToolStripMenuItem()
        Me.ToolStripMenuItem2 = New ToolStripSeparator()
        Me.ViewCubi = New ToolStripMenuItem()
        Me.ViewSfere = New ToolStripMenuItem()
        Me.ViewCilindri = New ToolStripMenuItem()
        Me.ViewPiramidi = New ToolStripMenuItem()
        Me.ViewConi = New ToolStripMenuItem()
        Me.ViewParallelepipedi = New ToolStripMenuItem()
        Me.ViewPoliedri = New ToolStripMenuItem()
        Me.ViewOggettiComposti = New ToolStripMenuItem()
        Me.ToolStripLabel8 = New ToolStripLabel()
        Me.TSpassoGrid = New ToolStripTextBox()
        Me.ToolStripLabel9 = New ToolStripLabel()
        Me.TSzgrid = New ToolStripTextBox()
        Me.PanelVista = New Panel()
        Me.Label4 = New Label()
        Me.PictureBox2 = New PictureBox()
        Me.TxtAngX = New TextBox()
        Me.PictureBox3 = New PictureBox()
        Me.TxtAngY = New TextBox()
        Me.PictureBox4 = New PictureBox()
        Me.TxtAngZ = New TextBox()
        Me.ToolStrip1 = New ToolStrip()
        Me.ToolStripLabel6 = New ToolStripLabel()
        Me.TSvista = New ToolStripDropDownButton()
        Me.AltoToolStripMenuItem = New ToolStripMenuItem()
        Me.BassoToolStripMenuItem = New ToolStripMenuItem()
        Me.FronteToolStripMenuItem = New ToolStripMenuItem()
        Me.RetroToolStripMenuItem = New ToolStripMenuItem()
        Me.FacciaDXToolStripMenuItem = New ToolStripMenuItem()
        Me.FacciaSXToolStripMenuItem = New ToolStripMenuItem()
        Me.AssonometriaToolStripMenuItem = New ToolStripMenuItem()
        Me.SWToolStripMenuItem = New ToolStripMenuItem()
        Me.SEToolStripMenuItem = New ToolStripMenuItem()
        Me.NEToolStripMenuItem = New ToolStripMenuItem()
        Me.NOToolStripMenuItem = New ToolStripMenuItem()
        Me.TStzoom = New ToolStripLabel()
        Me.TSpercZoom = New ToolStripTextBox()
        Me.TSzoomArea = New ToolStripButton()
        Me.TSzoomTutto = New ToolStripButton()
        Me.PanelCoordinate = New Panel()
        Me.Label2 = New Label()
        Me.TxtX = New TextBox()
        Me.TxtY = New TextBox()
        Me.TxtZ = New TextBox()
        Me.Label1 = New Label()
        Me.TxtL = New TextBox()
        Me.TxtDX = New TextBox()
        Me.TxtDY = New TextBox()
        Me.PicBar = New PictureBox()
        Me.FlowLayoutPanel2 = New FlowLayoutPanel()
        Me.PanelComandi = New Panel()
        Me.TxtComando = New TextBox()
        Me.LblComando = New Label()
        Me.PanelDraw = New Panel()
        Me.TSdraw = New ToolStrip()
        Me.ToolStripLabel5 = New ToolStripLabel()
        Me.TSLinea = New ToolStripButton()
        Me.TSpolilinea = New ToolStripButton()
        Me.TScurva = New ToolStripButton()
        Me.TSsuperficie = New ToolStripButton()
        Me.TScerchio = New ToolStripButton()
        Me.TSarco = New ToolStripButton()
        Me.TStesto = New ToolStripButton()
        Me.TSimmagine = New ToolStripButton()
        Me.TSquota = New ToolStripButton()
        Me.ToolStripSeparator4 = New ToolStripSeparator()
        Me.TScubo = New ToolStripButton()
        Me.TSsfera = New ToolStripButton()
        Me.TScilindro = New ToolStripButton()
        Me.TSpiramide = New ToolStripButton()
        Me.TScono = New ToolStripButton()
        Me.TSparallelepipedo = New ToolStripButton()
        Me.TSPoliedro = New ToolStripButton()
        Me.PanelEdita = New Panel()
        Me.TSedita = New ToolStrip()
        Me.ToolStripLabel4 = New ToolStripLabel()
        Me.TSundo = New ToolStripButton()
        Me.TSredo = New ToolStripButton()
        Me.TSsposta = New ToolStripButton()
        Me.TScopia = New ToolStripButton()
        Me.TScancella = New ToolStripButton()
        Me.TSruota = New ToolStripButton()
        Me.TSspecchio = New ToolStripButton()
        Me.TSstira = New ToolStripButton()
        Me.TSscala = New ToolStripButton()
        Me.TSestendi = New ToolStripButton()
        Me.TStaglia = New ToolStripButton()
        Me.TSestrudi = New ToolStripButton()
        Me.TSesplodi = New ToolStripButton()
        Me.TSoggettoComposto = New ToolStripButton()
        Me.TScopiaAppunti = New ToolStripButton()
        Me.TSincollaAppunti = New ToolStripButton()
        Me.TSproprieta = New ToolStripButton()
        Me.PanelOsnap = New Panel()
        Me.TSosnap = New ToolStrip()
        Me.ToolStripLabel7 = New ToolStripLabel()
        Me.TSosnapEnd = New ToolStripButton()
        Me.TSosnapMid = New ToolStripButton()
        Me.TSosnapCenter = New ToolStripButton()
        Me.TSosnapInters = New ToolStripButton()
        Me.PanelOrder = New Panel()
        Me.TSorder = New ToolStrip()
        Me.ToolStripLabel3 = New ToolStripLabel()
        Me.TSavanti = New ToolStripButton()
        Me.TSindietro = New ToolStripButton()
        Me.TSprimopiano = New ToolStripButton()
        Me.TSsecondopiano = New ToolStripButton()
        Me.TSallPiano0 = New ToolStripButton()
        Me.PanelInquiry = New Panel()
        Me.TSinquiry = New ToolStrip()
        Me.TSinfo = New ToolStripButton()
        Me.TSdistAng = New ToolStripButton()
        Me.TSshowInters = New ToolStripButton()
        Me.TSobjPiano0 = New ToolStripButton()
        Me.SplitContainer1 = New SplitContainer()
        Me.PanelImmagine = New Panel()
        Me.CmbImageLayout = New ComboBox()
        Me.Label16 = New Label()
        Me.TxtAlfaImg = New TextBox()
        Me.Label3 = New Label()
        Me.Label19 = New Label()
        Me.TxtScalaYImg = New TextBox()
        Me.Label20 = New Label()
        Me.TxtScalaXImg = New TextBox()
        Me.Label21 = New Label()
        Me.Button6 = New Button()
        Me.TxtFileImmagine = New TextBox()
        Me.ListViewEditNodo = New ListView()
        Me.ColumnHeader1 = New ColumnHeader()
        Me.NumericUpDownEditNodo = New NumericUpDown()
        Me.ComboBoxEditNodo = New ComboBox()
        Me.TextBoxEditNodo = New TextBox()
        Me.btnAnteprimaOggetto = New Button()
        Me.BtnPropr = New Button()
        Me.ComboBoxOggettiSel = New ComboBox()
        Me.TreeViewProprieta = New TreeView()
        Me.SplitContainer2 = New SplitContainer()
        Me.Panel2 = New Panel()
        Me.TSImpostazioni = New ToolStrip()
        Me.ToolStripDropDownButton1 = New ToolStripDropDownButton()
        Me.EntityToolStripMenuItem = New ToolStripMenuItem()
        Me.HelpToolStripMenuItem = New ToolStripMenuItem()
        Me.InfoToolStripMenuItem = New ToolStripMenuItem()
        Me.ControllaAggiornamentiToolStripMenuItem = New ToolStripMenuItem()
        Me.AttivaSoftwareToolStripMenuItem = New ToolStripMenuItem()
        Me.PictureBox1 = New PictureBox()
        Me.PictureBoxOverlay = New PictureBox()
        Me.ContextMenuStripPicOverlay = New ContextMenuStrip(Me.components)
        Me.ComandoToolStripMenuItem = New ToolStripMenuItem()
        Me.ToolStripMenuItem4 = New ToolStripSeparator()
        Me.AnnullaToolStripMenuItem = New ToolStripMenuItem()
        Me.VScrollBarVert = New VScrollBar()
        Me.PanelBarraScorrOriz = New FlowLayoutPanel()
        Me.HScrollBarOriz = New HScrollBar()
        Me.PanelComandiStoria = New Panel()
        Me.RichTextComandi = New RichTextBox()
        Me.OpenFileDialog1 = New OpenFileDialog()
        Me.SaveFileDialog1 = New SaveFileDialog()
        Me.OpenFileDialog2 = New OpenFileDialog()
        Me.ToolTip1 = New ToolTip(Me.components)
        Me.ToolTipComando = New ToolTip(Me.components)
        Me.ColorDialog1 = New ColorDialog()
        Me.FontDialog1 = New FontDialog()
        Me.FlowLayoutPanel1.SuspendLayout()
        Me.PanelFile.SuspendLayout()
        Me.TSfile.SuspendLayout()
        Me.PanelObjDraw.SuspendLayout()
        Me.TSoggetti.SuspendLayout()
        Me.PanelVisualizza.SuspendLayout()
        Me.TSvisualizza.SuspendLayout()
        Me.PanelVista.SuspendLayout()
        CType(Me.PictureBox2, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PictureBox3, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PictureBox4, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.ToolStrip1.SuspendLayout()
        Me.PanelCoordinate.SuspendLayout()
        CType(Me.PicBar, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.FlowLayoutPanel2.SuspendLayout()
        Me.PanelComandi.SuspendLayout()
        Me.PanelDraw.SuspendLayout()
        Me.TSdraw.SuspendLayout()
        Me.PanelEdita.SuspendLayout()
        Me.TSedita.SuspendLayout()
        Me.PanelOsnap.SuspendLayout()
        Me.TSosnap.SuspendLayout()
        Me.PanelOrder.SuspendLayout()
        Me.TSorder.SuspendLayout()
        Me.PanelInquiry.SuspendLayout()
        Me.TSinquiry.SuspendLayout()
        CType(Me.SplitContainer1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SplitContainer1.Panel1.SuspendLayout()
        Me.SplitContainer1.Panel2.SuspendLayout()
        Me.SplitContainer1.SuspendLayout()
        Me.PanelImmagine.SuspendLayout()
        CType(Me.NumericUpDownEditNodo, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.SplitContainer2, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SplitContainer2.Panel1.SuspendLayout()
        Me.SplitContainer2.Panel2.SuspendLayout()
        Me.SplitContainer2.SuspendLayout()
        Me.Panel2.SuspendLayout()
        Me.TSImpostazioni.SuspendLayout()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PictureBoxOverlay, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.ContextMenuStripPicOverlay.SuspendLayout()
        Me.PanelBarraScorrOriz.SuspendLayout()
        Me.PanelComandiStoria.SuspendLayout()
        Me.SuspendLayout()
        '
        'FlowLayoutPanel1
        '
        Me.FlowLayoutPanel1.Controls.Add(Me.PanelFile)
        Me.FlowLayoutPanel1.Controls.Add(Me.PanelObjDraw)
        Me.FlowLayoutPanel1.Controls.Add(Me.PanelVisualizza)
        Me.FlowLayoutPanel1.Controls.Add(Me.PanelVista)
        Me.FlowLayoutPanel1.Controls.Add(Me.PanelCoordinate)
        Me.FlowLayoutPanel1.Controls.Add(Me.PicBar)
        Me.FlowLayoutPanel1.Dock = DockStyle.Top
        Me.FlowLayoutPanel1.Location = New Point(0, 0)
        Me.FlowLayoutPanel1.Name = "FlowLayoutPanel1"
        Me.FlowLayoutPanel1.Size = New Size(1200, 64)
        Me.FlowLayoutPanel1.TabIndex = 0
        '
        'PanelFile
        '
        Me.PanelFile.AutoSize = True
        Me.PanelFile.AutoSizeMode = AutoSizeMode.GrowAndShrink
        Me.PanelFile.Controls.Add(Me.TSfile)
        Me.PanelFile.Location = New Point(3, 3)
        Me.PanelFile.Name = "PanelFile"
        Me.PanelFile.Size = New Size(197, 25)
        Me.PanelFile.TabIndex = 0
        '
        'TSfile
        '
        Me.TSfile.Dock = DockStyle.None
        Me.TSfile.GripStyle = ToolStripGripStyle.Hidden
        Me.TSfile.Items.AddRange(New ToolStripItem() {Me.ToolStripLabel2, Me.TShome, Me.TSnuovo, Me.TSapri, Me.TSsalvaConNome, Me.TSchiudi, Me.TSDatabase, Me.TSesci})
        Me.TSfile.Location = New Point(0, 0)
        Me.TSfile.Name = "TSfile"
        Me.TSfile.Size = New Size(197, 25)
        Me.TSfile.TabIndex = 0
        Me.TSfile.Text = "File"
        '
        'ToolStripLabel2
        '
        Me.ToolStripLabel2.Name = "ToolStripLabel2"
        Me.ToolStripLabel2.Size = New Size(25, 22)
        Me.ToolStripLabel2.Text = "File"
        '
        'TShome
        '
        Me.TShome.DisplayStyle = ToolStripItemDisplayStyle.Image
        Me.TShome.Image = My.Resources.Resources.Schermata_Iniziale
        Me.TShome.ImageTransparentColor = Color.Magenta
        Me.TShome.Name = "TShome"
        Me.TShome.Size = New Size(23, 22)
        Me.TShome.Text = "Home"
        Me.TShome.ToolTipText = "Schermata Iniziale"
        '
        'TSnuovo
        '
        Me.TSnuovo.DisplayStyle = ToolStripItemDisplayStyle.Image
        Me.TSnuovo.Image = My.Resources.Resources.NUOVO
        Me.TSnuovo.ImageTransparentColor = Color.Magenta
        Me.TSnuovo.Name = "TSnuovo"
        Me.TSnuovo.Size = New Size(23, 22)
        Me.TSnuovo.Text = "Nuovo"
        Me.TSnuovo.ToolTipText = "Nuovo Progetto"
        '
        'TSapri
        '
        Me.TSapri.DisplayStyle = ToolStripItemDisplayStyle.Image
        Me.TSapri.Image = My.Resources.Resources.Apri
        Me.TSapri.ImageTransparentColor = Color.Magenta
        Me.TSapri.Name = "TSapri"
        Me.TSapri.Size = New Size(23, 22)
        Me.TSapri.Text = "Apri"
        Me.TSapri.ToolTipText = "Apri Progetto"
        '
        'TSsalvaConNome
        '
        Me.TSsalvaConNome.DisplayStyle = ToolStripItemDisplayStyle.Image
        Me.TSsalvaConNome.Image = My.Resources.Resources.SalvaConNome
        Me.TSsalvaConNome.ImageTransparentColor = Color.Magenta
        Me.TSsalvaConNome.Name = "TSsalvaConNome"
        Me.TSsalvaConNome.Size = New Size(23, 22)
        Me.TSsalvaConNome.Text = "Salva Con Nome"
        Me.TSsalvaConNome.ToolTipText = "Salva Con Nome Progetto"
        '
        'TSchiudi
        '
        Me.TSchiudi.DisplayStyle = ToolStripItemDisplayStyle.Image
        Me.TSchiudi.Image = My.Resources.Resources.Chiudi
        Me.TSchiudi.ImageTransparentColor = Color.Magenta
        Me.TSchiudi.Name = "TSchiudi"
        Me.TSchiudi.Size = New Size(23, 22)
        Me.TSchiudi.Text = "Chiudi"
        Me.TSchiudi.ToolTipText = "Chiudi Progetto"
        '
        'TSDatabase
        '
        Me.TSDatabase.DisplayStyle = ToolStripItemDisplayStyle.Image
        Me.TSDatabase.Image = My.Resources.Resources.Database
        Me.TSDatabase.ImageTransparentColor = Color.Magenta
        Me.TSDatabase.Name = "TSDatabase"
        Me.TSDatabase.Size = New Size(23, 22)
        Me.TSDatabase.Text = "Database"
        Me.TSDatabase.ToolTipText = "Database Oggetti Disegno"
        '
        'TSesci
        '
        Me.TSesci.DisplayStyle = ToolStripItemDisplayStyle.Image
        Me.TSesci.Image = My.Resources.Resources.esci2
        Me.TSesci.ImageTransparentColor = Color.Magenta
        Me.TSesci.Name = "TSesci"
        Me.TSesci.Size = New Size(23, 22)
        Me.TSesci.Text = "Esci"
        Me.TSesci.ToolTipText = "Esci da Draw3D"
        '
        'PanelObjDraw
        '
        Me.PanelObjDraw.AutoSize = True
        Me.PanelObjDraw.AutoSizeMode = AutoSizeMode.GrowAndShrink
        Me.PanelObjDraw.Controls.Add(Me.TSoggetti)
        Me.PanelObjDraw.Location = New Point(3, 3)
        Me.PanelObjDraw.Name = "PanelObjDraw"
        Me.PanelObjDraw.Size = New Size(32, 25)
        Me.PanelObjDraw.TabIndex = 1
        '
        'TSoggetti
        '
        Me.TSoggetti.Dock = DockStyle.None
        Me.TSoggetti.GripStyle = ToolStripGripStyle.Hidden
        Me.TSoggetti.Items.AddRange(New ToolStripItem() {Me.TSDDinsertObj3D})
        Me.TSoggetti.Location = New Point(0, 0)
        Me.TSoggetti.Name = "TSoggetti"
        Me.TSoggetti.Size = New Size(32, 25)
        Me.TSoggetti.TabIndex = 0
        Me.TSoggetti.Text = "Oggetti Draw"
        '
        'TSDDinsertObj3D
        '
        Me.TSDDinsertObj3D.DisplayStyle = ToolStripItemDisplayStyle.Image
        Me.TSDDinsertObj3D.DropDownItems.AddRange(New ToolStripItem() {Me.LineaToolStripMenuItem, Me.PolilineaToolStripMenuItem, Me.CurvaToolStripMenuItem, Me.SuperficieToolStripMenuItem, Me.CerchioToolStripMenuItem, Me.ArcoToolStripMenuItem, Me.TestoToolStripMenuItem, Me.ImmagineToolStripMenuItem, Me.QuotaToolStripMenuItem, Me.ToolStripSeparator3, Me.CuboToolStripMenuItem, Me.SferaToolStripMenuItem, Me.CilindroToolStripMenuItem, Me.PiramideToolStripMenuItem, Me.ConoToolStripMenuItem, Me.ParallelepipedoToolStripMenuItem, Me.PoliedroToolStripMenuItem, Me.ToolStripMenuItem3, Me.OggettoCompostoToolStripMenuItem})
        Me.TSDDinsertObj3D.Image = My.Resources.Resources.Cubo0
        Me.TSDDinsertObj3D.ImageTransparentColor = Color.Magenta
        Me.TSDDinsertObj3D.Name = "TSDDinsertObj3D"
        Me.TSDDinsertObj3D.Size = New Size(29, 22)
        Me.TSDDinsertObj3D.Text = "Inserisci Oggetto"
        Me.TSDDinsertObj3D.ToolTipText = "Inserisci Oggetto"
        '
        'LineaToolStripMenuItem
        '
        Me.LineaToolStripMenuItem.Image = My.Resources.Resources.LINEA
        Me.LineaToolStripMenuItem.Name = "LineaToolStripMenuItem"
        Me.LineaToolStripMenuItem.Size = New Size(180, 22)
        Me.LineaToolStripMenuItem.Text = "Linea"
        '
        'PolilineaToolStripMenuItem
        '
        Me.PolilineaToolStripMenuItem.Image = My.Resources.Resources.Polilinea
        Me.PolilineaToolStripMenuItem.Name = "PolilineaToolStripMenuItem"
        Me.PolilineaToolStripMenuItem.Size = New Size(180, 22)
        Me.PolilineaToolStripMenuItem.Text = "Polilinea"
        '
        'CurvaToolStripMenuItem
        '
        Me.CurvaToolStripMenuItem.Image = My.Resources.Resources.Elica
        Me.CurvaToolStripMenuItem.Name = "CurvaToolStripMenuItem"
        Me.CurvaToolStripMenuItem.Size = New Size(180, 22)
        Me.CurvaToolStripMenuItem.Text = "Curva"
        '
        'SuperficieToolStripMenuItem
        '
        Me.SuperficieToolStripMenuItem.Image = My.Resources.Resources.Faccia
        Me.SuperficieToolStripMenuItem.Name = "SuperficieToolStripMenuItem"
        Me.SuperficieToolStripMenuItem.Size = New Size(180, 22)
        Me.SuperficieToolStripMenuItem.Text = "Superficie"
        '
        'CerchioToolStripMenuItem
        '
        Me.CerchioToolStripMenuItem.Image = My.Resources.Resources.Cerchio
        Me.CerchioToolStripMenuItem.Name = "CerchioToolStripMenuItem"
        Me.CerchioToolStripMenuItem.Size = New Size(180, 22)
        Me.CerchioToolStripMenuItem.Text = "Cerchio"
        '
        'ArcoToolStripMenuItem
        '
        Me.ArcoToolStripMenuItem.Image = My.Resources.Resources.arco
        Me.ArcoToolStripMenuItem.Name = "ArcoToolStripMenuItem"
        Me.ArcoToolStripMenuItem.Size = New Size(180, 22)
        Me.ArcoToolStripMenuItem.Text = "Arco"
        '
        'TestoToolStripMenuItem
        '
        Me.TestoToolStripMenuItem.Image = My.Resources.Resources.TESTO
        Me.TestoToolStripMenuItem.Name = "TestoToolStripMenuItem"
        Me.TestoToolStripMenuItem.Size = New Size(180, 22)
        Me.TestoToolStripMenuItem.Text = "Testo"
        '
        'ImmagineToolStripMenuItem
        '
        Me.ImmagineToolStripMenuItem.Image = My.Resources.Resources.Paint
        Me.ImmagineToolStripMenuItem.Name = "ImmagineToolStripMenuItem"
        Me.ImmagineToolStripMenuItem.Size = New Size(180, 22)
        Me.ImmagineToolStripMenuItem.Text = "Immagine"
        '
        'QuotaToolStripMenuItem
        '
        Me.QuotaToolStripMenuItem.Image = My.Resources.Resources.Quota
        Me.QuotaToolStripMenuItem.Name = "QuotaToolStripMenuItem"
        Me.QuotaToolStripMenuItem.Size = New Size(180, 22)
        Me.QuotaToolStripMenuItem.Text = "Quota"
        '
        'ToolStripSeparator3
        '
        Me.ToolStripSeparator3.Name = "ToolStripSeparator3"
        Me.ToolStripSeparator3.Size = New Size(177, 6)
        '
        'CuboToolStripMenuItem
        '
        Me.CuboToolStripMenuItem.Image = My.Resources.Resources.Cubo
        Me.CuboToolStripMenuItem.Name = "CuboToolStripMenuItem"
        Me.CuboToolStripMenuItem.Size = New Size(180, 22)
        Me.CuboToolStripMenuItem.Text = "Cubo"
        '
        'SferaToolStripMenuItem
        '
        Me.SferaToolStripMenuItem.Image = My.Resources.Resources.Sfera1
        Me.SferaToolStripMenuItem.Name = "SferaToolStripMenuItem"
        Me.SferaToolStripMenuItem.Size = New Size(180, 22)
        Me.SferaToolStripMenuItem.Text = "Sfera"
        '
        'CilindroToolStripMenuItem
        '
        Me.CilindroToolStripMenuItem.Image = My.Resources.Resources.Cilindro
        Me.CilindroToolStripMenuItem.Name = "CilindroToolStripMenuItem"
        Me.CilindroToolStripMenuItem.Size = New Size(180, 22)
        Me.CilindroToolStripMenuItem.Text = "Cilindro"
        '
        'PiramideToolStripMenuItem
        '
        Me.PiramideToolStripMenuItem.Image = My.Resources.Resources.Piramide
        Me.PiramideToolStripMenuItem.Name = "PiramideToolStripMenuItem"
        Me.PiramideToolStripMenuItem.Size = New Size(180, 22)
        Me.PiramideToolStripMenuItem.Text = "Piramide"
        '
        'ConoToolStripMenuItem
        '
        Me.ConoToolStripMenuItem.Image = My.Resources.Resources.Cono
        Me.ConoToolStripMenuItem.Name = "ConoToolStripMenuItem"
        Me.ConoToolStripMenuItem.Size = New Size(180, 22)
        Me.ConoToolStripMenuItem.Text = "Cono"
        '
        'ParallelepipedoToolStripMenuItem
        '
        Me.ParallelepipedoToolStripMenuItem.Image = My.Resources.Resources.Parallelepipedo
        Me.ParallelepipedoToolStripMenuItem.Name = "ParallelepipedoToolStripMenuItem"
        Me.ParallelepipedoToolStripMenuItem.Size = New Size(180, 22)
        Me.ParallelepipedoToolStripMenuItem.Text = "Parallelepipedo"
        '
        'PoliedroToolStripMenuItem
        '
        Me.PoliedroToolStripMenuItem.Image = My.Resources.Resources.Poliedro
        Me.PoliedroToolStripMenuItem.Name = "PoliedroToolStripMenuItem"
        Me.PoliedroToolStripMenuItem.Size = New Size(180, 22)
        Me.PoliedroToolStripMenuItem.Text = "Poliedro"
        '
        'ToolStripMenuItem3
        '
        Me.ToolStripMenuItem3.Name = "ToolStripMenuItem3"
        Me.ToolStripMenuItem3.Size = New Size(177, 6)
        '
        'OggettoCompostoToolStripMenuItem
        '
        Me.OggettoCompostoToolStripMenuItem.DropDownItems.AddRange(New ToolStripItem() {Me.CreaOggettoComposto, Me.ImportOggettoComposto})
        Me.OggettoCompostoToolStripMenuItem.Image = My.Resources.Resources.CAD
        Me.OggettoCompostoToolStripMenuItem.Name = "OggettoCompostoToolStripMenuItem"
        Me.OggettoCompostoToolStripMenuItem.Size = New Size(180, 22)
        Me.OggettoCompostoToolStripMenuItem.Text = "Oggetto Composto"
        '
        'CreaOggettoComposto
        '
        Me.CreaOggettoComposto.Name = "CreaOggettoComposto"
        Me.CreaOggettoComposto.Size = New Size(220, 22)
        Me.CreaOggettoComposto.Text = "Crea Oggetto Composto"
        '
        'ImportOggettoComposto
        '
        Me.ImportOggettoComposto.Image = My.Resources.Resources.Apri
        Me.ImportOggettoComposto.Name = "ImportOggettoComposto"
        Me.ImportOggettoComposto.Size = New Size(220, 22)
        Me.ImportOggettoComposto.Text = "Importa Oggetto Composto"
        '
        'PanelVisualizza
        '
        Me.PanelVisualizza.AutoSize = True
        Me.PanelVisualizza.AutoSizeMode = AutoSizeMode.GrowAndShrink
        Me.PanelVisualizza.Controls.Add(Me.TSvisualizza)
        Me.PanelVisualizza.Location = New Point(3, 3)
        Me.PanelVisualizza.Name = "PanelVisualizza"
        Me.PanelVisualizza.Size = New Size(340, 25)
        Me.PanelVisualizza.TabIndex = 2
        '
        'TSvisualizza
        '
        Me.TSvisualizza.Dock = DockStyle.None
        Me.TSvisualizza.GripStyle = ToolStripGripStyle.Hidden
        Me.TSvisualizza.Items.AddRange(New ToolStripItem() {Me.ToolStripLabel1, Me.TSluce, Me.TSassi, Me.TSgriglia, Me.TSorto, Me.TSsnap, Me.TSEntityDisplay, Me.TSvisibilita, Me.ToolStripLabel8, Me.TSpassoGrid, Me.ToolStripLabel9, Me.TSzgrid})
        Me.TSvisualizza.Location = New Point(0, 0)
        Me.TSvisualizza.Name = "TSvisualizza"
        Me.TSvisualizza.Size = New Size(340, 25)
        Me.TSvisualizza.TabIndex = 0
        Me.TSvisualizza.Text = "Visualizza"
        '
        'ToolStripLabel1
        '
        Me.ToolStripLabel1.Name = "ToolStripLabel1"
        Me.ToolStripLabel1.Size = New Size(60, 22)
        Me.ToolStripLabel1.Text = "Visualizza"
        '
        'TSluce
        '
        Me.TSluce.CheckOnClick = True
        Me.TSluce.DisplayStyle = ToolStripItemDisplayStyle.Image
        Me.TSluce.Image = My.Resources.Resources.SorgenteLuminosa16
        Me.TSluce.ImageTransparentColor = Color.Magenta
        Me.TSluce.Name = "TSluce"
        Me.TSluce.Size = New Size(23, 22)
        Me.TSluce.Text = "Luce"
        Me.TSluce.ToolTipText = "Luce (OFF) [F5]"
        '
        'TSassi
        '
        Me.TSassi.CheckOnClick = True
        Me.TSassi.DisplayStyle = ToolStripItemDisplayStyle.Image
        Me.TSassi.Image = My.Resources.Resources.Assi_3D
        Me.TSassi.ImageTransparentColor = Color.Magenta
        Me.TSassi.Name = "TSassi"
        Me.TSassi.Size = New Size(23, 22)
        Me.TSassi.Text = "Assi"
        Me.TSassi.ToolTipText = "Assi (OFF) [F6]"
        '
        'TSgriglia
        '
        Me.TSgriglia.CheckOnClick = True
        Me.TSgriglia.DisplayStyle = ToolStripItemDisplayStyle.Image
        Me.TSgriglia.Image = My.Resources.Resources.Mesh
        Me.TSgriglia.ImageTransparentColor = Color.Magenta
        Me.TSgriglia.Name = "TSgriglia"
        Me.TSgriglia.Size = New Size(23, 22)
        Me.TSgriglia.Text = "Griglia"
        Me.TSgriglia.ToolTipText = "Griglia (OFF) [F7]"
        '
        'TSorto
        '
        Me.TSorto.CheckOnClick = True
        Me.TSorto.DisplayStyle = ToolStripItemDisplayStyle.Image
        Me.TSorto.Image = My.Resources.Resources.Orto
        Me.TSorto.ImageTransparentColor = Color.Magenta
        Me.TSorto.Name = "TSorto"
        Me.TSorto.Size = New Size(23, 22)
        Me.TSorto.Text = "Orto"
        Me.TSorto.ToolTipText = "Orto (OFF) [F8]"
        '
        'TSsnap
        '
        Me.TSsnap.CheckOnClick = True
        Me.TSsnap.DisplayStyle = ToolStripItemDisplayStyle.Image
        Me.TSsnap.Image = My.Resources.Resources.Snap
        Me.TSsnap.ImageTransparentColor = Color.Magenta
        Me.TSsnap.Name = "TSsnap"
        Me.TSsnap.Size = New Size(23, 22)
        Me.TSsnap.Text = "Snap"
        Me.TSsnap.ToolTipText = "Snap (OFF) [F9]"
        '
        'TSEntityDisplay
        '
        Me.TSEntityDisplay.DisplayStyle = ToolStripItemDisplayStyle.Image
        Me.TSEntityDisplay.Image = My.Resources.Resources.EntityDisplay32
        Me.TSEntityDisplay.ImageTransparentColor = Color.Magenta
        Me.TSEntityDisplay.Name = "TSEntityDisplay"
        Me.TSEntityDisplay.Size = New Size(23, 22)
        Me.TSEntityDisplay.Text = "Entity Display"
        Me.TSEntityDisplay.ToolTipText = "Entity Display"
        '
        'TSvisibilita
        '
        Me.TSvisibilita.DisplayStyle = ToolStripItemDisplayStyle.Image
        Me.TSvisibilita.DropDownItems.AddRange(New ToolStripItem() {Me.VisualizzaTutto, Me.NascondiTutto, Me.NascondiSelect, Me.ToolStripMenuItem1, Me.ViewLinee, Me.ViewPolilinee, Me.ViewCurve, Me.ViewSuperfici, Me.ViewCerchi, Me.ViewArchi, Me.ViewTesti, Me.ViewImmagini, Me.ViewQuote, Me.ToolStripMenuItem2, Me.ViewCubi, Me.ViewSfere, Me.ViewCilindri, Me.ViewPiramidi, Me.ViewConi, Me.ViewParallelepipedi, Me.ViewPoliedri, Me.ViewOggettiComposti})
        Me.TSvisibilita.Image = My.Resources.Resources.Occhio_Aperto
        Me.TSvisibilita.ImageTransparentColor = Color.Magenta
        Me.TSvisibilita.Name = "TSvisibilita"
        Me.TSvisibilita.Size = New Size(29, 22)
        Me.TSvisibilita.Text = "Visibilità"
        Me.TSvisibilita.ToolTipText = "Visibilità Oggetti"
        '
        'VisualizzaTutto
        '
        Me.VisualizzaTutto.Image = My.Resources.Resources.Occhio_Aperto
        Me.VisualizzaTutto.Name = "VisualizzaTutto"
        Me.VisualizzaTutto.Size = New Size(200, 22)
        Me.VisualizzaTutto.Text = "Visualizza Tutto"
        '
        'NascondiTutto
        '
        Me.NascondiTutto.Image = My.Resources.Resources.Occhio_Chiuso
        Me.NascondiTutto.Name = "NascondiTutto"
        Me.NascondiTutto.Size = New Size(200, 22)
        Me.NascondiTutto.Text = "Nascondi Tutto"
        '
        'NascondiSelect
        '
        Me.NascondiSelect.Image = My.Resources.Resources.OcchioSel
        Me.NascondiSelect.Name = "NascondiSelect"
        Me.NascondiSelect.Size = New Size(200, 22)
        Me.NascondiSelect.Text = "Nascondi Selezionati"
        '
        'ToolStripMenuItem1
        '
        Me.ToolStripMenuItem1.Name = "ToolStripMenuItem1"
        Me.ToolStripMenuItem1.Size = New Size(197, 6)
        '
        'ViewLinee
        '
        Me.ViewLinee.Checked = True
        Me.ViewLinee.CheckOnClick = True
        Me.ViewLinee.CheckState = CheckState.Checked
        Me.ViewLinee.Name = "ViewLinee"
        Me.ViewLinee.Size = New Size(200, 22)
        Me.ViewLinee.Text = "Linee"
        '
        'ViewPolilinee
        '
        Me.ViewPolilinee.Checked = True
        Me.ViewPolilinee.CheckOnClick = True
        Me.ViewPolilinee.CheckState = CheckState.Checked
        Me.ViewPolilinee.Name = "ViewPolilinee"
        Me.ViewPolilinee.Size = New Size(200, 22)
        Me.ViewPolilinee.Text = "Polilinee"
        '
        'ViewCurve
        '
        Me.ViewCurve.Checked = True
        Me.ViewCurve.CheckOnClick = True
        Me.ViewCurve.CheckState = CheckState.Checked
        Me.ViewCurve.Name = "ViewCurve"
        Me.ViewCurve.Size = New Size(200, 22)
        Me.ViewCurve.Text = "Curve"
        '
        'ViewSuperfici
        '
        Me.ViewSuperfici.Checked = True
        Me.ViewSuperfici.CheckOnClick = True
        Me.ViewSuperfici.CheckState = CheckState.Checked
        Me.ViewSuperfici.Name = "ViewSuperfici"
        Me.ViewSuperfici.Size = New Size(200, 22)
        Me.ViewSuperfici.Text = "Superfici"
        '
        'ViewCerchi
        '
        Me.ViewCerchi.Checked = True
        Me.ViewCerchi.CheckOnClick = True
        Me.ViewCerchi.CheckState = CheckState.Checked
        Me.ViewCerchi.Name = "ViewCerchi"
        Me.ViewCerchi.Size = New Size(200, 22)
        Me.ViewCerchi.Text = "Cerchi"
        '
        'ViewArchi
        '
        Me.ViewArchi.Checked = True
        Me.ViewArchi.CheckOnClick = True
        Me.ViewArchi.CheckState = CheckState.Checked
        Me.ViewArchi.Name = "ViewArchi"
        Me.ViewArchi.Size = New Size(200, 22)
        Me.ViewArchi.Text = "Archi"
        '
        'ViewTesti
        '
        Me.ViewTesti.Checked = True
        Me.ViewTesti.CheckOnClick = True
        Me.ViewTesti.CheckState = CheckState.Checked
        Me.ViewTesti.Name = "ViewTesti"
        Me.ViewTesti.Size = New Size(200, 22)
        Me.ViewTesti.Text = "Testi"
        '
        'ViewImmagini
        '
        Me.ViewImmagini.Checked = True
        Me.ViewImmagini.CheckOnClick = True
        Me.ViewImmagini.CheckState = CheckState.Checked
        Me.ViewImmagini.Name = "ViewImmagini"
        Me.ViewImmagini.Size = New Size(200, 22)
        Me.ViewImmagini.Text = "Immagini"
        '
        'ViewQuote
        '
        Me.ViewQuote.Checked = True
        Me.ViewQuote.CheckOnClick = True
        Me.ViewQuote.CheckState = CheckState.Checked
        Me.ViewQuote.Name = "ViewQuote"
        Me.ViewQuote.Size = New Size(200, 22)
        Me.ViewQuote.Text = "Quote"
        '
        'ToolStripMenuItem2
        '
        Me.ToolStripMenuItem2.Name = "ToolStripMenuItem2"
        Me.ToolStripMenuItem2.Size = New Size(197, 6)
        '
        'ViewCubi
        '
        Me.ViewCubi.Checked = True
        Me.ViewCubi.CheckOnClick = True
        Me.ViewCubi.CheckState = CheckState.Checked
        Me.ViewCubi.Name = "ViewCubi"
        Me.ViewCubi.Size = New Size(200, 22)
        Me.ViewCubi.Text = "Cubi"
        '
        'ViewSfere
        '
        Me.ViewSfere.Checked = True
        Me.ViewSfere.CheckOnClick = True
        Me.ViewSfere.CheckState = CheckState.Checked
        Me.ViewSfere.Name = "ViewSfere"
        Me.ViewSfere.Size = New Size(200, 22)
        Me.ViewSfere.Text = "Sfere"
        '
        'ViewCilindri
        '
        Me.ViewCilindri.Checked = True
        Me.ViewCilindri.CheckOnClick = True
        Me.ViewCilindri.CheckState = CheckState.Checked
        Me.ViewCilindri.Name = "ViewCilindri"
        Me.ViewCilindri.Size = New Size(200, 22)
        Me.ViewCilindri.Text = "Cilindri"
        '
        'ViewPiramidi
        '
        Me.ViewPiramidi.Checked = True
        Me.ViewPiramidi.CheckOnClick = True
        Me.ViewPiramidi.CheckState = CheckState.Checked
        Me.ViewPiramidi.Name = "ViewPiramidi"
        Me.ViewPiramidi.Size = New Size(200, 22)
        Me.ViewPiramidi.Text = "Piramidi"
        '
        'ViewConi
        '
        Me.ViewConi.Checked = True
        Me.ViewConi.CheckOnClick = True
        Me.ViewConi.CheckState = CheckState.Checked
        Me.ViewConi.Name = "ViewConi"
        Me.ViewConi.Size = New Size(200, 22)
        Me.ViewConi.Text = "Coni"
        '
        'ViewParallelepipedi
        '
        Me.ViewParallelepipedi.Checked = True
        Me.ViewParallelepipedi.CheckOnClick = True
        Me.ViewParallelepipedi.CheckState = CheckState.Checked
        Me.ViewParallelepipedi.Name = "ViewParallelepipedi"
        Me.ViewParallelepipedi.Size = New Size(200, 22)
        Me.ViewParallelepipedi.Text = "Parallelepipedi"
        '
        'ViewPoliedri
        '
        Me.ViewPoliedri.Checked = True
        Me.ViewPoliedri.CheckOnClick = True
        Me.ViewPoliedri.CheckState = CheckState.Checked
        Me.ViewPoliedri.Name = "ViewPoliedri"
        Me.ViewPoliedri.Size = New Size(200, 22)
        Me.ViewPoliedri.Text = "Poliedri"
        '
        'ViewOggettiComposti
        '
        Me.ViewOggettiComposti.Checked = True
        Me.ViewOggettiComposti.CheckOnClick = True
        Me.ViewOggettiComposti.CheckState = CheckState.Checked
        Me.ViewOggettiComposti.Name = "ViewOggettiComposti"
        Me.ViewOggettiComposti.Size = New Size(200, 22)
        Me.ViewOggettiComposti.Text = "Oggetti Composti"
        '
        'ToolStripLabel8
        '
        Me.ToolStripLabel8.Name = "ToolStripLabel8"
        Me.ToolStripLabel8.Size = New Size(36, 22)
        Me.ToolStripLabel8.Text = "Passo"
        '
        'TSpassoGrid
        '
        Me.TSpassoGrid.Name = "TSpassoGrid"
        Me.TSpassoGrid.Size = New Size(50, 25)
        'sotto Mono una ToolStripTextBox vuota ha larghezza 0: la larghezza minima va sul TextBox ospitato
        Me.TSpassoGrid.TextBox.MinimumSize = New Size(50, 0)
        Me.TSpassoGrid.TextBoxTextAlign = HorizontalAlignment.Center
        Me.TSpassoGrid.ToolTipText = "Passo Griglia"
        '
        'ToolStripLabel9
        '
        Me.ToolStripLabel9.Name = "ToolStripLabel9"
        Me.ToolStripLabel9.Size = New Size(34, 22)
        Me.ToolStripLabel9.Text = "Zgrid"
        '
        'TSzgrid
        '
        Me.TSzgrid.Name = "TSzgrid"
        Me.TSzgrid.Size = New Size(50, 25)
        'sotto Mono una ToolStripTextBox vuota ha larghezza 0: la larghezza minima va sul TextBox ospitato
        Me.TSzgrid.TextBox.MinimumSize = New Size(50, 0)
        Me.TSzgrid.TextBoxTextAlign = HorizontalAlignment.Center
        Me.TSzgrid.ToolTipText = "Quota Z Griglia [F11]"
        '
        'PanelVista
        '
        Me.PanelVista.AutoSize = True
        Me.PanelVista.AutoSizeMode = AutoSizeMode.GrowAndShrink
        Me.PanelVista.Controls.Add(Me.ToolStrip1)
        Me.PanelVista.Controls.Add(Me.TxtAngZ)
        Me.PanelVista.Controls.Add(Me.PictureBox4)
        Me.PanelVista.Controls.Add(Me.TxtAngY)
        Me.PanelVista.Controls.Add(Me.PictureBox3)
        Me.PanelVista.Controls.Add(Me.TxtAngX)
        Me.PanelVista.Controls.Add(Me.PictureBox2)
        Me.PanelVista.Controls.Add(Me.Label4)
        Me.PanelVista.Location = New Point(3, 3)
        Me.PanelVista.Name = "PanelVista"
        Me.PanelVista.Size = New Size(470, 25)
        Me.PanelVista.TabIndex = 3
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New Point(3, 5)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New Size(57, 15)
        Me.Label4.TabIndex = 0
        Me.Label4.Text = "Rotazione"
        '
        'PictureBox2
        '
        Me.PictureBox2.BackgroundImage = My.Resources.Resources.ruotaX
        Me.PictureBox2.BackgroundImageLayout = ImageLayout.Zoom
        Me.PictureBox2.Location = New Point(64, 2)
        Me.PictureBox2.Name = "PictureBox2"
        Me.PictureBox2.Size = New Size(20, 20)
        Me.PictureBox2.TabIndex = 0
        Me.PictureBox2.TabStop = False
        '
        'TxtAngX
        '
        Me.TxtAngX.Location = New Point(86, 1)
        Me.TxtAngX.Name = "TxtAngX"
        Me.TxtAngX.Size = New Size(40, 23)
        Me.TxtAngX.TabIndex = 1
        Me.TxtAngX.TextAlign = HorizontalAlignment.Center
        Me.ToolTip1.SetToolTip(Me.TxtAngX, "Rotazione X°")
        '
        'PictureBox3
        '
        Me.PictureBox3.BackgroundImage = My.Resources.Resources.ruotaY
        Me.PictureBox3.BackgroundImageLayout = ImageLayout.Zoom
        Me.PictureBox3.Location = New Point(130, 2)
        Me.PictureBox3.Name = "PictureBox3"
        Me.PictureBox3.Size = New Size(20, 20)
        Me.PictureBox3.TabIndex = 0
        Me.PictureBox3.TabStop = False
        '
        'TxtAngY
        '
        Me.TxtAngY.Location = New Point(152, 1)
        Me.TxtAngY.Name = "TxtAngY"
        Me.TxtAngY.Size = New Size(40, 23)
        Me.TxtAngY.TabIndex = 2
        Me.TxtAngY.TextAlign = HorizontalAlignment.Center
        Me.ToolTip1.SetToolTip(Me.TxtAngY, "Rotazione Y°")
        '
        'PictureBox4
        '
        Me.PictureBox4.BackgroundImage = My.Resources.Resources.ruotaZ
        Me.PictureBox4.BackgroundImageLayout = ImageLayout.Zoom
        Me.PictureBox4.Location = New Point(196, 2)
        Me.PictureBox4.Name = "PictureBox4"
        Me.PictureBox4.Size = New Size(20, 20)
        Me.PictureBox4.TabIndex = 0
        Me.PictureBox4.TabStop = False
        '
        'TxtAngZ
        '
        Me.TxtAngZ.Location = New Point(218, 1)
        Me.TxtAngZ.Name = "TxtAngZ"
        Me.TxtAngZ.Size = New Size(40, 23)
        Me.TxtAngZ.TabIndex = 3
        Me.TxtAngZ.TextAlign = HorizontalAlignment.Center
        Me.ToolTip1.SetToolTip(Me.TxtAngZ, "Rotazione Z°")
        '
        'ToolStrip1
        '
        Me.ToolStrip1.Dock = DockStyle.None
        Me.ToolStrip1.GripStyle = ToolStripGripStyle.Hidden
        Me.ToolStrip1.Items.AddRange(New ToolStripItem() {Me.ToolStripLabel6, Me.TSvista, Me.TStzoom, Me.TSpercZoom, Me.TSzoomArea, Me.TSzoomTutto})
        Me.ToolStrip1.Location = New Point(264, 0)
        Me.ToolStrip1.Name = "ToolStrip1"
        Me.ToolStrip1.Size = New Size(210, 25)
        Me.ToolStrip1.TabIndex = 4
        Me.ToolStrip1.Text = "Vista"
        '
        'ToolStripLabel6
        '
        Me.ToolStripLabel6.Name = "ToolStripLabel6"
        Me.ToolStripLabel6.Size = New Size(32, 22)
        Me.ToolStripLabel6.Text = "Vista"
        '
        'TSvista
        '
        Me.TSvista.DisplayStyle = ToolStripItemDisplayStyle.Image
        Me.TSvista.DropDownItems.AddRange(New ToolStripItem() {Me.AltoToolStripMenuItem, Me.BassoToolStripMenuItem, Me.FronteToolStripMenuItem, Me.RetroToolStripMenuItem, Me.FacciaDXToolStripMenuItem, Me.FacciaSXToolStripMenuItem, Me.AssonometriaToolStripMenuItem})
        Me.TSvista.Image = My.Resources.Resources.Vista_SW
        Me.TSvista.ImageTransparentColor = Color.Magenta
        Me.TSvista.Name = "TSvista"
        Me.TSvista.Size = New Size(29, 22)
        Me.TSvista.Text = "Vista"
        Me.TSvista.ToolTipText = "Vista"
        '
        'AltoToolStripMenuItem
        '
        Me.AltoToolStripMenuItem.Image = My.Resources.Resources.Vista_Alto
        Me.AltoToolStripMenuItem.Name = "AltoToolStripMenuItem"
        Me.AltoToolStripMenuItem.Size = New Size(180, 22)
        Me.AltoToolStripMenuItem.Text = "Alto"
        '
        'BassoToolStripMenuItem
        '
        Me.BassoToolStripMenuItem.Image = My.Resources.Resources.Vista_Basso1
        Me.BassoToolStripMenuItem.Name = "BassoToolStripMenuItem"
        Me.BassoToolStripMenuItem.Size = New Size(180, 22)
        Me.BassoToolStripMenuItem.Text = "Basso"
        '
        'FronteToolStripMenuItem
        '
        Me.FronteToolStripMenuItem.Image = My.Resources.Resources.Vista_Fronte
        Me.FronteToolStripMenuItem.Name = "FronteToolStripMenuItem"
        Me.FronteToolStripMenuItem.Size = New Size(180, 22)
        Me.FronteToolStripMenuItem.Text = "Fronte"
        '
        'RetroToolStripMenuItem
        '
        Me.RetroToolStripMenuItem.Image = My.Resources.Resources.Vista_Retro
        Me.RetroToolStripMenuItem.Name = "RetroToolStripMenuItem"
        Me.RetroToolStripMenuItem.Size = New Size(180, 22)
        Me.RetroToolStripMenuItem.Text = "Retro"
        '
        'FacciaDXToolStripMenuItem
        '
        Me.FacciaDXToolStripMenuItem.Image = My.Resources.Resources.Vista_DX
        Me.FacciaDXToolStripMenuItem.Name = "FacciaDXToolStripMenuItem"
        Me.FacciaDXToolStripMenuItem.Size = New Size(180, 22)
        Me.FacciaDXToolStripMenuItem.Text = "Faccia DX"
        '
        'FacciaSXToolStripMenuItem
        '
        Me.FacciaSXToolStripMenuItem.Image = My.Resources.Resources.Vista_SX
        Me.FacciaSXToolStripMenuItem.Name = "FacciaSXToolStripMenuItem"
        Me.FacciaSXToolStripMenuItem.Size = New Size(180, 22)
        Me.FacciaSXToolStripMenuItem.Text = "Faccia SX"
        '
        'AssonometriaToolStripMenuItem
        '
        Me.AssonometriaToolStripMenuItem.DropDownItems.AddRange(New ToolStripItem() {Me.SWToolStripMenuItem, Me.SEToolStripMenuItem, Me.NEToolStripMenuItem, Me.NOToolStripMenuItem})
        Me.AssonometriaToolStripMenuItem.Image = My.Resources.Resources.Vista_3D1
        Me.AssonometriaToolStripMenuItem.Name = "AssonometriaToolStripMenuItem"
        Me.AssonometriaToolStripMenuItem.Size = New Size(180, 22)
        Me.AssonometriaToolStripMenuItem.Text = "Assonometria"
        '
        'SWToolStripMenuItem
        '
        Me.SWToolStripMenuItem.Image = My.Resources.Resources.Vista_SW
        Me.SWToolStripMenuItem.Name = "SWToolStripMenuItem"
        Me.SWToolStripMenuItem.Size = New Size(180, 22)
        Me.SWToolStripMenuItem.Text = "Assonometria SW"
        '
        'SEToolStripMenuItem
        '
        Me.SEToolStripMenuItem.Image = My.Resources.Resources.Vista_SE
        Me.SEToolStripMenuItem.Name = "SEToolStripMenuItem"
        Me.SEToolStripMenuItem.Size = New Size(180, 22)
        Me.SEToolStripMenuItem.Text = "Assonometria SE"
        '
        'NEToolStripMenuItem
        '
        Me.NEToolStripMenuItem.Image = My.Resources.Resources.Vista_NE
        Me.NEToolStripMenuItem.Name = "NEToolStripMenuItem"
        Me.NEToolStripMenuItem.Size = New Size(180, 22)
        Me.NEToolStripMenuItem.Text = "Assonometria NE"
        '
        'NOToolStripMenuItem
        '
        Me.NOToolStripMenuItem.Image = My.Resources.Resources.Vista_NO
        Me.NOToolStripMenuItem.Name = "NOToolStripMenuItem"
        Me.NOToolStripMenuItem.Size = New Size(180, 22)
        Me.NOToolStripMenuItem.Text = "Assonometria NO"
        '
        'TStzoom
        '
        Me.TStzoom.Name = "TStzoom"
        Me.TStzoom.Size = New Size(46, 22)
        Me.TStzoom.Text = "Zoom %"
        '
        'TSpercZoom
        '
        Me.TSpercZoom.Name = "TSpercZoom"
        Me.TSpercZoom.Size = New Size(60, 25)
        'sotto Mono una ToolStripTextBox vuota ha larghezza 0: la larghezza minima va sul TextBox ospitato
        Me.TSpercZoom.TextBox.MinimumSize = New Size(60, 0)
        Me.TSpercZoom.TextBoxTextAlign = HorizontalAlignment.Center
        Me.TSpercZoom.ToolTipText = "Zoom %"
        '
        'TSzoomArea
        '
        Me.TSzoomArea.DisplayStyle = ToolStripItemDisplayStyle.Image
        Me.TSzoomArea.Image = My.Resources.Resources.ZOOMAREA
        Me.TSzoomArea.ImageTransparentColor = Color.Magenta
        Me.TSzoomArea.Name = "TSzoomArea"
        Me.TSzoomArea.Size = New Size(23, 22)
        Me.TSzoomArea.Text = "Zoom Area"
        Me.TSzoomArea.ToolTipText = "Zoom Area"
        '
        'TSzoomTutto
        '
        Me.TSzoomTutto.DisplayStyle = ToolStripItemDisplayStyle.Image
        Me.TSzoomTutto.Image = My.Resources.Resources.Zoomtutto
        Me.TSzoomTutto.ImageTransparentColor = Color.Magenta
        Me.TSzoomTutto.Name = "TSzoomTutto"
        Me.TSzoomTutto.Size = New Size(23, 22)
        Me.TSzoomTutto.Text = "Zoom Tutto"
        Me.TSzoomTutto.ToolTipText = "Zoom Tutto"
        '
        'PanelCoordinate
        '
        Me.PanelCoordinate.AutoSize = True
        Me.PanelCoordinate.AutoSizeMode = AutoSizeMode.GrowAndShrink
        Me.PanelCoordinate.Controls.Add(Me.TxtDY)
        Me.PanelCoordinate.Controls.Add(Me.TxtDX)
        Me.PanelCoordinate.Controls.Add(Me.TxtL)
        Me.PanelCoordinate.Controls.Add(Me.Label1)
        Me.PanelCoordinate.Controls.Add(Me.TxtZ)
        Me.PanelCoordinate.Controls.Add(Me.TxtY)
        Me.PanelCoordinate.Controls.Add(Me.TxtX)
        Me.PanelCoordinate.Controls.Add(Me.Label2)
        Me.PanelCoordinate.Location = New Point(3, 3)
        Me.PanelCoordinate.Name = "PanelCoordinate"
        Me.PanelCoordinate.Size = New Size(470, 25)
        Me.PanelCoordinate.TabIndex = 4
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New Point(3, 5)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New Size(40, 15)
        Me.Label2.TabIndex = 0
        Me.Label2.Text = "X;Y;Z:"
        '
        'TxtX
        '
        Me.TxtX.BackColor = SystemColors.Window
        Me.TxtX.Location = New Point(46, 1)
        Me.TxtX.Name = "TxtX"
        Me.TxtX.ReadOnly = True
        Me.TxtX.Size = New Size(65, 23)
        Me.TxtX.TabIndex = 1
        Me.TxtX.TabStop = False
        Me.TxtX.TextAlign = HorizontalAlignment.Right
        Me.ToolTip1.SetToolTip(Me.TxtX, "X")
        '
        'TxtY
        '
        Me.TxtY.BackColor = SystemColors.Window
        Me.TxtY.Location = New Point(113, 1)
        Me.TxtY.Name = "TxtY"
        Me.TxtY.ReadOnly = True
        Me.TxtY.Size = New Size(65, 23)
        Me.TxtY.TabIndex = 2
        Me.TxtY.TabStop = False
        Me.TxtY.TextAlign = HorizontalAlignment.Right
        Me.ToolTip1.SetToolTip(Me.TxtY, "Y")
        '
        'TxtZ
        '
        Me.TxtZ.BackColor = SystemColors.Window
        Me.TxtZ.Location = New Point(180, 1)
        Me.TxtZ.Name = "TxtZ"
        Me.TxtZ.ReadOnly = True
        Me.TxtZ.Size = New Size(65, 23)
        Me.TxtZ.TabIndex = 3
        Me.TxtZ.TabStop = False
        Me.TxtZ.TextAlign = HorizontalAlignment.Right
        Me.ToolTip1.SetToolTip(Me.TxtZ, "Z")
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New Point(251, 5)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New Size(58, 15)
        Me.Label1.TabIndex = 4
        Me.Label1.Text = "L;ΔX;ΔY:"
        '
        'TxtL
        '
        Me.TxtL.BackColor = SystemColors.Window
        Me.TxtL.Location = New Point(313, 1)
        Me.TxtL.Name = "TxtL"
        Me.TxtL.ReadOnly = True
        Me.TxtL.Size = New Size(65, 23)
        Me.TxtL.TabIndex = 5
        Me.TxtL.TabStop = False
        Me.TxtL.TextAlign = HorizontalAlignment.Right
        Me.ToolTip1.SetToolTip(Me.TxtL, "Distanza dal Primo Punto")
        '
        'TxtDX
        '
        Me.TxtDX.BackColor = SystemColors.Window
        Me.TxtDX.Location = New Point(380, 1)
        Me.TxtDX.Name = "TxtDX"
        Me.TxtDX.ReadOnly = True
        Me.TxtDX.Size = New Size(65, 23)
        Me.TxtDX.TabIndex = 6
        Me.TxtDX.TabStop = False
        Me.TxtDX.TextAlign = HorizontalAlignment.Right
        Me.ToolTip1.SetToolTip(Me.TxtDX, "ΔX dal Primo Punto")
        '
        'TxtDY
        '
        Me.TxtDY.BackColor = SystemColors.Window
        Me.TxtDY.Location = New Point(447, 1)
        Me.TxtDY.Name = "TxtDY"
        Me.TxtDY.ReadOnly = True
        Me.TxtDY.Size = New Size(65, 23)
        Me.TxtDY.TabIndex = 7
        Me.TxtDY.TabStop = False
        Me.TxtDY.TextAlign = HorizontalAlignment.Right
        Me.ToolTip1.SetToolTip(Me.TxtDY, "ΔY dal Primo Punto")
        '
        'PicBar
        '
        Me.PicBar.Image = My.Resources.Resources.logo_dramerel_piccolo_col
        Me.PicBar.Location = New Point(3, 3)
        Me.PicBar.Name = "PicBar"
        Me.PicBar.Size = New Size(100, 25)
        Me.PicBar.SizeMode = PictureBoxSizeMode.Zoom
        Me.PicBar.TabIndex = 5
        Me.PicBar.TabStop = False
        '
        'FlowLayoutPanel2
        '
        Me.FlowLayoutPanel2.AutoSize = True
        Me.FlowLayoutPanel2.AutoSizeMode = AutoSizeMode.GrowAndShrink
        Me.FlowLayoutPanel2.Controls.Add(Me.PanelComandi)
        Me.FlowLayoutPanel2.Controls.Add(Me.PanelDraw)
        Me.FlowLayoutPanel2.Controls.Add(Me.PanelEdita)
        Me.FlowLayoutPanel2.Controls.Add(Me.PanelOsnap)
        Me.FlowLayoutPanel2.Controls.Add(Me.PanelOrder)
        Me.FlowLayoutPanel2.Controls.Add(Me.PanelInquiry)
        Me.FlowLayoutPanel2.Dock = DockStyle.Bottom
        Me.FlowLayoutPanel2.Location = New Point(0, 738)
        Me.FlowLayoutPanel2.Name = "FlowLayoutPanel2"
        Me.FlowLayoutPanel2.Size = New Size(1200, 62)
        Me.FlowLayoutPanel2.TabIndex = 2
        '
        'PanelComandi
        '
        Me.PanelComandi.Controls.Add(Me.TxtComando)
        Me.PanelComandi.Controls.Add(Me.LblComando)
        Me.PanelComandi.Location = New Point(3, 3)
        Me.PanelComandi.Name = "PanelComandi"
        Me.PanelComandi.Size = New Size(450, 25)
        Me.PanelComandi.TabIndex = 0
        '
        'TxtComando
        '
        Me.TxtComando.Location = New Point(60, 1)
        Me.TxtComando.Name = "TxtComando"
        Me.TxtComando.Size = New Size(390, 23)
        Me.TxtComando.TabIndex = 1
        Me.ToolTip1.SetToolTip(Me.TxtComando, "Digitare un comando e premere Invio (? = elenco comandi)")
        '
        'LblComando
        '
        Me.LblComando.AutoSize = True
        Me.LblComando.Location = New Point(0, 5)
        Me.LblComando.Name = "LblComando"
        Me.LblComando.Size = New Size(60, 15)
        Me.LblComando.TabIndex = 0
        Me.LblComando.Text = "Comando:"
        '
        'PanelDraw
        '
        Me.PanelDraw.AutoSize = True
        Me.PanelDraw.AutoSizeMode = AutoSizeMode.GrowAndShrink
        Me.PanelDraw.Controls.Add(Me.TSdraw)
        Me.PanelDraw.Location = New Point(3, 3)
        Me.PanelDraw.Name = "PanelDraw"
        Me.PanelDraw.Size = New Size(420, 25)
        Me.PanelDraw.TabIndex = 1
        '
        'TSdraw
        '
        Me.TSdraw.Dock = DockStyle.None
        Me.TSdraw.GripStyle = ToolStripGripStyle.Hidden
        Me.TSdraw.Items.AddRange(New ToolStripItem() {Me.ToolStripLabel5, Me.TSLinea, Me.TSpolilinea, Me.TScurva, Me.TSsuperficie, Me.TScerchio, Me.TSarco, Me.TStesto, Me.TSimmagine, Me.TSquota, Me.ToolStripSeparator4, Me.TScubo, Me.TSsfera, Me.TScilindro, Me.TSpiramide, Me.TScono, Me.TSparallelepipedo, Me.TSPoliedro})
        Me.TSdraw.Location = New Point(0, 0)
        Me.TSdraw.Name = "TSdraw"
        Me.TSdraw.Size = New Size(420, 25)
        Me.TSdraw.TabIndex = 0
        Me.TSdraw.Text = "Comandi Draw"
        '
        'ToolStripLabel5
        '
        Me.ToolStripLabel5.Name = "ToolStripLabel5"
        Me.ToolStripLabel5.Size = New Size(34, 22)
        Me.ToolStripLabel5.Text = "Draw"
        '
        'TSLinea
        '
        Me.TSLinea.DisplayStyle = ToolStripItemDisplayStyle.Image
        Me.TSLinea.Image = My.Resources.Resources.LINEA
        Me.TSLinea.ImageTransparentColor = Color.Magenta
        Me.TSLinea.Name = "TSLinea"
        Me.TSLinea.Size = New Size(23, 22)
        Me.TSLinea.Text = "Linea"
        Me.TSLinea.ToolTipText = "Disegna Linea"
        '
        'TSpolilinea
        '
        Me.TSpolilinea.DisplayStyle = ToolStripItemDisplayStyle.Image
        Me.TSpolilinea.Image = My.Resources.Resources.Polilinea
        Me.TSpolilinea.ImageTransparentColor = Color.Magenta
        Me.TSpolilinea.Name = "TSpolilinea"
        Me.TSpolilinea.Size = New Size(23, 22)
        Me.TSpolilinea.Text = "Polilinea"
        Me.TSpolilinea.ToolTipText = "Disegna Polilinea"
        '
        'TScurva
        '
        Me.TScurva.DisplayStyle = ToolStripItemDisplayStyle.Image
        Me.TScurva.Image = My.Resources.Resources.Elica
        Me.TScurva.ImageTransparentColor = Color.Magenta
        Me.TScurva.Name = "TScurva"
        Me.TScurva.Size = New Size(23, 22)
        Me.TScurva.Text = "Curva"
        Me.TScurva.ToolTipText = "Disegna Curva"
        '
        'TSsuperficie
        '
        Me.TSsuperficie.DisplayStyle = ToolStripItemDisplayStyle.Image
        Me.TSsuperficie.Image = My.Resources.Resources.Faccia
        Me.TSsuperficie.ImageTransparentColor = Color.Magenta
        Me.TSsuperficie.Name = "TSsuperficie"
        Me.TSsuperficie.Size = New Size(23, 22)
        Me.TSsuperficie.Text = "Superficie"
        Me.TSsuperficie.ToolTipText = "Disegna Superficie"
        '
        'TScerchio
        '
        Me.TScerchio.DisplayStyle = ToolStripItemDisplayStyle.Image
        Me.TScerchio.Image = My.Resources.Resources.Cerchio
        Me.TScerchio.ImageTransparentColor = Color.Magenta
        Me.TScerchio.Name = "TScerchio"
        Me.TScerchio.Size = New Size(23, 22)
        Me.TScerchio.Text = "Cerchio"
        Me.TScerchio.ToolTipText = "Disegna Cerchio"
        '
        'TSarco
        '
        Me.TSarco.DisplayStyle = ToolStripItemDisplayStyle.Image
        Me.TSarco.Image = My.Resources.Resources.arco
        Me.TSarco.ImageTransparentColor = Color.Magenta
        Me.TSarco.Name = "TSarco"
        Me.TSarco.Size = New Size(23, 22)
        Me.TSarco.Text = "Arco"
        Me.TSarco.ToolTipText = "Disegna Arco"
        '
        'TStesto
        '
        Me.TStesto.DisplayStyle = ToolStripItemDisplayStyle.Image
        Me.TStesto.Image = My.Resources.Resources.TESTO
        Me.TStesto.ImageTransparentColor = Color.Magenta
        Me.TStesto.Name = "TStesto"
        Me.TStesto.Size = New Size(23, 22)
        Me.TStesto.Text = "Testo"
        Me.TStesto.ToolTipText = "Disegna Testo"
        '
        'TSimmagine
        '
        Me.TSimmagine.DisplayStyle = ToolStripItemDisplayStyle.Image
        Me.TSimmagine.Image = My.Resources.Resources.Paint
        Me.TSimmagine.ImageTransparentColor = Color.Magenta
        Me.TSimmagine.Name = "TSimmagine"
        Me.TSimmagine.Size = New Size(23, 22)
        Me.TSimmagine.Text = "Immagine"
        Me.TSimmagine.ToolTipText = "Disegna Immagine"
        '
        'TSquota
        '
        Me.TSquota.DisplayStyle = ToolStripItemDisplayStyle.Image
        Me.TSquota.Image = My.Resources.Resources.Quota
        Me.TSquota.ImageTransparentColor = Color.Magenta
        Me.TSquota.Name = "TSquota"
        Me.TSquota.Size = New Size(23, 22)
        Me.TSquota.Text = "Quota"
        Me.TSquota.ToolTipText = "Disegna Quota"
        '
        'ToolStripSeparator4
        '
        Me.ToolStripSeparator4.Name = "ToolStripSeparator4"
        Me.ToolStripSeparator4.Size = New Size(6, 25)
        '
        'TScubo
        '
        Me.TScubo.DisplayStyle = ToolStripItemDisplayStyle.Image
        Me.TScubo.Image = My.Resources.Resources.Cubo
        Me.TScubo.ImageTransparentColor = Color.Magenta
        Me.TScubo.Name = "TScubo"
        Me.TScubo.Size = New Size(23, 22)
        Me.TScubo.Text = "Cubo"
        Me.TScubo.ToolTipText = "Disegna Cubo"
        '
        'TSsfera
        '
        Me.TSsfera.DisplayStyle = ToolStripItemDisplayStyle.Image
        Me.TSsfera.Image = My.Resources.Resources.Sfera1
        Me.TSsfera.ImageTransparentColor = Color.Magenta
        Me.TSsfera.Name = "TSsfera"
        Me.TSsfera.Size = New Size(23, 22)
        Me.TSsfera.Text = "Sfera"
        Me.TSsfera.ToolTipText = "Disegna Sfera"
        '
        'TScilindro
        '
        Me.TScilindro.DisplayStyle = ToolStripItemDisplayStyle.Image
        Me.TScilindro.Image = My.Resources.Resources.Cilindro
        Me.TScilindro.ImageTransparentColor = Color.Magenta
        Me.TScilindro.Name = "TScilindro"
        Me.TScilindro.Size = New Size(23, 22)
        Me.TScilindro.Text = "Cilindro"
        Me.TScilindro.ToolTipText = "Disegna Cilindro"
        '
        'TSpiramide
        '
        Me.TSpiramide.DisplayStyle = ToolStripItemDisplayStyle.Image
        Me.TSpiramide.Image = My.Resources.Resources.Piramide
        Me.TSpiramide.ImageTransparentColor = Color.Magenta
        Me.TSpiramide.Name = "TSpiramide"
        Me.TSpiramide.Size = New Size(23, 22)
        Me.TSpiramide.Text = "Piramide"
        Me.TSpiramide.ToolTipText = "Disegna Piramide"
        '
        'TScono
        '
        Me.TScono.DisplayStyle = ToolStripItemDisplayStyle.Image
        Me.TScono.Image = My.Resources.Resources.Cono
        Me.TScono.ImageTransparentColor = Color.Magenta
        Me.TScono.Name = "TScono"
        Me.TScono.Size = New Size(23, 22)
        Me.TScono.Text = "Cono"
        Me.TScono.ToolTipText = "Disegna Cono"
        '
        'TSparallelepipedo
        '
        Me.TSparallelepipedo.DisplayStyle = ToolStripItemDisplayStyle.Image
        Me.TSparallelepipedo.Image = My.Resources.Resources.Parallelepipedo
        Me.TSparallelepipedo.ImageTransparentColor = Color.Magenta
        Me.TSparallelepipedo.Name = "TSparallelepipedo"
        Me.TSparallelepipedo.Size = New Size(23, 22)
        Me.TSparallelepipedo.Text = "Parallelepipedo"
        Me.TSparallelepipedo.ToolTipText = "Disegna Parallelepipedo"
        '
        'TSPoliedro
        '
        Me.TSPoliedro.DisplayStyle = ToolStripItemDisplayStyle.Image
        Me.TSPoliedro.Image = My.Resources.Resources.Poliedro
        Me.TSPoliedro.ImageTransparentColor = Color.Magenta
        Me.TSPoliedro.Name = "TSPoliedro"
        Me.TSPoliedro.Size = New Size(23, 22)
        Me.TSPoliedro.Text = "Poliedro"
        Me.TSPoliedro.ToolTipText = "Disegna Poliedro"
        '
        'PanelEdita
        '
        Me.PanelEdita.AutoSize = True
        Me.PanelEdita.AutoSizeMode = AutoSizeMode.GrowAndShrink
        Me.PanelEdita.Controls.Add(Me.TSedita)
        Me.PanelEdita.Location = New Point(3, 3)
        Me.PanelEdita.Name = "PanelEdita"
        Me.PanelEdita.Size = New Size(435, 25)
        Me.PanelEdita.TabIndex = 2
        '
        'TSedita
        '
        Me.TSedita.Dock = DockStyle.None
        Me.TSedita.GripStyle = ToolStripGripStyle.Hidden
        Me.TSedita.Items.AddRange(New ToolStripItem() {Me.ToolStripLabel4, Me.TSundo, Me.TSredo, Me.TSsposta, Me.TScopia, Me.TScancella, Me.TSruota, Me.TSspecchio, Me.TSstira, Me.TSscala, Me.TSestendi, Me.TStaglia, Me.TSestrudi, Me.TSesplodi, Me.TSoggettoComposto, Me.TScopiaAppunti, Me.TSincollaAppunti, Me.TSproprieta})
        Me.TSedita.Location = New Point(0, 0)
        Me.TSedita.Name = "TSedita"
        Me.TSedita.Size = New Size(435, 25)
        Me.TSedita.TabIndex = 0
        Me.TSedita.Text = "Edita"
        '
        'ToolStripLabel4
        '
        Me.ToolStripLabel4.Name = "ToolStripLabel4"
        Me.ToolStripLabel4.Size = New Size(32, 22)
        Me.ToolStripLabel4.Text = "Edita"
        '
        'TSundo
        '
        Me.TSundo.DisplayStyle = ToolStripItemDisplayStyle.Image
        Me.TSundo.Image = My.Resources.Resources.Annulla
        Me.TSundo.ImageTransparentColor = Color.Magenta
        Me.TSundo.Name = "TSundo"
        Me.TSundo.Size = New Size(23, 22)
        Me.TSundo.Text = "Annulla"
        Me.TSundo.ToolTipText = "Annulla [Ctrl+Z]"
        '
        'TSredo
        '
        Me.TSredo.DisplayStyle = ToolStripItemDisplayStyle.Image
        Me.TSredo.Image = My.Resources.Resources.Redo
        Me.TSredo.ImageTransparentColor = Color.Magenta
        Me.TSredo.Name = "TSredo"
        Me.TSredo.Size = New Size(23, 22)
        Me.TSredo.Text = "Ripeti"
        Me.TSredo.ToolTipText = "Ripeti [Ctrl+Y]"
        '
        'TSsposta
        '
        Me.TSsposta.DisplayStyle = ToolStripItemDisplayStyle.Image
        Me.TSsposta.Image = My.Resources.Resources.sposta
        Me.TSsposta.ImageTransparentColor = Color.Magenta
        Me.TSsposta.Name = "TSsposta"
        Me.TSsposta.Size = New Size(23, 22)
        Me.TSsposta.Text = "Sposta"
        Me.TSsposta.ToolTipText = "Sposta"
        '
        'TScopia
        '
        Me.TScopia.DisplayStyle = ToolStripItemDisplayStyle.Image
        Me.TScopia.Image = My.Resources.Resources.copia
        Me.TScopia.ImageTransparentColor = Color.Magenta
        Me.TScopia.Name = "TScopia"
        Me.TScopia.Size = New Size(23, 22)
        Me.TScopia.Text = "Copia"
        Me.TScopia.ToolTipText = "Copia"
        '
        'TScancella
        '
        Me.TScancella.DisplayStyle = ToolStripItemDisplayStyle.Image
        Me.TScancella.Image = My.Resources.Resources.CANCELLA
        Me.TScancella.ImageTransparentColor = Color.Magenta
        Me.TScancella.Name = "TScancella"
        Me.TScancella.Size = New Size(23, 22)
        Me.TScancella.Text = "Cancella"
        Me.TScancella.ToolTipText = "Cancella"
        '
        'TSruota
        '
        Me.TSruota.DisplayStyle = ToolStripItemDisplayStyle.Image
        Me.TSruota.Image = My.Resources.Resources.ruota
        Me.TSruota.ImageTransparentColor = Color.Magenta
        Me.TSruota.Name = "TSruota"
        Me.TSruota.Size = New Size(23, 22)
        Me.TSruota.Text = "Ruota"
        Me.TSruota.ToolTipText = "Ruota"
        '
        'TSspecchio
        '
        Me.TSspecchio.DisplayStyle = ToolStripItemDisplayStyle.Image
        Me.TSspecchio.Image = My.Resources.Resources.specchio
        Me.TSspecchio.ImageTransparentColor = Color.Magenta
        Me.TSspecchio.Name = "TSspecchio"
        Me.TSspecchio.Size = New Size(23, 22)
        Me.TSspecchio.Text = "Specchio"
        Me.TSspecchio.ToolTipText = "Specchio"
        '
        'TSstira
        '
        Me.TSstira.DisplayStyle = ToolStripItemDisplayStyle.Image
        Me.TSstira.Image = My.Resources.Resources.stira
        Me.TSstira.ImageTransparentColor = Color.Magenta
        Me.TSstira.Name = "TSstira"
        Me.TSstira.Size = New Size(23, 22)
        Me.TSstira.Text = "Stira"
        Me.TSstira.ToolTipText = "Stira"
        '
        'TSscala
        '
        Me.TSscala.DisplayStyle = ToolStripItemDisplayStyle.Image
        Me.TSscala.Image = My.Resources.Resources.Scala
        Me.TSscala.ImageTransparentColor = Color.Magenta
        Me.TSscala.Name = "TSscala"
        Me.TSscala.Size = New Size(23, 22)
        Me.TSscala.Text = "Scala"
        Me.TSscala.ToolTipText = "Scala"
        '
        'TSestendi
        '
        Me.TSestendi.DisplayStyle = ToolStripItemDisplayStyle.Image
        Me.TSestendi.Image = My.Resources.Resources.Estendi
        Me.TSestendi.ImageTransparentColor = Color.Magenta
        Me.TSestendi.Name = "TSestendi"
        Me.TSestendi.Size = New Size(23, 22)
        Me.TSestendi.Text = "Estendi"
        Me.TSestendi.ToolTipText = "Estendi"
        '
        'TStaglia
        '
        Me.TStaglia.DisplayStyle = ToolStripItemDisplayStyle.Image
        Me.TStaglia.Image = My.Resources.Resources.Taglia
        Me.TStaglia.ImageTransparentColor = Color.Magenta
        Me.TStaglia.Name = "TStaglia"
        Me.TStaglia.Size = New Size(23, 22)
        Me.TStaglia.Text = "Taglia"
        Me.TStaglia.ToolTipText = "Taglia"
        '
        'TSestrudi
        '
        Me.TSestrudi.DisplayStyle = ToolStripItemDisplayStyle.Image
        Me.TSestrudi.Image = My.Resources.Resources.Estrudi
        Me.TSestrudi.ImageTransparentColor = Color.Magenta
        Me.TSestrudi.Name = "TSestrudi"
        Me.TSestrudi.Size = New Size(23, 22)
        Me.TSestrudi.Text = "Estrudi"
        Me.TSestrudi.ToolTipText = "Estrudi"
        '
        'TSesplodi
        '
        Me.TSesplodi.DisplayStyle = ToolStripItemDisplayStyle.Image
        Me.TSesplodi.Image = My.Resources.Resources.esplodi
        Me.TSesplodi.ImageTransparentColor = Color.Magenta
        Me.TSesplodi.Name = "TSesplodi"
        Me.TSesplodi.Size = New Size(23, 22)
        Me.TSesplodi.Text = "Esplodi"
        Me.TSesplodi.ToolTipText = "Esplodi"
        '
        'TSoggettoComposto
        '
        Me.TSoggettoComposto.DisplayStyle = ToolStripItemDisplayStyle.Image
        Me.TSoggettoComposto.Image = My.Resources.Resources.CAD
        Me.TSoggettoComposto.ImageTransparentColor = Color.Magenta
        Me.TSoggettoComposto.Name = "TSoggettoComposto"
        Me.TSoggettoComposto.Size = New Size(23, 22)
        Me.TSoggettoComposto.Text = "Oggetto Composto"
        Me.TSoggettoComposto.ToolTipText = "Crea Oggetto Composto"
        '
        'TScopiaAppunti
        '
        Me.TScopiaAppunti.DisplayStyle = ToolStripItemDisplayStyle.Image
        Me.TScopiaAppunti.Image = My.Resources.Resources.CopiaAppunti
        Me.TScopiaAppunti.ImageTransparentColor = Color.Magenta
        Me.TScopiaAppunti.Name = "TScopiaAppunti"
        Me.TScopiaAppunti.Size = New Size(23, 22)
        Me.TScopiaAppunti.Text = "Copia Negli Appunti"
        Me.TScopiaAppunti.ToolTipText = "Copia Negli Appunti"
        '
        'TSincollaAppunti
        '
        Me.TSincollaAppunti.DisplayStyle = ToolStripItemDisplayStyle.Image
        Me.TSincollaAppunti.Image = My.Resources.Resources.IncollaAppunti
        Me.TSincollaAppunti.ImageTransparentColor = Color.Magenta
        Me.TSincollaAppunti.Name = "TSincollaAppunti"
        Me.TSincollaAppunti.Size = New Size(23, 22)
        Me.TSincollaAppunti.Text = "Incolla Dagli Appunti"
        Me.TSincollaAppunti.ToolTipText = "Incolla Dagli Appunti"
        '
        'TSproprieta
        '
        Me.TSproprieta.DisplayStyle = ToolStripItemDisplayStyle.Image
        Me.TSproprieta.Image = My.Resources.Resources.Proprieta
        Me.TSproprieta.ImageTransparentColor = Color.Magenta
        Me.TSproprieta.Name = "TSproprieta"
        Me.TSproprieta.Size = New Size(23, 22)
        Me.TSproprieta.Text = "Proprietà"
        Me.TSproprieta.ToolTipText = "Proprietà"
        '
        'PanelOsnap
        '
        Me.PanelOsnap.AutoSize = True
        Me.PanelOsnap.AutoSizeMode = AutoSizeMode.GrowAndShrink
        Me.PanelOsnap.Controls.Add(Me.TSosnap)
        Me.PanelOsnap.Location = New Point(3, 3)
        Me.PanelOsnap.Name = "PanelOsnap"
        Me.PanelOsnap.Size = New Size(150, 25)
        Me.PanelOsnap.TabIndex = 3
        '
        'TSosnap
        '
        Me.TSosnap.Dock = DockStyle.None
        Me.TSosnap.GripStyle = ToolStripGripStyle.Hidden
        Me.TSosnap.Items.AddRange(New ToolStripItem() {Me.ToolStripLabel7, Me.TSosnapEnd, Me.TSosnapMid, Me.TSosnapCenter, Me.TSosnapInters})
        Me.TSosnap.Location = New Point(0, 0)
        Me.TSosnap.Name = "TSosnap"
        Me.TSosnap.Size = New Size(150, 25)
        Me.TSosnap.TabIndex = 0
        Me.TSosnap.Text = "Snap To"
        '
        'ToolStripLabel7
        '
        Me.ToolStripLabel7.Name = "ToolStripLabel7"
        Me.ToolStripLabel7.Size = New Size(46, 22)
        Me.ToolStripLabel7.Text = "Snap To"
        '
        'TSosnapEnd
        '
        Me.TSosnapEnd.CheckOnClick = True
        Me.TSosnapEnd.DisplayStyle = ToolStripItemDisplayStyle.Image
        Me.TSosnapEnd.Image = My.Resources.Resources.SnapEnd
        Me.TSosnapEnd.ImageTransparentColor = Color.Magenta
        Me.TSosnapEnd.Name = "TSosnapEnd"
        Me.TSosnapEnd.Size = New Size(23, 22)
        Me.TSosnapEnd.Text = "Snap Fine"
        Me.TSosnapEnd.ToolTipText = "Snap Punto Finale"
        '
        'TSosnapMid
        '
        Me.TSosnapMid.CheckOnClick = True
        Me.TSosnapMid.DisplayStyle = ToolStripItemDisplayStyle.Image
        Me.TSosnapMid.Image = My.Resources.Resources.SnapMid
        Me.TSosnapMid.ImageTransparentColor = Color.Magenta
        Me.TSosnapMid.Name = "TSosnapMid"
        Me.TSosnapMid.Size = New Size(23, 22)
        Me.TSosnapMid.Text = "Snap Medio"
        Me.TSosnapMid.ToolTipText = "Snap Punto Medio"
        '
        'TSosnapCenter
        '
        Me.TSosnapCenter.CheckOnClick = True
        Me.TSosnapCenter.DisplayStyle = ToolStripItemDisplayStyle.Image
        Me.TSosnapCenter.Image = My.Resources.Resources.SnapCenter
        Me.TSosnapCenter.ImageTransparentColor = Color.Magenta
        Me.TSosnapCenter.Name = "TSosnapCenter"
        Me.TSosnapCenter.Size = New Size(23, 22)
        Me.TSosnapCenter.Text = "Snap Centro"
        Me.TSosnapCenter.ToolTipText = "Snap Centro"
        '
        'TSosnapInters
        '
        Me.TSosnapInters.CheckOnClick = True
        Me.TSosnapInters.DisplayStyle = ToolStripItemDisplayStyle.Image
        Me.TSosnapInters.Image = My.Resources.Resources.SnapInters
        Me.TSosnapInters.ImageTransparentColor = Color.Magenta
        Me.TSosnapInters.Name = "TSosnapInters"
        Me.TSosnapInters.Size = New Size(23, 22)
        Me.TSosnapInters.Text = "Snap Intersezione"
        Me.TSosnapInters.ToolTipText = "Snap Intersezione"
        '
        'PanelOrder
        '
        Me.PanelOrder.AutoSize = True
        Me.PanelOrder.AutoSizeMode = AutoSizeMode.GrowAndShrink
        Me.PanelOrder.Controls.Add(Me.TSorder)
        Me.PanelOrder.Location = New Point(3, 3)
        Me.PanelOrder.Name = "PanelOrder"
        Me.PanelOrder.Size = New Size(165, 25)
        Me.PanelOrder.TabIndex = 4
        '
        'TSorder
        '
        Me.TSorder.Dock = DockStyle.None
        Me.TSorder.GripStyle = ToolStripGripStyle.Hidden
        Me.TSorder.Items.AddRange(New ToolStripItem() {Me.ToolStripLabel3, Me.TSavanti, Me.TSindietro, Me.TSprimopiano, Me.TSsecondopiano, Me.TSallPiano0})
        Me.TSorder.Location = New Point(0, 0)
        Me.TSorder.Name = "TSorder"
        Me.TSorder.Size = New Size(165, 25)
        Me.TSorder.TabIndex = 0
        Me.TSorder.Text = "zOrder"
        '
        'ToolStripLabel3
        '
        Me.ToolStripLabel3.Name = "ToolStripLabel3"
        Me.ToolStripLabel3.Size = New Size(44, 22)
        Me.ToolStripLabel3.Text = "zOrder"
        '
        'TSavanti
        '
        Me.TSavanti.DisplayStyle = ToolStripItemDisplayStyle.Image
        Me.TSavanti.Image = My.Resources.Resources.PortaAvanti
        Me.TSavanti.ImageTransparentColor = Color.Magenta
        Me.TSavanti.Name = "TSavanti"
        Me.TSavanti.Size = New Size(23, 22)
        Me.TSavanti.Text = "Porta Avanti"
        Me.TSavanti.ToolTipText = "Porta Avanti"
        '
        'TSindietro
        '
        Me.TSindietro.DisplayStyle = ToolStripItemDisplayStyle.Image
        Me.TSindietro.Image = My.Resources.Resources.PortaIndietro
        Me.TSindietro.ImageTransparentColor = Color.Magenta
        Me.TSindietro.Name = "TSindietro"
        Me.TSindietro.Size = New Size(23, 22)
        Me.TSindietro.Text = "Porta Indietro"
        Me.TSindietro.ToolTipText = "Porta Indietro"
        '
        'TSprimopiano
        '
        Me.TSprimopiano.DisplayStyle = ToolStripItemDisplayStyle.Image
        Me.TSprimopiano.Image = My.Resources.Resources.PortaPrimoPiano
        Me.TSprimopiano.ImageTransparentColor = Color.Magenta
        Me.TSprimopiano.Name = "TSprimopiano"
        Me.TSprimopiano.Size = New Size(23, 22)
        Me.TSprimopiano.Text = "Porta in Primo Piano"
        Me.TSprimopiano.ToolTipText = "Porta in Primo Piano"
        '
        'TSsecondopiano
        '
        Me.TSsecondopiano.DisplayStyle = ToolStripItemDisplayStyle.Image
        Me.TSsecondopiano.Image = My.Resources.Resources.PortaUltimoPiano
        Me.TSsecondopiano.ImageTransparentColor = Color.Magenta
        Me.TSsecondopiano.Name = "TSsecondopiano"
        Me.TSsecondopiano.Size = New Size(23, 22)
        Me.TSsecondopiano.Text = "Porta in Secondo Piano"
        Me.TSsecondopiano.ToolTipText = "Porta in Secondo Piano"
        '
        'TSallPiano0
        '
        Me.TSallPiano0.DisplayStyle = ToolStripItemDisplayStyle.Image
        Me.TSallPiano0.Image = My.Resources.Resources.PortaPiano0
        Me.TSallPiano0.ImageTransparentColor = Color.Magenta
        Me.TSallPiano0.Name = "TSallPiano0"
        Me.TSallPiano0.Size = New Size(23, 22)
        Me.TSallPiano0.Text = "Porta a Piano 0"
        Me.TSallPiano0.ToolTipText = "Porta a Piano 0"
        '
        'PanelInquiry
        '
        Me.PanelInquiry.AutoSize = True
        Me.PanelInquiry.AutoSizeMode = AutoSizeMode.GrowAndShrink
        Me.PanelInquiry.Controls.Add(Me.TSinquiry)
        Me.PanelInquiry.Location = New Point(3, 3)
        Me.PanelInquiry.Name = "PanelInquiry"
        Me.PanelInquiry.Size = New Size(95, 25)
        Me.PanelInquiry.TabIndex = 5
        '
        'TSinquiry
        '
        Me.TSinquiry.Dock = DockStyle.None
        Me.TSinquiry.GripStyle = ToolStripGripStyle.Hidden
        Me.TSinquiry.Items.AddRange(New ToolStripItem() {Me.TSinfo, Me.TSdistAng, Me.TSshowInters, Me.TSobjPiano0})
        Me.TSinquiry.Location = New Point(0, 0)
        Me.TSinquiry.Name = "TSinquiry"
        Me.TSinquiry.Size = New Size(95, 25)
        Me.TSinquiry.TabIndex = 0
        Me.TSinquiry.Text = "Info"
        '
        'TSinfo
        '
        Me.TSinfo.DisplayStyle = ToolStripItemDisplayStyle.Image
        Me.TSinfo.Image = My.Resources.Resources.Informa
        Me.TSinfo.ImageTransparentColor = Color.Magenta
        Me.TSinfo.Name = "TSinfo"
        Me.TSinfo.Size = New Size(23, 22)
        Me.TSinfo.Text = "Info Oggetti"
        Me.TSinfo.ToolTipText = "Info Oggetti"
        '
        'TSdistAng
        '
        Me.TSdistAng.DisplayStyle = ToolStripItemDisplayStyle.Image
        Me.TSdistAng.Image = My.Resources.Resources.distanza
        Me.TSdistAng.ImageTransparentColor = Color.Magenta
        Me.TSdistAng.Name = "TSdistAng"
        Me.TSdistAng.Size = New Size(23, 22)
        Me.TSdistAng.Text = "Distanza/Angolo"
        Me.TSdistAng.ToolTipText = "Distanza/Angolo"
        '
        'TSshowInters
        '
        Me.TSshowInters.DisplayStyle = ToolStripItemDisplayStyle.Image
        Me.TSshowInters.Image = My.Resources.Resources.IntersezioneSmall
        Me.TSshowInters.ImageTransparentColor = Color.Magenta
        Me.TSshowInters.Name = "TSshowInters"
        Me.TSshowInters.Size = New Size(23, 22)
        Me.TSshowInters.Text = "Mostra Intersezioni"
        Me.TSshowInters.ToolTipText = "Mostra Intersezioni"
        '
        'TSobjPiano0
        '
        Me.TSobjPiano0.DisplayStyle = ToolStripItemDisplayStyle.Image
        Me.TSobjPiano0.Image = My.Resources.Resources.PortaPiano0
        Me.TSobjPiano0.ImageTransparentColor = Color.Magenta
        Me.TSobjPiano0.Name = "TSobjPiano0"
        Me.TSobjPiano0.Size = New Size(23, 22)
        Me.TSobjPiano0.Text = "Oggetti a Piano 0"
        Me.TSobjPiano0.ToolTipText = "Oggetti a Piano 0"
        '
        'SplitContainer1
        '
        Me.SplitContainer1.Dock = DockStyle.Fill
        Me.SplitContainer1.Location = New Point(0, 64)
        Me.SplitContainer1.Name = "SplitContainer1"
        '
        'SplitContainer1.Panel1
        '
        Me.SplitContainer1.Panel1.Controls.Add(Me.PanelImmagine)
        Me.SplitContainer1.Panel1.Controls.Add(Me.ListViewEditNodo)
        Me.SplitContainer1.Panel1.Controls.Add(Me.NumericUpDownEditNodo)
        Me.SplitContainer1.Panel1.Controls.Add(Me.ComboBoxEditNodo)
        Me.SplitContainer1.Panel1.Controls.Add(Me.TextBoxEditNodo)
        Me.SplitContainer1.Panel1.Controls.Add(Me.btnAnteprimaOggetto)
        Me.SplitContainer1.Panel1.Controls.Add(Me.BtnPropr)
        Me.SplitContainer1.Panel1.Controls.Add(Me.ComboBoxOggettiSel)
        Me.SplitContainer1.Panel1.Controls.Add(Me.TreeViewProprieta)
        Me.SplitContainer1.Panel1MinSize = 0
        '
        'SplitContainer1.Panel2
        '
        Me.SplitContainer1.Panel2.Controls.Add(Me.SplitContainer2)
        Me.SplitContainer1.Size = New Size(1200, 674)
        Me.SplitContainer1.SplitterDistance = 200
        Me.SplitContainer1.TabIndex = 1
        '
        'PanelImmagine
        '
        Me.PanelImmagine.BackColor = Color.White
        Me.PanelImmagine.BorderStyle = BorderStyle.FixedSingle
        Me.PanelImmagine.Controls.Add(Me.CmbImageLayout)
        Me.PanelImmagine.Controls.Add(Me.Label16)
        Me.PanelImmagine.Controls.Add(Me.TxtAlfaImg)
        Me.PanelImmagine.Controls.Add(Me.Label3)
        Me.PanelImmagine.Controls.Add(Me.Label19)
        Me.PanelImmagine.Controls.Add(Me.TxtScalaYImg)
        Me.PanelImmagine.Controls.Add(Me.Label20)
        Me.PanelImmagine.Controls.Add(Me.TxtScalaXImg)
        Me.PanelImmagine.Controls.Add(Me.Label21)
        Me.PanelImmagine.Controls.Add(Me.Button6)
        Me.PanelImmagine.Controls.Add(Me.TxtFileImmagine)
        Me.PanelImmagine.Location = New Point(0, 120)
        Me.PanelImmagine.Name = "PanelImmagine"
        Me.PanelImmagine.Size = New Size(198, 156)
        Me.PanelImmagine.TabIndex = 8
        Me.PanelImmagine.Visible = False
        '
        'CmbImageLayout
        '
        Me.CmbImageLayout.DropDownStyle = ComboBoxStyle.DropDownList
        Me.CmbImageLayout.FormattingEnabled = True
        Me.CmbImageLayout.Items.AddRange(New Object() {"Nessuna", "Ripeti", "Ripeti Specchiando", "Stira"})
        Me.CmbImageLayout.Location = New Point(94, 126)
        Me.CmbImageLayout.Name = "CmbImageLayout"
        Me.CmbImageLayout.Size = New Size(98, 23)
        Me.CmbImageLayout.TabIndex = 5
        '
        'Label16
        '
        Me.Label16.AutoSize = True
        Me.Label16.Location = New Point(3, 130)
        Me.Label16.Name = "Label16"
        Me.Label16.Size = New Size(78, 15)
        Me.Label16.TabIndex = 11
        Me.Label16.Text = "Image Layout"
        '
        'TxtAlfaImg
        '
        Me.TxtAlfaImg.BorderStyle = BorderStyle.FixedSingle
        Me.TxtAlfaImg.Location = New Point(132, 100)
        Me.TxtAlfaImg.Name = "TxtAlfaImg"
        Me.TxtAlfaImg.Size = New Size(60, 23)
        Me.TxtAlfaImg.TabIndex = 4
        Me.TxtAlfaImg.TextAlign = HorizontalAlignment.Center
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New Point(3, 104)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New Size(53, 15)
        Me.Label3.TabIndex = 10
        Me.Label3.Text = "a° Trama"
        '
        'Label19
        '
        Me.Label19.AutoSize = True
        Me.Label19.Location = New Point(3, 6)
        Me.Label19.Name = "Label19"
        Me.Label19.Size = New Size(81, 15)
        Me.Label19.TabIndex = 6
        Me.Label19.Text = "File Immagine"
        '
        'TxtScalaYImg
        '
        Me.TxtScalaYImg.BorderStyle = BorderStyle.FixedSingle
        Me.TxtScalaYImg.Location = New Point(132, 76)
        Me.TxtScalaYImg.Name = "TxtScalaYImg"
        Me.TxtScalaYImg.Size = New Size(60, 23)
        Me.TxtScalaYImg.TabIndex = 3
        Me.TxtScalaYImg.TextAlign = HorizontalAlignment.Center
        '
        'Label20
        '
        Me.Label20.AutoSize = True
        Me.Label20.Location = New Point(3, 80)
        Me.Label20.Name = "Label20"
        Me.Label20.Size = New Size(81, 15)
        Me.Label20.TabIndex = 9
        Me.Label20.Text = "Scala Verticale"
        '
        'TxtScalaXImg
        '
        Me.TxtScalaXImg.BorderStyle = BorderStyle.FixedSingle
        Me.TxtScalaXImg.Location = New Point(132, 52)
        Me.TxtScalaXImg.Name = "TxtScalaXImg"
        Me.TxtScalaXImg.Size = New Size(60, 23)
        Me.TxtScalaXImg.TabIndex = 2
        Me.TxtScalaXImg.TextAlign = HorizontalAlignment.Center
        '
        'Label21
        '
        Me.Label21.AutoSize = True
        Me.Label21.Location = New Point(3, 56)
        Me.Label21.Name = "Label21"
        Me.Label21.Size = New Size(96, 15)
        Me.Label21.TabIndex = 8
        Me.Label21.Text = "Scala Orizzontale"
        '
        'Button6
        '
        Me.Button6.BackgroundImage = My.Resources.Resources.Apri
        Me.Button6.BackgroundImageLayout = ImageLayout.Zoom
        Me.Button6.FlatAppearance.BorderSize = 0
        Me.Button6.FlatStyle = FlatStyle.Flat
        Me.Button6.Location = New Point(169, 2)
        Me.Button6.Name = "Button6"
        Me.Button6.Size = New Size(23, 23)
        Me.Button6.TabIndex = 0
        Me.Button6.UseVisualStyleBackColor = True
        '
        'TxtFileImmagine
        '
        Me.TxtFileImmagine.BackColor = Color.WhiteSmoke
        Me.TxtFileImmagine.BorderStyle = BorderStyle.FixedSingle
        Me.TxtFileImmagine.Location = New Point(3, 27)
        Me.TxtFileImmagine.Name = "TxtFileImmagine"
        Me.TxtFileImmagine.ReadOnly = True
        Me.TxtFileImmagine.Size = New Size(189, 23)
        Me.TxtFileImmagine.TabIndex = 1
        '
        'ListViewEditNodo
        '
        Me.ListViewEditNodo.Columns.AddRange(New ColumnHeader() {Me.ColumnHeader1})
        Me.ListViewEditNodo.FullRowSelect = True
        Me.ListViewEditNodo.HeaderStyle = ColumnHeaderStyle.None
        Me.ListViewEditNodo.HideSelection = False
        Me.ListViewEditNodo.Location = New Point(40, 120)
        Me.ListViewEditNodo.MultiSelect = False
        Me.ListViewEditNodo.Name = "ListViewEditNodo"
        Me.ListViewEditNodo.Size = New Size(150, 160)
        Me.ListViewEditNodo.TabIndex = 7
        Me.ListViewEditNodo.UseCompatibleStateImageBehavior = False
        Me.ListViewEditNodo.View = View.Details
        Me.ListViewEditNodo.Visible = False
        '
        'ColumnHeader1
        '
        Me.ColumnHeader1.Width = 125
        '
        'NumericUpDownEditNodo
        '
        Me.NumericUpDownEditNodo.Location = New Point(120, 120)
        Me.NumericUpDownEditNodo.Name = "NumericUpDownEditNodo"
        Me.NumericUpDownEditNodo.Size = New Size(70, 23)
        Me.NumericUpDownEditNodo.TabIndex = 6
        Me.NumericUpDownEditNodo.Visible = False
        '
        'ComboBoxEditNodo
        '
        Me.ComboBoxEditNodo.DropDownStyle = ComboBoxStyle.DropDownList
        Me.ComboBoxEditNodo.FormattingEnabled = True
        Me.ComboBoxEditNodo.Location = New Point(60, 120)
        Me.ComboBoxEditNodo.Name = "ComboBoxEditNodo"
        Me.ComboBoxEditNodo.Size = New Size(130, 23)
        Me.ComboBoxEditNodo.TabIndex = 5
        Me.ComboBoxEditNodo.Visible = False
        '
        'TextBoxEditNodo
        '
        Me.TextBoxEditNodo.BorderStyle = BorderStyle.FixedSingle
        Me.TextBoxEditNodo.Location = New Point(60, 120)
        Me.TextBoxEditNodo.Name = "TextBoxEditNodo"
        Me.TextBoxEditNodo.Size = New Size(130, 23)
        Me.TextBoxEditNodo.TabIndex = 4
        Me.TextBoxEditNodo.Visible = False
        '
        'btnAnteprimaOggetto
        '
        Me.btnAnteprimaOggetto.BackColor = Color.SkyBlue
        Me.btnAnteprimaOggetto.Location = New Point(10, 300)
        Me.btnAnteprimaOggetto.Name = "btnAnteprimaOggetto"
        Me.btnAnteprimaOggetto.Size = New Size(180, 25)
        Me.btnAnteprimaOggetto.TabIndex = 3
        Me.btnAnteprimaOggetto.Text = "Apri Scheda"
        Me.btnAnteprimaOggetto.UseVisualStyleBackColor = False
        Me.btnAnteprimaOggetto.Visible = False
        '
        'BtnPropr
        '
        Me.BtnPropr.Anchor = CType((AnchorStyles.Top Or AnchorStyles.Right), AnchorStyles)
        Me.BtnPropr.Location = New Point(175, 1)
        Me.BtnPropr.Name = "BtnPropr"
        Me.BtnPropr.Size = New Size(23, 25)
        Me.BtnPropr.TabIndex = 1
        Me.BtnPropr.Text = "<"
        Me.ToolTip1.SetToolTip(Me.BtnPropr, "Nascondi Barra Proprietà")
        Me.BtnPropr.UseVisualStyleBackColor = True
        '
        'ComboBoxOggettiSel
        '
        Me.ComboBoxOggettiSel.Anchor = CType(((AnchorStyles.Top Or AnchorStyles.Left) Or AnchorStyles.Right), AnchorStyles)
        Me.ComboBoxOggettiSel.DropDownStyle = ComboBoxStyle.DropDownList
        Me.ComboBoxOggettiSel.FormattingEnabled = True
        Me.ComboBoxOggettiSel.Items.AddRange(New Object() {"Nessuno"})
        Me.ComboBoxOggettiSel.Location = New Point(0, 2)
        Me.ComboBoxOggettiSel.Name = "ComboBoxOggettiSel"
        Me.ComboBoxOggettiSel.Size = New Size(173, 23)
        Me.ComboBoxOggettiSel.TabIndex = 0
        '
        'TreeViewProprieta
        '
        Me.TreeViewProprieta.Anchor = CType((((AnchorStyles.Top Or AnchorStyles.Bottom) Or AnchorStyles.Left) Or AnchorStyles.Right), AnchorStyles)
        Me.TreeViewProprieta.HideSelection = False
        Me.TreeViewProprieta.Location = New Point(0, 28)
        Me.TreeViewProprieta.Name = "TreeViewProprieta"
        Me.TreeViewProprieta.Size = New Size(200, 646)
        Me.TreeViewProprieta.TabIndex = 2
        '
        'SplitContainer2
        '
        Me.SplitContainer2.Dock = DockStyle.Fill
        Me.SplitContainer2.Location = New Point(0, 0)
        Me.SplitContainer2.Name = "SplitContainer2"
        Me.SplitContainer2.Orientation = Orientation.Horizontal
        '
        'SplitContainer2.Panel1
        '
        Me.SplitContainer2.Panel1.Controls.Add(Me.Panel2)
        '
        'SplitContainer2.Panel2
        '
        Me.SplitContainer2.Panel2.Controls.Add(Me.PanelComandiStoria)
        Me.SplitContainer2.Panel2MinSize = 0
        Me.SplitContainer2.Size = New Size(996, 674)
        Me.SplitContainer2.SplitterDistance = 540
        Me.SplitContainer2.TabIndex = 0
        '
        'Panel2
        '
        Me.Panel2.Controls.Add(Me.TSImpostazioni)
        Me.Panel2.Controls.Add(Me.PictureBox1)
        Me.Panel2.Controls.Add(Me.VScrollBarVert)
        Me.Panel2.Controls.Add(Me.PanelBarraScorrOriz)
        Me.Panel2.Dock = DockStyle.Fill
        Me.Panel2.Location = New Point(0, 0)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New Size(996, 540)
        Me.Panel2.TabIndex = 0
        '
        'TSImpostazioni
        '
        Me.TSImpostazioni.Dock = DockStyle.None
        Me.TSImpostazioni.GripStyle = ToolStripGripStyle.Hidden
        Me.TSImpostazioni.Items.AddRange(New ToolStripItem() {Me.ToolStripDropDownButton1})
        Me.TSImpostazioni.Location = New Point(945, 1)
        Me.TSImpostazioni.Name = "TSImpostazioni"
        Me.TSImpostazioni.Size = New Size(32, 25)
        Me.TSImpostazioni.TabIndex = 3
        Me.TSImpostazioni.Text = "Impostazioni"
        '
        'ToolStripDropDownButton1
        '
        Me.ToolStripDropDownButton1.DisplayStyle = ToolStripItemDisplayStyle.Image
        Me.ToolStripDropDownButton1.DropDownItems.AddRange(New ToolStripItem() {Me.EntityToolStripMenuItem, Me.HelpToolStripMenuItem, Me.InfoToolStripMenuItem, Me.ControllaAggiornamentiToolStripMenuItem, Me.AttivaSoftwareToolStripMenuItem})
        Me.ToolStripDropDownButton1.Image = My.Resources.Resources.Impostazioni
        Me.ToolStripDropDownButton1.ImageTransparentColor = Color.Magenta
        Me.ToolStripDropDownButton1.Name = "ToolStripDropDownButton1"
        Me.ToolStripDropDownButton1.Size = New Size(29, 22)
        Me.ToolStripDropDownButton1.Text = "Impostazioni"
        Me.ToolStripDropDownButton1.ToolTipText = "Impostazioni"
        '
        'EntityToolStripMenuItem
        '
        Me.EntityToolStripMenuItem.Image = My.Resources.Resources.EntityDisplay32
        Me.EntityToolStripMenuItem.Name = "EntityToolStripMenuItem"
        Me.EntityToolStripMenuItem.Size = New Size(210, 22)
        Me.EntityToolStripMenuItem.Text = "Entity Display"
        '
        'HelpToolStripMenuItem
        '
        Me.HelpToolStripMenuItem.Image = My.Resources.Resources.Help
        Me.HelpToolStripMenuItem.Name = "HelpToolStripMenuItem"
        Me.HelpToolStripMenuItem.Size = New Size(210, 22)
        Me.HelpToolStripMenuItem.Text = "Help On Line"
        '
        'InfoToolStripMenuItem
        '
        Me.InfoToolStripMenuItem.Image = My.Resources.Resources.Informa
        Me.InfoToolStripMenuItem.Name = "InfoToolStripMenuItem"
        Me.InfoToolStripMenuItem.Size = New Size(210, 22)
        Me.InfoToolStripMenuItem.Text = "Info su Draw3D"
        '
        'ControllaAggiornamentiToolStripMenuItem
        '
        Me.ControllaAggiornamentiToolStripMenuItem.Image = My.Resources.Resources.Aggiorna
        Me.ControllaAggiornamentiToolStripMenuItem.Name = "ControllaAggiornamentiToolStripMenuItem"
        Me.ControllaAggiornamentiToolStripMenuItem.Size = New Size(210, 22)
        Me.ControllaAggiornamentiToolStripMenuItem.Text = "Controlla Aggiornamenti"
        '
        'AttivaSoftwareToolStripMenuItem
        '
        Me.AttivaSoftwareToolStripMenuItem.Name = "AttivaSoftwareToolStripMenuItem"
        Me.AttivaSoftwareToolStripMenuItem.Size = New Size(210, 22)
        Me.AttivaSoftwareToolStripMenuItem.Text = "Attiva Software"
        '
        'PictureBox1
        '
        Me.PictureBox1.BackColor = Color.White
        Me.PictureBox1.Controls.Add(Me.PictureBoxOverlay)
        Me.PictureBox1.Dock = DockStyle.Fill
        Me.PictureBox1.Location = New Point(0, 0)
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.Size = New Size(979, 523)
        Me.PictureBox1.TabIndex = 0
        Me.PictureBox1.TabStop = False
        '
        'PictureBoxOverlay
        '
        Me.PictureBoxOverlay.BackColor = Color.Transparent
        Me.PictureBoxOverlay.ContextMenuStrip = Me.ContextMenuStripPicOverlay
        Me.PictureBoxOverlay.Dock = DockStyle.Fill
        Me.PictureBoxOverlay.Location = New Point(0, 0)
        Me.PictureBoxOverlay.Name = "PictureBoxOverlay"
        Me.PictureBoxOverlay.Size = New Size(979, 523)
        Me.PictureBoxOverlay.TabIndex = 0
        Me.PictureBoxOverlay.TabStop = False
        '
        'ContextMenuStripPicOverlay
        '
        Me.ContextMenuStripPicOverlay.Items.AddRange(New ToolStripItem() {Me.ComandoToolStripMenuItem, Me.ToolStripMenuItem4, Me.AnnullaToolStripMenuItem})
        Me.ContextMenuStripPicOverlay.Name = "ContextMenuStripPicOverlay"
        Me.ContextMenuStripPicOverlay.Size = New Size(181, 54)
        '
        'ComandoToolStripMenuItem
        '
        Me.ComandoToolStripMenuItem.Name = "ComandoToolStripMenuItem"
        Me.ComandoToolStripMenuItem.Size = New Size(180, 22)
        Me.ComandoToolStripMenuItem.Text = "Comando"
        '
        'ToolStripMenuItem4
        '
        Me.ToolStripMenuItem4.Name = "ToolStripMenuItem4"
        Me.ToolStripMenuItem4.Size = New Size(177, 6)
        '
        'AnnullaToolStripMenuItem
        '
        Me.AnnullaToolStripMenuItem.Image = My.Resources.Resources.Annulla
        Me.AnnullaToolStripMenuItem.Name = "AnnullaToolStripMenuItem"
        Me.AnnullaToolStripMenuItem.Size = New Size(180, 22)
        Me.AnnullaToolStripMenuItem.Text = "Annulla"
        '
        'VScrollBarVert
        '
        Me.VScrollBarVert.Dock = DockStyle.Right
        Me.VScrollBarVert.Location = New Point(979, 0)
        Me.VScrollBarVert.Name = "VScrollBarVert"
        Me.VScrollBarVert.Size = New Size(17, 523)
        Me.VScrollBarVert.TabIndex = 1
        '
        'PanelBarraScorrOriz
        '
        Me.PanelBarraScorrOriz.Controls.Add(Me.HScrollBarOriz)
        Me.PanelBarraScorrOriz.Dock = DockStyle.Bottom
        Me.PanelBarraScorrOriz.Location = New Point(0, 523)
        Me.PanelBarraScorrOriz.Name = "PanelBarraScorrOriz"
        Me.PanelBarraScorrOriz.Size = New Size(996, 17)
        Me.PanelBarraScorrOriz.TabIndex = 2
        '
        'HScrollBarOriz
        '
        Me.HScrollBarOriz.Location = New Point(0, 0)
        Me.HScrollBarOriz.Margin = New Padding(0)
        Me.HScrollBarOriz.Name = "HScrollBarOriz"
        Me.HScrollBarOriz.Size = New Size(977, 17)
        Me.HScrollBarOriz.TabIndex = 0
        '
        'PanelComandiStoria
        '
        Me.PanelComandiStoria.Controls.Add(Me.RichTextComandi)
        Me.PanelComandiStoria.Dock = DockStyle.Fill
        Me.PanelComandiStoria.Location = New Point(0, 0)
        Me.PanelComandiStoria.Name = "PanelComandiStoria"
        Me.PanelComandiStoria.Size = New Size(996, 130)
        Me.PanelComandiStoria.TabIndex = 0
        '
        'RichTextComandi
        '
        Me.RichTextComandi.BackColor = Color.White
        Me.RichTextComandi.BorderStyle = BorderStyle.None
        Me.RichTextComandi.Dock = DockStyle.Fill
        Me.RichTextComandi.Font = New Font("Courier New", 9.0!, FontStyle.Regular, GraphicsUnit.Point, CType(0, Byte))
        Me.RichTextComandi.Location = New Point(0, 0)
        Me.RichTextComandi.Name = "RichTextComandi"
        Me.RichTextComandi.ReadOnly = True
        Me.RichTextComandi.Size = New Size(996, 130)
        Me.RichTextComandi.TabIndex = 0
        Me.RichTextComandi.TabStop = False
        '
        'OpenFileDialog1
        '
        Me.OpenFileDialog1.DefaultExt = "d3d"
        Me.OpenFileDialog1.Filter = "Progetti Draw3D (*.d3d)|*.d3d|Tutti i file (*.*)|*.*"
        Me.OpenFileDialog1.Title = "Apri Progetto Draw3D"
        '
        'SaveFileDialog1
        '
        Me.SaveFileDialog1.DefaultExt = "d3d"
        Me.SaveFileDialog1.Filter = "Progetti Draw3D (*.d3d)|*.d3d|Tutti i file (*.*)|*.*"
        Me.SaveFileDialog1.Title = "Crea Nuovo Progetto Draw3D"
        '
        'OpenFileDialog2
        '
        Me.OpenFileDialog2.Filter = "Immagini (*.bmp;*.jpg;*.jpeg;*.png;*.gif;*.tif;*.tiff)|*.bmp;*.jpg;*.jpeg;*.png;*.gif;*.tif;*.tiff|Tutti i file (*.*)|*.*"
        Me.OpenFileDialog2.Title = "Seleziona File Immagine"
        '
        'FrmDraw
        '
        Me.AutoScaleDimensions = New SizeF(7.0!, 15.0!)
        Me.AutoScaleMode = AutoScaleMode.Font
        Me.ClientSize = New Size(1200, 800)
        Me.Controls.Add(Me.SplitContainer1)
        Me.Controls.Add(Me.FlowLayoutPanel2)
        Me.Controls.Add(Me.FlowLayoutPanel1)
        Me.KeyPreview = True
        Me.Name = "FrmDraw"
        Me.Text = "Draw3D"
        Me.FlowLayoutPanel1.ResumeLayout(False)
        Me.FlowLayoutPanel1.PerformLayout()
        Me.PanelFile.ResumeLayout(False)
        Me.PanelFile.PerformLayout()
        Me.TSfile.ResumeLayout(False)
        Me.TSfile.PerformLayout()
        Me.PanelObjDraw.ResumeLayout(False)
        Me.PanelObjDraw.PerformLayout()
        Me.TSoggetti.ResumeLayout(False)
        Me.TSoggetti.PerformLayout()
        Me.PanelVisualizza.ResumeLayout(False)
        Me.PanelVisualizza.PerformLayout()
        Me.TSvisualizza.ResumeLayout(False)
        Me.TSvisualizza.PerformLayout()
        Me.PanelVista.ResumeLayout(False)
        Me.PanelVista.PerformLayout()
        CType(Me.PictureBox2, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PictureBox3, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PictureBox4, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ToolStrip1.ResumeLayout(False)
        Me.ToolStrip1.PerformLayout()
        Me.PanelCoordinate.ResumeLayout(False)
        Me.PanelCoordinate.PerformLayout()
        CType(Me.PicBar, System.ComponentModel.ISupportInitialize).EndInit()
        Me.FlowLayoutPanel2.ResumeLayout(False)
        Me.FlowLayoutPanel2.PerformLayout()
        Me.PanelComandi.ResumeLayout(False)
        Me.PanelComandi.PerformLayout()
        Me.PanelDraw.ResumeLayout(False)
        Me.PanelDraw.PerformLayout()
        Me.TSdraw.ResumeLayout(False)
        Me.TSdraw.PerformLayout()
        Me.PanelEdita.ResumeLayout(False)
        Me.PanelEdita.PerformLayout()
        Me.TSedita.ResumeLayout(False)
        Me.TSedita.PerformLayout()
        Me.PanelOsnap.ResumeLayout(False)
        Me.PanelOsnap.PerformLayout()
        Me.TSosnap.ResumeLayout(False)
        Me.TSosnap.PerformLayout()
        Me.PanelOrder.ResumeLayout(False)
        Me.PanelOrder.PerformLayout()
        Me.TSorder.ResumeLayout(False)
        Me.TSorder.PerformLayout()
        Me.PanelInquiry.ResumeLayout(False)
        Me.PanelInquiry.PerformLayout()
        Me.TSinquiry.ResumeLayout(False)
        Me.TSinquiry.PerformLayout()
        Me.SplitContainer1.Panel1.ResumeLayout(False)
        Me.SplitContainer1.Panel2.ResumeLayout(False)
        CType(Me.SplitContainer1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitContainer1.ResumeLayout(False)
        Me.PanelImmagine.ResumeLayout(False)
        Me.PanelImmagine.PerformLayout()
        CType(Me.NumericUpDownEditNodo, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitContainer2.Panel1.ResumeLayout(False)
        Me.SplitContainer2.Panel2.ResumeLayout(False)
        CType(Me.SplitContainer2, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitContainer2.ResumeLayout(False)
        Me.Panel2.ResumeLayout(False)
        Me.Panel2.PerformLayout()
        Me.TSImpostazioni.ResumeLayout(False)
        Me.TSImpostazioni.PerformLayout()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PictureBoxOverlay, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ContextMenuStripPicOverlay.ResumeLayout(False)
        Me.PanelBarraScorrOriz.ResumeLayout(False)
        Me.PanelComandiStoria.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()
    End Sub


    Friend WithEvents TxtComando As TextBox
    Friend WithEvents RichTextComandi As RichTextBox
    Friend WithEvents ToolTipComando As ToolTip
    Friend WithEvents TSPoliedro As ToolStripButton
    Friend WithEvents PanelCoordinate As Panel
    Friend WithEvents Label2 As Label
    Friend WithEvents TxtX As TextBox
    Friend WithEvents PanelVista As Panel
    Friend WithEvents PictureBox4 As PictureBox
    Friend WithEvents PictureBox3 As PictureBox
    Friend WithEvents PictureBox2 As PictureBox
    Friend WithEvents Label4 As Label
    Friend WithEvents TxtAngZ As TextBox
    Friend WithEvents TxtAngY As TextBox
    Friend WithEvents TxtAngX As TextBox
    Friend WithEvents PanelVisualizza As Panel
    Friend WithEvents TSvisualizza As ToolStrip
    Friend WithEvents ToolStripLabel1 As ToolStripLabel
    Friend WithEvents TSluce As ToolStripButton
    Friend WithEvents TSassi As ToolStripButton
    Friend WithEvents TSgriglia As ToolStripButton
    Friend WithEvents TSvisibilita As ToolStripDropDownButton
    Friend WithEvents VisualizzaTutto As ToolStripMenuItem
    Friend WithEvents NascondiTutto As ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem1 As ToolStripSeparator
    Friend WithEvents ViewLinee As ToolStripMenuItem
    Friend WithEvents ViewPolilinee As ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem2 As ToolStripSeparator
    Friend WithEvents ViewCubi As ToolStripMenuItem
    Friend WithEvents ViewSfere As ToolStripMenuItem
    Friend WithEvents ViewCilindri As ToolStripMenuItem
    Friend WithEvents ViewPiramidi As ToolStripMenuItem
    Friend WithEvents ViewConi As ToolStripMenuItem
    Friend WithEvents ViewParallelepipedi As ToolStripMenuItem
    Friend WithEvents ViewPoliedri As ToolStripMenuItem
    Friend WithEvents PanelObjDraw As Panel
    Friend WithEvents TSoggetti As ToolStrip
    Friend WithEvents TSDDinsertObj3D As ToolStripDropDownButton
    Friend WithEvents LineaToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents PolilineaToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents ToolStripSeparator3 As ToolStripSeparator
    Friend WithEvents CuboToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents SferaToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents CilindroToolStripMenuItem As ToolStripMenuItem
End Class

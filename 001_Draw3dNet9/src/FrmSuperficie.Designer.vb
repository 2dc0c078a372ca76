<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FrmSuperficie
    Inherits System.Windows.Forms.Form

    'Form sovrascrive il metodo Dispose per pulire l'elenco dei componenti.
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
    'Non modificarla nell'editor del codice.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.ListView1 = New System.Windows.Forms.ListView()
        Me.N = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.X = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.Y = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.Z = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.Panel5 = New System.Windows.Forms.Panel()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.BtnAnnullaPunto = New System.Windows.Forms.Button()
        Me.TextBox1 = New System.Windows.Forms.TextBox()
        Me.BtnRegPunto = New System.Windows.Forms.Button()
        Me.TextBox2 = New System.Windows.Forms.TextBox()
        Me.TextBox3 = New System.Windows.Forms.TextBox()
        Me.TSpunti = New System.Windows.Forms.ToolStrip()
        Me.TSadd = New System.Windows.Forms.ToolStripButton()
        Me.TSMod = New System.Windows.Forms.ToolStripButton()
        Me.TSdel = New System.Windows.Forms.ToolStripButton()
        Me.Panel3 = New System.Windows.Forms.Panel()
        Me.Label13 = New System.Windows.Forms.Label()
        Me.Button4 = New System.Windows.Forms.Button()
        Me.TxtCampituraOggetti = New System.Windows.Forms.TextBox()
        Me.ToolStrip1 = New System.Windows.Forms.ToolStrip()
        Me.ToolStripButton1 = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripButton2 = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripButton3 = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripButton4 = New System.Windows.Forms.ToolStripButton()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.TextBox5 = New System.Windows.Forms.TextBox()
        Me.CBtipoLin = New System.Windows.Forms.ComboBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Button3 = New System.Windows.Forms.Button()
        Me.Label14 = New System.Windows.Forms.Label()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.PicSup = New System.Windows.Forms.PictureBox()
        Me.Button2 = New System.Windows.Forms.Button()
        Me.Button1 = New System.Windows.Forms.Button()
        Me.ColorDialog1 = New System.Windows.Forms.ColorDialog()
        Me.OpenFileDialog1 = New System.Windows.Forms.OpenFileDialog()
        Me.PanelImmagine = New System.Windows.Forms.Panel()
        Me.CmbImageLayout = New System.Windows.Forms.ComboBox()
        Me.Label16 = New System.Windows.Forms.Label()
        Me.TxtAlfaImg = New System.Windows.Forms.TextBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.BtnApply = New System.Windows.Forms.Button()
        Me.Label19 = New System.Windows.Forms.Label()
        Me.TxtScalaYImg = New System.Windows.Forms.TextBox()
        Me.Label20 = New System.Windows.Forms.Label()
        Me.TxtScalaXImg = New System.Windows.Forms.TextBox()
        Me.Label21 = New System.Windows.Forms.Label()
        Me.Button6 = New System.Windows.Forms.Button()
        Me.TxtFileImmagine = New System.Windows.Forms.TextBox()
        Me.TabControl1 = New System.Windows.Forms.TabControl()
        Me.TabPage1 = New System.Windows.Forms.TabPage()
        Me.TabPage2 = New System.Windows.Forms.TabPage()
        Me.ListView2 = New System.Windows.Forms.ListView()
        Me.ColumnHeader1 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.ColumnHeader2 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.ColumnHeader3 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.ColumnHeader4 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.BtnAnnullaPInt = New System.Windows.Forms.Button()
        Me.TextBox4 = New System.Windows.Forms.TextBox()
        Me.BtnRegPint = New System.Windows.Forms.Button()
        Me.TextBox6 = New System.Windows.Forms.TextBox()
        Me.TextBox7 = New System.Windows.Forms.TextBox()
        Me.TSpuntiInt = New System.Windows.Forms.ToolStrip()
        Me.TSaddPInt = New System.Windows.Forms.ToolStripButton()
        Me.TSmodPInt = New System.Windows.Forms.ToolStripButton()
        Me.TSdelPInt = New System.Windows.Forms.ToolStripButton()
        Me.TSdelAllPInt = New System.Windows.Forms.ToolStripButton()
        Me.Panel5.SuspendLayout()
        Me.TSpunti.SuspendLayout()
        Me.Panel3.SuspendLayout()
        Me.ToolStrip1.SuspendLayout()
        CType(Me.PicSup, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.PanelImmagine.SuspendLayout()
        Me.TabControl1.SuspendLayout()
        Me.TabPage1.SuspendLayout()
        Me.TabPage2.SuspendLayout()
        Me.Panel1.SuspendLayout()
        Me.TSpuntiInt.SuspendLayout()
        Me.SuspendLayout()
        '
        'ListView1
        '
        Me.ListView1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.ListView1.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.N, Me.X, Me.Y, Me.Z})
        Me.ListView1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ListView1.FullRowSelect = True
        Me.ListView1.Location = New System.Drawing.Point(3, 3)
        Me.ListView1.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.ListView1.Name = "ListView1"
        Me.ListView1.Size = New System.Drawing.Size(266, 151)
        Me.ListView1.TabIndex = 28
        Me.ListView1.UseCompatibleStateImageBehavior = False
        Me.ListView1.View = System.Windows.Forms.View.Details
        '
        'N
        '
        Me.N.Text = "N."
        Me.N.Width = 30
        '
        'X
        '
        Me.X.Text = "X"
        Me.X.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.X.Width = 75
        '
        'Y
        '
        Me.Y.Text = "Y"
        Me.Y.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.Y.Width = 75
        '
        'Z
        '
        Me.Z.Text = "Z"
        Me.Z.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.Z.Width = 75
        '
        'Panel5
        '
        Me.Panel5.BackColor = System.Drawing.Color.LightSkyBlue
        Me.Panel5.Controls.Add(Me.Label6)
        Me.Panel5.Controls.Add(Me.BtnAnnullaPunto)
        Me.Panel5.Controls.Add(Me.TextBox1)
        Me.Panel5.Controls.Add(Me.BtnRegPunto)
        Me.Panel5.Controls.Add(Me.TextBox2)
        Me.Panel5.Controls.Add(Me.TextBox3)
        Me.Panel5.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.Panel5.Location = New System.Drawing.Point(3, 154)
        Me.Panel5.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.Panel5.Name = "Panel5"
        Me.Panel5.Size = New System.Drawing.Size(266, 62)
        Me.Panel5.TabIndex = 34
        Me.Panel5.Visible = False
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.ForeColor = System.Drawing.Color.Blue
        Me.Label6.Location = New System.Drawing.Point(6, 6)
        Me.Label6.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(13, 15)
        Me.Label6.TabIndex = 32
        Me.Label6.Text = "0"
        '
        'BtnAnnullaPunto
        '
        Me.BtnAnnullaPunto.BackColor = System.Drawing.SystemColors.Control
        Me.BtnAnnullaPunto.Location = New System.Drawing.Point(186, 32)
        Me.BtnAnnullaPunto.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.BtnAnnullaPunto.Name = "BtnAnnullaPunto"
        Me.BtnAnnullaPunto.Size = New System.Drawing.Size(70, 27)
        Me.BtnAnnullaPunto.TabIndex = 31
        Me.BtnAnnullaPunto.Text = "Chiudi"
        Me.BtnAnnullaPunto.UseVisualStyleBackColor = False
        '
        'TextBox1
        '
        Me.TextBox1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.TextBox1.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.TextBox1.Location = New System.Drawing.Point(35, 3)
        Me.TextBox1.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.TextBox1.Name = "TextBox1"
        Me.TextBox1.Size = New System.Drawing.Size(70, 23)
        Me.TextBox1.TabIndex = 4
        Me.TextBox1.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'BtnRegPunto
        '
        Me.BtnRegPunto.BackColor = System.Drawing.SystemColors.Control
        Me.BtnRegPunto.Location = New System.Drawing.Point(35, 32)
        Me.BtnRegPunto.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.BtnRegPunto.Name = "BtnRegPunto"
        Me.BtnRegPunto.Size = New System.Drawing.Size(146, 27)
        Me.BtnRegPunto.TabIndex = 30
        Me.BtnRegPunto.Text = "Aggiungi"
        Me.BtnRegPunto.UseVisualStyleBackColor = False
        '
        'TextBox2
        '
        Me.TextBox2.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.TextBox2.Location = New System.Drawing.Point(111, 3)
        Me.TextBox2.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.TextBox2.Name = "TextBox2"
        Me.TextBox2.Size = New System.Drawing.Size(70, 23)
        Me.TextBox2.TabIndex = 6
        Me.TextBox2.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'TextBox3
        '
        Me.TextBox3.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.TextBox3.Location = New System.Drawing.Point(186, 3)
        Me.TextBox3.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.TextBox3.Name = "TextBox3"
        Me.TextBox3.Size = New System.Drawing.Size(70, 23)
        Me.TextBox3.TabIndex = 8
        Me.TextBox3.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'TSpunti
        '
        Me.TSpunti.BackColor = System.Drawing.Color.Transparent
        Me.TSpunti.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.TSpunti.Font = New System.Drawing.Font("Segoe UI", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TSpunti.GripMargin = New System.Windows.Forms.Padding(0)
        Me.TSpunti.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.TSadd, Me.TSMod, Me.TSdel})
        Me.TSpunti.Location = New System.Drawing.Point(3, 216)
        Me.TSpunti.Name = "TSpunti"
        Me.TSpunti.Padding = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.TSpunti.RenderMode = System.Windows.Forms.ToolStripRenderMode.System
        Me.TSpunti.Size = New System.Drawing.Size(266, 25)
        Me.TSpunti.TabIndex = 33
        '
        'TSadd
        '
        Me.TSadd.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.TSadd.Image = My.Resources.Resources.Polilinea
        Me.TSadd.ImageTransparentColor = System.Drawing.Color.Transparent
        Me.TSadd.Margin = New System.Windows.Forms.Padding(0)
        Me.TSadd.Name = "TSadd"
        Me.TSadd.Size = New System.Drawing.Size(23, 25)
        Me.TSadd.Text = "Aggiungi"
        Me.TSadd.ToolTipText = "Aggiungi Vertice Esterno"
        '
        'TSMod
        '
        Me.TSMod.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.TSMod.Image = My.Resources.Resources.PolilineaMod
        Me.TSMod.ImageTransparentColor = System.Drawing.Color.Transparent
        Me.TSMod.Margin = New System.Windows.Forms.Padding(0)
        Me.TSMod.Name = "TSMod"
        Me.TSMod.Size = New System.Drawing.Size(23, 25)
        Me.TSMod.Text = "Modifica"
        Me.TSMod.ToolTipText = "Modifica"
        '
        'TSdel
        '
        Me.TSdel.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.TSdel.Image = My.Resources.Resources.PolilineaDel
        Me.TSdel.ImageTransparentColor = System.Drawing.Color.Transparent
        Me.TSdel.Margin = New System.Windows.Forms.Padding(0)
        Me.TSdel.Name = "TSdel"
        Me.TSdel.Size = New System.Drawing.Size(23, 25)
        Me.TSdel.Text = "Rimuovi"
        Me.TSdel.ToolTipText = "Rimuovi"
        '
        'Panel3
        '
        Me.Panel3.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel3.Controls.Add(Me.Label13)
        Me.Panel3.Controls.Add(Me.Button4)
        Me.Panel3.Controls.Add(Me.TxtCampituraOggetti)
        Me.Panel3.Controls.Add(Me.ToolStrip1)
        Me.Panel3.Controls.Add(Me.Label8)
        Me.Panel3.Controls.Add(Me.TextBox5)
        Me.Panel3.Controls.Add(Me.CBtipoLin)
        Me.Panel3.Controls.Add(Me.Label1)
        Me.Panel3.Controls.Add(Me.Button3)
        Me.Panel3.Controls.Add(Me.Label14)
        Me.Panel3.Controls.Add(Me.Label9)
        Me.Panel3.Location = New System.Drawing.Point(12, 291)
        Me.Panel3.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.Panel3.Name = "Panel3"
        Me.Panel3.Size = New System.Drawing.Size(505, 82)
        Me.Panel3.TabIndex = 29
        '
        'Label13
        '
        Me.Label13.AutoSize = True
        Me.Label13.ForeColor = System.Drawing.Color.Blue
        Me.Label13.Location = New System.Drawing.Point(204, 35)
        Me.Label13.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(40, 21)
        Me.Label13.TabIndex = 27
        Me.Label13.Text = "Colore"
        Me.Label13.UseCompatibleTextRendering = True
        '
        'Button4
        '
        Me.Button4.BackColor = System.Drawing.Color.Yellow
        Me.Button4.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Button4.Location = New System.Drawing.Point(250, 33)
        Me.Button4.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.Button4.Name = "Button4"
        Me.Button4.Size = New System.Drawing.Size(23, 21)
        Me.Button4.TabIndex = 26
        Me.Button4.UseVisualStyleBackColor = False
        '
        'TxtCampituraOggetti
        '
        Me.TxtCampituraOggetti.BackColor = System.Drawing.SystemColors.Control
        Me.TxtCampituraOggetti.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.TxtCampituraOggetti.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Italic, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TxtCampituraOggetti.ForeColor = System.Drawing.Color.Black
        Me.TxtCampituraOggetti.ImeMode = System.Windows.Forms.ImeMode.On
        Me.TxtCampituraOggetti.Location = New System.Drawing.Point(4, 58)
        Me.TxtCampituraOggetti.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.TxtCampituraOggetti.Name = "TxtCampituraOggetti"
        Me.TxtCampituraOggetti.Size = New System.Drawing.Size(391, 13)
        Me.TxtCampituraOggetti.TabIndex = 25
        Me.TxtCampituraOggetti.Text = "Opaco"
        '
        'ToolStrip1
        '
        Me.ToolStrip1.BackColor = System.Drawing.Color.Transparent
        Me.ToolStrip1.Dock = System.Windows.Forms.DockStyle.None
        Me.ToolStrip1.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.ToolStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripButton1, Me.ToolStripButton2, Me.ToolStripButton3, Me.ToolStripButton4})
        Me.ToolStrip1.Location = New System.Drawing.Point(85, 30)
        Me.ToolStrip1.Name = "ToolStrip1"
        Me.ToolStrip1.Padding = New System.Windows.Forms.Padding(0)
        Me.ToolStrip1.Size = New System.Drawing.Size(94, 25)
        Me.ToolStrip1.TabIndex = 23
        Me.ToolStrip1.Text = "ToolStrip7"
        '
        'ToolStripButton1
        '
        Me.ToolStripButton1.BackColor = System.Drawing.SystemColors.Control
        Me.ToolStripButton1.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripButton1.Image = My.Resources.Resources.Sfera2
        Me.ToolStripButton1.ImageTransparentColor = System.Drawing.Color.Transparent
        Me.ToolStripButton1.Margin = New System.Windows.Forms.Padding(0)
        Me.ToolStripButton1.Name = "ToolStripButton1"
        Me.ToolStripButton1.Size = New System.Drawing.Size(23, 25)
        Me.ToolStripButton1.Text = "Trasparente"
        '
        'ToolStripButton2
        '
        Me.ToolStripButton2.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripButton2.Image = My.Resources.Resources.Sfera31
        Me.ToolStripButton2.ImageTransparentColor = System.Drawing.Color.Transparent
        Me.ToolStripButton2.Margin = New System.Windows.Forms.Padding(0)
        Me.ToolStripButton2.Name = "ToolStripButton2"
        Me.ToolStripButton2.Size = New System.Drawing.Size(23, 25)
        Me.ToolStripButton2.Text = "Semitrasparente"
        '
        'ToolStripButton3
        '
        Me.ToolStripButton3.BackColor = System.Drawing.Color.Transparent
        Me.ToolStripButton3.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripButton3.Image = My.Resources.Resources.Sfera3
        Me.ToolStripButton3.ImageTransparentColor = System.Drawing.Color.Transparent
        Me.ToolStripButton3.Margin = New System.Windows.Forms.Padding(0)
        Me.ToolStripButton3.Name = "ToolStripButton3"
        Me.ToolStripButton3.Size = New System.Drawing.Size(23, 25)
        Me.ToolStripButton3.Text = "Opaco"
        '
        'ToolStripButton4
        '
        Me.ToolStripButton4.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Zoom
        Me.ToolStripButton4.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripButton4.Image = My.Resources.Resources.Paint
        Me.ToolStripButton4.ImageTransparentColor = System.Drawing.Color.Transparent
        Me.ToolStripButton4.Margin = New System.Windows.Forms.Padding(0)
        Me.ToolStripButton4.Name = "ToolStripButton4"
        Me.ToolStripButton4.Size = New System.Drawing.Size(23, 25)
        Me.ToolStripButton4.Text = "Immagine"
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.ForeColor = System.Drawing.Color.Blue
        Me.Label8.Location = New System.Drawing.Point(4, 35)
        Me.Label8.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(78, 21)
        Me.Label8.TabIndex = 24
        Me.Label8.Text = "Riempimento"
        Me.Label8.UseCompatibleTextRendering = True
        '
        'TextBox5
        '
        Me.TextBox5.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.TextBox5.Location = New System.Drawing.Point(350, 5)
        Me.TextBox5.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.TextBox5.Name = "TextBox5"
        Me.TextBox5.Size = New System.Drawing.Size(42, 23)
        Me.TextBox5.TabIndex = 10
        Me.TextBox5.Text = "0"
        Me.TextBox5.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'CBtipoLin
        '
        Me.CBtipoLin.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.CBtipoLin.FormattingEnabled = True
        Me.CBtipoLin.Items.AddRange(New Object() {"Continua", "Tratteggiata", "Punteggiata", "Tratto-Punto", "Semitrasparente"})
        Me.CBtipoLin.Location = New System.Drawing.Point(71, 3)
        Me.CBtipoLin.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.CBtipoLin.Name = "CBtipoLin"
        Me.CBtipoLin.Size = New System.Drawing.Size(122, 23)
        Me.CBtipoLin.TabIndex = 8
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.ForeColor = System.Drawing.Color.Blue
        Me.Label1.Location = New System.Drawing.Point(4, 7)
        Me.Label1.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(65, 15)
        Me.Label1.TabIndex = 16
        Me.Label1.Text = "Tipo Bordo"
        '
        'Button3
        '
        Me.Button3.BackColor = System.Drawing.Color.LightGray
        Me.Button3.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Button3.Location = New System.Drawing.Point(250, 5)
        Me.Button3.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.Button3.Name = "Button3"
        Me.Button3.Size = New System.Drawing.Size(23, 21)
        Me.Button3.TabIndex = 9
        Me.Button3.UseVisualStyleBackColor = False
        '
        'Label14
        '
        Me.Label14.AutoSize = True
        Me.Label14.ForeColor = System.Drawing.Color.Blue
        Me.Label14.Location = New System.Drawing.Point(204, 7)
        Me.Label14.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label14.Name = "Label14"
        Me.Label14.Size = New System.Drawing.Size(40, 21)
        Me.Label14.TabIndex = 2
        Me.Label14.Text = "Colore"
        Me.Label14.UseCompatibleTextRendering = True
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.ForeColor = System.Drawing.Color.Blue
        Me.Label9.Location = New System.Drawing.Point(287, 7)
        Me.Label9.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(53, 21)
        Me.Label9.TabIndex = 21
        Me.Label9.Text = "Spessore"
        Me.Label9.UseCompatibleTextRendering = True
        '
        'PicSup
        '
        Me.PicSup.BackColor = System.Drawing.Color.White
        Me.PicSup.BackgroundImage = My.Resources.Resources.IconaLarge
        Me.PicSup.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Zoom
        Me.PicSup.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.PicSup.Cursor = System.Windows.Forms.Cursors.Cross
        Me.PicSup.Location = New System.Drawing.Point(295, 40)
        Me.PicSup.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.PicSup.Name = "PicSup"
        Me.PicSup.Size = New System.Drawing.Size(222, 244)
        Me.PicSup.TabIndex = 30
        Me.PicSup.TabStop = False
        '
        'Button2
        '
        Me.Button2.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Button2.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.Button2.Location = New System.Drawing.Point(419, 379)
        Me.Button2.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.Button2.Name = "Button2"
        Me.Button2.Padding = New System.Windows.Forms.Padding(2)
        Me.Button2.Size = New System.Drawing.Size(93, 29)
        Me.Button2.TabIndex = 32
        Me.Button2.Text = "Esci"
        Me.Button2.UseVisualStyleBackColor = True
        '
        'Button1
        '
        Me.Button1.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Button1.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.Button1.Location = New System.Drawing.Point(300, 379)
        Me.Button1.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.Button1.Name = "Button1"
        Me.Button1.Padding = New System.Windows.Forms.Padding(2)
        Me.Button1.Size = New System.Drawing.Size(112, 29)
        Me.Button1.TabIndex = 31
        Me.Button1.Text = "Registra"
        Me.Button1.UseVisualStyleBackColor = True
        '
        'OpenFileDialog1
        '
        Me.OpenFileDialog1.FileName = "OpenFileDialog1"
        '
        'PanelImmagine
        '
        Me.PanelImmagine.BackColor = System.Drawing.Color.White
        Me.PanelImmagine.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.PanelImmagine.Controls.Add(Me.CmbImageLayout)
        Me.PanelImmagine.Controls.Add(Me.Label16)
        Me.PanelImmagine.Controls.Add(Me.TxtAlfaImg)
        Me.PanelImmagine.Controls.Add(Me.Label2)
        Me.PanelImmagine.Controls.Add(Me.BtnApply)
        Me.PanelImmagine.Controls.Add(Me.Label19)
        Me.PanelImmagine.Controls.Add(Me.TxtScalaYImg)
        Me.PanelImmagine.Controls.Add(Me.Label20)
        Me.PanelImmagine.Controls.Add(Me.TxtScalaXImg)
        Me.PanelImmagine.Controls.Add(Me.Label21)
        Me.PanelImmagine.Controls.Add(Me.Button6)
        Me.PanelImmagine.Controls.Add(Me.TxtFileImmagine)
        Me.PanelImmagine.Location = New System.Drawing.Point(300, 12)
        Me.PanelImmagine.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.PanelImmagine.Name = "PanelImmagine"
        Me.PanelImmagine.Size = New System.Drawing.Size(505, 117)
        Me.PanelImmagine.TabIndex = 33
        Me.PanelImmagine.Visible = False
        '
        'CmbImageLayout
        '
        Me.CmbImageLayout.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.CmbImageLayout.FormattingEnabled = True
        Me.CmbImageLayout.Items.AddRange(New Object() {"Nessuna", "Ripeti", "Ripeti Specchiando", "Stira"})
        Me.CmbImageLayout.Location = New System.Drawing.Point(318, 38)
        Me.CmbImageLayout.Name = "CmbImageLayout"
        Me.CmbImageLayout.Size = New System.Drawing.Size(180, 23)
        Me.CmbImageLayout.TabIndex = 42
        '
        'Label16
        '
        Me.Label16.AutoSize = True
        Me.Label16.ForeColor = System.Drawing.Color.Black
        Me.Label16.Location = New System.Drawing.Point(202, 41)
        Me.Label16.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label16.Name = "Label16"
        Me.Label16.Size = New System.Drawing.Size(78, 21)
        Me.Label16.TabIndex = 41
        Me.Label16.Text = "Image Layout"
        Me.Label16.UseCompatibleTextRendering = True
        '
        'TxtAlfaImg
        '
        Me.TxtAlfaImg.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.TxtAlfaImg.Location = New System.Drawing.Point(258, 70)
        Me.TxtAlfaImg.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.TxtAlfaImg.Name = "TxtAlfaImg"
        Me.TxtAlfaImg.Size = New System.Drawing.Size(57, 23)
        Me.TxtAlfaImg.TabIndex = 34
        Me.TxtAlfaImg.Text = "0"
        Me.TxtAlfaImg.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(202, 74)
        Me.Label2.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(53, 15)
        Me.Label2.TabIndex = 33
        Me.Label2.Text = "a° Trama"
        '
        'BtnApply
        '
        Me.BtnApply.Location = New System.Drawing.Point(318, 70)
        Me.BtnApply.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.BtnApply.Name = "BtnApply"
        Me.BtnApply.Size = New System.Drawing.Size(180, 24)
        Me.BtnApply.TabIndex = 32
        Me.BtnApply.Text = "Apply"
        Me.BtnApply.UseVisualStyleBackColor = True
        '
        'Label19
        '
        Me.Label19.AutoSize = True
        Me.Label19.Location = New System.Drawing.Point(6, 11)
        Me.Label19.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label19.Name = "Label19"
        Me.Label19.Size = New System.Drawing.Size(81, 21)
        Me.Label19.TabIndex = 31
        Me.Label19.Text = "File Immagine"
        Me.Label19.UseCompatibleTextRendering = True
        '
        'TxtScalaYImg
        '
        Me.TxtScalaYImg.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.TxtScalaYImg.Location = New System.Drawing.Point(122, 70)
        Me.TxtScalaYImg.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.TxtScalaYImg.Name = "TxtScalaYImg"
        Me.TxtScalaYImg.Size = New System.Drawing.Size(65, 23)
        Me.TxtScalaYImg.TabIndex = 30
        Me.TxtScalaYImg.Text = "1,00"
        Me.TxtScalaYImg.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Label20
        '
        Me.Label20.AutoSize = True
        Me.Label20.Location = New System.Drawing.Point(6, 74)
        Me.Label20.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label20.Name = "Label20"
        Me.Label20.Size = New System.Drawing.Size(81, 15)
        Me.Label20.TabIndex = 29
        Me.Label20.Text = "Scala Verticale"
        '
        'TxtScalaXImg
        '
        Me.TxtScalaXImg.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.TxtScalaXImg.Location = New System.Drawing.Point(122, 38)
        Me.TxtScalaXImg.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.TxtScalaXImg.Name = "TxtScalaXImg"
        Me.TxtScalaXImg.Size = New System.Drawing.Size(65, 23)
        Me.TxtScalaXImg.TabIndex = 28
        Me.TxtScalaXImg.Text = "1,00"
        Me.TxtScalaXImg.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Label21
        '
        Me.Label21.AutoSize = True
        Me.Label21.Location = New System.Drawing.Point(6, 41)
        Me.Label21.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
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
        Me.Button6.Location = New System.Drawing.Point(97, 6)
        Me.Button6.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.Button6.Name = "Button6"
        Me.Button6.Size = New System.Drawing.Size(23, 23)
        Me.Button6.TabIndex = 26
        Me.Button6.UseVisualStyleBackColor = True
        '
        'TxtFileImmagine
        '
        Me.TxtFileImmagine.BackColor = System.Drawing.Color.WhiteSmoke
        Me.TxtFileImmagine.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.TxtFileImmagine.Location = New System.Drawing.Point(122, 7)
        Me.TxtFileImmagine.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.TxtFileImmagine.Name = "TxtFileImmagine"
        Me.TxtFileImmagine.ReadOnly = True
        Me.TxtFileImmagine.Size = New System.Drawing.Size(377, 23)
        Me.TxtFileImmagine.TabIndex = 25
        '
        'TabControl1
        '
        Me.TabControl1.Controls.Add(Me.TabPage1)
        Me.TabControl1.Controls.Add(Me.TabPage2)
        Me.TabControl1.Location = New System.Drawing.Point(12, 13)
        Me.TabControl1.Name = "TabControl1"
        Me.TabControl1.SelectedIndex = 0
        Me.TabControl1.Size = New System.Drawing.Size(280, 272)
        Me.TabControl1.TabIndex = 34
        '
        'TabPage1
        '
        Me.TabPage1.Controls.Add(Me.ListView1)
        Me.TabPage1.Controls.Add(Me.Panel5)
        Me.TabPage1.Controls.Add(Me.TSpunti)
        Me.TabPage1.Location = New System.Drawing.Point(4, 24)
        Me.TabPage1.Name = "TabPage1"
        Me.TabPage1.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage1.Size = New System.Drawing.Size(272, 244)
        Me.TabPage1.TabIndex = 0
        Me.TabPage1.Text = "Vertici Esterni"
        Me.TabPage1.UseVisualStyleBackColor = True
        '
        'TabPage2
        '
        Me.TabPage2.Controls.Add(Me.ListView2)
        Me.TabPage2.Controls.Add(Me.Panel1)
        Me.TabPage2.Controls.Add(Me.TSpuntiInt)
        Me.TabPage2.Location = New System.Drawing.Point(4, 24)
        Me.TabPage2.Name = "TabPage2"
        Me.TabPage2.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage2.Size = New System.Drawing.Size(272, 244)
        Me.TabPage2.TabIndex = 1
        Me.TabPage2.Text = "Vertici Interni (Buco)"
        Me.TabPage2.UseVisualStyleBackColor = True
        '
        'ListView2
        '
        Me.ListView2.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.ListView2.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnHeader1, Me.ColumnHeader2, Me.ColumnHeader3, Me.ColumnHeader4})
        Me.ListView2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ListView2.FullRowSelect = True
        Me.ListView2.Location = New System.Drawing.Point(3, 3)
        Me.ListView2.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.ListView2.Name = "ListView2"
        Me.ListView2.Size = New System.Drawing.Size(266, 151)
        Me.ListView2.TabIndex = 36
        Me.ListView2.UseCompatibleStateImageBehavior = False
        Me.ListView2.View = System.Windows.Forms.View.Details
        '
        'ColumnHeader1
        '
        Me.ColumnHeader1.Text = "N."
        Me.ColumnHeader1.Width = 30
        '
        'ColumnHeader2
        '
        Me.ColumnHeader2.Text = "X"
        Me.ColumnHeader2.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.ColumnHeader2.Width = 75
        '
        'ColumnHeader3
        '
        Me.ColumnHeader3.Text = "Y"
        Me.ColumnHeader3.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.ColumnHeader3.Width = 75
        '
        'ColumnHeader4
        '
        Me.ColumnHeader4.Text = "Z"
        Me.ColumnHeader4.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.ColumnHeader4.Width = 75
        '
        'Panel1
        '
        Me.Panel1.BackColor = System.Drawing.Color.WhiteSmoke
        Me.Panel1.Controls.Add(Me.Label3)
        Me.Panel1.Controls.Add(Me.BtnAnnullaPInt)
        Me.Panel1.Controls.Add(Me.TextBox4)
        Me.Panel1.Controls.Add(Me.BtnRegPint)
        Me.Panel1.Controls.Add(Me.TextBox6)
        Me.Panel1.Controls.Add(Me.TextBox7)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.Panel1.Location = New System.Drawing.Point(3, 154)
        Me.Panel1.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(266, 62)
        Me.Panel1.TabIndex = 35
        Me.Panel1.Visible = False
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.ForeColor = System.Drawing.Color.Blue
        Me.Label3.Location = New System.Drawing.Point(6, 6)
        Me.Label3.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(13, 15)
        Me.Label3.TabIndex = 32
        Me.Label3.Text = "0"
        '
        'BtnAnnullaPInt
        '
        Me.BtnAnnullaPInt.BackColor = System.Drawing.SystemColors.Control
        Me.BtnAnnullaPInt.Location = New System.Drawing.Point(186, 32)
        Me.BtnAnnullaPInt.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.BtnAnnullaPInt.Name = "BtnAnnullaPInt"
        Me.BtnAnnullaPInt.Size = New System.Drawing.Size(70, 27)
        Me.BtnAnnullaPInt.TabIndex = 31
        Me.BtnAnnullaPInt.Text = "Chiudi"
        Me.BtnAnnullaPInt.UseVisualStyleBackColor = False
        '
        'TextBox4
        '
        Me.TextBox4.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.TextBox4.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.TextBox4.Location = New System.Drawing.Point(35, 3)
        Me.TextBox4.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.TextBox4.Name = "TextBox4"
        Me.TextBox4.Size = New System.Drawing.Size(70, 23)
        Me.TextBox4.TabIndex = 4
        Me.TextBox4.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'BtnRegPint
        '
        Me.BtnRegPint.BackColor = System.Drawing.SystemColors.Control
        Me.BtnRegPint.Location = New System.Drawing.Point(35, 32)
        Me.BtnRegPint.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.BtnRegPint.Name = "BtnRegPint"
        Me.BtnRegPint.Size = New System.Drawing.Size(146, 27)
        Me.BtnRegPint.TabIndex = 30
        Me.BtnRegPint.Text = "Aggiungi"
        Me.BtnRegPint.UseVisualStyleBackColor = False
        '
        'TextBox6
        '
        Me.TextBox6.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.TextBox6.Location = New System.Drawing.Point(111, 3)
        Me.TextBox6.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.TextBox6.Name = "TextBox6"
        Me.TextBox6.Size = New System.Drawing.Size(70, 23)
        Me.TextBox6.TabIndex = 6
        Me.TextBox6.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'TextBox7
        '
        Me.TextBox7.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.TextBox7.Location = New System.Drawing.Point(186, 3)
        Me.TextBox7.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.TextBox7.Name = "TextBox7"
        Me.TextBox7.Size = New System.Drawing.Size(70, 23)
        Me.TextBox7.TabIndex = 8
        Me.TextBox7.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'TSpuntiInt
        '
        Me.TSpuntiInt.BackColor = System.Drawing.Color.Transparent
        Me.TSpuntiInt.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.TSpuntiInt.Font = New System.Drawing.Font("Segoe UI", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TSpuntiInt.GripMargin = New System.Windows.Forms.Padding(0)
        Me.TSpuntiInt.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.TSaddPInt, Me.TSmodPInt, Me.TSdelPInt, Me.TSdelAllPInt})
        Me.TSpuntiInt.Location = New System.Drawing.Point(3, 216)
        Me.TSpuntiInt.Name = "TSpuntiInt"
        Me.TSpuntiInt.Padding = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.TSpuntiInt.RenderMode = System.Windows.Forms.ToolStripRenderMode.System
        Me.TSpuntiInt.Size = New System.Drawing.Size(266, 25)
        Me.TSpuntiInt.TabIndex = 34
        '
        'TSaddPInt
        '
        Me.TSaddPInt.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.TSaddPInt.Image = My.Resources.Resources.Polilinea
        Me.TSaddPInt.ImageTransparentColor = System.Drawing.Color.Transparent
        Me.TSaddPInt.Margin = New System.Windows.Forms.Padding(0)
        Me.TSaddPInt.Name = "TSaddPInt"
        Me.TSaddPInt.Size = New System.Drawing.Size(23, 25)
        Me.TSaddPInt.Text = "Aggiungi"
        Me.TSaddPInt.ToolTipText = "Aggiungi Vertice Interno"
        '
        'TSmodPInt
        '
        Me.TSmodPInt.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.TSmodPInt.Image = My.Resources.Resources.PolilineaMod
        Me.TSmodPInt.ImageTransparentColor = System.Drawing.Color.Transparent
        Me.TSmodPInt.Margin = New System.Windows.Forms.Padding(0)
        Me.TSmodPInt.Name = "TSmodPInt"
        Me.TSmodPInt.Size = New System.Drawing.Size(23, 25)
        Me.TSmodPInt.Text = "Modifica"
        Me.TSmodPInt.ToolTipText = "Modifica"
        '
        'TSdelPInt
        '
        Me.TSdelPInt.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.TSdelPInt.Image = My.Resources.Resources.PolilineaDel
        Me.TSdelPInt.ImageTransparentColor = System.Drawing.Color.Transparent
        Me.TSdelPInt.Margin = New System.Windows.Forms.Padding(0)
        Me.TSdelPInt.Name = "TSdelPInt"
        Me.TSdelPInt.Size = New System.Drawing.Size(23, 25)
        Me.TSdelPInt.Text = "Rimuovi"
        Me.TSdelPInt.ToolTipText = "Rimuovi"
        '
        'TSdelAllPInt
        '
        Me.TSdelAllPInt.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.TSdelAllPInt.Image = My.Resources.Resources.Cestino_pieno
        Me.TSdelAllPInt.ImageTransparentColor = System.Drawing.Color.Transparent
        Me.TSdelAllPInt.Name = "TSdelAllPInt"
        Me.TSdelAllPInt.Size = New System.Drawing.Size(23, 22)
        Me.TSdelAllPInt.Text = "Rimuovi Tutti"
        '
        'FrmSuperficie
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(7.0!, 15.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.Button2
        Me.ClientSize = New System.Drawing.Size(530, 412)
        Me.Controls.Add(Me.PanelImmagine)
        Me.Controls.Add(Me.TabControl1)
        Me.Controls.Add(Me.Button2)
        Me.Controls.Add(Me.Button1)
        Me.Controls.Add(Me.PicSup)
        Me.Controls.Add(Me.Panel3)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FrmSuperficie"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Superficie"
        Me.Panel5.ResumeLayout(False)
        Me.Panel5.PerformLayout()
        Me.TSpunti.ResumeLayout(False)
        Me.TSpunti.PerformLayout()
        Me.Panel3.ResumeLayout(False)
        Me.Panel3.PerformLayout()
        Me.ToolStrip1.ResumeLayout(False)
        Me.ToolStrip1.PerformLayout()
        CType(Me.PicSup, System.ComponentModel.ISupportInitialize).EndInit()
        Me.PanelImmagine.ResumeLayout(False)
        Me.PanelImmagine.PerformLayout()
        Me.TabControl1.ResumeLayout(False)
        Me.TabPage1.ResumeLayout(False)
        Me.TabPage1.PerformLayout()
        Me.TabPage2.ResumeLayout(False)
        Me.TabPage2.PerformLayout()
        Me.Panel1.ResumeLayout(False)
        Me.Panel1.PerformLayout()
        Me.TSpuntiInt.ResumeLayout(False)
        Me.TSpuntiInt.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents ListView1 As System.Windows.Forms.ListView
    Friend WithEvents N As System.Windows.Forms.ColumnHeader
    Friend WithEvents X As System.Windows.Forms.ColumnHeader
    Friend WithEvents Y As System.Windows.Forms.ColumnHeader
    Friend WithEvents Z As System.Windows.Forms.ColumnHeader
    Friend WithEvents Panel5 As System.Windows.Forms.Panel
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents BtnAnnullaPunto As System.Windows.Forms.Button
    Friend WithEvents TextBox1 As System.Windows.Forms.TextBox
    Friend WithEvents BtnRegPunto As System.Windows.Forms.Button
    Friend WithEvents TextBox2 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox3 As System.Windows.Forms.TextBox
    Friend WithEvents TSpunti As System.Windows.Forms.ToolStrip
    Friend WithEvents TSadd As System.Windows.Forms.ToolStripButton
    Friend WithEvents TSMod As System.Windows.Forms.ToolStripButton
    Friend WithEvents TSdel As System.Windows.Forms.ToolStripButton
    Friend WithEvents Panel3 As System.Windows.Forms.Panel
    Friend WithEvents TextBox5 As System.Windows.Forms.TextBox
    Friend WithEvents CBtipoLin As System.Windows.Forms.ComboBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Button3 As System.Windows.Forms.Button
    Friend WithEvents Label14 As System.Windows.Forms.Label
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents PicSup As System.Windows.Forms.PictureBox
    Friend WithEvents Button2 As System.Windows.Forms.Button
    Friend WithEvents Button1 As System.Windows.Forms.Button
    Friend WithEvents ColorDialog1 As System.Windows.Forms.ColorDialog
    Friend WithEvents OpenFileDialog1 As System.Windows.Forms.OpenFileDialog
    Friend WithEvents Label13 As System.Windows.Forms.Label
    Friend WithEvents Button4 As System.Windows.Forms.Button
    Public WithEvents TxtCampituraOggetti As System.Windows.Forms.TextBox
    Friend WithEvents ToolStrip1 As System.Windows.Forms.ToolStrip
    Friend WithEvents ToolStripButton1 As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripButton2 As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripButton3 As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripButton4 As System.Windows.Forms.ToolStripButton
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents PanelImmagine As System.Windows.Forms.Panel
    Friend WithEvents BtnApply As System.Windows.Forms.Button
    Friend WithEvents Label19 As System.Windows.Forms.Label
    Friend WithEvents TxtScalaYImg As System.Windows.Forms.TextBox
    Friend WithEvents Label20 As System.Windows.Forms.Label
    Friend WithEvents TxtScalaXImg As System.Windows.Forms.TextBox
    Friend WithEvents Label21 As System.Windows.Forms.Label
    Friend WithEvents Button6 As System.Windows.Forms.Button
    Friend WithEvents TxtFileImmagine As System.Windows.Forms.TextBox
    Friend WithEvents TxtAlfaImg As System.Windows.Forms.TextBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents CmbImageLayout As System.Windows.Forms.ComboBox
    Friend WithEvents Label16 As System.Windows.Forms.Label
    Friend WithEvents TabControl1 As System.Windows.Forms.TabControl
    Friend WithEvents TabPage1 As System.Windows.Forms.TabPage
    Friend WithEvents TabPage2 As System.Windows.Forms.TabPage
    Friend WithEvents ListView2 As System.Windows.Forms.ListView
    Friend WithEvents ColumnHeader1 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader2 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader3 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader4 As System.Windows.Forms.ColumnHeader
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents BtnAnnullaPInt As System.Windows.Forms.Button
    Friend WithEvents TextBox4 As System.Windows.Forms.TextBox
    Friend WithEvents BtnRegPint As System.Windows.Forms.Button
    Friend WithEvents TextBox6 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox7 As System.Windows.Forms.TextBox
    Friend WithEvents TSpuntiInt As System.Windows.Forms.ToolStrip
    Friend WithEvents TSaddPInt As System.Windows.Forms.ToolStripButton
    Friend WithEvents TSmodPInt As System.Windows.Forms.ToolStripButton
    Friend WithEvents TSdelPInt As System.Windows.Forms.ToolStripButton
    Friend WithEvents TSdelAllPInt As System.Windows.Forms.ToolStripButton
End Class

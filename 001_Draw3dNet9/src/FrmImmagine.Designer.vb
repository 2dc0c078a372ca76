<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class FrmImmagine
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
    'Non modificarla nell'editor del codice.
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.BtnAnnulla = New System.Windows.Forms.Button()
        Me.TxtFileImmagine = New System.Windows.Forms.TextBox()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.TxtZ = New System.Windows.Forms.TextBox()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.TxtY = New System.Windows.Forms.TextBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.TxtX = New System.Windows.Forms.TextBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.BtnRegistra = New System.Windows.Forms.Button()
        Me.PicImmagine = New System.Windows.Forms.PictureBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Panel7 = New System.Windows.Forms.Panel()
        Me.PictureBox4 = New System.Windows.Forms.PictureBox()
        Me.PictureBox3 = New System.Windows.Forms.PictureBox()
        Me.Label12 = New System.Windows.Forms.Label()
        Me.TxtGamma = New System.Windows.Forms.TextBox()
        Me.PictureBox2 = New System.Windows.Forms.PictureBox()
        Me.Label13 = New System.Windows.Forms.Label()
        Me.TxtBeta = New System.Windows.Forms.TextBox()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.TxtAlfa = New System.Windows.Forms.TextBox()
        Me.Label14 = New System.Windows.Forms.Label()
        Me.Panel2 = New System.Windows.Forms.Panel()
        Me.Label15 = New System.Windows.Forms.Label()
        Me.Label16 = New System.Windows.Forms.Label()
        Me.TextBox1 = New System.Windows.Forms.TextBox()
        Me.TextBox2 = New System.Windows.Forms.TextBox()
        Me.lblH = New System.Windows.Forms.Label()
        Me.lblW = New System.Windows.Forms.Label()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.CmbImageLayout = New System.Windows.Forms.ComboBox()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.PictureBox5 = New System.Windows.Forms.PictureBox()
        Me.PictureBox1 = New System.Windows.Forms.PictureBox()
        Me.TxtH = New System.Windows.Forms.TextBox()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.TxtL = New System.Windows.Forms.TextBox()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.BtnSfoglia = New System.Windows.Forms.Button()
        Me.OpenFileDialog1 = New System.Windows.Forms.OpenFileDialog()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.PanelImmagine = New System.Windows.Forms.Panel()
        Me.TxtAngTrama = New System.Windows.Forms.TextBox()
        Me.Label17 = New System.Windows.Forms.Label()
        Me.TxtScalaYImg = New System.Windows.Forms.TextBox()
        Me.Label20 = New System.Windows.Forms.Label()
        Me.TxtScalaXImg = New System.Windows.Forms.TextBox()
        Me.Label21 = New System.Windows.Forms.Label()
        Me.Panel1.SuspendLayout()
        CType(Me.PicImmagine, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Panel7.SuspendLayout()
        CType(Me.PictureBox4, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PictureBox3, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PictureBox2, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Panel2.SuspendLayout()
        CType(Me.PictureBox5, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.PanelImmagine.SuspendLayout()
        Me.SuspendLayout()
        '
        'BtnAnnulla
        '
        Me.BtnAnnulla.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.BtnAnnulla.Location = New System.Drawing.Point(297, 426)
        Me.BtnAnnulla.Name = "BtnAnnulla"
        Me.BtnAnnulla.Size = New System.Drawing.Size(107, 23)
        Me.BtnAnnulla.TabIndex = 53
        Me.BtnAnnulla.Text = "Esci"
        Me.BtnAnnulla.UseVisualStyleBackColor = True
        '
        'TxtFileImmagine
        '
        Me.TxtFileImmagine.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.TxtFileImmagine.Location = New System.Drawing.Point(99, 7)
        Me.TxtFileImmagine.Name = "TxtFileImmagine"
        Me.TxtFileImmagine.Size = New System.Drawing.Size(299, 23)
        Me.TxtFileImmagine.TabIndex = 49
        '
        'Panel1
        '
        Me.Panel1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel1.Controls.Add(Me.TxtZ)
        Me.Panel1.Controls.Add(Me.Label5)
        Me.Panel1.Controls.Add(Me.TxtY)
        Me.Panel1.Controls.Add(Me.Label4)
        Me.Panel1.Controls.Add(Me.Label2)
        Me.Panel1.Controls.Add(Me.TxtX)
        Me.Panel1.Controls.Add(Me.Label3)
        Me.Panel1.Location = New System.Drawing.Point(12, 36)
        Me.Panel1.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(140, 100)
        Me.Panel1.TabIndex = 48
        '
        'TxtZ
        '
        Me.TxtZ.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.TxtZ.Location = New System.Drawing.Point(78, 70)
        Me.TxtZ.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.TxtZ.Name = "TxtZ"
        Me.TxtZ.Size = New System.Drawing.Size(54, 23)
        Me.TxtZ.TabIndex = 8
        Me.TxtZ.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(6, 72)
        Me.Label5.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(68, 15)
        Me.Label5.TabIndex = 7
        Me.Label5.Text = "Quota     Z1"
        '
        'TxtY
        '
        Me.TxtY.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.TxtY.Location = New System.Drawing.Point(78, 46)
        Me.TxtY.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.TxtY.Name = "TxtY"
        Me.TxtY.Size = New System.Drawing.Size(54, 23)
        Me.TxtY.TabIndex = 6
        Me.TxtY.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(6, 48)
        Me.Label4.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(69, 15)
        Me.Label4.TabIndex = 5
        Me.Label4.Text = "Ordinata Y1"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.ForeColor = System.Drawing.Color.Blue
        Me.Label2.Location = New System.Drawing.Point(6, 3)
        Me.Label2.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(57, 15)
        Me.Label2.TabIndex = 2
        Me.Label2.Text = "Posizione"
        '
        'TxtX
        '
        Me.TxtX.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.TxtX.Location = New System.Drawing.Point(78, 21)
        Me.TxtX.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.TxtX.Name = "TxtX"
        Me.TxtX.Size = New System.Drawing.Size(54, 23)
        Me.TxtX.TabIndex = 4
        Me.TxtX.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(6, 24)
        Me.Label3.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(70, 15)
        Me.Label3.TabIndex = 3
        Me.Label3.Text = "Ascissa    X1"
        '
        'BtnRegistra
        '
        Me.BtnRegistra.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.BtnRegistra.Location = New System.Drawing.Point(158, 426)
        Me.BtnRegistra.Name = "BtnRegistra"
        Me.BtnRegistra.Size = New System.Drawing.Size(133, 23)
        Me.BtnRegistra.TabIndex = 52
        Me.BtnRegistra.Text = "Registra"
        Me.BtnRegistra.UseVisualStyleBackColor = True
        '
        'PicImmagine
        '
        Me.PicImmagine.BackColor = System.Drawing.Color.White
        Me.PicImmagine.BackgroundImage = My.Resources.Resources.IconaLarge
        Me.PicImmagine.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.PicImmagine.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.PicImmagine.Cursor = System.Windows.Forms.Cursors.Cross
        Me.PicImmagine.Location = New System.Drawing.Point(158, 37)
        Me.PicImmagine.Name = "PicImmagine"
        Me.PicImmagine.Size = New System.Drawing.Size(269, 287)
        Me.PicImmagine.TabIndex = 51
        Me.PicImmagine.TabStop = False
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(12, 9)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(81, 21)
        Me.Label1.TabIndex = 50
        Me.Label1.Text = "File Immagine"
        Me.Label1.UseCompatibleTextRendering = True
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
        Me.Panel7.Controls.Add(Me.Label6)
        Me.Panel7.Controls.Add(Me.TxtAlfa)
        Me.Panel7.Controls.Add(Me.Label14)
        Me.Panel7.Location = New System.Drawing.Point(12, 142)
        Me.Panel7.Name = "Panel7"
        Me.Panel7.Size = New System.Drawing.Size(140, 100)
        Me.Panel7.TabIndex = 54
        '
        'PictureBox4
        '
        Me.PictureBox4.BackgroundImage = My.Resources.Resources.ruotaZ
        Me.PictureBox4.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Zoom
        Me.PictureBox4.Location = New System.Drawing.Point(6, 70)
        Me.PictureBox4.Name = "PictureBox4"
        Me.PictureBox4.Size = New System.Drawing.Size(20, 20)
        Me.PictureBox4.TabIndex = 25
        Me.PictureBox4.TabStop = False
        '
        'PictureBox3
        '
        Me.PictureBox3.BackgroundImage = My.Resources.Resources.ruotaY
        Me.PictureBox3.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Zoom
        Me.PictureBox3.Location = New System.Drawing.Point(6, 46)
        Me.PictureBox3.Name = "PictureBox3"
        Me.PictureBox3.Size = New System.Drawing.Size(20, 20)
        Me.PictureBox3.TabIndex = 24
        Me.PictureBox3.TabStop = False
        '
        'Label12
        '
        Me.Label12.AutoSize = True
        Me.Label12.Font = New System.Drawing.Font("Symbol", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(2, Byte))
        Me.Label12.Location = New System.Drawing.Point(59, 73)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(12, 15)
        Me.Label12.TabIndex = 23
        Me.Label12.Text = "g"
        '
        'TxtGamma
        '
        Me.TxtGamma.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.TxtGamma.Location = New System.Drawing.Point(78, 70)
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
        Me.PictureBox2.Location = New System.Drawing.Point(6, 21)
        Me.PictureBox2.Name = "PictureBox2"
        Me.PictureBox2.Size = New System.Drawing.Size(20, 20)
        Me.PictureBox2.TabIndex = 21
        Me.PictureBox2.TabStop = False
        '
        'Label13
        '
        Me.Label13.AutoSize = True
        Me.Label13.Font = New System.Drawing.Font("Symbol", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(2, Byte))
        Me.Label13.Location = New System.Drawing.Point(59, 49)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(14, 15)
        Me.Label13.TabIndex = 7
        Me.Label13.Text = "b"
        '
        'TxtBeta
        '
        Me.TxtBeta.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.TxtBeta.Location = New System.Drawing.Point(78, 46)
        Me.TxtBeta.Name = "TxtBeta"
        Me.TxtBeta.Size = New System.Drawing.Size(54, 23)
        Me.TxtBeta.TabIndex = 6
        Me.TxtBeta.Text = "0"
        Me.TxtBeta.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.ForeColor = System.Drawing.Color.Blue
        Me.Label6.Location = New System.Drawing.Point(6, 3)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(97, 15)
        Me.Label6.TabIndex = 2
        Me.Label6.Text = "Angoli rotazione "
        '
        'TxtAlfa
        '
        Me.TxtAlfa.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.TxtAlfa.Location = New System.Drawing.Point(78, 21)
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
        Me.Label14.Location = New System.Drawing.Point(59, 23)
        Me.Label14.Name = "Label14"
        Me.Label14.Size = New System.Drawing.Size(15, 15)
        Me.Label14.TabIndex = 3
        Me.Label14.Text = "a"
        '
        'Panel2
        '
        Me.Panel2.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel2.Controls.Add(Me.Label15)
        Me.Panel2.Controls.Add(Me.Label16)
        Me.Panel2.Controls.Add(Me.TextBox1)
        Me.Panel2.Controls.Add(Me.TextBox2)
        Me.Panel2.Controls.Add(Me.lblH)
        Me.Panel2.Controls.Add(Me.lblW)
        Me.Panel2.Controls.Add(Me.Label7)
        Me.Panel2.Location = New System.Drawing.Point(12, 248)
        Me.Panel2.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(140, 76)
        Me.Panel2.TabIndex = 55
        '
        'Label15
        '
        Me.Label15.AutoSize = True
        Me.Label15.Location = New System.Drawing.Point(6, 44)
        Me.Label15.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label15.Name = "Label15"
        Me.Label15.Size = New System.Drawing.Size(40, 15)
        Me.Label15.TabIndex = 32
        Me.Label15.Text = "H (px)"
        '
        'Label16
        '
        Me.Label16.AutoSize = True
        Me.Label16.Location = New System.Drawing.Point(6, 21)
        Me.Label16.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label16.Name = "Label16"
        Me.Label16.Size = New System.Drawing.Size(37, 15)
        Me.Label16.TabIndex = 31
        Me.Label16.Text = "L (px)"
        '
        'TextBox1
        '
        Me.TextBox1.BackColor = System.Drawing.SystemColors.MenuBar
        Me.TextBox1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.TextBox1.Location = New System.Drawing.Point(78, 42)
        Me.TextBox1.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.TextBox1.Name = "TextBox1"
        Me.TextBox1.Size = New System.Drawing.Size(54, 23)
        Me.TextBox1.TabIndex = 30
        Me.TextBox1.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'TextBox2
        '
        Me.TextBox2.BackColor = System.Drawing.SystemColors.MenuBar
        Me.TextBox2.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.TextBox2.Location = New System.Drawing.Point(78, 18)
        Me.TextBox2.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.TextBox2.Name = "TextBox2"
        Me.TextBox2.Size = New System.Drawing.Size(54, 23)
        Me.TextBox2.TabIndex = 29
        Me.TextBox2.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'lblH
        '
        Me.lblH.AutoSize = True
        Me.lblH.Location = New System.Drawing.Point(49, 44)
        Me.lblH.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblH.Name = "lblH"
        Me.lblH.Size = New System.Drawing.Size(22, 15)
        Me.lblH.TabIndex = 26
        Me.lblH.Text = "0,0"
        '
        'lblW
        '
        Me.lblW.AutoSize = True
        Me.lblW.Location = New System.Drawing.Point(49, 21)
        Me.lblW.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblW.Name = "lblW"
        Me.lblW.Size = New System.Drawing.Size(22, 15)
        Me.lblW.TabIndex = 25
        Me.lblW.Text = "0,0"
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.ForeColor = System.Drawing.Color.Black
        Me.Label7.Location = New System.Drawing.Point(6, 3)
        Me.Label7.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(115, 15)
        Me.Label7.TabIndex = 24
        Me.Label7.Text = "Dimensioni Img. File"
        '
        'CmbImageLayout
        '
        Me.CmbImageLayout.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.CmbImageLayout.FormattingEnabled = True
        Me.CmbImageLayout.Items.AddRange(New Object() {"Nessuna", "Ripeti", "Ripeti Specchiando", "Stira"})
        Me.CmbImageLayout.Location = New System.Drawing.Point(283, 58)
        Me.CmbImageLayout.Name = "CmbImageLayout"
        Me.CmbImageLayout.Size = New System.Drawing.Size(107, 23)
        Me.CmbImageLayout.TabIndex = 28
        Me.ToolTip1.SetToolTip(Me.CmbImageLayout, "Modalità Riempimento Area LxH con Immagine selezionata")
        '
        'Label11
        '
        Me.Label11.AutoSize = True
        Me.Label11.ForeColor = System.Drawing.Color.Black
        Me.Label11.Location = New System.Drawing.Point(217, 58)
        Me.Label11.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(41, 21)
        Me.Label11.TabIndex = 27
        Me.Label11.Text = "Layout"
        Me.Label11.UseCompatibleTextRendering = True
        '
        'PictureBox5
        '
        Me.PictureBox5.BackgroundImage = My.Resources.Resources.Altezza
        Me.PictureBox5.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Center
        Me.PictureBox5.Cursor = System.Windows.Forms.Cursors.Hand
        Me.PictureBox5.Location = New System.Drawing.Point(121, 34)
        Me.PictureBox5.Name = "PictureBox5"
        Me.PictureBox5.Size = New System.Drawing.Size(20, 20)
        Me.PictureBox5.TabIndex = 23
        Me.PictureBox5.TabStop = False
        Me.ToolTip1.SetToolTip(Me.PictureBox5, "Proporzionale ad L")
        '
        'PictureBox1
        '
        Me.PictureBox1.BackgroundImage = My.Resources.Resources.Larghezza
        Me.PictureBox1.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Center
        Me.PictureBox1.Cursor = System.Windows.Forms.Cursors.Hand
        Me.PictureBox1.Location = New System.Drawing.Point(121, 6)
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.Size = New System.Drawing.Size(20, 20)
        Me.PictureBox1.TabIndex = 22
        Me.PictureBox1.TabStop = False
        Me.ToolTip1.SetToolTip(Me.PictureBox1, "Proporzionale ad H")
        '
        'TxtH
        '
        Me.TxtH.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.TxtH.Location = New System.Drawing.Point(144, 31)
        Me.TxtH.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.TxtH.Name = "TxtH"
        Me.TxtH.Size = New System.Drawing.Size(54, 23)
        Me.TxtH.TabIndex = 6
        Me.TxtH.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.ForeColor = System.Drawing.Color.Blue
        Me.Label9.Location = New System.Drawing.Point(6, 7)
        Me.Label9.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(79, 15)
        Me.Label9.TabIndex = 2
        Me.Label9.Text = "Ridimensiona"
        '
        'TxtL
        '
        Me.TxtL.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.TxtL.Location = New System.Drawing.Point(144, 5)
        Me.TxtL.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.TxtL.Name = "TxtL"
        Me.TxtL.Size = New System.Drawing.Size(54, 23)
        Me.TxtL.TabIndex = 4
        Me.TxtL.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Location = New System.Drawing.Point(98, 36)
        Me.Label8.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(16, 15)
        Me.Label8.TabIndex = 5
        Me.Label8.Text = "H"
        '
        'Label10
        '
        Me.Label10.AutoSize = True
        Me.Label10.Location = New System.Drawing.Point(101, 7)
        Me.Label10.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(13, 15)
        Me.Label10.TabIndex = 3
        Me.Label10.Text = "L"
        '
        'BtnSfoglia
        '
        Me.BtnSfoglia.BackgroundImage = My.Resources.Resources.trova
        Me.BtnSfoglia.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Zoom
        Me.BtnSfoglia.FlatAppearance.BorderSize = 0
        Me.BtnSfoglia.Location = New System.Drawing.Point(405, 7)
        Me.BtnSfoglia.Margin = New System.Windows.Forms.Padding(0)
        Me.BtnSfoglia.Name = "BtnSfoglia"
        Me.BtnSfoglia.Size = New System.Drawing.Size(23, 23)
        Me.BtnSfoglia.TabIndex = 56
        Me.BtnSfoglia.UseVisualStyleBackColor = True
        '
        'OpenFileDialog1
        '
        Me.OpenFileDialog1.FileName = "OpenFileDialog1"
        '
        'PanelImmagine
        '
        Me.PanelImmagine.BackColor = System.Drawing.SystemColors.Control
        Me.PanelImmagine.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.PanelImmagine.Controls.Add(Me.TxtAngTrama)
        Me.PanelImmagine.Controls.Add(Me.Label17)
        Me.PanelImmagine.Controls.Add(Me.TxtScalaYImg)
        Me.PanelImmagine.Controls.Add(Me.CmbImageLayout)
        Me.PanelImmagine.Controls.Add(Me.Label11)
        Me.PanelImmagine.Controls.Add(Me.Label20)
        Me.PanelImmagine.Controls.Add(Me.TxtScalaXImg)
        Me.PanelImmagine.Controls.Add(Me.Label21)
        Me.PanelImmagine.Controls.Add(Me.Label9)
        Me.PanelImmagine.Controls.Add(Me.PictureBox5)
        Me.PanelImmagine.Controls.Add(Me.Label10)
        Me.PanelImmagine.Controls.Add(Me.PictureBox1)
        Me.PanelImmagine.Controls.Add(Me.Label8)
        Me.PanelImmagine.Controls.Add(Me.TxtH)
        Me.PanelImmagine.Controls.Add(Me.TxtL)
        Me.PanelImmagine.Location = New System.Drawing.Point(13, 330)
        Me.PanelImmagine.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.PanelImmagine.Name = "PanelImmagine"
        Me.PanelImmagine.Size = New System.Drawing.Size(414, 90)
        Me.PanelImmagine.TabIndex = 57
        '
        'TxtAngTrama
        '
        Me.TxtAngTrama.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.TxtAngTrama.Location = New System.Drawing.Point(144, 57)
        Me.TxtAngTrama.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.TxtAngTrama.Name = "TxtAngTrama"
        Me.TxtAngTrama.Size = New System.Drawing.Size(54, 23)
        Me.TxtAngTrama.TabIndex = 36
        Me.TxtAngTrama.Text = "0"
        Me.TxtAngTrama.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Label17
        '
        Me.Label17.AutoSize = True
        Me.Label17.Location = New System.Drawing.Point(88, 60)
        Me.Label17.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label17.Name = "Label17"
        Me.Label17.Size = New System.Drawing.Size(53, 15)
        Me.Label17.TabIndex = 35
        Me.Label17.Text = "a° Trama"
        '
        'TxtScalaYImg
        '
        Me.TxtScalaYImg.BackColor = System.Drawing.Color.Lavender
        Me.TxtScalaYImg.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.TxtScalaYImg.Location = New System.Drawing.Point(336, 31)
        Me.TxtScalaYImg.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.TxtScalaYImg.Name = "TxtScalaYImg"
        Me.TxtScalaYImg.Size = New System.Drawing.Size(54, 23)
        Me.TxtScalaYImg.TabIndex = 2
        Me.TxtScalaYImg.Text = "1,00"
        Me.TxtScalaYImg.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Label20
        '
        Me.Label20.AutoSize = True
        Me.Label20.Location = New System.Drawing.Point(217, 34)
        Me.Label20.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label20.Name = "Label20"
        Me.Label20.Size = New System.Drawing.Size(81, 15)
        Me.Label20.TabIndex = 29
        Me.Label20.Text = "Scala Verticale"
        '
        'TxtScalaXImg
        '
        Me.TxtScalaXImg.BackColor = System.Drawing.Color.Aqua
        Me.TxtScalaXImg.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.TxtScalaXImg.Location = New System.Drawing.Point(336, 5)
        Me.TxtScalaXImg.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.TxtScalaXImg.Name = "TxtScalaXImg"
        Me.TxtScalaXImg.Size = New System.Drawing.Size(54, 23)
        Me.TxtScalaXImg.TabIndex = 1
        Me.TxtScalaXImg.Text = "1,00"
        Me.TxtScalaXImg.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Label21
        '
        Me.Label21.AutoSize = True
        Me.Label21.Location = New System.Drawing.Point(217, 9)
        Me.Label21.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label21.Name = "Label21"
        Me.Label21.Size = New System.Drawing.Size(96, 15)
        Me.Label21.TabIndex = 27
        Me.Label21.Text = "Scala Orizzontale"
        '
        'FrmImmagine
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(7.0!, 15.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.BtnAnnulla
        Me.ClientSize = New System.Drawing.Size(436, 454)
        Me.Controls.Add(Me.PanelImmagine)
        Me.Controls.Add(Me.BtnSfoglia)
        Me.Controls.Add(Me.Panel2)
        Me.Controls.Add(Me.Panel7)
        Me.Controls.Add(Me.BtnAnnulla)
        Me.Controls.Add(Me.TxtFileImmagine)
        Me.Controls.Add(Me.Panel1)
        Me.Controls.Add(Me.BtnRegistra)
        Me.Controls.Add(Me.PicImmagine)
        Me.Controls.Add(Me.Label1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FrmImmagine"
        Me.Text = "Immagine"
        Me.Panel1.ResumeLayout(False)
        Me.Panel1.PerformLayout()
        CType(Me.PicImmagine, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Panel7.ResumeLayout(False)
        Me.Panel7.PerformLayout()
        CType(Me.PictureBox4, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PictureBox3, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PictureBox2, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Panel2.ResumeLayout(False)
        Me.Panel2.PerformLayout()
        CType(Me.PictureBox5, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.PanelImmagine.ResumeLayout(False)
        Me.PanelImmagine.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents BtnAnnulla As Button
    Friend WithEvents TxtFileImmagine As TextBox
    Friend WithEvents Panel1 As Panel
    Friend WithEvents TxtZ As TextBox
    Friend WithEvents Label5 As Label
    Friend WithEvents TxtY As TextBox
    Friend WithEvents Label4 As Label
    Friend WithEvents Label2 As Label
    Friend WithEvents TxtX As TextBox
    Friend WithEvents Label3 As Label
    Friend WithEvents BtnRegistra As Button
    Friend WithEvents PicImmagine As PictureBox
    Friend WithEvents Label1 As Label
    Friend WithEvents Panel7 As Panel
    Friend WithEvents PictureBox4 As PictureBox
    Friend WithEvents PictureBox3 As PictureBox
    Friend WithEvents Label12 As Label
    Friend WithEvents TxtGamma As TextBox
    Friend WithEvents PictureBox2 As PictureBox
    Friend WithEvents Label13 As Label
    Friend WithEvents TxtBeta As TextBox
    Friend WithEvents Label6 As Label
    Friend WithEvents TxtAlfa As TextBox
    Friend WithEvents Label14 As Label
    Friend WithEvents Panel2 As Panel
    Friend WithEvents TxtH As TextBox
    Friend WithEvents Label8 As Label
    Friend WithEvents Label9 As Label
    Friend WithEvents TxtL As TextBox
    Friend WithEvents Label10 As Label
    Friend WithEvents BtnSfoglia As Button
    Friend WithEvents PictureBox5 As PictureBox
    Friend WithEvents PictureBox1 As PictureBox
    Friend WithEvents OpenFileDialog1 As OpenFileDialog
    Friend WithEvents Label7 As Label
    Friend WithEvents lblH As Label
    Friend WithEvents lblW As Label
    Friend WithEvents ToolTip1 As ToolTip
    Friend WithEvents CmbImageLayout As ComboBox
    Friend WithEvents Label11 As Label
    Friend WithEvents TextBox1 As TextBox
    Friend WithEvents TextBox2 As TextBox
    Friend WithEvents Label15 As Label
    Friend WithEvents Label16 As Label
    Friend WithEvents PanelImmagine As Panel
    Friend WithEvents TxtAngTrama As TextBox
    Friend WithEvents Label17 As Label
    Friend WithEvents TxtScalaYImg As TextBox
    Friend WithEvents Label20 As Label
    Friend WithEvents TxtScalaXImg As TextBox
    Friend WithEvents Label21 As Label
End Class

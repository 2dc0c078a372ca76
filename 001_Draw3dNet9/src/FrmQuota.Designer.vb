<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FrmQuota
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
        Panel1 = New Panel()
        TextBox7 = New TextBox()
        Label16 = New Label()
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
        Panel2 = New Panel()
        txtCarattere = New TextBox()
        TextBox9 = New TextBox()
        Label10 = New Label()
        BtnCarattere = New Button()
        Button3 = New Button()
        Label15 = New Label()
        Label9 = New Label()
        Panel3 = New Panel()
        TextBox8 = New TextBox()
        ToolStrip1 = New ToolStrip()
        TSstile = New ToolStripDropDownButton()
        FrecciaChiusaToolStripMenuItem = New ToolStripMenuItem()
        FrecciaApertaToolStripMenuItem = New ToolStripMenuItem()
        AnelloToolStripMenuItem = New ToolStripMenuItem()
        ObliquoToolStripMenuItem = New ToolStripMenuItem()
        Label8 = New Label()
        Label1 = New Label()
        Panel4 = New Panel()
        PictureBox1 = New PictureBox()
        Button2 = New Button()
        Button1 = New Button()
        ColorDialog1 = New ColorDialog()
        FontDialog1 = New FontDialog()
        Panel1.SuspendLayout()
        Panel2.SuspendLayout()
        Panel3.SuspendLayout()
        ToolStrip1.SuspendLayout()
        Panel4.SuspendLayout()
        CType(PictureBox1, ComponentModel.ISupportInitialize).BeginInit()
        SuspendLayout()
        ' 
        ' Panel1
        ' 
        Panel1.BorderStyle = BorderStyle.FixedSingle
        Panel1.Controls.Add(TextBox7)
        Panel1.Controls.Add(Label16)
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
        Panel1.Location = New Point(13, 12)
        Panel1.Margin = New Padding(4, 3, 4, 3)
        Panel1.Name = "Panel1"
        Panel1.Size = New Size(175, 205)
        Panel1.TabIndex = 24
        ' 
        ' TextBox7
        ' 
        TextBox7.BorderStyle = BorderStyle.FixedSingle
        TextBox7.Location = New Point(95, 169)
        TextBox7.Margin = New Padding(4, 3, 4, 3)
        TextBox7.Name = "TextBox7"
        TextBox7.Size = New Size(69, 23)
        TextBox7.TabIndex = 31
        TextBox7.TextAlign = HorizontalAlignment.Center
        ' 
        ' Label16
        ' 
        Label16.AutoSize = True
        Label16.ForeColor = Color.FromArgb(CByte(0), CByte(0), CByte(192))
        Label16.Location = New Point(6, 172)
        Label16.Margin = New Padding(4, 0, 4, 0)
        Label16.Name = "Label16"
        Label16.Size = New Size(69, 15)
        Label16.TabIndex = 27
        Label16.Text = "Quota=0,00"
        ' 
        ' TextBox6
        ' 
        TextBox6.BorderStyle = BorderStyle.FixedSingle
        TextBox6.Location = New Point(95, 135)
        TextBox6.Margin = New Padding(4, 3, 4, 3)
        TextBox6.Name = "TextBox6"
        TextBox6.Size = New Size(69, 23)
        TextBox6.TabIndex = 15
        TextBox6.TextAlign = HorizontalAlignment.Center
        ' 
        ' Label12
        ' 
        Label12.AutoSize = True
        Label12.Location = New Point(67, 137)
        Label12.Margin = New Padding(4, 0, 4, 0)
        Label12.Name = "Label12"
        Label12.Size = New Size(20, 15)
        Label12.TabIndex = 14
        Label12.Text = "Z2"
        ' 
        ' TextBox5
        ' 
        TextBox5.BorderStyle = BorderStyle.FixedSingle
        TextBox5.Location = New Point(95, 110)
        TextBox5.Margin = New Padding(4, 3, 4, 3)
        TextBox5.Name = "TextBox5"
        TextBox5.Size = New Size(69, 23)
        TextBox5.TabIndex = 13
        TextBox5.TextAlign = HorizontalAlignment.Center
        ' 
        ' Label11
        ' 
        Label11.AutoSize = True
        Label11.Location = New Point(67, 112)
        Label11.Margin = New Padding(4, 0, 4, 0)
        Label11.Name = "Label11"
        Label11.Size = New Size(20, 15)
        Label11.TabIndex = 12
        Label11.Text = "Y2"
        ' 
        ' TextBox4
        ' 
        TextBox4.BorderStyle = BorderStyle.FixedSingle
        TextBox4.Location = New Point(95, 85)
        TextBox4.Margin = New Padding(4, 3, 4, 3)
        TextBox4.Name = "TextBox4"
        TextBox4.Size = New Size(69, 23)
        TextBox4.TabIndex = 11
        TextBox4.TextAlign = HorizontalAlignment.Center
        ' 
        ' Label7
        ' 
        Label7.AutoSize = True
        Label7.Location = New Point(67, 91)
        Label7.Margin = New Padding(4, 0, 4, 0)
        Label7.Name = "Label7"
        Label7.Size = New Size(20, 15)
        Label7.TabIndex = 10
        Label7.Text = "X2"
        ' 
        ' Label6
        ' 
        Label6.AutoSize = True
        Label6.ForeColor = Color.Blue
        Label6.Location = New Point(6, 91)
        Label6.Margin = New Padding(4, 0, 4, 0)
        Label6.Name = "Label6"
        Label6.Size = New Size(53, 15)
        Label6.TabIndex = 9
        Label6.Text = "Al Punto"
        ' 
        ' TextBox3
        ' 
        TextBox3.BorderStyle = BorderStyle.FixedSingle
        TextBox3.Location = New Point(95, 56)
        TextBox3.Margin = New Padding(4, 3, 4, 3)
        TextBox3.Name = "TextBox3"
        TextBox3.Size = New Size(69, 23)
        TextBox3.TabIndex = 8
        TextBox3.TextAlign = HorizontalAlignment.Center
        ' 
        ' Label5
        ' 
        Label5.AutoSize = True
        Label5.Location = New Point(67, 59)
        Label5.Margin = New Padding(4, 0, 4, 0)
        Label5.Name = "Label5"
        Label5.Size = New Size(20, 15)
        Label5.TabIndex = 7
        Label5.Text = "Z1"
        ' 
        ' TextBox2
        ' 
        TextBox2.BorderStyle = BorderStyle.FixedSingle
        TextBox2.Location = New Point(95, 31)
        TextBox2.Margin = New Padding(4, 3, 4, 3)
        TextBox2.Name = "TextBox2"
        TextBox2.Size = New Size(69, 23)
        TextBox2.TabIndex = 6
        TextBox2.TextAlign = HorizontalAlignment.Center
        ' 
        ' Label4
        ' 
        Label4.AutoSize = True
        Label4.Location = New Point(67, 34)
        Label4.Margin = New Padding(4, 0, 4, 0)
        Label4.Name = "Label4"
        Label4.Size = New Size(20, 15)
        Label4.TabIndex = 5
        Label4.Text = "Y1"
        ' 
        ' Label2
        ' 
        Label2.AutoSize = True
        Label2.ForeColor = Color.Blue
        Label2.Location = New Point(6, 8)
        Label2.Margin = New Padding(4, 0, 4, 0)
        Label2.Name = "Label2"
        Label2.Size = New Size(59, 15)
        Label2.TabIndex = 2
        Label2.Text = "Dal Punto"
        ' 
        ' TextBox1
        ' 
        TextBox1.BorderStyle = BorderStyle.FixedSingle
        TextBox1.Location = New Point(95, 6)
        TextBox1.Margin = New Padding(4, 3, 4, 3)
        TextBox1.Name = "TextBox1"
        TextBox1.Size = New Size(69, 23)
        TextBox1.TabIndex = 4
        TextBox1.TextAlign = HorizontalAlignment.Center
        ' 
        ' Label3
        ' 
        Label3.AutoSize = True
        Label3.Location = New Point(67, 8)
        Label3.Margin = New Padding(4, 0, 4, 0)
        Label3.Name = "Label3"
        Label3.Size = New Size(20, 15)
        Label3.TabIndex = 3
        Label3.Text = "X1"
        ' 
        ' Panel2
        ' 
        Panel2.BorderStyle = BorderStyle.FixedSingle
        Panel2.Controls.Add(txtCarattere)
        Panel2.Controls.Add(TextBox9)
        Panel2.Controls.Add(Label10)
        Panel2.Controls.Add(BtnCarattere)
        Panel2.Controls.Add(Button3)
        Panel2.Controls.Add(Label15)
        Panel2.Controls.Add(Label9)
        Panel2.Location = New Point(195, 98)
        Panel2.Name = "Panel2"
        Panel2.Size = New Size(156, 119)
        Panel2.TabIndex = 36
        ' 
        ' txtCarattere
        ' 
        txtCarattere.BackColor = SystemColors.Control
        txtCarattere.BorderStyle = BorderStyle.None
        txtCarattere.Location = New Point(6, 57)
        txtCarattere.Margin = New Padding(4, 3, 4, 3)
        txtCarattere.Name = "txtCarattere"
        txtCarattere.Size = New Size(153, 16)
        txtCarattere.TabIndex = 33
        txtCarattere.Text = "Arial; 8,25 pt"
        ' 
        ' TextBox9
        ' 
        TextBox9.BorderStyle = BorderStyle.FixedSingle
        TextBox9.Location = New Point(92, 85)
        TextBox9.Margin = New Padding(4, 3, 4, 3)
        TextBox9.Name = "TextBox9"
        TextBox9.Size = New Size(53, 23)
        TextBox9.TabIndex = 38
        TextBox9.TextAlign = HorizontalAlignment.Center
        ' 
        ' Label10
        ' 
        Label10.AutoSize = True
        Label10.ForeColor = Color.Blue
        Label10.Location = New Point(4, 88)
        Label10.Margin = New Padding(4, 0, 4, 0)
        Label10.Name = "Label10"
        Label10.Size = New Size(85, 15)
        Label10.TabIndex = 36
        Label10.Text = "Angolo  Quota"
        ' 
        ' BtnCarattere
        ' 
        BtnCarattere.BackgroundImageLayout = ImageLayout.Center
        BtnCarattere.FlatAppearance.BorderSize = 0
        BtnCarattere.Image = My.Resources.Resources.TESTO
        BtnCarattere.Location = New Point(92, 29)
        BtnCarattere.Margin = New Padding(0)
        BtnCarattere.Name = "BtnCarattere"
        BtnCarattere.Size = New Size(53, 22)
        BtnCarattere.TabIndex = 11
        BtnCarattere.UseVisualStyleBackColor = True
        ' 
        ' Button3
        ' 
        Button3.BackColor = Color.Black
        Button3.FlatStyle = FlatStyle.Flat
        Button3.Location = New Point(92, 6)
        Button3.Margin = New Padding(4, 3, 4, 3)
        Button3.Name = "Button3"
        Button3.Size = New Size(53, 21)
        Button3.TabIndex = 10
        Button3.UseVisualStyleBackColor = False
        ' 
        ' Label15
        ' 
        Label15.AutoSize = True
        Label15.ForeColor = Color.Blue
        Label15.Location = New Point(3, 6)
        Label15.Margin = New Padding(4, 0, 4, 0)
        Label15.Name = "Label15"
        Label15.Size = New Size(42, 15)
        Label15.TabIndex = 2
        Label15.Text = "Colore"
        ' 
        ' Label9
        ' 
        Label9.AutoSize = True
        Label9.ForeColor = Color.Blue
        Label9.Location = New Point(3, 32)
        Label9.Margin = New Padding(4, 0, 4, 0)
        Label9.Name = "Label9"
        Label9.Size = New Size(55, 15)
        Label9.TabIndex = 35
        Label9.Text = "Carattere"
        ' 
        ' Panel3
        ' 
        Panel3.BorderStyle = BorderStyle.FixedSingle
        Panel3.Controls.Add(TextBox8)
        Panel3.Controls.Add(ToolStrip1)
        Panel3.Controls.Add(Label8)
        Panel3.Controls.Add(Label1)
        Panel3.Location = New Point(195, 12)
        Panel3.Name = "Panel3"
        Panel3.Size = New Size(156, 80)
        Panel3.TabIndex = 37
        ' 
        ' TextBox8
        ' 
        TextBox8.BorderStyle = BorderStyle.FixedSingle
        TextBox8.Location = New Point(93, 34)
        TextBox8.Margin = New Padding(4, 3, 4, 3)
        TextBox8.Name = "TextBox8"
        TextBox8.Size = New Size(53, 23)
        TextBox8.TabIndex = 37
        TextBox8.TextAlign = HorizontalAlignment.Center
        ' 
        ' ToolStrip1
        ' 
        ToolStrip1.BackColor = Color.Blue
        ToolStrip1.Dock = DockStyle.None
        ToolStrip1.GripMargin = New Padding(0)
        ToolStrip1.GripStyle = ToolStripGripStyle.Hidden
        ToolStrip1.Items.AddRange(New ToolStripItem() {TSstile})
        ToolStrip1.Location = New Point(93, 6)
        ToolStrip1.Name = "ToolStrip1"
        ToolStrip1.RenderMode = ToolStripRenderMode.Professional
        ToolStrip1.Size = New Size(55, 25)
        ToolStrip1.TabIndex = 1
        ToolStrip1.Text = "ToolStrip1"
        ' 
        ' TSstile
        ' 
        TSstile.BackColor = SystemColors.Control
        TSstile.BackgroundImageLayout = ImageLayout.Zoom
        TSstile.DropDownItems.AddRange(New ToolStripItem() {FrecciaChiusaToolStripMenuItem, FrecciaApertaToolStripMenuItem, AnelloToolStripMenuItem, ObliquoToolStripMenuItem})
        TSstile.Image = My.Resources.Resources.FrecciaCsx
        TSstile.ImageAlign = ContentAlignment.MiddleLeft
        TSstile.ImageScaling = ToolStripItemImageScaling.None
        TSstile.ImageTransparentColor = SystemColors.Control
        TSstile.Margin = New Padding(1, 1, 0, 2)
        TSstile.Name = "TSstile"
        TSstile.Size = New Size(51, 22)
        TSstile.Text = " Fc"
        TSstile.ToolTipText = "         "
        ' 
        ' FrecciaChiusaToolStripMenuItem
        ' 
        FrecciaChiusaToolStripMenuItem.Image = My.Resources.Resources.FrecciaCsx
        FrecciaChiusaToolStripMenuItem.ImageTransparentColor = SystemColors.Control
        FrecciaChiusaToolStripMenuItem.Name = "FrecciaChiusaToolStripMenuItem"
        FrecciaChiusaToolStripMenuItem.Size = New Size(150, 22)
        FrecciaChiusaToolStripMenuItem.Text = "Freccia Chiusa"
        ' 
        ' FrecciaApertaToolStripMenuItem
        ' 
        FrecciaApertaToolStripMenuItem.Image = My.Resources.Resources.FrecciaAsx
        FrecciaApertaToolStripMenuItem.ImageTransparentColor = SystemColors.Control
        FrecciaApertaToolStripMenuItem.Name = "FrecciaApertaToolStripMenuItem"
        FrecciaApertaToolStripMenuItem.Size = New Size(150, 22)
        FrecciaApertaToolStripMenuItem.Text = "Freccia Aperta"
        ' 
        ' AnelloToolStripMenuItem
        ' 
        AnelloToolStripMenuItem.Image = My.Resources.Resources.Anello
        AnelloToolStripMenuItem.ImageTransparentColor = SystemColors.Control
        AnelloToolStripMenuItem.Name = "AnelloToolStripMenuItem"
        AnelloToolStripMenuItem.Size = New Size(150, 22)
        AnelloToolStripMenuItem.Text = "Anello"
        ' 
        ' ObliquoToolStripMenuItem
        ' 
        ObliquoToolStripMenuItem.Image = My.Resources.Resources.Obliquo
        ObliquoToolStripMenuItem.ImageTransparentColor = SystemColors.Control
        ObliquoToolStripMenuItem.Name = "ObliquoToolStripMenuItem"
        ObliquoToolStripMenuItem.Size = New Size(150, 22)
        ObliquoToolStripMenuItem.Text = "Obliquo"
        ' 
        ' Label8
        ' 
        Label8.AutoSize = True
        Label8.ForeColor = Color.Blue
        Label8.Location = New Point(3, 39)
        Label8.Margin = New Padding(4, 0, 4, 0)
        Label8.Name = "Label8"
        Label8.Size = New Size(70, 15)
        Label8.TabIndex = 36
        Label8.Text = "Dimensione"
        ' 
        ' Label1
        ' 
        Label1.AutoSize = True
        Label1.ForeColor = Color.Blue
        Label1.Location = New Point(3, 11)
        Label1.Margin = New Padding(4, 0, 4, 0)
        Label1.Name = "Label1"
        Label1.Size = New Size(29, 15)
        Label1.TabIndex = 36
        Label1.Text = "Stile"
        ' 
        ' Panel4
        ' 
        Panel4.BorderStyle = BorderStyle.FixedSingle
        Panel4.Controls.Add(PictureBox1)
        Panel4.Location = New Point(13, 223)
        Panel4.Name = "Panel4"
        Panel4.Size = New Size(338, 109)
        Panel4.TabIndex = 38
        ' 
        ' PictureBox1
        ' 
        PictureBox1.BackColor = Color.White
        PictureBox1.Location = New Point(7, 7)
        PictureBox1.Name = "PictureBox1"
        PictureBox1.Size = New Size(320, 90)
        PictureBox1.TabIndex = 0
        PictureBox1.TabStop = False
        ' 
        ' Button2
        ' 
        Button2.DialogResult = DialogResult.Cancel
        Button2.ImageAlign = ContentAlignment.MiddleLeft
        Button2.Location = New Point(258, 338)
        Button2.Margin = New Padding(4, 3, 4, 3)
        Button2.Name = "Button2"
        Button2.Padding = New Padding(2)
        Button2.Size = New Size(93, 29)
        Button2.TabIndex = 40
        Button2.Text = "Esci"
        Button2.UseVisualStyleBackColor = True
        ' 
        ' Button1
        ' 
        Button1.ImageAlign = ContentAlignment.MiddleLeft
        Button1.Location = New Point(142, 338)
        Button1.Margin = New Padding(4, 3, 4, 3)
        Button1.Name = "Button1"
        Button1.Padding = New Padding(2)
        Button1.Size = New Size(112, 29)
        Button1.TabIndex = 39
        Button1.Text = "Registra"
        Button1.UseVisualStyleBackColor = True
        ' 
        ' FrmQuota
        ' 
        AutoScaleDimensions = New SizeF(7F, 15F)
        AutoScaleMode = AutoScaleMode.Font
        ClientSize = New Size(363, 372)
        Controls.Add(Button2)
        Controls.Add(Button1)
        Controls.Add(Panel4)
        Controls.Add(Panel3)
        Controls.Add(Panel2)
        Controls.Add(Panel1)
        FormBorderStyle = FormBorderStyle.FixedDialog
        MaximizeBox = False
        MinimizeBox = False
        Name = "FrmQuota"
        Text = "Quota"
        Panel1.ResumeLayout(False)
        Panel1.PerformLayout()
        Panel2.ResumeLayout(False)
        Panel2.PerformLayout()
        Panel3.ResumeLayout(False)
        Panel3.PerformLayout()
        ToolStrip1.ResumeLayout(False)
        ToolStrip1.PerformLayout()
        Panel4.ResumeLayout(False)
        CType(PictureBox1, ComponentModel.ISupportInitialize).EndInit()
        ResumeLayout(False)
    End Sub

    Friend WithEvents Panel1 As Panel
    Friend WithEvents Label16 As Label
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
    Friend WithEvents TextBox7 As TextBox
    Friend WithEvents Panel2 As Panel
    Friend WithEvents BtnCarattere As Button
    Friend WithEvents Button3 As Button
    Friend WithEvents Label15 As Label
    Friend WithEvents txtCarattere As TextBox
    Friend WithEvents Label9 As Label
    Friend WithEvents Panel3 As Panel
    Friend WithEvents Label10 As Label
    Friend WithEvents Label8 As Label
    Friend WithEvents Label1 As Label
    Friend WithEvents TextBox9 As TextBox
    Friend WithEvents TextBox8 As TextBox
    Friend WithEvents Panel4 As Panel
    Friend WithEvents PictureBox1 As PictureBox
    Friend WithEvents Button2 As Button
    Friend WithEvents Button1 As Button
    Friend WithEvents ColorDialog1 As ColorDialog
    Friend WithEvents FontDialog1 As FontDialog
    Friend WithEvents ToolStrip1 As ToolStrip
    Friend WithEvents TSstile As ToolStripDropDownButton
    Friend WithEvents FrecciaChiusaToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents FrecciaApertaToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents AnelloToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents ObliquoToolStripMenuItem As ToolStripMenuItem
End Class

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class SplashScreen1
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
        components = New System.ComponentModel.Container()
        PicEsci = New System.Windows.Forms.PictureBox()
        PictureBox1 = New System.Windows.Forms.PictureBox()
        LblNome = New System.Windows.Forms.Label()
        LblVersione = New System.Windows.Forms.Label()
        Timer1 = New System.Windows.Forms.Timer(components)
        FlpCard = New System.Windows.Forms.FlowLayoutPanel()
        CType(PicEsci, ComponentModel.ISupportInitialize).BeginInit()
        CType(PictureBox1, ComponentModel.ISupportInitialize).BeginInit()
        SuspendLayout()
        ' 
        ' PicEsci
        ' 
        PicEsci.Anchor = AnchorStyles.Top Or AnchorStyles.Right
        PicEsci.BackColor = Color.Transparent
        PicEsci.Cursor = Cursors.Hand
        PicEsci.Image = My.Resources.Resources.chiudiX
        PicEsci.Location = New Point(882, 4)
        PicEsci.Name = "PicEsci"
        PicEsci.Size = New Size(24, 24)
        PicEsci.SizeMode = PictureBoxSizeMode.Zoom
        PicEsci.TabIndex = 0
        PicEsci.TabStop = False
        PicEsci.Visible = False
        ' 
        ' PictureBox1
        ' 
        PictureBox1.BackColor = Color.White
        PictureBox1.Image = My.Resources.Resources.Schermata_Iniziale
        PictureBox1.Location = New Point(0, 0)
        PictureBox1.Name = "PictureBox1"
        PictureBox1.Size = New Size(600, 340)
        PictureBox1.SizeMode = PictureBoxSizeMode.Zoom
        PictureBox1.TabIndex = 1
        PictureBox1.TabStop = False
        ' 
        ' LblNome
        ' 
        LblNome.AutoSize = True
        LblNome.Font = New Font("Segoe UI", 12.0F, FontStyle.Bold, GraphicsUnit.Point, CByte(0))
        LblNome.ForeColor = Color.RoyalBlue
        LblNome.Location = New Point(12, 346)
        LblNome.Name = "LblNome"
        LblNome.Size = New Size(70, 21)
        LblNome.TabIndex = 2
        LblNome.Text = "Draw3D"
        ' 
        ' LblVersione
        ' 
        LblVersione.AutoSize = True
        LblVersione.Location = New Point(14, 372)
        LblVersione.Name = "LblVersione"
        LblVersione.Size = New Size(51, 15)
        LblVersione.TabIndex = 3
        LblVersione.Text = "Versione"
        ' 
        ' Timer1
        ' 
        Timer1.Enabled = True
        Timer1.Interval = 3000
        ' 
        ' FlpCard
        ' 
        FlpCard.Anchor = AnchorStyles.Top Or AnchorStyles.Bottom Or AnchorStyles.Right
        FlpCard.AutoScroll = True
        FlpCard.FlowDirection = FlowDirection.TopDown
        FlpCard.Location = New Point(600, 32)
        FlpCard.Name = "FlpCard"
        FlpCard.Size = New Size(310, 368)
        FlpCard.TabIndex = 4
        FlpCard.WrapContents = False
        ' 
        ' SplashScreen1
        ' 
        AutoScaleDimensions = New SizeF(7F, 15F)
        AutoScaleMode = AutoScaleMode.Font
        BackColor = Color.White
        ClientSize = New Size(910, 400)
        Controls.Add(PicEsci)
        Controls.Add(PictureBox1)
        Controls.Add(LblNome)
        Controls.Add(LblVersione)
        Controls.Add(FlpCard)
        Cursor = Cursors.AppStarting
        FormBorderStyle = FormBorderStyle.None
        Name = "SplashScreen1"
        ShowInTaskbar = False
        StartPosition = FormStartPosition.CenterScreen
        Text = "Draw3D"
        TopMost = True
        CType(PicEsci, ComponentModel.ISupportInitialize).EndInit()
        CType(PictureBox1, ComponentModel.ISupportInitialize).EndInit()
        ResumeLayout(False)
        PerformLayout()
    End Sub

    Friend WithEvents PicEsci As PictureBox
    Friend WithEvents PictureBox1 As PictureBox
    Friend WithEvents LblNome As Label
    Friend WithEvents LblVersione As Label
    Friend WithEvents Timer1 As System.Windows.Forms.Timer
    Friend WithEvents FlpCard As FlowLayoutPanel
End Class

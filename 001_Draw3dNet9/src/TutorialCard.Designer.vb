<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class TutorialCard
    Inherits System.Windows.Forms.UserControl

    'UserControl esegue l'override del metodo Dispose per pulire l'elenco dei componenti.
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
        LblTitle = New Label()
        PictureBox1 = New PictureBox()
        LblInfo = New Label()
        CType(PictureBox1, ComponentModel.ISupportInitialize).BeginInit()
        SuspendLayout()
        ' 
        ' LblTitle
        ' 
        LblTitle.AutoSize = True
        LblTitle.Dock = DockStyle.Top
        LblTitle.Font = New Font("Segoe UI", 9F, FontStyle.Bold, GraphicsUnit.Point, CByte(0))
        LblTitle.Location = New Point(5, 140)
        LblTitle.Margin = New Padding(5, 0, 3, 0)
        LblTitle.Name = "LblTitle"
        LblTitle.Size = New Size(39, 15)
        LblTitle.TabIndex = 7
        LblTitle.Text = "Titolo"
        ' 
        ' PictureBox1
        ' 
        PictureBox1.BackgroundImageLayout = ImageLayout.Zoom
        PictureBox1.Dock = DockStyle.Top
        PictureBox1.Image = My.Resources.Resources.DrawVuota
        PictureBox1.Location = New Point(5, 5)
        PictureBox1.Margin = New Padding(5)
        PictureBox1.Name = "PictureBox1"
        PictureBox1.Padding = New Padding(5)
        PictureBox1.Size = New Size(220, 135)
        PictureBox1.SizeMode = PictureBoxSizeMode.Zoom
        PictureBox1.TabIndex = 6
        PictureBox1.TabStop = False
        ' 
        ' LblInfo
        ' 
        LblInfo.AutoEllipsis = True
        LblInfo.AutoSize = True
        LblInfo.Dock = DockStyle.Top
        LblInfo.Location = New Point(5, 155)
        LblInfo.Margin = New Padding(5, 0, 3, 0)
        LblInfo.Name = "LblInfo"
        LblInfo.Size = New Size(26, 21)
        LblInfo.TabIndex = 8
        LblInfo.Text = "info"
        LblInfo.UseCompatibleTextRendering = True
        ' 
        ' TutorialCard
        ' 
        AutoScaleDimensions = New SizeF(7F, 15F)
        AutoScaleMode = AutoScaleMode.Font
        Controls.Add(LblInfo)
        Controls.Add(LblTitle)
        Controls.Add(PictureBox1)
        Name = "TutorialCard"
        Padding = New Padding(5)
        Size = New Size(230, 179)
        CType(PictureBox1, ComponentModel.ISupportInitialize).EndInit()
        ResumeLayout(False)
        PerformLayout()
    End Sub
    Friend WithEvents LblTitle As Label
    Friend WithEvents PictureBox1 As PictureBox
    Friend WithEvents LblInfo As Label

End Class

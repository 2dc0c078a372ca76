<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class RecentFileCard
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
        PanelContent = New Panel()
        LblMeta = New Label()
        LblName = New Label()
        PictureBox1 = New PictureBox()
        PanelContent.SuspendLayout()
        CType(PictureBox1, ComponentModel.ISupportInitialize).BeginInit()
        SuspendLayout()
        ' 
        ' PanelContent
        ' 
        PanelContent.BackColor = Color.Transparent
        PanelContent.Controls.Add(LblMeta)
        PanelContent.Controls.Add(LblName)
        PanelContent.Controls.Add(PictureBox1)
        PanelContent.Dock = DockStyle.Fill
        PanelContent.Location = New Point(0, 0)
        PanelContent.Name = "PanelContent"
        PanelContent.Padding = New Padding(5)
        PanelContent.Size = New Size(278, 168)
        PanelContent.TabIndex = 3
        ' 
        ' LblMeta
        ' 
        LblMeta.AutoSize = True
        LblMeta.Dock = DockStyle.Top
        LblMeta.Location = New Point(5, 140)
        LblMeta.Margin = New Padding(5, 0, 3, 0)
        LblMeta.Name = "LblMeta"
        LblMeta.Size = New Size(28, 15)
        LblMeta.TabIndex = 5
        LblMeta.Text = "info"
        ' 
        ' LblName
        ' 
        LblName.AutoEllipsis = True
        LblName.AutoSize = True
        LblName.Dock = DockStyle.Top
        LblName.Font = New Font("Segoe UI", 9F, FontStyle.Bold, GraphicsUnit.Point, CByte(0))
        LblName.Location = New Point(5, 125)
        LblName.Margin = New Padding(5, 0, 3, 0)
        LblName.Name = "LblName"
        LblName.Size = New Size(59, 15)
        LblName.TabIndex = 4
        LblName.Text = "Nomefile"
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
        PictureBox1.Size = New Size(268, 120)
        PictureBox1.SizeMode = PictureBoxSizeMode.Zoom
        PictureBox1.TabIndex = 3
        PictureBox1.TabStop = False
        ' 
        ' RecentFileCard
        ' 
        AutoScaleDimensions = New SizeF(7F, 15F)
        AutoScaleMode = AutoScaleMode.Font
        Controls.Add(PanelContent)
        Name = "RecentFileCard"
        Size = New Size(278, 168)
        PanelContent.ResumeLayout(False)
        PanelContent.PerformLayout()
        CType(PictureBox1, ComponentModel.ISupportInitialize).EndInit()
        ResumeLayout(False)
    End Sub
    Friend WithEvents PanelContent As Panel
    Friend WithEvents LblMeta As Label
    Friend WithEvents LblName As Label
    Friend WithEvents PictureBox1 As PictureBox

End Class

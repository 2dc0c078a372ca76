<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class FrmDB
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FrmDB))
        Me.SaveFileDialog1 = New System.Windows.Forms.SaveFileDialog()
        Me.OpenFileDialog1 = New System.Windows.Forms.OpenFileDialog()
        Me.Inserisci = New System.Windows.Forms.ToolStripButton()
        Me.Modifica = New System.Windows.Forms.ToolStripButton()
        Me.Elimina = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator3 = New System.Windows.Forms.ToolStripSeparator()
        Me.Clean = New System.Windows.Forms.ToolStripButton()
        Me.TSoggetti = New System.Windows.Forms.ToolStrip()
        Me.ToolStrip1 = New System.Windows.Forms.ToolStrip()
        Me.ToolStripLabel1 = New System.Windows.Forms.ToolStripLabel()
        Me.ExportExcel = New System.Windows.Forms.ToolStripButton()
        Me.ExportCad = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator4 = New System.Windows.Forms.ToolStripSeparator()
        Me.ToolStripLabel2 = New System.Windows.Forms.ToolStripLabel()
        Me.ImportExcel = New System.Windows.Forms.ToolStripButton()
        Me.Button1 = New System.Windows.Forms.Button()
        Me.TabPage1 = New System.Windows.Forms.TabPage()
        Me.TabTabelle = New System.Windows.Forms.TabControl()
        Me.FlowLayoutPanel1 = New System.Windows.Forms.FlowLayoutPanel()
        Me.TSoggetti.SuspendLayout()
        Me.ToolStrip1.SuspendLayout()
        Me.TabTabelle.SuspendLayout()
        Me.FlowLayoutPanel1.SuspendLayout()
        Me.SuspendLayout()
        '
        'SaveFileDialog1
        '
        Me.SaveFileDialog1.Filter = "File Excel(*.xlsx)|*.xlsx; |Tutti i File (*.*)|*.*"
        '
        'OpenFileDialog1
        '
        Me.OpenFileDialog1.FileName = "OpenFileDialog1"
        '
        'Inserisci
        '
        Me.Inserisci.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.Inserisci.Image = My.Resources.Resources.Registra
        Me.Inserisci.ImageTransparentColor = System.Drawing.Color.Transparent
        Me.Inserisci.Margin = New System.Windows.Forms.Padding(0, 1, 1, 2)
        Me.Inserisci.Name = "Inserisci"
        Me.Inserisci.Size = New System.Drawing.Size(23, 19)
        Me.Inserisci.Text = "Inserisci"
        Me.Inserisci.ToolTipText = "Inserisci"
        '
        'Modifica
        '
        Me.Modifica.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.Modifica.Image = My.Resources.Resources.Registra_Modifica
        Me.Modifica.ImageTransparentColor = System.Drawing.Color.Transparent
        Me.Modifica.Name = "Modifica"
        Me.Modifica.Size = New System.Drawing.Size(23, 19)
        Me.Modifica.Text = "Modifica"
        '
        'Elimina
        '
        Me.Elimina.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.Elimina.Image = My.Resources.Resources.CANCELLA
        Me.Elimina.ImageTransparentColor = System.Drawing.Color.Transparent
        Me.Elimina.Name = "Elimina"
        Me.Elimina.Size = New System.Drawing.Size(23, 19)
        Me.Elimina.Text = "Elimina Oggetto"
        '
        'ToolStripSeparator3
        '
        Me.ToolStripSeparator3.Name = "ToolStripSeparator3"
        Me.ToolStripSeparator3.Size = New System.Drawing.Size(6, 22)
        '
        'Clean
        '
        Me.Clean.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.Clean.Image = My.Resources.Resources.Clean
        Me.Clean.ImageTransparentColor = System.Drawing.Color.Transparent
        Me.Clean.Name = "Clean"
        Me.Clean.Size = New System.Drawing.Size(23, 19)
        Me.Clean.Text = "Clean"
        Me.Clean.ToolTipText = "Clean (rimuovi duplicati)"
        '
        'TSoggetti
        '
        Me.TSoggetti.AutoSize = False
        Me.TSoggetti.BackColor = System.Drawing.Color.Transparent
        Me.TSoggetti.Dock = System.Windows.Forms.DockStyle.None
        Me.TSoggetti.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.Inserisci, Me.Modifica, Me.Elimina, Me.ToolStripSeparator3, Me.Clean})
        Me.TSoggetti.LayoutStyle = System.Windows.Forms.ToolStripLayoutStyle.HorizontalStackWithOverflow
        Me.TSoggetti.Location = New System.Drawing.Point(0, 2)
        Me.TSoggetti.Margin = New System.Windows.Forms.Padding(0, 2, 0, 0)
        Me.TSoggetti.Name = "TSoggetti"
        Me.TSoggetti.RenderMode = System.Windows.Forms.ToolStripRenderMode.System
        Me.TSoggetti.Size = New System.Drawing.Size(115, 22)
        Me.TSoggetti.TabIndex = 25
        '
        'ToolStrip1
        '
        Me.ToolStrip1.AutoSize = False
        Me.ToolStrip1.BackColor = System.Drawing.Color.Transparent
        Me.ToolStrip1.Dock = System.Windows.Forms.DockStyle.None
        Me.ToolStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripLabel1, Me.ExportExcel, Me.ExportCad, Me.ToolStripSeparator4, Me.ToolStripLabel2, Me.ImportExcel})
        Me.ToolStrip1.LayoutStyle = System.Windows.Forms.ToolStripLayoutStyle.HorizontalStackWithOverflow
        Me.ToolStrip1.Location = New System.Drawing.Point(115, 2)
        Me.ToolStrip1.Margin = New System.Windows.Forms.Padding(0, 2, 0, 0)
        Me.ToolStrip1.Name = "ToolStrip1"
        Me.ToolStrip1.RenderMode = System.Windows.Forms.ToolStripRenderMode.System
        Me.ToolStrip1.Size = New System.Drawing.Size(171, 22)
        Me.ToolStrip1.TabIndex = 27
        '
        'ToolStripLabel1
        '
        Me.ToolStripLabel1.Name = "ToolStripLabel1"
        Me.ToolStripLabel1.Size = New System.Drawing.Size(41, 19)
        Me.ToolStripLabel1.Text = "Export"
        '
        'ExportExcel
        '
        Me.ExportExcel.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ExportExcel.Image = My.Resources.Resources.ExcelExport
        Me.ExportExcel.ImageTransparentColor = System.Drawing.Color.Transparent
        Me.ExportExcel.Name = "ExportExcel"
        Me.ExportExcel.Size = New System.Drawing.Size(23, 19)
        Me.ExportExcel.Text = "Esporta in Excel"
        Me.ExportExcel.ToolTipText = "Esporta in Excel"
        '
        'ExportCad
        '
        Me.ExportCad.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ExportCad.Image = My.Resources.Resources.dxfExport
        Me.ExportCad.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ExportCad.Name = "ExportCad"
        Me.ExportCad.Size = New System.Drawing.Size(23, 19)
        Me.ExportCad.Text = "Eporta in Autocad"
        '
        'ToolStripSeparator4
        '
        Me.ToolStripSeparator4.Name = "ToolStripSeparator4"
        Me.ToolStripSeparator4.Size = New System.Drawing.Size(6, 22)
        '
        'ToolStripLabel2
        '
        Me.ToolStripLabel2.Name = "ToolStripLabel2"
        Me.ToolStripLabel2.Size = New System.Drawing.Size(43, 19)
        Me.ToolStripLabel2.Text = "Import"
        '
        'ImportExcel
        '
        Me.ImportExcel.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ImportExcel.Image = My.Resources.Resources.ExcelImport
        Me.ImportExcel.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ImportExcel.Name = "ImportExcel"
        Me.ImportExcel.Size = New System.Drawing.Size(23, 19)
        Me.ImportExcel.Text = "Importa da Excel"
        '
        'Button1
        '
        Me.Button1.Location = New System.Drawing.Point(286, 2)
        Me.Button1.Margin = New System.Windows.Forms.Padding(0, 2, 0, 0)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(65, 22)
        Me.Button1.TabIndex = 28
        Me.Button1.Text = "Esci"
        Me.Button1.UseVisualStyleBackColor = True
        '
        'TabPage1
        '
        Me.TabPage1.Location = New System.Drawing.Point(4, 24)
        Me.TabPage1.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.TabPage1.Name = "TabPage1"
        Me.TabPage1.Padding = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.TabPage1.Size = New System.Drawing.Size(476, 516)
        Me.TabPage1.TabIndex = 0
        Me.TabPage1.Text = "TabPage1"
        Me.TabPage1.UseVisualStyleBackColor = True
        '
        'TabTabelle
        '
        Me.TabTabelle.Controls.Add(Me.TabPage1)
        Me.TabTabelle.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TabTabelle.Location = New System.Drawing.Point(0, 0)
        Me.TabTabelle.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.TabTabelle.Multiline = True
        Me.TabTabelle.Name = "TabTabelle"
        Me.TabTabelle.SelectedIndex = 0
        Me.TabTabelle.Size = New System.Drawing.Size(484, 544)
        Me.TabTabelle.TabIndex = 0
        '
        'FlowLayoutPanel1
        '
        Me.FlowLayoutPanel1.Controls.Add(Me.TSoggetti)
        Me.FlowLayoutPanel1.Controls.Add(Me.ToolStrip1)
        Me.FlowLayoutPanel1.Controls.Add(Me.Button1)
        Me.FlowLayoutPanel1.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.FlowLayoutPanel1.Location = New System.Drawing.Point(0, 544)
        Me.FlowLayoutPanel1.Name = "FlowLayoutPanel1"
        Me.FlowLayoutPanel1.Size = New System.Drawing.Size(484, 26)
        Me.FlowLayoutPanel1.TabIndex = 30
        '
        'FrmDB
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(7.0!, 15.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.Button1
        Me.ClientSize = New System.Drawing.Size(484, 570)
        Me.Controls.Add(Me.TabTabelle)
        Me.Controls.Add(Me.FlowLayoutPanel1)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.KeyPreview = True
        Me.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FrmDB"
        Me.ShowInTaskbar = False
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Show
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.Text = "Database Oggetti Disegno"
        Me.TSoggetti.ResumeLayout(False)
        Me.TSoggetti.PerformLayout()
        Me.ToolStrip1.ResumeLayout(False)
        Me.ToolStrip1.PerformLayout()
        Me.TabTabelle.ResumeLayout(False)
        Me.FlowLayoutPanel1.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents ToolStripSeparator1 As ToolStripSeparator
    Friend WithEvents SaveFileDialog1 As SaveFileDialog
    Friend WithEvents ToolStripSeparator2 As ToolStripSeparator
    Friend WithEvents OpenFileDialog1 As OpenFileDialog
    Friend WithEvents ToolStripButton5 As ToolStripButton
    Friend WithEvents Inserisci As ToolStripButton
    Friend WithEvents Modifica As ToolStripButton
    Friend WithEvents Elimina As ToolStripButton
    Friend WithEvents ToolStripSeparator3 As ToolStripSeparator
    Friend WithEvents Clean As ToolStripButton
    Friend WithEvents TSoggetti As ToolStrip
    Friend WithEvents ToolStrip1 As ToolStrip
    Friend WithEvents ToolStripLabel1 As ToolStripLabel
    Friend WithEvents ExportExcel As ToolStripButton
    Friend WithEvents ExportCad As ToolStripButton
    Friend WithEvents ToolStripSeparator4 As ToolStripSeparator
    Friend WithEvents ToolStripLabel2 As ToolStripLabel
    Friend WithEvents ImportExcel As ToolStripButton
    Friend WithEvents Button1 As Button
    Friend WithEvents TabPage1 As TabPage
    Friend WithEvents TabTabelle As TabControl
    Friend WithEvents FlowLayoutPanel1 As FlowLayoutPanel
End Class

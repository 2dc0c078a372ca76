<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class CardComandi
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
        lblCmd = New System.Windows.Forms.Label()
        TabControl1 = New System.Windows.Forms.TabControl()
        TabPage1 = New System.Windows.Forms.TabPage()
        TabPage2 = New System.Windows.Forms.TabPage()
        TabPage3 = New System.Windows.Forms.TabPage()
        Label1 = New System.Windows.Forms.Label()
        TxtDx = New System.Windows.Forms.TextBox()
        Label2 = New System.Windows.Forms.Label()
        TxtDy = New System.Windows.Forms.TextBox()
        Label3 = New System.Windows.Forms.Label()
        TxtDz = New System.Windows.Forms.TextBox()
        Label4 = New System.Windows.Forms.Label()
        Label5 = New System.Windows.Forms.Label()
        Label6 = New System.Windows.Forms.Label()
        Label7 = New System.Windows.Forms.Label()
        Label8 = New System.Windows.Forms.Label()
        TxtX1 = New System.Windows.Forms.TextBox()
        TxtY1 = New System.Windows.Forms.TextBox()
        TxtZ1 = New System.Windows.Forms.TextBox()
        BtnP1 = New System.Windows.Forms.Button()
        TxtX2 = New System.Windows.Forms.TextBox()
        TxtY2 = New System.Windows.Forms.TextBox()
        TxtZ2 = New System.Windows.Forms.TextBox()
        BtnP2 = New System.Windows.Forms.Button()
        Label9 = New System.Windows.Forms.Label()
        TxtDS = New System.Windows.Forms.TextBox()
        Label10 = New System.Windows.Forms.Label()
        TxtAng = New System.Windows.Forms.TextBox()
        RichTextBox1 = New System.Windows.Forms.RichTextBox()
        BtnApplica = New System.Windows.Forms.Button()
        BtnAnnulla = New System.Windows.Forms.Button()
        TabControl1.SuspendLayout()
        TabPage1.SuspendLayout()
        TabPage2.SuspendLayout()
        TabPage3.SuspendLayout()
        SuspendLayout()
        ' 
        ' lblCmd
        ' 
        lblCmd.BackColor = Color.SteelBlue
        lblCmd.Cursor = Cursors.SizeAll
        lblCmd.Dock = DockStyle.Top
        lblCmd.Font = New Font("Segoe UI", 9.0F, FontStyle.Bold, GraphicsUnit.Point, CByte(0))
        lblCmd.ForeColor = Color.White
        lblCmd.Location = New Point(0, 0)
        lblCmd.Name = "lblCmd"
        lblCmd.Padding = New Padding(4, 0, 0, 0)
        lblCmd.Size = New Size(248, 22)
        lblCmd.TabIndex = 0
        lblCmd.Text = "Comando"
        lblCmd.TextAlign = ContentAlignment.MiddleLeft
        ' 
        ' TabControl1
        ' 
        TabControl1.Controls.Add(TabPage1)
        TabControl1.Controls.Add(TabPage2)
        TabControl1.Controls.Add(TabPage3)
        TabControl1.Location = New Point(3, 25)
        TabControl1.Name = "TabControl1"
        TabControl1.SelectedIndex = 0
        TabControl1.Size = New Size(242, 112)
        TabControl1.TabIndex = 1
        ' 
        ' TabPage1
        ' 
        TabPage1.Controls.Add(Label1)
        TabPage1.Controls.Add(TxtDx)
        TabPage1.Controls.Add(Label2)
        TabPage1.Controls.Add(TxtDy)
        TabPage1.Controls.Add(Label3)
        TabPage1.Controls.Add(TxtDz)
        TabPage1.Location = New Point(4, 24)
        TabPage1.Name = "TabPage1"
        TabPage1.Padding = New Padding(3)
        TabPage1.Size = New Size(234, 84)
        TabPage1.TabIndex = 0
        TabPage1.Text = "Delta"
        TabPage1.UseVisualStyleBackColor = True
        ' 
        ' TabPage2
        ' 
        TabPage2.Controls.Add(Label4)
        TabPage2.Controls.Add(Label5)
        TabPage2.Controls.Add(Label6)
        TabPage2.Controls.Add(Label7)
        TabPage2.Controls.Add(Label8)
        TabPage2.Controls.Add(TxtX1)
        TabPage2.Controls.Add(TxtY1)
        TabPage2.Controls.Add(TxtZ1)
        TabPage2.Controls.Add(BtnP1)
        TabPage2.Controls.Add(TxtX2)
        TabPage2.Controls.Add(TxtY2)
        TabPage2.Controls.Add(TxtZ2)
        TabPage2.Controls.Add(BtnP2)
        TabPage2.Location = New Point(4, 24)
        TabPage2.Name = "TabPage2"
        TabPage2.Padding = New Padding(3)
        TabPage2.Size = New Size(234, 84)
        TabPage2.TabIndex = 1
        TabPage2.Text = "Punti"
        TabPage2.UseVisualStyleBackColor = True
        ' 
        ' TabPage3
        ' 
        TabPage3.Controls.Add(Label9)
        TabPage3.Controls.Add(TxtDS)
        TabPage3.Controls.Add(Label10)
        TabPage3.Controls.Add(TxtAng)
        TabPage3.Location = New Point(4, 24)
        TabPage3.Name = "TabPage3"
        TabPage3.Padding = New Padding(3)
        TabPage3.Size = New Size(234, 84)
        TabPage3.TabIndex = 2
        TabPage3.Text = "Distanza"
        TabPage3.UseVisualStyleBackColor = True
        ' 
        ' Label1
        ' 
        Label1.AutoSize = True
        Label1.Location = New Point(8, 10)
        Label1.Name = "Label1"
        Label1.TabIndex = 0
        Label1.Text = "Dx"
        ' 
        ' TxtDx
        ' 
        TxtDx.BorderStyle = BorderStyle.FixedSingle
        TxtDx.Location = New Point(40, 6)
        TxtDx.Name = "TxtDx"
        TxtDx.Size = New Size(90, 23)
        TxtDx.TabIndex = 1
        TxtDx.TextAlign = HorizontalAlignment.Center
        ' 
        ' Label2
        ' 
        Label2.AutoSize = True
        Label2.Location = New Point(8, 35)
        Label2.Name = "Label2"
        Label2.TabIndex = 2
        Label2.Text = "Dy"
        ' 
        ' TxtDy
        ' 
        TxtDy.BorderStyle = BorderStyle.FixedSingle
        TxtDy.Location = New Point(40, 31)
        TxtDy.Name = "TxtDy"
        TxtDy.Size = New Size(90, 23)
        TxtDy.TabIndex = 3
        TxtDy.TextAlign = HorizontalAlignment.Center
        ' 
        ' Label3
        ' 
        Label3.AutoSize = True
        Label3.Location = New Point(8, 60)
        Label3.Name = "Label3"
        Label3.TabIndex = 4
        Label3.Text = "Dz"
        ' 
        ' TxtDz
        ' 
        TxtDz.BorderStyle = BorderStyle.FixedSingle
        TxtDz.Location = New Point(40, 56)
        TxtDz.Name = "TxtDz"
        TxtDz.Size = New Size(90, 23)
        TxtDz.TabIndex = 5
        TxtDz.TextAlign = HorizontalAlignment.Center
        ' 
        ' Label4
        ' 
        Label4.AutoSize = True
        Label4.Location = New Point(50, 4)
        Label4.Name = "Label4"
        Label4.TabIndex = 0
        Label4.Text = "X"
        ' 
        ' Label5
        ' 
        Label5.AutoSize = True
        Label5.Location = New Point(106, 4)
        Label5.Name = "Label5"
        Label5.TabIndex = 1
        Label5.Text = "Y"
        ' 
        ' Label6
        ' 
        Label6.AutoSize = True
        Label6.Location = New Point(162, 4)
        Label6.Name = "Label6"
        Label6.TabIndex = 2
        Label6.Text = "Z"
        ' 
        ' Label7
        ' 
        Label7.AutoSize = True
        Label7.Location = New Point(6, 27)
        Label7.Name = "Label7"
        Label7.TabIndex = 3
        Label7.Text = "P1"
        ' 
        ' TxtX1
        ' 
        TxtX1.BorderStyle = BorderStyle.FixedSingle
        TxtX1.Location = New Point(28, 23)
        TxtX1.Name = "TxtX1"
        TxtX1.Size = New Size(54, 23)
        TxtX1.TabIndex = 4
        TxtX1.TextAlign = HorizontalAlignment.Center
        ' 
        ' TxtY1
        ' 
        TxtY1.BorderStyle = BorderStyle.FixedSingle
        TxtY1.Location = New Point(84, 23)
        TxtY1.Name = "TxtY1"
        TxtY1.Size = New Size(54, 23)
        TxtY1.TabIndex = 5
        TxtY1.TextAlign = HorizontalAlignment.Center
        ' 
        ' TxtZ1
        ' 
        TxtZ1.BorderStyle = BorderStyle.FixedSingle
        TxtZ1.Location = New Point(140, 23)
        TxtZ1.Name = "TxtZ1"
        TxtZ1.Size = New Size(54, 23)
        TxtZ1.TabIndex = 6
        TxtZ1.TextAlign = HorizontalAlignment.Center
        ' 
        ' BtnP1
        ' 
        BtnP1.Location = New Point(197, 22)
        BtnP1.Margin = New Padding(0)
        BtnP1.Name = "BtnP1"
        BtnP1.Padding = New Padding(0)
        BtnP1.Size = New Size(30, 25)
        BtnP1.TabIndex = 7
        BtnP1.Text = "+"
        BtnP1.UseVisualStyleBackColor = True
        ' 
        ' Label8
        ' 
        Label8.AutoSize = True
        Label8.Location = New Point(6, 56)
        Label8.Name = "Label8"
        Label8.TabIndex = 8
        Label8.Text = "P2"
        ' 
        ' TxtX2
        ' 
        TxtX2.BorderStyle = BorderStyle.FixedSingle
        TxtX2.Location = New Point(28, 52)
        TxtX2.Name = "TxtX2"
        TxtX2.Size = New Size(54, 23)
        TxtX2.TabIndex = 9
        TxtX2.TextAlign = HorizontalAlignment.Center
        ' 
        ' TxtY2
        ' 
        TxtY2.BorderStyle = BorderStyle.FixedSingle
        TxtY2.Location = New Point(84, 52)
        TxtY2.Name = "TxtY2"
        TxtY2.Size = New Size(54, 23)
        TxtY2.TabIndex = 10
        TxtY2.TextAlign = HorizontalAlignment.Center
        ' 
        ' TxtZ2
        ' 
        TxtZ2.BorderStyle = BorderStyle.FixedSingle
        TxtZ2.Location = New Point(140, 52)
        TxtZ2.Name = "TxtZ2"
        TxtZ2.Size = New Size(54, 23)
        TxtZ2.TabIndex = 11
        TxtZ2.TextAlign = HorizontalAlignment.Center
        ' 
        ' BtnP2
        ' 
        BtnP2.Location = New Point(197, 51)
        BtnP2.Margin = New Padding(0)
        BtnP2.Name = "BtnP2"
        BtnP2.Padding = New Padding(0)
        BtnP2.Size = New Size(30, 25)
        BtnP2.TabIndex = 12
        BtnP2.Text = "+"
        BtnP2.UseVisualStyleBackColor = True
        ' 
        ' Label9
        ' 
        Label9.AutoSize = True
        Label9.Location = New Point(8, 14)
        Label9.Name = "Label9"
        Label9.TabIndex = 0
        Label9.Text = "Distanza"
        ' 
        ' TxtDS
        ' 
        TxtDS.BorderStyle = BorderStyle.FixedSingle
        TxtDS.Location = New Point(80, 10)
        TxtDS.Name = "TxtDS"
        TxtDS.Size = New Size(90, 23)
        TxtDS.TabIndex = 1
        TxtDS.TextAlign = HorizontalAlignment.Center
        ' 
        ' Label10
        ' 
        Label10.AutoSize = True
        Label10.Location = New Point(8, 44)
        Label10.Name = "Label10"
        Label10.TabIndex = 2
        Label10.Text = "Angolo XY°"
        ' 
        ' TxtAng
        ' 
        TxtAng.BorderStyle = BorderStyle.FixedSingle
        TxtAng.Location = New Point(80, 40)
        TxtAng.Name = "TxtAng"
        TxtAng.Size = New Size(90, 23)
        TxtAng.TabIndex = 3
        TxtAng.TextAlign = HorizontalAlignment.Center
        ' 
        ' RichTextBox1
        ' 
        RichTextBox1.BackColor = Color.WhiteSmoke
        RichTextBox1.BorderStyle = BorderStyle.None
        RichTextBox1.Location = New Point(4, 141)
        RichTextBox1.Name = "RichTextBox1"
        RichTextBox1.ReadOnly = True
        RichTextBox1.Size = New Size(240, 52)
        RichTextBox1.TabIndex = 2
        RichTextBox1.TabStop = False
        RichTextBox1.Text = ""
        ' 
        ' BtnApplica
        ' 
        BtnApplica.Location = New Point(4, 197)
        BtnApplica.Name = "BtnApplica"
        BtnApplica.Size = New Size(117, 27)
        BtnApplica.TabIndex = 3
        BtnApplica.Text = "Applica"
        BtnApplica.UseVisualStyleBackColor = True
        ' 
        ' BtnAnnulla
        ' 
        BtnAnnulla.Location = New Point(127, 197)
        BtnAnnulla.Name = "BtnAnnulla"
        BtnAnnulla.Size = New Size(117, 27)
        BtnAnnulla.TabIndex = 4
        BtnAnnulla.Text = "Annulla"
        BtnAnnulla.UseVisualStyleBackColor = True
        ' 
        ' CardComandi
        ' 
        AutoScaleDimensions = New SizeF(7F, 15F)
        AutoScaleMode = AutoScaleMode.Font
        BackColor = Color.White
        BorderStyle = BorderStyle.FixedSingle
        Controls.Add(BtnAnnulla)
        Controls.Add(BtnApplica)
        Controls.Add(RichTextBox1)
        Controls.Add(TabControl1)
        Controls.Add(lblCmd)
        Name = "CardComandi"
        Size = New Size(248, 228)
        TabControl1.ResumeLayout(False)
        TabPage1.ResumeLayout(False)
        TabPage1.PerformLayout()
        TabPage2.ResumeLayout(False)
        TabPage2.PerformLayout()
        TabPage3.ResumeLayout(False)
        TabPage3.PerformLayout()
        ResumeLayout(False)
    End Sub

    Friend WithEvents lblCmd As Label
    Friend WithEvents TabControl1 As TabControl
    Friend WithEvents TabPage1 As TabPage
    Friend WithEvents TabPage2 As TabPage
    Friend WithEvents TabPage3 As TabPage
    Friend WithEvents Label1 As Label
    Friend WithEvents TxtDx As TextBox
    Friend WithEvents Label2 As Label
    Friend WithEvents TxtDy As TextBox
    Friend WithEvents Label3 As Label
    Friend WithEvents TxtDz As TextBox
    Friend WithEvents Label4 As Label
    Friend WithEvents Label5 As Label
    Friend WithEvents Label6 As Label
    Friend WithEvents Label7 As Label
    Friend WithEvents Label8 As Label
    Friend WithEvents TxtX1 As TextBox
    Friend WithEvents TxtY1 As TextBox
    Friend WithEvents TxtZ1 As TextBox
    Friend WithEvents BtnP1 As Button
    Friend WithEvents TxtX2 As TextBox
    Friend WithEvents TxtY2 As TextBox
    Friend WithEvents TxtZ2 As TextBox
    Friend WithEvents BtnP2 As Button
    Friend WithEvents Label9 As Label
    Friend WithEvents TxtDS As TextBox
    Friend WithEvents Label10 As Label
    Friend WithEvents TxtAng As TextBox
    Friend WithEvents RichTextBox1 As RichTextBox
    Friend WithEvents BtnApplica As Button
    Friend WithEvents BtnAnnulla As Button
End Class

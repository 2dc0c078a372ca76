<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class FrmLinea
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
        Panel1 = New System.Windows.Forms.Panel()
        Label2 = New System.Windows.Forms.Label()
        Label3 = New System.Windows.Forms.Label()
        TextBox1 = New System.Windows.Forms.TextBox()
        Label4 = New System.Windows.Forms.Label()
        TextBox2 = New System.Windows.Forms.TextBox()
        Label5 = New System.Windows.Forms.Label()
        TextBox3 = New System.Windows.Forms.TextBox()
        Label6 = New System.Windows.Forms.Label()
        Label7 = New System.Windows.Forms.Label()
        TextBox4 = New System.Windows.Forms.TextBox()
        Label8 = New System.Windows.Forms.Label()
        TextBox5 = New System.Windows.Forms.TextBox()
        Label9 = New System.Windows.Forms.Label()
        TextBox6 = New System.Windows.Forms.TextBox()
        Panel2 = New System.Windows.Forms.Panel()
        Label1 = New System.Windows.Forms.Label()
        CBtipoLin = New System.Windows.Forms.ComboBox()
        Label10 = New System.Windows.Forms.Label()
        Button3 = New System.Windows.Forms.Button()
        Label11 = New System.Windows.Forms.Label()
        TextBox7 = New System.Windows.Forms.TextBox()
        PicLinea = New System.Windows.Forms.PictureBox()
        Button1 = New System.Windows.Forms.Button()
        Button2 = New System.Windows.Forms.Button()
        ColorDialog1 = New System.Windows.Forms.ColorDialog()
        Panel1.SuspendLayout()
        Panel2.SuspendLayout()
        CType(PicLinea, ComponentModel.ISupportInitialize).BeginInit()
        SuspendLayout()
        ' 
        ' Panel1
        ' 
        Panel1.BorderStyle = BorderStyle.FixedSingle
        Panel1.Controls.Add(Label2)
        Panel1.Controls.Add(Label3)
        Panel1.Controls.Add(TextBox1)
        Panel1.Controls.Add(Label4)
        Panel1.Controls.Add(TextBox2)
        Panel1.Controls.Add(Label5)
        Panel1.Controls.Add(TextBox3)
        Panel1.Controls.Add(Label6)
        Panel1.Controls.Add(Label7)
        Panel1.Controls.Add(TextBox4)
        Panel1.Controls.Add(Label8)
        Panel1.Controls.Add(TextBox5)
        Panel1.Controls.Add(Label9)
        Panel1.Controls.Add(TextBox6)
        Panel1.Location = New Point(14, 14)
        Panel1.Margin = New Padding(4, 3, 4, 3)
        Panel1.Name = "Panel1"
        Panel1.Size = New Size(175, 207)
        Panel1.TabIndex = 0
        ' 
        ' Label2
        ' 
        Label2.AutoSize = True
        Label2.ForeColor = Color.Blue
        Label2.Location = New Point(-1, 3)
        Label2.Margin = New Padding(4, 0, 4, 0)
        Label2.Name = "Label2"
        Label2.Size = New Size(84, 15)
        Label2.TabIndex = 0
        Label2.Text = "Punto Iniziale"
        ' 
        ' Label3
        ' 
        Label3.AutoSize = True
        Label3.Location = New Point(36, 28)
        Label3.Margin = New Padding(4, 0, 4, 0)
        Label3.Name = "Label3"
        Label3.Size = New Size(20, 15)
        Label3.TabIndex = 1
        Label3.Text = "X1"
        ' 
        ' TextBox1
        ' 
        TextBox1.BorderStyle = BorderStyle.FixedSingle
        TextBox1.Location = New Point(62, 24)
        TextBox1.Margin = New Padding(4, 3, 4, 3)
        TextBox1.Name = "TextBox1"
        TextBox1.Size = New Size(76, 23)
        TextBox1.TabIndex = 2
        TextBox1.Text = "0"
        TextBox1.TextAlign = HorizontalAlignment.Center
        ' 
        ' Label4
        ' 
        Label4.AutoSize = True
        Label4.Location = New Point(36, 52)
        Label4.Margin = New Padding(4, 0, 4, 0)
        Label4.Name = "Label4"
        Label4.Size = New Size(20, 15)
        Label4.TabIndex = 3
        Label4.Text = "Y1"
        ' 
        ' TextBox2
        ' 
        TextBox2.BorderStyle = BorderStyle.FixedSingle
        TextBox2.Location = New Point(62, 48)
        TextBox2.Margin = New Padding(4, 3, 4, 3)
        TextBox2.Name = "TextBox2"
        TextBox2.Size = New Size(76, 23)
        TextBox2.TabIndex = 4
        TextBox2.Text = "0"
        TextBox2.TextAlign = HorizontalAlignment.Center
        ' 
        ' Label5
        ' 
        Label5.AutoSize = True
        Label5.Location = New Point(36, 76)
        Label5.Margin = New Padding(4, 0, 4, 0)
        Label5.Name = "Label5"
        Label5.Size = New Size(20, 15)
        Label5.TabIndex = 5
        Label5.Text = "Z1"
        ' 
        ' TextBox3
        ' 
        TextBox3.BorderStyle = BorderStyle.FixedSingle
        TextBox3.Location = New Point(62, 72)
        TextBox3.Margin = New Padding(4, 3, 4, 3)
        TextBox3.Name = "TextBox3"
        TextBox3.Size = New Size(76, 23)
        TextBox3.TabIndex = 6
        TextBox3.Text = "0"
        TextBox3.TextAlign = HorizontalAlignment.Center
        ' 
        ' Label6
        ' 
        Label6.AutoSize = True
        Label6.ForeColor = Color.Blue
        Label6.Location = New Point(-1, 104)
        Label6.Margin = New Padding(4, 0, 4, 0)
        Label6.Name = "Label6"
        Label6.Size = New Size(78, 15)
        Label6.TabIndex = 7
        Label6.Text = "Punto Finale"
        ' 
        ' Label7
        ' 
        Label7.AutoSize = True
        Label7.Location = New Point(36, 129)
        Label7.Margin = New Padding(4, 0, 4, 0)
        Label7.Name = "Label7"
        Label7.Size = New Size(20, 15)
        Label7.TabIndex = 8
        Label7.Text = "X2"
        ' 
        ' TextBox4
        ' 
        TextBox4.BorderStyle = BorderStyle.FixedSingle
        TextBox4.Location = New Point(62, 125)
        TextBox4.Margin = New Padding(4, 3, 4, 3)
        TextBox4.Name = "TextBox4"
        TextBox4.Size = New Size(76, 23)
        TextBox4.TabIndex = 9
        TextBox4.Text = "0"
        TextBox4.TextAlign = HorizontalAlignment.Center
        ' 
        ' Label8
        ' 
        Label8.AutoSize = True
        Label8.Location = New Point(36, 153)
        Label8.Margin = New Padding(4, 0, 4, 0)
        Label8.Name = "Label8"
        Label8.Size = New Size(20, 15)
        Label8.TabIndex = 10
        Label8.Text = "Y2"
        ' 
        ' TextBox5
        ' 
        TextBox5.BorderStyle = BorderStyle.FixedSingle
        TextBox5.Location = New Point(62, 149)
        TextBox5.Margin = New Padding(4, 3, 4, 3)
        TextBox5.Name = "TextBox5"
        TextBox5.Size = New Size(76, 23)
        TextBox5.TabIndex = 11
        TextBox5.Text = "0"
        TextBox5.TextAlign = HorizontalAlignment.Center
        ' 
        ' Label9
        ' 
        Label9.AutoSize = True
        Label9.Location = New Point(36, 177)
        Label9.Margin = New Padding(4, 0, 4, 0)
        Label9.Name = "Label9"
        Label9.Size = New Size(20, 15)
        Label9.TabIndex = 12
        Label9.Text = "Z2"
        ' 
        ' TextBox6
        ' 
        TextBox6.BorderStyle = BorderStyle.FixedSingle
        TextBox6.Location = New Point(62, 173)
        TextBox6.Margin = New Padding(4, 3, 4, 3)
        TextBox6.Name = "TextBox6"
        TextBox6.Size = New Size(76, 23)
        TextBox6.TabIndex = 13
        TextBox6.Text = "0"
        TextBox6.TextAlign = HorizontalAlignment.Center
        ' 
        ' Panel2
        ' 
        Panel2.BorderStyle = BorderStyle.FixedSingle
        Panel2.Controls.Add(Label1)
        Panel2.Controls.Add(CBtipoLin)
        Panel2.Controls.Add(Label10)
        Panel2.Controls.Add(Button3)
        Panel2.Controls.Add(Label11)
        Panel2.Controls.Add(TextBox7)
        Panel2.Controls.Add(Button1)
        Panel2.Controls.Add(Button2)
        Panel2.Location = New Point(14, 225)
        Panel2.Margin = New Padding(4, 3, 4, 3)
        Panel2.Name = "Panel2"
        Panel2.Size = New Size(392, 104)
        Panel2.TabIndex = 1
        ' 
        ' Label1
        ' 
        Label1.AutoSize = True
        Label1.Location = New Point(7, 10)
        Label1.Margin = New Padding(4, 0, 4, 0)
        Label1.Name = "Label1"
        Label1.Size = New Size(60, 15)
        Label1.TabIndex = 0
        Label1.Text = "Tipo Linea"
        ' 
        ' CBtipoLin
        ' 
        CBtipoLin.DropDownStyle = ComboBoxStyle.DropDownList
        CBtipoLin.FormattingEnabled = True
        CBtipoLin.Items.AddRange(New Object() {"Continua", "Tratteggiata", "Punteggiata", "Tratto-Punto", "Semitrasparente"})
        CBtipoLin.Location = New Point(78, 6)
        CBtipoLin.Margin = New Padding(4, 3, 4, 3)
        CBtipoLin.Name = "CBtipoLin"
        CBtipoLin.Size = New Size(122, 23)
        CBtipoLin.TabIndex = 1
        ' 
        ' Label10
        ' 
        Label10.AutoSize = True
        Label10.Location = New Point(214, 10)
        Label10.Margin = New Padding(4, 0, 4, 0)
        Label10.Name = "Label10"
        Label10.Size = New Size(42, 15)
        Label10.TabIndex = 2
        Label10.Text = "Colore"
        ' 
        ' Button3
        ' 
        Button3.BackColor = Color.Black
        Button3.FlatStyle = FlatStyle.Flat
        Button3.Location = New Point(266, 7)
        Button3.Margin = New Padding(4, 3, 4, 3)
        Button3.Name = "Button3"
        Button3.Size = New Size(26, 21)
        Button3.TabIndex = 3
        Button3.UseVisualStyleBackColor = False
        ' 
        ' Label11
        ' 
        Label11.AutoSize = True
        Label11.Location = New Point(7, 41)
        Label11.Margin = New Padding(4, 0, 4, 0)
        Label11.Name = "Label11"
        Label11.Size = New Size(54, 15)
        Label11.TabIndex = 4
        Label11.Text = "Spessore"
        ' 
        ' TextBox7
        ' 
        TextBox7.BorderStyle = BorderStyle.FixedSingle
        TextBox7.Location = New Point(78, 37)
        TextBox7.Margin = New Padding(4, 3, 4, 3)
        TextBox7.Name = "TextBox7"
        TextBox7.Size = New Size(76, 23)
        TextBox7.TabIndex = 5
        TextBox7.TextAlign = HorizontalAlignment.Center
        ' 
        ' PicLinea
        ' 
        PicLinea.BackColor = Color.White
        PicLinea.BackgroundImage = My.Resources.Resources.IconaLarge
        PicLinea.BackgroundImageLayout = ImageLayout.Zoom
        PicLinea.BorderStyle = BorderStyle.FixedSingle
        PicLinea.Cursor = Cursors.Cross
        PicLinea.Location = New Point(196, 14)
        PicLinea.Margin = New Padding(4, 3, 4, 3)
        PicLinea.Name = "PicLinea"
        PicLinea.Size = New Size(210, 207)
        PicLinea.TabIndex = 2
        PicLinea.TabStop = False
        ' 
        ' Button1
        ' 
        Button1.DialogResult = DialogResult.OK
        Button1.ImageAlign = ContentAlignment.MiddleLeft
        Button1.Location = New Point(146, 68)
        Button1.Margin = New Padding(4, 3, 4, 3)
        Button1.Name = "Button1"
        Button1.Padding = New Padding(2)
        Button1.Size = New Size(112, 29)
        Button1.TabIndex = 6
        Button1.Text = "Registra"
        Button1.UseVisualStyleBackColor = True
        ' 
        ' Button2
        ' 
        Button2.DialogResult = DialogResult.Cancel
        Button2.ImageAlign = ContentAlignment.MiddleLeft
        Button2.Location = New Point(272, 68)
        Button2.Margin = New Padding(4, 3, 4, 3)
        Button2.Name = "Button2"
        Button2.Padding = New Padding(2)
        Button2.Size = New Size(112, 29)
        Button2.TabIndex = 7
        Button2.Text = "Esci"
        Button2.UseVisualStyleBackColor = True
        ' 
        ' FrmLinea
        ' 
        AcceptButton = Button1
        AutoScaleDimensions = New SizeF(7F, 15F)
        AutoScaleMode = AutoScaleMode.Font
        CancelButton = Button2
        ClientSize = New Size(420, 342)
        Controls.Add(PicLinea)
        Controls.Add(Panel2)
        Controls.Add(Panel1)
        FormBorderStyle = FormBorderStyle.FixedDialog
        Margin = New Padding(4, 3, 4, 3)
        MaximizeBox = False
        MinimizeBox = False
        Name = "FrmLinea"
        StartPosition = FormStartPosition.CenterScreen
        Text = "Linea"
        Panel1.ResumeLayout(False)
        Panel1.PerformLayout()
        Panel2.ResumeLayout(False)
        Panel2.PerformLayout()
        CType(PicLinea, ComponentModel.ISupportInitialize).EndInit()
        ResumeLayout(False)
    End Sub

    Friend WithEvents Panel1 As Panel
    Friend WithEvents Label2 As Label
    Friend WithEvents Label3 As Label
    Friend WithEvents TextBox1 As TextBox
    Friend WithEvents Label4 As Label
    Friend WithEvents TextBox2 As TextBox
    Friend WithEvents Label5 As Label
    Friend WithEvents TextBox3 As TextBox
    Friend WithEvents Label6 As Label
    Friend WithEvents Label7 As Label
    Friend WithEvents TextBox4 As TextBox
    Friend WithEvents Label8 As Label
    Friend WithEvents TextBox5 As TextBox
    Friend WithEvents Label9 As Label
    Friend WithEvents TextBox6 As TextBox
    Friend WithEvents Panel2 As Panel
    Friend WithEvents Label1 As Label
    Friend WithEvents CBtipoLin As ComboBox
    Friend WithEvents Label10 As Label
    Friend WithEvents Button3 As Button
    Friend WithEvents Label11 As Label
    Friend WithEvents TextBox7 As TextBox
    Friend WithEvents PicLinea As PictureBox
    Friend WithEvents Button1 As Button
    Friend WithEvents Button2 As Button
    Friend WithEvents ColorDialog1 As ColorDialog
End Class

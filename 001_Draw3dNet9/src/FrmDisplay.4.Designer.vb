Partial Class FrmDisplay
    Inherits System.Windows.Forms.Form

    Friend WithEvents Button15 As Button
    Friend WithEvents TxtDirImmagini As TextBox
    Friend WithEvents Label34 As Label
    Friend WithEvents FolderBrowserDialog1 As FolderBrowserDialog
    Friend WithEvents Panel5 As Panel
    Friend WithEvents PictureBox1 As PictureBox
    Friend WithEvents RadioButtonVertNO As RadioButton
    Friend WithEvents RadioButtonVertYes As RadioButton
    Friend WithEvents txtCarattereVertici As TextBox
    Friend WithEvents BtnVertici As Button
    Friend WithEvents RadioButtonVertOnlySel As RadioButton
    Friend WithEvents FontDialog1 As FontDialog
    Friend WithEvents GroupBox16 As GroupBox
    Friend WithEvents lblCarattereVertici As Label
    Friend WithEvents ChkBarraOsnap As CheckBox
    Friend WithEvents ChkBarraOrder As CheckBox
    Friend WithEvents DgvParam As DataGridView
    Friend WithEvents PanelImmagine As Panel
    Friend WithEvents CmbImageLayout As ComboBox
    Friend WithEvents Label27 As Label
    Friend WithEvents TxtAngImg As TextBox
    Friend WithEvents Label28 As Label
    Friend WithEvents BtnApplyImg As Button
    Friend WithEvents Label29 As Label
    Friend WithEvents TxtScalaYImg As TextBox
    Friend WithEvents Label30 As Label
    Friend WithEvents TxtScalaXImg As TextBox
    Friend WithEvents Label31 As Label
    Friend WithEvents Button16 As Button
    Friend WithEvents TxtFileImmagine As TextBox
    Friend WithEvents chkOmbraT As CheckBox
    Friend WithEvents ChkDrawPluce As CheckBox
    Friend WithEvents ChkOmbraO As CheckBox
    Friend WithEvents CheckVertCoord As CheckBox
    Friend WithEvents Oggetti As DataGridViewTextBoxColumn
    Friend WithEvents Spessore As DataGridViewTextBoxColumn
    Friend WithEvents Colore As DataGridViewTextBoxColumn
    Friend WithEvents TipoLinea As DataGridViewComboBoxColumn
End Class

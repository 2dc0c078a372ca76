Partial Class FrmCurva
    Inherits System.Windows.Forms.Form

    Friend WithEvents CmbTipoCurva As ComboBox
    Friend WithEvents Label11 As Label
    Friend WithEvents TxtS0 As TextBox
    Friend WithEvents Label12 As Label
    Friend WithEvents TxtDS As TextBox
    Friend WithEvents ColorDialog1 As ColorDialog
    Friend WithEvents PanelEqTipo As Panel
    Friend WithEvents FlowLayoutPanel1 As FlowLayoutPanel
    Friend WithEvents Label16 As Label
    Friend WithEvents PanelEqTipo1 As Panel
    Friend WithEvents Label25 As Label
    Friend WithEvents Label22 As Label
    Friend WithEvents Label21 As Label
    Friend WithEvents TxtEqYElica1 As TextBox
    Friend WithEvents TxtEqZElica1 As TextBox
    Friend WithEvents TxtPassoElica1 As TextBox
    Friend WithEvents TxtRaggioElica1 As TextBox
    Friend WithEvents Label20 As Label
    Friend WithEvents Label19 As Label
    Friend WithEvents Label17 As Label
    Friend WithEvents TxtEqXElica1 As TextBox
    Friend WithEvents BtnEqTipo1 As Button
    Friend WithEvents RdbXElica1 As RadioButton
    Friend WithEvents RdbYElica1 As RadioButton
    Friend WithEvents RdbZElica1 As RadioButton
    Friend WithEvents txtMsgElica1 As TextBox
    Friend WithEvents PanelEqTipo2 As Panel
    Friend WithEvents txtMsgElica2 As TextBox
    Friend WithEvents Label26 As Label
    Friend WithEvents Label29 As Label
    Friend WithEvents Label30 As Label
    Friend WithEvents TxtEqYElica2 As TextBox
    Friend WithEvents TxtEqZElica2 As TextBox
    Friend WithEvents TxtRaggio1Elica2 As TextBox
    Friend WithEvents TxtRaggio0Elica2 As TextBox
    Friend WithEvents Label31 As Label
    Friend WithEvents Label32 As Label
    Friend WithEvents Label33 As Label
    Friend WithEvents TxtEqXElica2 As TextBox
    Friend WithEvents BtnEqTipo2 As Button
    Friend WithEvents RdbXElica2 As RadioButton
    Friend WithEvents RdbYElica2 As RadioButton
    Friend WithEvents RdbZElica2 As RadioButton
    Friend WithEvents PicElica1 As PictureBox
    Friend WithEvents PicElica2 As PictureBox
    Friend WithEvents TxtPassoElica2 As TextBox
    Friend WithEvents Label34 As Label
    Friend WithEvents PicCloseEqTipo As PictureBox
    Friend WithEvents Panel8 As Panel

End Class

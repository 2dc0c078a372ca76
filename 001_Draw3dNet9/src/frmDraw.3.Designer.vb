Partial Class FrmDraw
    Inherits System.Windows.Forms.Form

    Friend WithEvents btnAnteprimaOggetto As Button
    Friend WithEvents NumericUpDownEditNodo As NumericUpDown
    Friend WithEvents OpenFileDialog2 As OpenFileDialog
    Friend WithEvents PanelImmagine As Panel
    Friend WithEvents Label19 As Label
    Friend WithEvents TxtScalaYImg As TextBox
    Friend WithEvents Label20 As Label
    Friend WithEvents TxtScalaXImg As TextBox
    Friend WithEvents Label21 As Label
    Friend WithEvents Button6 As Button
    Friend WithEvents TxtFileImmagine As TextBox
    Friend WithEvents TxtDY As TextBox
    Friend WithEvents TxtDX As TextBox
    Friend WithEvents TxtL As TextBox
    Friend WithEvents TxtZ As TextBox
    Friend WithEvents TxtY As TextBox
    Friend WithEvents TSzgrid As ToolStripTextBox
    Friend WithEvents TSarco As ToolStripButton
    Friend WithEvents ViewArchi As ToolStripMenuItem
    Friend WithEvents ColorDialog1 As ColorDialog
    Friend WithEvents PanelEdita As Panel
    Friend WithEvents TSedita As ToolStrip
    Friend WithEvents ToolStripLabel4 As ToolStripLabel
    Friend WithEvents TSsposta As ToolStripButton
    Friend WithEvents TScopia As ToolStripButton
    Friend WithEvents TScancella As ToolStripButton
    Friend WithEvents TSruota As ToolStripButton
    Friend WithEvents TSspecchio As ToolStripButton
    Friend WithEvents TSstira As ToolStripButton
    Friend WithEvents TSscala As ToolStripButton
    Friend WithEvents TSproprieta As ToolStripButton
    Friend WithEvents TSoggettoComposto As ToolStripButton
    Friend WithEvents TxtAlfaImg As TextBox
    Friend WithEvents Label3 As Label
    Friend WithEvents PanelOsnap As Panel
    Friend WithEvents TSosnap As ToolStrip
    Friend WithEvents ToolStripLabel7 As ToolStripLabel
    Friend WithEvents TSosnapEnd As ToolStripButton
    Friend WithEvents TSosnapMid As ToolStripButton
    Friend WithEvents TSosnapCenter As ToolStripButton
    Friend WithEvents TSosnapInters As ToolStripButton
    Friend WithEvents PanelOrder As Panel
End Class

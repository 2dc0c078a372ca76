Partial Class FrmDraw
    Inherits System.Windows.Forms.Form

    Friend WithEvents TSorder As ToolStrip
    Friend WithEvents TSavanti As ToolStripButton
    Friend WithEvents TSindietro As ToolStripButton
    Friend WithEvents TSprimopiano As ToolStripButton
    Friend WithEvents TSsecondopiano As ToolStripButton
    Friend WithEvents TSallPiano0 As ToolStripButton
    Friend WithEvents CreaOggettoComposto As ToolStripMenuItem
    Friend WithEvents ImportOggettoComposto As ToolStripMenuItem
    Friend WithEvents SWToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents SEToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents NEToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents NOToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents TShome As ToolStripButton
    Friend WithEvents TSesplodi As ToolStripButton
    Friend WithEvents ViewOggettiComposti As ToolStripMenuItem
    Friend WithEvents PicBar As PictureBox
    Friend WithEvents TSzoomArea As ToolStripButton
    Friend WithEvents TSzoomTutto As ToolStripButton
    Friend WithEvents TSpassoGrid As ToolStripTextBox
    Friend WithEvents ToolStripLabel8 As Windows.Forms.ToolStripLabel
    Friend WithEvents ToolStripLabel9 As Windows.Forms.ToolStripLabel
    Friend WithEvents TSEntityDisplay As ToolStripButton
    Friend WithEvents NascondiSelect As ToolStripMenuItem
    Friend WithEvents ViewCurve As ToolStripMenuItem
    Friend WithEvents CurvaToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents TScurva As ToolStripButton
    Friend WithEvents Label1 As Windows.Forms.Label
    Friend WithEvents TSestrudi As ToolStripButton
    Friend WithEvents TScopiaAppunti As ToolStripButton
    Friend WithEvents TSincollaAppunti As ToolStripButton
    Friend WithEvents ToolStripLabel3 As Windows.Forms.ToolStripLabel
    Friend WithEvents TStesto As ToolStripButton
    Friend WithEvents TSimmagine As ToolStripButton
    Friend WithEvents ViewTesti As ToolStripMenuItem
    Friend WithEvents FontDialog1 As FontDialog
    Friend WithEvents ImmagineToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents ViewImmagini As ToolStripMenuItem
    Friend WithEvents CmbImageLayout As ComboBox
    Friend WithEvents Label16 As Label
    Friend WithEvents ContextMenuStripPicOverlay As ContextMenuStrip
End Class

Partial Class FrmDraw
    Inherits System.Windows.Forms.Form

    Friend WithEvents PiramideToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ConoToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ParallelepipedoToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PoliedroToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem3 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents OggettoCompostoToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents TSDatabase As System.Windows.Forms.ToolStripButton
    Friend WithEvents PanelFile As System.Windows.Forms.Panel
    Friend WithEvents TSfile As System.Windows.Forms.ToolStrip
    Friend WithEvents ToolStripLabel2 As System.Windows.Forms.ToolStripLabel
    Friend WithEvents TSnuovo As System.Windows.Forms.ToolStripButton
    Friend WithEvents TSapri As System.Windows.Forms.ToolStripButton
    Friend WithEvents TSsalvaConNome As System.Windows.Forms.ToolStripButton
    Friend WithEvents TSchiudi As System.Windows.Forms.ToolStripButton
    Friend WithEvents TSesci As System.Windows.Forms.ToolStripButton
    Friend WithEvents FlowLayoutPanel1 As System.Windows.Forms.FlowLayoutPanel
    Friend WithEvents ToolStrip1 As System.Windows.Forms.ToolStrip
    Friend WithEvents ToolStripLabel6 As System.Windows.Forms.ToolStripLabel
    Friend WithEvents TSvista As System.Windows.Forms.ToolStripDropDownButton
    Friend WithEvents AltoToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents BassoToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents FronteToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents RetroToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents FacciaDXToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents FacciaSXToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents AssonometriaToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents TStzoom As System.Windows.Forms.ToolStripLabel
    Friend WithEvents TSpercZoom As System.Windows.Forms.ToolStripTextBox
    Friend WithEvents SuperficieToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents CerchioToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ArcoToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents TestoToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ViewSuperfici As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ViewCerchi As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents TSsuperficie As System.Windows.Forms.ToolStripButton
    Friend WithEvents TScerchio As System.Windows.Forms.ToolStripButton
    Friend WithEvents ListViewEditNodo As ListView
    Friend WithEvents ColumnHeader1 As ColumnHeader
End Class

Partial Class FrmDraw
    Inherits System.Windows.Forms.Form

    Friend WithEvents TxtComando As TextBox
    Friend WithEvents RichTextComandi As RichTextBox
    Friend WithEvents ToolTipComando As ToolTip
    Friend WithEvents TSPoliedro As ToolStripButton
    Friend WithEvents PanelCoordinate As Panel
    Friend WithEvents Label2 As Label
    Friend WithEvents TxtX As TextBox
    Friend WithEvents PanelVista As Panel
    Friend WithEvents PictureBox4 As PictureBox
    Friend WithEvents PictureBox3 As PictureBox
    Friend WithEvents PictureBox2 As PictureBox
    Friend WithEvents Label4 As Label
    Friend WithEvents TxtAngZ As TextBox
    Friend WithEvents TxtAngY As TextBox
    Friend WithEvents TxtAngX As TextBox
    Friend WithEvents PanelVisualizza As Panel
    Friend WithEvents TSvisualizza As ToolStrip
    Friend WithEvents ToolStripLabel1 As ToolStripLabel
    Friend WithEvents TSluce As ToolStripButton
    Friend WithEvents TSassi As ToolStripButton
    Friend WithEvents TSgriglia As ToolStripButton
    Friend WithEvents TSvisibilita As ToolStripDropDownButton
    Friend WithEvents VisualizzaTutto As ToolStripMenuItem
    Friend WithEvents NascondiTutto As ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem1 As ToolStripSeparator
    Friend WithEvents ViewLinee As ToolStripMenuItem
    Friend WithEvents ViewPolilinee As ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem2 As ToolStripSeparator
    Friend WithEvents ViewCubi As ToolStripMenuItem
    Friend WithEvents ViewSfere As ToolStripMenuItem
    Friend WithEvents ViewCilindri As ToolStripMenuItem
    Friend WithEvents ViewPiramidi As ToolStripMenuItem
    Friend WithEvents ViewConi As ToolStripMenuItem
    Friend WithEvents ViewParallelepipedi As ToolStripMenuItem
    Friend WithEvents ViewPoliedri As ToolStripMenuItem
    Friend WithEvents PanelObjDraw As Panel
    Friend WithEvents TSoggetti As ToolStrip
    Friend WithEvents TSDDinsertObj3D As ToolStripDropDownButton
    Friend WithEvents LineaToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents PolilineaToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents ToolStripSeparator3 As ToolStripSeparator
    Friend WithEvents CuboToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents SferaToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents CilindroToolStripMenuItem As ToolStripMenuItem
End Class

' Declares the fields of a Windows Forms drawing form: dialogs, split containers, tree view, combo
' and text boxes, tool strips with their buttons and menu items, scroll bars, panels and picture
' boxes. It also holds four private fields for a bitmap, a saved location and size, and a Boolean
' flag, which other code of this partial class reads and sets. The DataGridView import is a type
' import, so that class's nested types and shared members can be named without qualification.
Imports System.Windows.Forms.DataGridView
Imports TORSALIN
Imports All_Extensions.Class_cls
Imports System.ComponentModel

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Public Class FrmDraw
    Inherits System.Windows.Forms.Form

    'Richiesto da Progettazione Windows Form
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' Every control field is declared WithEvents, so Handles clauses elsewhere in the partial
    ''' class attach to whatever object the field holds, and assigning a new object moves those
    ''' handlers to it.
    ''' </summary>
    Friend WithEvents OpenFileDialog1 As OpenFileDialog
    Friend WithEvents SaveFileDialog1 As SaveFileDialog
    Friend WithEvents ToolTip1 As ToolTip
    Friend WithEvents SplitContainer1 As SplitContainer
    Friend WithEvents ComboBoxEditNodo As ComboBox
    Friend WithEvents TextBoxEditNodo As TextBox
    Friend WithEvents TreeViewProprieta As TreeView
    Friend WithEvents ComboBoxOggettiSel As ComboBox
    Friend WithEvents TSImpostazioni As ToolStrip
    Friend WithEvents Panel2 As Panel
    Friend WithEvents SplitContainer2 As SplitContainer
    Friend WithEvents PictureBox1 As PictureBox
    Friend WithEvents ToolStripDropDownButton1 As ToolStripDropDownButton
    Friend WithEvents EntityToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents HelpToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents InfoToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents ControllaAggiornamentiToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents AttivaSoftwareToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents PictureBoxOverlay As PictureBox
    Friend WithEvents FlowLayoutPanel2 As FlowLayoutPanel
    Friend WithEvents TSdraw As ToolStrip
    Friend WithEvents ToolStripLabel5 As ToolStripLabel
    Friend WithEvents TSLinea As ToolStripButton
    Friend WithEvents TSpolilinea As ToolStripButton
    Friend WithEvents ToolStripSeparator4 As ToolStripSeparator
    Friend WithEvents TScubo As ToolStripButton
    Friend WithEvents TSsfera As ToolStripButton
    Friend WithEvents TScilindro As ToolStripButton
    Friend WithEvents TSpiramide As ToolStripButton
    Friend WithEvents TScono As ToolStripButton
    Friend WithEvents TSparallelepipedo As ToolStripButton
    Friend WithEvents PanelDraw As Panel
    ''' <summary>
    ''' VScrollBar and HScrollBar are declared as separate controls, so their Value ranges are set
    ''' and read through these fields rather than through a panel's automatic scrolling.
    ''' </summary>
    Friend WithEvents VScrollBarVert As VScrollBar
    Friend WithEvents PanelBarraScorrOriz As FlowLayoutPanel
    Friend WithEvents HScrollBarOriz As HScrollBar
    Friend WithEvents PanelComandi As Panel
    Friend WithEvents LblComando As Label
    Friend WithEvents PanelComandiStoria As Panel
    Friend WithEvents ComandoToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem4 As ToolStripSeparator
    Friend WithEvents AnnullaToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents TSestendi As ToolStripButton
    Friend WithEvents TStaglia As ToolStripButton
    Friend WithEvents TSorto As ToolStripButton
    Friend WithEvents TSsnap As ToolStripButton
    Friend WithEvents PanelInquiry As Panel
    Friend WithEvents TSinquiry As ToolStrip
    Friend WithEvents TSinfo As ToolStripButton
    Friend WithEvents TSdistAng As ToolStripButton
    Friend WithEvents TSobjPiano0 As ToolStripButton
    Friend WithEvents TSundo As ToolStripButton
    Friend WithEvents TSredo As ToolStripButton
    Friend WithEvents TSshowInters As ToolStripButton
    Friend WithEvents TSquota As ToolStripButton
    Friend WithEvents QuotaToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents ViewQuote As ToolStripMenuItem
    Friend WithEvents BtnPropr As Button

    ''' <summary>
    ''' Dim at class level makes this a private field that starts as Nothing; as a Bitmap it holds
    ''' an unmanaged image, so replacing it leaves the old one for disposal by whoever replaces it.
    ''' </summary>
    Dim bmpDraw As Bitmap
    ''' <summary>
    ''' Point and Size are value types, so these start at (0,0) and Size.Empty until assigned.
    ''' </summary>
    Dim oldLocation As Point
    Dim oldSize As Size
    ''' <summary>
    ''' Starts False until some code sets it.
    ''' </summary>
    Dim OpenByCommandLine As Boolean
End Class

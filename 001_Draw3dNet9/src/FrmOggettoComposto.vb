' Declares part of a Windows Forms form: its control fields, a few private state fields, a
' constructor and a Dispose override. The constructor builds the controls through
' InitializeComponent. Dispose releases the component container before the base form cleans up.
Imports TORSALIN

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class FrmOggettoComposto
    Inherits System.Windows.Forms.Form

    'Richiesto da Progettazione Windows Form
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' WithEvents lets methods attach to these controls' events through Handles clauses. The fields
    ''' stay Nothing until InitializeComponent assigns them.
    ''' </summary>
    Friend WithEvents Button5 As Button
    Friend WithEvents BtnApplyVisFigli As Button
    Friend WithEvents Label19 As Label
    Friend WithEvents TextBox1 As TextBox
    Friend WithEvents ComboBox1 As ComboBox
    Friend WithEvents Label20 As Label
    Friend WithEvents Button7 As Button
    Friend WithEvents Label21 As Label
    Friend WithEvents Label22 As Label
    Friend WithEvents Panel8 As Panel
    Friend WithEvents Label23 As Label
    Friend WithEvents ToolStrip3 As ToolStrip
    Friend WithEvents ToolStripButton5 As ToolStripButton
    Friend WithEvents ToolStrip4 As ToolStrip
    Friend WithEvents ToolStripButton1 As ToolStripButton
    Friend WithEvents ToolStripButton2 As ToolStripButton
    Friend WithEvents ToolStripButton3 As ToolStripButton
    Friend WithEvents ToolStripButton4 As ToolStripButton
    Friend WithEvents Label24 As Label
    Friend WithEvents Button8 As Button
    Friend WithEvents Label25 As Label
    Friend WithEvents PanelImmagine As Panel
    Friend WithEvents CmbImageLayout As ComboBox
    Friend WithEvents Label26 As Label
    Friend WithEvents TxtAlfaImg As TextBox
    Friend WithEvents Label27 As Label
    Friend WithEvents BtnApply As Button
    Friend WithEvents TxtScalaYImg As TextBox
    Friend WithEvents Label28 As Label
    Friend WithEvents TxtScalaXImg As TextBox
    Friend WithEvents Label29 As Label
    Friend WithEvents Button9 As Button
    Friend WithEvents TxtFileImmagine As TextBox
    Friend WithEvents Label30 As Label
    Friend WithEvents TSselFigli As ToolStripButton
    Friend WithEvents TSdeselFigli As ToolStripButton
    Friend WithEvents lblCampitura As Label
    Friend WithEvents lblImmagine As Label
    Friend WithEvents ColorDialog1 As ColorDialog
    Friend WithEvents OpenFileDialog1 As OpenFileDialog

    ''' <summary>
    ''' Created together with the form, so it is never Nothing while the form exists.
    ''' </summary>
    Private Oggetto As New OggettoComposto
    ''' <summary>
    ''' Public and starting at -1, so callers can assign it before showing the form.
    ''' </summary>
    Public IDOggettoComposto As Integer = -1

    ''' <summary>
    ''' Starts False for each new form.
    ''' </summary>
    Private datiModificati As Boolean = False
    Private DC As New DrawContext
    ''' <summary>
    ''' Starts as an empty string rather than Nothing.
    ''' </summary>
    Private serAnte As String = ""

    ''' <summary>
    ''' InitializeComponent must run here, before any code uses the control fields.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
    End Sub

    'Form esegue l'override del metodo Dispose per pulire l'elenco dei componenti.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' The Finally block makes MyBase.Dispose run even if disposing the components throws.
        Try
            ' The container is disposed only on an explicit Dispose call (disposing True) and only
            ' when it exists.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub
End Class

' Designer half of a Windows Forms form. It declares the form's controls and keeps per-form state:
' a TORSALIN.Curva, a TORSALIN.DrawContext and a few fields. The constructor builds the layout,
' and disposal releases the designer container.
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class FrmCurva
    Inherits System.Windows.Forms.Form

    'Designer richiesto da Windows Form.
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' WithEvents lets Handles clauses in the other partial half bind to these controls.
    ''' </summary>
    Friend WithEvents BtnEqTipo As Button
    Friend WithEvents PicAnteprima As PictureBox
    Friend WithEvents Label35 As Label
    Friend WithEvents txtS1elica2 As TextBox
    Friend WithEvents BtnVert As Button
    Friend WithEvents PanelEqTipo3 As Panel
    Friend WithEvents PicElica3 As PictureBox
    Friend WithEvents TxtLelica3 As TextBox
    Friend WithEvents Label36 As Label
    Friend WithEvents Label37 As Label
    Friend WithEvents Label38 As Label
    Friend WithEvents Label39 As Label
    Friend WithEvents TxtEqYElica3 As TextBox
    Friend WithEvents TxtEqZElica3 As TextBox
    Friend WithEvents TxtBelica3 As TextBox
    Friend WithEvents TxtAelica3 As TextBox
    Friend WithEvents Label40 As Label
    Friend WithEvents Label41 As Label
    Friend WithEvents Label42 As Label
    Friend WithEvents TxtEqXElica3 As TextBox
    Friend WithEvents BtnEqTipo3 As Button
    Friend WithEvents TxtMsgElica3 As TextBox
    Friend WithEvents RdbXElica3 As RadioButton
    Friend WithEvents RdbYElica3 As RadioButton
    Friend WithEvents RdbZElica3 As RadioButton
    Friend WithEvents Button5 As Button
    Friend WithEvents ToolTip1 As ToolTip

    Private Curva As New TORSALIN.Curva
    ''' <summary>
    ''' Public, so a caller can set it before showing the form; it holds -1 until assigned.
    ''' </summary>
    Public IDCurva As Integer = -1
    Private datiModificati As Boolean = False
    Private DC As New TORSALIN.DrawContext
    Private serAnte As String = ""

    Public Sub New()
        InitializeComponent()
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' Finally ensures the base Form is disposed even if releasing the container throws.
        Try
            ' The container is released only on an explicit Dispose, and only if it was created.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub
End Class

Imports TORSALIN

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Public Class FrmDisplay
    Inherits System.Windows.Forms.Form

    'Richiesto da Progettazione Windows Form
    Private components As System.ComponentModel.IContainer

    Dim MinLuce As Single
    Dim MaxLuce As Single

    ' crea context DRAW per aprire list comandi
    Dim DCdisplay As New DrawContext

    ''' <summary>
    ''' InitializeComponent must run before anything touches the controls; until then every field
    ''' above is Nothing.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
    End Sub

    'Form esegue l'override del metodo Dispose per pulire l'elenco dei componenti.
    <System.Diagnostics.DebuggerNonUserCode()>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' Finally makes sure the base form is disposed even if disposing the components throws.
        Try
            ' When disposing is False the call comes from the finalizer, so managed components are
            ' left alone. components stays Nothing if the designer never created it.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            ' The base Dispose releases the window handle and the child controls. It must run
            ' exactly once per call, whatever happened above.
            MyBase.Dispose(disposing)
        End Try
    End Sub

End Class

''' <summary>Stato del comando di disegno in corso (ModD3d25.ComandoDisegno).</summary>
Public Class ComaDis
    Public Descr As String = ""
    Public Punto1 As Point3D
    Public Punto2 As Point3D
    Public Punto3 As Point3D
    Public DS As Double
    Public S0 As Double
    Public Ex As Double
    Public Ey As Double
    Public Ez As Double
    Public nRepeat As Integer
    Public CurvaEnabled As Boolean
    Public DrawPoly As String = ""
    Public TipoPoly As String = ""
    Public SourceEstrude As String = ""
End Class

''' <summary>Vertice di un oggetto scelto per il comando Stira.</summary>
Public Class VerticeSelezionato
    Public Oggetto As IOggettoDraw
    Public Indice As Integer
End Class

''' <summary>
''' Faccia poligonale 3D con la sua proiezione 2D e lo stile di disegno. Gli oggetti la generano
''' (GeneraFacce) in coordinate del modello; ProiettaFacce riempie Punti2D, MediaX/Y/Z e Visibile.
''' </summary>
Public Class Faccia3D
    Public Property Punti3D As Point3D()
    Public Property Punti2D As PointF()
    Public Property Buchi As List(Of Point3D())
    Public Property OggettoOrigine As IOggettoDraw
    Public Property IdOggetto As Integer
    Public Property ZOrder As Integer

    Public Property Colore As Color = Color.Gray
    Public Property ColBordo As Color = Color.Black
    Public Property Spessore As Single = 1
    Public Property TipoTratteggio As String = "Continua"
    Public Property Campitura As String = "Opaco"
    Public Property fileImmagine As String = ""
    Public Property mostraNascoste As Boolean
    Public Property disBordo As Boolean
    Public Property FaccEspansa As Boolean

    Public Property Visibile As Boolean = True
    Public Property MediaX As Single
    Public Property MediaY As Single
    Public Property MediaZ As Single

    ''' <summary>Profondità media della faccia proiettata (ordinamento del pittore).</summary>
    Public Property ZMedio As Single
        Get
            Return MediaZ
        End Get
        Set(value As Single)
            MediaZ = value
        End Set
    End Property

    ''' <summary>Quota media della faccia proiettata.</summary>
    Public ReadOnly Property Z As Single
        Get
            Return MediaZ
        End Get
    End Property

    Public Sub New()
    End Sub

    Public Sub New(ParamArray pts As Point3D())
        Punti3D = pts
    End Sub
End Class

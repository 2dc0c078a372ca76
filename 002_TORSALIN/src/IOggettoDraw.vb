''' <summary>
''' Ciò che ogni oggetto disegnabile offre al motore: identità, appartenenza a un oggetto composto,
''' ordine, visibilità, le proprie facce e il proprio ingombro, lo spostamento.
''' </summary>
Public Interface IOggettoDraw
    Property ID As Integer
    Property IdOggettoPadre As Integer
    Property ZOrder As Integer
    Property ColoreRifObj As Color
    Property Hide As Boolean
    Function GetBox3D() As Box3D
    Function GeneraFacce(Optional np As Integer = -1) As List(Of Faccia3D)
    Sub Trasla(dx As Single, dy As Single, dz As Single)
    Function CopiaTraslata(dx As Single, dy As Single, dz As Single, ouNames As HashSet(Of String), ocNames As HashSet(Of String)) As IOggettoDraw
End Interface

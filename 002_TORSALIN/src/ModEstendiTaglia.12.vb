Partial Public Module ModEstendiTaglia

    ''' <summary>Confronta i punti per coordinate (HashSet, Distinct).</summary>
    Public Class Point3DComparer
        Implements IEqualityComparer(Of Point3D)

        Public Overloads Function Equals(a As Point3D, b As Point3D) As Boolean Implements IEqualityComparer(Of Point3D).Equals
            Return a = b
        End Function

        Public Overloads Function GetHashCode(p As Point3D) As Integer Implements IEqualityComparer(Of Point3D).GetHashCode
            Return If(p Is Nothing, 0, p.GetHashCode())
        End Function
    End Class

    ''' <summary>Un punto di taglio tra un lato del cluster e un segmento del target.</summary>
    Public Class CutInfo
        Public P As Point3D
        Public Target As IOggettoDraw
        Public idxSeg As Integer
        Public tSeg As Double
        Public idxClusterEdge As Integer
        Public tCluster As Double
        Public idxTargetSeg As Integer
        Public tTarget As Double
    End Class

    ''' <summary>Lato di una faccia target ridotto al piano del cluster.</summary>
    Public Class SegmentoTargetRidotto
        Public A As Point3D
        Public B As Point3D
        Public Target As IOggettoDraw
        Public idxTargetSeg As Integer
    End Class

    ''' <summary>Semi-lato (half-edge) della mesh dei loop: da FromP a ToP, con il gemello opposto.</summary>
    Public Class HE
        Public FromP As Point3D
        Public ToP As Point3D
        Public Twin As HE
        Public IsBordo As Boolean
        Public Angle As Double
        Public Used As Boolean
    End Class

    ''' <summary>Tratto candidato di una linea tagliata (spezzata di punti).</summary>
    Public Class TrattoCandidato
        Public Punti3D As New List(Of Point3D)
    End Class

    ''' <summary>Parte da tenere nel taglio: codici di ObjPreviewInfo.TagliareDa.</summary>
    Public Enum TipoRefTaglia
        SX = 1
        DX = 2
    End Enum

    ''' <summary>Ordina i semi-lati per angolo crescente.</summary>
    Private Function CompareHeByAngle(a As HE, b As HE) As Integer
        Return a.Angle.CompareTo(b.Angle)
    End Function

End Module

''' <summary>Due oggetti sono uguali se hanno lo stesso tipo e lo stesso ID.</summary>
Public Class ObjTipoIdComparer
    Implements IEqualityComparer(Of IOggettoDraw)

    Public Shared ReadOnly Instance As New ObjTipoIdComparer

    Public Overloads Function Equals(a As IOggettoDraw, b As IOggettoDraw) As Boolean Implements IEqualityComparer(Of IOggettoDraw).Equals
        If a Is Nothing OrElse b Is Nothing Then Return a Is b
        Return a.GetType() Is b.GetType() AndAlso a.ID = b.ID
    End Function

    Public Overloads Function GetHashCode(o As IOggettoDraw) As Integer Implements IEqualityComparer(Of IOggettoDraw).GetHashCode
        If o Is Nothing Then Return 0
        Return o.GetType().GetHashCode() Xor o.ID
    End Function
End Class

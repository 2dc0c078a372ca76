''' <summary>Scatola allineata agli assi che contiene un oggetto (Min, Max).</summary>
Public Class Box3D
    Public Property Min As Point3D
    Public Property Max As Point3D

    Public Sub New(pMin As Point3D, pMax As Point3D)
        Min = pMin
        Max = pMax
    End Sub

    ''' <summary>Vera se gli estremi esistono, sono finiti e Min non supera Max.</summary>
    Public Function IsValid() As Boolean
        If Min Is Nothing OrElse Max Is Nothing Then Return False
        For Each v In {Min.X, Min.Y, Min.Z, Max.X, Max.Y, Max.Z}
            If Double.IsNaN(v) OrElse Double.IsInfinity(v) Then Return False
        Next
        Return Min.X <= Max.X AndAlso Min.Y <= Max.Y AndAlso Min.Z <= Max.Z
    End Function

    ''' <summary>Restituisce gli 8 vertici della scatola.</summary>
    Public Function Corners() As IEnumerable(Of Point3D)
        Dim l As New List(Of Point3D)
        For Each x In {Min.X, Max.X}
            For Each y In {Min.Y, Max.Y}
                For Each z In {Min.Z, Max.Z}
                    l.Add(New Point3D(x, y, z))
                Next
            Next
        Next
        Return l
    End Function
End Class

''' <summary>Piano di proiezione 2D.</summary>
Public Enum Piano2D
    XY
    XZ
    YZ
End Enum

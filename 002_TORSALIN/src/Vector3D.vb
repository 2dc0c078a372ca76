''' <summary>
''' Vettore 3D (direzioni, normali). Classe: i chiamanti controllano "Is Nothing".
''' </summary>
Public Class Vector3D
    Public Property X As Double
    Public Property Y As Double
    Public Property Z As Double

    Public Sub New(x As Double, y As Double, z As Double)
        Me.X = x
        Me.Y = y
        Me.Z = z
    End Sub

    Public Function Length() As Double
        ' Euclidean norm; (3,4,0) gives 5.
        Return Math.Sqrt(X * X + Y * Y + Z * Z)
    End Function

    Public ReadOnly Property Magnitude As Double
        Get
            ' Recomputed from Length on every read, so it always matches the current components.
            Return Length()
        End Get
    End Property

    ''' <summary>Versore; il vettore nullo resta nullo.</summary>
    Public Function Normalize() As Vector3D
        Dim l = Length()
        ' Only an exact zero is caught here; Quota tests Length() < 0.0001 before normalizing, so
        ' near-zero vectors never reach this division there. Example: (3,4,0) becomes (0.6,0.8,0).
        If l = 0 Then Return New Vector3D(0, 0, 0)
        Return New Vector3D(X / l, Y / l, Z / l)
    End Function

    Public Shared Function Dot(a As Vector3D, b As Vector3D) As Double
        Return a.X * b.X + a.Y * b.Y + a.Z * b.Z
    End Function

    Public Shared Function Cross(a As Vector3D, b As Vector3D) As Vector3D
        ' Right-handed: Cross((1,0,0),(0,1,0)) gives (0,0,1); swapping the arguments flips the
        ' sign.
        Return New Vector3D(a.Y * b.Z - a.Z * b.Y, a.Z * b.X - a.X * b.Z, a.X * b.Y - a.Y * b.X)
    End Function

    ''' <summary>
    ''' Both scaling orders give the same result; every operator builds a new Vector3D and leaves
    ''' its operands unchanged.
    ''' </summary>
    Public Shared Operator *(v As Vector3D, k As Double) As Vector3D
        Return New Vector3D(v.X * k, v.Y * k, v.Z * k)
    End Operator

    Public Shared Operator *(k As Double, v As Vector3D) As Vector3D
        Return New Vector3D(v.X * k, v.Y * k, v.Z * k)
    End Operator

    ''' <summary>Prodotto scalare del vettore con il punto letto come vettore posizione.</summary>
    Public Shared Operator *(v As Vector3D, p As Point3D) As Double
        Return v.X * p.X + v.Y * p.Y + v.Z * p.Z
    End Operator

    Public Shared Operator /(v As Vector3D, k As Double) As Vector3D
        ' With k = 0 the Double division yields infinities or NaN rather than throwing.
        Return New Vector3D(v.X / k, v.Y / k, v.Z / k)
    End Operator

    Public Shared Operator -(v As Vector3D) As Vector3D
        Return New Vector3D(-v.X, -v.Y, -v.Z)
    End Operator

    Public Shared Operator +(a As Vector3D, b As Vector3D) As Vector3D
        Return New Vector3D(a.X + b.X, a.Y + b.Y, a.Z + b.Z)
    End Operator

    Public Shared Operator -(a As Vector3D, b As Vector3D) As Vector3D
        Return New Vector3D(a.X - b.X, a.Y - b.Y, a.Z - b.Z)
    End Operator
End Class

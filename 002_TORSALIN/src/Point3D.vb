''' <summary>
''' Punto nello spazio 3D (coordinate del modello). È una classe (tipo riferimento): i chiamanti
''' controllano "Is Nothing" e modificano X, Y, Z sul posto.
''' </summary>
Public Class Point3D
    Public Property X As Double
    Public Property Y As Double
    Public Property Z As Double

    Public Sub New()
    End Sub

    Public Sub New(x As Double, y As Double, z As Double)
        Me.X = x
        Me.Y = y
        Me.Z = z
    End Sub

    ''' <summary>Vero se p dista da questo punto al più tol su ciascun asse.</summary>
    Public Function IsSame(p As Point3D, tol As Double) As Boolean
        If p Is Nothing Then Return False
        Return Math.Abs(X - p.X) <= tol AndAlso Math.Abs(Y - p.Y) <= tol AndAlso Math.Abs(Z - p.Z) <= tol
    End Function

    Public Function DistanzaQuadrata(p As Point3D) As Double
        Dim dx = X - p.X, dy = Y - p.Y, dz = Z - p.Z
        Return dx * dx + dy * dy + dz * dz
    End Function

    Public Overrides Function Equals(obj As Object) As Boolean
        Dim p = TryCast(obj, Point3D)
        Return p IsNot Nothing AndAlso X = p.X AndAlso Y = p.Y AndAlso Z = p.Z
    End Function

    Public Overrides Function GetHashCode() As Integer
        Return X.GetHashCode() Xor (Y.GetHashCode() << 2) Xor (Z.GetHashCode() >> 2)
    End Function

    Public Overrides Function ToString() As String
        Return $"({X}; {Y}; {Z})"
    End Function

    Public Shared Operator +(a As Point3D, b As Point3D) As Point3D
        Return New Point3D(a.X + b.X, a.Y + b.Y, a.Z + b.Z)
    End Operator

    Public Shared Operator -(a As Point3D, b As Point3D) As Point3D
        Return New Point3D(a.X - b.X, a.Y - b.Y, a.Z - b.Z)
    End Operator

    Public Shared Operator *(k As Double, p As Point3D) As Point3D
        Return New Point3D(k * p.X, k * p.Y, k * p.Z)
    End Operator

    Public Shared Operator +(p As Point3D, v As Vector3D) As Point3D
        Return New Point3D(p.X + v.X, p.Y + v.Y, p.Z + v.Z)
    End Operator

    Public Shared Operator -(p As Point3D, v As Vector3D) As Point3D
        Return New Point3D(p.X - v.X, p.Y - v.Y, p.Z - v.Z)
    End Operator

    ''' <summary>Uguaglianza delle coordinate (due Nothing sono uguali).</summary>
    Public Shared Operator =(a As Point3D, b As Point3D) As Boolean
        If a Is Nothing OrElse b Is Nothing Then Return a Is b
        Return a.Equals(b)
    End Operator

    Public Shared Operator <>(a As Point3D, b As Point3D) As Boolean
        Return Not a = b
    End Operator
End Class

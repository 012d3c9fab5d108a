' Represents a two-component vector of doubles with sum, difference, scalar product, dot product,
' 2D cross product and tolerance-based equality.
Namespace ThuVienScale
Public Class Vector
    Public X As Double
    Public Y As Double

    Public Sub New(x1 As Double, y1 As Double)
        X = x1
        Y = y1
    End Sub

    Public Sub New()
        ' The parameterless form leaves both components NaN.
        Me.New(Double.NaN, Double.NaN)
    End Sub

    Public Shared Operator +(h1 As Vector, h2 As Vector) As Vector
        Return New Vector(h1.X + h2.X, h1.Y + h2.Y)
    End Operator

    Public Shared Operator -(h1 As Vector, h2 As Vector) As Vector
        Return New Vector(h1.X - h2.X, h1.Y - h2.Y)
    End Operator

    ''' <summary>
    ''' Subtracts the same number from both X and Y.
    ''' </summary>
    Public Shared Operator -(h1 As Vector, h2 As Double) As Vector
        Return New Vector(h1.X - h2, h1.Y - h2)
    End Operator

    Public Shared Operator *(h2 As Double, h1 As Vector) As Vector
        Return New Vector(h1.X * h2, h1.Y * h2)
    End Operator

    Public Shared Operator *(h1 As Vector, h2 As Vector) As Double
        Return h1.X * h2.X + h1.Y * h2.Y
    End Operator

    ''' <summary>
    ''' Returns the z part of the 3D cross product, which is positive when v lies counterclockwise
    ''' of this vector.
    ''' </summary>
    Public Function Cross(v As Vector) As Double
        Return X * v.Y - Y * v.X
    End Function

    Public Overrides Function Equals(obj As Object) As Boolean
        Dim a As Vector = DirectCast(obj, Vector)
        If a Is Nothing Then Return False
        ' Equality depends on ThuVien_Scale.IsZero applied to the difference of each component.
        Return ThuVien_Scale.IsZero(X - a.X) AndAlso ThuVien_Scale.IsZero(Y - a.Y)
    End Function
End Class
End Namespace

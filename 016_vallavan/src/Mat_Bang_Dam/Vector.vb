' Provides a minimal 2D vector with addition, subtraction, scaling, dot product and cross product.
' The line-intersection routine uses it, and VectorLine pairs two of these as segment endpoints.
Namespace Mat_Bang_Dam
Public Class Vector
    Public X, Y As Double
    Public Sub New(ByVal x1 As Double, ByVal y1 As Double)
        X = x1
        Y = y1
    End Sub

    Public Sub New()
        ' An unset vector holds NaN coordinates, so any arithmetic on it yields NaN rather than a
        ' plausible origin.
        Me.New(Double.NaN, Double.NaN)
    End Sub

    Public Shared Operator +(ByVal h1 As Vector, ByVal h2 As Vector) As Vector
        Return New Vector(h1.X + h2.X, h1.Y + h2.Y)
    End Operator
    Public Shared Operator -(ByVal h1 As Vector, ByVal h2 As Vector) As Vector
        Return New Vector(h1.X - h2.X, h1.Y - h2.Y)
    End Operator

    Public Shared Operator -(ByVal h1 As Vector, ByVal h2 As Double) As Vector
        Return New Vector(h1.X - h2, h1.Y - h2)
    End Operator

    Public Shared Operator *(ByVal h2 As Double, ByVal h1 As Vector) As Vector
        Return New Vector(h1.X * h2, h1.Y * h2)
    End Operator

    Public Shared Operator *(ByVal h1 As Vector, ByVal h2 As Vector) As Double
        Return h1.X * h2.X + h1.Y * h2.Y
    End Operator

    ''' <summary>
    ''' Gives the z-component of the 3D cross product; (1,0) with (0,1) gives 1, and zero means the
    ''' vectors are parallel.
    ''' </summary>
    Public Function Cross(ByVal v As Vector) As Double
        Return X * v.Y - Y * v.X
    End Function

    Public Overrides Function Equals(ByVal obj As Object) As Boolean
        Dim v = CType(obj, Vector)
        If v Is Nothing Then Return False
        ' Coordinates are compared with Maths.IsZero on their differences, so equality is within
        ' that helper's tolerance, not exact.
        Return Maths.IsZero(X - v.X) AndAlso Maths.IsZero(Y - v.Y)
    End Function
End Class

Public Class VectorLine
    Public Start As Vector
    Public [End] As Vector


    Public Sub New(x1 As Double, y1 As Double, x2 As Double, y2 As Double)
        Start = New Vector(x1, y1)
        [End] = New Vector(x2, y2)
    End Sub
End Class
End Namespace

' Tests whether a curve is a rectangle and, if so, records its long and short sides in
' metres-scaled units.
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry

Namespace Mat_Bang_Dam
''' <summary>
''' Class to hold the properties of the chosen bounding rectangle.
''' </summary>
Public Class Rectangle
    Public Dai As Double = 0.0
    Public Rong As Double = 0.0
    Public Curve As Curve = Nothing
    Public Coordinates As Point3dCollection
    ''' <summary>
    ''' HasValue stays False, with Dai and Rong at 0, when the curve is Nothing or fails the test.
    ''' </summary>
    Public HasValue As Boolean = False
    Public Sub New()
    End Sub
    Public Sub New(ByVal cv As Curve)
        Me.Curve = cv
        If cv IsNot Nothing Then
            Coordinates = Curves.Coordinates(cv)
            Dim a = DBObjectCollections.ToList(Curves.Explode(cv))
            ' Pieces of 10 units or less are dropped, and the rest are sorted shortest first.
            Dim b = DBObjectCollections.ToList(Of Curve)(a, Function(x) Curves.Length(x) > 10).OrderBy(Function(x) Curves.Length(x)).ToList()

            ' Exactly four sides are required: two equal short ones and two equal long ones,
            ' within 0.1. Their product must also match the curve's area.
            If b.Count = 4 AndAlso
                Maths.Eq(Curves.Length(b(0)), Curves.Length(b(1)), 0.1) AndAlso
                Maths.Eq(Curves.Length(b(2)), Curves.Length(b(3)), 0.1) AndAlso
                 Maths.Eq(cv.Area, Curves.Length(b(0)) * Curves.Length(b(2)), 0.1) Then
                Me.HasValue = True
                ' Lengths are scaled by 0.001, so sides of 3000 and 1500 give Dai 3 and Rong 1.5.
                Me.Dai = Math.Round(b.Max(Function(x) Curves.Length(x)) * 0.001, 5)
                Me.Rong = Math.Round(b.Min(Function(x) Curves.Length(x)) * 0.001, 5)
            End If

        End If
    End Sub
End Class
End Namespace

' Plain data record grouping a Ben reference, two Double values and two 2D points.
Imports Autodesk.AutoCAD.Geometry

Namespace Dimcot
Public Class Coc
    Public Property Ben As Ben
    Public Property Lytrinh As Double
    Public Property Cachtuyen As Double
    Public Property Diem As Point2d
    Public Property DiemGiong As Point2d
End Class
End Namespace

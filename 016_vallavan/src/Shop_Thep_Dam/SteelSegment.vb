Imports Autodesk.AutoCAD.DatabaseServices
Imports vallavan.Mat_Bang_Dam

Namespace Shop_Thep_Dam
''' <summary>
''' One bar of a beam shop drawing as the analysers find it: the drawn curve (flattened and as drawn),
''' the longest piece and the pieces joined to it, the beam's top and bottom lines, the level, and the
''' bar's data (SteelInfor read from the drawing, SteelItem for cutting).
''' </summary>
Public Class SteelSegment
    Public Property Curve As Curve
    Public Property CurveFull As Curve
    Public Property CVMax As Curve
    Public Property CVS As New List(Of Curve)
    Public Property CBTUp As Curve
    Public Property CBTDown As Curve
    Public Property Elevation As Double
    Public Property IsUp As Boolean
    Public Property ObjectId As ObjectId
    Public Property SteelItem As SteelItem
    Public Property SteelInfor As SteelInfor
End Class
End Namespace

Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports vallavan.Mat_Bang_Dam

Namespace Shop_Thep_Dam
''' <summary>
''' One bar of a beam shop drawing as the analysers find it: the drawn curve (flattened and as drawn),
''' the longest piece and the pieces joined to it, the beam's top and bottom lines, the level, and the
''' bar's data (SteelInfor read from the drawing, SteelItem for cutting), the bar-mark texts found near it
''' (PointProfiles), the suffix added to its mark, and its midpoint before it is moved out for the shop drawing.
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
    Public Property PointProfiles As New List(Of PR_Tool.PointProfile)
    Public Property Suffix As String = ""
    Public Property MiddleCenter As Point3d

    ''' <summary>A copy whose SteelItem and SteelInfor can be changed apart (a bar split into two or three).</summary>
    Public Function Clone() As SteelSegment
        Dim c = CType(MemberwiseClone(), SteelSegment)
        c.SteelItem = SteelItem?.Clone
        c.SteelInfor = SteelInfor?.Clone
        c.CVS = New List(Of Curve)(CVS)
        c.PointProfiles = New List(Of PR_Tool.PointProfile)(PointProfiles)
        Return c
    End Function
End Class
End Namespace

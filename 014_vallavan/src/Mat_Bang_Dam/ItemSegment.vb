' Holds one segment's type, sizes, two 3D points, material, name, AutoCAD line and rectangle, and
' nests further segments in Items to form a tree.
Imports Autodesk.AutoCAD.Geometry


Namespace Mat_Bang_Dam
    Public Class ItemSegment
        Public Property ItemSegmentType As ItemSegmentType
        ''' <summary>
        ''' Chiều rộng
        ''' </summary>
        Public Property B As Double
        Public Property H As Double
        Public Property L As Double
        Public Property T As Double
        Public Property P01 As Point3d
        Public Property P02 As Point3d
        Public Property Material As String
        Public Property Name As String
        ''' <summary>
        ''' Created empty with every instance, so child segments can be added without first
        ''' assigning a list.
        ''' </summary>
        Public Items As New List(Of ItemSegment)
        Public Property Line As Autodesk.AutoCAD.DatabaseServices.Line
        Friend Property Rectangle As Rectangle
        Public Property DaiAddress As String
        Public Property RongAddress As String
        ''' <summary>
        ''' Starts at 1 for each new instance, not 0.
        ''' </summary>
        Public Count As Integer = 1
    End Class
End Namespace

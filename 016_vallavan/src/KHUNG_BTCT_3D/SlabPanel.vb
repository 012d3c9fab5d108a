' A story's slab panel between two X and two Y axes, stored by Id; inactive panels are skipped by
' story lookups.
Namespace KHUNG_BTCT_3D
Public Class SlabPanel
    Public Property Id As String
    Public Property StoryId As String

    Public Property AxisX1 As String
    Public Property AxisX2 As String
    Public Property AxisY1 As String
    Public Property AxisY2 As String

    Public Property Thickness As Double
    Public Property IsActive As Boolean = True
End Class
End Namespace

Namespace KHUNG_BTCT_3D
Public Class SlabCell
    Public Property Id As String
    Public Property StoryId As String
    Public Property BelowStoryId As String
    Public Property AxisX1Id As String
    Public Property AxisY1Id As String

    Public Property Thickness As Double
    Public Property SlabOffset As Double
    Public Property IsActive As Boolean = True
    ''' <summary>What the cell is; the frame window names only Regular cells.</summary>
    Public Property Role As SlabRole = SlabRole.Regular

    Public Property Name As String = ""

    ' Danh sách X, Y của các đỉnh đa giác, tạo thành một đa giác đóng.
    Public Property PolyX As New List(Of Double)
    ''' <summary>
    ''' Keep PolyY the same length as PolyX; entries at the same index form one vertex.
    ''' </summary>
    Public Property PolyY As New List(Of Double)
End Class

Public Enum SlabRole
    Regular
End Enum
End Namespace

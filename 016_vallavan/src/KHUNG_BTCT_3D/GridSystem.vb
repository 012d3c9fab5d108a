Namespace KHUNG_BTCT_3D
''' <summary>
''' Lưới trục (trục A/B/C..., trục 1/2/3..., T1/T2/T3...)
''' Mỗi trục X, Y, Z đều chứa thuộc tính kích thước cột/dầm riêng biệt.
''' </summary>
Public Class GridAxis
    Public Property Id As String
    Public Property Name As String
    Public Property Spacing As Double            ' chiều dài đoạn trục liền trước (mm)
    Public Property Coordinate As Double         ' tọa độ tuyệt đối (mm)

    ' ================================================================
    ' ==== Tầng Z (Tầng): Chiều cao của tầng và các offset cao độ ====
    ' ================================================================
    Public Property StoryHeight As Double        ' chiều cao tầng (= Spacing của trục Z)
    Public Property TopExtension As Double       ' Span of extension of the column out of the top story (mm)
    Public Property SlabThickness As Double      ' đồ dày bản sàn (mm)
    Public Property SlabOffset As Double         ' khoảng cách từ sàn đến lưng dầm giáp bản (mm)


    ' ================================================================
    ' ==== Giá trị tiết diện Cột / Dầm gắn liền với Trục này ====
    ' ================================================================
    
    ' Kích thước B2 và H của dầm, cột
    Public Property SectionB As Double
    Public Property SectionH As Double

    ' Khoảng cách đẩy (offset) tâm dầm/cột so với tâm của trục (hoặc tim hình học của lưới)
    Public Property OffsetB1 As Double
    Public Property OffsetB1x As Double
    Public Property OffsetB1y As Double
End Class

Public Class GridLine
    Public Property Id As String
    Public Property Name As String
    Public Property X1 As Double
    Public Property Y1 As Double
    Public Property X2 As Double
    Public Property Y2 As Double

    ' ================================================================
    ' ==== Thuộc tính tiết diện vẽ thực tế trên đường lưới này ====
    ' ================================================================
    Public Property SectionB As Double = 300
    Public Property SectionH As Double = 500
    Public Property OffsetB1 As Double = 0

    ' Dùng xác định trục đứng dọc hay ngang (cho việc gán kích thước đã khai báo)
    Public Property IsXType As Boolean
    Public Property Position As Double
End Class

''' <summary>Quản lý toàn bộ hệ lưới</summary>
Public Class GridSystem
    ''' <summary>Các trục X (cam A, B, C...)</summary>
    Public Property AxesX As New List(Of GridAxis)
    Public Property AxesY As New List(Of GridAxis)
    Public Property AxesZ As New List(Of GridAxis)

    Public Property GridLines As New List(Of GridLine)

    Public Sub RecalcCoordinates(axes As List(Of GridAxis))
        Dim runningTotal As Double = 0
        For i = 0 To axes.Count - 1
            ' The first axis is pinned at 0 and its Spacing cleared, so each later Spacing is the
            ' gap to the axis before it, e.g. spacings 6000, 4500 after the first give coordinates
            ' 0, 6000, 10500.
            If i = 0 Then
                axes(i).Spacing = 0
                axes(i).Coordinate = 0
            Else
                runningTotal += axes(i).Spacing
                axes(i).Coordinate = runningTotal
            End If
        Next
    End Sub

    ''' <summary>
    ''' Unlike RecalcCoordinates, each Spacing is added after its own Coordinate is set, so a
    ''' story's Spacing is its height up to the next level, e.g. 3600, 3300 give levels 0, 3600. The
    ''' first Spacing is kept.
    ''' </summary>
    Public Sub RecalcCoordinatesZ(axes As List(Of GridAxis))
        Dim running As Double = 0
        For i = 0 To axes.Count - 1
            axes(i).Coordinate = running
            ' StoryHeight is overwritten from Spacing on every pass, so a change made to
            ' StoryHeight alone is lost.
            axes(i).StoryHeight = axes(i).Spacing
            running += axes(i).Spacing
        Next
    End Sub

    ''' <summary>Tên trục X tiếp theo (A→Z→AA→AB...)</summary>
    Public Function NextAxisXName() As String
        Dim idx = AxesX.Count
        Dim name As String = ""
        Do
            name = ""
            Dim n = idx
            Do
                ' Bijective base 26: 0 gives A, 25 gives Z, 26 gives AA, 27 gives AB. Subtracting
                ' 1 after the division makes A count as a digit rather than a zero.
                name = Chr(Asc("A"c) + (n Mod 26)) & name
                n = n \ 26 - 1
            Loop While n >= 0
            idx += 1
        Loop While AxesX.Any(Function(a) a.Id = name OrElse a.Name = name)
        Return name
    End Function

    ''' <summary>Tên trục Y tiếp theo (1→2→3...)</summary>
    Public Function NextAxisYName() As String
        ' Axes "1" and "3" give "4", not "2", because the search starts at count + 1.
        Dim idx = AxesY.Count + 1
        Dim nm As String
        Do
            nm = idx.ToString()
            idx += 1
        Loop While AxesY.Any(Function(a) a.Id = nm OrElse a.Name = nm)
        Return nm
    End Function

    ''' <summary>Tên trục Z tiếp theo (T1→T2→T3...)</summary>
    Public Function NextStoryName() As String
        ' Same rule with a T prefix, so with T1 and T2 present the result is T3.
        Dim idx = AxesZ.Count + 1
        Dim nm As String
        Do
            nm = "T" & idx.ToString()
            idx += 1
        Loop While AxesZ.Any(Function(a) a.Id = nm OrElse a.Name = nm)
        Return nm
    End Function
End Class

End Namespace

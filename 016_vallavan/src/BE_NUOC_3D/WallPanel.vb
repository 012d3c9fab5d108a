Namespace BE_NUOC_3D

    Public Class WallPanel
        ' --- Định danh ---
        Public Property Id As String
        Public Property Name As String           ' "Tường tại trục 2 (Y)"
        Public Property Direction As WallDirection
        Public Property AxisId As String         ' Trục X hoặc Y mà tường thuộc về
        Public Property FromAxisId As String     ' Vị trí đầu (nếu cần)
        Public Property ToAxisId As String       ' Vị trí cuối

        ' --- Kích thước ---
        Public Property B As Double = 200        ' Bề dày tường (mm)
        Public Property H As Double = 3000       ' Chiều cao tường (mm)

        ' --- Trạng thái ---
        Public Property IsActive As Boolean = True
        Public Property HasDesign As Boolean = False  ' Đã có thông số thiết kế sơ bộ?
    End Class

    Public Class WallCollection
        Public Property Walls As New List(Of WallPanel)

        ''' <summary>Sinh tường từ lưới trục và khoảng cách trục đã chọn</summary>
        Public Sub GenerateFromGrid(axesX As List(Of WallAxis), axesY As List(Of WallAxis),
                                     tankHeight As Double, defaultB As Double)
            ' Regenerating drops every existing panel, including any IsActive or HasDesign changes
            ' made since the last run.
            Walls.Clear()
            ' --- Tường theo X (nằm giữa các trục Y, thuộc trục X) ---
            For Each ax In axesX
                ' Walls run only between consecutive Y axes in list order. With fewer than two Y
                ' axes, no X walls are made. The total is nX*(nY-1)+nY*(nX-1); for example, 3 X
                ' and 4 Y axes give 9+8 = 17 panels.
                For j As Integer = 0 To axesY.Count - 2
                    Dim wp As New WallPanel
                    ' The WX_/WY_ prefix keeps ids of the two directions apart. Repeated axis ids
                    ' give repeated panel ids.
                    wp.Id = $"WX_{ax.Id}_{axesY(j).Id}_{axesY(j + 1).Id}"
                    wp.Name = $"Tường {ax.Name} ({axesY(j).Name}–{axesY(j + 1).Name})"
                    wp.Direction = WallDirection.WallX
                    wp.AxisId = ax.Id
                    wp.FromAxisId = axesY(j).Id
                    wp.ToAxisId = axesY(j + 1).Id
                    ' A SectionB of zero or less falls back to defaultB.
                    wp.B = If(ax.SectionB > 0, ax.SectionB, defaultB)
                    wp.H = tankHeight
                    wp.IsActive = True
                    Walls.Add(wp)
                Next
            Next
            ' --- Tường theo Y (nằm giữa các trục X, thuộc trục Y) ---
            For Each ay In axesY
                For j As Integer = 0 To axesX.Count - 2
                    Dim wp As New WallPanel
                    wp.Id = $"WY_{ay.Id}_{axesX(j).Id}_{axesX(j + 1).Id}"
                    wp.Name = $"Tường {ay.Name} ({axesX(j).Name}–{axesX(j + 1).Name})"
                    wp.Direction = WallDirection.WallY
                    wp.AxisId = ay.Id
                    wp.FromAxisId = axesX(j).Id
                    wp.ToAxisId = axesX(j + 1).Id
                    wp.B = If(ay.SectionB > 0, ay.SectionB, defaultB)
                    wp.H = tankHeight
                    wp.IsActive = True
                    Walls.Add(wp)
                Next
            Next
        End Sub

        ''' <summary>
        ''' Returns Nothing when no id matches, and the first match when ids repeat.
        ''' </summary>
        Public Function GetById(id As String) As WallPanel
            Return Walls.FirstOrDefault(Function(w) w.Id = id)
        End Function

        ''' <summary>
        ''' Returns a new list. Removing items from it leaves Walls unchanged, but the panel objects
        ''' are shared.
        ''' </summary>
        Public Function GetActiveWalls() As List(Of WallPanel)
            Return Walls.Where(Function(w) w.IsActive).ToList()
        End Function
    End Class

End Namespace

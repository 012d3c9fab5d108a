Namespace KHUNG_BTCT_3D
Public Class SlabCollection
    Public Property Panels As New List(Of SlabPanel)

    ' Quản lý chiều dày mặc định theo từng story
    Public Property DefaultThicknessByStory As New Dictionary(Of String, Double)

    ''' <summary>
    ''' Inactive panels stay in Panels but are left out here.
    ''' </summary>
    Public Function GetByStory(storyId As String) As List(Of SlabPanel)
        Return Panels.Where(Function(p) p.StoryId = storyId AndAlso p.IsActive).ToList()
    End Function

    ''' <summary>
    ''' Regenerating drops every panel of the story, inactive or edited ones too. Axes must already
    ''' be in spatial order, since nothing sorts them.
    ''' </summary>
    Public Sub GenerateForStory(storyId As String,
                            axesX As List(Of GridAxis),
                            axesY As List(Of GridAxis),
                            thickness As Double)
        ' Xóa các panel cũ thuộc story này để tránh trùng lặp
        Panels.RemoveAll(Function(p) p.StoryId = storyId)
        ' Lưu lại chiều dày mặc định cho story này
        DefaultThicknessByStory(storyId) = thickness

        ' Tạo lưới dựa trên các GridAxis, mỗi ô giữa 2 trục liên tiếp tạo 1 Panel
        For i As Integer = 0 To axesX.Count - 2
            ' Example: 4 X axes and 3 Y axes give 3 × 2 = 6 panels; fewer than two on either side
            ' gives none.
            For j As Integer = 0 To axesY.Count - 2
                Dim panel As New SlabPanel With {
                .Id = storyId & "_" & axesX(i).Id & axesY(j).Id,
                .StoryId = storyId,
                .AxisX1 = axesX(i).Id,
                .AxisX2 = axesX(i + 1).Id,
                .AxisY1 = axesY(j).Id,
                .AxisY2 = axesY(j + 1).Id,
                .Thickness = thickness,
                .IsActive = True
            }
                Panels.Add(panel)
            Next
        Next
    End Sub

End Class
End Namespace

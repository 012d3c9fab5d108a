Imports System.Xml.Serialization

Namespace BE_NUOC_3D

' ═══════════════════════════════════════════════════════════════════
'  WALL PANEL DATA CLASSES
' ═══════════════════════════════════════════════════════════════════

''' <summary>1 trục tên/vị trí tường</summary>
Public Class WallAxis
    Public Property Id As String
    Public Property Name As String
    Public Property Spacing As Double
    ''' <summary>Tọa độ tích lũy (tính từ gốc trục 1)</summary>
    Public Property Coordinate As Double
    ''' <summary>Chiều dày tiết diện dầm tường (mm) tại trục này. Mặc định 200</summary>
    Public Property SectionB As Double = 200
End Class

''' <summary>
''' Thông tin 1 đoạn tường theo từng nhịp giữa 2 trục vuông góc.
''' VD: X={A,B,C,D}, trục Y=3 → tường WX gồm 3 đoạn A→B, B→C, C→D.
''' Mỗi đoạn là một record WallDesignData đồng bộ vào CDATA/XML.
''' </summary>
Public Class WallSegmentInfo
    Public Property StartId As String           ' "A" – tên trục đầu đoạn
    Public Property EndId As String             ' "B" – tên trục cuối đoạn
    Public Property StartCoord As Double        ' tọa độ trục đầu (local)
    Public Property EndCoord As Double          ' tọa độ trục cuối (local)
    Public Property Length As Double            ' chiều dài đoạn (mm)
    Public Property SegIndex As Integer         ' số thứ tự đoạn trong bộ (1-based, dùng khi đặt tên)
    Public Property TotalSegCount As Integer    ' tổng số đoạn của bộ tường này
    ''' <summary>Danh sách WallDesignData.Id thuộc đoạn này</summary>
    Public Property PanelIds As New List(Of String)   ' danh sách WallDesignData.Id thuộc đoạn này
End Class

''' <summary>Dữ liệu hệ lưới tường cho bể nước</summary>
Public Class TankGridSystem
    ''' <summary>Danh sách trục tường theo phương X (chiều dọc theo Y)</summary>
    Public Property AxesX As New List(Of WallAxis)
    ''' <summary>Danh sách trục tường theo phương Y (chiều dọc theo X)</summary>
    Public Property AxesY As New List(Of WallAxis)
    Public Property TankHeight As Double = 3000
    Public Property HasLid As Boolean = True
    Public Property DefaultBaseThickness As Double = 200
    Public Property DefaultLidThickness As Double = 120
    ''' <summary>Khoảng dư BE đáy (mỗi mặt, mm)</summary>
    Public Property BaseExtraWidth As Double = 0
    ''' <summary>Khoảng dư BE nắp (mỗi mặt, mm)</summary>
    Public Property LidExtraWidth As Double = 0

    Public Property NorlazoVeThep As Double = 35
    Public Property ChieuDayBeTongLot As Double = 100
    Public Property Mocthep As Decimal = 0
    Public Property TyLeBanVe As Double = 50  ' tỷ lệ bản vẽ để tính kích thước phần vẽ

    Public Property SteelBase As New SlabSteelData
    Public Property SteelLid As New SlabSteelData

    ''' <summary>Lưu design data cho từng tường (key = "WX_AxisId_StartId_EndId")</summary>
    Public Property WallDesigns As New Dictionary(Of String, WallDesignData)

    ''' <summary>Panel BE sàn (đáy + nắp) irregular</summary>
    Public Property SlabBePanels As New SlabBeCollection

    ''' <summary>Danh sách MeshId bị xóa bởi tường ngăn (ID tường bị ngăn).</summary>
    Public Property DeletedMeshIds As New List(Of String)

    ''' <summary>Danh sách ô mở trên nắp bể (giao diện grid).</summary>
    Public Property LidOpenings As New List(Of SlabOpeningData)

    ''' <summary>
    ''' Tính lại tọa độ local cho danh sách trục (bắt đầu từ 0).
    ''' </summary>
    Public Sub RecalcCoordinates(axes As List(Of WallAxis))
        Dim cumulative As Double = 0
        For i As Integer = 0 To axes.Count - 1
            ' The first axis is the origin, and its spacing is forced to 0. Each later coordinate
            ' is the running sum, e.g. spacings 0, 3000, 2500 give coordinates 0, 3000, 5500.
            ' Rerun this after changing or reordering spacings, because segments read Coordinate.
            If i = 0 Then
                axes(i).Spacing = 0
                axes(i).Coordinate = 0
            Else
                cumulative += axes(i).Spacing
                axes(i).Coordinate = cumulative
            End If
        Next
    End Sub

    ''' <summary>Tên trục tiếp theo cho X (A, B, C, ..., AA, AB...)</summary>
    Public Function NextAxisXName() As String
        ' Counting starts at the axis count and steps forward until the name matches no existing
        ' Id or Name, so removed or renamed axes never yield a duplicate.
        Dim idx As Integer = AxesX.Count
        Dim name As String = ""
        Do
            Dim t As Integer = idx
            name = ""
            Do
                ' This is bijective base-26: 0→A, 25→Z, 26→AA, 701→ZZ, 702→AAA. The -1 after the
                ' division makes AA follow Z instead of BA.
                name = Chr(65 + (t Mod 26)) & name
                t = (t \ 26) - 1
            Loop Until t < 0
            idx += 1
        Loop While AxesX.Any(Function(a) a.Id = name OrElse a.Name = name)
        Return name
    End Function

    ''' <summary>Tên trục tiếp theo cho Y (1, 2, 3, ...)</summary>
    Public Function NextAxisYName() As String
        ' This uses the same collision scheme as the X axes, numbering from Count+1.
        Dim idx As Integer = AxesY.Count + 1
        Dim name As String
        Do
            name = idx.ToString()
            idx += 1
        Loop While AxesY.Any(Function(a) a.Id = name OrElse a.Name = name)
        Return name
    End Function

    ''' <summary>
    ''' Trả danh sách đoạn tường (nhịp) giữa các cặp trục vuông góc cho một tường nhất định.
    ''' Trả về danh sách allSegments với PanelIds đã được gán.
    ''' </summary>
    ''' <param name="dir">"X" cho WX (tường dọc theo Y), "Y" cho WY</param>
    ''' <param name="axisId">ID trục chính của tường</param>
    ''' <returns>Danh sách các đoạn tường</returns>
    Public Function GetWallSegments(dir As String, axisId As String) As List(Of WallSegmentInfo)
        Dim result As New List(Of WallSegmentInfo)
        ' Lấy danh sách trục vuông góc
        Dim perpAxes = If(dir = "X", AxesY, AxesX)
        ' With fewer than two perpendicular axes there is no span, so the list is empty.
        If perpAxes.Count < 2 Then Return result   ' cần ít nhất 2 trục để tạo 1 đoạn

        Dim nSeg As Integer = perpAxes.Count - 1

        ' Gom thành đoạn liên tiếp qua khi có bức tường riêng lẻ bị xóa
        Dim curStart As Integer = -1
        ' For example, with perpendicular axes 1,2,3,4 and panel 2_3 deleted, the result is two
        ' segments: 1→2 and 3→4.
        For si As Integer = 0 To nSeg - 1
            Dim panelId As String = If(dir = "X",
                "WX_" & axisId & "_" & perpAxes(si).Id & "_" & perpAxes(si + 1).Id,
                "WY_" & axisId & "_" & perpAxes(si).Id & "_" & perpAxes(si + 1).Id)

            ' Despite its name, hasData is true when this panel is in DeletedMeshIds. A deleted
            ' panel closes the open run and belongs to no segment.
            Dim hasData As Boolean = DeletedMeshIds.Contains(panelId)

            If hasData Then
                ' Bức tường này bị xóa → kết thúc đoạn hiện tại
                If curStart <> -1 Then
                    ' Tạo WallSegmentInfo từ curStart đến si
                    result.Add(MakeWallSegment(dir, axisId, perpAxes, curStart, si))
                    curStart = -1
                End If
            Else
                ' Tường tồn tại → bắt đầu hoặc tiếp tục đoạn
                If curStart = -1 Then curStart = si
            End If
        Next

        If curStart <> -1 Then
            ' A run still open after the loop ends at the last axis. nSeg is the index of that
            ' axis, not of a panel.
            result.Add(MakeWallSegment(dir, axisId, perpAxes, curStart, nSeg))
        End If

        ' Gán tổng số đoạn để hiển thị "Đoạn i/N"
        For idx As Integer = 0 To result.Count - 1
            ' Numbering waits until every run is known, so each segment gets 1..N and the same
            ' total N.
            result(idx).SegIndex = idx + 1
            result(idx).TotalSegCount = result.Count
        Next
        Return result
    End Function

    Private Function MakeWallSegment(dir As String, axisId As String,
            perpAxes As List(Of WallAxis), startIdx As Integer, endIdx As Integer) As WallSegmentInfo
        Dim panelIds As New List(Of String)
        ' endIdx is an axis index, so this segment's panels are startIdx to endIdx-1. Ids use the
        ' same format as in GetWallSegments and the WallDesigns keys, so lookups by id match.
        For pi As Integer = startIdx To endIdx - 1
            panelIds.Add(If(dir = "X",
                "WX_" & axisId & "_" & perpAxes(pi).Id & "_" & perpAxes(pi + 1).Id,
                "WY_" & axisId & "_" & perpAxes(pi).Id & "_" & perpAxes(pi + 1).Id))
        Next
        Return New WallSegmentInfo With {
            .StartId = perpAxes(startIdx).Id,
            .EndId = perpAxes(endIdx).Id,
            .StartCoord = perpAxes(startIdx).Coordinate,
            .EndCoord = perpAxes(endIdx).Coordinate,
            .Length = perpAxes(endIdx).Coordinate - perpAxes(startIdx).Coordinate,
            .PanelIds = panelIds
        }
    End Function

    ''' <summary>
    ''' Tìm WallSegmentInfo chứa panel (trục StartId).
    ''' </summary>
    Public Function FindSegmentForPanel(dir As String, axisId As String,
                                         panelStartId As String, panelEndId As String) _
                                         As WallSegmentInfo
        Dim segs = GetWallSegments(dir, axisId)

        Dim perpAxis = If(dir = "X", AxesY, AxesX)
        Dim startP = perpAxis.FirstOrDefault(Function(a) a.Id = panelStartId)
        ' An unknown start axis falls back to the first segment, or to Nothing when there are no
        ' segments.
        If startP Is Nothing Then Return segs.FirstOrDefault()

        ' The start is inclusive and the end exclusive, so a panel starting on an axis shared by
        ' two segments belongs to the segment that begins there. The result is Nothing when the
        ' panel lies in a deleted span.
        Return segs.FirstOrDefault(Function(s)
            Return s.StartCoord <= startP.Coordinate AndAlso startP.Coordinate < s.EndCoord
        End Function)
    End Function
End Class

''' <summary>Dữ liệu ô mở trên tường</summary>
Public Class WallOpeningData
    ''' <summary>
    ''' The id is eight hex characters from a new GUID, assigned when the object is constructed.
    ''' </summary>
    Public Property Id As String = Guid.NewGuid().ToString("N").Substring(0, 8)
    Public Property PosAlongWall As Double   ' vị trí dọc theo tường (mm)
    Public Property ZHeight As Double        ' cao độ tâm so với đáy tường (mm)
    Public Property Width As Double = 600    ' độ dài ô mở (mm)
    Public Property Height As Double = 600   ' chiều cao ô mở (mm)
End Class

''' <summary>Dữ liệu ô mở trên nắp bể (chuẩn hóa XML)</summary>
Public Class SlabOpeningData
    Public Property Id As String = Guid.NewGuid().ToString("N").Substring(0, 8)
    ''' <summary>Toạ độ X của điểm bắt đầu (góc trái – dưới)</summary>
    Public Property X As Double
    ''' <summary>Toạ độ Y của điểm bắt đầu (góc trái – dưới)</summary>
    Public Property Y As Double
    ''' <summary>Chiều dài ô (mm)</summary>
    Public Property Width As Double = 600
    ''' <summary>Chiều cao ô (mm)</summary>
    Public Property Height As Double = 600
End Class

''' <summary>BE irregular panel (bể nước) – đáy hoặc nắp</summary>
Public Class SlabBePanel
    Public Property Id As String
    Public Property SlabType As SlabBeType
    Public Property AxisX1 As String
    Public Property AxisX2 As String
    Public Property AxisY1 As String
    Public Property AxisY2 As String
    Public Property Thickness As Double
    Public Property IsActive As Boolean = True
End Class

End Namespace

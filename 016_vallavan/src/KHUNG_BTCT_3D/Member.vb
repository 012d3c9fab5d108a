Namespace KHUNG_BTCT_3D

    Public Class Member
        Public Property Id As String
        Public Property Name As String
        Public Property Type As MemberType
        Public Property B As Double         ' Bề rộng b (mm)
        Public Property H As Double         ' Chiều cao h (mm)
        Public Property OffsetB1 As Double
        Public Property OffsetB1y As Double
        Public Property StoryId As String   ' Tham chiếu tầng chiều cao
        Public Property AxisIdStart As String   ' Trục đầu
        Public Property AxisIdEnd As String     ' Trục cuối
        Public Property AxisIdPerp As String    ' Trục vuông góc

        ''' <summary>Có tính vào phân tích/tải hay không? (mặc định True)</summary>
        Public Property IsActive As Boolean = True

        ''' <summary>Độ dài đầu thừa ngoài Column cuối (dành riêng cho Beam). Mặc định 0 = vẽ đến cuối ColB.</summary>
        Public Property CantileverLength As Double = 0

        ''' <summary>
        ''' True  = Dùng tọa độ tuyệt đối PosX/Y (ignore topology, tool MemberTool set giá trị này)
        ''' False = Derive tọa độ từ vị trí Column norlazo quanh và AxisIdStart/End/Perp
        ''' </summary>
        Public Property UseAbsolutePos As Boolean = False

        ''' <summary>Tọa độ tuyệt đối đầu 1 (dùng khi UseAbsolutePos = True).</summary>
        Public Property PosX1 As Double = 0
        Public Property PosY1 As Double = 0
        ''' <summary>Tọa độ tuyệt đối đầu 2 (dùng khi UseAbsolutePos = True).</summary>
        Public Property PosX2 As Double = 0
        Public Property PosY2 As Double = 0

        ''' <summary>
        ''' Width left after OffsetB1 is taken from B, e.g. B = 300 and OffsetB1 = 100 give B2 =
        ''' 200. It goes negative if OffsetB1 exceeds B.
        ''' </summary>
        Public ReadOnly Property B2 As Double
            Get
                Return B - OffsetB1
            End Get
        End Property
    End Class

    ''' <summary>Quản lý tập hợp Member (Thành viên)</summary>
    Public Class MemberCollection
        Public Property Members As New List(Of Member)

        ''' <summary>
        ''' Beams and columns have separate counters, so D1 and C1 can coexist. Each call advances
        ''' its counter even if the name is then discarded, and names are not checked against
        ''' Members already in the list.
        ''' </summary>
        Private _beamCounter As Integer = 0
        Private _colCounter As Integer = 0

        Public Function NewBeamName() As String
            _beamCounter += 1
            Return "D" & _beamCounter.ToString()
        End Function

        Public Function NewColumnName() As String
            _colCounter += 1
            Return "C" & _colCounter.ToString()
        End Function

        ''' <summary>Lấy tất cả Member thuộc một tầng cụ thể</summary>
        Public Function GetByStory(storyId As String) As List(Of Member)
            ' Inactive members are left out here, while GetById still returns them.
            Return Members.Where(Function(m) m.StoryId = storyId AndAlso m.IsActive).ToList()
        End Function

        ''' <summary>Tìm Member theo Id</summary>
        Public Function GetById(id As String) As Member
            ' Returns Nothing when no Id matches; with duplicate Ids the first in list order wins.
            Return Members.FirstOrDefault(Function(m) m.Id = id)
        End Function
    End Class

End Namespace

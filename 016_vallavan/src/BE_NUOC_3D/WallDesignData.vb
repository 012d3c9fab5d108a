Namespace BE_NUOC_3D

    ''' <summary>
    ''' 1 vách đã được thiết kế (thông số tường):
    '''   - Mỗi WallDesignData gắn với 1 đoạn tường (giữa 2 trục cắt).
    '''   - Key: AxisDir + "_" + AxisId + "_" + SegStartId + "_" + SegEndId
    ''' </summary>
    Public Class WallDesignData
        ' Key để lookup
        Public Property AxisId As String = ""
        Public Property AxisDir As String = "X"          ' "X" hoặc "Y"
        Public Property LOAI_VACH As String = "Vách biên"   ' loại vách theo TCVN: Vách biên/Vách thường/Vách đặc biệt
        ' --- Vật liệu ---
        Public Property VatLieu As String = "Bê tông"       ' "Bê tông" | "Gạch đặc" | "Gạch rỗng" | "Rèm ngăn nước"
        ' Đoạn tường (segment): giữa 2 trục cắt
        Public Property SegStartId As String = ""       ' ID trục cắt đầu đoạn
        Public Property SegEndId As String = ""       ' ID trục cắt cuối đoạn
        Public Property IsMirrored As Boolean = False    ' Bản mirror (đối xứng, không vẽ bản chính)
        Public Property Ten_V As String = ""
        Public Property L_V As Double = 0                      ' Chiều dài = DistCum(end)-DistCum(start)
        Public Property SL_V As Integer = 1                      ' Số lượng vách
        Public Property CDN_V As Double = 0                      ' Cao độ mặt nắp
        Public Property CDD_V As Double = 3000               ' Cao độ mặt đáy
        '=============================
        Public Property cH_NAP_V As Boolean = True          ' Chiều cao nắp
        Public Property cThepCho As Boolean = False
        Public Property H_NAP_V As Double = 120
        Public Property H_DAY_V As Double = 200
        Public Property B_THANH_V As Double = 200             ' Bề rộng thanh
        Public Property cV_NAP_TRONG As Boolean = False         ' Có vút trong nắp
        Public Property V_NAP_TRONG As Double = 200             ' Kích thước vút trong nắp
        Public Property cV_NAP_NGOAI As Boolean = False         ' Có vút ngoài nắp
        Public Property V_NAP_NGOAI As Double = 200             ' Kích thước vút ngoài nắp
        Public Property cV_DAY_TRONG As Boolean = False         ' Có vút trong đáy
        Public Property V_DAY_TRONG As Double = 200             ' Kích thước vút trong đáy
        Public Property cV_DAY_NGOAI As Boolean = False         ' Có vút ngoài đáy
        Public Property V_DAY_NGOAI As Double = 200             ' Kích thước vút ngoài đáy
        Public Property cTAI_DAY As Boolean = False             ' Có tai đáy
        Public Property TAI_DAY As Double = 300                ' Kích thước tai đáy

        ' --- Mạch ngừng ---
        Public Property Mach_Ngung_tren As Double = 0       ' 300 / 600 / 900 / 1200
        Public Property Mach_Ngung_duoi As Double = 0
        ' --- Lỗ mở trên tường ---
        Public Property WallOpenings As New List(Of WallOpeningData)

        ' --- Thép tường ---
        ' cMotLopThep=True: 1 lớp ngoài (Lưới ngoài)
        ' cMotLopThep=False: 2 lớp (Lưới ngoài + Lưới trong)
        ' FA3_V / FA3_V_a: khoảng cách 2 lớp thép (chỉ dùng khi cMotLopThep=False)
        Public Property cMotLopThep As Boolean = False
        ''' <summary>
        ''' Bar diameters and spacings are kept as text, not numbers, so any arithmetic on them
        ''' needs a parse first.
        ''' </summary>
        Public Property FA1_V As String = "12"              ' Đk lưới ngoài trong vách                               
        Public Property FA1_V_a As String = "200"             ''Bước lưới ngoài trong vách  
        Public Property FA2_V As String = "12"               ' Đk lưới trong trong vách 
        Public Property FA2_V_a As String = "200"      ' Bước lưới trong trong vách 
        Public Property FA3_V As String = "8"              ' Đk cốt thép khoảng cách đan vách
        Public Property FA3_V_a As String = "A"             ' khoảng cách đan vach 
        Public Property FA4_V As String = "12"               ' Đk thép giá đan vách 
        Public Property FA4_V_a As String = "200"              ' Bước thép giá đan vách 
        Public Property TY_LE_HINH As Integer = 1                ' Tỷ lệ 1:20 đến 1:60
        Public Property cTHEP_VAT_GOC As Boolean = True

        ' Trạng thái
        Public Property IsDesigned As Boolean = False

        ''' <summary>
        ''' Lookup key. For example, AxisDir "X", AxisId "2", SegStartId "A" and SegEndId "B" give
        ''' "X_2_A_B". Parts are joined with "_", so keys stay distinct only while no part itself
        ''' contains "_". IsMirrored is not part of the key, so a mirror and its source on the same
        ''' segment share one key.
        ''' </summary>
        Public ReadOnly Property DictKey As String
            Get
                Return AxisDir & "_" & AxisId & "_" & SegStartId & "_" & SegEndId
            End Get
        End Property

        ''' <summary>Clone để mirror (copy tham số, segment lấy từ vế đối)</summary>
        Public Function Clone() As WallDesignData
            ' WallOpenings are not copied. The clone has its own empty opening list.
            Dim c As New WallDesignData()
            c.AxisId = Me.AxisId
            c.AxisDir = Me.AxisDir
            c.LOAI_VACH = Me.LOAI_VACH
            c.VatLieu = Me.VatLieu
            ' Segment ids are copied unchanged, so the clone has the same DictKey as the source
            ' until the caller sets new ones.
            c.SegStartId = Me.SegStartId
            c.SegEndId = Me.SegEndId
            c.IsMirrored = Me.IsMirrored
            c.Ten_V = Me.Ten_V
            c.L_V = Me.L_V
            c.SL_V = Me.SL_V
            c.CDN_V = Me.CDN_V
            c.CDD_V = Me.CDD_V
            c.cH_NAP_V = Me.cH_NAP_V
            c.cThepCho = Me.cThepCho
            c.H_NAP_V = Me.H_NAP_V
            c.H_DAY_V = Me.H_DAY_V
            c.B_THANH_V = Me.B_THANH_V
            c.cV_NAP_TRONG = Me.cV_NAP_TRONG
            c.V_NAP_TRONG = Me.V_NAP_TRONG
            c.cV_NAP_NGOAI = Me.cV_NAP_NGOAI
            c.V_NAP_NGOAI = Me.V_NAP_NGOAI
            c.cV_DAY_TRONG = Me.cV_DAY_TRONG
            c.V_DAY_TRONG = Me.V_DAY_TRONG
            c.cV_DAY_NGOAI = Me.cV_DAY_NGOAI
            c.V_DAY_NGOAI = Me.V_DAY_NGOAI
            c.cTAI_DAY = Me.cTAI_DAY
            c.TAI_DAY = Me.TAI_DAY
            c.Mach_Ngung_tren = Me.Mach_Ngung_tren
            c.Mach_Ngung_duoi = Me.Mach_Ngung_duoi
            c.cMotLopThep = Me.cMotLopThep
            c.FA1_V = Me.FA1_V
            c.FA1_V_a = Me.FA1_V_a
            c.FA2_V = Me.FA2_V
            c.FA2_V_a = Me.FA2_V_a
            c.FA3_V = Me.FA3_V
            c.FA3_V_a = Me.FA3_V_a
            c.FA4_V = Me.FA4_V
            c.FA4_V_a = Me.FA4_V_a
            c.TY_LE_HINH = Me.TY_LE_HINH
            c.cTHEP_VAT_GOC = Me.cTHEP_VAT_GOC
            ' The design flag is carried over, so a clone of a designed wall counts as designed.
            c.IsDesigned = Me.IsDesigned
            Return c
        End Function
    End Class

End Namespace

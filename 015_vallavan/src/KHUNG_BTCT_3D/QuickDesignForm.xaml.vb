' Edits the layout of a multi-span beam: its spans, slabs, supports, main and added bars, stirrups
' and sub-points. Every control handler writes straight into the shared molSYS_VAR store at the
' selected span, and geometry edits redraw the canvas. Code that fills controls raises
' _suppressEvents first, so the change handlers skip those writes; the handlers also skip input
' while molSYS_VAR.SYS_Load_File_Status is set. Initialize must run before the window loads.
' CollectFromGlobals copies the store into the BeamDesignData object as 0-based lists.
Imports System.Windows
Imports System.Windows.Controls
Imports vallavan.INTERFACE_ETABS
Imports vallavan.KHUNG_BTCT_3D.CLS_KHUNG_BTCT_3D_PARAMETER

Namespace KHUNG_BTCT_3D
    Partial Public Class BeamSteelDesignForm
        Inherits Window

        ' ======================================================
        '  SECTION 1: KHAI BÁO BIẾN
        ' ======================================================

        Private _beamKey As String                  ' Khóa định danh cấu kiện dầm
        Private _displayName As String              ' Tên hiển thị trên tiêu đề Form
        Private _spans As List(Of Member)            ' Danh sách nhịp của dầm hiện tại
        Private _grid As GridSystem                 ' Hệ lưới tọa độ
        ''' <summary>
        ''' CollectFromGlobals clears and refills this object's lists from molSYS_VAR and recomputes
        ''' its HasDesign flag.
        ''' </summary>
        Private _data As BeamDesignData             ' Đối tượng dữ liệu cấu kiện
        Public Property ResultData As BeamDesignData
        ''' <summary>
        ''' This is a 1-based index into molSYS_VAR.Span_List, and each span and slab handler writes
        ''' at this index. A change to the span count lowers it when it would point past the last
        ''' span.
        ''' </summary>
        Private _currentSpan As Integer = 1          ' Số thứ tự của nhịp đang được chọn (Mặc định là 1)
        ''' <summary>
        ''' Supports run from 0 to Span_Num, one more than the spans, so 0 is a valid first support.
        ''' </summary>
        Private _currentSupport As Integer = 0      ' Số thứ tự của gối đỡ đang được chọn (Mặc định là 0)
        ''' <summary>
        ''' Raised around the control writes in SetComboSource, Form_Load_Default, Return_Span_Info
        ''' and txtSPAN_B_TextChanged. Every handler, tab switches included, returns at once while
        ''' it is set.
        ''' </summary>
        Private _suppressEvents As Boolean = False   ' Cờ khóa sự kiện thao tác (Khi gán tự động bằng mã nguồn, không kích hoạt mã xử lý ở Event)
        ''' <summary>
        ''' Used only when a change to the span count fills in a stirrup record whose diameter is
        ''' still zero.
        ''' </summary>
        Private _cfgStirrupFi As Integer = 8        ' Đường kính đai mặc định được lấy từ bộ cấu hình (Mặc định là 8mm)

        ''' <summary>
        ''' A combo index maps to this array. The defaults in Form_Load_Default select index 1 = 8,
        ''' 2 = 10, 5 = 16 and 6 = 18.
        ''' </summary>
        Private ReadOnly _fiList As Integer() = {6, 8, 10, 12, 14, 16, 18, 20, 22, 25, 28, 32} ' Danh sách chuẩn đường kính thép

        ''' <summary>
        ''' Holds nine entries. Combo index i is stored as E_BarCapacity_ID = i + 1, so ID 1 shows
        ''' "3 thanh" and ID 9 shows "10 thanh".
        ''' </summary>
        Private ReadOnly _barCapText As String() =
        {
            "3 thanh",
            "4 thanh — 1 lớp",
            "4 thanh — 2 lớp",
            "5 thanh — 1 lớp",
            "5 thanh — 2 lớp",
            "6 thanh",
            "7 thanh",
            "9 thanh",
            "10 thanh"
        }

        ''' <summary>
        ''' A leading 0 makes this array one longer than _barCapText, so it can be indexed directly
        ''' by the 1-based capacity ID: ID 1 gives 3, ID 3 gives 4 and ID 9 gives 10.
        ''' </summary>
        Private ReadOnly _barMaxQty As Integer() = {0, 3, 4, 4, 5, 5, 6, 7, 9, 10}

        Private _drScale As Decimal = Decimal.One ' Hệ số tỉ lệ scale (Zoom)
        Private _drXo As Decimal = Decimal.Zero  'Tọa độ toạ độ Xo Yo chuyển đổi giữa mô hình tính toán và Canvas
        Private _drYo As Decimal = Decimal.Zero
        Private _drYmax As Decimal = Decimal.Zero 'Cao độ Ymax và Ymin của lưới cần được tính toán ở hàm AutoPlaneGrid
        Private _drYmin As Decimal = Decimal.Zero


        ' ======================================================
        '  SECTION 2: KHỞI TẠO CỬA SỔ
        ' ======================================================
        Public Sub New()
            InitializeComponent()
        End Sub

        ''' <summary>
        ''' Fills a combo from a list copy made with ToList, so later changes to the source sequence
        ''' do not show in the combo. The selection is clamped: 5 items with selIdx 7 or -2 select
        ''' 0, and an empty list selects -1.
        ''' </summary>
        Private Sub SetComboSource(cbo As ComboBox, items As IEnumerable(Of String), selIdx As Integer)
            _suppressEvents = True                   ' Bật cờ khóa sự kiện để tránh vòng lặp không mong muốn khi gán dữ liệu mặc định cho ComboBox.
            cbo.ItemsSource = items.ToList()         ' Gán nguồn dữ liệu cho ComboBox (chuyển items thành danh sách).
            cbo.SelectedIndex = If(selIdx < 0 OrElse selIdx >= cbo.Items.Count,
                                   If(cbo.Items.Count > 0, 0, -1),
                                   selIdx)         ' Đặt chỉ số được chọn, đảm bảo không vượt quá giới hạn.
            _suppressEvents = False                  ' Tắt cờ khóa sự kiện để cho phép các thao tác người dùng sau này.
        End Sub

        ''' <summary>
        ''' Only stores the arguments. It must be called before the window loads, because
        ''' Window_Loaded builds the title from _displayName and _beamKey, and CollectFromGlobals
        ''' writes into _data.
        ''' </summary>
        Public Sub Initialize(beamKey As String, displayName As String, spans As List(Of Member), grid As GridSystem, data As BeamDesignData)
            _beamKey = beamKey
            _displayName = displayName
            _spans = spans
            _grid = grid
            _data = data
        End Sub

        ''' <summary>
        ''' Order matters here. Form_Load_Default gives every combo its item list, so the indexes
        ''' that Return_Span_Info and the other refresh steps set afterwards point at real entries
        ''' and replace the placeholder selections. The canvas is drawn last, from the values those
        ''' steps may have just defaulted.
        ''' </summary>
        Private Sub Window_Loaded(sender As Object, e As RoutedEventArgs) Handles Me.Loaded
            lblBeamKey.Text = "Dầm: " & _displayName & "  (" & _beamKey & ")"
            PopulateGlobalsFromData()
            Form_Load_Default()
            Return_Span_Info()
            Return_Support_Info()
            Return_GeneralInfo()
            Draw_Model_Canvas()
        End Sub

        ''' <summary>
        ''' Copies the whole of molSYS_VAR into _data. The spans, bars, stirrups and sub-points are
        ''' 1-based in the store and 0-based in the lists, so Span_List(1) becomes Spans(0).
        ''' Supports are 0-based in both. Each list is cleared first, so repeated calls do not
        ''' duplicate entries. HasDesign ends up True only when there is at least one span and at
        ''' least one main bottom or main top bar.
        ''' </summary>
        Private Sub CollectFromGlobals()

            ' ----- 1. General -----
            _data.General.Label = molSYS_VAR.General_Info.A_Label
            _data.General.Code = molSYS_VAR.General_Info.B_CODE
            _data.General.Quantity = molSYS_VAR.General_Info.C_Quantity
            _data.General.EL = molSYS_VAR.General_Info.D_EL
            _data.General.AxisLabel = molSYS_VAR.General_Info.E_Axis_Label.A_Axis_Label
            _data.General.AxisLabelEnable = molSYS_VAR.General_Info.E_Axis_Label.B_Enable
            _data.General.FullBeam = molSYS_VAR.General_Info.F_Full_Beam

            ' ----- 2. Spans (index 1..Span_Num trong molSYS_VAR → 0-based List) -----
            _data.Spans.Clear()
            ' With Span_Num = 0 this loop does not run and Spans stays empty.
            For i = 1 To molSYS_VAR.Span_Num
                Dim s As New BeamSpanVM
                s.Length = molSYS_VAR.Span_List(i).A_Lenght
                s.Section.B = molSYS_VAR.Span_List(i).B_Section.A_B
                s.Section.H = molSYS_VAR.Span_List(i).B_Section.B_H
                s.Section.Dx = molSYS_VAR.Span_List(i).B_Section.C_Dx
                ' Each slab side keeps its own enable flag, thickness and C_Cf value. A disabled
                ' side still carries its numbers.
                s.SlabLeft.Enable = molSYS_VAR.Span_List(i).C_Slab.A_Left.A_Enable
                s.SlabLeft.Hf = molSYS_VAR.Span_List(i).C_Slab.A_Left.B_Hf
                s.SlabLeft.Cf = molSYS_VAR.Span_List(i).C_Slab.A_Left.C_Cf
                s.SlabRight.Enable = molSYS_VAR.Span_List(i).C_Slab.B_Right.A_Enable
                s.SlabRight.Hf = molSYS_VAR.Span_List(i).C_Slab.B_Right.B_Hf
                s.SlabRight.Cf = molSYS_VAR.Span_List(i).C_Slab.B_Right.C_Cf
                ' The same count bounds the inner loop of the sub-point section below.
                s.SubPointNum = molSYS_VAR.Span_List(i).D_SubPoint_Num
                ' Only positions are shifted. The capacity ID keeps its 1-based value.
                s.BarCapacityId = molSYS_VAR.Span_List(i).E_BarCapacity_ID
                _data.Spans.Add(s)
            Next

            ' ----- 3. Supports (Span_Num + 1 phần tử → đủ 0..Span_Num) -----
            _data.Supports.Clear()
            ' 0 to Span_Num gives Span_Num + 1 supports, for example 4 supports for 3 spans. Even
            ' with 0 spans, Support_List(0) is copied.
            For i = 0 To molSYS_VAR.Span_Num
                Dim sp As New BeamSupportVM
                sp.SupportType = molSYS_VAR.Support_List(i).A_Type
                sp.Section.B = molSYS_VAR.Support_List(i).B_Section.A_B
                sp.Section.H = molSYS_VAR.Support_List(i).B_Section.B_H
                sp.Section.Dx = molSYS_VAR.Support_List(i).B_Section.C_Dx
                sp.AxisLabel = molSYS_VAR.Support_List(i).C_Axis_Label.A_Axis_Label
                sp.AxisLabelEnable = molSYS_VAR.Support_List(i).C_Axis_Label.B_Enable
                sp.HasStirrupTypical = molSYS_VAR.Support_List(i).D_Has_Stirrup_Typical
                sp.StirrupTypicalNum = molSYS_VAR.Support_List(i).E_Stirrup_Typical_Num
                _data.Supports.Add(sp)
            Next

            ' ----- 4. Bar_Main_Bottom_List -----
            _data.BarsMainBottom.Clear()
            ' The count field decides how many array entries are read. A change to the span count
            ' zeroes these counts, so after one all four bar lists come out empty.
            For i = 1 To molSYS_VAR.Bar_Main_Bottom_Num
                _data.BarsMainBottom.Add(New BeamBarMainVM With {
                    .Label = molSYS_VAR.Bar_Main_Bottom_List(i).A_Label,
                    .Fi = molSYS_VAR.Bar_Main_Bottom_List(i).B_Fi,
                    .Quantity = molSYS_VAR.Bar_Main_Bottom_List(i).C_Quantity,
                    .SNode = molSYS_VAR.Bar_Main_Bottom_List(i).D_SNode,
                    .ENode = molSYS_VAR.Bar_Main_Bottom_List(i).E_ENode
                })
            Next

            ' ----- 5. Bar_Add_Bottom_List -----
            _data.BarsAddBottom.Clear()
            ' Added bars carry a layer location (Loc) and start and end types besides their nodes.
            ' Main bars carry only nodes.
            For i = 1 To molSYS_VAR.Bar_Add_Bottom_Num
                _data.BarsAddBottom.Add(New BeamBarAddVM With {
                    .Label = molSYS_VAR.Bar_Add_Bottom_List(i).A_Label,
                    .Fi = molSYS_VAR.Bar_Add_Bottom_List(i).B_Fi,
                    .Quantity = molSYS_VAR.Bar_Add_Bottom_List(i).C_Quantity,
                    .Loc = molSYS_VAR.Bar_Add_Bottom_List(i).D_Loc,
                    .SNode = molSYS_VAR.Bar_Add_Bottom_List(i).E_SNode,
                    .SType = molSYS_VAR.Bar_Add_Bottom_List(i).F_SType,
                    .ENode = molSYS_VAR.Bar_Add_Bottom_List(i).G_ENode,
                    .EType = molSYS_VAR.Bar_Add_Bottom_List(i).H_EType
                })
            Next

            ' ----- 6. Bar_Main_Top_List -----
            _data.BarsMainTop.Clear()
            ' The top bars mirror the bottom sections field for field.
            For i = 1 To molSYS_VAR.Bar_Main_Top_Num
                _data.BarsMainTop.Add(New BeamBarMainVM With {
                    .Label = molSYS_VAR.Bar_Main_Top_List(i).A_Label,
                    .Fi = molSYS_VAR.Bar_Main_Top_List(i).B_Fi,
                    .Quantity = molSYS_VAR.Bar_Main_Top_List(i).C_Quantity,
                    .SNode = molSYS_VAR.Bar_Main_Top_List(i).D_SNode,
                    .ENode = molSYS_VAR.Bar_Main_Top_List(i).E_ENode
                })
            Next

            ' ----- 7. Bar_Add_Top_List -----
            _data.BarsAddTop.Clear()
            For i = 1 To molSYS_VAR.Bar_Add_Top_Num
                _data.BarsAddTop.Add(New BeamBarAddVM With {
                    .Label = molSYS_VAR.Bar_Add_Top_List(i).A_Label,
                    .Fi = molSYS_VAR.Bar_Add_Top_List(i).B_Fi,
                    .Quantity = molSYS_VAR.Bar_Add_Top_List(i).C_Quantity,
                    .Loc = molSYS_VAR.Bar_Add_Top_List(i).D_Loc,
                    .SNode = molSYS_VAR.Bar_Add_Top_List(i).E_SNode,
                    .SType = molSYS_VAR.Bar_Add_Top_List(i).F_SType,
                    .ENode = molSYS_VAR.Bar_Add_Top_List(i).G_ENode,
                    .EType = molSYS_VAR.Bar_Add_Top_List(i).H_EType
                })
            Next

            ' ----- 8. Stirrup_List (per span, index 1..Span_Num) -----
            _data.Stirrups.Clear()
            ' There is one stirrup record per span, so Stirrups(k) pairs with Spans(k).
            For i = 1 To molSYS_VAR.Span_Num
                _data.Stirrups.Add(New BeamStirrupVM With {
                    .Fi = molSYS_VAR.Stirrup_List(i).B_Fi,
                    .DistrType = molSYS_VAR.Stirrup_List(i).C_Distr_Type,
                    .A1 = molSYS_VAR.Stirrup_List(i).D_A1,
                    .A2 = molSYS_VAR.Stirrup_List(i).E_A2,
                    .TypeId = molSYS_VAR.Stirrup_List(i).F_Type_ID
                })
            Next

            ' ----- 9. SubPoint_List (per span, per sub-point) -----
            _data.SubPoints.Clear()
            For i = 1 To molSYS_VAR.Span_Num
                Dim spList As New List(Of BeamSubPointVM)
                ' SubPoint_List is indexed (span, sub-point), both 1-based. Entry (i, j) lands at
                ' position j - 1 of the inner list for span i.
                Dim nSP = molSYS_VAR.Span_List(i).D_SubPoint_Num
                For j = 1 To nSP
                    spList.Add(New BeamSubPointVM With {
                        .SubType = molSYS_VAR.SubPoint_List(i, j).A_Type,
                        .X = molSYS_VAR.SubPoint_List(i, j).B_X,
                        .Section = New BeamSectionVM With {
                            .B = molSYS_VAR.SubPoint_List(i, j).C_Section.A_B,
                            .H = molSYS_VAR.SubPoint_List(i, j).C_Section.B_H,
                            .Dx = molSYS_VAR.SubPoint_List(i, j).C_Section.C_Dx
                        },
                        .HasTypical = molSYS_VAR.SubPoint_List(i, j).D_Has_Typical,
                        .TypicalType = molSYS_VAR.SubPoint_List(i, j).E_Typical_Type,
                        .BarNum = molSYS_VAR.SubPoint_List(i, j).F_Bar_Num,
                        .BarFi = molSYS_VAR.SubPoint_List(i, j).G_Bar_Fi
                    })
                Next
                ' This list is added even when empty, so SubPoints keeps one inner list per span,
                ' aligned with Spans.
                _data.SubPoints.Add(spList)
            Next

            ' ----- 10. HasDesign -----
            _data.HasDesign = molSYS_VAR.Span_Num > 0 AndAlso
                  (molSYS_VAR.Bar_Main_Bottom_Num > 0 OrElse
                   molSYS_VAR.Bar_Main_Top_Num > 0)
        End Sub


        ''' <summary>
        ''' Fills every combo's item list and a placeholder selection while events are suppressed.
        ''' Only txtSPAN_Quantity is taken from the store here. The span and support refresh methods
        ''' then replace the placeholders with stored values.
        ''' </summary>
        Private Sub Form_Load_Default()
            _suppressEvents = True

            '  Super_Type 
            cboSUP_Type.ItemsSource = {"Cột", "Tường", "Tường 2 phía", "Dầm", "Console", "Tự do", "Đỉnh cột"}
            cboSUP_Type.SelectedIndex = 0

            '  Stirrup 
            cboSTI_Distr_Type.ItemsSource = {"Đều", "1/4"}
            cboSTI_Distr_Type.SelectedIndex = 0
            cboSTI_Type.ItemsSource = {"Đai kép", "Đai đơn+kép", "Đai kép+đơn", "Đai đơn+kép+đơn", "Đai đơn"}
            cboSTI_Type.SelectedIndex = 4

            '  Bar Fi (dùng chung) 
            Dim fiStrs = _fiList.Select(Function(f) f.ToString()).ToArray()
            ' All six diameter combos share one string array built from _fiList. Index 1 selects
            ' "8", 6 selects "18", 5 selects "16" and 2 selects "10".
            cboSTI_Fi.ItemsSource = fiStrs : cboSTI_Fi.SelectedIndex = 1
            cboMBB_Fi.ItemsSource = fiStrs : cboMBB_Fi.SelectedIndex = 6
            cboABB_Fi.ItemsSource = fiStrs : cboABB_Fi.SelectedIndex = 5
            cboMTB_Fi.ItemsSource = fiStrs : cboMTB_Fi.SelectedIndex = 6
            cboATB_Fi.ItemsSource = fiStrs : cboATB_Fi.SelectedIndex = 5
            cboSUB_Bar_Fi.ItemsSource = fiStrs : cboSUB_Bar_Fi.SelectedIndex = 2

            '  Slab 
            cboSLAB_Type.ItemsSource = {"Không có sàn", "Sàn trái", "Sàn phải", "Sàn 2 bên"}
            ' The four slab entries encode left = 1 and right = 2, so "Sàn 2 bên" at index 3 is
            ' left plus right.
            cboSLAB_Type.SelectedIndex = 0

            '  Bar Capacity 
            cboSPAN_BarCapacity.ItemsSource = _barCapText
            cboSPAN_BarCapacity.SelectedIndex = 0

            ' Location 
            cboABB_Loc.ItemsSource = {"Lớp 1", "Lớp 2", "Lớp 3"} : cboABB_Loc.SelectedIndex = 0
            cboATB_Loc.ItemsSource = {"Lớp 1", "Lớp 2", "Lớp 3"} : cboATB_Loc.SelectedIndex = 0

            '  Number_of_Bar 
            Dim qty = Enumerable.Range(1, 20).Select(Function(i) i.ToString()).ToArray()
            ' The entries run from "1" to "20", so index 1 selects "2" bars by default.
            cboMBB_Quantity.ItemsSource = qty : cboMBB_Quantity.SelectedIndex = 1
            cboMTB_Quantity.ItemsSource = qty : cboMTB_Quantity.SelectedIndex = 1
            cboABB_Quantity.ItemsSource = qty : cboABB_Quantity.SelectedIndex = 1
            cboATB_Quantity.ItemsSource = qty : cboATB_Quantity.SelectedIndex = 1

            '  Extension type 
            For Each c In New ComboBox() {cboABB_SType, cboABB_EType, cboATB_SType, cboATB_EType}
                c.ItemsSource = {"1", "2", "3"}
                ' Each of the four extension-type combos gets its own array and starts on "2".
                c.SelectedIndex = 1
            Next

            '  Span Quantity 
            txtSPAN_Quantity.Text = molSYS_VAR.Span_Num.ToString()

            ' The flag is lowered only after every selection above is set, so none of those writes
            ' reach a handler.
            _suppressEvents = False
        End Sub


        ' ======================================================
        '  SECTION 3: ĐIỀU HƯỚNG TAB
        ' ======================================================

        Private Sub tabMain_SelectionChanged(sender As Object, e As SelectionChangedEventArgs)
            If _suppressEvents Then Return
            ' SelectionChanged is a routed event, so combo changes inside a tab bubble up to this
            ' handler. Checking OriginalSource limits the refresh to real tab switches.
            If Not TypeOf e.OriginalSource Is TabControl Then Return
            ' Each tab reloads its own controls from molSYS_VAR. The sub-point tab also rebuilds
            ' its list.
            Select Case tabMain.SelectedIndex
                Case 0 : Return_Span_Info()
                Case 1 : Return_Support_Info()
                Case 2 : ReList_MBB_All()
                Case 3 : ReList_ABB_All()
                Case 4 : ReList_MTB_All()
                Case 5 : ReList_ATB_All()
                Case 6 : Return_Stirrup_Info()
                Case 7 : Return_SubPoint_Info() : ReList_SubPoint()
                Case 8 : Return_GeneralInfo()
            End Select
            ' The canvas is redrawn after every real tab switch.
            Draw_Model_Canvas()
        End Sub


        ' ======================================================
        '  SECTION 4: TAB SPAN
        ' ======================================================

        Private Sub Return_Span_Info()
            ' With no spans there is nothing to show, so the method returns before raising the
            ' flag and leaves the controls as they are.
            If molSYS_VAR.Span_Num = 0 Then Return
            _suppressEvents = True
            ' The name is bracketed because Is is a Visual Basic keyword.
            Dim [iS] As Integer = _currentSpan
            lblCurrentSpan.Text = [iS].ToString()

            ' Đồng bộ txtSPAN_Quantity với molSYS_VAR.Span_Num
            ' (rebuild lists sẽ ghi đè Span_Num, nên cần sync ngược lại để UI luôn đồng nhất)
            txtSPAN_Quantity.Text = molSYS_VAR.Span_Num.ToString()

            txtSPAN_L.Text = molSYS_VAR.Span_List([iS]).A_Lenght.ToString()

            txtSPAN_B.Text = molSYS_VAR.Span_List([iS]).B_Section.A_B.ToString()
            txtSPAN_H.Text = molSYS_VAR.Span_List([iS]).B_Section.B_H.ToString()

            ' Dx tự tính = B / 2, không cho phép chỉnh sửa
            Dim dx As Decimal = molSYS_VAR.Span_List([iS]).B_Section.A_B / 2D
            ' Showing a span also writes Dx back as half of B, replacing any value typed into
            ' txtSPAN_Dx. For example, B 220 gives Dx 110.
            molSYS_VAR.Span_List([iS]).B_Section.C_Dx = dx
            txtSPAN_Dx.Text = dx.ToString()

            ' Cập nhật ComboBox sức chứa thép
            Dim ci As Integer = Math.Max(0, Math.Min(molSYS_VAR.Span_List([iS]).E_BarCapacity_ID - 1,
                                                     _barCapText.Length - 1))
            ' ci clamps ID - 1 into 0..8. An unset ID 0 gives 0, ID 4 gives 3 and ID 15 gives 8.
            cboSPAN_BarCapacity.SelectedIndex = ci

            ' Sàn: mặc định

            ' A slab side whose thickness is still zero has never been set: showing the span
            ' switches it on with thickness 100. The slab combo is set from the stored enable flags.
            If molSYS_VAR.Span_List([iS]).C_Slab.A_Left.B_Hf = 0D Then
                molSYS_VAR.Span_List([iS]).C_Slab.A_Left.A_Enable = True
                molSYS_VAR.Span_List([iS]).C_Slab.A_Left.B_Hf = 100D
            End If
            ' A span shown for the first time gets both sides enabled here, so the slab combo
            ' below lands on index 3 (left 1 + right 2).
            If molSYS_VAR.Span_List([iS]).C_Slab.B_Right.B_Hf = 0D Then
                molSYS_VAR.Span_List([iS]).C_Slab.B_Right.A_Enable = True
                molSYS_VAR.Span_List([iS]).C_Slab.B_Right.B_Hf = 100D
            End If

            'gán ComboBox và TextBox sàn phải và trái
            cboSLAB_Type.SelectedIndex = If(molSYS_VAR.Span_List([iS]).C_Slab.A_Left.A_Enable, 1, 0) +
                                         If(molSYS_VAR.Span_List([iS]).C_Slab.B_Right.A_Enable, 2, 0)
            ' The thickness and C_Cf boxes are filled even for a disabled side, so the values
            ' survive a change of slab type.
            txtSLAB_Hf1.Text = molSYS_VAR.Span_List([iS]).C_Slab.A_Left.B_Hf.ToString()
            txtSLAB_Cf1.Text = molSYS_VAR.Span_List([iS]).C_Slab.A_Left.C_Cf.ToString()
            txtSLAB_Hf2.Text = molSYS_VAR.Span_List([iS]).C_Slab.B_Right.B_Hf.ToString()
            txtSLAB_Cf2.Text = molSYS_VAR.Span_List([iS]).C_Slab.B_Right.C_Cf.ToString()

            _suppressEvents = False
        End Sub

        ''' <summary>
        ''' Rebuilds the span tables when the span count changes. Existing spans keep every non-zero
        ''' field, and only zero fields take defaults.
        ''' </summary>
        Private Sub txtSPAN_Quantity_TextChanged(sender As Object, e As TextChangedEventArgs)
            If _suppressEvents OrElse molSYS_VAR.SYS_Load_File_Status Then Return

            Dim val As Integer = 1
            ' Non-numeric text, 0 and negative values are ignored, and the box keeps what was
            ' typed.
            If Not Integer.TryParse(txtSPAN_Quantity.Text.Trim(), val) OrElse val < 1 Then Return
            ' Retyping the current count returns here, so the bar lists are not wiped.
            If val = molSYS_VAR.Span_Num Then Return  ' Không thay đổi — không cần rebuild

            ' Xoá tất cả dữ liệu bar — vì rebuild lại toàn bộ
            molSYS_VAR.Bar_Main_Bottom_Num = 0
            molSYS_VAR.Bar_Add_Bottom_Num = 0
            molSYS_VAR.Bar_Main_Top_Num = 0
            molSYS_VAR.Bar_Add_Top_Num = 0

            ' Gán số lượng nhịp mới
            molSYS_VAR.Span_Num = val

            ' Giá trị fallback khi bảng còn nguyên giá trị mặc định (tất cả = 0)
            ' cho L, B, H, Dx
            Dim iq As Decimal = If(molSYS_VAR.Span_List(1).B_Section.A_B > 0D,
                                molSYS_VAR.Span_List(1).B_Section.A_B, 220D)
            ' iq and ig take span 1's width and height when set, otherwise 220 and 400. With span
            ' 1 at B = 300, new spans get B 300 and Dx 150.
            Dim ig As Decimal = If(molSYS_VAR.Span_List(1).B_Section.B_H > 0D,
                                molSYS_VAR.Span_List(1).B_Section.B_H, 400D)

            ' Khởi tạo default cho TẤT CẢ nhịp
            ' Trường vẫn = 0 (giá trị mặc định) → fallback; trường đã có giá trị → giữ nguyên
            For i = 1 To molSYS_VAR.Span_Num
                ' Only fields still at zero take defaults (length 3900, slab thickness 100 on
                ' both sides, capacity id 1). A slab side is switched on only while its thickness
                ' is still zero.
                If molSYS_VAR.Span_List(i).A_Lenght = 0D Then molSYS_VAR.Span_List(i).A_Lenght = 3900D
                If molSYS_VAR.Span_List(i).B_Section.A_B = 0D Then molSYS_VAR.Span_List(i).B_Section.A_B = iq
                If molSYS_VAR.Span_List(i).B_Section.B_H = 0D Then molSYS_VAR.Span_List(i).B_Section.B_H = ig
                ' Dx falls back to half of iq, not half of this span's own B. Return_Span_Info
                ' rewrites it as B / 2 when the span is shown.
                If molSYS_VAR.Span_List(i).B_Section.C_Dx = 0D Then molSYS_VAR.Span_List(i).B_Section.C_Dx = iq / 2D
                If molSYS_VAR.Span_List(i).C_Slab.A_Left.B_Hf = 0D Then
                    molSYS_VAR.Span_List(i).C_Slab.A_Left.A_Enable = True
                    molSYS_VAR.Span_List(i).C_Slab.A_Left.B_Hf = 100D
                End If
                If molSYS_VAR.Span_List(i).C_Slab.B_Right.B_Hf = 0D Then
                    molSYS_VAR.Span_List(i).C_Slab.B_Right.A_Enable = True
                    molSYS_VAR.Span_List(i).C_Slab.B_Right.B_Hf = 100D
                End If
                ' Capacity ID 1 is the first text, "3 thanh".
                If molSYS_VAR.Span_List(i).E_BarCapacity_ID = 0 Then molSYS_VAR.Span_List(i).E_BarCapacity_ID = 1

                ' Stirrup_List(i).B_Fi = 0 → trường đang ở giá trị mặc định → gán default
                If molSYS_VAR.Stirrup_List(i).B_Fi = 0 Then
                    ' The stirrup record is defaulted as a whole only while its diameter is 0:
                    ' diameter _cfgStirrupFi (8 unless changed), distribution 2, A1 150, A2 200,
                    ' type 5.
                    molSYS_VAR.Stirrup_List(i).B_Fi = _cfgStirrupFi
                    molSYS_VAR.Stirrup_List(i).C_Distr_Type = 2
                    molSYS_VAR.Stirrup_List(i).D_A1 = 150D
                    molSYS_VAR.Stirrup_List(i).E_A2 = 200D
                    molSYS_VAR.Stirrup_List(i).F_Type_ID = 5
                End If
            Next

            ' Cập nhật danh sách gối thông minh
            For i = 0 To molSYS_VAR.Span_Num
                ' Only supports still at type 0 are filled: type 1, width iq, Dx iq / 2, height
                ' 300 and axis label on. Going from 2 to 3 spans fills support 3 only if it had
                ' never been set, and existing supports keep their data.
                If molSYS_VAR.Support_List(i).A_Type = 0 Then
                    molSYS_VAR.Support_List(i).A_Type = 1 ' Cột
                    molSYS_VAR.Support_List(i).B_Section.A_B = iq
                    molSYS_VAR.Support_List(i).B_Section.C_Dx = iq / 2D
                    molSYS_VAR.Support_List(i).B_Section.B_H = 300D
                    molSYS_VAR.Support_List(i).C_Axis_Label.B_Enable = True
                End If
            Next

            ' Giới hạn nhịp hiện tại
            If _currentSpan > molSYS_VAR.Span_Num Then _currentSpan = molSYS_VAR.Span_Num

            ' Return_Span_Info writes the new count back into txtSPAN_Quantity under the flag, so
            ' this handler does not run again.
            Return_Span_Info()
            Draw_Model_Canvas()
        End Sub

        ''' <summary>
        ''' Unparsable text leaves the stored length unchanged, while each valid keystroke redraws.
        ''' </summary>
        Private Sub txtSPAN_L_TextChanged(sender As Object, e As TextChangedEventArgs)
            If _suppressEvents OrElse molSYS_VAR.SYS_Load_File_Status Then Return
            Dim v As Decimal
            If Decimal.TryParse(txtSPAN_L.Text.Trim(), v) Then
                molSYS_VAR.Span_List(_currentSpan).A_Lenght = v
                Draw_Model_Canvas()
            End If
        End Sub

        ''' <summary>
        ''' A width edit also sets Dx to half of it, for example 250 gives 125. The Dx box is
        ''' updated with the flag raised, so txtSPAN_Dx_TextChanged does not write back.
        ''' </summary>
        Private Sub txtSPAN_B_TextChanged(sender As Object, e As TextChangedEventArgs)
            If _suppressEvents OrElse molSYS_VAR.SYS_Load_File_Status Then Return
            Dim v As Decimal
            If Decimal.TryParse(txtSPAN_B.Text.Trim(), v) Then
                molSYS_VAR.Span_List(_currentSpan).B_Section.A_B = v
                molSYS_VAR.Span_List(_currentSpan).B_Section.C_Dx = v / 2D
                _suppressEvents = True
                txtSPAN_Dx.Text = (v / 2D).ToString()
                _suppressEvents = False
                Draw_Model_Canvas()
            End If
        End Sub

        Private Sub txtSPAN_H_TextChanged(sender As Object, e As TextChangedEventArgs)
            If _suppressEvents OrElse molSYS_VAR.SYS_Load_File_Status Then Return
            Dim v As Decimal
            If Decimal.TryParse(txtSPAN_H.Text.Trim(), v) Then
                molSYS_VAR.Span_List(_currentSpan).B_Section.B_H = v
                Draw_Model_Canvas()
            End If
        End Sub

        ''' <summary>
        ''' A typed Dx is stored without a redraw. The next width edit or span display replaces it
        ''' with B / 2.
        ''' </summary>
        Private Sub txtSPAN_Dx_TextChanged(sender As Object, e As TextChangedEventArgs)
            If _suppressEvents OrElse molSYS_VAR.SYS_Load_File_Status Then Return
            Dim v As Decimal
            If Decimal.TryParse(txtSPAN_Dx.Text.Trim(), v) Then molSYS_VAR.Span_List(_currentSpan).B_Section.C_Dx = v
        End Sub

        ''' <summary>
        ''' Stores the selected index + 1 as the span's capacity ID, then calls
        ''' ReList_MBB_Quantity_Only. The canvas is not redrawn.
        ''' </summary>
        Private Sub cboSPAN_BarCapacity_SelectedIndexChanged(sender As Object,
                                                             e As SelectionChangedEventArgs)
            If _suppressEvents OrElse molSYS_VAR.SYS_Load_File_Status Then Return
            ' An index of -1 means nothing is selected, and it is not stored.
            If cboSPAN_BarCapacity.SelectedIndex < 0 Then Return
            molSYS_VAR.Span_List(_currentSpan).E_BarCapacity_ID =
                cboSPAN_BarCapacity.SelectedIndex + 1
            ReList_MBB_Quantity_Only()
        End Sub

        ''' <summary>
        ''' Copies length, section and capacity ID from the current span to it and every later span.
        ''' With span 2 of 4, spans 2 to 4 change. Slab data is copied by its own buttons.
        ''' </summary>
        Private Sub butSPAN_ApplyToAfter_Click(sender As Object, e As RoutedEventArgs)
            Dim src As Integer = _currentSpan
            For i = src To molSYS_VAR.Span_Num
                molSYS_VAR.Span_List(i).A_Lenght = molSYS_VAR.Span_List(src).A_Lenght
                molSYS_VAR.Span_List(i).B_Section.A_B = molSYS_VAR.Span_List(src).B_Section.A_B
                molSYS_VAR.Span_List(i).B_Section.B_H = molSYS_VAR.Span_List(src).B_Section.B_H
                molSYS_VAR.Span_List(i).B_Section.C_Dx = molSYS_VAR.Span_List(src).B_Section.C_Dx
                molSYS_VAR.Span_List(i).E_BarCapacity_ID =
                    molSYS_VAR.Span_List(src).E_BarCapacity_ID
            Next
            Draw_Model_Canvas()
        End Sub

        ''' <summary>
        ''' Same copy as the button above, but over every span from 1.
        ''' </summary>
        Private Sub butSPAN_ApplyToAll_Click(sender As Object, e As RoutedEventArgs)
            Dim src As Integer = _currentSpan
            For i = 1 To molSYS_VAR.Span_Num
                molSYS_VAR.Span_List(i).A_Lenght = molSYS_VAR.Span_List(src).A_Lenght
                molSYS_VAR.Span_List(i).B_Section.A_B = molSYS_VAR.Span_List(src).B_Section.A_B
                molSYS_VAR.Span_List(i).B_Section.B_H = molSYS_VAR.Span_List(src).B_Section.B_H
                molSYS_VAR.Span_List(i).B_Section.C_Dx = molSYS_VAR.Span_List(src).B_Section.C_Dx
                molSYS_VAR.Span_List(i).E_BarCapacity_ID =
                    molSYS_VAR.Span_List(src).E_BarCapacity_ID
            Next
            Draw_Model_Canvas()
        End Sub


        ' ======================================================
        '  SECTION 5: TAB SPAN — Slab
        ' ======================================================

        Private Sub cboSLAB_Type_SelectedIndexChanged(sender As Object, e As SelectionChangedEventArgs)
            If _suppressEvents OrElse molSYS_VAR.SYS_Load_File_Status Then Return
            If cboSLAB_Type.SelectedIndex < 0 Then Return
            ' Decodes the index into two flags: 1 left, 2 right, 3 both, 0 none. Thickness and
            ' C_Cf are left untouched, so switching a side off and on keeps them. The canvas is
            ' not redrawn.
            Dim t As Integer = cboSLAB_Type.SelectedIndex
            ' 0=Không có, 1=Sàn trái, 2=Sàn phải, 3=Sàn 2 bên
            molSYS_VAR.Span_List(_currentSpan).C_Slab.A_Left.A_Enable = (t = 1 OrElse t = 3)
            molSYS_VAR.Span_List(_currentSpan).C_Slab.B_Right.A_Enable = (t = 2 OrElse t = 3)
        End Sub


        ''' <summary>
        ''' The thickness is stored even while the left side is disabled.
        ''' </summary>
        Private Sub txtSLAB_Hf1_TextChanged(sender As Object, e As TextChangedEventArgs)
            If _suppressEvents OrElse molSYS_VAR.SYS_Load_File_Status Then Return
            Dim v As Decimal
            If Decimal.TryParse(txtSLAB_Hf1.Text.Trim(), v) Then molSYS_VAR.Span_List(_currentSpan).C_Slab.A_Left.B_Hf = v
        End Sub

        ''' <summary>
        ''' Writes the left side's C_Cf for the current span.
        ''' </summary>
        Private Sub txtSLAB_Cf1_TextChanged(sender As Object, e As TextChangedEventArgs)
            If _suppressEvents OrElse molSYS_VAR.SYS_Load_File_Status Then Return
            Dim v As Decimal
            If Decimal.TryParse(txtSLAB_Cf1.Text.Trim(), v) Then molSYS_VAR.Span_List(_currentSpan).C_Slab.A_Left.C_Cf = v
        End Sub

        ''' <summary>
        ''' Same as the left-side handler, for the right side's thickness.
        ''' </summary>
        Private Sub txtSLAB_Hf2_TextChanged(sender As Object, e As TextChangedEventArgs)
            If _suppressEvents OrElse molSYS_VAR.SYS_Load_File_Status Then Return
            Dim v As Decimal
            If Decimal.TryParse(txtSLAB_Hf2.Text.Trim(), v) Then molSYS_VAR.Span_List(_currentSpan).C_Slab.B_Right.B_Hf = v
        End Sub

        Private Sub txtSLAB_Cf2_TextChanged(sender As Object, e As TextChangedEventArgs)
            If _suppressEvents OrElse molSYS_VAR.SYS_Load_File_Status Then Return
            Dim v As Decimal
            If Decimal.TryParse(txtSLAB_Cf2.Text.Trim(), v) Then molSYS_VAR.Span_List(_currentSpan).C_Slab.B_Right.C_Cf = v
        End Sub

        ''' <summary>
        ''' Copies all six slab fields, both flags included, from the current span to it and every
        ''' later span, without a redraw.
        ''' </summary>
        Private Sub butSLB_ApplyToAfter_Click(sender As Object, e As RoutedEventArgs)
            Dim src As Integer = _currentSpan
            For i = src To molSYS_VAR.Span_Num
                molSYS_VAR.Span_List(i).C_Slab.A_Left.A_Enable = molSYS_VAR.Span_List(src).C_Slab.A_Left.A_Enable
                molSYS_VAR.Span_List(i).C_Slab.A_Left.B_Hf = molSYS_VAR.Span_List(src).C_Slab.A_Left.B_Hf
                molSYS_VAR.Span_List(i).C_Slab.A_Left.C_Cf = molSYS_VAR.Span_List(src).C_Slab.A_Left.C_Cf
                molSYS_VAR.Span_List(i).C_Slab.B_Right.A_Enable = molSYS_VAR.Span_List(src).C_Slab.B_Right.A_Enable
                molSYS_VAR.Span_List(i).C_Slab.B_Right.B_Hf = molSYS_VAR.Span_List(src).C_Slab.B_Right.B_Hf
                molSYS_VAR.Span_List(i).C_Slab.B_Right.C_Cf = molSYS_VAR.Span_List(src).C_Slab.B_Right.C_Cf
            Next
        End Sub

        ''' <summary>
        ''' Same slab copy as above, applied to every span from 1.
        ''' </summary>
        Private Sub butSLB_ApplyToAll_Click(sender As Object, e As RoutedEventArgs)
            Dim src As Integer = _currentSpan
            For i = 1 To molSYS_VAR.Span_Num
                molSYS_VAR.Span_List(i).C_Slab.A_Left.A_Enable = molSYS_VAR.Span_List(src).C_Slab.A_Left.A_Enable
                molSYS_VAR.Span_List(i).C_Slab.A_Left.B_Hf = molSYS_VAR.Span_List(src).C_Slab.A_Left.B_Hf
                molSYS_VAR.Span_List(i).C_Slab.A_Left.C_Cf = molSYS_VAR.Span_List(src).C_Slab.A_Left.C_Cf
                molSYS_VAR.Span_List(i).C_Slab.B_Right.A_Enable = molSYS_VAR.Span_List(src).C_Slab.B_Right.A_Enable
                molSYS_VAR.Span_List(i).C_Slab.B_Right.B_Hf = molSYS_VAR.Span_List(src).C_Slab.B_Right.B_Hf
                molSYS_VAR.Span_List(i).C_Slab.B_Right.C_Cf = molSYS_VAR.Span_List(src).C_Slab.B_Right.C_Cf
            Next
        End Sub


    End Class
End Namespace

Imports System.Windows
Imports System.Windows.Controls
Imports Autodesk.AutoCAD.Runtime
Imports sxcad.SPINEX_FM
Imports sxcad.SPINEX_ETABS

Namespace KHUNG_BTCT_3D
Partial Public Class BeamSteelDesignForm
    Inherits Window

    Public Property ResultData As BeamDesignData

    ' =========================================================================
    ' SECTION A — STATE FIELDS
    ' =========================================================================

    ''' <summary>
    ''' _currentSpan is 1-based, matching Span_List, while _currentSupport is 0-based, matching
    ''' Support_List.
    ''' </summary>
    Private _currentSpan As Integer = 1
    Private _currentSupport As Integer = 0
    Private _suppressEvents As Boolean = False

    ''' <summary>
    ''' This diameter is given to stirrups that have no diameter when the span count changes.
    ''' </summary>
    Private _cfgStirrupFi As Integer = 8
    ''' <summary>
    ''' The combo defaults in Form_Load_Default depend on this order: index 1 is 8, index 2 is 10,
    ''' index 5 is 18 and index 6 is 20.
    ''' </summary>
    Private _fiList As Integer() = {6, 8, 10, 12, 14, 16, 18, 20, 22, 25, 28, 32}
    Private _barCapText As String() = {"3 thanh", "4 thanh — 1 lớp", "4 thanh — 2 lớp", "5 thanh — 1 lớp", "5 thanh — 2 lớp", "6 thanh", "7 thanh", "9 thanh", "10 thanh"}
    ''' <summary>
    ''' This array has one more entry than _barCapText and starts with 0, so position k pairs with
    ''' capacity ID k, whose text is _barCapText(k - 1).
    ''' </summary>
    Private _barMaxQty As Integer() = {0, 3, 4, 4, 5, 5, 6, 7, 9, 10}
    Private _drScale As Decimal = 1D
    Private _drXo As Decimal = 0D
    Private _drYo As Decimal = 0D
    Private _drYmax As Decimal = 0D
    Private _drYmin As Decimal = 0D

    Public Sub New()
        InitializeComponent()
    End Sub

    ' =========================================================================
    ' SECTION A2 — COMBO SOURCE HELPER (mirror VB6 ComboSetSource)
    ' Sets suppress guard, assigns ItemsSource + SelectedIndex, releases guard.
    ' Call during form init: SetComboSource(cbo, items, 0)
    ' Call during page switch: SetComboSource(cbo, items, storedIndex)
    ' =========================================================================
    Private Sub SetComboSource(ByVal cbo As ComboBox,
                               ByVal items As IEnumerable(Of String),
                               ByVal selIdx As Integer)
        ' Setting ItemsSource and SelectedIndex raises SelectionChanged; the guard keeps those
        ' handlers from writing the programmatic selection into the shared state.
        _suppressEvents = True
        cbo.ItemsSource = items.ToList()
        ' An index outside the list falls back to 0, or to -1 when the list is empty, so a stored
        ' index left over from a longer list never throws.
        cbo.SelectedIndex = If(selIdx >= 0 AndAlso selIdx < cbo.Items.Count, selIdx, If(cbo.Items.Count > 0, 0, -1))
        ' The guard is set back to False rather than to its earlier value, so calling this while a
        ' caller already holds the guard ends suppression for the rest of that caller.
        _suppressEvents = False
    End Sub

    ' =========================================================================
    ' SECTION B — INITIALIZE
    ' =========================================================================
    Public Sub Initialize(ByVal beamKey As String,
                          ByVal displayName As String,
                          ByVal spans As List(Of Member),
                          ByVal grid As GridSystem,
                          ByVal data As BeamDesignData)
        ' These fields are read when the window loads, so Initialize must be called before the
        ' window is shown.
        _beamKey = beamKey
        _displayName = displayName
        _spans = spans
        _grid = grid
        _data = data
    End Sub

    ' =========================================================================
    ' SECTION C — WINDOW LOADED
    ' =========================================================================
    Private Sub Window_Loaded(sender As Object, e As RoutedEventArgs) Handles MyBase.Loaded
        lblBeamKey.Text = "Dầm: " & _displayName & "  (" & _beamKey & ")"
        ' The shared state must be filled before Form_Load_Default, which copies Span_Num into the
        ' span count box. The Return_ routines come after it because they set SelectedIndex on
        ' combos that need their lists in place.
        BeamSteelBridge.PopulateGlobals(_data, New BeamDrawConfig())
        Form_Load_Default()
        Return_Span_Info()
        Return_Support_Info()
        Return_GeneralInfo()
        Draw_Model_Canvas()
    End Sub

    ''' <summary>
    ''' This copies the shared state into _data. Spans, stirrups and sub-points are 1-based in the
    ''' shared state but start at index 0 in _data, so span i lands at i - 1. Supports run from 0,
    ''' so n spans give n + 1 supports, with support i at index i.
    ''' </summary>
    Private Sub CollectFromGlobals()
        _data.General.Label = molSYS_VAR.General_Info.A_Label
        _data.General.Code = molSYS_VAR.General_Info.B_CODE
        _data.General.Quantity = molSYS_VAR.General_Info.C_Quantity
        _data.General.EL = molSYS_VAR.General_Info.D_EL
        _data.General.AxisLabel = molSYS_VAR.General_Info.E_Axis_Label.A_Axis_Label
        _data.General.AxisLabelEnable = molSYS_VAR.General_Info.E_Axis_Label.B_Enable
        _data.General.FullBeam = molSYS_VAR.General_Info.F_Full_Beam

        ' Each list is cleared before it is rebuilt, so collecting twice does not duplicate
        ' entries.
        _data.Spans.Clear()
        For i As Integer = 1 To molSYS_VAR.Span_Num
            Dim sVM As New BeamSpanVM()
            sVM.Length = molSYS_VAR.Span_List(i).A_Lenght
            sVM.Section.B = molSYS_VAR.Span_List(i).B_Section.A_B
            sVM.Section.H = molSYS_VAR.Span_List(i).B_Section.B_H
            sVM.Section.Dx = molSYS_VAR.Span_List(i).B_Section.C_Dx
            sVM.SlabLeft.Enable = molSYS_VAR.Span_List(i).C_Slab.A_Left.A_Enable
            sVM.SlabLeft.Hf = molSYS_VAR.Span_List(i).C_Slab.A_Left.B_Hf
            sVM.SlabLeft.Cf = molSYS_VAR.Span_List(i).C_Slab.A_Left.C_Cf
            sVM.SlabRight.Enable = molSYS_VAR.Span_List(i).C_Slab.B_Right.A_Enable
            sVM.SlabRight.Hf = molSYS_VAR.Span_List(i).C_Slab.B_Right.B_Hf
            sVM.SlabRight.Cf = molSYS_VAR.Span_List(i).C_Slab.B_Right.C_Cf
            sVM.SubPointNum = molSYS_VAR.Span_List(i).D_SubPoint_Num
            sVM.BarCapacityId = molSYS_VAR.Span_List(i).E_BarCapacity_ID
            _data.Spans.Add(sVM)
        Next

        _data.Supports.Clear()
        For i As Integer = 0 To molSYS_VAR.Span_Num
            Dim stVM As New BeamSupportVM()
            stVM.SupportType = molSYS_VAR.Support_List(i).A_Type
            stVM.Section.B = molSYS_VAR.Support_List(i).B_Section.A_B
            stVM.Section.H = molSYS_VAR.Support_List(i).B_Section.B_H
            stVM.Section.Dx = molSYS_VAR.Support_List(i).B_Section.C_Dx
            stVM.AxisLabel = molSYS_VAR.Support_List(i).C_Axis_Label.A_Axis_Label
            stVM.AxisLabelEnable = molSYS_VAR.Support_List(i).C_Axis_Label.B_Enable
            stVM.HasStirrupTypical = molSYS_VAR.Support_List(i).D_Has_Stirrup_Typical
            stVM.StirrupTypicalNum = molSYS_VAR.Support_List(i).E_Stirrup_Typical_Num
            _data.Supports.Add(stVM)
        Next

        _data.BarsMainBottom.Clear()
        For i As Integer = 1 To molSYS_VAR.Bar_Main_Bottom_Num
            _data.BarsMainBottom.Add(New BeamBarMainVM() With {
                .Label = molSYS_VAR.Bar_Main_Bottom_List(i).A_Label,
                .Fi = molSYS_VAR.Bar_Main_Bottom_List(i).B_Fi,
                .Quantity = molSYS_VAR.Bar_Main_Bottom_List(i).C_Quantity,
                .SNode = molSYS_VAR.Bar_Main_Bottom_List(i).D_SNode,
                .ENode = molSYS_VAR.Bar_Main_Bottom_List(i).E_ENode})
        Next

        _data.BarsAddBottom.Clear()
        For i As Integer = 1 To molSYS_VAR.Bar_Add_Bottom_Num
            _data.BarsAddBottom.Add(New BeamBarAddVM() With {
                .Label = molSYS_VAR.Bar_Add_Bottom_List(i).A_Label,
                .Fi = molSYS_VAR.Bar_Add_Bottom_List(i).B_Fi,
                .Quantity = molSYS_VAR.Bar_Add_Bottom_List(i).C_Quantity,
                .Loc = molSYS_VAR.Bar_Add_Bottom_List(i).D_Loc,
                .SNode = molSYS_VAR.Bar_Add_Bottom_List(i).E_SNode,
                .SType = molSYS_VAR.Bar_Add_Bottom_List(i).F_SType,
                .ENode = molSYS_VAR.Bar_Add_Bottom_List(i).G_ENode,
                .EType = molSYS_VAR.Bar_Add_Bottom_List(i).H_EType})
        Next

        _data.BarsMainTop.Clear()
        For i As Integer = 1 To molSYS_VAR.Bar_Main_Top_Num
            _data.BarsMainTop.Add(New BeamBarMainVM() With {
                .Label = molSYS_VAR.Bar_Main_Top_List(i).A_Label,
                .Fi = molSYS_VAR.Bar_Main_Top_List(i).B_Fi,
                .Quantity = molSYS_VAR.Bar_Main_Top_List(i).C_Quantity,
                .SNode = molSYS_VAR.Bar_Main_Top_List(i).D_SNode,
                .ENode = molSYS_VAR.Bar_Main_Top_List(i).E_ENode})
        Next

        _data.BarsAddTop.Clear()
        For i As Integer = 1 To molSYS_VAR.Bar_Add_Top_Num
            _data.BarsAddTop.Add(New BeamBarAddVM() With {
                .Label = molSYS_VAR.Bar_Add_Top_List(i).A_Label,
                .Fi = molSYS_VAR.Bar_Add_Top_List(i).B_Fi,
                .Quantity = molSYS_VAR.Bar_Add_Top_List(i).C_Quantity,
                .Loc = molSYS_VAR.Bar_Add_Top_List(i).D_Loc,
                .SNode = molSYS_VAR.Bar_Add_Top_List(i).E_SNode,
                .SType = molSYS_VAR.Bar_Add_Top_List(i).F_SType,
                .ENode = molSYS_VAR.Bar_Add_Top_List(i).G_ENode,
                .EType = molSYS_VAR.Bar_Add_Top_List(i).H_EType})
        Next

        _data.Stirrups.Clear()
        For i As Integer = 1 To molSYS_VAR.Span_Num
            _data.Stirrups.Add(New BeamStirrupVM() With {
                .Fi = molSYS_VAR.Stirrup_List(i).B_Fi,
                .DistrType = molSYS_VAR.Stirrup_List(i).C_Distr_Type,
                .A1 = molSYS_VAR.Stirrup_List(i).D_A1,
                .A2 = molSYS_VAR.Stirrup_List(i).E_A2,
                .TypeId = molSYS_VAR.Stirrup_List(i).F_Type_ID})
        Next

        _data.SubPoints.Clear()
        Dim n As Integer = molSYS_VAR.Span_Num
        For span As Integer = 1 To n
            Dim lst As New List(Of BeamSubPointVM)
            ' A span with no sub-points still adds an empty list, which keeps SubPoints at one
            ' entry per span.
            For j As Integer = 1 To molSYS_VAR.Span_List(span).D_SubPoint_Num
                lst.Add(New BeamSubPointVM() With {
                    .SubType = molSYS_VAR.SubPoint_List(span, j).A_Type,
                    .X = molSYS_VAR.SubPoint_List(span, j).B_X,
                    .Section = New BeamSectionVM() With {
                        .B = molSYS_VAR.SubPoint_List(span, j).C_Section.A_B,
                        .H = molSYS_VAR.SubPoint_List(span, j).C_Section.B_H,
                        .Dx = molSYS_VAR.SubPoint_List(span, j).C_Section.C_Dx},
                    .HasTypical = molSYS_VAR.SubPoint_List(span, j).D_Has_Typical,
                    .TypicalType = molSYS_VAR.SubPoint_List(span, j).E_Typical_Type,
                    .BarNum = molSYS_VAR.SubPoint_List(span, j).F_Bar_Num,
                    .BarFi = molSYS_VAR.SubPoint_List(span, j).G_Bar_Fi})
            Next
            _data.SubPoints.Add(lst)
        Next

        ' HasDesign needs at least one span and at least one main bar, bottom or top.
        _data.HasDesign = (molSYS_VAR.Span_Num > 0 AndAlso
                   (molSYS_VAR.Bar_Main_Bottom_Num > 0 OrElse
                    molSYS_VAR.Bar_Main_Top_Num > 0))
    End Sub

    ''' <summary>
    ''' The whole routine runs under the guard, so setting the default selections does not trigger
    ''' handlers that would write these defaults into the shared state.
    ''' </summary>
    Private Sub Form_Load_Default()
        ' ---- Support type options -------------------------------------------
        ' VB6 ref: Form_Load_Default() lines 325-335
        _suppressEvents = True
        cboSUP_Type.ItemsSource = New String() {
            "Cột", "Tường", "Tường 2 phía", "Dầm", "Console", "Tự do", "Đỉnh cột"
        }
        cboSUP_Type.SelectedIndex = 0

        ' ---- Stirrup distribution options -----------------------------------
        ' VB6 ref: lines 337-340
        cboSTI_Distr_Type.ItemsSource = New String() {"Đều", "1/4"}
        cboSTI_Distr_Type.SelectedIndex = 0

        ' ---- Stirrup type (cross-section) options ---------------------------
        ' VB6 ref: lines 342-346
        cboSTI_Type.ItemsSource = New String() {
            "Đai kép", "Đai đơn+kép", "Đai kép+đơn",
            "Đai đơn+kép+đơn", "Đai đơn"
        }
        cboSTI_Type.SelectedIndex = 4

        ' ---- Stirrup diameter options ---------------------------------------
        ' VB6 ref: For i = 0 To 11 — ListFi(6,8,...,32), default index 1 (= 8 mm)
        Dim fiArr As String() = _fiList.Select(Function(f) f.ToString()).ToArray()
        cboSTI_Fi.ItemsSource = fiArr
        ' Every default index below points into _fiList, so changing the order of _fiList changes
        ' which diameter each combo starts on.
        cboSTI_Fi.SelectedIndex = 1   ' default = 8 mm (index 1 in ListFi)

        ' ---- Rebar diameter options (shared list for MBB/ABB/MTB/ATB) ------
        ' VB6 ref: lines 356-363 — all four combos load the same ListFi array
        cboMBB_Fi.ItemsSource = fiArr : cboMBB_Fi.SelectedIndex = 6   ' default = 20 mm (index 6)
        cboABB_Fi.ItemsSource = fiArr : cboABB_Fi.SelectedIndex = 5   ' default = 18 mm (index 5)
        cboMTB_Fi.ItemsSource = fiArr : cboMTB_Fi.SelectedIndex = 6   ' default = 20 mm (index 6)
        cboATB_Fi.ItemsSource = fiArr : cboATB_Fi.SelectedIndex = 5   ' default = 18 mm (index 5)

        ' ---- Subpoint bar diameter — independent combo, index 2 (= 10 mm) --
        ' VB6 ref: line 365 — SUB_Bar_Fi.AddItem ListFi(i) for 0..11; default idx 2
        cboSUB_Bar_Fi.ItemsSource = fiArr
        cboSUB_Bar_Fi.SelectedIndex = 2   ' default = 10 mm (index 2)

        ' ---- Slab type options ----------------------------------------------
        ' VB6 ref: lines 368-371
        cboSLAB_Type.ItemsSource = New String() {
            "Không có sàn", "Sàn trái", "Sàn phải", "Sàn 2 bên"
        }
        cboSLAB_Type.SelectedIndex = 0

        ' ---- Bar capacity ComboBox — display names only ---------------------
        cboSPAN_BarCapacity.ItemsSource = _barCapText
        cboSPAN_BarCapacity.SelectedIndex = 0

        ' ---- ABB Location options ---------------------------------------
        ' Lớp 1/2/3, default "Lớp 1"
        cboABB_Loc.ItemsSource = New String() {"Lớp 1", "Lớp 2", "Lớp 3"}
        cboABB_Loc.SelectedIndex = 0
        ' ---- ATB Location options ---------------------------------------
        ' Lớp 1/2/3, default "Lớp 1"
        cboATB_Loc.ItemsSource = New String() {"Lớp 1", "Lớp 2", "Lớp 3"}
        cboATB_Loc.SelectedIndex = 0

        ' ---- Bar quantity options (shared list: 1..20) ----------------------
        ' VB6 ref: loop 1 To 20 -> US.JL.Text = i ; default "2"
        Dim qtyArr As String() = Enumerable.Range(1, 20).Select(Function(i) i.ToString()).ToArray()
        cboMBB_Quantity.ItemsSource = qtyArr : cboMBB_Quantity.SelectedIndex = 1   ' "2"
        cboMTB_Quantity.ItemsSource = qtyArr : cboMTB_Quantity.SelectedIndex = 1   ' "2"
        cboABB_Quantity.ItemsSource = qtyArr : cboABB_Quantity.SelectedIndex = 1   ' "2"
        cboATB_Quantity.ItemsSource = qtyArr : cboATB_Quantity.SelectedIndex = 1   ' "2"

        ' ---- Add-bar start/end node options (shared 1..3) -------------------
        ' VB6 ref: ABB_SType/EType, ATB_SType/EType — loop 1 To 3
        For Each scb As ComboBox In New ComboBox() {cboABB_SType, cboABB_EType, cboATB_SType, cboATB_EType}
            scb.ItemsSource = New String() {"1", "2", "3"}
            scb.SelectedIndex = 1   ' default = 2
        Next

        ' ---- Initialize Span input box  ----------------------
        txtSPAN_Quantity.Text = molSYS_VAR.Span_Num.ToString()

        _suppressEvents = False
    End Sub

    Private Sub tabMain_SelectionChanged(sender As Object, e As SelectionChangedEventArgs)
        If _suppressEvents Then Return
        ' SelectionChanged is a routed event that bubbles up from combo boxes and lists inside the
        ' tabs; only a change raised by the TabControl itself may trigger a reload.
        If Not TypeOf e.OriginalSource Is TabControl Then Return

        ' The case numbers follow the tab positions, so reordering the tabs requires renumbering
        ' these cases.
        Select Case tabMain.SelectedIndex
            Case 0 : Return_Span_Info()
            Case 1 : Return_Support_Info()
            Case 2 : ReList_MBB_All()      ' (Lịch cốt thép đáy giữa)
            Case 3 : ReList_ABB_All()      ' (Lịch cốt thép đáy phụ)
            Case 4 : ReList_MTB_All()      ' (Lịch cốt thép đỉnh giữa)
            Case 5 : ReList_ATB_All()      ' (Lịch cốt thép đỉnh phụ)
            Case 6 : Return_Stirrup_Info()
            Case 7 : Return_SubPoint_Info() : ReList_SubPoint()
            Case 8 : Return_GeneralInfo()
        End Select

        ' The canvas is redrawn after every tab change, including positions no case handles.
        Draw_Model_Canvas()
    End Sub

    ' =========================================================================
    ' SECTION E — TAB 0: GIOI THIEU BEAM (SPAN)   frSPAN
    ' Sub Return_Span_Info()
    ' =========================================================================
    Private Sub Return_Span_Info()
        If molSYS_VAR.Span_Num = 0 Then Return

        _suppressEvents = True

        Dim idx As Integer = _currentSpan

        ' 'Load nhIp thEm tHAnh CAn dẢm 
        lblCurrentSpan.Text = idx.ToString()                             ' So thu tu nhip can hien thi
        txtSPAN_Quantity.Text = molSYS_VAR.Span_Num.ToString()           ' So luong nhip hien tai

        txtSPAN_L.Text = molSYS_VAR.Span_List(idx).A_Lenght.ToString()   ' Nhap kich thuoc L(Lenght)
        txtSPAN_B.Text = molSYS_VAR.Span_List(idx).B_Section.A_B.ToString()   ' Nhap kich thuoc b(SECTION.B)
        txtSPAN_H.Text = molSYS_VAR.Span_List(idx).B_Section.B_H.ToString()   ' Nhap kich thuoc h(SECTION.H) 
        ' Every display of a span overwrites the stored Dx with half of B, so a Dx typed earlier
        ' for this span does not survive switching spans or tabs. Example: B = 220 gives Dx = 110.
        Dim dxVal As Decimal = molSYS_VAR.Span_List(idx).B_Section.A_B / 2D   ' Tinh toan mac dinh Kich thuoc dx(SECTION.Dx) = 0.5*Kich thuoc B
        molSYS_VAR.Span_List(idx).B_Section.C_Dx = dxVal
        txtSPAN_Dx.Text = dxVal.ToString()

        ' 'Load Bar Capacity 
        Dim bcIdx As Integer = Math.Max(0, Math.Min(molSYS_VAR.Span_List(idx).E_BarCapacity_ID - 1, _barCapText.Length - 1))
        cboSPAN_BarCapacity.SelectedIndex = bcIdx   ' Se cho ra gia tri Bar_Capacity_ID tren tung nhip

        ' 'Load Slab thi khai norlazo cac bien theo nhap tren thanh can ben trai phai
        ' A slab side with no thickness yet has never been set, so it takes the default (on, 100).
        If molSYS_VAR.Span_List(idx).C_Slab.A_Left.B_Hf = 0 Then
            molSYS_VAR.Span_List(idx).C_Slab.A_Left.A_Enable = True ' Default Set slab= True
            molSYS_VAR.Span_List(idx).C_Slab.A_Left.B_Hf = 100D ' Neu gia tri ban dau tren file excel chua khai norlazo bang 0
        End If
        If molSYS_VAR.Span_List(idx).C_Slab.B_Right.B_Hf = 0 Then
            molSYS_VAR.Span_List(idx).C_Slab.B_Right.A_Enable = True ' Default Set slab= True
            molSYS_VAR.Span_List(idx).C_Slab.B_Right.B_Hf = 100D ' Neu gia tri ban dau tren file excel chua khai norlazo bang 0
        End If

        ' The index follows the stored flags: 0 none, 1 left, 2 right, 3 both; the guard is
        ' still on, so the slab handler does not run here.
        cboSLAB_Type.SelectedIndex = If(molSYS_VAR.Span_List(idx).C_Slab.A_Left.A_Enable, 1, 0) + If(molSYS_VAR.Span_List(idx).C_Slab.B_Right.A_Enable, 2, 0)

        txtSLAB_Hf1.Text = molSYS_VAR.Span_List(idx).C_Slab.A_Left.B_Hf.ToString()   ' Nhap gia tri ban sàn trái            
        txtSLAB_Cf1.Text = molSYS_VAR.Span_List(idx).C_Slab.A_Left.C_Cf.ToString() ' Nhap gia tri Do vuon sàn trái
        txtSLAB_Hf2.Text = molSYS_VAR.Span_List(idx).C_Slab.B_Right.B_Hf.ToString()    ' Nhap gia tri ban sàn phải
        txtSLAB_Cf2.Text = molSYS_VAR.Span_List(idx).C_Slab.B_Right.C_Cf.ToString()  ' Nhap gia tri Do vuon sàn phai

        _suppressEvents = False
    End Sub

    Private Sub txtSPAN_Quantity_TextChanged(ByVal sender As Object, ByVal e As TextChangedEventArgs)
        ' Tran expression when initialize the form
        If _suppressEvents OrElse molSYS_VAR.SYS_Load_File_Status Then Exit Sub
        Dim n As Integer = 1
        If Not Integer.TryParse(txtSPAN_Quantity.Text.Trim(), n) OrElse n < 1 Then Exit Sub
        ' An unchanged count exits before the reset below, so retyping the same number keeps all
        ' bar lists.
        If n = molSYS_VAR.Span_Num Then Exit Sub   ' Check nếu số nhip ko thay doi thi khong khoi tao lại cac bien 

        ' Any change in span count discards every main and additional bar on both faces, because
        ' their node references may no longer fit the new span layout.
        molSYS_VAR.Bar_Main_Bottom_Num = 0         ' Reset value số lượng thanh thep dam giua = 0 
        molSYS_VAR.Bar_Add_Bottom_Num = 0     ' Reset value số lượng thanh thep dam phu = 0 
        molSYS_VAR.Bar_Main_Top_Num = 0         ' Reset value số lượng thanh thep dam giua = 0 
        molSYS_VAR.Bar_Add_Top_Num = 0

        molSYS_VAR.Span_Num = n        ' <--- cập nhật số nhip 

        ' --- Lấy kích thước B / H / Dx của nhịp 1 làm giá trị chuẩn khi tạo nhịp mới---
        Dim secB As Decimal = If(molSYS_VAR.Span_List(1).B_Section.A_B > 0, molSYS_VAR.Span_List(1).B_Section.A_B, 220D)
        Dim secH As Decimal = If(molSYS_VAR.Span_List(1).B_Section.B_H > 0, molSYS_VAR.Span_List(1).B_Section.B_H, 400D)

        For i As Integer = 1 To molSYS_VAR.Span_Num
            If molSYS_VAR.Span_List(i).A_Lenght = 0 Then molSYS_VAR.Span_List(i).A_Lenght = 3900D
            If molSYS_VAR.Span_List(i).B_Section.A_B = 0 Then molSYS_VAR.Span_List(i).B_Section.A_B = secB
            If molSYS_VAR.Span_List(i).B_Section.B_H = 0 Then molSYS_VAR.Span_List(i).B_Section.B_H = secH
            If molSYS_VAR.Span_List(i).B_Section.C_Dx = 0 Then molSYS_VAR.Span_List(i).B_Section.C_Dx = secB / 2D
            ' Like length and section, the slab settings and the bar capacity ID take defaults
            ' only where still unset (slab thickness 0, capacity ID 0), so existing spans keep them.
            If molSYS_VAR.Span_List(i).C_Slab.A_Left.B_Hf = 0 Then
                molSYS_VAR.Span_List(i).C_Slab.A_Left.A_Enable = True 'Mac dinh Sàn = True
                molSYS_VAR.Span_List(i).C_Slab.A_Left.B_Hf = 100D  ' Mac dinh chieu dai sàn = 100
            End If
            If molSYS_VAR.Span_List(i).C_Slab.B_Right.B_Hf = 0 Then
                molSYS_VAR.Span_List(i).C_Slab.B_Right.A_Enable = True  'Mac dinh Sàn = True
                molSYS_VAR.Span_List(i).C_Slab.B_Right.B_Hf = 100D   ' Mac dinh chieu dai sàn = 100
            End If
            If molSYS_VAR.Span_List(i).E_BarCapacity_ID = 0 Then molSYS_VAR.Span_List(i).E_BarCapacity_ID = 1       ' Set ID mac dinh là 1 (Tuong ung la bo tri 3 thanh)
            ' Stirrup defaults are applied only where no diameter is set yet, so stirrups on
            ' existing spans are kept.
            If molSYS_VAR.Stirrup_List(i).B_Fi = 0 Then          ' Kiem tra gia tri DK da chon chua nếu chua có thi nap mac dinh
                molSYS_VAR.Stirrup_List(i).B_Fi = _cfgStirrupFi    ' Default stirrup diameter
                molSYS_VAR.Stirrup_List(i).C_Distr_Type = 2        ' Type = 2
                molSYS_VAR.Stirrup_List(i).D_A1 = 150D
                molSYS_VAR.Stirrup_List(i).E_A2 = 200D
                molSYS_VAR.Stirrup_List(i).F_Type_ID = 5           ' Set ID mac dinh là 5 ( dai don )
            End If
        Next
        ' Supports run from 0 to Span_Num, one more than the spans; only supports with no type yet
        ' receive the column default.
        For i As Integer = 0 To molSYS_VAR.Span_Num
            If molSYS_VAR.Support_List(i).A_Type = 0 Then       ' Kiem tra co khai norlazo kieu goi ten nhip chưa
                molSYS_VAR.Support_List(i).A_Type = 1           ' Mặc định là kiểu Cột - gối tựa cho dầm 
                molSYS_VAR.Support_List(i).B_Section.A_B = secB ' tao GT ban dau khi khai norlazo goi mac dinh = B cua nhip 1
                molSYS_VAR.Support_List(i).B_Section.C_Dx = secB / 2D ' <-~~ day co ve la khong can khai norlazo vi se duoc tinh lai trong ham tính toán
                molSYS_VAR.Support_List(i).B_Section.B_H = 300D    ' tao Gt ban dau khi khai norlazo goi mac dinh = 300
                molSYS_VAR.Support_List(i).C_Axis_Label.B_Enable = True
            End If
        Next

        ' Tranh crash khi giam bien Span_Num ma form van giu _currentSpan cu
        If _currentSpan > molSYS_VAR.Span_Num Then _currentSpan = molSYS_VAR.Span_Num
        Return_Span_Info()
        Draw_Model_Canvas()
    End Sub

    Private Sub txtSPAN_L_TextChanged(ByVal sender As Object, ByVal e As TextChangedEventArgs)
        If _suppressEvents OrElse molSYS_VAR.SYS_Load_File_Status Then Exit Sub
        Dim v As Decimal
        If Decimal.TryParse(txtSPAN_L.Text.Trim(), v) Then
            molSYS_VAR.Span_List(_currentSpan).A_Lenght = v
            Draw_Model_Canvas()
        End If
    End Sub

    Private Sub txtSPAN_B_TextChanged(ByVal sender As Object, ByVal e As TextChangedEventArgs)
        If _suppressEvents OrElse molSYS_VAR.SYS_Load_File_Status Then Exit Sub
        Dim v As Decimal
        If Decimal.TryParse(txtSPAN_B.Text.Trim(), v) Then
            molSYS_VAR.Span_List(_currentSpan).B_Section.A_B = v
            molSYS_VAR.Span_List(_currentSpan).B_Section.C_Dx = v / 2D
            ' The guard stops the Dx handler from running on this programmatic text; the stored Dx
            ' is already set to the same value. Example: B = 250 gives Dx = 125.
            _suppressEvents = True : txtSPAN_Dx.Text = (v / 2D).ToString() : _suppressEvents = False
            Draw_Model_Canvas()
        End If
    End Sub

    Private Sub txtSPAN_H_TextChanged(ByVal sender As Object, ByVal e As TextChangedEventArgs)
        If _suppressEvents OrElse molSYS_VAR.SYS_Load_File_Status Then Exit Sub
        Dim v As Decimal
        If Decimal.TryParse(txtSPAN_H.Text.Trim(), v) Then
            molSYS_VAR.Span_List(_currentSpan).B_Section.B_H = v
            Draw_Model_Canvas()
        End If
    End Sub

    Private Sub txtSPAN_Dx_TextChanged(ByVal sender As Object, ByVal e As TextChangedEventArgs)
        If _suppressEvents OrElse molSYS_VAR.SYS_Load_File_Status Then Exit Sub
        Dim v As Decimal
        ' Dx is stored without a redraw, and Return_Span_Info replaces it with half of B the next
        ' time this span is shown.
        If Decimal.TryParse(txtSPAN_Dx.Text.Trim(), v) Then
            molSYS_VAR.Span_List(_currentSpan).B_Section.C_Dx = v
        End If
    End Sub

    Private Sub cboSPAN_BarCapacity_SelectedIndexChanged(ByVal sender As Object, ByVal e As SelectionChangedEventArgs)
        If _suppressEvents OrElse molSYS_VAR.SYS_Load_File_Status Then Exit Sub
        If cboSPAN_BarCapacity.SelectedIndex < 0 Then Exit Sub
        ' This stores the 1-based capacity ID, from 1 to 9.
        molSYS_VAR.Span_List(_currentSpan).E_BarCapacity_ID = cboSPAN_BarCapacity.SelectedIndex + 1

        ' Recalculate QTY combo lists
        ReList_MBB_Quantity_Only()
    End Sub

    Private Sub butSPAN_ApplyToAfter_Click(ByVal sender As Object, ByVal e As RoutedEventArgs)
        Dim src As Integer = _currentSpan
        ' The range starts at the current span itself, so the first pass copies the span onto
        ' itself. Slabs, stirrups and supports are not copied.
        For i As Integer = src To molSYS_VAR.Span_Num
            molSYS_VAR.Span_List(i).A_Lenght = molSYS_VAR.Span_List(src).A_Lenght
            molSYS_VAR.Span_List(i).B_Section.A_B = molSYS_VAR.Span_List(src).B_Section.A_B
            molSYS_VAR.Span_List(i).B_Section.B_H = molSYS_VAR.Span_List(src).B_Section.B_H
            molSYS_VAR.Span_List(i).B_Section.C_Dx = molSYS_VAR.Span_List(src).B_Section.C_Dx
            molSYS_VAR.Span_List(i).E_BarCapacity_ID = molSYS_VAR.Span_List(src).E_BarCapacity_ID
        Next
        Draw_Model_Canvas()
    End Sub

    Private Sub butSPAN_ApplyToAll_Click(ByVal sender As Object, ByVal e As RoutedEventArgs)
        Dim src As Integer = _currentSpan
        For i As Integer = 1 To molSYS_VAR.Span_Num
            molSYS_VAR.Span_List(i).A_Lenght = molSYS_VAR.Span_List(src).A_Lenght
            molSYS_VAR.Span_List(i).B_Section.A_B = molSYS_VAR.Span_List(src).B_Section.A_B
            molSYS_VAR.Span_List(i).B_Section.B_H = molSYS_VAR.Span_List(src).B_Section.B_H
            molSYS_VAR.Span_List(i).B_Section.C_Dx = molSYS_VAR.Span_List(src).B_Section.C_Dx
            molSYS_VAR.Span_List(i).E_BarCapacity_ID = molSYS_VAR.Span_List(src).E_BarCapacity_ID
        Next
        Draw_Model_Canvas()
    End Sub

    ' =========================================================================
    ' SECTION E3 — SLAB TYPE EVENTS
    ' =========================================================================

    Private Sub cboSLAB_Type_SelectedIndexChanged(ByVal sender As Object, ByVal e As SelectionChangedEventArgs)
        If _suppressEvents OrElse molSYS_VAR.SYS_Load_File_Status Then Exit Sub
        If cboSLAB_Type.SelectedIndex < 0 Then Exit Sub
        Dim sel As Integer = cboSLAB_Type.SelectedIndex
        ' The slab options are 0 none, 1 left, 2 right and 3 both. Thickness and overhang are kept
        ' when a side is disabled.
        molSYS_VAR.Span_List(_currentSpan).C_Slab.A_Left.A_Enable = (sel = 1 OrElse sel = 3)
        molSYS_VAR.Span_List(_currentSpan).C_Slab.B_Right.A_Enable = (sel = 2 OrElse sel = 3)
    End Sub

    Private Sub txtSLAB_Hf1_TextChanged(ByVal sender As Object, ByVal e As TextChangedEventArgs)
        If _suppressEvents OrElse molSYS_VAR.SYS_Load_File_Status Then Exit Sub
        Dim v As Decimal
        ' Text that does not parse is ignored, so the stored value stays at the last valid entry;
        ' slab edits do not redraw the canvas.
        If Decimal.TryParse(txtSLAB_Hf1.Text.Trim(), v) Then molSYS_VAR.Span_List(_currentSpan).C_Slab.A_Left.B_Hf = v
    End Sub

    Private Sub txtSLAB_Cf1_TextChanged(ByVal sender As Object, ByVal e As TextChangedEventArgs)
        If _suppressEvents OrElse molSYS_VAR.SYS_Load_File_Status Then Exit Sub
        Dim v As Decimal
        If Decimal.TryParse(txtSLAB_Cf1.Text.Trim(), v) Then molSYS_VAR.Span_List(_currentSpan).C_Slab.A_Left.C_Cf = v
    End Sub

    Private Sub txtSLAB_Hf2_TextChanged(ByVal sender As Object, ByVal e As TextChangedEventArgs)
        If _suppressEvents OrElse molSYS_VAR.SYS_Load_File_Status Then Exit Sub
        Dim v As Decimal
        If Decimal.TryParse(txtSLAB_Hf2.Text.Trim(), v) Then molSYS_VAR.Span_List(_currentSpan).C_Slab.B_Right.B_Hf = v
    End Sub

    Private Sub txtSLAB_Cf2_TextChanged(ByVal sender As Object, ByVal e As TextChangedEventArgs)
        If _suppressEvents OrElse molSYS_VAR.SYS_Load_File_Status Then Exit Sub
        Dim v As Decimal
        If Decimal.TryParse(txtSLAB_Cf2.Text.Trim(), v) Then molSYS_VAR.Span_List(_currentSpan).C_Slab.B_Right.C_Cf = v
    End Sub

End Class
End Namespace

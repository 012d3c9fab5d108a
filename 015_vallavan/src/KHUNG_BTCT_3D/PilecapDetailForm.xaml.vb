' Edits one pile cap's design in a WPF window that runs alongside a CAD session. LoadData fills
' every control from a PilecapDesignData, GetData reads the controls back into a new one, and
' btnLuu hands that to the owning KHUNG_BTCT_3D_WPF form under the key given to LoadData. Column
' types live in the _columns list and are edited through the list box and one shared set of column
' fields. Pile positions live in a List(Of PileRow) bound to the grid. Edits redraw a scaled plan
' on cvModel, and _suppressDraw keeps a bulk load from redrawing once per field. Pick buttons hide
' the window, read points from the drawing with Get_Point2, turn them into sizes or offsets from
' the cap centre, and show the window again.
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.Geometry

Imports System.Environment
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Input
Imports System.Windows.Media
Imports System.Windows.Shapes
Imports vallavan.KHUNG_BTCT_3D

Imports sxcad.molDRAW_ORG2
Imports sxcad.molSYS_VAR2

Namespace KHUNG_BTCT_3D
Partial Public Class PilecapDetailForm

    ''' <summary>
    ''' Owning form; btnLuu passes the collected design to its SaveFoundationDesign under
    ''' _currentColKey.
    ''' </summary>
    Private _khungForm As KHUNG_BTCT_3D_WPF
    ''' <summary>
    ''' Stays empty until LoadData runs, and btnLuu does nothing while it is empty, so a form that
    ''' was never loaded cannot save.
    ''' </summary>
    Private _currentColKey As String = ""
    Private _currentDispName As String = ""
    ''' <summary>
    ''' LoadColumnToFields saves and restores this flag instead of clearing it, so when it runs
    ''' inside LoadData the flag stays True until LoadData itself clears it.
    ''' </summary>
    Private _suppressDraw As Boolean = False   ' tránh vẽ lặp trong khi load

    ' Danh sách cột
    Private _columns As List(Of ColumnData) = New List(Of ColumnData)

    ' Bảng đường kính thép
    Private Shared ReadOnly _rebarSizes() As String =
        {"6", "8", "10", "12", "14", "16", "18", "20", "22", "25", "28", "32"}

    ' ═══════════════════════════════════════════════════════
    '  KHỞI TẠO
    ' ═══════════════════════════════════════════════════════
    Public Sub New(khungForm As KHUNG_BTCT_3D_WPF)
        InitializeComponent()
        ' The owner is stored before the combos are filled. InitComboBoxes selects the first
        ' column, which fires lstColumns_SelectionChanged and DrawModel before the pile grid has a
        ' source. DrawModel returns at once there because cvModel has not been laid out yet.
        _khungForm = khungForm
        InitComboBoxes()
        InitPileGrid()
    End Sub

    ''' <summary>
    ''' Fills every rebar combo from the same diameter table, then sets each combo's own default.
    ''' Selecting by string works because the items are the strings of _rebarSizes.
    ''' </summary>
    Private Sub InitComboBoxes()
        For Each cbo In {cboFxb, cboFyb, cboFxt, cboFyt, cboFm, cboFt,
                     cboColF1, cboColF2, cboColF3}
            cbo.Items.Clear()
            For Each s In _rebarSizes : cbo.Items.Add(s) : Next
            cbo.SelectedItem = "10"
        Next
        cboColF1.SelectedItem = "22"
        cboColF2.SelectedItem = "22"
        cboColF3.SelectedItem = "6"
        cboFxb.SelectedItem = "10"
        cboFyb.SelectedItem = "10"
        cboFxt.SelectedItem = "14"
        cboFyt.SelectedItem = "14"
        cboFm.SelectedItem = "12"
        cboFt.SelectedItem = "10"

        ' Khởi tạo danh sách cột mặc định với 1 cột trống
        _columns.Clear()
        ' One ColumnData with its own defaults is added so the list box starts with a column to
        ' select and edit.
        _columns.Add(New ColumnData())
        RefreshColList()
        ' Setting SelectedIndex raises SelectionChanged, which copies this column into the column
        ' fields.
        lstColumns.SelectedIndex = 0
    End Sub

    ''' <summary>
    ''' Default layout is four piles at (±300, ±300) around the cap centre, the same set
    ''' btnLamMoiCoc restores.
    ''' </summary>
    Private Sub InitPileGrid()
        Dim defPiles = New List(Of PileRow) From {
            New PileRow() With {.Stt = 1, .X = -300, .Y = -300},
            New PileRow() With {.Stt = 2, .X = -300, .Y = 300},
            New PileRow() With {.Stt = 3, .X = 300, .Y = -300},
            New PileRow() With {.Stt = 4, .X = 300, .Y = 300}
        }
        ' A plain List(Of PileRow) raises no change notifications, so every later change to the
        ' pile set re-assigns ItemsSource, clearing it first, to make the grid re-read the rows.
        dgPiles.ItemsSource = defPiles
    End Sub

    Private Sub Window_Loaded(sender As Object, e As RoutedEventArgs)
        ' First full pass of visibility, labels, thumbnails and model drawing once the window is
        ' loaded.
        UpdateShapeVisibility()
    End Sub

    Private Sub Window_IsVisibleChanged(sender As Object, e As DependencyPropertyChangedEventArgs)
        ' The pick buttons hide and re-show the window, so redrawing when it becomes visible picks
        ' up the values they wrote.
        If IsVisible Then UpdateShapeVisibility()
    End Sub

    Private Sub cvModel_SizeChanged(sender As Object, e As SizeChangedEventArgs)
        ' DrawModel scales to the canvas's actual size and draws nothing below 30 px, so this
        ' resize event is what produces the first real drawing after layout.
        DrawModel()
    End Sub

    ' ═══════════════════════════════════════════════════════
    '  LOAD / GET DATA
    ' ═══════════════════════════════════════════════════════
    Public Sub LoadData(colKey As String, displayName As String, fd As PilecapDesignData)
        ' Drawing stays suppressed for the whole load and is cleared only near the end, so
        ' UpdateShapeVisibility draws once with every field already set.
        _suppressDraw = True
        _currentColKey = colKey
        _currentDispName = displayName

        ' Header
        lblMongName.Text = displayName
        lblColKey.Text = colKey
        lblMongNameTab.Text = displayName

        ' ─── Điều chỉnh chung ───
        txtH.Text = fd.H.ToString()
        txtLx.Text = fd.Lx.ToString()
        txtLy.Text = fd.Ly.ToString()
        txtEl.Text = fd.El.ToString()
        txtSlck.Text = fd.SlckDaiMong.ToString()
        txtHCoCot.Text = fd.HCoCot.ToString()
        txtLx1.Text = fd.Lx1.ToString()
        txtLy1.Text = fd.Ly1.ToString()
        txtCaoDoNen.Text = fd.TCaoDoNen.ToString()
        txtCaoDoTN.Text = fd.TCaoDoTN.ToString()

        ' ─── Hình dạng ───
        rdoSoCanh4.IsChecked = (fd.SoCanh = 1)
        ' SoCanh values 1, 2 and 3 check the three shape radios. Any other value leaves all three
        ' unchecked, and GetData then reads the shape back as 1.
        rdoSoCanh5.IsChecked = (fd.SoCanh = 2)
        rdoSoCanh6.IsChecked = (fd.SoCanh = 3)
        ' The corner radio is chosen from PhuongVe alone; values outside 1 to 4 fall back to the
        ' first radio.
        SetPhuongVe(fd.SoCanh, fd.PhuongVe)

        ' ─── Giằng đài ───
        chkBeamUp.IsChecked = fd.IsHaveBeamUp
        chkBeamDown.IsChecked = fd.IsHaveBeamDown
        chkBeamLeft.IsChecked = fd.IsHaveBeamLeft
        chkBeamRight.IsChecked = fd.IsHaveBeamRight
        txtBeamBu.Text = fd.BeamBu.ToString()
        txtBeamHu.Text = fd.BeamHu.ToString()
        txtBeamXu.Text = fd.BeamXu.ToString()
        txtBeamBd.Text = fd.BeamBd.ToString()
        txtBeamHd.Text = fd.BeamHd.ToString()
        txtBeamXd.Text = fd.BeamXd.ToString()
        txtBeamBl.Text = fd.BeamBl.ToString()
        txtBeamHl.Text = fd.BeamHl.ToString()
        txtBeamXl.Text = fd.BeamXl.ToString()
        txtBeamBr.Text = fd.BeamBr.ToString()
        txtBeamHr.Text = fd.BeamHr.ToString()
        txtBeamXr.Text = fd.BeamXr.ToString()

        ' ─── Cọc ───
        cboPileShape.SelectedIndex = If(fd.PileShape = 2, 1, 0)
        txtPileSize.Text = fd.PileSize.ToString()
        ' Replaces the grid source with new rows numbered from 1, in the order of fd.Piles.
        LoadPileGrid(fd.Piles)

        ' Load danh sách cột — tương thích với data cũ (chỉ có field đơn lẻ)
        _columns.Clear()
        ' Data that has a Columns list is used as is. Otherwise one column is rebuilt from the
        ' single Col* fields that GetData still writes, so both forms of saved data load.
        If fd.Columns IsNot Nothing AndAlso fd.Columns.Count > 0 Then
            _columns.AddRange(fd.Columns)
        Else
            ' Tương thích ngược: tạo 1 cột từ field đơn lẻ
            _columns.Add(New ColumnData() With {.Shape = fd.ColShape, .Cx = fd.ColCx, .Cy = fd.ColCy,
                .X = fd.ColX, .Y = fd.ColY, .Ncx = fd.ColNcx, .Ncy = fd.ColNcy,
                .IsSingle = fd.ColIsSingle, .F1 = fd.ColF1, .Sh1 = fd.ColSh1,
                .F2 = fd.ColF2, .Sh2 = fd.ColSh2, .F3 = fd.ColF3, .A3 = fd.ColA3, .Sh3 = fd.ColSh3})
        End If
        RefreshColList()
        ' RefreshColList leaves no column selected, so this selection is what fills the column
        ' fields with the first loaded column.
        If _columns.Count > 0 Then lstColumns.SelectedIndex = 0

        ' ─── Đáy đài ───
        SelectCbo(cboFxb, fd.Fxb) : txtAxb.Text = fd.Axb.ToString()
        ' SelectCbo leaves a combo on its previous item when the saved diameter is not in
        ' _rebarSizes. For example, a saved 9 keeps whatever InitComboBoxes or the last load
        ' selected.
        SelectCbo(cboFyb, fd.Fyb) : txtAyb.Text = fd.Ayb.ToString()
        txtBendLength.Text = fd.BendLength.ToString()

        ' ─── Thép thêm ───
        chkHaveTopBar.IsChecked = fd.IsHaveTopBar
        chkHaveMidBar.IsChecked = fd.IsHaveMidBar
        chkHaveTypicalBar.IsChecked = fd.IsHaveTypicalBar
        chkHaveBasementFloor.IsChecked = fd.IsHaveBasementFloor
        SelectCbo(cboFxt, fd.Fxt) : txtAxt.Text = fd.Axt.ToString()
        SelectCbo(cboFyt, fd.Fyt) : txtAyt.Text = fd.Ayt.ToString()
        SelectCbo(cboFm, fd.Fm) : txtAm.Text = fd.Am.ToString()
        SelectCbo(cboFt, fd.Ft) : txtAt.Text = fd.At.ToString()
        txtBasementFloorThick.Text = fd.BasementFloorThick.ToString()
        ' Đồng bộ trạng thái Enabled của các GroupBox con theo checkbox
        SyncGroupBoxEnabled()

        ' ─── Tùy chỉnh đặt thép ───
        rdoPhuongX.IsChecked = (fd.PhuongChinh = 1)
        ' PhuongChinh 1 checks X and 2 checks Y. Any other value leaves both unchecked, and
        ' GetData then returns 2.
        rdoPhuongY.IsChecked = (fd.PhuongChinh = 2)
        rdoLapAtBottom.IsChecked = fd.IsLapAtBottom
        rdoLapAtMid.IsChecked = Not fd.IsLapAtBottom
        txtLapLength.Text = fd.LapLength.ToString()
        txtHt.Text = fd.Ht.ToString()

        ' The flag is cleared before UpdateShapeVisibility, which returns at once while it is set.
        ' That call then applies visibility, labels, thumbnails and the model drawing in one pass.
        _suppressDraw = False
        UpdateShapeVisibility()
    End Sub

    ''' <summary>
    ''' Builds a new PilecapDesignData purely from the controls, so bad text never throws. Integer
    ''' fields fall back to the default written beside each cIntSafe call; for example, an empty Lx
    ''' gives 2000.
    ''' </summary>
    Public Function GetData() As PilecapDesignData
        Dim d As New PilecapDesignData
        d.H = cIntSafe(txtH.Text, 800)
        d.Lx = cIntSafe(txtLx.Text, 2000)
        d.Ly = cIntSafe(txtLy.Text, 1800)
        Dim tmp As Decimal
        ' Decimal.TryParse sets tmp to 0 when the text does not parse, so a bad elevation is
        ' stored as 0 rather than as a default. The same tmp is reused for both levels below.
        Decimal.TryParse(txtEl.Text, tmp) : d.El = tmp
        d.SlckDaiMong = cIntSafe(txtSlck.Text, 1)
        d.HCoCot = cIntSafe(txtHCoCot.Text, 1500)
        d.Lx1 = cIntSafe(txtLx1.Text, 500)
        d.Ly1 = cIntSafe(txtLy1.Text, 400)

        Decimal.TryParse(txtCaoDoNen.Text, tmp) : d.TCaoDoNen = tmp
        Decimal.TryParse(txtCaoDoTN.Text, tmp) : d.TCaoDoTN = tmp

        ' The five-sided radio gives 2, the six-sided radio gives 3, and anything else gives 1,
        ' matching the values LoadData maps back.
        d.SoCanh = If(rdoSoCanh5.IsChecked = True, 2,
                If(rdoSoCanh6.IsChecked = True, 3, 1))
        d.PhuongVe = GetPhuongVe(d.SoCanh)

        ' An indeterminate (Nothing) beam checkbox counts as True here. The four extra-bar flags
        ' below count Nothing as False instead.
        d.IsHaveBeamUp = If(chkBeamUp.IsChecked, True)
        d.IsHaveBeamDown = If(chkBeamDown.IsChecked, True)
        d.IsHaveBeamLeft = If(chkBeamLeft.IsChecked, True)
        d.IsHaveBeamRight = If(chkBeamRight.IsChecked, True)
        d.BeamBu = cIntSafe(txtBeamBu.Text, 220)
        d.BeamHu = cIntSafe(txtBeamHu.Text, 500)
        d.BeamXu = cIntSafe(txtBeamXu.Text, 0)
        d.BeamBd = cIntSafe(txtBeamBd.Text, 220)
        d.BeamHd = cIntSafe(txtBeamHd.Text, 500)
        d.BeamXd = cIntSafe(txtBeamXd.Text, 0)
        d.BeamBl = cIntSafe(txtBeamBl.Text, 220)
        d.BeamHl = cIntSafe(txtBeamHl.Text, 500)
        d.BeamXl = cIntSafe(txtBeamXl.Text, 0)
        d.BeamBr = cIntSafe(txtBeamBr.Text, 220)
        d.BeamHr = cIntSafe(txtBeamHr.Text, 550)
        d.BeamXr = cIntSafe(txtBeamXr.Text, 0)

        ' Combo index 1 is stored as PileShape 2 and every other index as 1, mirroring LoadData.
        d.PileShape = If(cboPileShape.SelectedIndex = 1, 2, 1)
        d.PileSize = cIntSafe(txtPileSize.Text, 200)
        d.Piles = GetPileRows()

        ' Lưu danh sách cột (đa loại + đa vị trí)
        d.Columns = New List(Of ColumnData)(_columns)

        ' Tương thích ngược: ghi cột đầu tiên ra field đơn lẻ
        If _columns.Count > 0 Then
            ' d.Columns is a new List holding the same items, so adding or removing columns in the
            ' form later does not change the returned list. The first column is also mirrored into
            ' the single Col* fields, which is what LoadData's fallback reads.
            Dim c0 = _columns(0)
            d.ColShape = c0.Shape : d.ColCx = c0.Cx : d.ColCy = c0.Cy
            d.ColX = c0.X : d.ColY = c0.Y : d.ColNcx = c0.Ncx : d.ColNcy = c0.Ncy
            d.ColIsSingle = c0.IsSingle
            d.ColF1 = c0.F1 : d.ColSh1 = c0.Sh1
            d.ColF2 = c0.F2 : d.ColSh2 = c0.Sh2
            d.ColF3 = c0.F3 : d.ColA3 = c0.A3 : d.ColSh3 = c0.Sh3
        End If

        d.Fxb = CboVal(cboFxb, 10) : d.Axb = cIntSafe(txtAxb.Text, 150)
        d.Fyb = CboVal(cboFyb, 10) : d.Ayb = cIntSafe(txtAyb.Text, 200)
        d.BendLength = cIntSafe(txtBendLength.Text, 200)

        ' Nothing counts as False for these four flags, the same rule SyncGroupBoxEnabled uses to
        ' enable their group boxes.
        d.IsHaveTopBar = If(chkHaveTopBar.IsChecked, False)
        d.IsHaveMidBar = If(chkHaveMidBar.IsChecked, False)
        d.IsHaveTypicalBar = If(chkHaveTypicalBar.IsChecked, False)
        d.IsHaveBasementFloor = If(chkHaveBasementFloor.IsChecked, False)

        d.Fxt = CboVal(cboFxt, 14) : d.Axt = cIntSafe(txtAxt.Text, 150)
        d.Fyt = CboVal(cboFyt, 14) : d.Ayt = cIntSafe(txtAyt.Text, 200)
        d.Fm = CboVal(cboFm, 12) : d.Am = cIntSafe(txtAm.Text, 400)
        d.Ft = CboVal(cboFt, 10) : d.At = cIntSafe(txtAt.Text, 800)
        d.BasementFloorThick = cIntSafe(txtBasementFloorThick.Text, 400)

        ' Only an explicit X check gives 1; an unchecked or indeterminate X radio gives 2.
        d.PhuongChinh = If(rdoPhuongX.IsChecked = True, 1, 2)
        ' An indeterminate bottom-lap radio counts as True here.
        d.IsLapAtBottom = If(rdoLapAtBottom.IsChecked, True)
        d.LapLength = cIntSafe(txtLapLength.Text, 30)
        d.Ht = cIntSafe(txtHt.Text, 4200)

        Return d
    End Function

    ' ═══════════════════════════════════════════════════════
    '  HÌNH DẠNG ĐÀI
    ' ═══════════════════════════════════════════════════════
    Private Sub UpdateShapeVisibility()
        ' Runs on load, on show and whenever a shape radio is checked. It returns while loading,
        ' so the work happens once at the end of LoadData.
        If _suppressDraw Then Return
        ' Shape radios can raise Checked while the XAML is still being built, before these named
        ' elements are assigned; this guard returns in that case.
        If grpPhuongDai Is Nothing OrElse grpDoAnVat Is Nothing Then Return
        ' The direction group is shown, and the chamfer inputs enabled, only for the five- and
        ' six-sided shapes.
        Dim multiCanh As Boolean = CBool(rdoSoCanh5.IsChecked OrElse rdoSoCanh6.IsChecked)
        grpPhuongDai.Visibility = If(multiCanh, Visibility.Visible, Visibility.Collapsed)
        grpDoAnVat.IsEnabled = multiCanh
        UpdatePhuongLabels()
        DrawThumbnails()
        DrawModel()
    End Sub

    Private Sub UpdatePhuongLabels()
        ' Five sides cut one corner, so the four directions name corners; six sides cut two, so
        ' they name sides. For the rectangle the labels keep their last text, since the group is
        ' hidden.
        If rdoSoCanh5.IsChecked = True Then
            lblPhuong1.Text = "Trên-Trái" : lblPhuong2.Text = "Trên-Phải"
            lblPhuong3.Text = "Dưới-Trái" : lblPhuong4.Text = "Dưới-Phải"
        ElseIf rdoSoCanh6.IsChecked = True Then
            lblPhuong1.Text = "Trên" : lblPhuong2.Text = "Dưới"
            lblPhuong3.Text = "Trái" : lblPhuong4.Text = "Phải"
        End If
    End Sub

    Private Sub SetPhuongVe(soCanh As Integer, pv As Integer)
        ' soCanh is not consulted here. The same four radios serve both chamfered shapes, and only
        ' their meaning, set by UpdatePhuongLabels, changes.
        Select Case pv
            Case 1 : rdoPhuong1.IsChecked = True
            Case 2 : rdoPhuong2.IsChecked = True
            Case 3 : rdoPhuong3.IsChecked = True
            Case 4 : rdoPhuong4.IsChecked = True
            Case Else : rdoPhuong1.IsChecked = True
        End Select
    End Sub

    Private Function GetPhuongVe(soCanh As Integer) As Integer
        ' Returns the first checked radio among 2 to 4, otherwise 1, so having no radio checked
        ' reads as direction 1.
        If rdoPhuong2.IsChecked = True Then Return 2
        If rdoPhuong3.IsChecked = True Then Return 3
        If rdoPhuong4.IsChecked = True Then Return 4
        Return 1
    End Function

    ' ─── Vẽ thumbnails ───
    Private Sub DrawThumbnails()
        ' Each thumbnail shows the current shape chamfered in one of the four directions, in the
        ' same order as rdoPhuong1 to 4.
        Dim soCanh = If(rdoSoCanh5.IsChecked = True, 2,
                  If(rdoSoCanh6.IsChecked = True, 3, 1))
        DrawThumb(cvThumb1, soCanh, 1)
        DrawThumb(cvThumb2, soCanh, 2)
        DrawThumb(cvThumb3, soCanh, 3)
        DrawThumb(cvThumb4, soCanh, 4)
    End Sub

    Private Shared Sub DrawThumb(cv As Canvas, soCanh As Integer, phuongVe As Integer)
        ' Uses the canvas's set Width and Height rather than its laid-out size, so the thumbnails
        ' can be drawn before layout.
        cv.Children.Clear()
        Dim W = cv.Width, H = cv.Height
        ' Fixed pixel sizes are used: a 10 px margin, and each cut removes 20 px along the
        ' horizontal edge and 18 px down the vertical edge, whatever the real chamfer dimensions
        ' are.
        Dim m = 10.0, cut = 20.0, lt = 18.0
        Dim l = m, r = W - m, t = m, b = H - m
        Dim pts As PointCollection

        ' Five vertices: direction 1 cuts the top-left corner, 2 top-right, 3 bottom-left and
        ' anything else bottom-right. For example, direction 1 starts at (l+20, t) and closes at
        ' (l, t+18).
        If soCanh = 2 Then
            Select Case phuongVe
                Case 1 : pts = MkPts(l + cut, t, r, t, r, b, l, b, l, t + lt)
                Case 2 : pts = MkPts(l, t, r - cut, t, r, t + lt, r, b, l, b)
                Case 3 : pts = MkPts(l, t, r, t, r, b, l + cut, b, l, b - lt)
                Case Else : pts = MkPts(l, t, r, t, r, b - lt, r - cut, b, l, b)
            End Select
        ElseIf soCanh = 3 Then
            ' Six vertices: direction 1 cuts both top corners, 2 both bottom, 3 both left and
            ' anything else both right.
            Select Case phuongVe
                Case 1 : pts = MkPts(l + cut, t, r - cut, t, r, t + lt, r, b, l, b, l, t + lt)
                Case 2 : pts = MkPts(l, t, r, t, r, b - lt, r - cut, b, l + cut, b, l, b - lt)
                Case 3 : pts = MkPts(l + cut, t, r, t, r, b, l + cut, b, l, b - lt, l, t + lt)
                Case Else : pts = MkPts(l, t, r - cut, t, r, t + lt, r, b - lt, r - cut, b, l, b)
            End Select
        Else
            ' Shape 1, and any unknown value, is the plain rectangle.
            pts = MkPts(l, t, r, t, r, b, l, b)
        End If

        Dim poly As New Polygon With {.Points = pts}
        poly.Stroke = New SolidColorBrush(Color.FromRgb(&H5D, &HE5, &HA0))
        poly.StrokeThickness = 1.5
        poly.Fill = New SolidColorBrush(Color.FromArgb(20, &H5D, &HE5, &HA0))
        cv.Children.Add(poly)

        ' A 5 px dot is centred on the thumbnail.
        Dim dot As New Ellipse With {.Width = 5, .Height = 5, .Fill = New SolidColorBrush(Colors.Cyan)}
        Canvas.SetLeft(dot, W / 2 - 2.5) : Canvas.SetTop(dot, H / 2 - 2.5)
        cv.Children.Add(dot)
    End Sub

    Private Shared Function MkPts(ParamArray xy() As Double) As PointCollection
        Dim c As New PointCollection()
        ' Reads the arguments as x,y pairs and drops a trailing odd value; for example, five
        ' values give two points.
        For i = 0 To xy.Length - 2 Step 2 : c.Add(New Point(xy(i), xy(i + 1))) : Next
        Return c
    End Function

    ' ═══════════════════════════════════════════════════════
    '  MODEL VIEW — Vẽ mô hình đài cọc
    ' ═══════════════════════════════════════════════════════
    Friend Sub DrawModel()
        ' Redraws the whole plan from the current control values, not from saved data, so unsaved
        ' edits show. A missing canvas, or one under 30 px either way, draws nothing and keeps its
        ' old content.
        If cvModel Is Nothing OrElse cvModel.ActualWidth < 30 OrElse cvModel.ActualHeight < 30 Then Return
        cvModel.Children.Clear()

        ' Cap length along X and width along Y, in model units, with the same defaults as GetData.
        Dim L As Double = cIntSafe(txtLx.Text, 2000)
        Dim W As Double = cIntSafe(txtLy.Text, 1800)
        ' A zero or negative size stops here after the canvas has been cleared, so the canvas is
        ' left empty.
        If L <= 0 OrElse W <= 0 Then Return

        Dim soCanh = If(rdoSoCanh5.IsChecked = True, 2,
                    If(rdoSoCanh6.IsChecked = True, 3, 1))
        Dim phuong = GetPhuongVe(soCanh)
        ' Lct and Wct are the real chamfer legs along X and Y, which the thumbnails replace with
        ' fixed pixels.
        Dim Lct As Double = cIntSafe(txtLx1.Text, 500)
        Dim Wct As Double = cIntSafe(txtLy1.Text, 400)

        Dim cw = cvModel.ActualWidth, ch = cvModel.ActualHeight
        Dim pad = 55.0
        ' One scale for both axes keeps the plan undistorted and fits it inside a 55 px border. On
        ' a 500×400 canvas with Lx=2000 and Ly=1800, (500−110)/2000=0.195 and
        ' (400−110)/1800≈0.161, so sc≈0.161.
        Dim sc = Math.Min((cw - 2 * pad) / L, (ch - 2 * pad) / W)
        Dim ox = cw / 2, oy = ch / 2
        Dim toX As Func(Of Double, Double) = Function(x) ox + x * sc
        ' Model coordinates put the origin at the cap centre with Y upward, while screen Y grows
        ' downward, hence the minus. With the numbers above, y=900 maps to 200−145=55 px.
        Dim toY As Func(Of Double, Double) = Function(y) oy - y * sc

        ' hl and hr are the left and right edges, ht2 the bottom and ht3 the top, all as offsets
        ' from the centre.
        Dim hl = -L / 2, hr = L / 2, ht2 = -W / 2, ht3 = W / 2
        Dim pts As PointCollection

        If soCanh = 2 Then
            ' Same corner order as the thumbnails, but each cut is Lct along the horizontal edge
            ' and Wct along the vertical one. With Lx=2000, Ly=1800, Lx1=500 and Ly1=400,
            ' direction 1 starts the top edge at x=−1000+500=−500 and ends the left edge at
            ' y=900−400=500.
            Select Case phuong
                Case 1 : pts = MkPts(toX(hl + Lct), toY(ht3), toX(hr), toY(ht3), toX(hr), toY(ht2), toX(hl), toY(ht2), toX(hl), toY(ht3 - Wct))
                Case 2 : pts = MkPts(toX(hl), toY(ht3), toX(hr - Lct), toY(ht3), toX(hr), toY(ht3 - Wct), toX(hr), toY(ht2), toX(hl), toY(ht2))
                Case 3 : pts = MkPts(toX(hl), toY(ht3), toX(hr), toY(ht3), toX(hr), toY(ht2), toX(hl + Lct), toY(ht2), toX(hl), toY(ht2 + Wct))
                Case Else : pts = MkPts(toX(hl), toY(ht3), toX(hr), toY(ht3), toX(hr), toY(ht2 + Wct), toX(hr - Lct), toY(ht2), toX(hl), toY(ht2))
            End Select
        ElseIf soCanh = 3 Then
            ' Both corners on one side are cut: 1 top, 2 bottom, 3 left and anything else right,
            ' matching the six-sided labels.
            Select Case phuong
                Case 1 : pts = MkPts(toX(hl + Lct), toY(ht3), toX(hr - Lct), toY(ht3), toX(hr), toY(ht3 - Wct), toX(hr), toY(ht2), toX(hl), toY(ht2), toX(hl), toY(ht3 - Wct))
                Case 2 : pts = MkPts(toX(hl), toY(ht3), toX(hr), toY(ht3), toX(hr), toY(ht2 + Wct), toX(hr - Lct), toY(ht2), toX(hl + Lct), toY(ht2), toX(hl), toY(ht2 + Wct))
                Case 3 : pts = MkPts(toX(hl + Lct), toY(ht3), toX(hr), toY(ht3), toX(hr), toY(ht2), toX(hl + Lct), toY(ht2), toX(hl), toY(ht2 + Wct), toX(hl), toY(ht3 - Wct))
                Case Else : pts = MkPts(toX(hl), toY(ht3), toX(hr - Lct), toY(ht3), toX(hr), toY(ht3 - Wct), toX(hr), toY(ht2 + Wct), toX(hr - Lct), toY(ht2), toX(hl), toY(ht2))
            End Select
        Else
            pts = MkPts(toX(hl), toY(ht3), toX(hr), toY(ht3), toX(hr), toY(ht2), toX(hl), toY(ht2))
        End If

        Dim poly As New Polygon With {.Points = pts}
        poly.Stroke = New SolidColorBrush(Color.FromRgb(&H5D, &HE5, &HA0)) : poly.StrokeThickness = 2.0
        poly.Fill = New SolidColorBrush(Color.FromArgb(15, &H5D, &HE5, &HA0))
        cvModel.Children.Add(poly)

        ' Giằng đài
        Dim bBu = cIntSafe(txtBeamBu.Text, 220), bXu = cIntSafe(txtBeamXu.Text, 0)
        Dim bBd = cIntSafe(txtBeamBd.Text, 220), bXd = cIntSafe(txtBeamXd.Text, 0)
        Dim bBl = cIntSafe(txtBeamBl.Text, 220), bXl = cIntSafe(txtBeamXl.Text, 0)
        Dim bBr = cIntSafe(txtBeamBr.Text, 220), bXr = cIntSafe(txtBeamXr.Text, 0)

        ' Each checked beam is drawn as a bracket 16 px outside its cap edge, spanning its width
        ' around its offset from the centre. Top and bottom beams run along X, left and right
        ' beams along Y. An indeterminate checkbox draws nothing here.
        If chkBeamUp.IsChecked Then DrawBeamLine(toX(bXu - bBu / 2), toY(ht3), toX(bXu + bBu / 2), toY(ht3), True, -1)
        If chkBeamDown.IsChecked Then DrawBeamLine(toX(bXd - bBd / 2), toY(ht2), toX(bXd + bBd / 2), toY(ht2), True, 1)
        If chkBeamLeft.IsChecked Then DrawBeamLine(toX(hl), toY(bXl - bBl / 2), toX(hl), toY(bXl + bBl / 2), False, -1)
        If chkBeamRight.IsChecked Then DrawBeamLine(toX(hr), toY(bXr - bBr / 2), toX(hr), toY(bXr + bBr / 2), False, 1)

        ' Cọc
        Dim pileDiaReal = cIntSafe(txtPileSize.Text, 200) * sc
        ' Each pile is a square of side PileSize×sc centred on its grid X,Y. The same list GetData
        ' would save is read, so unsaved grid edits show.
        For Each pile In GetPileRows()
            Dim px = toX(pile.X), py = toY(pile.Y), pr = pileDiaReal / 2
            Dim pr_rect = New Rectangle With {.Width = pileDiaReal, .Height = pileDiaReal,
                .Stroke = New SolidColorBrush(Colors.Gray), .StrokeThickness = 1.5, .Fill = Brushes.Transparent}
            Canvas.SetLeft(pr_rect, px - pr) : Canvas.SetTop(pr_rect, py - pr)
            cvModel.Children.Add(pr_rect)
            ' The crosshair reaches 10% beyond the square on each side.
            AddModelLine(px - pr * 1.1, py, px + pr * 1.1, py, Colors.CornflowerBlue, 1)
            AddModelLine(px, py - pr * 1.1, px, py + pr * 1.1, Colors.CornflowerBlue, 1)
        Next

        ' Vẽ TẤT CẢ loại cột — cột đang chọn có viền vàng dày hơn
        Dim selColIdx As Integer = If(lstColumns IsNot Nothing, lstColumns.SelectedIndex, -1)
        ' Every column in _columns is drawn, not only the selected one. Each Cx×Cy rectangle is
        ' scaled and centred on its X,Y. The list box selection picks which column gets the
        ' thicker yellow outline, and an index of -1 highlights none.
        For ci As Integer = 0 To _columns.Count - 1
            Dim c = _columns(ci)
            Dim cx = c.Cx * sc, cy = c.Cy * sc
            Dim ccx = toX(c.X), ccy = toY(c.Y)
            Dim isSelected As Boolean = (ci = selColIdx)
            Dim colRect = New Rectangle With {.Width = cx, .Height = cy,
                .Stroke = If(isSelected, New SolidColorBrush(Colors.Yellow), New SolidColorBrush(Colors.Cyan)),
                .StrokeThickness = If(isSelected, 3, 2),
                .Fill = New SolidColorBrush(Color.FromArgb(30, 0, 200, 220))}
            Canvas.SetLeft(colRect, ccx - cx / 2) : Canvas.SetTop(colRect, ccy - cy / 2)
            cvModel.Children.Add(colRect)
        Next

        ' Dimension labels: Lx sits above the top edge at mid-width, and Ly just right of the
        ' right edge at mid-height.
        AddModelText($"Lx={cIntSafe(txtLx.Text, 2000)}", toX(0), toY(ht3) - 18)
        AddModelText($"Ly={cIntSafe(txtLy.Text, 1800)}", toX(hr) + 6, toY(0))
    End Sub

    Private Sub DrawBeamLine(x1 As Double, y1 As Double, x2 As Double, y2 As Double, isHorz As Boolean, dir As Integer)
        ' A dir of −1 pushes the bracket up or left on screen, and +1 down or right. Two short
        ' ticks join the cap edge to the offset line drawn between them.
        Dim od = dir * 16
        If isHorz Then
            AddModelLine(x1, y1, x1, y1 + od, Colors.LightGreen, 1)
            AddModelLine(x2, y1, x2, y1 + od, Colors.LightGreen, 1)
            AddModelLine(x1, y1 + od, x2, y1 + od, Colors.Salmon, 1.5)
        Else
            AddModelLine(x1, y1, x1 + od, y1, Colors.LightGreen, 1)
            AddModelLine(x1, y2, x1 + od, y2, Colors.LightGreen, 1)
            AddModelLine(x1 + od, y1, x1 + od, y2, Colors.Salmon, 1.5)
        End If
    End Sub

    Private Sub AddModelLine(x1 As Double, y1 As Double, x2 As Double, y2 As Double, clr As Color, thick As Double)
        ' Lines go straight into cvModel, so they are removed with everything else when DrawModel
        ' clears the canvas.
        Dim ln As New Line With {.X1 = x1, .Y1 = y1, .X2 = x2, .Y2 = y2,
            .Stroke = New SolidColorBrush(clr), .StrokeThickness = thick}
        cvModel.Children.Add(ln)
    End Sub

    Private Sub AddModelText(txt As String, x As Double, y As Double)
        Dim tb As New TextBlock With {.Text = txt, .Foreground = New SolidColorBrush(Color.FromRgb(&H8C, &HB4, &HC8)), .FontSize = 11}
        ' Text is shifted 20 px left so short labels sit roughly centred on the given x.
        Canvas.SetLeft(tb, x - 20) : Canvas.SetTop(tb, y)
        cvModel.Children.Add(tb)
    End Sub

    ' ═══════════════════════════════════════════════════════
    '  GRID CỌC
    ' ═══════════════════════════════════════════════════════
    Private Sub LoadPileGrid(piles As List(Of PilePosition))
        ' Row numbers are assigned from 1 in list order, so the order of the saved piles becomes
        ' the grid order.
        Dim rows = New List(Of PileRow)
        Dim stt = 1
        For Each p In piles : rows.Add(New PileRow() With {.Stt = stt, .X = p.X, .Y = p.Y}) : stt += 1 : Next
        ' Clearing the source first makes the grid drop its old rows before binding the new list.
        dgPiles.ItemsSource = Nothing
        dgPiles.ItemsSource = rows
    End Sub

    Private Function GetPileRows() As List(Of PilePosition)
        Dim res As New List(Of PilePosition)
        ' Only a List(Of PileRow) source is read; any other source gives an empty list. The
        ' positions returned are new PilePosition objects built from each row's X and Y.
        Dim rows = TryCast(dgPiles.ItemsSource, List(Of PileRow))
        If rows Is Nothing Then Return res
        For Each r In rows : res.Add(New PilePosition(r.X, r.Y)) : Next
        Return res
    End Function

    Private Sub RefreshSttColumn()
        Dim rows = TryCast(dgPiles.ItemsSource, List(Of PileRow))
        If rows Is Nothing Then Return
        ' Renumbers from 1 after a removal; Items.Refresh makes the grid re-read the changed Stt
        ' values.
        For i As Integer = 0 To rows.Count - 1 : rows(i).Stt = i + 1 : Next
        dgPiles.Items.Refresh()
    End Sub

    ' ═══════════════════════════════════════════════════════
    '  CHECKBOX → ENABLED
    ' ═══════════════════════════════════════════════════════
    ' Đồng bộ trạng thái IsEnabled của các GroupBox con theo trạng thái checkbox
    Private Sub SyncGroupBoxEnabled()
        ' Checked and Unchecked fire only on a change, so after LoadData sets the flags this makes
        ' the groups match even when a flag kept its old value. Nothing disables the group.
        grpTopBar.IsEnabled = If(chkHaveTopBar.IsChecked, False)
        grpMidBar.IsEnabled = If(chkHaveMidBar.IsChecked, False)
        grpTypicalBar.IsEnabled = If(chkHaveTypicalBar.IsChecked, False)
        grpBasementFloor.IsEnabled = If(chkHaveBasementFloor.IsChecked, False)
    End Sub

    ' ═══════════════════════════════════════════════════════
    '  HELPER
    ' ═══════════════════════════════════════════════════════
    Private Shared Function cIntSafe(s As String, def As Integer) As Integer
        ' Integer.TryParse with default styles accepts only whole numbers, so "2000.5", "" or
        ' "abc" all return def.
        Dim v As Integer : If Integer.TryParse(s, v) Then Return v Else Return def
    End Function

    Private Shared Function CboVal(cbo As ComboBox, def As Integer) As Integer
        ' Having no selection, or a non-numeric item, returns def.
        If cbo.SelectedItem Is Nothing Then Return def
        Dim v As Integer : If Integer.TryParse(cbo.SelectedItem.ToString(), v) Then Return v Else Return def
    End Function

    Private Shared Sub SelectCbo(cbo As ComboBox, value As Integer)
        Dim target = value.ToString()
        For i = 0 To cbo.Items.Count - 1
            ' Matches on the item text; with no match the combo keeps its current selection.
            If cbo.Items(i).ToString() = target Then cbo.SelectedIndex = i : Exit For
        Next
    End Sub

    ' ═══════════════════════════════════════════════════════
    '  EVENT HANDLERS
    ' ═══════════════════════════════════════════════════════
    Private Sub rdoSoCanh_Checked(sender As Object, e As RoutedEventArgs)
        ' Shape changes refresh visibility, labels, thumbnails and the model, except during
        ' LoadData.
        UpdateShapeVisibility()
    End Sub

    Private Sub rdoPhuong_Checked(sender As Object, e As RoutedEventArgs)
        ' A direction change affects only the model, because the thumbnails already show all four
        ' directions.
        If Not _suppressDraw Then DrawModel()
    End Sub

    Private Sub cvThumb_Click(sender As Object, e As MouseButtonEventArgs)
        ' Clicking a thumbnail checks the matching radio, whose Checked handler then redraws.
        If sender Is cvThumb1 Then rdoPhuong1.IsChecked = True
        If sender Is cvThumb2 Then rdoPhuong2.IsChecked = True
        If sender Is cvThumb3 Then rdoPhuong3.IsChecked = True
        If sender Is cvThumb4 Then rdoPhuong4.IsChecked = True
    End Sub

    Private Sub DimText_Changed(sender As Object, e As TextChangedEventArgs)
        ' Shared by the dimension text boxes and skipped while loading.
        If _suppressDraw Then Return
        DrawModel()
    End Sub

    Private Sub Beam_Changed(sender As Object, e As RoutedEventArgs)
        If _suppressDraw Then Return
        DrawModel()
    End Sub

    Private Sub chkHaveTopBar_Changed(sender As Object, e As RoutedEventArgs)
        ' Same rule as SyncGroupBoxEnabled: only an explicit check enables the group.
        grpTopBar.IsEnabled = If(chkHaveTopBar.IsChecked, False)
    End Sub

    Private Sub chkHaveMidBar_Changed(sender As Object, e As RoutedEventArgs)
        grpMidBar.IsEnabled = If(chkHaveMidBar.IsChecked, False)
    End Sub

    Private Sub chkHaveTypicalBar_Changed(sender As Object, e As RoutedEventArgs)
        grpTypicalBar.IsEnabled = If(chkHaveTypicalBar.IsChecked, False)
    End Sub

    Private Sub chkHaveBasementFloor_Changed(sender As Object, e As RoutedEventArgs)
        grpBasementFloor.IsEnabled = If(chkHaveBasementFloor.IsChecked, False)
    End Sub

    ' ═══════════════════════════════════════════════════════
    '  QUẢN LÝ DANH SÁCH CỘT
    ' ═══════════════════════════════════════════════════════

    Private Sub RefreshColList()
        ' Clearing the items resets the selection to -1, so callers reselect afterwards. Each
        ' entry shows Cx, Cy, X and Y in brackets.
        lstColumns.Items.Clear()
        For Each c In _columns
            lstColumns.Items.Add($"[{c.Cx}]  [{c.Cy}]  [{c.X}]  [{c.Y}]")
        Next
    End Sub

    ' Hàm tiện ích: load một đối tượng ColumnData vào các ô nhập
    Private Sub LoadColumnToFields(col As ColumnData)
        ' Suppress draw khi set nhiều giá trị
        Dim prev = _suppressDraw
        ' The prior value is kept so this helper can run inside LoadData without ending its
        ' suppression.
        _suppressDraw = True
        txtColCx.Text = col.Cx.ToString()
        txtColCy.Text = col.Cy.ToString()
        txtColX.Text = col.X.ToString()
        txtColY.Text = col.Y.ToString()
        txtColNcx.Text = col.Ncx.ToString()
        txtColNcy.Text = col.Ncy.ToString()
        ' The checkbox is the inverse of IsSingle; the second-bar group is shown only when the
        ' column is not single.
        chkColIsNotSingle.IsChecked = Not col.IsSingle
        SelectCbo(cboColF1, col.F1) : txtColSh1.Text = col.Sh1.ToString()
        SelectCbo(cboColF2, col.F2) : txtColSh2.Text = col.Sh2.ToString()
        SelectCbo(cboColF3, col.F3) : txtColA3.Text = col.A3.ToString() : txtColSh3.Text = col.Sh3.ToString()
        grpColFi2.Visibility = If(Not col.IsSingle, Visibility.Visible, Visibility.Collapsed)
        _suppressDraw = prev
    End Sub

    ' Đọc các ô nhập hiện tại thành một ColumnData
    Private Function ReadColFromFields() As ColumnData
        Dim c As New ColumnData()
        ' Fields that do not parse fall back to these defaults; for example, empty Cx and Cy give
        ' a 220×220 column at the cap centre.
        c.Cx = cIntSafe(txtColCx.Text, 220) : c.Cy = cIntSafe(txtColCy.Text, 220)
        c.X = cIntSafe(txtColX.Text, 0) : c.Y = cIntSafe(txtColY.Text, 0)
        c.Ncx = cIntSafe(txtColNcx.Text, 2) : c.Ncy = cIntSafe(txtColNcy.Text, 2)
        ' An indeterminate checkbox counts as unchecked, so the column reads as single.
        c.IsSingle = Not If(chkColIsNotSingle.IsChecked, False)
        c.F1 = CboVal(cboColF1, 22) : c.Sh1 = cIntSafe(txtColSh1.Text, 9)
        c.F2 = CboVal(cboColF2, 22) : c.Sh2 = cIntSafe(txtColSh2.Text, 9)
        c.F3 = CboVal(cboColF3, 6) : c.A3 = cIntSafe(txtColA3.Text, 400) : c.Sh3 = cIntSafe(txtColSh3.Text, 10)
        Return c
    End Function

    ' Chọn cột trong ListBox → hiển thị lên các ô nhập và vẽ lại
    Private Sub lstColumns_SelectionChanged(sender As Object, e As SelectionChangedEventArgs)
        Dim idx = lstColumns.SelectedIndex
        ' This handler also runs when RefreshColList clears the items and the index drops to -1;
        ' the guard skips that case.
        If idx < 0 OrElse idx >= _columns.Count Then Return
        LoadColumnToFields(_columns(idx))
        DrawModel()
    End Sub

    ' Thêm cột mới từ các ô nhập
    Private Sub btnThemCot_Click(sender As Object, e As RoutedEventArgs)
        ' Appends a new column from whatever the fields hold, then selects it. That selection
        ' reloads the same values into the fields and redraws.
        Dim newCol = ReadColFromFields()
        _columns.Add(newCol)
        RefreshColList()
        lstColumns.SelectedIndex = _columns.Count - 1
        DrawModel()
    End Sub

    ' Cập nhật cột đang chọn trong list với dữ liệu từ các ô nhập
    Private Sub btnCapNhatCot_Click(sender As Object, e As RoutedEventArgs)
        Dim idx = lstColumns.SelectedIndex
        If idx < 0 OrElse idx >= _columns.Count Then Return
        ' Replaces the selected entry with a new ColumnData read from the fields, and rebuilds the
        ' list text so the new sizes show.
        _columns(idx) = ReadColFromFields()
        Dim sel = idx  ' giữ lại index trước RefreshColList
        RefreshColList()
        lstColumns.SelectedIndex = sel
        DrawModel()
    End Sub

    ' Xóa cột đang chọn khỏi danh sách
    Private Sub btnXoaCot_Click(sender As Object, e As RoutedEventArgs)
        Dim idx = lstColumns.SelectedIndex
        If idx < 0 OrElse idx >= _columns.Count Then Return
        _columns.RemoveAt(idx)
        RefreshColList()
        ' Keeps the selection at the same position, or on the new last entry when the last one was
        ' removed; for example, removing index 2 of 3 selects 1. An emptied list keeps no
        ' selection.
        If _columns.Count > 0 Then lstColumns.SelectedIndex = Math.Min(idx, _columns.Count - 1)
        DrawModel()
    End Sub

    ' Chọn cột trực tiếp từ CAD → tính giá trị lưới và điền vào ô nhập (không tự thêm vào danh sách)
    Private Sub btnChonCotTuCad_Click(sender As Object, e As RoutedEventArgs)
        ' The window is hidden so the user can pick in the drawing. The Finally shows it again on
        ' every path, including each early Exit Sub when SYS_GET_OUT2 is True after a pick.
        Me.Hide()
        Try
            SYS_GET_OUT2 = False
            Dim pStartDM As Point3d = Get_Point2(vbLf & "Chọn cạnh bên trái của đài cọc: ")
            If SYS_GET_OUT2 = True Then Exit Sub
            Dim pEndDM As Point3d = Get_Point2(vbLf & "Chọn cạnh bên dưới của đài cọc: ")
            If SYS_GET_OUT2 = True Then Exit Sub
            Dim pStart_KT_C As Point3d = Get_Point2(vbLf & "Chọn cạnh bên trái và phía dưới của Cột: ")
            If SYS_GET_OUT2 = True Then Exit Sub
            Dim pEnd_KT_C As Point3d = Get_Point2(vbLf & "Chọn cạnh bên phải và phía trên của Cột: ")
            If SYS_GET_OUT2 = True Then Exit Sub

            ' Tính lưới Cột (Cx_Cot, Cy_Cot, X_Cot, Y_Cot)
            Dim Lx As Integer = cIntSafe(txtLx.Text, 2000)
            Dim Ly As Integer = cIntSafe(txtLy.Text, 1800)
            txtColCx.Text = CInt(Math.Abs(pStart_KT_C.X - pEnd_KT_C.X)).ToString()
            txtColCy.Text = CInt(Math.Abs(pStart_KT_C.Y - pEnd_KT_C.Y)).ToString()
            ' Column size is the distance between its two picked corners. Its centre is the
            ' corners' midpoint, measured from the picked cap left and bottom edges, minus half
            ' the cap size. For example, with the left edge at X=0, Lx=2000 and corners at X=800
            ' and 1200, X = 1000−0−1000 = 0. Values only go into the fields; btnThemCot or
            ' btnCapNhatCot stores them.
            txtColX.Text = CInt(pStart_KT_C.X / 2 + pEnd_KT_C.X / 2 - pStartDM.X - Lx / 2).ToString()
            txtColY.Text = CInt(pStart_KT_C.Y / 2 + pEnd_KT_C.Y / 2 - pEndDM.Y - Ly / 2).ToString()
        Finally
            Me.Show()
        End Try
    End Sub

    Private Sub chkColIsNotSingle_Changed(sender As Object, e As RoutedEventArgs)
        If grpColFi2 Is Nothing Then Return
        grpColFi2.Visibility = If(chkColIsNotSingle.IsChecked = True, Visibility.Visible, Visibility.Collapsed)
    End Sub

    ' ─── Chọn thông số ván vát ───
    ' Nhấn "Chọn" kế bên Lx,1, Ly,1: 2 click để lấy khoảng cách X và Y
    Private Sub btnPickVat_Click(sender As Object, e As RoutedEventArgs)
        Me.Hide()
        Try
            SYS_GET_OUT2 = False
            Dim P1 As Point3d = Get_Point2(vbLf & "Chọn điểm thứ nhất: ")
            If SYS_GET_OUT2 = True Then Exit Sub
            Dim P2 As Point3d = Get_Point2(vbLf & "Chọn điểm thứ hai: ")
            If SYS_GET_OUT2 = True Then Exit Sub
            ' The chamfer legs are the X and Y distances between the two picks, so one diagonal
            ' pair of picks gives both.
            txtLx1.Text = CInt(Math.Abs(P1.X - P2.X)).ToString()
            txtLy1.Text = CInt(Math.Abs(P1.Y - P2.Y)).ToString()
        Finally
            Me.Show()
        End Try
    End Sub

    ' ─── Chọn thông số đài móng ───
    ' Nhấn "Chọn" kế bên Lx, Ly: chọn 4 cạnh đài (trái, phải, dưới, trên)
    Private Sub btnPickDaiKT_Click(sender As Object, e As RoutedEventArgs)
        Me.Hide()
        Try
            SYS_GET_OUT2 = False
            Dim pStart As Point3d = Get_Point2(vbLf & "Chọn cạnh bên trái của đài cọc: ")
            If SYS_GET_OUT2 = True Then Exit Sub
            Dim pEnd As Point3d = Get_Point2(vbLf & "Chọn cạnh bên phải của đài cọc: ")
            If SYS_GET_OUT2 = True Then Exit Sub
            Dim pTopL As Point3d = Get_Point2(vbLf & "Chọn cạnh phía dưới của đài cọc: ")
            If SYS_GET_OUT2 = True Then Exit Sub
            Dim pTopR As Point3d = Get_Point2(vbLf & "Chọn cạnh phía trên của đài cọc: ")
            If SYS_GET_OUT2 = True Then Exit Sub
            ' Lx comes only from the X of the first two picks and Ly only from the Y of the last
            ' two, so where along each edge the user clicks does not matter.
            txtLx.Text = CInt(Math.Abs(pStart.X - pEnd.X)).ToString()
            txtLy.Text = CInt(Math.Abs(pTopL.Y - pTopR.Y)).ToString()
        Finally
            Me.Show()
        End Try
    End Sub

    ' ─── Chọn giằng đứng U và D ───
    Private Sub btnPickBeamUD_Click(sender As Object, e As RoutedEventArgs)
        Me.Hide()
        Try
            SYS_GET_OUT2 = False
            Dim LC1 As Point3d = Get_Point2(vbLf & "Click cạnh trái của đài cọc: ")
            If SYS_GET_OUT2 = True Then Exit Sub
            Dim LC2 As Point3d = Get_Point2(vbLf & "Click cạnh trái của giằng: ")
            If SYS_GET_OUT2 = True Then Exit Sub
            Dim RC1 As Point3d = Get_Point2(vbLf & "Click cạnh phải của giằng: ")
            If SYS_GET_OUT2 = True Then Exit Sub
            ' Width is the X distance between the beam's two edges. The offset is the beam
            ' midpoint measured from the cap's left edge, shifted so 0 is the cap centre. For
            ' example, cap left at 0, Lx=2000 and beam edges at 890 and 1110 give width 220 and
            ' offset −1000+1000=0. Both top and bottom beams receive the result.
            Dim Bd As Integer = CInt(Math.Abs(LC2.X - RC1.X))
            Dim Lx As Double = cIntSafe(txtLx.Text, 2000)
            Dim Xd As Integer = CInt(-Lx / 2 + Math.Round((RC1.X + LC2.X) / 2 - LC1.X))
            txtBeamBu.Text = Bd.ToString() : txtBeamXu.Text = Xd.ToString()
            txtBeamBd.Text = Bd.ToString() : txtBeamXd.Text = Xd.ToString()
        Finally
            Me.Show()
        End Try
    End Sub

    Private Sub btnPickBeamD_Click(sender As Object, e As RoutedEventArgs)
        Me.Hide()
        Try
            SYS_GET_OUT2 = False
            Dim LC1 As Point3d = Get_Point2(vbLf & "Click cạnh trái của đài cọc: ")
            If SYS_GET_OUT2 = True Then Exit Sub
            Dim LC2 As Point3d = Get_Point2(vbLf & "Click cạnh trái của giằng: ")
            If SYS_GET_OUT2 = True Then Exit Sub
            Dim RC1 As Point3d = Get_Point2(vbLf & "Click cạnh phải của giằng: ")
            If SYS_GET_OUT2 = True Then Exit Sub
            Dim Bd As Integer = CInt(Math.Abs(LC2.X - RC1.X))
            Dim Lx As Double = cIntSafe(txtLx.Text, 2000)
            Dim Xd As Integer = CInt(-Lx / 2 + Math.Round((RC1.X + LC2.X) / 2 - LC1.X))
            ' Same calculation as btnPickBeamUD_Click, but only the bottom beam is written.
            txtBeamBd.Text = Bd.ToString() : txtBeamXd.Text = Xd.ToString()
        Finally
            Me.Show()
        End Try
    End Sub

    ' ─── Chọn giằng ngang L và R ───
    Private Sub btnPickBeamLR_Click(sender As Object, e As RoutedEventArgs)
        Me.Hide()
        Try
            SYS_GET_OUT2 = False
            Dim LC1 As Point3d = Get_Point2(vbLf & "Click cạnh dưới của đài cọc: ")
            If SYS_GET_OUT2 = True Then Exit Sub
            Dim LC2 As Point3d = Get_Point2(vbLf & "Click cạnh dưới của giằng: ")
            If SYS_GET_OUT2 = True Then Exit Sub
            Dim RC1 As Point3d = Get_Point2(vbLf & "Click cạnh trên của giằng: ")
            If SYS_GET_OUT2 = True Then Exit Sub
            ' The top/bottom pick mirrored along Y: width comes from the beam's lower and upper
            ' edges, and the offset from the cap's bottom edge minus Ly/2. Both left and right
            ' beams receive the result.
            Dim Bl As Integer = CInt(Math.Abs(LC2.Y - RC1.Y))
            Dim Ly As Double = cIntSafe(txtLy.Text, 1800)
            Dim Xl As Integer = CInt(-Ly / 2 + Math.Round((RC1.Y + LC2.Y) / 2 - LC1.Y))
            txtBeamBl.Text = Bl.ToString() : txtBeamXl.Text = Xl.ToString()
            txtBeamBr.Text = Bl.ToString() : txtBeamXr.Text = Xl.ToString()
        Finally
            Me.Show()
        End Try
    End Sub

    Private Sub btnPickBeamR_Click(sender As Object, e As RoutedEventArgs)
        Me.Hide()
        Try
            SYS_GET_OUT2 = False
            Dim LC1 As Point3d = Get_Point2(vbLf & "Click cạnh dưới của đài cọc: ")
            If SYS_GET_OUT2 = True Then Exit Sub
            Dim LC2 As Point3d = Get_Point2(vbLf & "Click cạnh dưới của giằng: ")
            If SYS_GET_OUT2 = True Then Exit Sub
            Dim RC1 As Point3d = Get_Point2(vbLf & "Click cạnh trên của giằng: ")
            If SYS_GET_OUT2 = True Then Exit Sub
            Dim Br As Integer = CInt(Math.Abs(LC2.Y - RC1.Y))
            Dim Ly As Double = cIntSafe(txtLy.Text, 1800)
            Dim Xr As Integer = CInt(-Ly / 2 + Math.Round((RC1.Y + LC2.Y) / 2 - LC1.Y))
            ' Same as btnPickBeamLR_Click, but only the right beam is written.
            txtBeamBr.Text = Br.ToString() : txtBeamXr.Text = Xr.ToString()
        Finally
            Me.Show()
        End Try
    End Sub

    ' ─── Cọc: Thêm ───
    Private Sub btnThemCoc_Click(sender As Object, e As RoutedEventArgs)
        ' Starts a new list when the grid has none. The new pile sits at the cap centre (0, 0) for
        ' the user to edit.
        Dim rows = TryCast(dgPiles.ItemsSource, List(Of PileRow))
        If rows Is Nothing Then rows = New List(Of PileRow)
        rows.Add(New PileRow() With {.Stt = rows.Count + 1, .X = 0, .Y = 0})
        dgPiles.ItemsSource = Nothing : dgPiles.ItemsSource = rows
        DrawModel()
    End Sub

    Private Sub btnXoaCoc_Click(sender As Object, e As RoutedEventArgs)
        ' Only the selected row is removed, and nothing happens without a selection.
        Dim sel = TryCast(dgPiles.SelectedItem, PileRow)
        If sel Is Nothing Then
            Return
        End If
        Dim rows = TryCast(dgPiles.ItemsSource, List(Of PileRow))
        If rows Is Nothing Then
            Return
        End If
        ' Remove matches the selected PileRow instance; the remaining rows are then renumbered.
        rows.Remove(sel) : dgPiles.ItemsSource = Nothing : dgPiles.ItemsSource = rows
        RefreshSttColumn() : DrawModel()
    End Sub

    Private Sub btnLamMoiCoc_Click(sender As Object, e As RoutedEventArgs)
        Dim defRows = New List(Of PileRow) From {
            New PileRow() With {.Stt = 1, .X = -300, .Y = -300},
            New PileRow() With {.Stt = 2, .X = -300, .Y = 300},
            New PileRow() With {.Stt = 3, .X = 300, .Y = -300},
            New PileRow() With {.Stt = 4, .X = 300, .Y = 300}
        }
        ' Restores the same four default piles as InitPileGrid, replacing any edits without
        ' asking.
        dgPiles.ItemsSource = Nothing : dgPiles.ItemsSource = defRows : DrawModel()
    End Sub

    Private Sub btnXoaHetCoc_Click(sender As Object, e As RoutedEventArgs)
        ' Clearing needs a Yes; any other answer leaves the piles unchanged.
        If MessageBox.Show("Xóa toàn bộ cọc?", "Xác nhận", MessageBoxButton.YesNo,
                           MessageBoxImage.Question) <> MessageBoxResult.Yes Then Return
        dgPiles.ItemsSource = Nothing : dgPiles.ItemsSource = New List(Of PileRow) : DrawModel()
    End Sub

    Private Sub btnNhapTuCad_Click(sender As Object, e As RoutedEventArgs)
        Me.Hide()
        Try
            SYS_GET_OUT2 = False
            Dim LC1 As Point3d = Get_Point2(vbLf & "Chọn cạnh bên trái của đài cọc: ")
            If SYS_GET_OUT2 = True Then Exit Sub
            Dim LC2 As Point3d = Get_Point2(vbLf & "Chọn cạnh bên dưới của đài cọc: ")
            If SYS_GET_OUT2 = True Then Exit Sub
            ' Pile centres come from one multi-point pick. An empty result ends the command with
            ' the grid unchanged.
            Dim Cc = Get_Point2_Array2("Chọn các điểm tim cọc: ")
            If Cc.Count = 0 Then Exit Sub

            Dim Lx As Integer = cIntSafe(txtLx.Text, 2000)
            Dim Ly As Integer = cIntSafe(txtLy.Text, 1800)

            Dim rows = TryCast(dgPiles.ItemsSource, List(Of PileRow))
            If rows Is Nothing Then rows = New List(Of PileRow)

            For Each ci In Cc
                Dim cp As Point3d = CType(ci, Point3d)
                ' Each picked point becomes an offset from the cap centre using the picked left
                ' and bottom edges. For example, left edge X=1000, pile X=1300 and Lx=2000 give
                ' −1000+300=−700.
                Dim cpX As Integer = CInt(-Lx / 2 + cp.X - LC1.X)
                Dim cpY As Integer = CInt(-Ly / 2 + cp.Y - LC2.Y)
                ' A pile landing on exactly the same rounded offsets as an existing row is
                ' skipped, so picking a pile again adds no duplicate. New rows are numbered after
                ' the existing ones.
                If Not rows.Any(Function(r) r.X = cpX AndAlso r.Y = cpY) Then
                    rows.Add(New PileRow() With {.Stt = rows.Count + 1, .X = cpX, .Y = cpY})
                End If
            Next
            dgPiles.ItemsSource = Nothing : dgPiles.ItemsSource = rows : DrawModel()
        Finally
            Me.Show()
        End Try
    End Sub

    Private Sub dgPiles_CellEditEnding(sender As Object, e As DataGridCellEditEndingEventArgs)
        If e.EditAction = DataGridEditAction.Commit Then
            ' CellEditEnding fires before the edited value is written to the PileRow, so the
            ' redraw is queued at background priority to run after the commit.
            dgPiles.Dispatcher.BeginInvoke(New Action(Sub() DrawModel()), System.Windows.Threading.DispatcherPriority.Background)
        End If
    End Sub

    ' ─── Lấy khối lượng sơ bộ ───
    Private Sub btnLayKhoiLuong_Click(sender As Object, e As RoutedEventArgs)
        Dim fd = GetData()
        ' Dimensions are in mm and each is divided by 1000 to give m³; for example, 2000×1800×800
        ' gives 2.880 m³.
        Dim V_dai = fd.Lx / 1000 * fd.Ly / 1000 * fd.H / 1000
        Dim V_co As Double = 0.0
        ' Each column adds Cx×Cy×HCoCot, so two 400×400 columns with HCoCot=1500 add 2×0.24 = 0.48
        ' m³.
        For Each col In fd.Columns
            V_co += col.Cx / 1000 * col.Cy / 1000 * fd.HCoCot / 1000
        Next
        Dim V_total = V_dai + V_co
        ' Bar count is the number of spacing intervals plus one; for example, Ly=1800 at Axb=150
        ' gives 12+1 = 13 X bars. A zero spacing gives no bars.
        Dim nBarsX = If(fd.Axb <> 0, CInt(Math.Floor(fd.Ly / fd.Axb)) + 1, 0)
        Dim nBarsY = If(fd.Ayb <> 0, CInt(Math.Floor(fd.Lx / fd.Ayb)) + 1, 0)
        ' Each bar is the full cap length plus a bend at both ends, e.g. 2000+2×200 = 2400 mm.
        Dim LBarX = fd.Lx + 2 * fd.BendLength
        Dim LBarY = fd.Ly + 2 * fd.BendLength
        Dim wBarX = RebarWeightKg(fd.Fxb, LBarX) * nBarsX
        Dim wBarY = RebarWeightKg(fd.Fyb, LBarY) * nBarsY
        Dim wTotal = wBarX + wBarY
        Dim msg = $"═══ KHỐI LƯỢNG SƠ BỘ ĐÀI MÓNG ═══{Environment.NewLine}" &
              $"Đài:  {fd.Lx} × {fd.Ly} × {fd.H} mm{Environment.NewLine}" &
              $"• BT đài:      {V_dai:F3} m³{Environment.NewLine}" &
              $"• BT cổ cột:   {V_co:F3} m³{Environment.NewLine}" &
              $"• BT tổng:     {V_total:F3} m³{Environment.NewLine}{Environment.NewLine}" &
              $"• Thép đáy X  Ø{fd.Fxb}a{fd.Axb}: {nBarsX} thanh × {LBarX:F0} mm = {wBarX:F1} kg{Environment.NewLine}" &
              $"• Thép đáy Y  Ø{fd.Fyb}a{fd.Ayb}: {nBarsY} thanh × {LBarY:F0} mm = {wBarY:F1} kg{Environment.NewLine}" &
              $"• Thép đáy tổng:  {wTotal:F1} kg"
        MessageBox.Show(msg, "Khối lượng sơ bộ", MessageBoxButton.OK, MessageBoxImage.Information)
    End Sub

    Private Shared Function RebarWeightKg(d As Integer, L As Double) As Double
        ' Multiplies the cross-section area in m², taken from the diameter in mm, by 7850 and by
        ' the length converted from mm to m. For example, d=10 and L=2400 give about
        ' 0.785e-4×7850×2.4 ≈ 1.48.
        Return Math.PI / 4 * (d / 1000.0) ^ 2 * 7850 * L / 1000.0
    End Function

    ' ─── Lưu dữ liệu ───
    Private Sub btnLuu_Click(sender As Object, e As RoutedEventArgs)
        ' Without a key from LoadData there is nothing to save against, so the click is ignored.
        If String.IsNullOrEmpty(_currentColKey) Then Return
        Dim fd = GetData()
        _khungForm.SaveFoundationDesign(_currentColKey, fd)
    End Sub

    ' ─── Đóng ───
    Private Sub btnDong_Click(sender As Object, e As RoutedEventArgs)
        ' Hides rather than closes, so the same instance can be loaded and shown again.
        Me.Hide()
    End Sub

    Protected Overrides Sub OnClosing(e As System.ComponentModel.CancelEventArgs)
        ' Cancelling every close request keeps the window alive for reuse, so closing it from here
        ' only hides it.
        e.Cancel = True : Me.Hide()
    End Sub

End Class

End Namespace

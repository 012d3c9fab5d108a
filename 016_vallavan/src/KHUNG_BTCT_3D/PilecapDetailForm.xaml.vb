' Provides the WPF window for editing one pile cap's design: cap outline, chamfers, tie beams,
' piles, column stubs and reinforcement. LoadData fills the controls from a PilecapDesignData,
' GetData reads them back with a default for each unparsable field, and btnLuu hands the result to
' the owning KHUNG_BTCT_3D_WPF through SaveFoundationDesign. While LoadData runs, _suppressDraw is
' set so that text and radio events do not redraw a half-filled form; one UpdateShapeVisibility
' call at the end redraws the thumbnails and the plan preview. Pick buttons hide the window, read
' points with Get_Point2, convert them to cap-local coordinates, and then show the window again.
' Closing only hides the window, so the same instance is reused for the next LoadData.
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.Runtime
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Input
Imports System.Windows.Media
Imports System.Windows.Shapes
Imports vallavan.KHUNG_BTCT_3D
Namespace KHUNG_BTCT_3D
Partial Public Class PilecapDetailForm

    ''' <summary>
    ''' Owner form that receives the saved design; it is set once in the constructor.
    ''' </summary>
    Private _khungForm As KHUNG_BTCT_3D_WPF
    ''' <summary>
    ''' Key of the design being edited; it stays empty until LoadData runs, and btnLuu saves nothing
    ''' while it is empty.
    ''' </summary>
    Private _currentColKey As String = ""
    Private _currentDispName As String = ""
    ''' <summary>
    ''' While True, the draw handlers return early. LoadData sets it around its bulk assignments,
    ''' and LoadColumnToFields saves and restores it.
    ''' </summary>
    Private _suppressDraw As Boolean = False
    ''' <summary>
    ''' Working list of column stubs, edited through the list box and the add/update/delete buttons.
    ''' GetData returns a copy of the list, and DrawModel draws every entry.
    ''' </summary>
    Private _columns As New List(Of ColumnData)

    ''' <summary>
    ''' Bar diameters in mm offered by every rebar combo box. SelectCbo can only select values from
    ''' this list; any other value leaves the previous selection in place.
    ''' </summary>
    Private Shared ReadOnly _rebarSizes As String() =
         {"6", "8", "10", "12", "14", "16", "18", "20", "22", "25", "28", "32"}

    ' ═══════════════════════════════════════════════════════════════
    '  CONSTRUCTOR
    ' ═══════════════════════════════════════════════════════════════

    Public Sub New(khungForm As KHUNG_BTCT_3D_WPF)
        InitializeComponent()
        ' InitComboBoxes runs before InitPileGrid, so selecting the first column happens while the
        ' pile grid has no ItemsSource. DrawModel copes with that because GetPileRows returns an
        ' empty list.
        _khungForm = khungForm
        InitComboBoxes()
        InitPileGrid()
    End Sub

    Private Sub InitComboBoxes()
        ' Each combo box first gets the full size list and "10" as a fallback. The assignments
        ' that follow then override the fallback for the boxes whose default differs.
        For Each cbo In {cboFxb, cboFyb, cboFxt, cboFyt, cboFm, cboFt, cboColF1, cboColF2, cboColF3}
            cbo.Items.Clear()
            For Each sz In _rebarSizes : cbo.Items.Add(sz) : Next
            cbo.SelectedItem = "10"   ' default fallback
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

        ' Seeds one default column so the list box always has an entry to select on a fresh form.
        ' Setting SelectedIndex raises SelectionChanged, which copies that column into the input
        ' fields.
        _columns.Clear()
        _columns.Add(New ColumnData())
        RefreshColList()
        lstColumns.SelectedIndex = 0
    End Sub

    Private Sub Window_Loaded(sender As Object, e As RoutedEventArgs)
        ' Redrawing here is needed because DrawModel returns early while the canvas has no real
        ' size.
        UpdateShapeVisibility()   ' canvas bây giờ mới render → vẽ lại đúng
    End Sub

    Private Sub Window_IsVisibleChanged(sender As Object, e As DependencyPropertyChangedEventArgs)
        ' The window is hidden rather than closed, so it is redrawn each time it becomes visible
        ' again.
        If IsVisible Then UpdateShapeVisibility()
    End Sub

    Private Sub cvModel_SizeChanged(sender As Object, e As SizeChangedEventArgs)
        ' Rescales the plan to the new canvas size; DrawModel derives its scale from ActualWidth
        ' and ActualHeight on every call.
        DrawModel()
    End Sub

    Private Sub InitPileGrid()
        ' Default layout of four piles at ±300 mm around the cap centre. btnLamMoiCoc repeats the
        ' same list.
        Dim defaults As New List(Of PileRow) From {
            New PileRow With {.Stt = 1, .X = -300, .Y = -300},
            New PileRow With {.Stt = 2, .X = -300, .Y = 300},
            New PileRow With {.Stt = 3, .X = 300, .Y = -300},
            New PileRow With {.Stt = 4, .X = 300, .Y = 300}
        }
        dgPiles.ItemsSource = defaults
    End Sub


    ' ═══════════════════════════════════════════════════════════════
    '  LOAD / GET DATA
    ' ═══════════════════════════════════════════════════════════════

    Public Sub LoadData(colKey As String, displayName As String, fd As PilecapDesignData)
        ' Suppresses redraws while dozens of text boxes and radios change. Without this, every
        ' TextChanged event would redraw using a mix of old and new values.
        _suppressDraw = True
        _currentColKey = colKey
        _currentDispName = displayName

        lblMongName.Text = displayName
        lblColKey.Text = colKey
        lblMongNameTab.Text = displayName

        ' Tab 1 — Đài móng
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

        ' Số cạnh + phương vẽ (chung cho đài và cột)
        rdoSoCanh4.IsChecked = (fd.SoCanh = 1)
        rdoSoCanh5.IsChecked = (fd.SoCanh = 2)
        rdoSoCanh6.IsChecked = (fd.SoCanh = 3)
        SetPhuongVe(fd.SoCanh, fd.PhuongVe)

        ' Giằng
        chkBeamUp.IsChecked = fd.IsHaveBeamUp
        chkBeamDown.IsChecked = fd.IsHaveBeamDown
        chkBeamLeft.IsChecked = fd.IsHaveBeamLeft
        chkBeamRight.IsChecked = fd.IsHaveBeamRight
        txtBeamBu.Text = fd.BeamBu.ToString() : txtBeamHu.Text = fd.BeamHu.ToString() : txtBeamXu.Text = fd.BeamXu.ToString()
        txtBeamBd.Text = fd.BeamBd.ToString() : txtBeamHd.Text = fd.BeamHd.ToString() : txtBeamXd.Text = fd.BeamXd.ToString()
        txtBeamBl.Text = fd.BeamBl.ToString() : txtBeamHl.Text = fd.BeamHl.ToString() : txtBeamXl.Text = fd.BeamXl.ToString()
        txtBeamBr.Text = fd.BeamBr.ToString() : txtBeamHr.Text = fd.BeamHr.ToString() : txtBeamXr.Text = fd.BeamXr.ToString()

        ' Cọc
        cboPileShape.SelectedIndex = If(fd.PileShape = 2, 1, 0)
        txtPileSize.Text = fd.PileSize.ToString()
        LoadPileGrid(fd.Piles)


        ' Cột — lưu list đối tượng
        _columns.Clear()
        ' Designs that carry a column list use it directly. Otherwise a single column is rebuilt
        ' from the flat Col* properties, which GetData keeps filled from the first column.
        If fd.Columns IsNot Nothing AndAlso fd.Columns.Count > 0 Then
            _columns.AddRange(fd.Columns)
        Else
            ' Tạo từ properties phẳng (backward compat)
            _columns.Add(New ColumnData() With {
            .Shape = fd.ColShape, .Cx = fd.ColCx, .Cy = fd.ColCy,
            .X = fd.ColX, .Y = fd.ColY, .Ncx = fd.ColNcx, .Ncy = fd.ColNcy,
            .IsSingle = fd.ColIsSingle, .F1 = fd.ColF1, .Sh1 = fd.ColSh1,
            .F2 = fd.ColF2, .Sh2 = fd.ColSh2, .F3 = fd.ColF3, .A3 = fd.ColA3, .Sh3 = fd.ColSh3
        })
        End If
        RefreshColList()
        ' Selecting index 0 raises SelectionChanged, which loads that column into the fields.
        ' DrawModel is still suppressed at this point.
        If _columns.Count > 0 Then lstColumns.SelectedIndex = 0
        ' Tab 1 thép
        SelectCbo(cboFxb, fd.Fxb) : txtAxb.Text = fd.Axb.ToString()
        SelectCbo(cboFyb, fd.Fyb) : txtAyb.Text = fd.Ayb.ToString()
        txtBendLength.Text = fd.BendLength.ToString()

        ' Tab 2
        chkHaveTopBar.IsChecked = fd.IsHaveTopBar
        chkHaveMidBar.IsChecked = fd.IsHaveMidBar
        chkHaveTypicalBar.IsChecked = fd.IsHaveTypicalBar
        chkHaveBasementFloor.IsChecked = fd.IsHaveBasementFloor
        SelectCbo(cboFxt, fd.Fxt) : txtAxt.Text = fd.Axt.ToString()
        SelectCbo(cboFyt, fd.Fyt) : txtAyt.Text = fd.Ayt.ToString()
        SelectCbo(cboFm, fd.Fm) : txtAm.Text = fd.Am.ToString()
        SelectCbo(cboFt, fd.Ft) : txtAt.Text = fd.At.ToString()
        ' ── MỚI ──
        txtBasementFloorThick.Text = fd.BasementFloorThick.ToString()
        ' Enables or disables the reinforcement group boxes to match the check boxes just loaded,
        ' because their Changed handlers may not fire when a value is unchanged.
        SyncGroupBoxEnabled()
        ' Tab 3
        rdoPhuongX.IsChecked = (fd.PhuongChinh = 1)
        rdoPhuongY.IsChecked = (fd.PhuongChinh = 2)
        rdoLapAtBottom.IsChecked = fd.IsLapAtBottom
        ' The two lap radios are set as complements, so exactly one of them is checked after
        ' loading.
        rdoLapAtMid.IsChecked = Not fd.IsLapAtBottom
        txtLapLength.Text = fd.LapLength.ToString()
        txtHt.Text = fd.Ht.ToString()

        ' Drawing is re-enabled before the single redraw. UpdateShapeVisibility itself returns
        ' early while the flag is True.
        _suppressDraw = False
        UpdateShapeVisibility()
    End Sub

    Public Function GetData() As PilecapDesignData
        ' Every numeric field goes through CIntSafe with a fallback. Blank or non-integer text,
        ' such as "12.5", yields the default shown beside it instead of an error.
        Dim d As New PilecapDesignData()
        ' Tab 1
        d.H = CIntSafe(txtH.Text, 800)
        d.Lx = CIntSafe(txtLx.Text, 2000)
        d.Ly = CIntSafe(txtLy.Text, 1800)
        ' Elevation-type fields are parsed as Decimal. When TryParse fails, the value stays 0
        ' rather than falling back to a default.
        Dim dElValue As Decimal : Decimal.TryParse(txtEl.Text, dElValue)
        d.El = dElValue
        d.SlckDaiMong = CIntSafe(txtSlck.Text, 1)
        d.HCoCot = CIntSafe(txtHCoCot.Text, 1500)
        d.Lx1 = CIntSafe(txtLx1.Text, 500)
        d.Ly1 = CIntSafe(txtLy1.Text, 400)
        Dim dCaoDo1 As Decimal : Decimal.TryParse(txtCaoDoNen.Text, dCaoDo1)
        d.TCaoDoNen = dCaoDo1
        Dim dCaoDo2 As Decimal : Decimal.TryParse(txtCaoDoTN.Text, dCaoDo2)
        d.TCaoDoTN = dCaoDo2

        ' Số cạnh (1=4, 2=5, 3=6) + Phương vẽ
        d.SoCanh = If(rdoSoCanh5.IsChecked = True, 2,
               If(rdoSoCanh6.IsChecked = True, 3, 1))
        d.PhuongVe = GetPhuongVe(d.SoCanh)

        ' Giằng
        d.IsHaveBeamUp = chkBeamUp.IsChecked.GetValueOrDefault(True)
        d.IsHaveBeamDown = chkBeamDown.IsChecked.GetValueOrDefault(True)
        d.IsHaveBeamLeft = chkBeamLeft.IsChecked.GetValueOrDefault(True)
        d.IsHaveBeamRight = chkBeamRight.IsChecked.GetValueOrDefault(True)
        d.BeamBu = CIntSafe(txtBeamBu.Text, 220) : d.BeamHu = CIntSafe(txtBeamHu.Text, 500) : d.BeamXu = CIntSafe(txtBeamXu.Text, 0)
        d.BeamBd = CIntSafe(txtBeamBd.Text, 220) : d.BeamHd = CIntSafe(txtBeamHd.Text, 500) : d.BeamXd = CIntSafe(txtBeamXd.Text, 0)
        d.BeamBl = CIntSafe(txtBeamBl.Text, 220) : d.BeamHl = CIntSafe(txtBeamHl.Text, 500) : d.BeamXl = CIntSafe(txtBeamXl.Text, 0)
        d.BeamBr = CIntSafe(txtBeamBr.Text, 220) : d.BeamHr = CIntSafe(txtBeamHr.Text, 550) : d.BeamXr = CIntSafe(txtBeamXr.Text, 0)

        ' Cọc
        d.PileShape = If(cboPileShape.SelectedIndex = 1, 2, 1)
        d.PileSize = CIntSafe(txtPileSize.Text, 200)
        d.Piles = GetPileRows()

        ' Cột — List(Of ColumnData)
        d.Columns = New List(Of ColumnData)(_columns)
        ' Mirrors the first column into the flat Col* properties, which LoadData uses when a
        ' design has no column list.
        If _columns.Count > 0 Then
            Dim col0 = _columns(0)
            d.ColShape = col0.Shape
            d.ColCx = col0.Cx : d.ColCy = col0.Cy
            d.ColX = col0.X : d.ColY = col0.Y
            d.ColNcx = col0.Ncx : d.ColNcy = col0.Ncy
            d.ColIsSingle = col0.IsSingle
            d.ColF1 = col0.F1 : d.ColSh1 = col0.Sh1
            d.ColF2 = col0.F2 : d.ColSh2 = col0.Sh2
            d.ColF3 = col0.F3 : d.ColA3 = col0.A3 : d.ColSh3 = col0.Sh3
        End If

        ' Tab 1 thép
        d.Fxb = CboVal(cboFxb, 10) : d.Axb = CIntSafe(txtAxb.Text, 150)
        d.Fyb = CboVal(cboFyb, 10) : d.Ayb = CIntSafe(txtAyb.Text, 200)
        d.BendLength = CIntSafe(txtBendLength.Text, 200)

        ' Tab 2
        d.IsHaveTopBar = chkHaveTopBar.IsChecked.GetValueOrDefault(False)
        d.IsHaveMidBar = chkHaveMidBar.IsChecked.GetValueOrDefault(False)
        d.IsHaveTypicalBar = chkHaveTypicalBar.IsChecked.GetValueOrDefault(False)
        d.IsHaveBasementFloor = chkHaveBasementFloor.IsChecked.GetValueOrDefault(False)
        d.Fxt = CboVal(cboFxt, 14) : d.Axt = CIntSafe(txtAxt.Text, 150)
        d.Fyt = CboVal(cboFyt, 14) : d.Ayt = CIntSafe(txtAyt.Text, 200)
        d.Fm = CboVal(cboFm, 12) : d.Am = CIntSafe(txtAm.Text, 400)
        d.Ft = CboVal(cboFt, 10) : d.At = CIntSafe(txtAt.Text, 800)
        ' ── MỚI ──
        d.BasementFloorThick = CIntSafe(txtBasementFloorThick.Text, 400)

        ' Tab 3
        d.PhuongChinh = If(rdoPhuongX.IsChecked = True, 1, 2)
        d.IsLapAtBottom = rdoLapAtBottom.IsChecked.GetValueOrDefault(True)
        d.LapLength = CIntSafe(txtLapLength.Text, 30)
        d.Ht = CIntSafe(txtHt.Text, 4200)

        Return d
    End Function

    ' ═══════════════════════════════════════════════════════════════
    '  SHAPE VISIBILITY + CANVAS THUMBNAILS (4 hình)
    ' ═══════════════════════════════════════════════════════════════

    Private Sub UpdateShapeVisibility()
        ' Besides _suppressDraw, this also returns early while the group boxes are not yet
        ' created, for example when a radio's Checked event fires while the XAML is still loading.
        If _suppressDraw Then Return
        If grpPhuongDai Is Nothing OrElse grpDoAnVat Is Nothing Then Return
        ' 4 cạnh: disable ĐAVát + Phương Đài
        Dim isHighShape As Boolean = (rdoSoCanh5.IsChecked = True OrElse
                                  rdoSoCanh6.IsChecked = True)
        grpPhuongDai.Visibility = If(isHighShape, Visibility.Visible, Visibility.Collapsed)
        grpDoAnVat.IsEnabled = isHighShape

        UpdatePhuongLabels()
        DrawThumbnails()
        DrawModel()
    End Sub

    ''' <summary>
    ''' Renames the four direction radios to match the thumbnails: the chamfered corner for 5 sides,
    ''' and the chamfered pair's side for 6 sides. For 4 sides the labels keep their last text,
    ''' since the group is hidden then.
    ''' </summary>
    Private Sub UpdatePhuongLabels()
        If rdoSoCanh5.IsChecked = True Then
            lblPhuong1.Text = "Trên-Trái"
            lblPhuong2.Text = "Trên-Phải"
            lblPhuong3.Text = "Dưới-Trái"
            lblPhuong4.Text = "Dưới-Phải"
        ElseIf rdoSoCanh6.IsChecked = True Then
            lblPhuong1.Text = "Trên"
            lblPhuong2.Text = "Dưới"
            lblPhuong3.Text = "Trái"
            lblPhuong4.Text = "Phải"
        End If
    End Sub

    Private Sub SetPhuongVe(soCanh As Integer, pv As Integer)
        ' soCanh is not used, so the four direction codes mean the same radio for every shape.
        ' Out-of-range codes select direction 1.
        Select Case pv
            Case 1 : rdoPhuong1.IsChecked = True
            Case 2 : rdoPhuong2.IsChecked = True
            Case 3 : rdoPhuong3.IsChecked = True
            Case 4 : rdoPhuong4.IsChecked = True
            Case Else : rdoPhuong1.IsChecked = True
        End Select
    End Sub

    ''' <summary>
    ''' Returns the first checked direction radio, or 1 when none of radios 2–4 is checked. Like
    ''' SetPhuongVe, it ignores the shape code it is given.
    ''' </summary>
    Private Function GetPhuongVe(soCanh As Integer) As Integer
        If rdoPhuong2.IsChecked = True Then Return 2
        If rdoPhuong3.IsChecked = True Then Return 3
        If rdoPhuong4.IsChecked = True Then Return 4
        Return 1
    End Function

    Private Sub DrawThumbnails()
        ' Each thumbnail previews one direction for the current shape, so changing the shape
        ' redraws all four.
        Dim soCanh As Integer = If(rdoSoCanh5.IsChecked = True, 2,
                         If(rdoSoCanh6.IsChecked = True, 3, 1))
        DrawThumb(cvThumb1, soCanh, 1)
        DrawThumb(cvThumb2, soCanh, 2)
        DrawThumb(cvThumb3, soCanh, 3)
        DrawThumb(cvThumb4, soCanh, 4)
    End Sub

    Private Shared Sub DrawThumb(cv As Canvas, soCanh As Integer, phuongVe As Integer)
        cv.Children.Clear()
        ' Đọc kích thước thật của canvas — không hardcode
        Dim W As Double = cv.Width
        Dim H As Double = cv.Height

        ' Padding và đơn vị cạnh vát tỷ lệ theo kích thước thực
        Dim pad As Double = 10.0
        ' Chamfer size in pixels, fixed for every thumbnail. Unlike DrawModel, the thumbnails
        ' ignore the Lx1 and Ly1 values.
        Dim dC As Double = 20.0   ' cạnh vát ngang (tỷ lệ: ~2/9 canvas width)
        Dim dF As Double = 18.0   ' chiều cao giật (tỷ lệ: ~18/60 canvas height)

        Dim l As Double = pad, r As Double = W - pad
        Dim t As Double = pad, b As Double = H - pad
        Dim pts As PointCollection

        ' Vertex lists run clockwise on screen from the top edge. For example, 5 sides with
        ' direction 1 cuts the top-left corner: the polygon starts at (l+dC, t) and closes at (l,
        ' t+dF).
        If soCanh = 2 Then   ' 5 cạnh
            Select Case phuongVe
                Case 1 : pts = MkPts(l + dC, t, r, t, r, b, l, b, l, t + dF)
                Case 2 : pts = MkPts(l, t, r - dC, t, r, t + dF, r, b, l, b)
                Case 3 : pts = MkPts(l, t, r, t, r, b, l + dC, b, l, b - dF)
                Case Else : pts = MkPts(l, t, r, t, r, b - dF, r - dC, b, l, b)
            End Select
        ElseIf soCanh = 3 Then   ' 6 cạnh
            Select Case phuongVe
                Case 1 : pts = MkPts(l + dC, t, r - dC, t, r, t + dF, r, b, l, b, l, t + dF)
                Case 2 : pts = MkPts(l, t, r, t, r, b - dF, r - dC, b, l + dC, b, l, b - dF)
                Case 3 : pts = MkPts(l + dC, t, r, t, r, b, l + dC, b, l, b - dF, l, t + dF)
                Case Else : pts = MkPts(l, t, r - dC, t, r, t + dF, r, b - dF, r - dC, b, l, b)
            End Select
        Else   ' 4 cạnh
            pts = MkPts(l, t, r, t, r, b, l, b)
        End If

        cv.Children.Add(New Polygon With {
        .Points = pts,
        .Stroke = New SolidColorBrush(Color.FromRgb(93, 229, 160)),
        .StrokeThickness = 1.5,
        .Fill = New SolidColorBrush(Color.FromArgb(20, 93, 229, 160))
    })
        ' The cyan dot marks the canvas centre, which matches the cap centre used as the origin in
        ' DrawModel.
        Dim dot As New Ellipse With {.Width = 5, .Height = 5, .Fill = New SolidColorBrush(Colors.Cyan)}
        Canvas.SetLeft(dot, W / 2 - 2.5)
        Canvas.SetTop(dot, H / 2 - 2.5)
        cv.Children.Add(dot)
    End Sub

    Private Shared Function MkPts(ParamArray xy As Double()) As PointCollection
        Dim pts As New PointCollection()
        ' Values are taken as (x, y) pairs. A trailing unpaired value is ignored; for example,
        ' five values give two points.
        For i = 0 To xy.Length - 2 Step 2 : pts.Add(New Point(xy(i), xy(i + 1))) : Next
        Return pts
    End Function


    ' ═══════════════════════════════════════════════════════════════
    '  DRAW MODEL — canvas geometry + giằng + cột + cọc
    ' ═══════════════════════════════════════════════════════════════

    Friend Sub DrawModel()

        ' Below 30 px the canvas has not been laid out yet, or has no room to draw. Returning
        ' before Clear keeps the previous drawing.
        If cvModel Is Nothing OrElse cvModel.ActualWidth < 30 OrElse cvModel.ActualHeight < 30 Then Return
        cvModel.Children.Clear()

        ' ── Đọc kích thước đài ──────────────────────────────────────
        Dim Lx As Double = CIntSafe(txtLx.Text, 2000)
        Dim Ly As Double = CIntSafe(txtLy.Text, 1800)
        ' Zero or negative sizes would make the scale infinite or negative, so nothing is drawn
        ' for them.
        If Lx <= 0 OrElse Ly <= 0 Then Return

        ' Đọc đoạn vát từ giao diện — Lx1 = đoạn vát ngang, Ly1 = đoạn vát dọc
        Dim x0 As Double = CIntSafe(txtLx1.Text, 500)
        Dim y0 As Double = CIntSafe(txtLy1.Text, 400)

        ' ── Phương vẽ ──────────────────────────────────────────────
        Dim soCanh As Integer = If(rdoSoCanh5.IsChecked = True, 2,
                         If(rdoSoCanh6.IsChecked = True, 3, 1))
        Dim pv As Integer = GetPhuongVe(soCanh)

        ' ── Tỷ lệ thu nhỏ ──────────────────────────────────────────
        Dim cvW As Double = cvModel.ActualWidth
        Dim cvH As Double = cvModel.ActualHeight
        Dim margin As Double = 55
        ' Fits the cap into the canvas minus a 55 px margin on each side, using the tighter axis.
        ' For example, a 400×300 canvas with a 2000×1800 cap gives min(290/2000, 190/1800) ≈
        ' 0.1056 px per mm.
        Dim sc As Double = Math.Min((cvW - 2 * margin) / Lx, (cvH - 2 * margin) / Ly)
        Dim ox As Double = cvW / 2.0, oy As Double = cvH / 2.0

        ' ── Hàm đổi tọa độ thế giới → canvas ──────────────────────
        '    Canvas Y-down; tọa độ thế giới Y-up → lật Y
        Dim toCX = Function(x As Double) ox + x * sc
        Dim toCY = Function(y As Double) oy - y * sc

        Dim hx As Double = Lx / 2.0, hy As Double = Ly / 2.0

        ' ── VẼ HÌNH ĐÀI theo số cạnh + phương ─────────────────────
        '
        '  4 góc: BL=(-hx,-hy), BR=(+hx,-hy), TR=(+hx,+hy), TL=(-hx,+hy)
        '  x0 = vát theo X (trái ↔ phải), y0 = vát theo Y (trên ↔ dưới)
        '
        '  5 cạnh (soCanh=2): 1 góc vát (vát góc được chọn theo phương)
        '  6 cạnh (soCanh=3): 2 góc vát (vát 2 góc theo phương)
        '
        Dim pts As PointCollection

        Select Case soCanh

                ' ─────────────────────────────────────────────────
                '  5 CẠNH: Phương 1=TL, 2=TR, 3=BL, 4=BR
                ' ─────────────────────────────────────────────────
            Case 2
                Select Case pv
                    Case 1   ' Vát góc Trên-Trái
                        pts = MkPts(toCX(-hx + x0), toCY(+hy), toCX(+hx), toCY(+hy),
                        toCX(+hx), toCY(-hy), toCX(-hx), toCY(-hy),
                        toCX(-hx), toCY(+hy - y0))
                    Case 2   ' Vát góc Trên-Phải
                        pts = MkPts(toCX(-hx), toCY(+hy), toCX(+hx - x0), toCY(+hy),
                        toCX(+hx), toCY(+hy - y0), toCX(+hx), toCY(-hy), toCX(-hx), toCY(-hy))
                    Case 3   ' Vát góc Dưới-Trái
                        pts = MkPts(toCX(-hx), toCY(+hy), toCX(+hx), toCY(+hy),
                        toCX(+hx), toCY(-hy), toCX(-hx + x0), toCY(-hy),
                        toCX(-hx), toCY(-hy + y0))
                    Case Else   ' Vát góc Dưới-Phải
                        pts = MkPts(toCX(-hx), toCY(+hy), toCX(+hx), toCY(+hy),
                        toCX(+hx), toCY(-hy + y0), toCX(+hx - x0), toCY(-hy),
                        toCX(-hx), toCY(-hy))
                End Select

                ' ─────────────────────────────────────────────────
                '  6 CẠNH: Phương 1=Trên, 2=Dưới, 3=Trái, 4=Phải
                ' ─────────────────────────────────────────────────
            Case 3
                Select Case pv
                    Case 1   ' Vát góc Trên-Trái + Trên-Phải
                        pts = MkPts(toCX(-hx + x0), toCY(+hy), toCX(+hx - x0), toCY(+hy),
                        toCX(+hx), toCY(+hy - y0), toCX(+hx), toCY(-hy),
                        toCX(-hx), toCY(-hy), toCX(-hx), toCY(+hy - y0))
                    Case 2   ' Vát góc Dưới-Phải + Dưới-Trái
                        pts = MkPts(toCX(-hx), toCY(+hy), toCX(+hx), toCY(+hy),
                        toCX(+hx), toCY(-hy + y0), toCX(+hx - x0), toCY(-hy),
                        toCX(-hx + x0), toCY(-hy), toCX(-hx), toCY(-hy + y0))
                    Case 3   ' Vát góc Trên-Trái + Dưới-Trái
                        pts = MkPts(toCX(-hx + x0), toCY(+hy), toCX(+hx), toCY(+hy),
                        toCX(+hx), toCY(-hy), toCX(-hx + x0), toCY(-hy),
                        toCX(-hx), toCY(-hy + y0), toCX(-hx), toCY(+hy - y0))
                    Case Else   ' Vát góc Trên-Phải + Dưới-Phải
                        pts = MkPts(toCX(-hx), toCY(+hy), toCX(+hx - x0), toCY(+hy),
                        toCX(+hx), toCY(+hy - y0), toCX(+hx), toCY(-hy + y0),
                        toCX(+hx - x0), toCY(-hy), toCX(-hx), toCY(-hy))
                End Select

                ' ─────────────────────────────────────────────────
                '  4 CẠNH (hình chữ nhật, không vát, không phương)
                ' ─────────────────────────────────────────────────
            Case Else
                pts = MkPts(toCX(-hx), toCY(+hy), toCX(+hx), toCY(+hy),
                            toCX(+hx), toCY(-hy), toCX(-hx), toCY(-hy))
        End Select

        ' Vẽ polygon đài
        cvModel.Children.Add(New Polygon With {
            .Points = pts,
            .Stroke = New SolidColorBrush(Color.FromRgb(93, 229, 160)),
            .StrokeThickness = 2.0,
            .Fill = New SolidColorBrush(Color.FromArgb(15, 93, 229, 160))
        })

        ' ── VẼ GIẰNG ──────────────────────────────────────────────
        Dim bBu As Integer = CIntSafe(txtBeamBu.Text, 220), bXu As Integer = CIntSafe(txtBeamXu.Text, 0)
        Dim bBd As Integer = CIntSafe(txtBeamBd.Text, 220), bXd As Integer = CIntSafe(txtBeamXd.Text, 0)
        Dim bBl As Integer = CIntSafe(txtBeamBl.Text, 220), bXl As Integer = CIntSafe(txtBeamXl.Text, 0)
        Dim bBr As Integer = CIntSafe(txtBeamBr.Text, 220), bXr As Integer = CIntSafe(txtBeamXr.Text, 0)

        ' A beam is drawn as a bracket on its cap edge, centred at the offset X from the cap
        ' centre with width B. The last argument is the direction in which the bracket points,
        ' away from the cap.
        If chkBeamUp.IsChecked = True Then DrawBeamLine(toCX(bXu - bBu / 2), toCY(+hy), toCX(bXu + bBu / 2), toCY(+hy), True, -1)
        If chkBeamDown.IsChecked = True Then DrawBeamLine(toCX(bXd - bBd / 2), toCY(-hy), toCX(bXd + bBd / 2), toCY(-hy), True, 1)
        If chkBeamLeft.IsChecked = True Then DrawBeamLine(toCX(-hx), toCY(bXl - bBl / 2), toCX(-hx), toCY(bXl + bBl / 2), False, -1)
        If chkBeamRight.IsChecked = True Then DrawBeamLine(toCX(+hx), toCY(bXr - bBr / 2), toCX(+hx), toCY(bXr + bBr / 2), False, 1)

        ' ── VẼ CỌC ────────────────────────────────────────────────
        Dim ps As Double = CIntSafe(txtPileSize.Text, 200) * sc   ' pileSize scaled

        For Each p In GetPileRows()
            Dim cx = toCX(p.X), cy = toCY(p.Y)

            ' Hình vuông (vuông → dùng Rectangle với width/height bằng nhau)
            Dim hs As Double = ps / 2.0
            Dim sq = New Rectangle With {.Width = ps, .Height = ps,
                                         .Stroke = New SolidColorBrush(Colors.Gray),
                                         .StrokeThickness = 1.5, .Fill = Brushes.Transparent}
            Canvas.SetLeft(sq, cx - hs) : Canvas.SetTop(sq, cy - hs)
            cvModel.Children.Add(sq)
            ' Đường trục cọc
            AddModelLine(cx - hs * 1.1, cy, cx + hs * 1.1, cy, Colors.CornflowerBlue, 1.0)
            AddModelLine(cx, cy - hs * 1.1, cx, cy + hs * 1.1, Colors.CornflowerBlue, 1.0)
        Next

        ' ── VẼ CỘT ──────────────────────────────────────────────────
        Dim selIdx As Integer = If(lstColumns IsNot Nothing, lstColumns.SelectedIndex, -1)

        For ci = 0 To _columns.Count - 1
            Dim col = _columns(ci)
            ' Each column rectangle is Cx × Cy mm, scaled and centred on its X and Y offsets from
            ' the cap centre.
            Dim dCx = col.Cx * sc, dCy = col.Cy * sc
            Dim cx = toCX(col.X), cy = toCY(col.Y)
            Dim isSel = (ci = selIdx)

            Dim colRect = New Rectangle() With {
            .Width = dCx, .Height = dCy,
            .Stroke = If(isSel, New SolidColorBrush(Colors.Yellow), New SolidColorBrush(Colors.Cyan)),
            .StrokeThickness = If(isSel, 3.0, 2.0),
            .Fill = New SolidColorBrush(Color.FromArgb(30, 0, 200, 220))
        }
            Canvas.SetLeft(colRect, cx - dCx / 2) : Canvas.SetTop(colRect, cy - dCy / 2)
            cvModel.Children.Add(colRect)
        Next

        ' Ghi chú kích thước Lx × Ly
        AddModelText($"Lx={CIntSafe(txtLx.Text, 2000)}", toCX(0), toCY(+hy) - 18)
        AddModelText($"Ly={CIntSafe(txtLy.Text, 1800)}", toCX(+hx) + 6, toCY(0))
    End Sub

    ' Vẽ ký hiệu giằng
    Private Sub DrawBeamLine(x1 As Double, y1 As Double, x2 As Double, y2 As Double, isHorz As Boolean, dir As Integer)
        ' The bracket offset is a fixed 16 px, independent of scale. dir −1 moves up or left on
        ' the canvas, and +1 moves down or right.
        Dim d As Double = 16.0 * dir
        If isHorz Then
            AddModelLine(x1, y1, x1, y1 + d, Colors.LightGreen, 1.0)
            AddModelLine(x2, y1, x2, y1 + d, Colors.LightGreen, 1.0)
            AddModelLine(x1, y1 + d, x2, y1 + d, Colors.Salmon, 1.5)
        Else
            AddModelLine(x1, y1, x1 + d, y1, Colors.LightGreen, 1.0)
            AddModelLine(x1, y2, x1 + d, y2, Colors.LightGreen, 1.0)
            AddModelLine(x1 + d, y1, x1 + d, y2, Colors.Salmon, 1.5)
        End If
    End Sub

    Private Sub AddModelLine(x1 As Double, y1 As Double, x2 As Double, y2 As Double,
                              clr As Color, thick As Double)
        Dim ln As New Line() With {
            .X1 = x1, .Y1 = y1, .X2 = x2, .Y2 = y2,
            .Stroke = New SolidColorBrush(clr), .StrokeThickness = thick
        }
        cvModel.Children.Add(ln)
    End Sub

    Private Sub AddModelText(txt As String, x As Double, y As Double)
        Dim tb As New TextBlock() With {.Text = txt,
            .Foreground = New SolidColorBrush(Color.FromRgb(140, 180, 200)),
            .FontSize = 11}
        ' The −20 px shift places short labels roughly centred on x.
        Canvas.SetLeft(tb, x - 20) : Canvas.SetTop(tb, y)
        cvModel.Children.Add(tb)
    End Sub

    ' ═══════════════════════════════════════════════════════════════
    '  PILE GRID (DataGrid)
    ' ═══════════════════════════════════════════════════════════════

    Private Sub LoadPileGrid(piles As List(Of PilePosition))
        Dim rows As New List(Of PileRow)()
        Dim stt As Integer = 1
        ' Row numbers are regenerated from 1 in list order; the stored pile positions carry only X
        ' and Y.
        For Each p In piles : rows.Add(New PileRow With {.Stt = stt, .X = p.X, .Y = p.Y}) : stt += 1 : Next
        ' Setting ItemsSource to Nothing first forces the grid to rebind, even when the same list
        ' instance is assigned again.
        dgPiles.ItemsSource = Nothing : dgPiles.ItemsSource = rows
    End Sub

    Private Function GetPileRows() As List(Of PilePosition)
        Dim result As New List(Of PilePosition)()
        ' The grid's ItemsSource is expected to be a List(Of PileRow). Anything else, or no
        ' source, is read as zero piles.
        Dim rows = TryCast(dgPiles.ItemsSource, List(Of PileRow))
        If rows Is Nothing Then Return result
        For Each r In rows : result.Add(New PilePosition(r.X, r.Y)) : Next
        Return result
    End Function

    Private Sub RefreshSttColumn()
        Dim rows = TryCast(dgPiles.ItemsSource, List(Of PileRow))
        If rows Is Nothing Then Return
        For i = 0 To rows.Count - 1 : rows(i).Stt = i + 1 : Next
        ' Items.Refresh makes the grid re-read the renumbered rows.
        dgPiles.Items.Refresh()
    End Sub

    ''' <summary>
    ''' Applies all four check boxes in one call, for LoadData. The individual Changed handlers
    ''' below keep the boxes in sync during editing.
    ''' </summary>
    Private Sub SyncGroupBoxEnabled()
        grpTopBar.IsEnabled = chkHaveTopBar.IsChecked.GetValueOrDefault(False)
        grpMidBar.IsEnabled = chkHaveMidBar.IsChecked.GetValueOrDefault(False)
        grpTypicalBar.IsEnabled = chkHaveTypicalBar.IsChecked.GetValueOrDefault(False)
        grpBasementFloor.IsEnabled = chkHaveBasementFloor.IsChecked.GetValueOrDefault(False)
    End Sub

    ' ═══════════════════════════════════════════════════════════════
    '  EVENT HANDLERS
    ' ═══════════════════════════════════════════════════════════════

    Private Sub rdoSoCanh_Checked(sender As Object, e As RoutedEventArgs)
        ' This handler does not check _suppressDraw itself, because UpdateShapeVisibility does.
        UpdateShapeVisibility()
    End Sub

    Private Sub rdoPhuong_Checked(sender As Object, e As RoutedEventArgs)
        If _suppressDraw Then Return
        DrawModel()
    End Sub

    Private Sub cvThumb_Click(sender As Object, e As MouseButtonEventArgs)
        ' Clicking a thumbnail checks its direction radio, and rdoPhuong_Checked then redraws the
        ' plan.
        If sender Is cvThumb1 Then rdoPhuong1.IsChecked = True
        If sender Is cvThumb2 Then rdoPhuong2.IsChecked = True
        If sender Is cvThumb3 Then rdoPhuong3.IsChecked = True
        If sender Is cvThumb4 Then rdoPhuong4.IsChecked = True
    End Sub

    ' Kích thước đài thay đổi → vẽ lại hình học và canvas
    Private Sub DimText_Changed(sender As Object, e As TextChangedEventArgs)
        If _suppressDraw Then Return
        DrawModel()
    End Sub

    ' Giằng thay đổi → vẽ lại
    Private Sub Beam_Changed(sender As Object, e As RoutedEventArgs)
        If _suppressDraw Then Return
        DrawModel()
    End Sub

    Private Sub chkHaveTopBar_Changed(sender As Object, e As RoutedEventArgs)
        grpTopBar.IsEnabled = chkHaveTopBar.IsChecked.GetValueOrDefault(False)
    End Sub
    Private Sub chkHaveMidBar_Changed(sender As Object, e As RoutedEventArgs)
        grpMidBar.IsEnabled = chkHaveMidBar.IsChecked.GetValueOrDefault(False)
    End Sub
    Private Sub chkHaveTypicalBar_Changed(sender As Object, e As RoutedEventArgs)
        grpTypicalBar.IsEnabled = chkHaveTypicalBar.IsChecked.GetValueOrDefault(False)
    End Sub
    Private Sub chkHaveBasementFloor_Changed(sender As Object, e As RoutedEventArgs)
        grpBasementFloor.IsEnabled = chkHaveBasementFloor.IsChecked.GetValueOrDefault(False)
    End Sub

    ' ── QUẢN LÝ DANH SÁCH CỘT ───────────────────────────────────────
    Private Sub RefreshColList()
        lstColumns.Items.Clear()
        For Each c In _columns
            ' Each entry shows Cx, Cy, X and Y, in that order.
            lstColumns.Items.Add($"[{c.Cx}]  [{c.Cy}]  [{c.X}]  [{c.Y}]")
        Next
    End Sub

    Private Sub LoadColumnToFields(col As ColumnData)
        ' Stores the previous flag instead of setting it False, so a call made during LoadData
        ' does not re-enable drawing early.
        Dim old = _suppressDraw : _suppressDraw = True
        txtColCx.Text = col.Cx.ToString()
        txtColCy.Text = col.Cy.ToString()
        txtColX.Text = col.X.ToString()
        txtColY.Text = col.Y.ToString()
        txtColNcx.Text = col.Ncx.ToString()
        txtColNcy.Text = col.Ncy.ToString()
        chkColIsNotSingle.IsChecked = Not col.IsSingle
        SelectCbo(cboColF1, col.F1)
        txtColSh1.Text = col.Sh1.ToString()
        SelectCbo(cboColF2, col.F2)
        txtColSh2.Text = col.Sh2.ToString()
        SelectCbo(cboColF3, col.F3)
        txtColA3.Text = col.A3.ToString()
        txtColSh3.Text = col.Sh3.ToString()
        ' The second rebar group is visible only for a column that is not single.
        grpColFi2.Visibility = If(Not col.IsSingle, Visibility.Visible, Visibility.Collapsed)
        _suppressDraw = old
    End Sub

    Private Function ReadColFromFields() As ColumnData
        ' Fields that fail to parse fall back to the defaults: 220×220 section, 2×2 bars, Ø22 main
        ' bars, Ø6 ties at 400.
        Return New ColumnData() With {
         .Cx = CIntSafe(txtColCx.Text, 220),
         .Cy = CIntSafe(txtColCy.Text, 220),
         .X = CIntSafe(txtColX.Text, 0),
         .Y = CIntSafe(txtColY.Text, 0),
         .Ncx = CIntSafe(txtColNcx.Text, 2),
         .Ncy = CIntSafe(txtColNcy.Text, 2),
         .IsSingle = Not chkColIsNotSingle.IsChecked.GetValueOrDefault(False),
         .F1 = CboVal(cboColF1, 22),
         .Sh1 = CIntSafe(txtColSh1.Text, 9),
         .F2 = CboVal(cboColF2, 22),
         .Sh2 = CIntSafe(txtColSh2.Text, 9),
         .F3 = CboVal(cboColF3, 6),
         .A3 = CIntSafe(txtColA3.Text, 400),
         .Sh3 = CIntSafe(txtColSh3.Text, 10)
     }
    End Function

    Private Sub lstColumns_SelectionChanged(sender As Object, e As SelectionChangedEventArgs)
        Dim idx = lstColumns.SelectedIndex
        ' Clearing or refilling the list raises this event with −1, which returns here without
        ' touching the fields.
        If idx < 0 OrElse idx >= _columns.Count Then Return
        LoadColumnToFields(_columns(idx))
        DrawModel()
    End Sub

    Private Sub btnThemCot_Click(sender As Object, e As RoutedEventArgs)
        ' The new column is built from whatever the input fields currently hold, so it is a copy
        ' of the edited values, not a blank column.
        Dim newCol = ReadColFromFields()
        _columns.Add(newCol)
        RefreshColList()
        lstColumns.SelectedIndex = _columns.Count - 1
        DrawModel()
    End Sub

    Private Sub btnCapNhatCot_Click(sender As Object, e As RoutedEventArgs)
        Dim idx = lstColumns.SelectedIndex
        If idx < 0 OrElse idx >= _columns.Count Then Return
        _columns(idx) = ReadColFromFields()
        ' The index is kept before RefreshColList clears the selection, so the same row can be
        ' reselected afterwards.
        Dim savedIdx = idx
        RefreshColList()
        lstColumns.SelectedIndex = savedIdx
        DrawModel()
    End Sub

    Private Sub btnXoaCot_Click(sender As Object, e As RoutedEventArgs)
        Dim idx = lstColumns.SelectedIndex
        If idx < 0 OrElse idx >= _columns.Count Then Return
        _columns.RemoveAt(idx)
        RefreshColList()
        If _columns.Count > 0 Then
            ' Selects the neighbour of the removed entry; for example, removing index 2 of 3
            ' selects the new last entry, index 1. When the list becomes empty, the fields keep
            ' the removed column's values.
            lstColumns.SelectedIndex = Math.Min(idx, _columns.Count - 1)
        End If
        DrawModel()
    End Sub

    Private Sub btnChonCotTuCad_Click(sender As Object, e As RoutedEventArgs)
        ' Hiding the window lets the user click in the drawing. Finally shows it again on every
        ' exit, including an early Return after a cancelled pick.
        Me.Hide()
        Try
            ' Reset before picking; each Get_Point2 call is followed by a check of this flag, and
            ' the pick sequence stops as soon as it is set.
            SYS_GET_OUT2 = False
            Dim pt1 = Get_Point2(vbLf & "Chọn cạnh bên trái của đài cọc: ")
            If SYS_GET_OUT2 Then Return
            Dim pt2 = Get_Point2(vbLf & "Chọn cạnh bên dưới của đài cọc: ")
            If SYS_GET_OUT2 Then Return
            Dim pt3 = Get_Point2(vbLf & "Chọn cạnh bên trái và phía dưới của Cột: ")
            If SYS_GET_OUT2 Then Return
            Dim pt4 = Get_Point2(vbLf & "Chọn cạnh bên phải và phía trên của Cột: ")
            If SYS_GET_OUT2 Then Return

            Dim lx As Integer = CIntSafe(txtLx.Text, 2000)
            Dim ly As Integer = CIntSafe(txtLy.Text, 1800)

            ' Results go only into the input fields; the column list changes only through the add
            ' or update buttons. Example: a left edge at X=100 with corners at X=900 and X=1300 on
            ' a 2000 cap gives Cx=400 and X = 1100 − 100 − 1000 = 0, which is centred.
            txtColCx.Text = CInt(Math.Abs(pt3.X - pt4.X)).ToString()
            txtColCy.Text = CInt(Math.Abs(pt3.Y - pt4.Y)).ToString()
            txtColX.Text = CInt(pt3.X / 2.0 + pt4.X / 2.0 - pt1.X - lx / 2).ToString()
            txtColY.Text = CInt(pt3.Y / 2.0 + pt4.Y / 2.0 - pt2.Y - ly / 2).ToString()
        Finally
            Me.Show()
        End Try
    End Sub

    Private Sub chkColIsNotSingle_Changed(sender As Object, e As RoutedEventArgs)
        If grpColFi2 Is Nothing Then Return
        grpColFi2.Visibility = If(chkColIsNotSingle.IsChecked.GetValueOrDefault(False),
                               Visibility.Visible, Visibility.Collapsed)
    End Sub

    Private Sub btnPickVat_Click(sender As Object, e As RoutedEventArgs)
        Me.Hide()
        Try
            SYS_GET_OUT2 = False
            Dim pt1 = Get_Point2(vbLf & "Chọn điểm thứ nhất: ")
            If SYS_GET_OUT2 Then Return
            Dim pt2 = Get_Point2(vbLf & "Chọn điểm thứ hai: ")
            If SYS_GET_OUT2 Then Return
            ' The chamfer lengths are the absolute X and Y distances between the two picked
            ' points, so the pick order does not matter.
            txtLx1.Text = CInt(Math.Abs(pt1.X - pt2.X)).ToString()
            txtLy1.Text = CInt(Math.Abs(pt1.Y - pt2.Y)).ToString()
        Finally
            Me.Show()
        End Try
    End Sub

    Private Sub btnPickDaiKT_Click(sender As Object, e As RoutedEventArgs)
        Me.Hide()
        Try
            SYS_GET_OUT2 = False
            Dim pt1 = Get_Point2(vbLf & "Chọn cạnh bên trái của đài cọc: ")
            If SYS_GET_OUT2 Then Return
            Dim pt2 = Get_Point2(vbLf & "Chọn cạnh bên phải của đài cọc: ")
            If SYS_GET_OUT2 Then Return
            Dim pt3 = Get_Point2(vbLf & "Chọn cạnh phía dưới của đài cọc: ")
            If SYS_GET_OUT2 Then Return
            Dim pt4 = Get_Point2(vbLf & "Chọn cạnh phía trên của đài cọc: ")
            If SYS_GET_OUT2 Then Return
            ' Only the X difference of the left and right picks and the Y difference of the bottom
            ' and top picks are used; the other coordinates are ignored.
            txtLx.Text = CInt(Math.Abs(pt1.X - pt2.X)).ToString()
            txtLy.Text = CInt(Math.Abs(pt3.Y - pt4.Y)).ToString()
        Finally
            Me.Show()
        End Try
    End Sub

    Private Sub btnPickBeamUD_Click(sender As Object, e As RoutedEventArgs)
        Me.Hide()
        Try
            SYS_GET_OUT2 = False
            ' 1. Nhập dữ liệu ban đầu - Click cạnh trái của đài cọc
            Dim pt0 = Get_Point2(vbLf & "Click cạnh trái của đài cọc: ")
            If SYS_GET_OUT2 Then Return

            ' 2. Nhập dữ liệu ban đầu - Click cạnh trái của giằng
            Dim pt1 = Get_Point2(vbLf & "Click cạnh trái của giằng: ")
            If SYS_GET_OUT2 Then Return

            ' 3. Nhập dữ liệu ban đầu - Click cạnh phải của giằng
            Dim pt2 = Get_Point2(vbLf & "Click cạnh phải của giằng: ")
            If SYS_GET_OUT2 Then Return

            ' 4. Chuyển đổi dữ liệu

            ' 4.1. Chiều rộng Bu(D) của giằng (tính theo mm)
            Dim bu As Integer = CInt(Math.Abs(pt1.X - pt2.X))

            ' 4.2. Khoảng cách trên(dưới) - xu(d) (tính theo mm)
            Dim lx As Double = CIntSafe(txtLx.Text, 2000)

            ' Converts the beam centre to an offset from the cap centre. For example, with the
            ' cap's left edge at 0, the beam from 800 to 1020, and Lx = 2000: bu = 220 and xu =
            ' −1000 + 910 = −90.
            Dim xu As Integer = CInt(-lx / 2 + Math.Round((pt2.X + pt1.X) / 2 - pt0.X, 0))

            ' 5. Xuất dữ liệu
            txtBeamBu.Text = bu.ToString
            txtBeamXu.Text = xu.ToString


            ' This button fills the bottom beam as well, with the same width and offset as the top
            ' one.
            txtBeamBd.Text = bu.ToString             ' Bd = Bu
            txtBeamXd.Text = xu.ToString             ' Xd giống Xu
        Finally
            Me.Show()
        End Try
    End Sub

    Private Sub btnPickBeamD_Click(sender As Object, e As RoutedEventArgs)
        Me.Hide()
        Try
            SYS_GET_OUT2 = False
            ' 1. Nhập dữ liệu ban đầu - Click cạnh trái của đài cọc
            Dim pt0 = Get_Point2(vbLf & "Click cạnh trái của đài cọc: ")
            If SYS_GET_OUT2 Then Return

            ' 2. Nhập dữ liệu ban đầu - Click cạnh trái của giằng
            Dim pt1 = Get_Point2(vbLf & "Click cạnh trái của giằng: ")
            If SYS_GET_OUT2 Then Return

            ' 3. Nhập dữ liệu ban đầu - Click cạnh phải của giằng
            Dim pt2 = Get_Point2(vbLf & "Click cạnh phải của giằng: ")
            If SYS_GET_OUT2 Then Return

            ' 4. Chuyển đổi dữ liệu

            ' 4.1. Chiều rộng Bd(D) của giằng (tính theo mm)
            Dim bd As Integer = CInt(Math.Abs(pt1.X - pt2.X))

            ' 4.2. Khoảng cách xd(d) (tính theo mm)
            Dim lx As Double = CIntSafe(txtLx.Text, 2000)

            ' Same conversion as the top-beam pick, but only the bottom beam's fields are written.
            Dim xd As Integer = CInt(-lx / 2 + Math.Round((pt2.X + pt1.X) / 2 - pt0.X, 0))

            ' 5. Xuất dữ liệu
            txtBeamBd.Text = bd.ToString
            txtBeamXd.Text = xd.ToString
        Finally
            Me.Show()
        End Try
    End Sub

    Private Sub btnPickBeamLR_Click(sender As Object, e As RoutedEventArgs)
        Me.Hide()
        Try
            SYS_GET_OUT2 = False
            ' 1. Nhập dữ liệu ban đầu - Click cạnh dưới của đài cọc
            Dim pt0 = Get_Point2(vbLf & "Click cạnh dưới của đài cọc: ")
            If SYS_GET_OUT2 Then Return

            ' 2. Nhập dữ liệu ban đầu - Click cạnh dưới của giằng
            Dim pt1 = Get_Point2(vbLf & "Click cạnh dưới của giằng: ")
            If SYS_GET_OUT2 Then Return

            ' 3. Nhập dữ liệu ban đầu - Click cạnh trên của giằng
            Dim pt2 = Get_Point2(vbLf & "Click cạnh trên của giằng: ")
            If SYS_GET_OUT2 Then Return

            ' 4. Chuyển đổi dữ liệu

            ' 4.1. Chiều rộng Bl(R) của giằng (tính theo mm)
            Dim bd As Integer = CInt(Math.Abs(pt1.Y - pt2.Y))

            ' 4.2. Khoảng cách xl(r) (tính theo mm)
            Dim ly As Double = CIntSafe(txtLy.Text, 1800)

            ' Same conversion along Y, measured from the cap's bottom edge and Ly. Both the left
            ' and right beam fields receive the result.
            Dim xd As Integer = CInt(-ly / 2 + Math.Round((pt2.Y + pt1.Y) / 2 - pt0.Y, 0))

            ' 5. Xuất dữ liệu
            txtBeamBl.Text = bd.ToString
            txtBeamXl.Text = xd.ToString

            txtBeamBr.Text = bd.ToString             ' Br = Bl
            txtBeamXr.Text = xd.ToString             ' Xr giống Xl
        Finally
            Me.Show()
        End Try
    End Sub

    Private Sub btnPickBeamR_Click(sender As Object, e As RoutedEventArgs)
        Me.Hide()
        Try
            SYS_GET_OUT2 = False
            ' 1. Nhập dữ liệu ban đầu - Click cạnh dưới của đài cọc
            Dim pt0 = Get_Point2(vbLf & "Click cạnh dưới của đài cọc: ")
            If SYS_GET_OUT2 Then Return

            ' 2. Nhập dữ liệu ban đầu - Click cạnh dưới của giằng
            Dim pt1 = Get_Point2(vbLf & "Click cạnh dưới của giằng: ")
            If SYS_GET_OUT2 Then Return

            ' 3. Nhập dữ liệu ban đầu - Click cạnh trên của giằng
            Dim pt2 = Get_Point2(vbLf & "Click cạnh trên của giằng: ")
            If SYS_GET_OUT2 Then Return

            ' 4. Chuyển đổi dữ liệu

            ' 4.1. Chiều rộng Bl(R) của giằng (tính theo mm)
            Dim br As Integer = CInt(Math.Abs(pt1.Y - pt2.Y))

            ' 4.2. Khoảng cách xl(r) (tính theo mm)
            Dim ly As Double = CIntSafe(txtLy.Text, 1800)

            ' Same Y conversion as the left/right pick, but only the right beam is written.
            Dim xr As Integer = CInt(-ly / 2 + Math.Round((pt2.Y + pt1.Y) / 2 - pt0.Y, 0))

            ' 5. Xuất dữ liệu
            txtBeamBr.Text = br.ToString
            txtBeamXr.Text = xr.ToString
        Finally
            Me.Show()
        End Try
    End Sub

    Private Sub btnThemCoc_Click(sender As Object, e As RoutedEventArgs)
        Dim rows = TryCast(dgPiles.ItemsSource, List(Of PileRow))
        If rows Is Nothing Then rows = New List(Of PileRow)()
        ' The new pile is placed at the cap centre (0, 0) and numbered after the current last row.
        rows.Add(New PileRow With {.Stt = rows.Count + 1, .X = 0, .Y = 0})
        dgPiles.ItemsSource = Nothing : dgPiles.ItemsSource = rows
        DrawModel()
    End Sub

    Private Sub btnXoaCoc_Click(sender As Object, e As RoutedEventArgs)
        Dim sel = TryCast(dgPiles.SelectedItem, PileRow)
        If sel Is Nothing Then Return
        Dim rows = TryCast(dgPiles.ItemsSource, List(Of PileRow))
        If rows Is Nothing Then Return
        ' Remove takes out the row's own instance, so a second row with equal coordinates stays.
        ' Renumbering then closes the gap in the numbers.
        rows.Remove(sel)
        dgPiles.ItemsSource = Nothing : dgPiles.ItemsSource = rows
        RefreshSttColumn()
        DrawModel()
    End Sub

    Private Sub btnLamMoiCoc_Click(sender As Object, e As RoutedEventArgs)
        Dim defaults As New List(Of PileRow) From {
            New PileRow With {.Stt = 1, .X = -300, .Y = -300},
            New PileRow With {.Stt = 2, .X = -300, .Y = 300},
            New PileRow With {.Stt = 3, .X = 300, .Y = -300},
            New PileRow With {.Stt = 4, .X = 300, .Y = 300}
        }
        dgPiles.ItemsSource = Nothing : dgPiles.ItemsSource = defaults
        DrawModel()
    End Sub

    Private Sub btnXoaHetCoc_Click(sender As Object, e As RoutedEventArgs)
        ' Removing all piles asks for confirmation; any answer other than Yes leaves the grid
        ' unchanged.
        Dim r = MessageBox.Show("Xóa toàn bộ cọc?", "Xác nhận",
                                MessageBoxButton.YesNo, MessageBoxImage.Question)
        If r <> MessageBoxResult.Yes Then Return
        dgPiles.ItemsSource = Nothing
        dgPiles.ItemsSource = New List(Of PileRow)()
        DrawModel()
    End Sub

    ' NHẬP CỌC
    Private Sub btnNhapTuCad_Click(sender As Object, e As RoutedEventArgs)
        Me.Hide()
        Try
            SYS_GET_OUT2 = False

            ' Click cạnh trái của đài cọc
            Dim ptLeft = Get_Point2(vbLf & "Chọn cạnh bên trái của đài cọc: ")
            If SYS_GET_OUT2 Then Return

            ' Click cạnh dưới của đài cọc
            Dim ptBottom = Get_Point2(vbLf & "Chọn cạnh bên dưới của đài cọc: ")
            If SYS_GET_OUT2 Then Return

            ' Chọn điểm tim cọc
            Dim dSelCocTron = Get_Point2_Array2("Chọn các điểm tim cọc: ")
            ' When no pile points are picked, nothing changes; Finally still shows the window
            ' again.
            If dSelCocTron.Count = 0 Then Exit Sub

            ' Chuyển đổi tọa độ
            Dim lx As Integer = CIntSafe(txtLx.Text, 2000)
            Dim ly As Integer = CIntSafe(txtLy.Text, 1800)
            Dim rows = TryCast(dgPiles.ItemsSource, List(Of PileRow))
            If rows Is Nothing Then rows = New List(Of PileRow)()
            For Each pt As Point3d In dSelCocTron
                ' Converts each picked centre to cap-centred mm. For example, a cap left edge at
                ' X=5000, a pile at 5700 and Lx = 2000 give xp = −1000 + 700 = −300.
                Dim xp = CInt(-lx / 2 + pt.X - ptLeft.X)
                Dim yp = CInt(-ly / 2 + pt.Y - ptBottom.Y)
                ' ── Bỏ qua cọc trùng ──
                If Not rows.Any(Function(r) r.X = xp AndAlso r.Y = yp) Then
                    rows.Add(New PileRow With {.Stt = rows.Count + 1, .X = xp, .Y = yp})
                End If
            Next
            dgPiles.ItemsSource = Nothing : dgPiles.ItemsSource = rows
            DrawModel()
        Finally
            Me.Show()
        End Try
    End Sub

    Private Sub dgPiles_CellEditEnding(sender As Object, e As DataGridCellEditEndingEventArgs)
        ' Cancelled edits do not trigger a redraw.
        If e.EditAction <> DataGridEditAction.Commit Then Return
        ' CellEditEnding fires before the edited value is written to the row, so the redraw is
        ' queued at Background priority to run after the commit.
        dgPiles.Dispatcher.BeginInvoke(New Action(Sub() DrawModel()), System.Windows.Threading.DispatcherPriority.Background)
    End Sub

    Private Sub btnLayKhoiLuong_Click(sender As Object, e As RoutedEventArgs)
        Dim data As PilecapDesignData = GetData()

        ' ── Bê tông đài (m³) ──
        Dim volDai As Double = data.Lx / 1000.0 * data.Ly / 1000.0 * data.H / 1000.0

        ' ── Bê tông cổ cột ──
        Dim volCo As Double = 0
        ' Each column stub adds Cx × Cy × HCoCot; for example, 220×220 with HCoCot 1500 adds
        ' 0.0726 m³.
        For Each col As ColumnData In data.Columns
            volCo += col.Cx / 1000.0 * col.Cy / 1000.0 * data.HCoCot / 1000.0
        Next
        Dim volTotal As Double = volDai + volCo

        ' ── Số thanh thép + tổng chiều dài (đơn giản cho đài móng) ──
        Dim nx As Integer = If(data.Axb <> 0, CInt(Math.Floor(data.Ly / data.Axb) + 1), 0)   ' số thanh theo chiều X
        Dim ny As Integer = If(data.Ayb <> 0, CInt(Math.Floor(data.Lx / data.Ayb) + 1), 0)   ' số thanh theo chiều Y

        ' Each bar is the cap length plus a bend at both ends; for example, 2000 + 2×200 = 2400
        ' mm.
        Dim lx As Double = data.Lx + 2 * data.BendLength
        Dim ly As Double = data.Ly + 2 * data.BendLength

        Dim wx As Double = RebarWeightKg(data.Fxb, lx) * nx
        Dim wy As Double = RebarWeightKg(data.Fyb, ly) * ny
        Dim wTotal As Double = wx + wy

        Dim msg As String =
        $"═══ KHỐI LƯỢNG SƠ BỘ ĐÀI MÓNG ═══{Environment.NewLine}" &
        $"Đài:  {data.Lx} × {data.Ly} × {data.H} mm{Environment.NewLine}" &
        $"• BT đài:      {volDai:F3} m³{Environment.NewLine}" &
        $"• BT cổ cột:   {volCo:F3} m³{Environment.NewLine}" &
        $"• BT tổng:     {volTotal:F3} m³{Environment.NewLine}{Environment.NewLine}" &
        $"• Thép đáy X  Ø{data.Fxb}a{data.Axb}: {nx} thanh × {lx:F0} mm = {wx:F1} kg{Environment.NewLine}" &
        $"• Thép đáy Y  Ø{data.Fyb}a{data.Ayb}: {ny} thanh × {ly:F0} mm = {wy:F1} kg{Environment.NewLine}" &
        $"• Thép đáy tổng:  {wTotal:F1} kg"

        MessageBox.Show(msg, "Khối lượng sơ bộ", MessageBoxButton.OK, MessageBoxImage.Information)
    End Sub

    Private Shared Function RebarWeightKg(d As Integer, L As Double) As Double
        ' Mass is the bar's cross-section area in m² times 7850 kg/m³ times its length in m. For
        ' Ø10, that is 0.617 kg per metre, so a 2400 mm bar weighs about 1.48 kg, and 13 bars
        ' about 19.2 kg.
        Return Math.PI / 4.0 * (d / 1000.0) ^ 2 * 7850 * L / 1000.0
    End Function

    Private Sub btnLuu_Click(sender As Object, e As RoutedEventArgs)
        ' Without a key from LoadData there is no target design, so the click does nothing.
        If String.IsNullOrEmpty(_currentColKey) Then Return
        Dim data = GetData()
        _khungForm.SaveFoundationDesign(_currentColKey, data)
    End Sub

    Private Sub btnDong_Click(sender As Object, e As RoutedEventArgs)
        Me.Hide()
    End Sub

    Protected Overrides Sub OnClosing(e As System.ComponentModel.CancelEventArgs)
        ' Cancelling the close keeps the window instance alive for reuse; it is only hidden.
        e.Cancel = True : Me.Hide()
    End Sub

    ' ═══════════════════════════════════════════════════════════════
    '  HELPERS
    ' ═══════════════════════════════════════════════════════════════

    Private Shared Function CIntSafe(s As String, def As Integer) As Integer
        ' Returns the default for blank, non-integer, decimal or out-of-range text.
        Dim v As Integer : Return If(Integer.TryParse(s, v), v, def)
    End Function

    Private Shared Function CboVal(cbo As ComboBox, def As Integer) As Integer
        ' An empty selection, or an item that does not parse as an integer, yields the given
        ' default.
        If cbo.SelectedItem Is Nothing Then Return def
        Dim v As Integer : Return If(Integer.TryParse(cbo.SelectedItem.ToString(), v), v, def)
    End Function

    Private Shared Sub SelectCbo(cbo As ComboBox, value As Integer)
        Dim s As String = value.ToString()
        For i As Integer = 0 To cbo.Items.Count - 1
            ' Compares by text against the listed sizes. If the value is not found, the combo box
            ' keeps its current selection, such as the defaults from InitComboBoxes.
            If cbo.Items(i).ToString() = s Then cbo.SelectedIndex = i : Exit Sub
        Next
    End Sub

End Class
End Namespace

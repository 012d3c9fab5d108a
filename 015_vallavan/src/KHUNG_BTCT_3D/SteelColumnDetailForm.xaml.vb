' Shows a dialog for editing one column's reinforcement on one story and builds a new
' SteelColumnStoryData from the user's choices. The caller must call Initialize before the window
' loads, since Window_Loaded reads the stored size and existing data to fill the combo boxes and
' text boxes. While controls are being filled, the _loading flag suppresses redraws; after that,
' bar edits redraw a scaled cross-section preview on cvSection. The Apply button writes the result
' into ResultData and ApplyToUpperFloors and closes with DialogResult True, while Cancel closes
' with False.
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Shapes
Imports System.Windows.Media

Namespace KHUNG_BTCT_3D
    Partial Public Class SteelColumnDetailForm
        Inherits Window

#Region "Fields"

        Private _colKey As String
        Private _storyId As String
        ''' <summary>
        ''' Dereferenced without a null check in Window_Loaded, so Initialize must supply a non-null
        ''' value.
        ''' </summary>
        Private _existing As SteelColumnStoryData
        Private _b As Double
        Private _h As Double
        ''' <summary>
        ''' Starts True so DrawSectionPreview does nothing until Window_Loaded has filled every
        ''' control and cleared it.
        ''' </summary>
        Private _loading As Boolean = True

        ''' <summary>
        ''' Set only by btnApDung_Click; stays Nothing when the dialog is cancelled or closed
        ''' another way.
        ''' </summary>
        Public Property ResultData As SteelColumnStoryData
        Public Property ApplyToUpperFloors As Boolean = False

#End Region

#Region "Constructor"

        Public Sub New()
            InitializeComponent()
        End Sub

        ''' <summary>
        ''' Only stores values; all control filling happens later in Window_Loaded. The story name
        ''' goes into Tag, and the title falls back to storyId when Tag is Nothing.
        ''' </summary>
        Public Sub Initialize(colKey As String, storyId As String, tenTang As String,
                              b As Double, h As Double,
                              existing As SteelColumnStoryData)
            _colKey = colKey
            _storyId = storyId
            _existing = existing
            _b = b
            _h = h
            Me.Tag = tenTang
        End Sub

#End Region

#Region "ComboBox Data"

        ''' <summary>
        ''' Fixed choices for the combo boxes; a stored value missing from these lists is replaced
        ''' by the first entry when the dialog opens.
        ''' </summary>
        Private ReadOnly _fiBars() As Integer = {12, 14, 16, 18, 20, 22, 25, 28, 32}
        Private ReadOnly _fiDais() As Integer = {6, 8, 10, 12}
        Private ReadOnly _nBars() As Integer = {2, 3, 4, 5, 6, 7, 8}

#End Region

#Region "Window Initialization"

        Private Sub Window_Loaded(sender As Object, e As RoutedEventArgs) Handles Me.Loaded
            _loading = True
            Dim ten = If(Me.Tag?.ToString(), _storyId)
            lblTitle.Text = _colKey & " — Tầng " & ten
            Me.Title = "Bố trí thép cột " & _colKey & " — " & ten

            lblB.Text = CInt(_b).ToString() & " mm"
            lblH.Text = CInt(_h).ToString() & " mm"

            For Each fi In _fiBars
                cboFiMain.Items.Add(fi)
                cboFiSub.Items.Add(fi)
            Next
            For Each fi In _fiDais
                cboFiDai.Items.Add(fi)
                cboFiDaiPhu.Items.Add(fi)
            Next
            For Each n In _nBars
                cboNCx.Items.Add(n)
                cboNCy.Items.Add(n)
            Next

            ' Radio buttons map KieuBoTri 1, 2 and 3; any other stored value leaves all three
            ' unchecked, which the preview and Apply then treat as layout 1.
            Dim bar = _existing.Bar
            Dim stir = _existing.Stirrup
            rdoDeu.IsChecked = (bar.KieuBoTri = 1)
            rdoTapCx.IsChecked = (bar.KieuBoTri = 2)
            rdoTapCy.IsChecked = (bar.KieuBoTri = 3)
            SetCombo(cboFiMain, bar.FiMain)
            SetCombo(cboFiSub, bar.FiSub)
            chkFiSub.IsChecked = bar.UseSubFi
            cboFiSub.IsEnabled = bar.UseSubFi
            SetCombo(cboNCx, bar.NCx)
            SetCombo(cboNCy, bar.NCy)

            SetCombo(cboFiDai, stir.FiMain)
            txtA1.Text = stir.A1.ToString()
            ' A zero or negative A3 shows as an empty box; on Apply an empty box parses to the
            ' default 0, so the value round-trips.
            txtA3.Text = If(stir.A3 > 0, stir.A3.ToString(), "")
            txtA2.Text = stir.A2.ToString()
            SetCombo(cboFiDaiPhu, stir.SubFi)
            txtSubA.Text = stir.SubA.ToString()
            txtSubNx.Text = stir.SubNx.ToString()
            txtSubNy.Text = stir.SubNy.ToString()

            ' Redraw is called explicitly here because change events raised while filling the
            ' combos were ignored under _loading.
            _loading = False
            DrawSectionPreview()
        End Sub

        ''' <summary>
        ''' Selects the first item equal to value; if none matches, falls back to index 0, so a
        ''' stored 15 among {12, 14, ...} shows as 12.
        ''' </summary>
        Private Sub SetCombo(cb As ComboBox, value As Integer)
            For i = 0 To cb.Items.Count - 1
                If CInt(cb.Items(i)) = value Then
                    cb.SelectedIndex = i
                    Return
                End If
            Next
            If cb.Items.Count > 0 Then cb.SelectedIndex = 0
        End Sub

        ''' <summary>
        ''' Returns defaultVal only when nothing is selected; otherwise the selected item is
        ''' converted with CInt.
        ''' </summary>
        Private Function GetComboInt(cb As ComboBox, defaultVal As Integer) As Integer
            If cb.SelectedItem Is Nothing Then Return defaultVal
            Return CInt(cb.SelectedItem)
        End Function

        ''' <summary>
        ''' Blank, non-numeric or out-of-range text all return defaultVal, after trimming
        ''' surrounding spaces.
        ''' </summary>
        Private Function GetTextInt(tb As TextBox, defaultVal As Integer) As Integer
            Dim v As Integer
            If Integer.TryParse(tb.Text.Trim(), v) Then Return v
            Return defaultVal
        End Function

#End Region

#Region "Section Preview"

        ''' <summary>
        ''' No _loading check is needed because DrawSectionPreview returns on its own while loading.
        ''' </summary>
        Private Sub chkFiSub_Checked(sender As Object, e As RoutedEventArgs)
            cboFiSub.IsEnabled = True
            DrawSectionPreview()
        End Sub

        Private Sub chkFiSub_Unchecked(sender As Object, e As RoutedEventArgs)
            cboFiSub.IsEnabled = False
            DrawSectionPreview()
        End Sub

        Private Sub OnBarParamChanged(sender As Object, e As RoutedEventArgs)
            If _loading Then Return
            DrawSectionPreview()
        End Sub

        ''' <summary>
        ''' Stirrup edits trigger no redraw here; the preview picks up current stirrup values on the
        ''' next bar-driven redraw.
        ''' </summary>
        Private Sub OnStirrupParamChanged(sender As Object, e As RoutedEventArgs)
            ' Đai thép cột: không hiển thị stirrup trên preview
        End Sub

        ''' <summary>
        ''' Vẽ tiết diện cột:
        ''' - Khung tiết diện (outer border)
        ''' - Đường norlazo đai bên trong
        ''' - Đai phụ
        ''' - Vị trí cốt thép chính và cốt phụ
        ''' </summary>
        Private Sub DrawSectionPreview()
            ' A zero or negative section size would make the scale infinite or negative, so
            ' nothing is drawn.
            If _loading Then Return
            If _b <= 0 OrElse _h <= 0 Then Return

            cvSection.Children.Clear()
            Dim cw = cvSection.Width
            Dim ch = cvSection.Height
            Const pad As Double = 14
            ' One uniform scale fits the section inside the canvas minus padding; e.g. a 200x200
            ' canvas with b=400, h=600 gives scaleX 0.43, scaleY 0.287, so sc=0.287 and height
            ' fills 172 px.
            Dim scaleX = (cw - 2 * pad) / _b
            Dim scaleY = (ch - 2 * pad) / _h
            Dim sc = Math.Min(scaleX, scaleY)

            Dim secW = _b * sc
            Dim secH = _h * sc
            Dim secX = (cw - secW) / 2
            Dim secY = (ch - secH) / 2

            ' Khung tiết diện
            Dim outerRect = New Rectangle With {
                .Width = secW, .Height = secH,
                .Fill = New SolidColorBrush(Color.FromRgb(45, 60, 78)),
                .Stroke = New SolidColorBrush(Color.FromRgb(74, 158, 218)),
                .StrokeThickness = 1.5
            }
            Canvas.SetLeft(outerRect, secX)
            Canvas.SetTop(outerRect, secY)
            cvSection.Children.Add(outerRect)

            ' Cover of 40 mm in section units; the stirrup outline is inset by it, and its stroke
            ' width is the stirrup diameter scaled, never under 1 px.
            Const c As Double = 40
            Dim cPx = c * sc
            Dim nCx = GetComboInt(cboFiDai, 8)
            Dim cnPx = nCx * sc

            ' ===== ĐƯỜNG NORLAZO ĐAI =====
            Dim gL As Double = secX + cPx
            Dim gR As Double = secX + secW - cPx
            Dim gT As Double = secY + cPx
            Dim gB As Double = secY + secH - cPx
            Dim gW As Double = gR - gL
            Dim gH As Double = gB - gT

            ' Skipped when the cover eats the whole section, e.g. a section 80 mm or narrower.
            If gW > 0 AndAlso gH > 0 Then
                Dim geomRect = New Rectangle With {
                    .Width = gW, .Height = gH,
                    .Fill = Nothing,
                    .Stroke = New SolidColorBrush(Color.FromRgb(255, 190, 40)),
                    .StrokeThickness = Math.Max(1, cnPx)
                }
                Canvas.SetLeft(geomRect, gL)
                Canvas.SetTop(geomRect, gT)
                cvSection.Children.Add(geomRect)
            End If

            ' ===== ĐAI PHỤ BÊN TRONG GEO =====
            Dim subNx = GetTextInt(txtSubNx, 0)
            Dim subNy = GetTextInt(txtSubNy, 0)
            Dim subStirBrush = New SolidColorBrush(Color.FromRgb(255, 160, 60))

            ' Vẽ đường dọc cho đai phụ (X direction): Nx đường theo chiều ngang
            For i = 1 To subNx
                ' Sub-stirrup lines divide the stirrup outline evenly; subNx=2 puts lines at 1/3
                ' and 2/3 of its width.
                Dim xLine = gL + gW * i / (subNx + 1)
                DrawLine(cvSection, xLine, gT, xLine, gB, subStirBrush, 1.0)
            Next
            ' Vẽ đường ngang cho đai phụ (Y direction): Ny đường theo chiều dọc
            For i = 1 To subNy
                Dim yLine = gT + gH * i / (subNy + 1)
                DrawLine(cvSection, gL, yLine, gR, yLine, subStirBrush, 1.0)
            Next

            ' ===== VỊ TRÍ CỐT THÉP CHÍNH TÂM (actual bar position) =====
            Dim nCxMain = GetComboInt(cboNCx, 4)
            Dim nCyMain = GetComboInt(cboNCy, 4)
            Dim fiMain = GetComboInt(cboFiMain, 18)
            Dim useSubFi = chkFiSub.IsChecked
            Dim fiSubVal = If(useSubFi, GetComboInt(cboFiSub, 16), 0)

            ' Unchecked or indeterminate radio buttons fall through to layout 1.
            Dim kieu As Integer = If(rdoTapCx.IsChecked, 2, If(rdoTapCy.IsChecked, 3, 1))

            ' Bar center: corner center + c + fiDai + fiMain/2
            Dim cBar = (c + nCx + fiMain / 2) * sc

            ' 4 corner actual centers
            Dim acX1 = secX + cBar
            ' Bar centres sit cover + stirrup diameter + half main diameter inside the edge; 40 +
            ' 8 + 9 = 57 mm for Ø8 stirrups and Ø18 bars.
            Dim acX2 = secX + secW - cBar
            Dim acY1 = secY + cBar
            Dim acY2 = secY + secH - cBar

            ' Dot radius follows the bar size but is clamped to 2.5–6 px so dots stay visible and
            ' don't merge.
            Dim rMain = Math.Max(2.5, Math.Min(fiMain * sc / 2.0, 6))
            Dim dotBrush = New SolidColorBrush(Color.FromRgb(74, 219, 122))

            ' Build bar positions by layout type
            Dim geoPositions As New List(Of Point)
            Dim gcX1 = acX1 : Dim gcX2 = acX2 : Dim gcY1 = acY1 : Dim gcY2 = acY2
            Select Case kieu
                Case 1 ' Deu
                    AddRowPoints(geoPositions, nCxMain, gcX1, gcX2, gcY1)
                    AddRowPoints(geoPositions, nCxMain, gcX1, gcX2, gcY2)
                    ' Layout 1: full top and bottom rows of nCx bars plus nCy−2 interior bars per
                    ' side; nCx=4, nCy=4 gives 8 + 2 + 2 = 12 bars.
                    AddColPoints(geoPositions, nCyMain - 2, gcX1, gcY1, gcY2, True)
                    AddColPoints(geoPositions, nCyMain - 2, gcX2, gcY1, gcY2, True)
                Case 2 ' tap_cx
                    AddRowPoints(geoPositions, nCxMain, gcX1, gcX2, gcY1)
                    AddRowPoints(geoPositions, nCxMain, gcX1, gcX2, gcY2)
                    ' Corners here repeat the row end points and are removed by the duplicate
                    ' filter below, so nCx=4 yields 8 bars.
                    geoPositions.Add(New Point(gcX1, gcY1))
                    geoPositions.Add(New Point(gcX1, gcY2))
                    geoPositions.Add(New Point(gcX2, gcY1))
                    geoPositions.Add(New Point(gcX2, gcY2))
                Case 3 ' tap_cy
                    ' Layout 3: each side column already includes its ends, so the added corners
                    ' are again removed as duplicates.
                    AddColPoints(geoPositions, nCyMain, gcX1, gcY1, gcY2, False)
                    AddColPoints(geoPositions, nCyMain, gcX2, gcY1, gcY2, False)
                    geoPositions.Add(New Point(gcX1, gcY1))
                    geoPositions.Add(New Point(gcX2, gcY1))
                    geoPositions.Add(New Point(gcX1, gcY2))
                    geoPositions.Add(New Point(gcX2, gcY2))
            End Select

            ' Remove duplicate positions
            Dim allPositions As New List(Of Point)
            ' Points closer than 1.5 px on both axes count as one bar, which removes repeated
            ' corners; the first occurrence is kept.
            For Each pos In geoPositions
                If Not allPositions.Any(Function(u) Math.Abs(u.X - pos.X) < 1.5 AndAlso
                                                     Math.Abs(u.Y - pos.Y) < 1.5) Then
                    allPositions.Add(pos)
                End If
            Next

            For Each pos In allPositions
                DrawBarDot(cvSection, pos.X, pos.Y, rMain, dotBrush)
            Next

            ' ===== CỐT PHỤ — ĐỈNH ĐAI PHỤ =====
            Dim phuBrush = New SolidColorBrush(Color.FromRgb(255, 160, 60))
            ' Sub-stirrup corner bars are drawn at the main bar rows and columns, at the same
            ' positions as the sub-stirrup lines, and are not counted in the summary.
            Dim rPhu = Math.Max(2.0, fiMain * sc / 3.5)

            ' Đỉnh đai phụ — phía TRÊN, phía DƯỚI
            For i = 1 To subNx
                Dim barX = gL + gW * i / (subNx + 1)
                DrawBarDot(cvSection, barX, acY1, rPhu, phuBrush)
                DrawBarDot(cvSection, barX, acY2, rPhu, phuBrush)
            Next

            ' Đỉnh đai phụ — phía TRÁI, PHẢI
            For i = 1 To subNy
                Dim barY = gT + gH * i / (subNy + 1)
                DrawBarDot(cvSection, acX1, barY, rPhu, phuBrush)
                DrawBarDot(cvSection, acX2, barY, rPhu, phuBrush)
            Next

            ' The summary count covers only the deduplicated main bars.
            Dim nBarsMain = allPositions.Count

            ' ===== LABEL SUMMARY =====
            Dim summary = $"{nBarsMain}Ø{fiMain}"
            ' The sub diameter appears only when the checkbox is ticked; the label shows no count
            ' for sub bars.
            If useSubFi AndAlso fiSubVal > 0 Then
                summary &= $" + phụ Ø{fiSubVal}"
            End If
            lblBarSummary.Text = summary
        End Sub

        ''' <summary>
        ''' n=1 puts one bar at mid-span; otherwise ends are included with even spacing, e.g. n=4
        ''' from 0 to 300 gives 0, 100, 200, 300.
        ''' </summary>
        Private Shared Sub AddRowPoints(pts As List(Of Point), n As Integer, xL As Double, xR As Double, y As Double)
            If n <= 0 Then Return
            If n = 1 Then
                pts.Add(New Point((xL + xR) / 2, y))
            Else
                For i = 0 To n - 1
                    pts.Add(New Point(xL + (xR - xL) * i / (n - 1), y))
                Next
            End If
        End Sub

        ''' <summary>
        ''' Interior mode excludes the end points: n=2 between 0 and 300 gives 100 and 200.
        ''' End-inclusive mode spaces like AddRowPoints.
        ''' </summary>
        Private Shared Sub AddColPoints(pts As List(Of Point), n As Integer, x As Double, yT As Double, yB As Double, interior As Boolean)
            Dim ni = If(interior, n, n)
            If ni <= 0 Then Return
            If interior Then
                Dim total = ni + 1
                For i = 1 To ni
                    pts.Add(New Point(x, yT + (yB - yT) * i / total))
                Next
            Else
                If ni = 1 Then
                    pts.Add(New Point(x, (yT + yB) / 2))
                Else
                    For i = 0 To ni - 1
                        pts.Add(New Point(x, yT + (yB - yT) * i / (ni - 1)))
                    Next
                End If
            End If
        End Sub

        ''' <summary>
        ''' Offsets by r because Canvas.SetLeft/SetTop position the ellipse's top-left corner, not
        ''' its centre.
        ''' </summary>
        Private Shared Sub DrawBarDot(target As Canvas, cx As Double, cy As Double, r As Double, fill As Brush)
            Dim dot = New Ellipse With {.Width = r * 2, .Height = r * 2, .Fill = fill}
            Canvas.SetLeft(dot, cx - r)
            Canvas.SetTop(dot, cy - r)
            target.Children.Add(dot)
        End Sub

        Private Shared Sub DrawLine(target As Canvas, x1 As Double, y1 As Double, x2 As Double, y2 As Double, stroke As Brush, thickness As Double)
            Dim ln = New Line With {
                .X1 = x1, .Y1 = y1, .X2 = x2, .Y2 = y2,
                .Stroke = stroke, .StrokeThickness = thickness
            }
            target.Children.Add(ln)
        End Sub

#End Region

#Region "Apply / Close"

        ''' <summary>
        ''' Starts from a fresh object, so nothing from the existing data is carried over except
        ''' what the controls hold. Each field falls back to a fixed default when its control is
        ''' empty or unparsable.
        ''' </summary>
        Private Sub btnApDung_Click(sender As Object, e As RoutedEventArgs)
            Dim result As New SteelColumnStoryData With {.HasDesign = True}
            Dim bar = result.Bar
            bar.KieuBoTri = If(rdoTapCx.IsChecked, 2, If(rdoTapCy.IsChecked, 3, 1))
            bar.FiMain = GetComboInt(cboFiMain, 18)
            bar.UseSubFi = chkFiSub.IsChecked
            bar.FiSub = If(bar.UseSubFi, GetComboInt(cboFiSub, 16), 0)
            bar.NCx = GetComboInt(cboNCx, 4)
            bar.NCy = GetComboInt(cboNCy, 4)

            Dim stir = result.Stirrup
            stir.FiMain = GetComboInt(cboFiDai, 8)
            ' Distribution type is always written as 1; the dialog has no control for it.
            stir.KieuPhanBo = 1
            stir.A1 = GetTextInt(txtA1, 150)
            stir.A3 = GetTextInt(txtA3, 0)
            stir.A2 = GetTextInt(txtA2, 200)
            stir.SubFi = GetComboInt(cboFiDaiPhu, 8)
            stir.SubA = GetTextInt(txtSubA, 400)
            stir.SubNx = GetTextInt(txtSubNx, 0)
            stir.SubNy = GetTextInt(txtSubNy, 0)

            ' Sub-stirrup items: X labels start at 1, Y labels continue after X
            If stir.SubNx > 0 OrElse stir.SubNy > 0 Then
                ' X sub-stirrups are spread over the nCx bars and Y over the nCy bars; Y labels
                ' continue after the X count, so SubNx=2, SubNy=1 gives labels 1, 2 and 3.
                Dim nCx = GetComboInt(cboNCx, 4)
                Dim nCy = GetComboInt(cboNCy, 4)
                result.StirrupsX = BuildSubStirrupItems(stir.SubNx, nCx, 1)
                result.StirrupsY = BuildSubStirrupItems(stir.SubNy, nCy, stir.SubNx + 1)
            End If

            ' The checkbox value is Nullable(Of Boolean); an indeterminate state is assigned
            ' through implicit conversion.
            ResultData = result
            ApplyToUpperFloors = chkApDungTangTren.IsChecked
            Me.DialogResult = True
            Me.Close()
        End Sub

        ''' <summary>
        ''' Build list of SteelStirrupItem for sub-stirrups.
        ''' </summary>
        Private Shared Function BuildSubStirrupItems(count As Integer, nBars As Integer, Optional startLabel As Integer = 1) As List(Of SteelStirrupItem)
            ' Always returns a list, possibly empty, so callers never get Nothing from here.
            Dim items As New List(Of SteelStirrupItem)
            ' Fewer than three bars leave no interior bar index in the range 2..nBars−1, so no
            ' items are built.
            If count <= 0 OrElse nBars < 3 Then Return items
            ' Sub-stirrup positions span bar index 2 .. nBars-1
            Dim rangeStart As Integer = 2
            Dim rangeEnd As Integer = nBars - 1
            For iBar = 1 To count
                Dim barIdx As Integer
                If count = 1 Then
                    barIdx = (rangeStart + rangeEnd) \ 2
                Else
                    ' Spreads count items over bar indices 2..nBars−1 with rounding away from
                    ' zero; nBars=6, count=3 gives 2, 4 (2 + round(1.5)) and 5. When count exceeds
                    ' the range size, indices repeat.
                    barIdx = rangeStart + CInt(Math.Round(CDbl(rangeEnd - rangeStart) * CDbl(iBar - 1) / (count - 1), MidpointRounding.AwayFromZero))
                End If
                ' Every item gets TypeId 2 and references one bar through BarId1; labels run
                ' consecutively from startLabel.
                items.Add(New SteelStirrupItem With {
                    .TypeId = 2,
                    .BarId1 = barIdx,
                    .Label = startLabel + iBar - 1
                })
            Next
            Return items
        End Function

        ''' <summary>
        ''' Leaves ResultData and ApplyToUpperFloors untouched, so the caller should check
        ''' DialogResult before reading them.
        ''' </summary>
        Private Sub btnHuy_Click(sender As Object, e As RoutedEventArgs)
            Me.DialogResult = False
            Me.Close()
        End Sub

#End Region

    End Class
End Namespace

' A dialog for editing the steel reinforcement of one column at one story. The caller first passes
' the column key, story id, display name, section sizes b and h in mm, and the existing data
' through Initialize, then shows the window. On load the option lists are filled, the existing bar
' and stirrup settings are copied into the controls, and a scaled cross-section preview is drawn,
' which redraws when bar settings change. Apply builds a fresh SteelColumnStoryData from the
' controls, stores it and the upper-floor flag in public properties, and closes with DialogResult
' True. Cancel closes with False.
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Media
Imports System.Windows.Shapes

Namespace KHUNG_BTCT_3D
Public Class SteelColumnDetailForm

    Private _colKey    As String
    Private _storyId   As String
    Private _existing  As SteelColumnStoryData
    Private _b         As Double
    Private _h         As Double
    ''' <summary>
    ''' Starts True so that selection-change events raised while Window_Loaded fills the combos do
    ''' not redraw from half-set controls; it is cleared only at the end of loading.
    ''' </summary>
    Private _loading   As Boolean = True

    ''' <summary>
    ''' Filled only by the apply button, so after cancel it keeps whatever value it had before.
    ''' </summary>
    Public Property ResultData      As SteelColumnStoryData
    Public Property ApplyToUpperFloors As Boolean = False

    ''' <summary>
    ''' Each option list feeds two combos: main and secondary bar diameter, main and secondary
    ''' stirrup diameter, and the bar counts along the two directions.
    ''' </summary>
    Private ReadOnly _fiBars() As Integer = {12, 14, 16, 18, 20, 22, 25, 28, 32}
    Private ReadOnly _fiDais() As Integer = {6, 8, 10, 12}
    Private ReadOnly _nBars()  As Integer = {2, 3, 4, 5, 6, 7, 8}

    ''' <summary>
    ''' Must run before the window loads, because Window_Loaded reads _existing.Bar and
    ''' _existing.Stirrup directly. The story display name travels in Tag and falls back to the
    ''' story id when Tag is empty.
    ''' </summary>
    Public Sub Initialize(colKey As String, storyId As String, tenTang As String,
                          b As Double, h As Double, existing As SteelColumnStoryData)
        _colKey   = colKey
        _storyId  = storyId
        _existing = existing
        _b        = b
        _h        = h
        Me.Tag    = tenTang
    End Sub

    Private Sub Window_Loaded(sender As Object, e As RoutedEventArgs) Handles Me.Loaded
        _loading = True

        Dim tenTang As String = If(Me.Tag?.ToString(), _storyId)
        lblTitle.Text = _colKey & " — Tầng " & tenTang
        Me.Title      = "Bố trí thép cột " & _colKey & " — " & tenTang
        lblB.Text     = CInt(_b).ToString() & " mm"
        lblH.Text     = CInt(_h).ToString() & " mm"

        For Each v In _fiBars
            cboFiMain.Items.Add(v)
            cboFiSub.Items.Add(v)
        Next
        For Each v In _fiDais
            cboFiDai.Items.Add(v)
            cboFiDaiPhu.Items.Add(v)
        Next
        For Each v In _nBars
            cboNCx.Items.Add(v)
            cboNCy.Items.Add(v)
        Next

        Dim b_d = _existing.Bar
        Dim s   = _existing.Stirrup
        ' Layout codes: 1 selects the uniform radio, 2 the X-tie radio, and 3 the Y-tie radio; any
        ' other code leaves all three unchecked.
        rdoDeu.IsChecked   = (b_d.KieuBoTri = 1)
        rdoTapCx.IsChecked = (b_d.KieuBoTri = 2)
        rdoTapCy.IsChecked = (b_d.KieuBoTri = 3)

        SetCombo(cboFiMain, b_d.FiMain)
        SetCombo(cboFiSub,  b_d.FiSub)
        chkFiSub.IsChecked = b_d.UseSubFi
        cboFiSub.IsEnabled = b_d.UseSubFi

        SetCombo(cboNCx, b_d.NCx)
        SetCombo(cboNCy, b_d.NCy)

        SetCombo(cboFiDai,    s.FiMain)
        txtA1.Text = s.A1.ToString()
        ' An A3 of zero or less shows as a blank box, which GetTextInt turns back into 0 on apply.
        txtA3.Text = If(s.A3 > 0, s.A3.ToString(), "")
        txtA2.Text = s.A2.ToString()

        SetCombo(cboFiDaiPhu, s.SubFi)
        txtSubA.Text  = s.SubA.ToString()
        txtSubNx.Text = s.SubNx.ToString()
        txtSubNy.Text = s.SubNy.ToString()

        _loading = False
        ' Called after the flag is cleared, because DrawSectionPreview itself returns early while
        ' _loading is True.
        DrawSectionPreview()
    End Sub

    ''' <summary>
    ''' A value missing from the list falls back to the first item. For example, a stored FiSub of 0
    ''' shows as 12, and apply would then save 12 if the secondary bar is enabled.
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

    Private Function GetComboInt(cb As ComboBox, defaultVal As Integer) As Integer
        If cb.SelectedItem Is Nothing Then Return defaultVal
        Return CInt(cb.SelectedItem)
    End Function

    ''' <summary>
    ''' Surrounding spaces are ignored; blank, non-numeric or out-of-range text returns the default.
    ''' </summary>
    Private Function GetTextInt(tb As TextBox, defaultVal As Integer) As Integer
        Dim v As Integer
        If Integer.TryParse(tb.Text.Trim(), v) Then Return v
        Return defaultVal
    End Function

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

    Private Sub OnStirrupParamChanged(sender As Object, e As RoutedEventArgs)
    End Sub

    ' ══════════════════════════════════════════════════════════════════════════
    '  VẼ PREVIEW
    ' ══════════════════════════════════════════════════════════════════════════

    Private Sub DrawSectionPreview()
        ' Nothing is drawn for a zero or negative section, which also keeps the scale division
        ' below from dividing by zero.
        If _loading Then Return
        If _b <= 0 OrElse _h <= 0 Then Return

        cvSection.Children.Clear()

        Dim cW    = cvSection.Width
        Dim cH    = cvSection.Height
        Dim pad   = 14.0
        Dim scX   = (cW - 2 * pad) / _b
        Dim scY   = (cH - 2 * pad) / _h
        ' Uses one uniform scale that fits the section inside a 14 px margin, then centres it. For
        ' a 200×200 canvas with b 300 and h 400: scX 0.573 and scY 0.43 give a scale of 0.43 and a
        ' 129×172 rectangle at (35.5, 14).
        Dim scale = Math.Min(scX, scY)

        Dim dW = _b * scale
        Dim dH = _h * scale
        Dim ox = (cW - dW) / 2
        Dim oy = (cH - dH) / 2

        Dim rect = New Rectangle With {.Width = dW, .Height = dH}
        rect.Fill            = New SolidColorBrush(Color.FromRgb(45, 60, 78))
        rect.Stroke          = New SolidColorBrush(Color.FromRgb(74, 158, 218))
        rect.StrokeThickness = 1.5
        Canvas.SetLeft(rect, ox) : Canvas.SetTop(rect, oy)
        cvSection.Children.Add(rect)

        ' Cover is fixed at 40 mm for the preview; the stirrup outline is drawn at that inset, and
        ' its stroke is the stirrup diameter scaled, but at least 1 px.
        Dim coverMm  = 40.0
        Dim coverPx  = coverMm * scale

        Dim fiDaiMM  = GetComboInt(cboFiDai, 8)
        Dim fiDaiPx  = fiDaiMM * scale

        Dim x0  = ox + coverPx
        Dim x1  = ox + dW - coverPx
        Dim y0  = oy + coverPx
        Dim y1  = oy + dH - coverPx
        Dim iW  = x1 - x0
        Dim iH  = y1 - y0

        If iW > 0 AndAlso iH > 0 Then
            Dim innerRect = New Rectangle With {.Width = iW, .Height = iH}
            innerRect.Fill            = Nothing
            innerRect.Stroke          = New SolidColorBrush(Color.FromRgb(255, 190, 40))
            innerRect.StrokeThickness = Math.Max(1.0, fiDaiPx)
            Canvas.SetLeft(innerRect, x0) : Canvas.SetTop(innerRect, y0)
            cvSection.Children.Add(innerRect)
        End If

        Dim nTapCx = GetTextInt(txtSubNx, 0)
        Dim nTapCy = GetTextInt(txtSubNy, 0)
        Dim tapBrush = New SolidColorBrush(Color.FromRgb(255, 160, 60))
        For i = 1 To nTapCx
            ' Sub-tie lines divide the inner width into nTapCx+1 equal parts. For example, 2 ties
            ' sit at 1/3 and 2/3 of the width.
            Dim lx = x0 + iW * i / (nTapCx + 1)
            DrawLine(cvSection, lx, y0, lx, y1, tapBrush, 1.0)
        Next
        For j = 1 To nTapCy
            Dim ly = y0 + iH * j / (nTapCy + 1)
            DrawLine(cvSection, x0, ly, x1, ly, tapBrush, 1.0)
        Next

        Dim nCx      = GetComboInt(cboNCx, 4)
        Dim nCy      = GetComboInt(cboNCy, 4)
        Dim fiMM     = GetComboInt(cboFiMain, 18)
        Dim useSubFi = chkFiSub.IsChecked
        Dim fiSubMM  = If(useSubFi, GetComboInt(cboFiSub, 16), 0)

        Dim kieuBoTri As Integer = If(rdoTapCx.IsChecked = True, 2,
                                   If(rdoTapCy.IsChecked = True, 3, 1))

        ' Distance from the concrete face to a bar centre: cover, plus stirrup diameter, plus half
        ' the bar. For example, 40 + 8 + 18/2 = 57 mm.
        Dim barOffsetMM = coverMm + fiDaiMM + fiMM / 2.0
        Dim barOffsetPx = barOffsetMM * scale

        Dim barX0 = ox + barOffsetPx
        Dim barX1 = ox + dW - barOffsetPx
        Dim barY0 = oy + barOffsetPx
        Dim barY1 = oy + dH - barOffsetPx

        ' The dot radius follows the scaled bar size but stays between 2.5 and 6 px, so bars
        ' remain visible on small or large sections.
        Dim dotR = Math.Max(2.5, Math.Min(fiMM * scale / 2.0, 6.0))

        Dim barBrush = New SolidColorBrush(Color.FromRgb(74, 219, 122))
        Dim ptsCorner As New List(Of Point)
        Dim cLeft   = barX0
        Dim cRight  = barX1
        Dim cTop    = barY0
        Dim cBot    = barY1

        ' Layout 1 puts nCx bars on the top and bottom rows and nCy-2 interior bars on each side.
        ' Layout 2 uses only the nCx rows plus corners, and layout 3 uses only the nCy side
        ' columns plus corners.
        Select Case kieuBoTri
            Case 1
                AddRowPoints(ptsCorner, nCx, cLeft, cRight, cTop)
                AddRowPoints(ptsCorner, nCx, cLeft, cRight, cBot)
                AddColPoints(ptsCorner, nCy - 2, cLeft, cTop, cBot, True)
                AddColPoints(ptsCorner, nCy - 2, cRight, cTop, cBot, True)
            Case 2
                AddRowPoints(ptsCorner, nCx, cLeft, cRight, cTop)
                AddRowPoints(ptsCorner, nCx, cLeft, cRight, cBot)
                ptsCorner.Add(New Point(cLeft, cTop)) : ptsCorner.Add(New Point(cLeft, cBot))
                ptsCorner.Add(New Point(cRight, cTop)) : ptsCorner.Add(New Point(cRight, cBot))
            Case 3
                AddColPoints(ptsCorner, nCy, cLeft, cTop, cBot, False)
                AddColPoints(ptsCorner, nCy, cRight, cTop, cBot, False)
                ptsCorner.Add(New Point(cLeft, cTop)) : ptsCorner.Add(New Point(cRight, cTop))
                ptsCorner.Add(New Point(cLeft, cBot)) : ptsCorner.Add(New Point(cRight, cBot))
        End Select

        ' Corners added by several calls coincide, so points within 1.5 px are merged. With layout
        ' 1 and nCx = nCy = 4 there are 12 bars; with layout 2 and nCx 4 the four extra corners
        ' merge, leaving 8.
        Dim uniqPts As New List(Of Point)
        For Each p In ptsCorner
            If Not uniqPts.Any(Function(u) Math.Abs(u.X - p.X) < 1.5 AndAlso Math.Abs(u.Y - p.Y) < 1.5) Then
                uniqPts.Add(p)
            End If
        Next

        For Each bp In uniqPts
            DrawBarDot(cvSection, bp.X, bp.Y, dotR, barBrush)
        Next

        Dim tapDotBrush = New SolidColorBrush(Color.FromRgb(255, 160, 60))
        Dim tapDotR     = Math.Max(2.0, fiMM * scale / 3.5)
        ' Tie dots take the x of each tie line but sit on the bar rows barY0/barY1, not on the
        ' stirrup outline.
        For i = 1 To nTapCx
            Dim lx = x0 + iW * i / (nTapCx + 1)
            DrawBarDot(cvSection, lx, barY0, tapDotR, tapDotBrush)
            DrawBarDot(cvSection, lx, barY1, tapDotR, tapDotBrush)
        Next
        For j = 1 To nTapCy
            Dim ly = y0 + iH * j / (nTapCy + 1)
            DrawBarDot(cvSection, barX0, ly, tapDotR, tapDotBrush)
            DrawBarDot(cvSection, barX1, ly, tapDotR, tapDotBrush)
        Next

        ' The summary counts only the merged main bars. For example, "12Ø18", with " + phụ Ø16"
        ' appended when the secondary diameter is enabled.
        Dim totalDef = uniqPts.Count
        Dim summary  = String.Format("{0}Ø{1}", totalDef, fiMM)
        If If(useSubFi, True, False) AndAlso fiSubMM > 0 Then
            summary &= String.Format(" + phụ Ø{0}", fiSubMM)
        End If
        lblBarSummary.Text = summary
    End Sub

    ''' <summary>
    ''' One bar goes to the midpoint; otherwise n bars are spread evenly with both ends included.
    ''' For example, n 3 between 0 and 100 gives 0, 50, 100.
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
    ''' Interior mode leaves out both ends, placing m bars at j/(m+1) of the span; the other mode
    ''' includes both ends like AddRowPoints.
    ''' </summary>
    Private Shared Sub AddColPoints(pts As List(Of Point), n As Integer, x As Double, yT As Double, yB As Double, interior As Boolean)
        If interior Then
            Dim m = n
            If m <= 0 Then Return
            For j = 1 To m
                pts.Add(New Point(x, yT + (yB - yT) * j / (m + 1)))
            Next
        Else
            Dim m = n
            If m <= 0 Then Return
            If m = 1 Then
                pts.Add(New Point(x, (yT + yB) / 2))
            Else
                For j = 0 To m - 1
                    pts.Add(New Point(x, yT + (yB - yT) * j / (m - 1)))
                Next
            End If
        End If
    End Sub

    Private Shared Sub DrawBarDot(targetCanvas As Canvas, cx As Double, cy As Double, r As Double, fill As Brush)
        Dim el = New Ellipse With {.Width = r * 2, .Height = r * 2, .Fill = fill}
        Canvas.SetLeft(el, cx - r) : Canvas.SetTop(el, cy - r)
        targetCanvas.Children.Add(el)
    End Sub

    Private Shared Sub DrawLine(targetCanvas As Canvas, x1 As Double, y1 As Double, x2 As Double, y2 As Double, stroke As Brush, thickness As Double)
        Dim segment As New Line With {.X1 = x1, .Y1 = y1, .X2 = x2, .Y2 = y2, .Stroke = stroke, .StrokeThickness = thickness}
        targetCanvas.Children.Add(segment)
    End Sub

    Private Sub btnApDung_Click(sender As Object, e As RoutedEventArgs)
        ' Builds a new object instead of editing _existing, so the caller's data stays unchanged
        ' unless it takes ResultData.
        Dim d = New SteelColumnStoryData With {.HasDesign = True}

        With d.Bar
            .KieuBoTri = If(rdoTapCx.IsChecked = True, 2,
                         If(rdoTapCy.IsChecked = True, 3, 1))
            .FiMain   = GetComboInt(cboFiMain, 18)
            .UseSubFi = chkFiSub.IsChecked
            .FiSub    = If(.UseSubFi, GetComboInt(cboFiSub, 16), 0)
            .NCx      = GetComboInt(cboNCx, 4)
            .NCy      = GetComboInt(cboNCy, 4)
        End With

        With d.Stirrup
            .FiMain     = GetComboInt(cboFiDai, 8)
            ' The stirrup distribution type is always saved as 1, and blank spacing boxes fall
            ' back to A1 150, A3 0, A2 200 and SubA 400.
            .KieuPhanBo = 1
            .A1         = GetTextInt(txtA1, 150)
            .A3         = GetTextInt(txtA3, 0)
            .A2         = GetTextInt(txtA2, 200)
            .SubFi      = GetComboInt(cboFiDaiPhu, 8)
            .SubA       = GetTextInt(txtSubA, 400)
            .SubNx      = GetTextInt(txtSubNx, 0)
            .SubNy      = GetTextInt(txtSubNy, 0)
        End With

        ' Sub-stirrup lists are built only when some tie count is positive; otherwise StirrupsX
        ' and StirrupsY keep whatever a new SteelColumnStoryData holds.
        If d.Stirrup.SubNx > 0 OrElse d.Stirrup.SubNy > 0 Then
            Dim nCx = GetComboInt(cboNCx, 4)
            Dim nCy = GetComboInt(cboNCy, 4)
            d.StirrupsX = BuildSubStirrupItems(d.Stirrup.SubNx, nCx, 1)
            ' Y-tie labels continue after the X-tie labels. For example, SubNx 2 and SubNy 1 label
            ' the X ties 1 and 2 and the Y tie 3.
            d.StirrupsY = BuildSubStirrupItems(d.Stirrup.SubNy, nCy, d.Stirrup.SubNx + 1)
        End If

        ResultData           = d
        ' A null checkbox state counts as unchecked here.
        ApplyToUpperFloors   = chkApDungTangTren.IsChecked = True
        DialogResult         = True
        Close()
    End Sub

    ''' <summary>
    ''' Bar indices stay within 2..nBars-1, so the two corner bars never get a tie. For example,
    ''' nBars 6 and count 3 give 2, 4, 5 (3.5 rounds away from zero), and count 1 gives (2 + 5) \ 2
    ''' = 3.
    ''' </summary>
    Private Shared Function BuildSubStirrupItems(count As Integer, nBars As Integer, Optional startLabel As Integer = 1) As List(Of SteelStirrupItem)
        Dim result As New List(Of SteelStirrupItem)
        ' With fewer than 3 bars there is no interior bar between the corners, so no items are
        ' produced.
        If count <= 0 OrElse nBars < 3 Then Return result

        Dim xMin = 2
        Dim xMax = nBars - 1
        For i = 1 To count
            Dim barIndex As Integer
            If count = 1 Then
                barIndex = (xMin + xMax) \ 2
            Else
                ' For nBars 8 and count 2, xMin 2 and xMax 7 give bar indices 2 and 7, so the
                ' first and last interior bars are used.
                barIndex = xMin + CInt(Math.Round(CDbl(xMax - xMin) * (i - 1) / (count - 1), MidpointRounding.AwayFromZero))
            End If
            result.Add(New SteelStirrupItem With {
                .TypeId  = 2,
                .BarId1  = barIndex,
                .Label   = startLabel + i - 1
            })
        Next
        Return result
    End Function

    Private Sub btnHuy_Click(sender As Object, e As RoutedEventArgs)
        ' Leaves ResultData untouched so the caller can tell a cancel from an apply by
        ' DialogResult.
        DialogResult = False
        Close()
    End Sub

End Class
End Namespace

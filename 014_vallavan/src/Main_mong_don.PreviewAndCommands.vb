' Draws a live preview of the column bar layout in Pic1, and holds the AutoCAD commands and the
' button that draw a single footing plan. Main1 sets the marker radius rr and splits the Cx and Cy
' counts between opposite sides. It then calls Velop for the top and bottom rows and
' Velop_Vertical for the left and right columns, which all draw through the shared g and rr. Text,
' focus and checkbox handlers update maxsl and rr before they redraw. Drawing a plan runs
' Chuan_Bi_Ve_MD to fill in defaults, then VeMbMD, which picks an insertion point, writes the
' outline with its data and attaches a total steel weight.
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports Microsoft.Win32
Imports System.Math
Imports System.Management

Partial Public Class Main_mong_don
    Inherits System.Windows.Forms.Form

#Region "sub ve mong don"
    ''' <summary>
    ''' Spreads n markers of diameter 2*rr across Pic1 from x = 10 to Width - 10, so the first and
    ''' last markers touch the margins. The gap d2 is the width left over after the markers, shared
    ''' between the n - 1 spaces. With width 220, rr 5 and n 3, d2 is 85 and the left edges fall at
    ''' 10, 105 and 200. A single marker is centred, and zero or fewer draws nothing. Double
    ''' positions are converted to Integer when each Rectangle is built.
    ''' </summary>
    Public Sub Velop(ByVal n As Integer, ByVal y As Integer, ByVal c1 As Color, ByVal c2 As Color)
        If n > 0 Then
            If n > 1 Then
                Dim d2 As Double = (Pic1.Width - 20 - 2 * rr * n) / (n - 1)
                For i As Integer = 0 To n - 1 Step 1
                    Using br As New SolidBrush(c1), pn As New Pen(c2)
                        g.FillEllipse(br, New Rectangle(10 + i * (d2 + 2 * rr), y, 2 * rr, 2 * rr))
                        g.DrawEllipse(pn, New Rectangle(10 + i * (d2 + 2 * rr), y, 2 * rr, 2 * rr))
                    End Using
                Next
            Else
                Using br As New SolidBrush(c1), pn As New Pen(c2)
                    g.FillEllipse(br, New Rectangle(Pic1.Width / 2 - rr, y, 2 * rr, 2 * rr))
                    g.DrawEllipse(pn, New Rectangle(Pic1.Width / 2 - rr, y, 2 * rr, 2 * rr))
                End Using
            End If
        End If
    End Sub
    ''' <summary>
    ''' Draws a column of n markers with their left edge at x; CheckBox1 chooses the spacing rule.
    ''' </summary>
    Public Sub Velop_Vertical(ByVal n As Integer, ByVal x As Integer, ByVal c1 As Color, ByVal c2 As Color)
        If CheckBox1.Checked = False Then
            If n > 0 Then
                If n > 1 Then
                    ' Unchecked: the centres sit at n equal divisions strictly inside the margins,
                    ' so they never land on the line of the top or bottom row. Height 220 and n 3
                    ' give d1 = 50 and centres at 60, 110 and 160.
                    Dim d1 As Double = (Pic1.Height - 20) / (n + 1)
                    For i As Integer = 1 To n
                        Using br As New SolidBrush(c1), pn As New Pen(c2)
                            g.FillEllipse(br, New Rectangle(x, 10 + i * d1 - rr, 2 * rr, 2 * rr))
                            g.DrawEllipse(pn, New Rectangle(x, 10 + i * d1 - rr, 2 * rr, 2 * rr))
                        End Using
                    Next
                Else
                    ' A single marker is centred vertically in either mode.
                    Using br As New SolidBrush(c1), pn As New Pen(c2)
                        g.FillEllipse(br, New Rectangle(x, Pic1.Height / 2 - rr, 2 * rr, 2 * rr))
                        g.DrawEllipse(pn, New Rectangle(x, Pic1.Height / 2 - rr, 2 * rr, 2 * rr))
                    End Using
                End If
            End If
        ElseIf CheckBox1.Checked = True Then
            If n > 0 Then
                If n > 1 Then
                    ' Checked: uses the same end-to-end spacing as Velop, so the first and last
                    ' markers share their y with the top and bottom rows.
                    Dim d3 As Double = (Pic1.Height - 20 - 2 * rr * n) / (n - 1)
                    For k As Integer = 0 To n - 1 Step 1
                        Using br As New SolidBrush(c1), pn As New Pen(c2)
                            g.FillEllipse(br, New Rectangle(x, 10 + k * (d3 + 2 * rr), 2 * rr, 2 * rr))
                            g.DrawEllipse(pn, New Rectangle(x, 10 + k * (d3 + 2 * rr), 2 * rr, 2 * rr))
                        End Using
                    Next
                Else
                    Using br As New SolidBrush(c1), pn As New Pen(c2)
                        g.FillEllipse(br, New Rectangle(x, Pic1.Height / 2 - rr, 2 * rr, 2 * rr))
                        g.DrawEllipse(pn, New Rectangle(x, Pic1.Height / 2 - rr, 2 * rr, 2 * rr))
                    End Using
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Redraws the whole preview from the current boxes. Each count block has its own Try, so empty
    ''' or non-integer text in one box still leaves the other side drawn.
    ''' </summary>
    Public Sub Main1()
        newbitmap(Pic1)

        ' With CheckBox2 checked the radius is automatic. It is 5 while each marker would still
        ' get more than 10 pixels; otherwise it shrinks as maxsl grows, never below 1. A smaller
        ' side of 220 with maxsl 12 gives 200/24, which is under 10, so rr becomes 200/32 - 2 =
        ' 4.25 before it is stored.
        If maxsl > 0 Then
            If CheckBox2.Checked = True Then
                If (Math.Min(Pic1.Height, Pic1.Width) - 20) / (2 * maxsl) > 10 Then
                    rr = 5
                Else
                    rr = (Math.Min(Pic1.Height, Pic1.Width) - 20) / (maxsl + 20) - 2
                    If rr < 1 Then rr = 1
                End If
            End If
        End If
        Try
            If CInt(txt_SL_Thep_Cx1.Text) > 0 Then
                Dim a As Double, b As Double
                ' Splits the Cx count between the top and bottom rows, with any odd extra going on
                ' top, so 7 gives a = 4 and b = 3.
                If CInt(txt_SL_Thep_Cx1.Text) Mod 2 = 0 Then
                    a = CInt(txt_SL_Thep_Cx1.Text) / 2
                    b = a
                Else
                    a = CInt(txt_SL_Thep_Cx1.Text) / 2 + 0.5
                    b = a - 1
                End If
                ' The box being edited draws blue fill with a red outline; otherwise the markers
                ' are cadet blue with a lime outline.
                If txt_SL_Thep_Cx1.Focused = True Then
                    Velop(a, 10, Color.Blue, Color.Red)
                    ' The bottom row's y keeps its markers 10 pixels above the lower edge.
                    Velop(b, Pic1.Height - 10 - 2 * rr, Color.Blue, Color.Red)
                Else
                    Velop(a, 10, Color.CadetBlue, Color.Lime)
                    Velop(b, Pic1.Height - 10 - 2 * rr, Color.CadetBlue, Color.Lime)
                End If
            End If
        Catch
        End Try

        Try
            Dim n As Integer = CInt(txt_SL_Thep_Cy1.Text)
            If n > 0 Then
                Dim h As Integer, k As Integer
                ' The same split is applied to Cy, with the left column taking the extra. n / 2 is
                ' a floating division, so 7 gives 3.5 + 0.5 = 4 for h and 3 for k.
                If n Mod 2 = 0 Then
                    h = n / 2
                    k = h
                Else
                    h = n / 2 + 0.5
                    k = h - 1
                End If
                If txt_SL_Thep_Cy1.Focused = True Then
                    Velop_Vertical(h, 10, Color.Blue, Color.Red)
                    ' The right column sits 10 pixels inside the right edge.
                    Velop_Vertical(k, Pic1.Width - 10 - 2 * rr, Color.Blue, Color.Red)
                Else
                    Velop_Vertical(h, 10, Color.CadetBlue, Color.Lime)
                    Velop_Vertical(k, Pic1.Width - 10 - 2 * rr, Color.CadetBlue, Color.Lime)
                End If
            End If
        Catch
        End Try
    End Sub
#End Region
    ''' <summary>
    ''' Column size changes rerun HamLuong and set_up_mong_lech; the preview is not redrawn here.
    ''' </summary>
    Private Sub txt_Xcot1_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_Xcot1.TextChanged
        HamLuong()
        set_up_mong_lech()
    End Sub

    Private Sub txt_Ycot1_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_Ycot1.TextChanged
        HamLuong()
        set_up_mong_lech()
    End Sub
    Private Sub txt_DK_Thep1_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txt_DK_Thep1.SelectedIndexChanged
        HamLuong()
    End Sub
    ''' <summary>
    ''' Shared by both count boxes and the diameter box, so focusing any of them redraws with the
    ''' focus colours.
    ''' </summary>
    Private Sub txt_SL_Thep_Cx1_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_SL_Thep_Cx1.GotFocus, txtdktruc.GotFocus, txt_SL_Thep_Cy1.GotFocus
        Main1()
        HamLuong()
    End Sub

    Private Sub txt_SL_Thep_Cx1_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_SL_Thep_Cx1.TextChanged
        HamLuong()
        ' maxsl keeps its previous value if either count box does not hold an integer.
        Try
            maxsl = Math.Max(CInt(txt_SL_Thep_Cx1.Text), CInt(txt_SL_Thep_Cy1.Text))
        Catch

        End Try
        Main1()
        txtSLCx1.Text = txt_SL_Thep_Cx1.Text
        txtSLCy1.Text = txt_SL_Thep_Cy1.Text
        ' rr is read from txtdktruc only after Main1 has drawn, so a manual diameter shows on the
        ' next redraw. A non-integer entry leaves rr unchanged.
        If CheckBox2.Checked = True Then
            txtdktruc.Enabled = False
        Else
            txtdktruc.Enabled = True
            Try
                rr = CInt(txtdktruc.Text) / 2
            Catch

            End Try
        End If
    End Sub

    ''' <summary>
    ''' Mirrors the Cx handler, so a change in either count box keeps maxsl and the mirror boxes
    ''' txtSLCx1 and txtSLCy1 in step.
    ''' </summary>
    Private Sub txt_SL_Thep_Cy1_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_SL_Thep_Cy1.TextChanged
        HamLuong()
        Try
            maxsl = Math.Max(CInt(txt_SL_Thep_Cx1.Text), CInt(txt_SL_Thep_Cy1.Text))
        Catch

        End Try
        Main1()
        txtSLCx1.Text = txt_SL_Thep_Cx1.Text
        txtSLCy1.Text = txt_SL_Thep_Cy1.Text
        If CheckBox2.Checked = True Then
            txtdktruc.Enabled = False
        Else
            txtdktruc.Enabled = True
            Try
                rr = CInt(txtdktruc.Text) / 2
            Catch

            End Try
        End If
    End Sub
    ''' <summary>
    ''' Here rr is updated before Main1 runs, so a manual diameter shows at once; a diameter of 12
    ''' gives rr = 6.
    ''' </summary>
    Private Sub CheckBox2_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckBox2.CheckedChanged
        If CheckBox2.Checked = True Then
            txtdktruc.Enabled = False
        Else
            txtdktruc.Enabled = True
            Try
                rr = CInt(txtdktruc.Text) / 2
            Catch

            End Try
        End If
        Main1()
    End Sub
    Private Sub txt_SL_Thep_Cx1_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_SL_Thep_Cx1.Validated
        ' Only this box's error is cleared, so the other count box keeps its own.
        Dim sl As Double
        ' Non-numeric text leaves any earlier error showing. An odd count sets the message saying
        ' the count must be even.
        If Not Double.TryParse(txt_SL_Thep_Cx1.Text, sl) Then Exit Sub
        If CDbl(txt_SL_Thep_Cx1.Text) Mod 2 <> 0 Then
            ErrorProvider1.SetError(txt_SL_Thep_Cx1, "Số lượng thanh thép một phương theo Cx là số chẵn !")
        ElseIf CDbl(txt_SL_Thep_Cx1.Text) Mod 2 = 0 Then
            ErrorProvider1.SetError(txt_SL_Thep_Cx1, "")
        End If
    End Sub
    ''' <summary>
    ''' Applies the same even-count rule to Cy and clears only this box's error.
    ''' </summary>
    Private Sub txt_SL_Thep_Cy1_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_SL_Thep_Cy1.Validated
        Dim sl As Double
        If Not Double.TryParse(txt_SL_Thep_Cy1.Text, sl) Then Exit Sub
        If CDbl(txt_SL_Thep_Cy1.Text) Mod 2 <> 0 Then
            ErrorProvider1.SetError(txt_SL_Thep_Cy1, "Số lượng thanh thép một phương theo Cy là số chẵn !")
        ElseIf CDbl(txt_SL_Thep_Cy1.Text) Mod 2 = 0 Then
            ErrorProvider1.SetError(txt_SL_Thep_Cy1, "")
        End If
    End Sub
    ''' <summary>
    ''' Redraws using the other vertical spacing rule.
    ''' </summary>
    Private Sub CheckBox1_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckBox1.CheckedChanged
        Main1()
    End Sub

    ' vẽ bản vẽ Móng Đơn
    <CommandMethod("VMD_SXCAD1")> _
    Public Sub Ve_Mong_Don()
        ' Khai norlazo form
        Using frm_ve_mong_don As New Main_mong_don
            ' The form is shown modally inside AutoCAD and disposed when it closes; the thank-you
            ' line is then written to the active document's command line.
            Application.ShowModalDialog(frm_ve_mong_don)
        End Using
        Dim ed As Editor = Application.DocumentManager.MdiActiveDocument.Editor
        Dim msg As String = ""
        msg = msg & vbLf & "Cảm ơn bạn đã sử dụng sxCAD!"
        ed.WriteMessage(msg)
    End Sub

    ' Ghi dữ liệu ra excel
    <CommandMethod("XMD_SXCAD1")> _
    Public Sub Xuat_Mong_Don()
        XuatMongThongKe()
    End Sub

    ' Tiên Lượng
    <CommandMethod("TLMD_SXCAD")> _
    Public Sub Xuat_Tien_luong_Mong_Don1()
        xuat_tien_luong_mong_don()
    End Sub

    ''' <summary>
    ''' Defaults and graphics setup must run before VeMbMD reads the registry values it depends on.
    ''' </summary>
    Private Sub btn_vemong_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_vemong.Click
        Chuan_Bi_Ve_MD()
        VeMbMD()
    End Sub

    ' Before "Vẽ MB 1 móng" and "Vẽ nhiều móng" draw.
    Sub Chuan_Bi_Ve_MD()
        ' An empty anchor box is treated as first use. The drawing settings, colours, formwork
        ' option and sample footing sizes are filled in and saved to the registry.
        If txt_Neo_thep_MD.Text = "" Then
            txt_Neo_thep_MD.Text = 30
            txt_thep_chan_Cot_MD.Text = 300
            txt_baove_thep_MD.Text = 30
            txt_hatch_bt_MD.Text = 10
            txt_caochu_MD.Text = 70
            txt_kc2dim_MD.Text = 150
            txt_ky_hieu_rai_thep_MD.Text = "a"
            My.Computer.Registry.SetValue(REGEDIT_MD, "Neo_thep_MD", 30)
            My.Computer.Registry.SetValue(REGEDIT_MD, "thep_chan_Cot_MD", 300)
            My.Computer.Registry.SetValue(REGEDIT_MD, "baove_thep_MD", 30)
            My.Computer.Registry.SetValue(REGEDIT_MD, "hatch_bt_MD", 10)
            My.Computer.Registry.SetValue(REGEDIT_MD, "caochu_MD", 70)
            My.Computer.Registry.SetValue(REGEDIT_MD, "kc2dim_MD", 150)
            My.Computer.Registry.SetValue(REGEDIT_MD, "ky_hieu_rai_thep_MD", "a")

            Mac_Dinh_Mau()

            rdo_Dung_Tam.Checked = True
            My.Computer.Registry.SetValue(REGEDIT_MD, "cao_do_tu_nhien", 600)
            My.Computer.Registry.SetValue(REGEDIT_MD_cu, "txt_Xmong", 1500)
            My.Computer.Registry.SetValue(REGEDIT_MD_cu, "txt_Ymong", 1600)
            My.Computer.Registry.SetValue(REGEDIT_MD_cu, "txt_Xcot1", 300)
            My.Computer.Registry.SetValue(REGEDIT_MD_cu, "txt_Ycot1", 300)
        End If
        ' The natural ground level is saved on every call, overwriting the 600 default written
        ' above.
        My.Computer.Registry.SetValue(REGEDIT_MD, "cao_do_tu_nhien", txt_cao_do_tu_nhien.Text)
        Khoi_Tao_Moi_Truong_Do_Hoa_LT()
    End Sub


    Public Sub VeMbMD()
        ' On Error Resume Next covers the whole drawing step. The dimension boxes are checked to
        ' be numeric before the form hides, so the user can still correct them.
        On Error Resume Next
        ' Validation and the even-count check both run while the form is still visible.
        If Not Kich_Thuoc_Hop_Le() Then Exit Sub

        If CDbl(txt_SL_Thep_Cx1.Text) Mod 2 <> 0 Or CDbl(txt_SL_Thep_Cy1.Text) Mod 2 <> 0 Then
            NorlazoLoi("Số lượng thanh thép một phương theo Cx hoặc Cy là số chẵn")
            Exit Sub
        End If

        Me.Hide()
        ChonDiemChen(Point3d.Origin, pt, "Chọn vị trí đặt mặt bằng móng...")
        ' SYS_GET_OUT2 being set after the pick means the pick was cancelled, so the form comes
        ' back and nothing is drawn.
        If SYS_GET_OUT2 = True Then Me.Show() : Exit Sub
        Dim Xmong As Decimal = CDec(txt_Xmong.Text)
        Dim Ymong As Decimal = CDec(txt_Ymong.Text)
        Dim Xcc1 As Decimal = CDec(txt_Xcc1.Text)
        Dim Ycc1 As Decimal = CDec(txt_Ycc1.Text)
        Dim Btl As Decimal = CDec(txt_Btl.Text)
        Dim Hdm1 As Decimal = CDec(txt_Hdm1.Text)
        Dim Hcm As Decimal = CDec(txt_Hcm.Text)
        Dim Hcom As Decimal = CDec(txt_Hcom.Text)
        Dim Hg As Decimal = CDec(txt_Hg.Text)
        Dim Xcot1 As Decimal = CDec(txt_Xcot1.Text)
        Dim Ycot1 As Decimal = CDec(txt_Ycot1.Text)
        Dim X11 As Decimal = CDec(txt_X11.Text)
        Dim Y11 As Decimal = CDec(txt_Y11.Text)
        Dim FaX As Decimal = CDec(txt_FaX.Text)
        Dim a_X As Decimal = CDec(txt_a_X.Text)
        Dim FaY As Decimal = CDec(txt_FaY.Text)
        Dim a_Y As Decimal = CDec(txt_a_Y.Text)
        Dim SLCx1 As Decimal = CDec(txt_SL_Thep_Cx1.Text)
        Dim SLCy1 As Decimal = CDec(txt_SL_Thep_Cy1.Text)
        Dim DK_Thep1 As Decimal = CDec(txt_DK_Thep1.Text)
        Dim FaDai1 As Decimal = CDec(txt_FaDai1.Text)
        Dim aDai1 As Decimal = CDec(txt_aDai1.Text)
        ' The outline call receives pt shifted by -Xcc1 and -Ycc1, while the plan call below
        ' receives pt unchanged.
        Add_Line_With_XData(0, 0, Xmong, 0, Xmong, Ymong, Xcc1, Ycc1, Btl, Hdm1, Hcm, Hcom, _
                            Hg, Xcot1, Ycot1, X11, Y11, FaX, a_X, FaY, a_Y, SLCx1, SLCy1, DK_Thep1, FaDai1, aDai1, _
                            pt.X - Xcc1, pt.Y - Ycc1)

        ' Missing registry values convert from Nothing to 0.
        Dim Neo_thep_MD As Decimal = My.Computer.Registry.GetValue(REGEDIT_MD, "Neo_thep_MD", Nothing)
        Dim thep_chan_Cot_MD As Decimal = My.Computer.Registry.GetValue(REGEDIT_MD, "thep_chan_Cot_MD", Nothing)
        Dim baove_thep_MD As Decimal = My.Computer.Registry.GetValue(REGEDIT_MD, "baove_thep_MD", Nothing)

        Dim sx As Decimal = 1
        ' The same factor turns length × diameter² into weight on every steel line below, and each
        ' weight is rounded to 2 decimals. sx stays 1 and multiplies every count.
        Dim m_xoay As Decimal = 0.00000616537558266997D
        Dim sa As Decimal = Xmong - (2 * baove_thep_MD)
        Dim dai_aytren As Decimal = sa
        ' The bar count across Y uses the a_X spacing. Decimal Math.Round rounds halves to even,
        ' so Ymong 1600 with a_X 200 gives 8, and 1500/200 = 7.5 also gives 8. Each bar is Xmong
        ' less twice the cover, for example 1500 - 60 = 1440.
        Dim scra_y As Decimal = Ymong / a_X
        Dim chan_scra_y As Decimal = Math.Round(scra_y)
        Dim sl_rai_ytren As Decimal = chan_scra_y * sx
        Dim nhom_y_tren As Decimal = dai_aytren * sl_rai_ytren
        Dim kl_y_tren As Decimal = Math.Round(nhom_y_tren * m_xoay * FaX ^ 2, 2)
        Dim va_dai_aduoi As Decimal = Ymong - (2 * baove_thep_MD)
        Dim dai_ayduoi As Decimal = va_dai_aduoi
        ' The other layer mirrors this: Xmong over a_Y gives the count, Ymong less the cover gives
        ' the length, and the weight uses FaY.
        Dim scra_X As Decimal = Xmong / a_Y
        Dim chan_scra_X As Decimal = Math.Round(scra_X)
        Dim sl_rai_ayduoi As Decimal = chan_scra_X * sx
        Dim nhom_y_duoi As Decimal = dai_ayduoi * sl_rai_ayduoi
        Dim kl_y_duoi As Decimal = Math.Round(nhom_y_duoi * m_xoay * FaY ^ 2, 2)
        ' The column starter bar length is the three heights, plus Neo_thep_MD times the bar
        ' diameter, less the cover, plus thep_chan_Cot_MD. Heights 300, 400 and 500, anchorage 30,
        ' diameter 16, cover 30 and 300 give 1200 + 480 - 30 + 300 = 1950, and this is multiplied
        ' by SLCx1 + SLCy1 bars.
        Dim coc_buoc_vuong_goc As Decimal = Hdm1 + Hcm + Hcom + Neo_thep_MD * DK_Thep1 - baove_thep_MD
        Dim dai_thep_dung As Decimal = coc_buoc_vuong_goc + thep_chan_Cot_MD
        Dim sl_thep_buoc_dung As Decimal = SLCx1 + SLCy1
        Dim scr_thep_buoc_dung As Decimal = sl_thep_buoc_dung * sx
        Dim kl_thep_buoc_dung As Decimal = scr_thep_buoc_dung * dai_thep_dung
        Dim nhom_thep_buoc_ngang As Decimal = Math.Round(kl_thep_buoc_dung * m_xoay * DK_Thep1 ^ 2, 2)
        Dim canh_dai_Y As Decimal = Ycot1 - (2 * baove_thep_MD)
        Dim canh_dai_X As Decimal = Xcot1 - (2 * baove_thep_MD)
        ' Tie length is the perimeter inside the cover plus 120. A 300 × 300 column with cover 30
        ' gives (240 + 240) × 2 + 120 = 1080.
        Dim Chu_vi_vong_xoan_doc As Decimal = (canh_dai_Y + canh_dai_X) * 2 + 120

        ' The tie count is the three heights less 150, divided by the spacing aDai1, rounded, plus
        ' one. For example, 1200 - 150 = 1050 at a spacing of 150 gives 8.
        Dim soluong_TV_can_de_chay_thep As Decimal = Math.Round((Hdm1 + Hcm + Hcom - 150) / aDai1) + 1
        Dim sluong_vong_xoan_TVC As Decimal = soluong_TV_can_de_chay_thep * sx
        Dim cd_thep_xuan_tt As Decimal = sluong_vong_xoan_TVC * Chu_vi_vong_xoan_doc
        Dim nhom_thep_xoan_tron_vong_cung As Decimal = Math.Round(cd_thep_xuan_tt * m_xoay * FaDai1 ^ 2, 2)
        ' The four rounded weights are summed and stored with the plan outline drawn at pt.
        Dim tong_nhom As Decimal = kl_y_tren + kl_y_duoi + nhom_thep_buoc_ngang + nhom_thep_xoan_tron_vong_cung
        Add_PL_Xdata_MD_MB(0, 0, Xmong, 0, Xmong, Ymong, 0, Ymong, Xmong, Ymong, Xcc1, Ycc1, Btl, Hdm1, Hcm, _
                        Hcom, Hg, Xcot1, Ycot1, X11, Y11, FaX, FaY, a_X, a_Y, SLCx1, SLCy1, DK_Thep1, FaDai1, aDai1, tong_nhom, pt.X, pt.Y)
    End Sub
End Class

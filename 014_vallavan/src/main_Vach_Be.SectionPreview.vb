' Builds a scaled preview of a wall cross-section from the form's text boxes and shows it in a
' PictureBox. The preview has a top band of thickness Hnap, a bottom band of thickness Hday, and a
' vertical wall of width Btv between them, with 45-degree chamfers where they meet. newbitmap11
' draws on a bitmap through the class-level field g. Drawdashdotline reuses that field, so it only
' works after newbitmap11 has set it. Mouse handlers on Picture_2 draw a crosshair, and they share
' lastMousePosition with the Paint handler. An AutoCAD command opens the form as a modal dialog.
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.Colors
Imports System
Imports System.Math
Imports System.Array
Imports acadApp = Autodesk.AutoCAD.ApplicationServices.Application
Imports ExcelDataReader


Partial Public Class main_Vach_Be
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Reads the dimensions, computes corner points in model units, maps them to pixels, and draws
    ''' the outline as lines on a fresh bitmap sized to pic1. The combo box cob_LOAI_VACH picks
    ''' between two outlines: a 16-point shape for "Vách giữa" and a 13-point shape for anything
    ''' else. Thick orange pens draw solid edges. Thin silver pens draw the edges where a band is
    ''' cut off.
    ''' </summary>
    Sub newbitmap11(ByVal pic1 As PictureBox)

        ' The Catch is empty, so any error (a bad conversion, or a zero-sized picture box making
        ' the Bitmap constructor fail) ends the method silently. pic1 then keeps its previous
        ' image.
        Try

            ' Khai báo đối tượng vẽ đồ họa
            Dim objBitmap As New System.Drawing.Bitmap(pic1.Width, pic1.Height)
            ' g is a class field, not a local, so Drawdashdotline and any later drawing go to this
            ' same bitmap until the next call replaces it.
            g = Graphics.FromImage(objBitmap)
            g.SmoothingMode = Drawing2D.SmoothingMode.AntiAlias


            Dim Ten_vach As String
            Dim L As Decimal
            Dim SL As Decimal
            Dim CDN As Decimal
            Dim CDD As Decimal
            Dim Hnap As Decimal
            Dim Hday As Decimal
            Dim Btv As Decimal
            Dim vnap_trong As Decimal
            Dim vnap_ngoai As Decimal
            Dim machngungtren As Decimal
            Dim vday_trong As Decimal
            Dim vday_ngoai As Decimal
            Dim Tai_Day As Decimal
            Dim macngungduoi As Decimal
            Dim norlazo_ve As Decimal
            Dim ty_le As Decimal
            Dim fa1 As Decimal
            Dim fa1_a As Decimal
            Dim fa2, fa2_a, fa3, fa4_a As Decimal
            Ten_vach = txt_Ten_V.Text
            ' Val parses the leading number and returns 0 for empty or non-numeric text, so a
            ' blank box here gives a zero dimension rather than an error.
            L = Val(txt_L_V.Text)
            SL = Val(txt_SL_V.Text)
            CDN = Val(txt_CDN_V.Text)
            CDD = Val(txt_CDD_V.Text)
            Hnap = Val(txt_H_NAP_V.Text)
            Hday = Val(txt_H_DAY_V.Text)
            Btv = Val(txt_B_THANH_V.Text)

            vnap_trong = Val(txt_V_NAP_TRONG.Text)
            vnap_ngoai = Val(txt_V_NAP_NGOAI.Text)

            machngungtren = Val(txt_Mach_Ngung_tren.Text)
            vday_trong = Val(txt_V_DAY_TRONG.Text)
            vday_ngoai = Val(txt_V_DAY_NGOAI.Text)

            Tai_Day = Val(txt_TAI_DAY.Text)
            macngungduoi = Val(txt_Mach_Ngung_duoi.Text)
            ' These assignments convert the text implicitly rather than through Val, so empty or
            ' non-numeric text throws here, and the Catch abandons the whole preview.
            norlazo_ve = txt_Norlazo_Ve_V.Text
            ty_le = txt_TY_LE_HINH.Text

            fa1 = cob_FA1_V.Text
            fa1_a = cob_FA1_V_a.Text

            fa2 = cob_FA2_V.Text
            fa2_a = cob_FA2_V_a.Text

            fa3 = cob_FA3_V.Text
            fa4_a = cob_FA4_V_a.Text
            ' Fixed length, in model units, that each band extends past the wall on either side.
            ' It does not come from any text box.
            Dim CDD_V1 As Decimal = 700
            ' Margin count used both as an offset added to every coordinate and as extra width in
            ' the scale divisor. The vertical value soluockhoi_V plays the same role.
            Dim soluoi_V = 30
            Dim soluockhoi_V = 30


            ' Total horizontal extent of the middle-wall outline: 700 + Btv + 700. With Btv 200
            ' this is 1600.
            Dim CDN_V As Decimal = (2 * CDD_V1) + Btv
            ' Example: Hnap 200, Hday 300, CDD 3000 give H_V = 3500, the height the outline spans.
            Dim H_V As Decimal = (Hnap + Hday) + CDD

            Dim chieurong_V As Decimal = pic1.Width - soluoi_V
            ' Pixels per model unit horizontally. Example: a 630-pixel-wide box with CDN_V 1600
            ' gives 600 / 1630 ≈ 0.368, so x = 1600 lands at (30 + 1600) × 0.368 ≈ 600 pixels. The
            ' vertical scale is computed separately, so the preview is stretched to fill the box
            ' rather than keeping proportions.
            Dim ti_le_rong_V As Decimal = chieurong_V / (CDN_V + soluoi_V) * 1
            Dim chieucao_V As Decimal = pic1.Height - soluockhoi_V
            Dim ti_le_cao_V As Decimal = chieucao_V / (H_V + soluockhoi_V) * 1

            ' Exact string match: any other text, including an empty selection, falls through to
            ' the single-sided outline in the Else branch.
            If cob_LOAI_VACH.Text = "Vách giữa" Then

                Dim x1 As Decimal
                Dim y1 As Decimal
                Dim x2 As Decimal
                Dim y2 As Decimal
                Dim x3 As Decimal
                Dim y3 As Decimal
                Dim x4 As Decimal
                Dim y4 As Decimal
                Dim x5 As Decimal
                Dim y5 As Decimal
                Dim x6 As Decimal
                Dim y6 As Decimal
                Dim x7 As Decimal
                Dim y7 As Decimal
                Dim x8 As Decimal
                Dim y8 As Decimal
                Dim x9 As Decimal
                Dim y9 As Decimal
                Dim x10 As Decimal
                Dim y10 As Decimal
                Dim x11 As Decimal
                Dim y11 As Decimal
                Dim x12 As Decimal
                Dim y12 As Decimal
                Dim x13 As Decimal
                Dim y13 As Decimal
                Dim x14 As Decimal
                Dim y14 As Decimal
                Dim x15 As Decimal
                Dim y15 As Decimal
                Dim x16 As Decimal
                Dim y16 As Decimal

                ' Coordinates are in model units with y growing downward, as in GDI+. y = 0 is the
                ' top face of the top band, and y = Hnap + CDD + Hday is the bottom face.
                x1 = 0
                y1 = 0

                x2 = 2 * CDD_V1 + Btv
                y2 = 0

                x3 = x2
                y3 = Hnap

                x4 = CDD_V1 + Btv + vnap_trong
                y4 = y3

                x5 = CDD_V1 + Btv
                y5 = Hnap + vnap_trong

                x6 = x5
                ' Simplifies to Hnap + CDD − vday_trong. Example: Hnap 200, CDD 3000, vday_trong
                ' 100 gives 3100, which is where the lower inner chamfer starts.
                y6 = Hnap + vnap_trong + (CDD - vday_trong - vnap_trong)

                x7 = CDD_V1 + Btv + vday_trong
                y7 = Hnap + CDD

                x8 = x2
                y8 = y7

                x9 = x2
                y9 = Hday + CDD + Hnap

                x10 = x1
                y10 = y9

                x11 = x10
                y11 = y8

                x12 = CDD_V1 - vday_ngoai
                y12 = y11

                x13 = CDD_V1
                y13 = Hnap + CDD - vday_ngoai

                x14 = CDD_V1
                y14 = Hnap + vnap_ngoai

                x15 = CDD_V1 - vnap_ngoai
                y15 = y4

                x16 = x1
                y16 = y3

                ' Each point becomes ((margin + coordinate) × scale) on each axis. The Decimal
                ' result is converted implicitly to the Integer that Drawing.Point needs, so it is
                ' rounded to whole pixels.
                Dim arrPt_goc(0 To 15) As Point
                arrPt_goc(0) = New Drawing.Point(((soluoi_V) + x1) * ti_le_rong_V, ((soluockhoi_V) + y1) * ti_le_cao_V)
                arrPt_goc(1) = New Drawing.Point(((soluoi_V) + x2) * ti_le_rong_V, ((soluockhoi_V) + y2) * ti_le_cao_V)

                arrPt_goc(2) = New Drawing.Point(((soluoi_V) + x3) * ti_le_rong_V, ((soluockhoi_V) + y3) * ti_le_cao_V)
                arrPt_goc(3) = New Drawing.Point(((soluoi_V) + x4) * ti_le_rong_V, ((soluockhoi_V) + y4) * ti_le_cao_V)
                arrPt_goc(4) = New Drawing.Point(((soluoi_V) + x5) * ti_le_rong_V, ((soluockhoi_V) + y5) * ti_le_cao_V)
                arrPt_goc(5) = New Drawing.Point(((soluoi_V) + x6) * ti_le_rong_V, ((soluockhoi_V) + y6) * ti_le_cao_V)
                arrPt_goc(6) = New Drawing.Point(((soluoi_V) + x7) * ti_le_rong_V, ((soluockhoi_V) + y7) * ti_le_cao_V)
                arrPt_goc(7) = New Drawing.Point(((soluoi_V) + x8) * ti_le_rong_V, ((soluockhoi_V) + y8) * ti_le_cao_V)
                arrPt_goc(8) = New Drawing.Point(((soluoi_V) + x9) * ti_le_rong_V, ((soluockhoi_V) + y9) * ti_le_cao_V)
                arrPt_goc(9) = New Drawing.Point(((soluoi_V) + x10) * ti_le_rong_V, ((soluockhoi_V) + y10) * ti_le_cao_V)
                arrPt_goc(10) = New Drawing.Point(((soluoi_V) + x11) * ti_le_rong_V, ((soluockhoi_V) + y11) * ti_le_cao_V)
                arrPt_goc(11) = New Drawing.Point(((soluoi_V) + x12) * ti_le_rong_V, ((soluockhoi_V) + y12) * ti_le_cao_V)
                arrPt_goc(12) = New Drawing.Point(((soluoi_V) + x13) * ti_le_rong_V, ((soluockhoi_V) + y13) * ti_le_cao_V)
                arrPt_goc(13) = New Drawing.Point(((soluoi_V) + x14) * ti_le_rong_V, ((soluockhoi_V) + y14) * ti_le_cao_V)
                arrPt_goc(14) = New Drawing.Point(((soluoi_V) + x15) * ti_le_rong_V, ((soluockhoi_V) + y15) * ti_le_cao_V)
                arrPt_goc(15) = New Drawing.Point(((soluoi_V) + x16) * ti_le_rong_V, ((soluockhoi_V) + y16) * ti_le_cao_V)


                Dim fill_filter_Color As Drawing.Color = Drawing.Color.Orange
                Dim fill_filter_Color2 As Drawing.Color = Drawing.Color.Silver
                'nét liền 
                g.DrawLine(New Pen(fill_filter_Color, 5), arrPt_goc(0), arrPt_goc(1))
                ' The four silver segments (1→2, 7→8, 9→10, 15→0) are the free left and right ends
                ' of the two bands. Every other edge is a face of the section and is drawn thick.
                g.DrawLine(New Pen(fill_filter_Color2, 2), arrPt_goc(1), arrPt_goc(2))
                g.DrawLine(New Pen(fill_filter_Color, 5), arrPt_goc(2), arrPt_goc(3))
                'nét liền 
                g.DrawLine(New Pen(fill_filter_Color, 5), arrPt_goc(3), arrPt_goc(4))
                g.DrawLine(New Pen(fill_filter_Color, 5), arrPt_goc(4), arrPt_goc(5))
                g.DrawLine(New Pen(fill_filter_Color, 5), arrPt_goc(5), arrPt_goc(6)) 'suon đứng
                g.DrawLine(New Pen(fill_filter_Color, 5), arrPt_goc(6), arrPt_goc(7))
                g.DrawLine(New Pen(fill_filter_Color2, 2), arrPt_goc(7), arrPt_goc(8))
                g.DrawLine(New Pen(fill_filter_Color, 5), arrPt_goc(8), arrPt_goc(9))
                g.DrawLine(New Pen(fill_filter_Color2, 2), arrPt_goc(9), arrPt_goc(10))
                g.DrawLine(New Pen(fill_filter_Color, 5), arrPt_goc(10), arrPt_goc(11))
                g.DrawLine(New Pen(fill_filter_Color, 5), arrPt_goc(11), arrPt_goc(12))
                g.DrawLine(New Pen(fill_filter_Color, 5), arrPt_goc(12), arrPt_goc(13))
                g.DrawLine(New Pen(fill_filter_Color, 5), arrPt_goc(13), arrPt_goc(14))
                g.DrawLine(New Pen(fill_filter_Color, 5), arrPt_goc(14), arrPt_goc(15))
                g.DrawLine(New Pen(fill_filter_Color2, 2), arrPt_goc(15), arrPt_goc(0))

            Else
                Dim x1 As Decimal
                Dim y1 As Decimal
                Dim x2 As Decimal
                Dim y2 As Decimal
                Dim x3 As Decimal
                Dim y3 As Decimal
                Dim x4 As Decimal
                Dim y4 As Decimal
                Dim x5 As Decimal
                Dim y5 As Decimal
                Dim x6 As Decimal
                Dim y6 As Decimal
                Dim x7 As Decimal
                Dim y7 As Decimal
                Dim x8 As Decimal
                Dim y8 As Decimal
                Dim x9 As Decimal
                Dim y9 As Decimal
                Dim x10 As Decimal
                Dim y10 As Decimal
                Dim x11 As Decimal
                Dim y11 As Decimal
                Dim x12 As Decimal
                Dim y12 As Decimal
                Dim x13 As Decimal
                Dim y13 As Decimal
                'nối giữa 2 vách không có DC, và ngược lại,  
                x1 = 0
                y1 = Hnap + CDD + Hday
                ' The wall sits at x = Tai_Day. The bottom band runs from 0 to Tai_Day + Btv +
                ' 700, but the scale still uses CDN_V. The outline therefore spans the picture
                ' exactly only when Tai_Day is 700. A larger Tai_Day extends the right end past
                ' the right margin.
                x2 = Tai_Day + Btv + CDD_V1
                y2 = y1
                x3 = x2
                y3 = Hnap + CDD
                x4 = Tai_Day + Btv + vday_trong
                y4 = y3
                x5 = Tai_Day + Btv
                y5 = CDD - vday_trong + Hnap
                x6 = x5
                y6 = vnap_trong + Hnap
                x7 = Tai_Day + Btv + vnap_trong
                y7 = Hnap
                x8 = x2
                y8 = y7
                x9 = x8
                y9 = 0
                ' Left face: the top band starts at the wall (no overhang), and only the bottom
                ' outer corner gets a chamfer of size vday_ngoai.
                x10 = Tai_Day
                y10 = y9
                x11 = Tai_Day
                y11 = CDD - vday_ngoai + Hnap
                x12 = Tai_Day - vday_ngoai
                y12 = CDD + Hnap
                x13 = 0
                y13 = y12

                Dim arrPt_goc_nt(0 To 12) As Point

                arrPt_goc_nt(0) = New Drawing.Point(((soluoi_V) + x1) * ti_le_rong_V, ((soluockhoi_V) + y1) * ti_le_cao_V)
                arrPt_goc_nt(1) = New Drawing.Point(((soluoi_V) + x2) * ti_le_rong_V, ((soluockhoi_V) + y2) * ti_le_cao_V)
                arrPt_goc_nt(2) = New Drawing.Point(((soluoi_V) + x3) * ti_le_rong_V, ((soluockhoi_V) + y3) * ti_le_cao_V)
                arrPt_goc_nt(3) = New Drawing.Point(((soluoi_V) + x4) * ti_le_rong_V, ((soluockhoi_V) + y4) * ti_le_cao_V)
                arrPt_goc_nt(4) = New Drawing.Point(((soluoi_V) + x5) * ti_le_rong_V, ((soluockhoi_V) + y5) * ti_le_cao_V)
                arrPt_goc_nt(5) = New Drawing.Point(((soluoi_V) + x6) * ti_le_rong_V, ((soluockhoi_V) + y6) * ti_le_cao_V)
                arrPt_goc_nt(6) = New Drawing.Point(((soluoi_V) + x7) * ti_le_rong_V, ((soluockhoi_V) + y7) * ti_le_cao_V)
                arrPt_goc_nt(7) = New Drawing.Point(((soluoi_V) + x8) * ti_le_rong_V, ((soluockhoi_V) + y8) * ti_le_cao_V)
                arrPt_goc_nt(8) = New Drawing.Point(((soluoi_V) + x9) * ti_le_rong_V, ((soluockhoi_V) + y9) * ti_le_cao_V)
                arrPt_goc_nt(9) = New Drawing.Point(((soluoi_V) + x10) * ti_le_rong_V, ((soluockhoi_V) + y10) * ti_le_cao_V)
                arrPt_goc_nt(10) = New Drawing.Point(((soluoi_V) + x11) * ti_le_rong_V, ((soluockhoi_V) + y11) * ti_le_cao_V)
                arrPt_goc_nt(11) = New Drawing.Point(((soluoi_V) + x12) * ti_le_rong_V, ((soluockhoi_V) + y12) * ti_le_cao_V)
                arrPt_goc_nt(12) = New Drawing.Point(((soluoi_V) + x13) * ti_le_rong_V, ((soluockhoi_V) + y13) * ti_le_cao_V)



                Dim fill_filter_Color As Drawing.Color = Drawing.Color.Orange
                Dim fill_filter_Color2 As Drawing.Color = Drawing.Color.Silver
                'nét liền 
                g.DrawLine(New Pen(fill_filter_Color, 5), arrPt_goc_nt(0), arrPt_goc_nt(1))
                ' Only the two right-hand band ends (segments 1→2 and 7→8) are silver here. The
                ' left edges at x = 0 and x = Tai_Day are real faces and stay thick.
                g.DrawLine(New Pen(fill_filter_Color2, 2), arrPt_goc_nt(1), arrPt_goc_nt(2))
                g.DrawLine(New Pen(fill_filter_Color, 5), arrPt_goc_nt(2), arrPt_goc_nt(3))
                g.DrawLine(New Pen(fill_filter_Color, 5), arrPt_goc_nt(3), arrPt_goc_nt(4))
                g.DrawLine(New Pen(fill_filter_Color, 5), arrPt_goc_nt(4), arrPt_goc_nt(5))
                g.DrawLine(New Pen(fill_filter_Color, 5), arrPt_goc_nt(5), arrPt_goc_nt(6)) 'suon đứng
                g.DrawLine(New Pen(fill_filter_Color, 5), arrPt_goc_nt(6), arrPt_goc_nt(7))
                'nét đứt
                g.DrawLine(New Pen(fill_filter_Color2, 2), arrPt_goc_nt(7), arrPt_goc_nt(8))
                g.DrawLine(New Pen(fill_filter_Color, 5), arrPt_goc_nt(8), arrPt_goc_nt(9))
                g.DrawLine(New Pen(fill_filter_Color, 5), arrPt_goc_nt(9), arrPt_goc_nt(10))
                g.DrawLine(New Pen(fill_filter_Color, 5), arrPt_goc_nt(10), arrPt_goc_nt(11))
                g.DrawLine(New Pen(fill_filter_Color, 5), arrPt_goc_nt(11), arrPt_goc_nt(12))
                g.DrawLine(New Pen(fill_filter_Color, 5), arrPt_goc_nt(12), arrPt_goc_nt(0))


            End If


            ' The bitmap is assigned only after all lines are drawn, so an exception midway leaves
            ' the old image in place instead of a partial one.
            pic1.Image = objBitmap

        Catch ex As System.Exception

        End Try

    End Sub

    ''' <summary>
    ''' Draws a dash-dot pattern in white on g between two points, stepping along Y by d pixels. The
    ''' caller must have set g (through newbitmap11), and d should be positive. With d = 0 the For
    ''' loop never advances.
    ''' </summary>
    Sub Drawdashdotline(ByVal p1 As Point, ByVal p2 As Point, ByVal d As Double)
        Dim j As Integer
        Dim i As Double
        For i = p1.Y To p2.Y Step d
            ' Each dash is shifted a further 10 pixels per step, leaving a 10-pixel gap between
            ' dashes. Example: p1.Y 0, d 20 draws dashes 0–20 and 30–50, so the pattern runs past
            ' p2.Y by 10 pixels per step.
            g.DrawLine(System.Drawing.Pens.White, p1.X, CInt(i + (10 * j)), p2.X, CInt((i + d) + (10 * j)))
            ' A 2-pixel dot sits 4–6 pixels into each gap. It is skipped on the last seven steps,
            ' so the tail of the line is plain dashes.
            If i < p2.Y - (d * 7) Then
                g.DrawLine(System.Drawing.Pens.White, p1.X, CInt(i + d + (10 * j)) + 4, p2.X, CInt((i + d) + (10 * j)) + 6)
            End If
            j += 1
        Next i
    End Sub


    ''' <summary>
    ''' While the left button is held, the cross is painted straight onto the control. Otherwise the
    ''' position is stored and a repaint is requested so the Paint handler draws it.
    ''' </summary>
    Private Sub Picture_2_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
        If e.Button = System.Windows.Forms.MouseButtons.Left Then
            DrawCrosshair(e.Location)
        Else
            UpdateCrosshairPosition(e.Location)
        End If
    End Sub

    ''' <summary>
    ''' CreateGraphics draws on the screen surface, not on Picture_2.Image. The white clear and the
    ''' 40-pixel cross are wiped by the next repaint.
    ''' </summary>
    Private Sub DrawCrosshair(ByVal location As Point)
        Using g As Graphics = Picture_2.CreateGraphics()
            g.Clear(Drawing.Color.White)
            g.DrawLine(System.Drawing.Pens.Black, location.X - 20, location.Y, location.X + 20, location.Y)
            g.DrawLine(System.Drawing.Pens.Black, location.X, location.Y - 20, location.X, location.Y + 20)
        End Using
    End Sub

    ''' <summary>
    ''' The cursor changes only while the pointer is inside the client area. Outside it,
    ''' lastMousePosition keeps its last value, so repaints keep showing the cross at the old spot.
    ''' </summary>
    Private Sub UpdateCrosshairPosition(ByVal location As Point)
        ' Cập nhật con trỏ chuột để tạo ra hiệu ứng chữ thập
        If Picture_2.ClientRectangle.Contains(location) Then
            Picture_2.Cursor = Cursors.Cross
            Picture_2.Invalidate() ' Yêu cầu vẽ lại nền
            ' Invalidate only queues a repaint for the message loop, so storing the position right
            ' after it still reaches Picture_2_Paint before it runs.
            lastMousePosition = location ' Lưu vị trí cuối cùng của con trỏ chuột
        Else
            Picture_2.Cursor = Cursors.Default
        End If
    End Sub

    ''' <summary>
    ''' Draws full-length white crosshair lines (±2000 pixels, wider than the control) through the
    ''' stored position. A stored position of exactly (0, 0) equals Point.Empty and is treated as
    ''' having no cross.
    ''' </summary>
    Private Sub Picture_2_Paint(ByVal sender As Object, ByVal e As PaintEventArgs)
        ' Vẽ chữ thập lên Panel
        If lastMousePosition <> Point.Empty Then
            e.Graphics.DrawLine(System.Drawing.Pens.White, lastMousePosition.X - 2000, lastMousePosition.Y, lastMousePosition.X + 2000, lastMousePosition.Y)
            e.Graphics.DrawLine(System.Drawing.Pens.White, lastMousePosition.X, lastMousePosition.Y - 2000, lastMousePosition.X, lastMousePosition.Y + 2000)
        End If
    End Sub
    ''' <summary>
    ''' Registers the AutoCAD command VVB_VALLAVAN. Running it opens a new instance of this form,
    ''' separate from the object AutoCAD calls the method on.
    ''' </summary>
    <CommandMethod("VVB_VALLAVAN")>
    Public Sub SHOW_VE_VACH_BE()

        Khoi_Tao_Moi_Truong_Do_Hoa()
        ' ShowDialog blocks the command until the form is closed. The drawing setup call above
        ' runs before the form appears.
        Dim form_ve_vach_be = New main_Vach_Be
        With form_ve_vach_be
            .ShowDialog()

        End With

    End Sub


End Class

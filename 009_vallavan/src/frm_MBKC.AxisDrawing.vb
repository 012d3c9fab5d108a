' Draws a structural grid plan into the AutoCAD drawing from two form list views, Liv_Y
' (horizontal axes) and Liv_X (vertical axes), relative to the shared point pt. Each list row
' gives an axis number in column 0 and a cumulative coordinate in column 2. Columns 3, 4 and 5 of
' the row that ends each span give a beam width, a label value and an edge offset. The routine
' draws the axis lines, dimensions, bubble blocks and labels for both lists, then the beam edge
' lines and beam names, controlled by the CB_Xuat_dam and CB_Ten_dam check boxes.
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.EditorInput
Imports Microsoft.Office.Interop
Imports System.Data.OleDb
Imports System.Drawing.Drawing2D
Imports System.Math
Imports System.Threading.Thread
Imports Autodesk.AutoCAD.Colors
Imports Autodesk.AutoCAD.PlottingServices
Imports Autodesk.AutoCAD.Windows


Partial Public Class frm_MBKC
    Inherits System.Windows.Forms.Form

    Public Sub Drawwing_Axis()
        ' Because of this, a failed parse, index or drawing call skips only that statement and
        ' drawing goes on. With an empty list, reading its last item fails, so the lengths below
        ' stay 0 and the loops for that list do not run.
        On Error Resume Next
        ' The last row's cumulative coordinate is the grid's total extent. It is parsed as Double
        ' and narrowed to Integer, which rounds to nearest with ties to even, so "6000.5" gives
        ' 6000.
        Dim Length_x As Integer = Double.Parse(Me.Liv_X.Items(Me.Liv_X.Items.Count - 1).SubItems(2).Text)
        Dim Length_y As Integer = Double.Parse(Me.Liv_Y.Items(Me.Liv_Y.Items.Count - 1).SubItems(2).Text)
        ' Each axis line overshoots the outermost axes by this amount at both ends, so a 12000
        ' grid gets 13400-long lines.
        Dim H_truc As Integer = 700
        '--------------------------------------
        'MT bang
        '------------------------------------------
        '----------------------------------------------------------------------------------------------------------------
        Dim i As Integer
        ' Horizontal axes: one line, labels and bubble blocks per Liv_Y row, at y = pt.Y + the
        ' row's coordinate.
        For i = 0 To Me.Liv_Y.Items.Count - 1
            Dim h_i As Integer = Me.Liv_Y.Items(i).SubItems(2).Text
            'v Line truc
            Call mdlVeMatBang.AddlineNetDut1(CInt(pt.X - H_truc), CInt(pt.Y + h_i), CInt(pt.X + Length_x + H_truc), CInt(pt.Y + h_i), "LA.TRUC", 30)
            'them dim
            Dim kc_xa_goc_day As Integer = 1000
            ' Dimension geometry measured from the grid edge: the extension lines start 1000 out,
            ' the span dimension line sits at 1800 and the overall dimension line at 2600.
            Dim kc_xa_lanhto_day As Integer = 800 + kc_xa_goc_day
            Dim kc_xa_mtbang_day As Integer = 1600 + kc_xa_goc_day

            Dim kc_ydimd1 As Decimal
            Dim kc_ydimd2 As Decimal
            ' Only rows that have a following row start a span, so a list of n axes gives n-1 span
            ' dimensions on each side.
            If i < Me.Liv_Y.Items.Count - 1 Then
                kc_ydimd1 = Me.Liv_Y.Items(i).SubItems(2).Text
                kc_ydimd2 = Me.Liv_Y.Items(i + 1).SubItems(2).Text

                Call AddDim_MBKC(CInt(pt.X - kc_xa_goc_day), CInt(pt.Y + kc_ydimd1), CInt(pt.X - kc_xa_goc_day), CInt(pt.Y + kc_ydimd2), CInt(pt.X - kc_xa_lanhto_day), CInt(pt.Y), 90)
                ' Left overall dimension from the first axis at pt.Y to pt.Y + Length_y, one step
                ' further out at 2600.
                Call AddDim_MBKC(CInt(pt.X - kc_xa_goc_day), CInt(pt.Y), CInt(pt.X - kc_xa_goc_day), CInt(pt.Y + Length_y), CInt(pt.X - kc_xa_mtbang_day), CInt(pt.Y), 90)
                ' Right side uses the same pair of dimensions, mirrored past Length_x.
                Call AddDim_MBKC(CInt(pt.X + kc_xa_goc_day + Length_x), CInt(pt.Y + kc_ydimd1), CInt(pt.X + kc_xa_goc_day + Length_x), CInt(pt.Y + kc_ydimd2), CInt(pt.X + kc_xa_lanhto_day + Length_x), CInt(pt.Y), 90)
                Call AddDim_MBKC(CInt(pt.X + kc_xa_goc_day + Length_x), CInt(pt.Y), CInt(pt.X + kc_xa_goc_day + Length_x), CInt(pt.Y + Length_y), CInt(pt.X + kc_xa_mtbang_day + Length_x), CInt(pt.Y), 90)
            End If
            ' Called on every pass before the "TX2" inserts that follow, with the block name and
            ' the template path.
            Call Mat_Bang_Dam.NewProject("TX2", "Data\Template.dwg")
            ' Block offsets are relative to pt. The left block sits 980 further out than the 2600
            ' overall dimension line, and the right one starts at it, so both stay clear of the
            ' dimensions.
            Call mdl_mongdon.Insert_Block1(-kc_xa_mtbang_day - 980, h_i, "TX2", pt.X, pt.Y)
            Call mdl_mongdon.Insert_Block1(kc_xa_mtbang_day + Length_x, h_i, "TX2", pt.X, pt.Y)
            'Text Truc truc
            Dim X_alp As String = ""
            ' The axis number in column 0 is compared as a number and turned into a letter for 1
            ' to 25. Any other value leaves X_alp empty, so a blank label is placed.
            If Me.Liv_Y.Items(i).SubItems(0).Text = 1 Then
                X_alp = "A"
            ElseIf Me.Liv_Y.Items(i).SubItems(0).Text = 2 Then
                X_alp = "B"
            ElseIf Me.Liv_Y.Items(i).SubItems(0).Text = 3 Then
                X_alp = "C"
            ElseIf Me.Liv_Y.Items(i).SubItems(0).Text = 4 Then
                X_alp = "D"
            ElseIf Me.Liv_Y.Items(i).SubItems(0).Text = 5 Then
                X_alp = "E"
            ElseIf Me.Liv_Y.Items(i).SubItems(0).Text = 6 Then
                X_alp = "F"
            ElseIf Me.Liv_Y.Items(i).SubItems(0).Text = 7 Then
                X_alp = "G"
            ElseIf Me.Liv_Y.Items(i).SubItems(0).Text = 8 Then
                X_alp = "H"
            ElseIf Me.Liv_Y.Items(i).SubItems(0).Text = 9 Then
                X_alp = "Y"
            ElseIf Me.Liv_Y.Items(i).SubItems(0).Text = 10 Then
                X_alp = "K"
            ElseIf Me.Liv_Y.Items(i).SubItems(0).Text = 11 Then
                X_alp = "L"
            ElseIf Me.Liv_Y.Items(i).SubItems(0).Text = 12 Then
                X_alp = "M"
            ElseIf Me.Liv_Y.Items(i).SubItems(0).Text = 13 Then
                X_alp = "N"
            ElseIf Me.Liv_Y.Items(i).SubItems(0).Text = 14 Then
                X_alp = "O"
            ElseIf Me.Liv_Y.Items(i).SubItems(0).Text = 15 Then
                X_alp = "P"
            ElseIf Me.Liv_Y.Items(i).SubItems(0).Text = 16 Then
                X_alp = "K"
            ElseIf Me.Liv_Y.Items(i).SubItems(0).Text = 17 Then
                X_alp = "R"
            ElseIf Me.Liv_Y.Items(i).SubItems(0).Text = 18 Then
                X_alp = "S"
            ElseIf Me.Liv_Y.Items(i).SubItems(0).Text = 19 Then
                X_alp = "T"
            ElseIf Me.Liv_Y.Items(i).SubItems(0).Text = 20 Then
                X_alp = "U"
            ElseIf Me.Liv_Y.Items(i).SubItems(0).Text = 21 Then
                X_alp = "V"
            ElseIf Me.Liv_Y.Items(i).SubItems(0).Text = 22 Then
                X_alp = "W"
            ElseIf Me.Liv_Y.Items(i).SubItems(0).Text = 23 Then
                X_alp = "X"
            ElseIf Me.Liv_Y.Items(i).SubItems(0).Text = 24 Then
                X_alp = "Y"
            ElseIf Me.Liv_Y.Items(i).SubItems(0).Text = 25 Then
                X_alp = "Z"
            End If
            ' Letter labels, height 300, placed near the bubble blocks on both sides and lowered
            ' by 120 to sit on the axis level.
            Call mdl_ve.Addtext(CInt(pt.X - kc_xa_mtbang_day - 570 - 100), CInt(pt.Y + h_i - 120), 300, X_alp, "LA.TEXT", 0.7)
            Call mdl_ve.Addtext(CInt(pt.X + kc_xa_mtbang_day + 410 + Length_x - 100), CInt(pt.Y + h_i - 120), 300, X_alp, "LA.TEXT", 0.7)
        Next
        '----------------------------------------------------------------------------------------------------------------
        Dim k As Integer
        For k = 0 To Me.Liv_X.Items.Count - 1
            ' Vertical axes: same scheme as above with x and y swapped, using Liv_X coordinates
            ' measured from pt.X.
            Dim m_k As Integer = Me.Liv_X.Items(k).SubItems(2).Text
            'v Line truc
            Call mdlVeMatBang.AddlineNetDut1(CInt(pt.X + m_k), CInt(pt.Y - H_truc), CInt(pt.X + m_k), CInt(pt.Y + Length_y + H_truc), "LA.TRUC", 30)
            'Them dim
            Dim kc_ya_goc_day As Integer = 1000
            Dim kc_ya_lanhto_day As Integer = 800 + kc_ya_goc_day
            Dim kc_ya_mtbang_day As Integer = 1600 + kc_ya_goc_day
            'v Dim man bk chinh
            Dim kc_xdimd1 As Decimal
            Dim kc_xdimd2 As Decimal
            ' Span dimensions below and above the grid use rotation 0, with the same
            ' 1000/1800/2600 offsets measured downward from pt.Y and upward from pt.Y + Length_y.
            If k < Me.Liv_X.Items.Count - 1 Then
                kc_xdimd1 = Me.Liv_X.Items(k).SubItems(2).Text
                kc_xdimd2 = Me.Liv_X.Items(k + 1).SubItems(2).Text

                Call AddDim_MBKC(CInt(pt.X + kc_xdimd1), CInt(pt.Y - kc_ya_goc_day), CInt(pt.X + kc_xdimd2), CInt(pt.Y - kc_ya_goc_day), CInt(pt.X), CInt(pt.Y - kc_ya_lanhto_day), 0)
                Call AddDim_MBKC(CInt(pt.X), CInt(pt.Y - kc_ya_goc_day), CInt(pt.X + Length_x), CInt(pt.Y - kc_ya_goc_day), CInt(pt.X), CInt(pt.Y - kc_ya_mtbang_day), 0)

                Call AddDim_MBKC(CInt(pt.X + kc_xdimd1), CInt(pt.Y + Length_y + kc_ya_goc_day), CInt(pt.X + kc_xdimd2), CInt(pt.Y + Length_y + kc_ya_goc_day), CInt(pt.X), CInt(pt.Y + Length_y + kc_ya_lanhto_day), 0)
                Call AddDim_MBKC(CInt(pt.X), CInt(pt.Y + Length_y + kc_ya_goc_day), CInt(pt.X + Length_x), CInt(pt.Y + Length_y + kc_ya_goc_day), CInt(pt.X), CInt(pt.Y + Length_y + kc_ya_mtbang_day), 0)
            End If
            '------------------------
            Call Mat_Bang_Dam.NewProject("TY2", "Data\Template.dwg")
            ' Bottom block at 2600 below the grid, top block at 980 beyond the top 2600 line,
            ' mirroring the horizontal-axis layout.
            Call mdl_mongdon.Insert_Block1(m_k, -kc_ya_mtbang_day, "TY2", pt.X, pt.Y)
            Call mdl_mongdon.Insert_Block1(m_k, 980 + Length_y + kc_ya_mtbang_day, "TY2", pt.X, pt.Y)
            '------------------------------
            'Text Truc truc
            Dim Y_aiph As String = Me.Liv_X.Items(k).SubItems(0).Text
            ' Vertical axes keep their column-0 text as the label, with no letter mapping. It is
            ' shifted 110 left to sit roughly centred on the axis.
            Call mdl_ve.Addtext(CInt(pt.X + m_k - 110), CInt(pt.Y - kc_ya_mtbang_day - 610), 300, Y_aiph, "LA.TEXT", 0.7)
            Call mdl_ve.Addtext(CInt(pt.X + m_k - 110), CInt(pt.Y + 310 + Length_y + kc_ya_mtbang_day), 300, Y_aiph, "LA.TEXT", 0.7)
        Next
        'Dam doc
        Dim x_max As Decimal = Double.Parse(Me.Liv_X.Items(Me.Liv_X.Items.Count - 1).SubItems(2).Text)
        Dim y_max As Decimal = Double.Parse(Me.Liv_Y.Items(Me.Liv_Y.Items.Count - 1).SubItems(2).Text)
        Dim x_min As Decimal = Double.Parse(Me.Liv_X.Items(0).SubItems(2).Text)
        Dim y_min As Decimal = Double.Parse(Me.Liv_Y.Items(0).SubItems(2).Text)
        Dim j As Integer
        ' Beams along the horizontal axes: the outer loop walks Liv_X spans (j, j+1) and the inner
        ' loop walks Liv_Y spans, so every bay of the grid is visited once.
        For j = 0 To Me.Liv_X.Items.Count - 1
            If j < Me.Liv_X.Items.Count - 1 Then
                Dim x_a1 As Decimal 'Tim ttri chon dam
                Dim x_a2 As Decimal
                Dim bxdam As Decimal
                Dim hxdam As Decimal
                x_a1 = CDec(Me.Liv_X.Items(j).SubItems(2).Text) 'Chon 2.2
                x_a2 = CDec(Me.Liv_X.Items(j + 1).SubItems(2).Text) 'Chon 3.2
                ' The properties of a span come from its ending row (j+1). Column 3 is a width,
                ' column 4 feeds only the name text, and column 5 is the offset of the lower edge
                ' below the axis.
                bxdam = CDec(Me.Liv_X.Items(j + 1).SubItems(3).Text) 'Chon 3.3
                hxdam = CDec(Me.Liv_X.Items(j + 1).SubItems(5).Text) 'Chon 3.5
                Dim kc_hxdam_b As Decimal = CDec(Me.Liv_X.Items(j + 1).SubItems(4).Text)
                Dim i_truc As Integer
                For i_truc = 0 To Me.Liv_Y.Items.Count - 1
                    If i_truc < Me.Liv_Y.Items.Count - 1 Then
                        Dim j_truc1 As Decimal
                        Dim j_truc2 As Decimal
                        Dim Bdamoy As Decimal
                        Dim Hdamoy As Decimal
                        Dim kc_dcb_truc_b As Decimal

                        j_truc1 = CDec(Me.Liv_Y.Items(i_truc).SubItems(2).Text) 'Chon 4.2
                        j_truc2 = CDec(Me.Liv_Y.Items(i_truc + 1).SubItems(2).Text) 'Chon 5.2
                        Bdamoy = CDec(Me.Liv_Y.Items(i_truc + 1).SubItems(3).Text) 'Chon 5.3
                        Hdamoy = CDec(Me.Liv_Y.Items(i_truc + 1).SubItems(5).Text) 'Chon 5.5
                        kc_dcb_truc_b = CDec(Me.Liv_Y.Items(i_truc + 1).SubItems(4).Text)
                        ' The beam runs between the faces of the crossing members: from x_a1 +
                        ' Bdamoy - Hdamoy to x_a2 - Hdamoy. With x_a1=0, x_a2=6000, Bdamoy=220 and
                        ' Hdamoy=110, it spans 110 to 5890.
                        Dim xd_1 As Decimal = x_a1 + Bdamoy - Hdamoy
                        Dim xd_2 As Decimal = x_a2 - Hdamoy
                        ' Full-length extents for the first and last horizontal axes, reaching the
                        ' outer faces of the outermost crossing members.
                        Dim xd_min As Decimal = x_min - Hdamoy
                        Dim xd_max As Decimal = x_max + Bdamoy - Hdamoy
                        '--------------------------------------------------------------
                        'Ve 2 duong bien dam doc
                        Dim G_x1, G_x2, G_x3, G_x4 As Decimal
                        Dim G_y1, G_y2, G_y3, G_y4 As Decimal
                        ' Two edge lines of the beam on axis j_truc2: the lower edge at hxdam
                        ' below the axis and the upper edge bxdam above that. With bxdam=220 and
                        ' hxdam=110 they lie at -110 and +110.
                        G_x1 = xd_1
                        G_y1 = -hxdam + j_truc2
                        '----------
                        G_x2 = xd_2
                        G_y2 = -hxdam + j_truc2
                        '----------
                        G_x3 = xd_1
                        G_y3 = bxdam - hxdam + j_truc2
                        '------------
                        G_x4 = xd_2
                        G_y4 = bxdam - hxdam + j_truc2
                        '------------------

                        If Me.CB_Xuat_dam.Checked = True Then
                            ' G coordinates are relative to the grid origin. pt is passed
                            ' separately to Addline1 on layer "LA.BT".
                            Call mdl_mongdon.Addline1(CInt(G_x1), CInt(G_y1), CInt(G_x2), CInt(G_y2), "LA.BT", CInt(pt.X), CInt(pt.Y))

                            Call mdl_mongdon.Addline1(CInt(G_x3), CInt(G_y3), CInt(G_x4), CInt(G_y4), "LA.BT", CInt(pt.X), CInt(pt.Y))
                        End If
                        If Me.CB_Ten_dam.Checked = True Then
                            ' Span index 0 is named DY2, because DY1 is used for the first axis
                            ' below. For example, Bdamoy=220 and kc_dcb_truc_b=500 give
                            ' "DY2(220x500)", placed 300 above the edge midpoint.
                            Dim td1 As String = "DY" & CStr(i_truc + 2) & "(" & Bdamoy & "x" & kc_dcb_truc_b & ")"
                            Call mdl_mongdon.AddTextSXC(CInt((G_x1 + G_x2) / 2 - 740), CInt((G_y1 + G_y2) / 2 + 300), td1, 250, "LA.TEXT", 0.7, 0, CInt(pt.X), CInt(pt.Y))
                        End If
                        '--------------------------------------------------------------------------
                        Dim G_x5, G_x6, G_x7, G_x8 As Decimal
                        Dim G_y5, G_y6, G_y7, G_y8 As Decimal
                        '----------
                        G_x5 = xd_min
                        ' First horizontal axis (relative y = 0): the outer edge runs the full
                        ' grid length from xd_min to xd_max, and the inner edge is drawn per span
                        ' between member faces.
                        G_y5 = -hxdam
                        '----
                        G_x6 = xd_max
                        G_y6 = -hxdam
                        '---
                        G_x7 = xd_1
                        G_y7 = bxdam - hxdam
                        '----
                        G_x8 = xd_2
                        G_y8 = bxdam - hxdam
                        If Me.CB_Xuat_dam.Checked = True Then
                            Call mdl_mongdon.Addline1(CInt(G_x5), CInt(G_y5), CInt(G_x6), CInt(G_y6), "LA.BT", CInt(pt.X), CInt(pt.Y))

                            Call mdl_mongdon.Addline1(CInt(G_x7), CInt(G_y7), CInt(G_x8), CInt(G_y8), "LA.BT", CInt(pt.X), CInt(pt.Y))
                        End If
                        If Me.CB_Ten_dam.Checked = True Then
                            Dim td1 As String = "DY" & CStr(1) & "(" & Bdamoy & "x" & kc_dcb_truc_b & ")"
                            Call mdl_mongdon.AddTextSXC(CInt((G_x7 + G_x8) / 2 - 740), CInt((G_y7 + G_y8) / 2 + 300), td1, 250, "LA.TEXT", 0.7, 0, CInt(pt.X), CInt(pt.Y))
                        End If
                        '-------------------------
                        Dim G_x9, G_x10, G_y9, G_y10 As Decimal
                        ' Last horizontal axis: only its outer edge, full length at y_max + bxdam
                        ' - hxdam. Its inner edge comes from the per-span lines above when j_truc2
                        ' equals y_max.
                        G_x9 = xd_min
                        G_y9 = y_max + bxdam - hxdam

                        G_x10 = xd_max
                        G_y10 = y_max + bxdam - hxdam
                        If Me.CB_Xuat_dam.Checked = True Then
                            Call mdl_mongdon.Addline1(CInt(G_x9), CInt(G_y9), CInt(G_x10), CInt(G_y10), "LA.BT", CInt(pt.X), CInt(pt.Y))
                        End If
                        '--------------------------------------
                    End If
                Next
            End If
        Next
        Dim i_truc1 As Integer

        ' Beams along the vertical axes: the same bay walk with the roles of the two lists
        ' swapped. The outer loop here is over Liv_Y spans.
        For i_truc1 = 0 To Me.Liv_Y.Items.Count - 1
            If i_truc1 < Me.Liv_Y.Items.Count - 1 Then
                Dim j_truc1 As Decimal
                Dim j_truc2 As Decimal
                Dim hbdamoy As Decimal
                Dim hhdamoy As Decimal
                Dim truc_b As Decimal
                j_truc1 = CDec(Me.Liv_Y.Items(i_truc1).SubItems(2).Text) 'Chon 4.2
                j_truc2 = CDec(Me.Liv_Y.Items(i_truc1 + 1).SubItems(2).Text) 'Chon 5.2
                ' Here columns 3 and 5 of the Liv_Y span row give the width and edge offset of the
                ' vertical beam edges. Columns 3 and 5 of the Liv_X row clip the beam's ends.
                hbdamoy = CDec(Me.Liv_Y.Items(i_truc1 + 1).SubItems(3).Text) 'Chon 5.3
                hhdamoy = CDec(Me.Liv_Y.Items(i_truc1 + 1).SubItems(5).Text) 'Chon 5.5
                truc_b = CDec(Me.Liv_Y.Items(i_truc1 + 1).SubItems(4).Text)

                Dim i_truc2 As Integer
                For i_truc2 = 0 To Me.Liv_X.Items.Count - 1
                    If i_truc2 < Me.Liv_X.Items.Count - 1 Then
                        Dim x_a1 As Decimal 'Tim ttri chon dam
                        Dim x_a2 As Decimal
                        Dim bxdam As Decimal
                        Dim hxdam As Decimal
                        Dim dc_hxdam_b As Decimal

                        x_a1 = CDec(Me.Liv_X.Items(i_truc2).SubItems(2).Text) 'Chon 2.2
                        x_a2 = CDec(Me.Liv_X.Items(i_truc2 + 1).SubItems(2).Text) 'Chon 3.2
                        bxdam = CDec(Me.Liv_X.Items(i_truc2 + 1).SubItems(3).Text) 'Chon 3.3
                        hxdam = CDec(Me.Liv_X.Items(i_truc2 + 1).SubItems(5).Text) 'Chon 3.5
                        dc_hxdam_b = CDec(Me.Liv_X.Items(i_truc2 + 1).SubItems(4).Text)
                        ' With j_truc1=0, j_truc2=5000, bxdam=220 and hxdam=110, the beam runs
                        ' from 110 to 4890.
                        Dim yd_1 As Decimal = j_truc1 + bxdam - hxdam
                        Dim yd_2 As Decimal = j_truc2 - hxdam
                        Dim yd_min As Decimal = y_min - hxdam
                        Dim yd_max As Decimal = y_max + bxdam - hxdam

                        '----
                        Dim G_x11, G_x12, G_x13, G_x14 As Decimal
                        Dim G_y11, G_y12, G_y13, G_y14 As Decimal
                        ' Left edge at hhdamoy left of axis x_a2 and right edge hbdamoy right of
                        ' that. The edges are drawn only for spans ending at x_a2, so the first
                        ' axis is handled separately below.
                        G_x11 = -hhdamoy + x_a2
                        G_y11 = yd_1
                        '-------------
                        G_x12 = -hhdamoy + x_a2
                        G_y12 = yd_2
                        '---------
                        G_x13 = hbdamoy - hhdamoy + x_a2
                        G_y13 = yd_1
                        '----------
                        G_x14 = hbdamoy - hhdamoy + x_a2
                        G_y14 = yd_2
                        If Me.CB_Xuat_dam.Checked = True Then
                            Call mdl_mongdon.Addline1(CInt(G_x11), CInt(G_y11), CInt(G_x12), CInt(G_y12), "LA.BT", CInt(pt.X), CInt(pt.Y))
                            Call mdl_mongdon.Addline1(CInt(G_x13), CInt(G_y13), CInt(G_x14), CInt(G_y14), "LA.BT", CInt(pt.X), CInt(pt.Y))
                        End If
                        '-------------------------------
                        If Me.CB_Ten_dam.Checked = True Then
                            ' Vertical names are rotated 90 and placed 100 left of the edge and
                            ' 500 below the span midpoint. For example, i_truc2=0 gives
                            ' "DX2(...)".
                            Dim td3 As String = "DX" & CStr(i_truc2 + 2) & "(" & bxdam & "x" & dc_hxdam_b & ")"
                            Call mdl_mongdon.AddTextSXC(CInt((G_x11 + G_x12) / 2 - 100), CInt((G_y11 + G_y12) / 2 - 500), td3, 250, "LA.TEXT", 0.7, 90, CInt(pt.X), CInt(pt.Y))
                        End If

                        '=========================================
                        Dim G_x15, G_x16, G_x17, G_x18 As Decimal
                        Dim G_y15, G_y16, G_y17, G_y18 As Decimal
                        ' First vertical axis at relative x = 0: the outer edge runs the full
                        ' height from yd_min to yd_max, and the inner edge runs between the member
                        ' faces of the current span.
                        G_x15 = -hhdamoy
                        G_y15 = yd_min
                        '---------------------
                        G_x16 = -hhdamoy
                        G_y16 = yd_max
                        '---------------------
                        G_x17 = hbdamoy - hhdamoy
                        G_y17 = yd_1
                        '---------------------
                        G_x18 = hbdamoy - hhdamoy
                        G_y18 = yd_2

                        If Me.CB_Xuat_dam.Checked = True Then
                            Call mdl_mongdon.Addline1(CInt(G_x15), CInt(G_y15), CInt(G_x16), CInt(G_y16), "LA.BT", CInt(pt.X), CInt(pt.Y))
                            Call mdl_mongdon.Addline1(CInt(G_x17), CInt(G_y17), CInt(G_x18), CInt(G_y18), "LA.BT", CInt(pt.X), CInt(pt.Y))
                        End If

                        If Me.CB_Ten_dam.Checked = True Then
                            Dim td4 As String = "DX" & CStr(1) & "(" & bxdam & "x" & dc_hxdam_b & ")"
                            ' DX1 is shifted a further 220 left so it stays clear of the first
                            ' axis edges.
                            Call mdl_mongdon.AddTextSXC(CInt((G_x17 + G_x18) / 2 - 100 - 220), CInt((G_y17 + G_y18) / 2 - 500), td4, 250, "LA.TEXT", 0.7, 90, CInt(pt.X), CInt(pt.Y))
                        End If


                        '--------------------------------------
                        Dim G_x19, G_x20, G_y19, G_y20 As Decimal
                        ' Last vertical axis: only the outer edge at x_max + hbdamoy - hhdamoy is
                        ' added here. Its inner edge already comes from the per-span lines when
                        ' x_a2 equals x_max.
                        G_x19 = x_max + hbdamoy - hhdamoy
                        G_y19 = yd_min
                        G_x20 = x_max + hbdamoy - hhdamoy
                        G_y20 = yd_max
                        If Me.CB_Xuat_dam.Checked = True Then
                            Call mdl_mongdon.Addline1(CInt(G_x19), CInt(G_y19), CInt(G_x20), CInt(G_y20), "LA.BT", CInt(pt.X), CInt(pt.Y))
                        End If
                    End If
                Next
            End If
        Next
    End Sub
End Class

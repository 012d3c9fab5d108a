' Draws the plan view of a foundation from the numbers typed into the form's dimension boxes, and
' handles the button that exports the section view. The validation function controls entry to the
' plan routine. Every box must be numeric and both bar counts must be even before the form hides
' and the user picks an insertion point. The boxes are then read into Decimals in one fixed order,
' and every line and polyline is drawn in local coordinates with the same base pair taken from the
' picked point. Equality and order tests on the position boxes decide which sides of the column
' outline and the outer offset rectangle are drawn.
Imports System.Math
Imports System
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.ApplicationServices.Application
Imports Autodesk.AutoCAD.Internal
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.ApplicationServices

Partial Public Class Main_mong_don
    Inherits System.Windows.Forms.Form

    ' The dimension boxes of both draw buttons must hold numbers; the first that does not stops the drawing with a notice.
    Function Kich_Thuoc_Hop_Le() As Boolean
        ' The boxes are checked in the same order in which VeMbMD1 later reads them into d1 and c1
        ' to c21, so the two lists match box for box.
        For Each tb As System.Windows.Forms.Control In New System.Windows.Forms.Control() {Me.txt_Xmong, Me.txt_Ymong, Me.txt_Xcc1, Me.txt_Ycc1, Me.txt_Btl, Me.txt_Hdm1, Me.txt_Hcm, Me.txt_Hcom, Me.txt_Hg, Me.txt_Xcot1, Me.txt_Ycot1, Me.txt_X11, Me.txt_Y11, Me.txt_FaX, Me.txt_a_X, Me.txt_FaY, Me.txt_a_Y, Me.txt_SL_Thep_Cx1, Me.txt_SL_Thep_Cy1, Me.txt_DK_Thep1, Me.txt_FaDai1, Me.txt_aDai1}
            If Not IsNumeric(tb.Text) Then
                NorlazoLoi("Giá trị kích thước không hợp lệ hoặc bị bỏ trống")
                Return False
            End If
        Next
        Return True
    End Function

    Sub VeMbMD1()
        ' Any statement that fails is skipped. The dimension boxes are checked to be numeric
        ' before the form hides, so the user can still correct them.
        On Error Resume Next
        If Not Kich_Thuoc_Hop_Le() Then Exit Sub
        ' Each count is converted implicitly. A count of 7 gives 1 and stops here with the
        ' even-count notice, while 8 gives 0 and drawing continues.
        If Me.txt_SL_Thep_Cx1.Text Mod 2 <> 0 Or Me.txt_SL_Thep_Cy1.Text Mod 2 <> 0 Then
            NorlazoLoi("Số lượng thanh thép một phương theo Cx hoặc Cy là số chẵn")
            Exit Sub
        End If
        ' The form is hidden so the point can be picked in the drawing, and the pick fills pt. If
        ' SYS_GET_OUT2 is True afterwards, the form comes back and nothing is drawn.
        Me.Hide()
        Call ChonDiemChen(Point3d.Origin, pt, New String() {"Chọn vị trí đặt mặt bằng móng..."})
        If SYS_GET_OUT2 = True Then
            Me.Show()
            Exit Sub
        End If
        ' These implicit String-to-Decimal conversions follow the validation order: d1 and c1 are
        ' the outline sizes, and c2 and c3 shift the base pair.
        Dim d1 As Decimal = Me.txt_Xmong.Text
        Dim c1 As Decimal = Me.txt_Ymong.Text
        Dim c2 As Decimal = Me.txt_Xcc1.Text
        Dim c3 As Decimal = Me.txt_Ycc1.Text
        Dim c4 As Decimal = Me.txt_Btl.Text
        Dim c5 As Decimal = Me.txt_Hdm1.Text
        Dim c6 As Decimal = Me.txt_Hcm.Text
        Dim c7 As Decimal = Me.txt_Hcom.Text
        Dim c8 As Decimal = Me.txt_Hg.Text
        Dim c9 As Decimal = Me.txt_Xcot1.Text
        Dim c10 As Decimal = Me.txt_Ycot1.Text
        Dim c11 As Decimal = Me.txt_X11.Text
        Dim c12 As Decimal = Me.txt_Y11.Text
        Dim c13 As Decimal = Me.txt_FaX.Text
        Dim c14 As Decimal = Me.txt_a_X.Text
        Dim c15 As Decimal = Me.txt_FaY.Text
        Dim c16 As Decimal = Me.txt_a_Y.Text
        Dim c17 As Decimal = Me.txt_SL_Thep_Cx1.Text
        Dim c18 As Decimal = Me.txt_SL_Thep_Cy1.Text
        Dim c19 As Decimal = Me.txt_DK_Thep1.Text
        Dim c20 As Decimal = Me.txt_FaDai1.Text
        Dim c21 As Decimal = Me.txt_aDai1.Text
        '---------------------------------------------       
        Add_Line_With_XData(0, 0, d1, 0, d1, c1, c2, c3, c4, c5, c6, c7, c8, c9, c10, c11, c12, c13, c14, c15, c16, c17, c18, c19, c20, c21, CDec(pt.X - c2), CDec(pt.Y - c3))

        ' Every drawing call gets the same trailing pair, pt minus (c2, c3). With pt = (1000,
        ' 2000), c2 = 600 and c3 = 400 that pair is (400, 1600). These four lines trace the d1 by
        ' c1 outline counterclockwise from local (0, 0) on layer LA.BT.
        Addline1(0, 0, d1, 0, "LA.BT", (pt.X - c2), (pt.Y - c3))
        Addline1(d1, 0, d1, c1, "LA.BT", (pt.X - c2), (pt.Y - c3))
        Addline1(d1, c1, 0, c1, "LA.BT", (pt.X - c2), (pt.Y - c3))
        Addline1(0, c1, 0, 0, "LA.BT", (pt.X - c2), (pt.Y - c3))

        ' A missing registry value yields Nothing, and CDec(Nothing) is 0, so c24 and b1 are then
        ' zero.
        Dim c24 As Decimal = CDec(My.Computer.Registry.GetValue(REGEDIT_MD, "baove_thep_MD", Nothing))
        Dim b1 As Double = c24
        '---------------------------------------------       
        '-ve thep hai phuong
        AddPL4(c2 + c11 - c9, c3 + c12, c2 + c11, c3 + c12, c2 + c11, c3 + c12 - c10, c2 + c11 - c9, c3 + c12 - c10, "LA.BT", 0, True, pt.X - c2, pt.Y - c3)

        '-ve thep mong-------------------------------------------------
        If c11 = c2 AndAlso c3 > c12 Then
            'rem ve dai thep y
            AddPL4(c2 + c11 - c9, c3 + c12 + 50, c2 + c11 + 50, c3 + c12 + 50, c2 + c11 + 50, c3 + c12 - c10 - 50, c2 + c11 - c9, c3 + c12 - c10 - 50, "LA.KHAC", 0, True, pt.X - c2, pt.Y - c3)
            ' rem ve thep mong
            Addline1(d1, 0, c2 + c11 + 50, c3 + c12 - c10 - 50, "LA.KHAC", pt.X - c2, pt.Y - c3)
            ' In this first branch, where c11 equals c2 and c3 exceeds c12, the column outline is
            ' widened by 50 on top, right and bottom only. These lines join the foundation's right
            ' corners (d1, 0) and (d1, c1) to the outline's two right corners.
            Addline1(d1, c1, c2 + c11 + 50, c3 + c12 + 50, "LA.KHAC", pt.X - c2, pt.Y - c3)

            ' The outer rectangle lies c4 beyond the bottom, right and top, but its left side
            ' stays on x = 0, like the unwidened left edge of the column outline.
            Addline1(0, -c4, d1 + c4, -c4, "LA.KHAC", pt.X - c2, pt.Y - c3)

            Addline1(d1 + c4, -c4, d1 + c4, c1 + c4, "LA.KHAC", pt.X - c2, pt.Y - c3)

            Addline1(d1 + c4, c1 + c4, 0, c1 + c4, "LA.KHAC", pt.X - c2, pt.Y - c3)

            Addline1(0, c1 + c4, 0, -c4, "LA.KHAC", pt.X - c2, pt.Y - c3)
        ElseIf c12 = c3 AndAlso c2 > c11 Then
            AddPL4(c2 + c11 - c9 - 50, c3 + c12 + 50, c2 + c11 + 50, c3 + c12 + 50, c2 + c11 + 50, c3 + c12 - c10, c2 + c11 - c9 - 50, c3 + c12 - c10, "LA.KHAC", 0, True, pt.X - c2, pt.Y - c3)

            Addline1(0, c1, c2 + c11 - c9 - 50, c3 + c12 + 50, "LA.KHAC", pt.X - c2, pt.Y - c3)
            Addline1(d1, c1, c2 + c11 + 50, c3 + c12 + 50, "LA.KHAC", pt.X - c2, pt.Y - c3)

            Addline1(-c4, 0, d1 + c4, 0, "LA.KHAC", pt.X - c2, pt.Y - c3)
            Addline1(d1 + c4, 0, d1 + c4, c1 + c4, "LA.KHAC", pt.X - c2, pt.Y - c3)

            Addline1(d1 + c4, c1 + c4, -c4, c1 + c4, "LA.KHAC", pt.X - c2, pt.Y - c3)
            Addline1(-c4, c1 + c4, -c4, 0, "LA.KHAC", pt.X - c2, pt.Y - c3)
        ElseIf c12 = c3 AndAlso c11 = c2 Then
            AddPL4(c2 + c11 - c9, c3 + c12 + 50, c2 + c11 + 50, c3 + c12 + 50, c2 + c11 + 50, c3 + c12 - c10, c2 + c11 - c9, c3 + c12 - c10, "LA.KHAC", 0, True, pt.X - c2, pt.Y - c3)
            Addline1(d1, c1, c2 + c11 + 50, c3 + c12 + 50, "LA.KHAC", pt.X - c2, pt.Y - c3)
            Addline1(0, 0, d1 + c4, 0, "LA.KHAC", pt.X - c2, pt.Y - c3)
            Addline1(d1 + c4, 0, d1 + c4, c1 + c4, "LA.KHAC", pt.X - c2, pt.Y - c3)
            Addline1(d1 + c4, c1 + c4, 0, c1 + c4, "LA.KHAC", pt.X - c2, pt.Y - c3)
            Addline1(0, c1 + c4, 0, 0, "LA.KHAC", pt.X - c2, pt.Y - c3)
        Else
            ' When c11 equals d1 minus c2, c2 + c11 lands on d1, so the right edge is not widened,
            ' only the two left corners are joined and no outer rectangle is drawn. For example,
            ' d1 = 2000, c2 = 600 and c11 = 1400 takes this path.
            If c11 = d1 - c2 Then
                AddPL4(c2 + c11 - c9 - 50, c3 + c12 + 50, c2 + c11, c3 + c12 + 50, c2 + c11, c3 + c12 - c10 - 50, c2 + c11 - c9 - 50, c3 + c12 - c10 - 50, "LA.KHAC", 0, True, pt.X - c2, pt.Y - c3)
                Addline1(0, c1, c2 + c11 - c9 - 50, c3 + c12 + 50, "LA.KHAC", pt.X - c2, pt.Y - c3)
                Addline1(0, 0, c2 + c11 - c9 - 50, c3 + c12 - c10 - 50, "LA.KHAC", pt.X - c2, pt.Y - c3)
            Else
                ' In the general case the outline is widened by 50 on all four sides, and each
                ' foundation corner is joined to the matching outline corner. The outer rectangle
                ' then runs c4 beyond every edge.
                AddPL4(c2 + c11 - c9 - 50, c3 + c12 + 50, c2 + c11 + 50, c3 + c12 + 50, c2 + c11 + 50, c3 + c12 - c10 - 50, c2 + c11 - c9 - 50, c3 + c12 - c10 - 50, "LA.KHAC", 0, True, pt.X - c2, pt.Y - c3)
                Addline1(0, c1, c2 + c11 - c9 - 50, c3 + c12 + 50, "LA.KHAC", pt.X - c2, pt.Y - c3)
                Addline1(0, 0, c2 + c11 - c9 - 50, c3 + c12 - c10 - 50, "LA.KHAC", pt.X - c2, pt.Y - c3)

                Addline1(d1, 0, c2 + c11 + 50, c3 + c12 - c10 - 50, "LA.KHAC", pt.X - c2, pt.Y - c3)
                Addline1(d1, c1, c2 + c11 + 50, c3 + c12 + 50, "LA.KHAC", pt.X - c2, pt.Y - c3)

                Addline1(-c4, -c4, d1 + c4, -c4, "LA.KHAC", pt.X - c2, pt.Y - c3)
                Addline1(d1 + c4, -c4, d1 + c4, c1 + c4, "LA.KHAC", pt.X - c2, pt.Y - c3)
                Addline1(d1 + c4, c1 + c4, -c4, c1 + c4, "LA.KHAC", pt.X - c2, pt.Y - c3)
                Addline1(-c4, c1 + c4, -c4, -c4, "LA.KHAC", pt.X - c2, pt.Y - c3)
            End If
        End If
    End Sub
    ''' <summary>
    ''' The export runs only after a positive licence check from a new Active_main. Otherwise that
    ''' form is shown as a modal AutoCAD dialog and nothing is drawn.
    ''' </summary>
    Private Sub btn_XuatMatCat_Click(sender As Object, e As EventArgs) Handles btn_XuatMatCat.Click
        Dim up As New Active_main
        Dim c1 As Boolean = up.Kiem_Tra_Ban_Quyen99
        If c1 = True Then
            ' The graphics environment and dimension style are prepared before the form hides and
            ' the export runs. Layer colours are set only after the form has closed and the
            ' message is written.
            Call Khoi_Tao_Moi_Truong_Do_Hoa_LT()
            Call Create_Dim_Style_Sub()
            Me.Hide()
            Call XuatMongThongKe()
            Me.Close()
            Dim ed As Editor = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Editor
            ed.WriteMessage(vbLf & "Cảm ơn bạn đã sử dụng sxCAD!")
            Call SetLayerColor_SETUP()
        Else
            Dim formx As New Active_main
            Autodesk.AutoCAD.ApplicationServices.Application.ShowModalDialog(formx)
        End If
    End Sub

End Class

' Draws many isolated footings at once and fills footing sizes from points picked in the drawing.
' The bulk-draw handler selects centre lines, finds where they intersect inside one transaction,
' and then draws at each intersection a label, a 3D footing and a lean-concrete block, all built
' from the same form values. The current intersection is written to mdl_ve.pt before anything is
' drawn for it, and the form is closed before the transaction commits. A nine-point pick routine
' writes rounded coordinate differences into the dimension boxes, which in turn fire the
' quick-setup handlers. Other handlers show or hide the pile group and switch the interface
' language.
Imports Autodesk.AutoCAD.ApplicationServices.Core
Imports Autodesk.AutoCAD.Colors
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
imports Autodesk.AutoCAD.GraphicsInterface

Imports Autodesk.AutoCAD.Runtime

Partial Public Class MongDonNew
    Inherits System.Windows.Forms.Form

    ' Ngôn ngữ: False = Tiếng Việt, True = Tiếng Anh

    Private Sub btn_ve_nhieu_mong_Click(sender As Object, e As EventArgs) Handles btn_ve_nhieu_mong.Click
        Try
            Dim doc As Autodesk.AutoCAD.ApplicationServices.Document = Application.DocumentManager.MdiActiveDocument
            Dim ed As Editor = doc.Editor

            '---------------------------
            '1. Chọn đường tim 
            '---------------------------
            Dim psr As PromptSelectionResult = ed.GetSelection(
            New SelectionFilter({
                New TypedValue(CInt(DxfCode.Start), "*LINE")
            })
        )
            ' A cancelled or empty pick leaves the handler before the document is locked or a
            ' transaction is opened, so nothing is drawn.
            If psr.Status <> PromptStatus.OK Then Exit Sub
            ' This selects every polyline that carries xdata registered under the application name
            ' "MIVELIA.VHH.COL".
            Dim pl_RS As PromptSelectionResult = ed.SelectAll(
            New SelectionFilter(
            {New TypedValue(CType(DxfCode.Start, Integer), "*POLYLINE"),
             New TypedValue(CType(DxfCode.XDataStart, Integer)),
             New TypedValue(CType(DxfCode.ExtendedDataRegAppName, Integer), "MIVELIA.VHH.COL")} _
            ))
            ' The handler runs from a form event rather than a command, so the document must be
            ' locked before its database is changed.
            Using doc.LockDocument()
                Dim db As Database = doc.Database
                ' Only Commit at the end keeps the new entities; an AutoCAD exception inside the
                ' loop disposes the transaction uncommitted, so no footing from that run is kept.
                Using tr As Transaction = db.TransactionManager.StartTransaction()
                    'Lấy danh sách đường b_tim
                    Dim b_tim_DBO = New DBObjectCollection
                    Dim b_tim_List As New List(Of Curve)
                    For Each selObj As SelectedObject In psr.Value
                        ' The "*LINE" filter also matches types that are not Curve, such as MLINE;
                        ' TryCast gives Nothing for those and they are skipped.
                        Dim ent As Entity = TryCast(tr.GetObject(selObj.ObjectId, OpenMode.ForRead), Entity)
                        Dim cv As Curve = TryCast(ent, Curve)
                        If cv Is Nothing Then Continue For
                        ' Both collections receive the same curves; the DBObjectCollection is the
                        ' form passed to the intersection routine.
                        b_tim_DBO.Add(cv)
                        b_tim_List.Add(cv)
                    Next
                    'Lấy danh sách đường pl_list
                    Dim pl_List As New List(Of Curve)
                    ' SelectAll fails when the drawing has no tagged polylines, and pl_List then
                    ' stays empty instead of raising an error.
                    If pl_RS.Status = PromptStatus.OK Then
                        For Each selObj As SelectedObject In pl_RS.Value
                            Dim ent As Entity = TryCast(tr.GetObject(selObj.ObjectId, OpenMode.ForRead), Entity)
                            Dim cv As Curve = TryCast(ent, Curve)
                            ' Curves whose Bounds has no value have no extents, so they are left
                            ' out.
                            If cv Is Nothing OrElse cv.Bounds Is Nothing Then Continue For
                            pl_List.Add(cv)
                        Next
                    End If

                    'chọn giao điểm
                    Dim gBlist = Mat_Bang_Dam.TimGiaoCat.Intersects(b_tim_DBO, 1)
                    ' Only Point3d items from the intersection result are kept; anything else it
                    ' returns is dropped by OfType.
                    Dim diem_Giao = gBlist.OfType(Of Point3d).ToList

                    ' Runs once before the loop, so whatever it sets up is shared by every footing
                    ' drawn in this run.
                    Khoi_Tao_sxcad()

                    ' One footing per intersection; every form value is read again on each pass
                    ' but does not change, so all footings get the same shape.
                    For Each p In diem_Giao
                        mdl_ve.pt = p
                        '.....................

                        Dim Name_md As String = txtName_md.Text
                        ' With no placement option checked, Dang_md is 0, no branch below runs,
                        ' and the eight n_ and d_ values keep their default of 0.
                        Dim Dang_md As Double = If(rdo_Dung_Tam.Checked = True, 1,
                                                If(rdo_Lech_X.Checked = True, 2,
                                                If(rdo_Lech_Y.Checked = True, 3,
                                                If(rdo_Lech_X_Y.Checked = True, 4, 0))))

                        Dim XMong As Double = ToDouble(txt_Xmong.Text, 0)
                        Dim YMong As Double = ToDouble(txt_Ymong.Text, 0)
                        Dim Xccot As Double = ToDouble(txt_Xccot.Text, 0)
                        Dim Yccot As Double = ToDouble(txt_Yccot.Text, 0)
                        Dim Xcot As Double = ToDouble(txt_Xcot.Text, 0)
                        Dim Ycot As Double = ToDouble(txt_Ycot.Text, 0)
                        Dim Hcom As Double = ToDouble(txt_Hcom.Text, 0)
                        Dim Hcm As Double = ToDouble(txt_Hcm.Text, 0)
                        Dim Hdm As Double = ToDouble(txt_Hdm.Text, 0)
                        Dim Xcc As Double = ToDouble(txt_Xcc.Text, 0)
                        Dim Ycc As Double = ToDouble(txt_Ycc.Text, 0)
                        Dim X1 As Double = ToDouble(txt_X1.Text, 0)
                        Dim Y1 As Double = ToDouble(txt_Y1.Text, 0)
                        Dim CDN As Double = ToDouble(txt_CDN.Text, 0)
                        Dim CDTN As Double = ToDouble(txt_CDTN.Text, 0)
                        Dim CoGiang As Double = If(cob_Giang.Checked = True, 1, 0)
                        Dim CDG As Double = ToDouble(txt_CDG.Text, 0)
                        Dim HGiang As Double = ToDouble(txt_Hgiang.Text, 0)
                        Dim btl As Double = ToDouble(txt_btl.Text, 0)
                        Dim bv As Double = ToDouble(txt_bv.Text, 0)
                        Dim HaiLop As Double = If(cob_HaiLopThepDe.Checked = True, 1, 0)
                        Dim ThepCotSoLe As Double = If(cob_ThepCotSoLe.Checked = True, 1, 0)
                        Dim ThepDeCoNeo As Double = If(cob_MongNhaCongNghiep.Checked = True, 1, 0)
                        Dim MongNhaCongNghiep As Double = If(cob_ThepDeCoNeo.Checked = True, 1, 0)
                        Dim Thep_lopduoi_x As Double = If(cob_lop_duoi_x.Checked = True, 1, 0)
                        Dim bvc As Double = ToDouble(txt_bvc.Text, 0)
                        Dim CoCuTram As Double = If(rdb_MongCuTram.Checked = True, 1, 0)
                        Dim Lcutram As Double = ToDouble(txt_Lcu.Text, 0)
                        Dim DKcutram As Double = ToDouble(txt_DKcu.Text, 0)
                        Dim MatDocutram As Double = ToDouble(txt_MatdoCu.Text, 0)
                        Dim DayDemCat As Double = ToDouble(txt_DayDemCat.Text, 0)
                        Dim NenDemCat As Double = If(rdb_MongDemCat.Checked = True, 1, 0)

                        Dim sl_thep_x As Double = ToDouble(txt_SL_Thep_Cx.Text, 0) 'số luợng thép Cx (trên phương X)
                        Dim sl_thep_y As Double = ToDouble(txt_SL_Thep_Cy.Text, 0) 'số luợng thép Cy (trên phương Y)
                        Dim d_thep_Cx_Cy As Double = ToDouble(txt_DK_Thep.Text, 0) 'Đường kính thép Cx , Cy
                        Dim Fa_Dai As Double = ToDouble(txt_FaDai.Text, 0)
                        Dim a_Dai As Double = ToDouble(txt_aDai.Text, 0)
                        Dim Fa_Thep_Cau_Tao As Double = ToDouble(txt_FaX.Text, 0)
                        Dim Fa_thep_phuong_Y As Double = ToDouble(txt_FaY.Text, 0)
                        Dim a_Thep_cau_tao_X As Double = ToDouble(txt_a_X.Text, 0)
                        Dim a_thep_Y As Double = ToDouble(txt_a_Y.Text, 0) 'Khoảng cách giữa 2 thép Cy
                        Dim d_thepM1X1 As Double
                        Dim d_thepM2X2 As Double
                        Dim d_thepM3Y1 As Double
                        Dim d_thepM4Y2 As Double
                        Dim n_M1X1 As Double
                        Dim n_M2X2 As Double
                        Dim n_M3Y1 As Double
                        Dim n_M4Y2 As Double

                        ' The d_ values become the lean-concrete overhang on each side, and the n_
                        ' values are passed to HinhMongDon. A zero removes the overhang on that
                        ' side: with btl = 100 in mode 2, the block starts at the footing's X edge
                        ' and is 100 wider in X, all of it on the far side.
                        If Dang_md = 1 Then '  Dạng_1: đặt vuông góc hai trục đồng thời
                            n_M1X1 = 50
                            n_M2X2 = 50
                            n_M3Y1 = 50
                            n_M4Y2 = 50
                            d_thepM1X1 = ToDouble(txt_btl.Text, 0)
                            d_thepM2X2 = ToDouble(txt_btl.Text, 0)
                            d_thepM3Y1 = ToDouble(txt_btl.Text, 0)
                            d_thepM4Y2 = ToDouble(txt_btl.Text, 0)

                        ElseIf Dang_md = 2 Then '   Dạng_2: đặt theo trục X
                            n_M1X1 = 0
                            n_M2X2 = 50
                            n_M3Y1 = 50
                            n_M4Y2 = 50
                            d_thepM1X1 = 0
                            d_thepM2X2 = ToDouble(txt_btl.Text, 0)
                            d_thepM3Y1 = ToDouble(txt_btl.Text, 0)
                            d_thepM4Y2 = ToDouble(txt_btl.Text, 0)

                        ElseIf Dang_md = 3 Then '     Dạng_3: đặt theo phương Y
                            n_M1X1 = 50
                            n_M2X2 = 50
                            n_M3Y1 = 0
                            n_M4Y2 = 50
                            d_thepM1X1 = ToDouble(txt_btl.Text, 0)
                            d_thepM2X2 = ToDouble(txt_btl.Text, 0)
                            d_thepM3Y1 = 0
                            d_thepM4Y2 = ToDouble(txt_btl.Text, 0)

                        ElseIf Dang_md = 4 Then '   Dạng_4: đặt song song với cạnh đáy móng
                            n_M1X1 = 0
                            n_M2X2 = 50
                            n_M3Y1 = 0
                            n_M4Y2 = 50
                            d_thepM1X1 = 0
                            d_thepM2X2 = ToDouble(txt_btl.Text, 0)
                            d_thepM3Y1 = 0
                            d_thepM4Y2 = ToDouble(txt_btl.Text, 0)
                        End If
                        ' Each axis is split into three strips: the part before the column neck,
                        ' the neck, and the remainder. With XMong = 2000, X1 = 700 and Xccot =
                        ' 600, dX0 = 700; if X1 + Xccot is more than XMong, dX0 goes negative.
                        Dim dX1 As Double = X1
                        Dim dX2 As Double = Xccot
                        Dim dX0 As Double = XMong - X1 - Xccot
                        Dim dY1 As Double = Y1
                        Dim dY2 As Double = Yccot
                        Dim dY0 As Double = YMong - Y1 - Yccot
                        Dim H_de As Double = Hdm
                        Dim H_canh As Double = Hcm
                        Dim H_co As Double = Hcom

                        '………………………………………………
                        Dim strtenthamso As String = (Name_md & "$" & Dang_md & "$" & XMong & "$" & YMong & "$" & Xccot & "$" & Yccot & "$" & Xcot & "$" & Ycot & "$" & Hcom & "$" & Hcm & "$" & Hdm & "$" & Xcc & "$" & Ycc & "$" & X1 & "$" & Y1 & "$" & CDN & "$" & CDTN & "$" & CoGiang & "$" & CDG & "$" & HGiang & "$" & btl & "$" & HaiLop & "$" & sl_thep_x & "$" & sl_thep_y & "$" & d_thep_Cx_Cy & "$" & Fa_Dai & "$" & a_Dai & "$" & Fa_Thep_Cau_Tao & "$" & Fa_thep_phuong_Y & "$" & a_Thep_cau_tao_X & "$" & a_thep_Y & "$" & d_thepM1X1 & "$" & d_thepM2X2 & "$" & d_thepM3Y1 & "$" & d_thepM4Y2 & "$" & bv & "$" & ThepCotSoLe & "$" & ThepDeCoNeo & "$" & MongNhaCongNghiep & "$" & Thep_lopduoi_x & "$" & bvc & "$" & CoCuTram & "$" & Lcutram & "$" & DKcutram & "$" & MatDocutram & "$" & DayDemCat & "$" & NenDemCat)
                        ' The $-joined string built just above keeps its values in a fixed order
                        ' and is passed unchanged to HinhMongDon. Every drawing call is placed
                        ' relative to (pt.X - Xcc, pt.Y - Ycc); with pt = (5000, 3000) and Xcc =
                        ' Ycc = 1000 that is (4000, 2000). The label sits in X at the middle of
                        ' the neck and in Y at the middle of the strip beyond it.
                        AddTextSXC(dX1 + dX2 / 2, dY1 + dY2 + dY0 / 2, Name_md, CDbl(caochu_MD() * 3), LA_TEXT(), 0.7, 0, pt.X - Xcc, pt.Y - Ycc, False)
                        'Thêm khối móng đơn
                        cmd_Khoi3D.HinhMongDon(pt.X - Xcc, pt.Y - Ycc, strtenthamso, LA_BT(), dY1, dY2, dY0, dX1, dX2, dX0, H_de, H_canh, H_co, n_M1X1, n_M2X2, n_M3Y1, n_M4Y2, "MB", Khoi3dMongDon, 1, 1, Name_md, 1)
                        'Thêm khối BT lót
                        cmd_Khoi3D.HinhHopChuNhat(pt.X - Xcc - d_thepM1X1, pt.Y - Ycc - d_thepM3Y1, "", LA_KHAC(), d_thepM3Y1 + dY1 + dY2 + dY0 + d_thepM4Y2, d_thepM1X1 + dX1 + dX2 + dX0 + d_thepM2X2, btl, "MB", Khoi3dBeTongLot, 1, 1, Name_md, 1)

                    Next

                    ' The form closes before Commit, which still runs inside the same Using block.
                    Me.Close()
                    tr.Commit()
                End Using
            End Using
        Catch etex As Autodesk.AutoCAD.Runtime.Exception
            ' Only AutoCAD runtime exceptions are reported here; any other exception passes to the
            ' caller.
            EDs.WriteLine(etex.Message, "")
        End Try
    End Sub

    ''' <summary>
    ''' The pile group is shown only while the pile-foundation option is checked.
    ''' </summary>
    Private Sub rdb_MongCuTram_CheckedChanged(sender As Object, e As EventArgs) Handles rdb_MongCuTram.CheckedChanged
        If rdb_MongCuTram.Checked = True Then
            grCuTram.Visible = True
        Else
            grCuTram.Visible = False
        End If

    End Sub

    ''' <summary>
    ''' Each of the three foundation-type handlers tests the pile option, not its own button, so the
    ''' pile group always follows the pile option whichever button changes.
    ''' </summary>
    Private Sub rdb_MongDemCat_CheckedChanged(sender As Object, e As EventArgs) Handles rdb_MongDemCat.CheckedChanged
        If rdb_MongCuTram.Checked = True Then
            grCuTram.Visible = True
        Else
            grCuTram.Visible = False
        End If
    End Sub

    Private Sub rdb_MongThuong_CheckedChanged(sender As Object, e As EventArgs) Handles rdb_MongThuong.CheckedChanged
        If rdb_MongCuTram.Checked = True Then
            grCuTram.Visible = True
        Else
            grCuTram.Visible = False
        End If
    End Sub


    ''' <summary>
    ''' Fires on every keystroke and on every programmatic assignment, including the one made by the
    ''' point-pick routine.
    ''' </summary>
    Private Sub txt_Xmong_TextChanged(sender As Object, e As EventArgs) Handles txt_Xmong.TextChanged
        Call set_up_mong_don_nhanh()
    End Sub

    Private Sub txt_Ymong_TextChanged(sender As Object, e As EventArgs) Handles txt_Ymong.TextChanged
        Call set_up_mong_don_nhanh()
    End Sub

    ''' <summary>
    ''' The form is hidden while nine points are picked in a fixed order: two footing corners, two
    ''' neck corners, then five elevations. Each pick after the first rubber-bands from the previous
    ''' point. A cancel at any step shows the form again and leaves every text box unchanged,
    ''' because the boxes are written only after all nine points are in.
    ''' </summary>
    Public Sub Lay_9Diem_DaiXY()
        Dim doc As Autodesk.AutoCAD.ApplicationServices.Document = Application.DocumentManager.MdiActiveDocument
        Dim ed As Editor = doc.Editor
        Me.Hide()

        Dim ptR(8) As Point3d

        Dim prompts() As String = {"Chọn góc dưới-trái móng",
                           "Chọn góc trên-phải móng",
                           "Chọn góc dưới-trái cổ cột",
                           "Chọn góc trên-phải cổ cột",
                           "Chọn cao độ 0.00",
                           "Chọn cao độ tự nhiên",
                           "Chọn cao độ đáy cổ cột",
                           "Chọn cao độ cánh móng",
                           "Chọn cao độ đế móng"}

        For i As Integer = 0 To 8
            Dim ppo As New PromptPointOptions(vbLf & prompts(i))


            ' Nếu có điểm trước → dùng làm neo và hiển thị rubber-band
            If i > 0 Then
                ' The previous point is only a visual base for the rubber band; the value returned
                ' is still the picked point.
                ppo.BasePoint = ptR(i - 1)
            End If

            Dim ppr As PromptPointResult = ed.GetPoint(ppo)
            If ppr.Status <> PromptStatus.OK Then
                Me.Show()
                Exit Sub
            End If

            ' Giữ tọa độ theo UCS hiện tại
            ptR(i) = ppr.Value
            ed.WriteMessage(vbLf & "P" & i + 1 & "=" & ptR(i).ToString)
        Next

        ' Plan sizes come from X and Y differences of the corner points, and heights come from Y
        ' differences of the elevation points picked in a section, all rounded to whole units.
        ' With ptR(7).Y = 1200 and ptR(8).Y = 800, the base height is 400. Setting txt_Xmong and
        ' txt_Ymong runs the quick-setup routine once for each.
        txt_Xmong.Text = Math.Round((ptR(1).X - ptR(0).X), 0).ToString()
        txt_Ymong.Text = Math.Round((ptR(1).Y - ptR(0).Y), 0).ToString()
        txt_Xccot.Text = Math.Round((ptR(3).X - ptR(2).X), 0).ToString()
        txt_Yccot.Text = Math.Round((ptR(3).Y - ptR(2).Y), 0).ToString()
        txt_Hdm.Text = Math.Round((ptR(7).Y - ptR(8).Y), 0).ToString()
        txt_Hcm.Text = Math.Round((ptR(6).Y - ptR(7).Y), 0).ToString()
        ' The neck height is measured from the 0.00 level down to the neck bottom, and the
        ' natural-ground value from 0.00 down to natural ground.
        txt_Hcom.Text = Math.Round((ptR(4).Y - ptR(6).Y), 0).ToString()
        txt_CDTN.Text = Math.Round((ptR(4).Y - ptR(5).Y), 0).ToString()
        txt_X1.Text = Math.Round((ptR(2).X - ptR(0).X), 0).ToString()
        txt_Y1.Text = Math.Round((ptR(2).Y - ptR(0).Y), 0).ToString()
        Me.Show()

    End Sub

    ''' <summary>
    ''' Starts the nine-point pick that fills the dimension boxes.
    ''' </summary>
    Private Sub Button1_Click_1(sender As Object, e As EventArgs) Handles Button1.Click
        Call Lay_9Diem_DaiXY()
    End Sub

    ''' <summary>
    ''' The toggled language is saved through SaveSetting under the sxCAD / MongDonNew / Language
    ''' key as "EN" or "VI", and the button caption then shows the language a further click would
    ''' switch to.
    ''' </summary>
    Private Sub btn_EN_VN_Click(sender As Object, e As EventArgs) Handles btn_EN_VN.Click
        isEnglish = Not isEnglish
        SaveSetting("sxCAD", "MongDonNew", "Language", If(isEnglish, "EN", "VI"))
        CapNhatNgonNgu()
        btn_EN_VN.Text = If(isEnglish, "VI", "EN")
    End Sub
End Class

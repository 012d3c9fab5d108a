' Builds pile cap solids in the active AutoCAD drawing and handles the form's buttons for batch
' drawing, 3D views and pile-table edits. Draw_Plan_Border3 reads the first Pilecap row and every
' column row, creates a solid chosen by so_canh and phuong_ve, reorients it through
' Xoay_DiChuyen_Khoi_3D, and attaches XData with the dimensions, the stirrup steel total and the
' temp file's lines. The batch handlers either tag grid-line intersections and call Draw_MB_Mong
' at each one, or reload each gathered pile cap's saved lines into the form through the temp file
' and draw them stacked downwards, followed by a single table. SYS_Load_File_Status2 is shared
' state: while it is True, the TextChanged handlers skip recalculation so loading values does not
' trigger Get_Data.
Imports System.IO
Imports System.Runtime.CompilerServices
Imports System.Runtime.InteropServices
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports vallavan.Mat_Bang_Dam

Partial Public Class frmMainPFD
    Inherits System.Windows.Forms.Form

#Region "Draw Plan Section"

    Public Sub Draw_Plan_Border3(Xo As Decimal, Yo As Decimal, is_X_Section As Boolean)
        ' The temp file's lines are later copied one by one into XData, so the solid carries the
        ' form's saved input; the file is read only if it exists.
        Dim filePath As String = File_Save_Temp()
        Dim datas As String()
        If File.Exists(filePath) Then
            datas = File.ReadAllLines(filePath)
        End If

        ' Both tables must have rows, because row 0 of the pilecap table and every column row are
        ' read below.
        If molSYS_VAR2.Data_Pilecap_Table.Rows.Count = 0 OrElse molSYS_VAR2.Data_Column_Table.Rows.Count = 0 Then
            MsgBox("Không có dữ liệu Pilecap hoặc Column → Không thể vẽ!")
            Exit Sub
        End If

        ' Only the first pilecap row is used, and its fields are converted late-bound, so a
        ' missing or non-numeric value throws here.
        Dim slck As Integer = Data_Pilecap_Table.Rows(0)("slck_dai_mong")
        Dim lbMongCoc As String = Data_Pilecap_Table.Rows(0)("label")

        Dim so_canh As Integer = Data_Pilecap_Table.Rows(0)("so_canh")
        Dim phuong_ve As Integer = Data_Pilecap_Table.Rows(0)("phuong_ve")
        Dim lx As Decimal = Data_Pilecap_Table.Rows(0)("lx")
        Dim ly As Decimal = Data_Pilecap_Table.Rows(0)("ly")
        ' Every column's cx and cy is kept as text and later joined with ";", so two columns with
        ' cx 400 and 500 give "400;500".
        Dim cxList As New List(Of String)
        Dim cyList As New List(Of String)
        For Each row As DataRow In Data_Column_Table.Rows
            cxList.Add(row("cx").ToString())
            cyList.Add(row("cy").ToString())
        Next
        Dim lx1 As Decimal = Data_Pilecap_Table.Rows(0)("lx1")
        Dim ly1 As Decimal = Data_Pilecap_Table.Rows(0)("ly1")
        Dim h As Integer = Data_Pilecap_Table.Rows(0)("h")

        'Đáy
        Dim x_Dgd As Decimal = Xo - lx / 2
        Dim x_Tgd As Decimal = Xo + lx / 2
        ' x_Dgd and y_Dgd form the lower-left corner of the lx by ly footprint, which is the
        ' insertion point and the rotation centre; Xo = 5000 with lx = 2000 gives x_Dgd = 4000.
        Dim y_Dgd As Decimal = Yo - ly / 2
        Dim y_Tgd As Decimal = Yo + ly / 2

        Dim doc = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
        Dim db As Database = doc.Database
        ' One transaction covers creation and XData and is committed only when a solid was made;
        ' otherwise it is disposed without a commit.
        Using tr As Transaction = db.TransactionManager.StartTransaction()
            Dim blkTbl As BlockTable = tr.GetObject(db.BlockTableId, OpenMode.ForRead)
            Dim btr As BlockTableRecord = tr.GetObject(blkTbl(BlockTableRecord.ModelSpace), OpenMode.ForWrite)
            Dim objId As ObjectId = ObjectId.Null

            ' so_canh selects the shape helper (1 rectangle, 2 Hinh5Canh, 3 Hinh6Canh) and
            ' phuong_ve selects its orientation; any other combination leaves objId null and leads
            ' to the failure message.
            Select Case so_canh
                Case 1
                    objId = HinhHopChuNhat(x_Dgd, y_Dgd, "Strings", LA_BT(), ly, lx, h, "MB", Khoi3dMongCocVuong, 1, slck, lbMongCoc, slck)
                Case 2
                    ' Cases that swap lx/ly (and lx1/ly1) pass the dimensions in the other order,
                    ' and the remaining orientations are reached by rotating a drawn solid.
                    Select Case phuong_ve
                        Case 1
                            objId = Hinh5Canh(x_Dgd, y_Dgd, "Strings", LA_BT(), lx, ly, h, lx1, ly1, "MB", Khoi3dMongCoc5Canh, 1, slck, lbMongCoc, slck)
                            ' The solid is rotated about its lower-left corner and then shifted by
                            ' lx, ly or both; the angle is in radians, so 90 * (PI / 180) is about
                            ' 1.5708.
                            Xoay_DiChuyen_Khoi_3D(objId, 90 * (Math.PI / 180), New Vector3d(lx, 0, 0), x_Dgd, y_Dgd)
                        Case 2
                            objId = Hinh5Canh(x_Dgd, y_Dgd, "Strings", LA_BT(), ly, lx, h, ly1, lx1, "MB", Khoi3dMongCoc5Canh, 1, slck, lbMongCoc, slck)
                        Case 4
                            objId = Hinh5Canh(x_Dgd, y_Dgd, "Strings", LA_BT(), lx, ly, h, lx1, ly1, "MB", Khoi3dMongCoc5Canh, 1, slck, lbMongCoc, slck)
                            Xoay_DiChuyen_Khoi_3D(objId, -90 * (Math.PI / 180), New Vector3d(0, ly, 0), x_Dgd, y_Dgd)
                        Case 3
                            objId = Hinh5Canh(x_Dgd, y_Dgd, "Strings", LA_BT(), ly, lx, h, ly1, lx1, "MB", Khoi3dMongCoc5Canh, 1, slck, lbMongCoc, slck)
                            Xoay_DiChuyen_Khoi_3D(objId, 180 * (Math.PI / 180), New Vector3d(lx, ly, 0), x_Dgd, y_Dgd)
                    End Select
                Case 3
                    Select Case phuong_ve
                        Case 1
                            ' Case 1 needs no rotation, while case 2 uses the same call and is
                            ' then turned 180 degrees.
                            objId = Hinh6Canh(x_Dgd, y_Dgd, "Strings", LA_BT(), ly, lx, h, ly1, lx1, lx1, ly1, "MB", Khoi3dMongCoc6Canh, 1, slck, lbMongCoc, slck)
                        Case 2
                            objId = Hinh6Canh(x_Dgd, y_Dgd, "Strings", LA_BT(), ly, lx, h, ly1, lx1, lx1, ly1, "MB", Khoi3dMongCoc6Canh, 1, slck, lbMongCoc, slck)
                            Xoay_DiChuyen_Khoi_3D(objId, 180 * (Math.PI / 180), New Vector3d(lx, ly, 0), x_Dgd, y_Dgd)
                        Case 3
                            objId = Hinh6Canh(x_Dgd, y_Dgd, "Strings", LA_BT(), lx, ly, h, lx1, ly1, ly1, lx1, "MB", Khoi3dMongCoc6Canh, 1, slck, lbMongCoc, slck)
                            Xoay_DiChuyen_Khoi_3D(objId, 90 * (Math.PI / 180), New Vector3d(lx, 0, 0), x_Dgd, y_Dgd)
                        Case 4
                            objId = Hinh6Canh(x_Dgd, y_Dgd, "Strings", LA_BT(), lx, ly, h, lx1, ly1, ly1, lx1, "MB", Khoi3dMongCoc6Canh, 1, slck, lbMongCoc, slck)
                            Xoay_DiChuyen_Khoi_3D(objId, -90 * (Math.PI / 180), New Vector3d(0, ly, 0), x_Dgd, y_Dgd)
                    End Select
            End Select

            If Not objId.IsNull Then
                Dim ent = TryCast(tr.GetObject(objId, OpenMode.ForWrite), Entity)
                If ent IsNot Nothing Then
                    ' 2. Gắn Xdata
                    Dim hDay As Double = Data_Pilecap_Table.Rows(0)("h")
                    Dim hCot As Integer = Data_Pilecap_Table.Rows(0)("h_cocot")
                    Dim lx1MongCoc As Double = Data_Pilecap_Table.Rows(0)("lx1")
                    Dim ly1MongCoc As Double = Data_Pilecap_Table.Rows(0)("ly1")
                    ' The loop leaves Cx and Cy holding the last column row only; the joined lists
                    ' carry every column.
                    Dim Cx As Double, Cy As Double
                    For Each row As DataRow In Data_Column_Table.Rows
                        Cx = row("cx")
                        Cy = row("cy")
                    Next

                    Dim ma_tieu_chuan As String = Me.txtGEI_Label.Text
                    Dim tong_thep_dai As Decimal = 0

                    ' Called before the loop that reads TK_Num2 and TK_List2.
                    HelpPFD.Draw_Tap_Hop_Thong_Ke_Cot_Thep()
                    ' The loop is 1-based and includes TK_Num2; only entries whose A_Symbol is 1
                    ' add to the stirrup steel total.
                    For i As Integer = 1 To TK_Num2
                        If TK_List2(i).A_Symbol = 1 Then
                            tong_thep_dai += Tinh_Tong_Khoi_Luong_Thep_Dai_Mong(i)
                        End If
                    Next

                    ' The values are stored by position with no labels, so their order is the
                    ' record layout of this group.
                    ent.XData = Xdatas.InitXdata("MONGCOC_VALLAVAN", {
                        ma_tieu_chuan,
                        lx,
                        ly,
                        hDay,
                        lx1MongCoc,
                        ly1MongCoc,
                        Cx,
                        Cy,
                        hCot,
                        tong_thep_dai,
                        so_canh,
                        String.Join(";", cxList),
                        String.Join(";", cyList)
                    })

                    'Tạo Xdata cho Pilecap Collistion
                    Dim rb = Xdatas.InitXdata("MONGCOC_VALLAVAN.TH", {
                        h, so_canh, phuong_ve, lx, ly,
                         String.Join(";", cxList),
                         String.Join(";", cyList),
                         tong_thep_dai,
                         lx1MongCoc,
                         ly1MongCoc
                    })

                    ' Ghi toàn bộ dòng vào XDATA (chuỗi với mã option 1000)
                    For Each line In datas
                        ' Group code 1000 is an XData string, so each file line is stored as its
                        ' own string value after the listed values.
                        rb.Add(New TypedValue(1000, line))
                    Next

                    ' Each registered app name keeps its own XData group on the entity, so this
                    ' second assignment under MONGCOC_VALLAVAN.TH does not clear the
                    ' MONGCOC_VALLAVAN group set above.
                    ent.XData = rb
                End If
                ' The commit sits inside the null check, so nothing is saved when no solid was
                ' created.
                tr.Commit()
            End If

            ' The message reports both selectors so that an unsupported so_canh and phuong_ve pair
            ' can be identified.
            If objId.IsNull Then
                MsgBox("Tạo khối thất bại: So_canh = " & so_canh & ", Phuong_Ve = " & phuong_ve)
            End If
        End Using
    End Sub


    'Quay , di chuyển khối 3D 
    Public Shared Sub Xoay_DiChuyen_Khoi_3D(objId As ObjectId, angle As Double, moveVector As Vector3d, baseX As Double, baseY As Double)
        ' The solid is rotated first about (baseX, baseY) around Z and then displaced; reversing
        ' the order would rotate the shifted solid about the old corner and place it elsewhere. A
        ' null id returns without doing anything.
        If objId.IsNull Then Exit Sub


        ' This opens its own transaction on the working database; when called inside
        ' Draw_Plan_Border3's transaction it is nested, so its changes become final only when the
        ' outer transaction commits.
        Using tr As Transaction = HostApplicationServices.WorkingDatabase.TransactionManager.StartTransaction()
            Dim ent As Entity = TryCast(tr.GetObject(objId, OpenMode.ForWrite), Entity)

            If ent IsNot Nothing Then

                'xoay 

                Dim basePt As New Point3d(baseX, baseY, 0)
                Dim rotMatrix As Matrix3d = Matrix3d.Rotation(angle, Vector3d.ZAxis, basePt)
                ent.TransformBy(rotMatrix)
                'di chuyển 
                Dim moveMatrix As Matrix3d = Matrix3d.Displacement(moveVector)
                ent.TransformBy(moveMatrix)
            End If
            tr.Commit()
        End Using
    End Sub
    'end của Quay , di chuyển khối 3D 

    Public Function Add_LineEnt(X1 As Decimal, Y1 As Decimal, X2 As Decimal, Y2 As Decimal, tLayer As String) As Curve
        ' The line is only created, not added to any database, so the caller must append it;
        ' SetDatabaseDefaults runs before the layer is set so the layer assignment is not
        ' overwritten.
        Dim l1 As New Line(
            New Point3d(X1, Y1, 0),
                       New Point3d(X2, Y2, 0)
                       )
        l1.SetDatabaseDefaults()
        l1.Layer = tLayer
        Return l1
    End Function
#End Region


#Region "ve 3d soild"
    ''' <summary>
    ''' The user picks grid lines, each intersection point is found, the curves through it are
    ''' tagged, and a footing plan is drawn at every point.
    ''' </summary>
    Private Sub btn_ve_nhieu_mong_Click(sender As Object, e As EventArgs) Handles btn_ve_nhieu_mong.Click
        Try

            Dim doc = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
            Dim ed As Editor = doc.Editor
            Dim acSSPrompt As PromptSelectionResult

            'Select dam:
            Dim dama As PromptSelectionResult = ed.GetSelection(
                New SelectionFilter(New TypedValue() {
                    New TypedValue(DxfCode.Start, "*LINE")
                    }))

            If dama.Status <> PromptStatus.OK Then
                Exit Sub
            End If

            ' TypedValue(-3) starts the XData part of the filter, so only polylines carrying XData
            ' under MIVELIA.VHH.COL are selected.
            acSSPrompt = ed.SelectAll(
                New SelectionFilter(New TypedValue() {
                    New TypedValue(DxfCode.Start, "*POLYLINE"),
                    New TypedValue(-3),
                    New TypedValue(DxfCode.ExtendedDataRegAppName, "MIVELIA.VHH.COL")
                    }))

            ' The document is locked because this form event writes tags to the database.
            Using doc.LockDocument
                Dim db = doc.Database

                Using tr As Transaction = db.TransactionManager.StartTransaction
                    Dim collAllIdBound As DBObjectCollection = New DBObjectCollection()
                    Dim collAllBound As New List(Of Curve)

                    For Each acObjSSObj As SelectedObject In dama.Value
                        ' Curves are opened for write because XData is added to them later in the
                        ' same transaction.
                        Dim acEnt As Curve = TryCast(tr.GetObject(acObjSSObj.ObjectId, OpenMode.ForWrite), Curve)
                        If acEnt Is Nothing Then
                            Continue For
                        End If
                        collAllIdBound.Add(acEnt)
                        collAllBound.Add(acEnt)
                    Next

                    'Tụ hợp cột: 
                    Dim collAllIdBoundCot As New List(Of Curve)
                    If acSSPrompt.Status = PromptStatus.OK Then

                        For Each acObjSSObj As SelectedObject In acSSPrompt.Value
                            Dim acEnt As Curve = TryCast(tr.GetObject(acObjSSObj.ObjectId, OpenMode.ForWrite), Curve)
                            If acEnt Is Nothing OrElse acEnt.Bounds Is Nothing Then
                                Continue For
                            End If

                            collAllIdBoundCot.Add(acEnt)
                        Next
                    End If

                    'Lay gia tri
                    Dim PtGiaoNhau As List(Of Point3d) = TimGiaoCat.Intersects(collAllIdBound, 1).OfType(Of Point3d)().ToList()

                    If PtGiaoNhau.Count > 0 Then
                        ' coll_new refers to the same list as collAllBound, not a copy.
                        Dim coll_new As List(Of Curve) = collAllBound
                        For Each pt As Point3d In PtGiaoNhau
                            ' The test is on the bounding box with a 0.01 tolerance, so a curve
                            ' gets tagged when the point lies inside its extents, not only when
                            ' the point lies exactly on it.
                            For Each item In coll_new.Where(Function(ur) ur.Bounds.Value.Contains(pt, 0.01))
                                'Tao XData
                                Xdatas.AddXdata(item, "MIVELIA.VHH.GRI", {"MIVELIA.VHH.GRI"})
                            Next
                        Next
                    End If



                    ' Draw_MB_Mong runs once per intersection point, at that point's X and Y.
                    For Each pt As Point3d In PtGiaoNhau
                        Draw_MB_Mong(pt.X, pt.Y)
                    Next
                    ' The form is closed before the commit, so the tags are saved only after the
                    ' drawing loop finishes.
                    Me.Close()
                    tr.Commit()
                End Using
            End Using

        Catch ex As Autodesk.AutoCAD.Runtime.Exception

            ' Only AutoCAD runtime exceptions are caught and written out; other exceptions
            ' propagate.
            EDs.WriteLine(ex.Message, "")
        End Try
    End Sub

    Private Sub Ve_mc_nhieu_mong_Click(sender As Object, e As EventArgs) Handles Ve_mc_nhieu_mong.Click
        ' Each gathered pile cap is reloaded into the form and drawn in turn, and the steel data
        ' collected is then put into one table.
        Dim allData As List(Of MongCocInfor) = Ve3DMongCocExts.TongHopMongCoc()
        If allData.Count = 0 Then Exit Sub
        Me.Hide()
        'pick a point:
        Dim pt = Get_Point2(vbLf & "Chọn điểm chèn: ")
        Dim allCauKien As List(Of CauKienInfor) = New List(Of CauKienInfor)
        Dim filePath As String = File_Save_Temp()
        For Each Mongct In allData
            ' Entries with three or fewer data lines are skipped and do not move the insertion
            ' point.
            If Mongct.Datas.Count > 3 Then
                ' The same temp file is overwritten for every entry and then reopened, so the form
                ' controls take that entry's values.
                File.WriteAllLines(filePath, Mongct.Datas)

                Dim check As Boolean = False
                File_Open_Ex(filePath, check)
                If check = False Then
                    MsgBox("Đọc file không thành công!", MsgBoxStyle.Critical, "Thông báo !")
                    ' If reading fails, the defaults are loaded and drawing still goes ahead for
                    ' this entry.
                    Default_Data()
                End If

                ' While the flag is True, the TextChanged handlers below return at once, so
                ' Update_Value can fill the controls without repeated Get_Data calls.
                SYS_Load_File_Status2 = True
                Call Update_Value() ' cập nhật dữ liệu

                SYS_Load_File_Status2 = False
                Call GRAPHIC_Draw_Model()

                ' This is set after the flag is cleared, so its TextChanged handler runs Get_Data
                ' when Count is above 0.
                So_Luong_Dai.Text = Mongct.Count.ToString()

                molSYS_VAR2.TuyenTinh = cThepDaiShop.Checked
                Dim cauKien = HelpPFD.Draw_Main(pt.X, pt.Y)
                ' Only results that contain steel are added to the table, but the point moves down
                ' either way.
                If cauKien IsNot Nothing AndAlso cauKien.Steels.Any() Then
                    cauKien.TenCK = txtGEI_Label.Text
                    cauKien.SoluongCK = CStr(Mongct.Count)
                    allCauKien.Add(cauKien)
                End If
                'Updan tọa độ 
                Dim YY As Double = If(cThepDaiShop.Checked, 15000, 10000)
                Dim Step_Y = mdl_MatBangLuoi.ToDouble(txtGEO_Ly.Text, 0) + YY
                pt = pt.Move(0, -Step_Y, 0)
            End If

        Next
        If allCauKien.Count > 0 Then
            Mat_Bang_Dam.TongHopBlockSteels.DrawTable(allCauKien)
        End If
    End Sub

    Private Sub btn_3D_Click(sender As Object, e As EventArgs) Handles btn_3D.Click
        Me.Close()
        Ve3DMongCocExts.PRCMake3d_don_thang()
    End Sub

    Private Sub btn_view_Click(sender As Object, e As EventArgs) Handles btn_view.Click
        Me.Close()
        Dim ed = Curs.Editor
        ' An implied selection is whatever the user picked before pressing the button.
        Dim pRes As PromptSelectionResult = ed.SelectImplied()
        Dim objs As New List(Of ObjectId)
        Dim objs_sup As New List(Of ObjectId)

        If pRes.Status = PromptStatus.OK Then
            objs = pRes.Value.GetObjectIds().ToList()
        Else
            ' With no pre-selection, solids and lines tagged under either MongCocInfor application
            ' name are selected and made the implied selection, so the view command acts on them.
            objs_sup = EDs.SelectAll(ed, 0, "3DSOLID,*LINE", -3, 1001, "MIVELIA.MBD.MongCocInfor.3DSOLID,MIVELIA.MBD.MongCocInfor.3DLINE")
            If objs_sup.Any Then objs_sup.SetImpiled()
        End If
        ' The command sets the SW isometric view and then zooms to the previous selection.
        EDs.RunCmdAsync(Nothing, "_-view _SWiso _Zoom _o _p  ")
    End Sub
    Private Sub btn_top_Click(sender As Object, e As EventArgs) Handles btn_top.Click
        Me.Close()
        EDs.RunCmdAsync(Nothing, "_-view _TOP ")
    End Sub

    Private Sub btn_del_Click(sender As Object, e As EventArgs) Handles btn_del.Click
        Me.Close()
        Ve3DMongCocExts.Del3d_Mong_coc_Solid()
    End Sub

    Private Sub Button6_Click(sender As Object, e As EventArgs) Handles Button6.Click
        ' The new row is numbered one past the current count, with zero in its other two cells.
        Dim dem = dataPILE_Pile.Rows.Count
        dataPILE_Pile.Rows.Add(dem + 1, 0, 0)
        Call Get_Data()
        Call GRAPHIC_Draw_Model()
        Dim filePath As String = File_Save_Temp()
    End Sub

    Private Sub Button7_Click_1(sender As Object, e As EventArgs) Handles Button7.Click
        Try
            Call Get_Data()
            Call GRAPHIC_Draw_Model()
            Dim filePath As String = File_Save_Temp()
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Critical, "Thông báo !")
        End Try
    End Sub

    Private Sub Button20_Click(sender As Object, e As EventArgs) Handles Button20.Click
        ' Lấy dòng đang được chọn
        Dim selectedRow As DataGridViewRow = dataPILE_Pile.CurrentRow

        ' The grid's placeholder new row cannot be removed, so it gets the warning instead.
        If selectedRow IsNot Nothing AndAlso Not selectedRow.IsNewRow Then
            ' Xóa dòng được chọn
            dataPILE_Pile.Rows.Remove(selectedRow)
            ' Cập nhật dữ liệu
            Get_Data()
        Else
            MessageBox.Show("Không thể xóa dòng này.", "Thông báo", MessageBoxButtons.OK, MessageBoxIcon.Warning)
        End If
        Dim filePath As String = File_Save_Temp()
    End Sub

    Private Sub txtH_Co_cot_TextChanged(sender As Object, e As EventArgs) Handles txtH_Co_cot.TextChanged
        Try

            If SYS_Load_File_Status2 Then Return
            ' CDbl followed by assignment to Integer rounds to an integer, and empty or
            ' non-numeric text throws into the empty Catch, so a cleared box does not recalculate.
            Dim value As Integer = CDbl(Me.txtH_Co_cot.Text)
            If value > 0 Then 'tranh loi khi xoa chu trong hop text
                Call Get_Data()
            End If
        Catch ex As Exception

        End Try
    End Sub


    Private Sub So_Luong_Dai_TextChanged(sender As Object, e As EventArgs) Handles So_Luong_Dai.TextChanged
        Try
            If SYS_Load_File_Status2 Then Return
            ' The same guard as above applies: a value of zero or text that cannot be converted
            ' leaves the data unchanged.
            Dim value As Integer = CDbl(Me.So_Luong_Dai.Text)
            If value > 0 Then 'tranh loi khi xoa chu trong hop text
                Call Get_Data()
            End If
        Catch ex As Exception

        End Try
    End Sub

    Private Sub txtBAR_Basement_Floor_Thick_TextChanged(sender As Object, e As EventArgs) Handles txtBAR_Basement_Floor_Thick.TextChanged
        Try
            If SYS_Load_File_Status2 Then Return
            ' The floor thickness uses the same rule, with Get_Data running only for a positive
            ' integer value.
            Dim value As Integer = CDbl(Me.txtBAR_Basement_Floor_Thick.Text)
            If value > 0 Then 'tranh loi khi xoa chu trong hop text
                Call Get_Data()
            End If
        Catch ex As Exception

        End Try
    End Sub


    Private Sub LinkLabel1_LinkClicked(sender As Object, e As LinkLabelLinkClickedEventArgs) Handles LinkLabel1.LinkClicked
        ' Opens the link stored in link_Video_TKL.
        OpenBrowser(link_Video_TKL)
    End Sub

#End Region

End Class

' Builds pile-cap models in AutoCAD from the form's data tables and drives batch drawing.
' Draw_Plan_Border3 reads the first pile-cap row and all column rows and creates a 3D solid whose
' builder and rotation depend on so_canh and phuong_ve. It then attaches two XData sets, the
' second also holding every line of the temp file. The button handlers do four jobs: draw plans at
' grid-line intersections, lay out sections for each collected pile cap by round-tripping its data
' through the temp file, and switch views or delete solids. The TextChanged handlers skip Get_Data
' while SYS_Load_File_Status2 is true, so loaders set that flag around Update_Value.
Imports System.Drawing.Imaging
Imports System.Net.NetworkInformation
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Colors
Imports Autodesk.AutoCAD.GraphicsInterface
Imports Autodesk.AutoCAD.LayerManager
Imports Newtonsoft.Json
Imports vallavan.Mat_Bang_Dam


Partial Public Class frmMainPFD
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Centres the footing on (Xo, Yo) and hands the builders its lower-left corner: Lx = 2000 and
    ''' Xo = 5000 give X1 = 4000. is_X_Section is not read in this body.
    ''' </summary>
    Sub Draw_Plan_Border3(ByVal Xo As Decimal, ByVal Yo As Decimal, ByVal is_X_Section As Boolean)

        Dim stArray() As String
        Dim Dir_Temp As String = File_Save_Temp()

        ' If the temp file is absent, stArray stays Nothing and the second XData set gets no file
        ' lines.
        If System.IO.File.Exists(Dir_Temp) Then
            stArray = System.IO.File.ReadAllLines(Dir_Temp)
        End If
        ' Both tables must have rows, because Rows(0) and the column rows are read below.
        If Data_Pilecap_Table.Rows.Count = 0 OrElse Data_Column_Table.Rows.Count = 0 Then
            MsgBox("Không có dữ liệu Pilecap hoặc Column → Không thể vẽ!")
            Return
        End If


        ' Only the first pile-cap row is used, and its Object cells are converted implicitly to
        ' Integer, String and Decimal.
        Dim dai_mong As Integer = Data_Pilecap_Table.Rows(0).Item("slck_dai_mong")
        Dim label As String = Data_Pilecap_Table.Rows(0).Item("label")
        Dim so_canh As Integer = Data_Pilecap_Table.Rows(0).Item("so_canh")
        Dim phuong_ve As Integer = Data_Pilecap_Table.Rows(0).Item("phuong_ve")
        Dim Lx As Decimal = Data_Pilecap_Table.Rows(0).Item("lx")
        Dim Ly As Decimal = Data_Pilecap_Table.Rows(0).Item("ly")

        ' Column sizes are kept as strings so they can be joined with ";" into the XData.
        Dim cx_list As New List(Of String)
        Dim cy_list As New List(Of String)
        For Each row As DataRow In Data_Column_Table.Rows
            cx_list.Add(row("cx").ToString())
            cy_list.Add(row("cy").ToString())
        Next

        Dim Lx1 As Decimal = Data_Pilecap_Table.Rows(0).Item("lx1")
        Dim Ly1 As Decimal = Data_Pilecap_Table.Rows(0).Item("ly1")
        Dim H As Integer = Data_Pilecap_Table.Rows(0).Item("h")

        Dim X1 As Decimal = Xo - Lx / 2
        Dim X2 As Decimal = Xo + Lx / 2
        Dim Y1 As Decimal = Yo - Ly / 2
        Dim Y2 As Decimal = Yo + Ly / 2

        ' Tạo Khối 3D
        Dim doc As Document = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
        Dim db As Database = doc.Database

        ' Ghi XDATA vào đối tượng solid
        Using tr As Transaction = db.TransactionManager.StartTransaction()
            Dim bt As BlockTable = tr.GetObject(db.BlockTableId, OpenMode.ForRead)
            Dim btr As BlockTableRecord = tr.GetObject(bt(BlockTableRecord.ModelSpace), OpenMode.ForWrite)

            Dim objId As ObjectId = ObjectId.Null

            ' Tạo khối 3D theo số cạnh và phương vẽ
            Select Case so_canh
                ' The rectangle passes Ly before Lx, the reverse of the order used by the 5-sided
                ' builds for phuong_ve 1 and 4.
                Case 1 ' Hình chữ nhật
                    objId = cmd_Khoi3D.HinhHopChuNhat(X1, Y1, "Strings", LA_BT, Ly, Lx, H, "MB", Khoi3dMongCocVuong, 1, dai_mong, label, dai_mong)

                ' An unlisted phuong_ve, or a so_canh other than 1 to 3, leaves objId Null, and
                ' the failure message below is shown.
                Case 2 ' Hình 5 cạnh
                    Select Case phuong_ve
                        Case 1
                            objId = cmd_Khoi3D.Hinh5Canh(X1, Y1, "Strings", LA_BT, Lx, Ly, H, Lx1, Ly1, "MB", Khoi3dMongCoc5Canh, 1, dai_mong, label, dai_mong)
                            ' Rotates +90° about (X1, Y1), then shifts by (Lx, 0). A point (X1+a,
                            ' Y1+b) becomes (X1-b, Y1+a) and then (X1+Lx-b, Y1+a).
                            Xoay_DiChuyen_Khoi_3D(objId, Math.PI / 2, New Vector3d(Lx, 0, 0), X1, Y1)
                        Case 2
                            objId = cmd_Khoi3D.Hinh5Canh(X1, Y1, "Strings", LA_BT, Ly, Lx, H, Ly1, Lx1, "MB", Khoi3dMongCoc5Canh, 1, dai_mong, label, dai_mong)
                        Case 4
                            objId = cmd_Khoi3D.Hinh5Canh(X1, Y1, "Strings", LA_BT, Lx, Ly, H, Lx1, Ly1, "MB", Khoi3dMongCoc5Canh, 1, dai_mong, label, dai_mong)
                            Xoay_DiChuyen_Khoi_3D(objId, -Math.PI / 2, New Vector3d(0, Ly, 0), X1, Y1)
                        Case 3
                            objId = cmd_Khoi3D.Hinh5Canh(X1, Y1, "Strings", LA_BT, Ly, Lx, H, Ly1, Lx1, "MB", Khoi3dMongCoc5Canh, 1, dai_mong, label, dai_mong)
                            ' A 180° turn about (X1, Y1) followed by a shift of (Lx, Ly) maps
                            ' (X1+a, Y1+b) to (X1+Lx-a, Y1+Ly-b). So a shape filling the Lx×Ly box
                            ' lands back on the same box, mirrored through its centre.
                            Xoay_DiChuyen_Khoi_3D(objId, Math.PI, New Vector3d(Lx, Ly, 0), X1, Y1)
                    End Select

                Case 3 ' Hình 6 cạnh
                    Select Case phuong_ve
                        Case 1
                            ' Hexagon cases 1 and 2 share the same build, and case 2 adds only the
                            ' 180° turn. Cases 3 and 4 swap the main and inset dimensions and
                            ' rotate by ±90°.
                            objId = cmd_Khoi3D.Hinh6Canh(X1, Y1, "Strings", LA_BT, Ly, Lx, H, Ly1, Lx1, Lx1, Ly1, "MB", Khoi3dMongCoc6Canh, 1, dai_mong, label, dai_mong)
                        Case 2
                            objId = cmd_Khoi3D.Hinh6Canh(X1, Y1, "Strings", LA_BT, Ly, Lx, H, Ly1, Lx1, Lx1, Ly1, "MB", Khoi3dMongCoc6Canh, 1, dai_mong, label, dai_mong)
                            Xoay_DiChuyen_Khoi_3D(objId, Math.PI, New Vector3d(Lx, Ly, 0), X1, Y1)
                        Case 3
                            objId = cmd_Khoi3D.Hinh6Canh(X1, Y1, "Strings", LA_BT, Lx, Ly, H, Lx1, Ly1, Ly1, Lx1, "MB", Khoi3dMongCoc6Canh, 1, dai_mong, label, dai_mong)
                            Xoay_DiChuyen_Khoi_3D(objId, Math.PI / 2, New Vector3d(Lx, 0, 0), X1, Y1)
                        Case 4
                            objId = cmd_Khoi3D.Hinh6Canh(X1, Y1, "Strings", LA_BT, Lx, Ly, H, Lx1, Ly1, Ly1, Lx1, "MB", Khoi3dMongCoc6Canh, 1, dai_mong, label, dai_mong)
                            Xoay_DiChuyen_Khoi_3D(objId, -Math.PI / 2, New Vector3d(0, Ly, 0), X1, Y1)
                    End Select
            End Select

            ' XData is written and the transaction committed only when a solid was created.
            ' Otherwise the transaction is disposed uncommitted.
            If Not objId.IsNull Then
                Dim solidObj = TryCast(tr.GetObject(objId, OpenMode.ForWrite), Entity)
                If solidObj IsNot Nothing Then

                    ' h is read again here as Double, while H above is an Integer.
                    Dim h_mong As Double = Data_Pilecap_Table.Rows(0).Item("h")
                    Dim h_cocot As Integer = Data_Pilecap_Table.Rows(0).Item("h_cocot")
                    Dim lcx As Double = Data_Pilecap_Table.Rows(0).Item("lx1")
                    Dim lcy As Double = Data_Pilecap_Table.Rows(0).Item("ly1")
                    Dim ccx As Double
                    Dim ccy As Double
                    ' Each pass overwrites ccx/ccy, so with several columns only the last row's
                    ' cx/cy reach the first XData set. All columns go into the joined lists.
                    For Each row As DataRow In Data_Column_Table.Rows
                        ccx = row("cx")
                        ccy = row("cy")
                    Next

                    ' The stored label comes from the text box, not from the table's label field.
                    Dim label1 As String = txtGEI_Label.Text
                    Dim KL_mong As Decimal = 0
                    HelpPFD.Draw_Tap_Hop_Thong_Ke_Cot_Thep()
                    ' TK_List2 is read 1-based up to TK_Num2. Only entries whose A_Symbol equals
                    ' SYS_ID_TK_SYMBOL_01_CK2 add to KL_mong, which stays 0 when none match.
                    For i As Integer = 1 To molThongKe2.TK_Num2
                        If molThongKe2.TK_List2(i).A_Symbol = molThongKe2.SYS_ID_TK_SYMBOL_01_CK2 Then
                            KL_mong = KL_mong + molThongKe2.Tinh_Tong_Khoi_Luong_Thep_Dai_Mong(i)
                        End If
                    Next

                    solidObj.XData = Xdatas.InitXdata(
                        "MONGCOC_VALLAVAN",
                        label1,
                        Lx,
                        Ly,
                        h_mong,
                        lcx,
                        lcy,
                        ccx,
                        ccy,
                        h_cocot,
                        KL_mong,
                        so_canh,
                        String.Join(";", cx_list),
                        String.Join(";", cy_list)
                    )

                    ' Assigning XData replaces only the application groups present in the buffer.
                    ' This set, under its own app name, therefore sits beside the first one.
                    Dim values As ResultBuffer = Xdatas.InitXdata("MONGCOC_VALLAVAN.TH", H, so_canh, phuong_ve, Lx, Ly, String.Join(";", cx_list), String.Join(";", cy_list), KL_mong, lcx, lcy)
                    If stArray IsNot Nothing Then
                        For Each line As String In stArray
                            ' Each temp-file line is appended as a DXF 1000 string, in file order,
                            ' after the fixed values.
                            values.Add(New TypedValue(1000, line))
                        Next
                    End If
                    solidObj.XData = values

                End If
                tr.Commit()
            End If

            If objId.IsNull Then
                MsgBox("Tạo khối thất bại: So_canh = " & so_canh & ", Phuong_Ve = " & phuong_ve)
                Return
            End If
        End Using

    End Sub

    ''' <summary>
    ''' Rotates about the Z axis through (baseX, baseY, 0), then translates. Because the rotation
    ''' pivots on a fixed point, swapping the two transforms would give a different position. A Null
    ''' id does nothing.
    ''' </summary>
    Public Shared Sub Xoay_DiChuyen_Khoi_3D(ByVal objId As ObjectId, ByVal angle As Double, ByVal moveVector As Vector3d, ByVal baseX As Double, ByVal baseY As Double)
        If Not objId.IsNull Then
            Using tr As Transaction = HostApplicationServices.WorkingDatabase.TransactionManager.StartTransaction()
                Dim ent As Entity = TryCast(tr.GetObject(objId, OpenMode.ForWrite), Entity)

                If ent IsNot Nothing Then
                    Dim basePoint As New Point3d(baseX, baseY, 0)

                    ' Xoay quanh Z
                    Dim rotMatrix = Matrix3d.Rotation(angle, Vector3d.ZAxis, basePoint)
                    ent.TransformBy(rotMatrix)

                    ' Di chuyển nếu có vector
                    Dim moveMatrix = Matrix3d.Displacement(moveVector)
                    ent.TransformBy(moveMatrix)

                End If
                tr.Commit()
            End Using

        End If
    End Sub

    ''' <summary>
    ''' Returns a Line that belongs to no database, so the caller must append it. Defaults are
    ''' applied before Layer so they do not overwrite it.
    ''' </summary>
    Function Add_LineEnt(ByVal X1 As Decimal, ByVal Y1 As Decimal, ByVal X2 As Decimal, ByVal Y2 As Decimal, ByVal tLayer As String) As Curve
        Dim result As Autodesk.AutoCAD.DatabaseServices.Line
        result = New Autodesk.AutoCAD.DatabaseServices.Line(New Point3d(X1, Y1, 0), New Point3d(X2, Y2, 0))
        result.SetDatabaseDefaults()
        result.Layer = tLayer
        Return result
    End Function

    Private Sub btn_ve_nhieu_mong_Click(sender As Object, e As EventArgs) Handles btn_ve_nhieu_mong.Click
        Try
            Dim acDoc As Document = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
            Dim ed As Editor = acDoc.Editor

            ' 1. Chọn Polyline và Line
            Dim lineSelection As PromptSelectionResult = ed.GetSelection(
                New SelectionFilter({
                    New TypedValue(DxfCode.Start, "*LINE")
                })
            )

            ' Cancelling the pick ends the command before any transaction starts.
            If lineSelection.Status <> PromptStatus.OK Then Exit Sub

            ' Chọn toàn bộ các POLYLINE có XData "MIVELIA.IXSATOR.COL" trong bản vẽ
            Dim polySelection As PromptSelectionResult = ed.SelectAll(
           New SelectionFilter({
               New TypedValue(DxfCode.Start, "*POLYLINE"),
               New TypedValue(-3),
               New TypedValue(1001, "MIVELIA.IXSATOR.COL")
           })
       )


            ' ✅ Bắt đầu Transaction
            Using acLckDoc As DocumentLock = acDoc.LockDocument
                Dim db As Database = acDoc.Database
                Using tr As Transaction = db.TransactionManager.StartTransaction()
                    Dim col As New DBObjectCollection
                    Dim lines As New List(Of Curve)
                    ' The picked curves are opened for write because matching ones get XData
                    ' later.
                    For Each obj As SelectedObject In lineSelection.Value
                        Dim curve As Curve = TryCast(tr.GetObject(obj.ObjectId, OpenMode.ForWrite), Curve)
                        If curve Is Nothing Then Continue For
                        col.Add(curve)
                        lines.Add(curve)
                    Next

                    ' Lọc các Polyline có XData IXSATOR.COL và có GetBounds
                    Dim polyPilmongs As New List(Of Curve)
                    If polySelection.Status = PromptStatus.OK Then
                        For Each obj As SelectedObject In polySelection.Value
                            Dim curve As Curve = TryCast(tr.GetObject(obj.ObjectId, OpenMode.ForWrite), Curve)

                            If curve Is Nothing OrElse Not curve.Bounds.HasValue Then Continue For
                            polyPilmongs.Add(curve)
                        Next
                    End If

                    ' Intersection points are computed among all picked curves, with a second
                    ' argument of 1 passed to TimGiaoCat.Intersects.
                    Dim secPoints As List(Of Point3d) =
                                Mat_Bang_Dam.TimGiaoCat.Intersects(col, 1).OfType(Of Point3d)().ToList()

                    For Each secPoint In secPoints

                        ' For each intersection, every picked curve that IntersectsWithCurve
                        ' reports as passing the point is tagged with the "MIVELIA.IXSATOR.GRI"
                        ' app.
                        Dim lineQuery = lines.Where(Function(l)
                                                  Return Mat_Bang_Dam.IntersectsWithCurve(l, secPoint, 1)
                                              End Function)
                        For Each l In lineQuery
                            Xdatas.AddXdata(l, "MIVELIA.IXSATOR.GRI", "MIVELIA.IXSATOR.GRI")
                        Next
                    Next

                    ' Vẽ block và insert
                    For Each secPoint In secPoints
                        ' One pile-cap plan is drawn at each intersection point.
                        Draw_MB_Mong(CDec(secPoint.X), CDec(secPoint.Y))
                    Next
                    ' The form closes before the commit. Only AutoCAD runtime exceptions are
                    ' caught and written to the editor, so other exceptions propagate.
                    Me.Close()
                    tr.Commit()
                End Using
            End Using

        Catch ex As Autodesk.AutoCAD.Runtime.Exception
            EDs.WriteLine(ex.Message, "")
        End Try
    End Sub


    ''' <summary>
    ''' For each collected pile cap, its saved lines are written to the temp file and reloaded into
    ''' the form. A section is then drawn below the previous one, and a single steel table follows
    ''' for all of them.
    ''' </summary>
    Private Sub Ve_mc_nhieu_mong_Click(sender As Object, e As EventArgs) Handles Ve_mc_nhieu_mong.Click
        Dim mongCocInfors = Ve3DMongCocExts.TongHopMongCoc()
        If mongCocInfors.Count = 0 Then
            Exit Sub
        End If

        Me.Hide()

        Dim p = Get_Point2(vbLf & "Chọn điểm chèn: ")
        Dim cauKiens = New List(Of CauKienInfor)

        Dim stemp = File_Save_Temp()
        For Each infor In mongCocInfors

            ' Entries with three or fewer data lines are skipped entirely, and the insertion point
            ' does not move for them.
            If infor.Datas.Count > 3 Then

                System.IO.File.WriteAllLines(stemp, infor.Datas)

                Dim fileResult = False
                File_Open_Ex(stemp, fileResult)

                ' A failed load resets the form to defaults, but the loop still draws from those
                ' defaults.
                If Not fileResult Then
                    MsgBox("Đọc file không thành công!", MsgBoxStyle.Critical, "Thông báo !")
                    Default_Data()
                End If

                ' The flag is held true around Update_Value so the TextChanged handlers do not
                ' call Get_Data midway through loading.
                SYS_Load_File_Status2 = True
                Update_Value()
                SYS_Load_File_Status2 = False
                GRAPHIC_Draw_Model()

                ' The flag is already false here, so this assignment fires
                ' So_Luong_Dai_TextChanged and calls Get_Data when the count is positive.
                So_Luong_Dai.Text = infor.Count.ToString


                TuyenTinh = cThepDaiShop.Checked

                Dim cau = HelpPFD.Draw_Main(CDec(p.X), CDec(p.Y))
                ' Only sections that produced steel are added to the table, with the count taken
                ' from this pile cap's entry.
                If cau IsNot Nothing AndAlso cau.Steels.Any() Then
                    cau.TenCK = txtGEI_Label.Text
                    cau.SoluongCK = infor.Count
                    cauKiens.Add(cau)
                End If

                ' The next insertion point drops by Ly plus a gap. With Ly = 2400 and the shop
                ' option checked, p moves down by 17400; unchecked, by 12400.
                Dim bufferDist = If(cThepDaiShop.Checked, 15000, 10000)
                Dim kcach = mdl_MatBangLuoi.ToDouble(txtGEO_Ly.Text, 0) + bufferDist
                p = p.Move(0, -kcach, 0)
            End If
        Next

        If cauKiens.Count > 0 Then
            TongHopBlockSteels.DrawTable(cauKiens)
        End If
    End Sub

    Private Sub btn_3D_Click(sender As Object, e As EventArgs) Handles btn_3D.Click
        Me.Close()
        Ve3DMongCocExts.PRCMake3d_don_thang()
    End Sub

    ''' <summary>
    ''' Uses the pickfirst selection if one exists. Otherwise it selects all tagged 3D solids and
    ''' lines and makes them implied, then runs the SW isometric view and zoom command.
    ''' </summary>
    Private Sub btn_view_Click(sender As Object, e As EventArgs) Handles btn_view.Click
        Me.Close()
        Dim ed = Curs.Editor
        Dim selection = ed.SelectImplied()

        Dim acObjIds As List(Of ObjectId) = New List(Of ObjectId)
        Dim acObjIds2 As List(Of ObjectId) = New List(Of ObjectId)

        If selection.Status = PromptStatus.OK Then
            acObjIds = selection.Value.GetObjectIds.ToList

        Else
            acObjIds2 = Mat_Bang_Dam.EDs.SelectAll(ed, 0, "3DSOLID,*LINE", -3, 1001, "MIVELIA.MBD.MongCocInfor.3DSOLID,MIVELIA.MBD.MongCocInfor.3DLINE")

            If acObjIds2.Any Then
                acObjIds2.SetImpiled()
            End If
        End If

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


    ''' <summary>
    ''' Appends a pile row numbered Rows.Count + 1 with zero values, then re-reads the data and
    ''' redraws.
    ''' </summary>
    Private Sub Button6_Click(sender As Object, e As EventArgs) Handles Button6.Click
        Dim fRow As Integer = dataPILE_Pile.Rows.Count
        dataPILE_Pile.Rows.Add(fRow + 1, 0, 0)
        Get_Data()
        GRAPHIC_Draw_Model()
        Dim Dir_Temp As String = File_Save_Temp()
    End Sub

    Private Sub Button7_Click_1(sender As Object, e As EventArgs) Handles Button7.Click
        Try
            Get_Data()
            GRAPHIC_Draw_Model()
            Dim Dir_Temp As String = File_Save_Temp()

        Catch ex As System.Exception
            MsgBox(ex.Message, MsgBoxStyle.Critical, "Thông báo !")
        End Try
    End Sub

    Private Sub Button20_Click(sender As Object, e As EventArgs) Handles Button20.Click
        Dim selectedRow As DataGridViewRow = dataPILE_Pile.CurrentRow
        ' The grid's blank new-entry row cannot be removed, so a warning is shown instead.
        If selectedRow IsNot Nothing AndAlso Not selectedRow.IsNewRow Then
            dataPILE_Pile.Rows.Remove(selectedRow)
            Get_Data()

        Else
            MessageBox.Show("Không thể xóa dòng này.", "Thông báo", MessageBoxButtons.OK, MessageBoxIcon.Warning)
        End If
        Dim Dir_Temp As String = File_Save_Temp()

    End Sub

    ''' <summary>
    ''' CDbl converts the text, then the Integer assignment rounds it, for example 2.5 to 2.
    ''' Non-numeric text throws and is swallowed, and Get_Data runs only for positive values outside
    ''' loading.
    ''' </summary>
    Private Sub txtH_Co_cot_TextChanged(sender As Object, e As EventArgs) Handles txtH_Co_cot.TextChanged
        Try
            If SYS_Load_File_Status2 Then Exit Sub
            Dim tValue As Integer = CDbl(txtH_Co_cot.Text)
            If tValue > 0 Then
                Get_Data()
            End If
        Catch ex As System.Exception
        End Try
    End Sub

    ''' <summary>
    ''' Same guard and conversion as the column-height handler. Ve_mc_nhieu_mong_Click relies on
    ''' this handler to refresh data after setting the count.
    ''' </summary>
    Private Sub So_Luong_Dai_TextChanged(sender As Object, e As EventArgs) Handles So_Luong_Dai.TextChanged
        Try
            If SYS_Load_File_Status2 Then Exit Sub
            Dim tValue As Integer = CDbl(So_Luong_Dai.Text)
            If tValue > 0 Then
                Get_Data()
            End If
        Catch ex As System.Exception
        End Try
    End Sub

    ''' <summary>
    ''' Same guard and conversion pattern, applied to the basement floor thickness box.
    ''' </summary>
    Private Sub txtBAR_Basement_Floor_Thick_TextChanged(sender As Object, e As EventArgs) Handles txtBAR_Basement_Floor_Thick.TextChanged
        Try
            If SYS_Load_File_Status2 Then Exit Sub
            Dim tValue As Integer = CDbl(txtBAR_Basement_Floor_Thick.Text)
            If tValue > 0 Then
                Get_Data()
            End If
        Catch ex As System.Exception
        End Try
    End Sub

    ''' <summary>
    ''' Opens the stored video link in the browser.
    ''' </summary>
    Private Sub LinkLabel1_LinkClicked(sender As Object, e As LinkLabelLinkClickedEventArgs) Handles LinkLabel1.LinkClicked
        OpenBrowser(link_Video_TKL)
    End Sub
End Class

' Draws rebar shop drawings for each designed wall that is not brick, placed in the current
' AutoCAD space at a point the user picks. XuatShopThepVachBe gets each wall's bar list from
' WallDrawModule_Be3D.DrawWall and passes it to VeNhomShopThep. VeNhomShopThep stacks the bars
' downward, each with a note and dimensions. Wall groups run left to right, all inside one outer
' transaction that commits at the end.
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.Geometry
Imports vallavan.BE_NUOC_3D
Imports vallavan.Tao_Thep
Imports vallavan.Mat_Bang_Dam
Imports vallavan.Shop_Thep_Dam

Module ShopThepModule_Be3D

    '''<summary>
    ''' Vẽ shop thép hiệu (Dim + Thép + Ghi chú) cho các Vách của bể 3D.
    ''' </summary>
    Friend Sub XuatShopThepVachBe(grid As TankGridSystem)
        ' ===== Lọc các vách đã thiết kế =====
        Dim walls = grid.WallDesigns.Values _
            .Where(Function(w) w.IsDesigned AndAlso w.VatLieu <> "Gạch").ToList()

        ' With no qualifying wall, the user gets a message before any point prompt.
        If walls.Count = 0 Then
            System.Windows.MessageBox.Show("Chưa có tường bê tông nào được thiết kế.", "BE_NUOC_3D", System.Windows.MessageBoxButton.OK, System.Windows.MessageBoxImage.Information)
            Return
        End If

        Dim p0 = Curs.Editor.GetPoint(New PromptPointOptions("Chọn điểm đặt shop thép tường bể:"))
        ' Cancelling the point prompt leaves the drawing untouched.
        If p0.Status <> PromptStatus.OK Then Return
        Dim pt0 = p0.Value
        Dim acDoc = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
        Using acDoc.LockDocument
            Khoi_Tao_sxcad()
            Using acTrans As Transaction = acDoc.Database.TransactionManager.StartTransaction()
                Dim db As Database = acDoc.Database
                Dim btr = TryCast(acTrans.GetObject(db.CurrentSpaceId, OpenMode.ForWrite), BlockTableRecord)

                ' ===== Vẽ từng vách lần lượt =====
                Dim offsetX = 0.0

                For Each w In walls

                    ' Lấy danh sách thép của vách
                    Dim steels As New List(Of Tao_Thep.SteelInfor)()
                    ' This nested transaction is disposed without Commit, so anything written
                    ' through it is rolled back. Only the bar list survives.
                    Using acTrans2 As Transaction = acDoc.Database.TransactionManager.StartTransaction()
                        Dim wallinfor = WallDrawModule_Be3D.DrawWall(w, New Point3d(0, 0, 0), grid.NorlazoVeThep, grid.TyLeBanVe, False, False, False, False, 0.0, False)
                        steels = wallinfor.Steels.ToList
                    End Using

                    ' A wall with no bars is skipped and does not move offsetX.
                    If steels.Count = 0 Then Continue For

                    ' Text height is 2.5 drawing units times the drawing scale, e.g. scale 50
                    ' gives 125.
                    Dim caoChu = 2.5 * grid.TyLeBanVe

                    Dim ptShop As New Point3d(pt0.X + offsetX, pt0.Y, 0)

                    Dim cellW = VeNhomShopThep(steels, w.Ten_V, ptShop, caoChu, acTrans, btr, db)

                    ' The next wall starts past the widest bar plus ten text heights, e.g. cellW
                    ' 3000 and caoChu 125 shift it by 4250.
                    offsetX += cellW + caoChu * 10
                Next

                acTrans.Commit()
            End Using
        End Using
    End Sub

    ''' <summary>
    ''' Shop thép 1 loại vách, trả về bề rộng lớn nhất của các thanh đã vẽ.
    ''' </summary>
    Private Function VeNhomShopThep(steels As List(Of Tao_Thep.SteelInfor), tenTuong As String, pt0 As Point3d, caoChu As Double, tr As Transaction, btr As BlockTableRecord, db As Database) As Double

        ' Recovers the drawing scale from the text height; the dimension style is looked up by a
        ' name built from this number.
        Dim tyLe = caoChu / 2.5
        Khoi_Tao_Dim_Style_Form_TaoThep(tyLe)
        Dim dimStyleId As ObjectId = Tbls.Search(db, SYS_DIMSTYLE_SHOP_SXC & tyLe, Tbls.TBType.DimStyle)

        ' ===== Ghi tên tường (phóng to 1.5) =====
        Dim dbhead As New DBText()
        dbhead.Height = caoChu * 1.5
        dbhead.TextString = tenTuong
        dbhead.Position = New Point3d(pt0.X, pt0.Y + caoChu * 2, 0)
        Tbls.SetTextStyle(dbhead, "STEXT")
        Tbls.SetLayer(dbhead, LA_TEXT)
        dbhead.ToDatabase(tr, btr)

        Dim currentY As Double = pt0.Y
        Dim maxW As Double = 0

        For Each s In steels
            Dim cu As Curve = s.DrawCurve()               ' Sinh Curve từ toạ độ
            ' Falls back to a straight bar of length DAI when no shape curve is produced.
            If cu Is Nothing Then cu = New Line(New Point3d(0, 0, 0), New Point3d(s.DAI, 0, 0))
            If Not cu.Bounds.HasValue Then Continue For
            Dim ext = cu.Bounds.Value
            ' The floor of 1 keeps straight bars, whose height is zero, from stacking on one line.
            Dim shopH = Math.Max(1.0, ext.MaxPoint.Y - ext.MinPoint.Y)
            Dim shopW = ext.MaxPoint.X - ext.MinPoint.X
            currentY -= shopH + caoChu * 2 ' khoảng cách wrt bề cao ghi chú
            ' Moves the bar so its lower-left bound lands at pt0.X and the new currentY.
            cu.TransformBy(Matrix3d.Displacement(New Vector3d(pt0.X - ext.MinPoint.X, currentY - ext.MinPoint.Y, 0)))
            Tbls.SetLayer(cu, LA_TC)
            cu.ToDatabase(tr, btr)
            ' SaveTo runs on the curve before ReadFrom reads from that same curve.
            s.SaveTo(cu)

            Dim shopinfor = Mat_Bang_Dam.SteelInfor.ReadFrom(cu)
            Dim list = ConvertToList(Of Curve)(cu)
            shopinfor.TaoGhiChu_DUOI(list, tr, btr, True, Nothing, False, caoChu)

            Mat_Bang_Dam.VeShopThepBTK.VeDimShopThepBTK(cu, dimStyleId, caoChu, tr, btr)

            ' Leaves four text heights below the bar for its note.
            currentY -= caoChu * 4
            If shopW > maxW Then maxW = shopW
        Next

        ' Only widths count here; the stacked heights do not affect how far the caller shifts the
        ' next wall.
        Return maxW
    End Function
End Module

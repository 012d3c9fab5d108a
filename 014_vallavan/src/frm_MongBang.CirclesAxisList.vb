' Draws into the active AutoCAD drawing and manages this form's table of axes. The grid methods
' add one circle to model space inside a single transaction. They then clone either a solid hatch
' of that circle or the circle itself, first along the current UCS X axis and then at right angles
' to it, and commit everything together. The pick path hides the form, measures the distance
' between two picked points and writes it to txtL. Axis rows in Liv_MB get generated labels and
' running distances; THEM_LISTVIEW relies on a member counter i staying in step with the rows, and
' listview2 ends by calling main. newbitmap swaps the shared bmp and g drawing surface used by a
' picture box.
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry

Partial Public Class frm_MongBang
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Shifts both endpoints by the origin (Xo, Yo) before passing them to Addline, so callers give
    ''' coordinates relative to that origin; for example X1=10 with Xo=100 draws from X=110.
    ''' </summary>
    Public Sub VeDoanThang(ByVal X1 As Integer, ByVal Y1 As Integer, ByVal X2 As Integer, ByVal Y2 As Integer, ByVal la As String, ByVal Xo As Integer, ByVal Yo As Integer)
        Addline(Xo + X1, Yo + Y1, Xo + X2, Yo + Y2, la)
    End Sub
    Private Sub btnExit_Click(sender As Object, e As EventArgs) Handles btnExit.Click
        ' Only Yes closes the form; No and Cancel both leave it open and do nothing else.
        Select Case MsgBox("Do you really want to exit the application ?", vbYesNoCancel, "Thông báo !")
            Case vbYes : Me.Close()
            Case vbNo : Exit Sub
            Case vbCancel : Exit Sub
        End Select
    End Sub


    ''' <summary>
    ''' Returns the point dDist away from pPt in direction dAng (radians from +X), boxed as Object;
    ''' callers assign it to a Point2d, which unboxes it. pPt=(0,0), dAng=π/2 and dDist=5 give about
    ''' (0, 5).
    ''' </summary>
    Public Shared Function PolarPoints( _
    ByVal pPt As Point2d, _
    ByVal dAng As Double, _
    ByVal dDist As Double) _
    As Object
        '<UNITS=Distance>
        Return New Point2d( _
        pPt.X + dDist * Math.Cos(dAng), _
        pPt.Y + dDist * Math.Sin(dAng) _
        )
    End Function
    ''' <summary>
    ''' Draws one circle at (x1, y1) and fills it with an associative solid hatch. It then copies
    ''' only the hatch, not the circle, into a grid of SoLuongX columns by SoLuongY rows; a count of
    ''' 0 or 1 adds no copies in that direction. With a world-aligned UCS, SoLuongX=3,
    ''' KhoangCachX=10, SoLuongY=2 and KhoangCachY=5 give hatches offset by (0,0), (10,0), (20,0),
    ''' (0,5), (10,5) and (20,5).
    ''' </summary>
    Public Sub VeDuongTron_Hacth_Array(ByVal x1 As Integer, ByVal y1 As Integer,
                            ByVal BanKinh As Integer, ByVal LayerStyle As String,
                            ByVal SoLuongY As Integer,
                            ByVal KhoangCachY As Integer,
                            ByVal SoLuongX As Integer,
                            ByVal KhoangCachX As Integer)
        ' A failing statement raises an error, so the transaction is disposed without reaching
        ' Commit.
        Using adTrans As Transaction = acCurDb.TransactionManager.StartTransaction()
            Dim acBT As BlockTable
            acBT = adTrans.GetObject(acCurDb.BlockTableId, _
                                     OpenMode.ForRead)
            Dim acBTR As BlockTableRecord
            ' The block table is only read to find model space, which is opened for write because
            ' every new entity is appended to it.
            acBTR = adTrans.GetObject(acBT(BlockTableRecord.ModelSpace), _
                                      OpenMode.ForWrite)
            Dim ac_Circle As New Circle()
            ac_Circle.SetDatabaseDefaults()
            ac_Circle.Center = New Point3d(x1, y1, 0)
            ac_Circle.Radius = BanKinh
            ac_Circle.Layer = LayerStyle
            ' Giả định SoLuongY:số đường tròn theo Oy.
            ' KhoangCachY:khoảng cách giữa 2 đường tròn theo Oy.
            ' SoLuongX:số đường tròn theo Ox.
            ' KhoangCachX:khoảng cách giữa 2 đường tròn theo Ox.
            acBTR.AppendEntity(ac_Circle)
            adTrans.AddNewlyCreatedDBObject(ac_Circle, True)
            Dim iCircleObjectIds As ObjectIdCollection = New ObjectIdCollection()
            iCircleObjectIds.Add(ac_Circle.ObjectId)

            Dim acHatch As Hatch = New Hatch()
            ' The hatch is appended and registered with the transaction before its pattern,
            ' associativity and loop are set, so the boundary loop links a hatch and a circle that
            ' are both already in the database.
            acBTR.AppendEntity(acHatch)
            adTrans.AddNewlyCreatedDBObject(acHatch, True)
            acHatch.SetDatabaseDefaults()
            acHatch.SetHatchPattern( _
                HatchPatternType.PreDefined, _
                "solid")
            acHatch.SetHatchPattern( _
                        acHatch.PatternType, _
                        acHatch.PatternName)
            acHatch.Associative = True
            acHatch.AppendLoop( _
                        HatchLoopTypes.Outermost, _
                        iCircleObjectIds)
            acHatch.EvaluateHatch(True)
            ' The hatch layer is fixed here whatever LayerStyle is, since LayerStyle only sets the
            ' circle's layer; every cloned hatch below inherits this layer.
            acHatch.Layer = "LA.KHAC"
            Dim SoLuong As Integer
            SoLuong = SoLuongY
            Dim SoCot As Integer
            SoCot = SoLuongX
            Dim KhoangCachCot As Double
            Dim KhoangCachDong As Double
            KhoangCachDong = KhoangCachY
            KhoangCachCot = KhoangCachX
            Dim dAxisAngle As Double
            dAxisAngle = 0
            Dim acMatrix3d As Autodesk.AutoCAD.Geometry.Matrix3d = _
                        acDoc.Editor.CurrentUserCoordinateSystem
            Dim acCoordSys3d As Autodesk.AutoCAD.Geometry.CoordinateSystem3d = _
                        acMatrix3d.CoordinateSystem3d
            Dim acVector As Vector2d = New Vector2d(acCoordSys3d.Xaxis.X, acCoordSys3d.Xaxis.Y)
            ' dAxisAngle becomes the angle of the current UCS X axis projected onto the world XY
            ' plane, so columns run along UCS X and rows at 90° to it; in a world-aligned UCS it
            ' stays 0.
            dAxisAngle += acVector.Angle
            Dim acExtents3d As Extents3d
            ' PosBaseX only serves as the tail of the displacement vectors: the vector from it to
            ' PolarPoints(PosBaseX, a, d) is d·(cos a, sin a), so its value cancels out and each
            ' copy moves relative to the original's own position.
            Dim PosBaseX As New Point2d(acExtents3d.MinPoint.X, acExtents3d.MaxPoint.Y)
            Dim DanhSachDoiTuong1 As DBObjectCollection
            DanhSachDoiTuong1 = New DBObjectCollection()
            DanhSachDoiTuong1.Add(acHatch)
            ' Builds the first row: clone i moves i·KhoangCachCot along the axis, so
            ' DanhSachDoiTuong1 ends up holding the original plus SoCot−1 copies.
            For i As Integer = 1 To SoCot - 1 Step 1
                ' Clone gives an in-memory copy that is not yet in the database, so it is moved
                ' first and then appended and registered with the transaction.
                Dim acEntity As Entity = acHatch.Clone
                DanhSachDoiTuong1.Add(acEntity)
                Dim acPt2d As Point2d = PolarPoints(PosBaseX, dAxisAngle, KhoangCachCot * i) ' DÙNG KHOẢNG CÁCH CHÈN ĐỐI TƯỢNG 1
                Dim acVector2d As Vector2d = PosBaseX.GetVectorTo(acPt2d)
                Dim acVector3d As New Vector3d(acVector2d.X, acVector2d.Y, 0)
                acEntity.TransformBy(Matrix3d.Displacement(acVector3d))
                acBTR.AppendEntity(acEntity)
                adTrans.AddNewlyCreatedDBObject(acEntity, True)
            Next
            Dim dAxisAngle_Cot As Double
            dAxisAngle_Cot = 0.5 * Math.PI
            Dim DanhSachDoiTuong As DBObjectCollection
            DanhSachDoiTuong = New DBObjectCollection()
            For Each Ent As DBObject In DanhSachDoiTuong1
                DanhSachDoiTuong.Add(Ent)
            Next
            ' Loops over the first-row list, not DanhSachDoiTuong, so clones added in this pass
            ' are never copied again. Each column gets SoLuong−1 copies placed KhoangCachDong·i
            ' along the perpendicular, for SoCot×SoLuong entities in total.
            For Each acEnt As Entity In DanhSachDoiTuong1
                For i As Integer = 1 To SoLuong - 1 Step 1
                    Dim acEntity1 As Entity = acEnt.Clone
                    DanhSachDoiTuong.Add(acEntity1)
                    Dim acPt2d_Cot As Point2d = PolarPoints(PosBaseX, dAxisAngle + dAxisAngle_Cot, KhoangCachDong * i)
                    Dim acVector2d_Cot As Vector2d = PosBaseX.GetVectorTo(acPt2d_Cot)
                    Dim acVector3d_Cot As New Vector3d(acVector2d_Cot.X, acVector2d_Cot.Y, 0)
                    acEntity1.TransformBy(Matrix3d.Displacement(acVector3d_Cot))
                    acBTR.AppendEntity(acEntity1)
                    adTrans.AddNewlyCreatedDBObject(acEntity1, True)
                Next
            Next

            ' Commit makes every appended entity permanent; if it is not reached, disposing the
            ' transaction discards them all.
            adTrans.Commit()
        End Using
    End Sub
    ''' <summary>
    ''' Uses the same grid procedure as VeDuongTron_Hacth_Array but copies the circle itself, so
    ''' each copy keeps radius BanKinh and layer LayerStyle, and no hatch is created.
    ''' </summary>
    Public Sub VeDuongTron_Array(ByVal x1 As Integer, ByVal y1 As Integer,
                                   ByVal BanKinh As Integer, ByVal LayerStyle As String,
                                   ByVal SoLuongY As Integer,
                                   ByVal KhoangCachY As Integer,
                                   ByVal SoLuongX As Integer,
                                   ByVal KhoangCachX As Integer)
        Using adTrans As Transaction = acCurDb.TransactionManager.StartTransaction()
            Dim acBT As BlockTable
            acBT = adTrans.GetObject(acCurDb.BlockTableId, _
                                     OpenMode.ForRead)
            Dim acBTR As BlockTableRecord
            acBTR = adTrans.GetObject(acBT(BlockTableRecord.ModelSpace), _
                                      OpenMode.ForWrite)
            Dim ac_Circle As New Circle()
            ac_Circle.SetDatabaseDefaults()
            ac_Circle.Center = New Point3d(x1, y1, 0)
            ac_Circle.Radius = BanKinh
            ac_Circle.Layer = LayerStyle
            ' Giả định SoLuongY:số đường tròn theo Oy.
            ' KhoangCachY:khoảng cách giữa 2 đường tròn theo Oy.
            ' SoLuongX:số đường tròn theo Ox.
            ' KhoangCachX:khoảng cách giữa 2 đường tròn theo Ox.
            acBTR.AppendEntity(ac_Circle)
            adTrans.AddNewlyCreatedDBObject(ac_Circle, True)

            Dim SoLuong As Integer
            SoLuong = SoLuongY
            Dim SoCot As Integer
            SoCot = SoLuongX
            Dim KhoangCachCot As Double
            Dim KhoangCachDong As Double
            KhoangCachDong = KhoangCachY
            KhoangCachCot = KhoangCachX
            Dim dAxisAngle As Double
            dAxisAngle = 0
            Dim acMatrix3d As Autodesk.AutoCAD.Geometry.Matrix3d = _
                        acDoc.Editor.CurrentUserCoordinateSystem
            Dim acCoordSys3d As Autodesk.AutoCAD.Geometry.CoordinateSystem3d = _
                        acMatrix3d.CoordinateSystem3d
            Dim acVector As Vector2d = New Vector2d(acCoordSys3d.Xaxis.X, acCoordSys3d.Xaxis.Y)
            dAxisAngle += acVector.Angle
            Dim acExtents3d As Extents3d
            Dim PosBaseX As New Point2d(acExtents3d.MinPoint.X, acExtents3d.MaxPoint.Y)
            Dim DanhSachDoiTuong1 As DBObjectCollection
            DanhSachDoiTuong1 = New DBObjectCollection()
            DanhSachDoiTuong1.Add(ac_Circle)
            ' Row along UCS X: the copy made at step i sits KhoangCachX·i from the first circle,
            ' so SoLuongX=4 and KhoangCachX=200 give offsets of 200, 400 and 600.
            For i As Integer = 1 To SoCot - 1 Step 1
                Dim acEntity As Entity = ac_Circle.Clone
                DanhSachDoiTuong1.Add(acEntity)
                Dim acPt2d As Point2d = PolarPoints(PosBaseX, dAxisAngle, KhoangCachCot * i) ' DÙNG KHOẢNG CÁCH CHÈN ĐỐI TƯỢNG 1
                Dim acVector2d As Vector2d = PosBaseX.GetVectorTo(acPt2d)
                Dim acVector3d As New Vector3d(acVector2d.X, acVector2d.Y, 0)
                acEntity.TransformBy(Matrix3d.Displacement(acVector3d))
                acBTR.AppendEntity(acEntity)
                adTrans.AddNewlyCreatedDBObject(acEntity, True)
            Next
            Dim dAxisAngle_Cot As Double
            dAxisAngle_Cot = 0.5 * Math.PI
            Dim DanhSachDoiTuong As DBObjectCollection
            DanhSachDoiTuong = New DBObjectCollection()
            For Each Ent As DBObject In DanhSachDoiTuong1
                DanhSachDoiTuong.Add(Ent)
            Next
            ' Each circle of the first row gets SoLuongY−1 copies stacked at right angles to the
            ' row, giving SoLuongX×SoLuongY circles.
            For Each acEnt As Entity In DanhSachDoiTuong1
                For i As Integer = 1 To SoLuong - 1 Step 1
                    Dim acEntity1 As Entity = acEnt.Clone
                    DanhSachDoiTuong.Add(acEntity1)
                    Dim acPt2d_Cot As Point2d = PolarPoints(PosBaseX, dAxisAngle + dAxisAngle_Cot, KhoangCachDong * i)
                    Dim acVector2d_Cot As Vector2d = PosBaseX.GetVectorTo(acPt2d_Cot)
                    Dim acVector3d_Cot As New Vector3d(acVector2d_Cot.X, acVector2d_Cot.Y, 0)
                    acEntity1.TransformBy(Matrix3d.Displacement(acVector3d_Cot))
                    acBTR.AppendEntity(acEntity1)
                    adTrans.AddNewlyCreatedDBObject(acEntity1, True)
                Next
            Next

            adTrans.Commit()
        End Using
    End Sub

    Private Sub txtFi_3_1_SelectedIndexChanged(sender As Object, e As EventArgs)

    End Sub

    Private Sub txtFi_4_1_SelectedIndexChanged(sender As Object, e As EventArgs)

    End Sub

    ''' <summary>
    ''' The form is hidden while points are picked. It is shown again once picking ends.
    ''' </summary>
    Private Sub btnPick_Click(sender As Object, e As EventArgs)
        Me.Hide()
        ' On success GetPointsFromUser shows the form itself; this Show also covers the cancel
        ' paths, which return before that point.
        GetPointsFromUser()
        Me.Show()
    End Sub
    ''' <summary>
    ''' Asks for two points in the active drawing and writes their straight-line distance in the XY
    ''' plane, rounded to two decimals, into txtL.
    ''' </summary>
    Public Sub GetPointsFromUser()
        Dim acApp As Autodesk.AutoCAD.ApplicationServices.Document = _
      Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
        ' This local Database comes from the document active at call time and shadows the acCurDb
        ' name used by the drawing methods.
        Dim acCurDb As Autodesk.AutoCAD.DatabaseServices.Database = acApp.Database
        ' Định nghĩa biến để lưu giá trị điểm
        Dim StartPoint As New Point3d
        Dim EndPoint As New Point3d
        ' Lấy điểm đầu và điểm cuối
        Dim AcPrP As PromptPointResult
        Dim AcPrP_Opt1 As New PromptPointOptions("")
        AcPrP_Opt1.Message = vbLf & "Chọn điểm đầu(Pick the start point): "
        AcPrP = acApp.Editor.GetPoint(AcPrP_Opt1)
        ' Value is read before the status check. A cancelled pick exits before it is used, and the
        ' form is not shown here.
        StartPoint = AcPrP.Value
        ' Nếu hủy thì thoát
        If AcPrP.Status = PromptStatus.Cancel Then Exit Sub
        ' Nhắc lại, tạo điểm giả với tọa độ, ta sử dụng điểm đầu vừa có để tạo tham chiếu vẽ đường
        AcPrP_Opt1.Message = vbLf & "Chọn điểm kết thúc(Pick the end point): "
        ' With UseBasePoint set, the editor draws a rubber-band line from the start point while
        ' the end point is picked.
        AcPrP_Opt1.UseBasePoint = True
        AcPrP_Opt1.BasePoint = StartPoint
        AcPrP = acApp.Editor.GetPoint(AcPrP_Opt1)
        ' Only Cancel stops here; any other status carries on with whatever Value the prompt
        ' returned.
        EndPoint = AcPrP.Value
        ' Nếu hủy thì thoát
        If AcPrP.Status = PromptStatus.Cancel Then Exit Sub
        Dim khoangcach As Decimal
        ' Lấy bản vẽ đang mở (file đang sử dụng) 
        ' thường gọi là modelspace
        ' Bắt đầu giao dịch
        Using acTrans As Transaction = acCurDb.TransactionManager.StartTransaction()
            Dim acBtbl As BlockTable
            Dim acBtblRcd As BlockTableRecord
            acBtbl = acTrans.GetObject(acCurDb.BlockTableId, _
                                    OpenMode.ForRead)
            acBtblRcd = acTrans.GetObject(acBtbl(BlockTableRecord.ModelSpace), _
                                         OpenMode.ForWrite)
            acTrans.Commit()
        End Using
        ' Z is ignored: a start of (0,0,0) and an end of (3,4,9) give sqrt(9+16)=5. The Double
        ' result is converted to Decimal on assignment.
        khoangcach = ((StartPoint.X - EndPoint.X) ^ 2 + (StartPoint.Y - EndPoint.Y) ^ 2) ^ 0.5
        MyBase.Show()
        ' Math.Round keeps two places, so 12.3456 becomes 12.35, and the number is converted to
        ' text implicitly.
        txtL.Text = Math.Round(khoangcach, 2)
    End Sub

    Private Sub LinkLabel1_LinkClicked(sender As Object, e As LinkLabelLinkClickedEventArgs)
        LinkLabel1.LinkVisited = True
        ' Opens the address with the system's default handler through Process.Start.
        System.Diagnostics.Process.Start("http://cadtools.example")
    End Sub
    ''' <summary>
    ''' Maps an index to a letter A–Z followed by the number of completed 26-letter cycles, with j
    ''' as the integer quotient of n by 26: n=0 gives "A", n=25 "Z", n=26 "A1" and n=53 "B2".
    ''' </summary>
    Function GetChar(ByVal n As Integer) As String
        Dim j As Integer = (n - n Mod 26) / 26
        If j = 0 Then
            Return Chr(Asc("A") + n Mod 26)
        Else
            Return Chr(Asc("A") + n Mod 26) & j
        End If
    End Function
    Sub listview2()
        ' Thuật toán:
        ' B1: Kiểm tra dữ liệu đầu vào, chưa đạt thì nhập lại.
        ' B3: Gán giá trị từ dữ liệu đầu vào theo từng listview:
        If txt_TrucMB.Text = "" Or IsNumeric(txt_RongCotMB.Text) = False Or IsNumeric(txt_KhoangCach.Text) = False Or IsNumeric(txt_Trai.Text) = False Or IsNumeric(txt_Phai.Text) = False Then
            MsgBox("Không hợp lệ", vbExclamation, "Thông báo!")
        Else
            Dim DoDaiBangTai As Integer
            Dim KhoangCach_Tmp As Integer
            DoDaiBangTai = 0
            KhoangCach_Tmp = 0
            ' Chọn Alphabet
            txt_TrucMB.Text = GetChar(Liv_MB.Items.Count) ' Bắt đầu với A, B, C,....
            ' Khai báo Listview
            Dim Mymg As New ListViewItem(txt_TrucMB.Text)
            Mymg.SubItems.Add(txt_KhoangCach.Text)
            ' Sums column 1 of all existing rows. Each cell's text is converted to a number, so
            ' every existing spacing cell must hold numeric text, and the Integer accumulator
            ' rounds fractional values at each step.
            For i As Integer = 0 To Liv_MB.Items.Count - 1 Step 1
                DoDaiBangTai = DoDaiBangTai + Liv_MB.Items(i).SubItems(1).Text
            Next
            ' Integer plus String adds numerically because the text is converted to a number,
            ' giving the running total; existing spacings 3000 and 4000 with a new spacing of 5000
            ' give 12000.
            Mymg.SubItems.Add(DoDaiBangTai + txt_KhoangCach.Text)
            Mymg.SubItems.Add(txt_RongCotMB.Text)
            Liv_MB.Items.Add(Mymg)
            ' The label is recomputed from the new row count so the next entry continues the
            ' sequence; after three rows it shows "D".
            txt_TrucMB.Text = GetChar(Liv_MB.Items.Count) ' Phần đảm bảo tự điền xăng cho đến khi quá trình nhập dừng
            main()
        End If
    End Sub
    ''' <summary>
    ''' Adds one axis row. A non-numeric first label makes later labels count on from its first
    ''' character, while a numeric one labels rows 1, 2, 3 and so on. The first row gets spacing and
    ''' running total 0, and later rows store the typed spacing and the sum of all spacings
    ''' including it.
    ''' </summary>
    Sub THEM_LISTVIEW()
        If txt_TrucMB.Text = "" Or IsNumeric(txt_RongCotMB.Text) = False Or IsNumeric(txt_KhoangCach.Text) = False Or IsNumeric(txt_Trai.Text) = False Or IsNumeric(txt_Phai.Text) = False Then
            MsgBox("Không hợp lệ", vbExclamation, "Thông báo!")
        Else
            ' Kiểm tra giá trị  nhập vào là chữ hay số?
            txt_TrucMB.Enabled = False
            ' The label box is disabled just above, so the starting character stays fixed; labels
            ' are that character's code plus the row count. Starting from "A" (65) with two rows
            ' already present, the new label is Chr(67) = "C".
            If IsNumeric(txt_TrucMB.Text) = False Then
                Dim KyTuNhapVao As String ' Nhập số
                ' AscW takes the code of the first character only; the result is held as text and
                ' converted back to a number in the addition below.
                KyTuNhapVao = AscW(txt_TrucMB.Text)
                If Liv_MB.Items.Count = 0 Then
                    Dim Mymg As New ListViewItem(Chr(Liv_MB.Items.Count + KyTuNhapVao))
                    Mymg.SubItems.Add(0)
                    Mymg.SubItems.Add(0)
                    Liv_MB.Items.Add(Mymg)
                Else
                    ' Always true here, since the outer check already required a numeric spacing.
                    If IsNumeric(txt_KhoangCach.Text) = True Then
                        ' Khai báo listview
                        Dim Mymg As New ListViewItem(Chr(Liv_MB.Items.Count + KyTuNhapVao))
                        Mymg.SubItems.Add(txt_KhoangCach.Text)
                        ' Nếu đã có giá trị thì tính T=A+B
                        Dim DoDaiBangTai As Integer
                        DoDaiBangTai = 0
                        For i As Integer = 0 To Liv_MB.Items.Count - 1 Step 1
                            DoDaiBangTai = DoDaiBangTai + Liv_MB.Items(i).SubItems(1).Text
                        Next
                        DoDaiBangTai = DoDaiBangTai + txt_KhoangCach.Text
                        Mymg.SubItems.Add(DoDaiBangTai)
                        Liv_MB.Items.Add(Mymg)
                    End If
                End If
                ' i is not a loop variable here but a member kept across calls. Width and
                ' txt_MepTraiDenTim go to row i, so i must equal the index of the row just added,
                ' and it moves on by one on each call.
                Liv_MB.Items(i).SubItems.Add(txt_RongCotMB.Text)
                Liv_MB.Items(i).SubItems.Add(txt_MepTraiDenTim.Text)
                i = i + 1
            Else
                If Liv_MB.Items.Count = 0 Then
                    ' Numeric labels ignore the typed value and number rows from 1 by count, so
                    ' the third row is labeled 3.
                    Dim Mymg As New ListViewItem(Liv_MB.Items.Count + 1)
                    Mymg.SubItems.Add(0)
                    Mymg.SubItems.Add(0)
                    Liv_MB.Items.Add(Mymg)
                Else
                    If IsNumeric(txt_KhoangCach.Text) = True Then
                        Dim Mymg As New ListViewItem(Liv_MB.Items.Count + 1)
                        Mymg.SubItems.Add(txt_KhoangCach.Text)
                        ' Nếu đã có giá trị thì tính T=A+B
                        Dim DoDaiBangTai As Integer
                        DoDaiBangTai = 0
                        For i As Integer = 0 To Liv_MB.Items.Count - 1 Step 1
                            DoDaiBangTai = DoDaiBangTai + Liv_MB.Items(i).SubItems(1).Text
                        Next
                        DoDaiBangTai = DoDaiBangTai + txt_KhoangCach.Text
                        Mymg.SubItems.Add(DoDaiBangTai)
                        Liv_MB.Items.Add(Mymg)
                    End If
                End If
                Liv_MB.Items(i).SubItems.Add(txt_RongCotMB.Text)
                Liv_MB.Items(i).SubItems.Add(txt_MepTraiDenTim.Text)
                i = i + 1
            End If

        End If
    End Sub

    ''' <summary>
    ''' Replaces the shared bmp and g with a fresh antialiased surface the size of pic and shows it
    ''' in pic.
    ''' </summary>
    Sub newbitmap(ByVal pic As PictureBox)
        ' Only AutoCAD runtime exceptions are caught and ignored; others, such as the
        ' ArgumentException from Bitmap for a zero width or height, reach the caller.
        Try
            Dim oldG As Graphics = g
            ' The old bitmap is disposed only if pic was showing the shared bmp; an image set from
            ' elsewhere is left alone.
            Dim oldBmp As Image = If(pic.Image Is bmp, bmp, Nothing)
            bmp = New Bitmap(pic.Width, pic.Height)
            g = Graphics.FromImage(bmp)
            Dim r As New Rectangle(0, 0, pic.Width, pic.Height)
            g.SmoothingMode = Drawing2D.SmoothingMode.AntiAlias
            ' The new image is assigned before the old Graphics and bitmap are disposed, so pic
            ' never refers to a disposed image.
            pic.Image = bmp
            If oldG IsNot Nothing Then oldG.Dispose()
            If oldBmp IsNot Nothing Then oldBmp.Dispose()
        Catch ex As Autodesk.AutoCAD.Runtime.Exception
        End Try
    End Sub
End Class

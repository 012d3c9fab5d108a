Imports System.Runtime.InteropServices
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.Runtime
Imports acApp = Autodesk.AutoCAD.ApplicationServices.Application

Partial Public Class frm_MongBang
    Inherits System.Windows.Forms.Form

    Dim i As Integer

    Friend WithEvents txtL As System.Windows.Forms.TextBox
    Friend WithEvents LinkLabel1 As System.Windows.Forms.LinkLabel
    Friend WithEvents txt_TrucMB As System.Windows.Forms.TextBox
    Friend WithEvents txt_Phai As System.Windows.Forms.TextBox
    Friend WithEvents txt_Trai As System.Windows.Forms.TextBox
    Friend WithEvents txt_KhoangCach As System.Windows.Forms.TextBox
    Friend WithEvents txt_RongCotMB As System.Windows.Forms.TextBox
    Friend WithEvents Liv_MB As System.Windows.Forms.ListView
    Friend WithEvents txt_MepTraiDenTim As System.Windows.Forms.TextBox

    Sub VeDoanThang(ByVal X1%, ByVal Y1%, ByVal X2%, ByVal Y2%, ByVal la$, ByVal Xo As Integer, ByVal Yo As Integer)
        ' Points are given relative to (Xo, Yo); for example, Xo = 100 and X1 = 5 put the start at
        ' x = 105.
        mdlMongBang.Addline(Xo + X1, Yo + Y1, Xo + X2, Yo + Y2, la)
    End Sub

    Private Sub btnExit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        ' MsgBox returns 6 for Yes, 7 for No and 2 for Cancel; No and Cancel both leave the form
        ' open.
        Dim yn As Integer = MsgBox("Do you really want to exit the application ?", MsgBoxStyle.YesNoCancel, "Thông báo !")
        Select Case yn
            Case 6
                Me.Close()
            Case 7
                Exit Sub
            Case 2

        End Select
    End Sub

    ''' <summary>
    ''' PolarPoints creates a 2-D point given a start point, angle, and distance
    ''' </summary>
    ''' <param name="pPt">the starting point</param>
    ''' <param name="dAng">the angle for the point in radians</param>
    ''' <param name="dDist">the distance between the start point and the desired point</param>

    Public Shared Function PolarPoints(ByVal pPt As Point2d, ByVal dAng As Double, ByVal dDist As Double)
        ' For example, from (10, 0) at PI/2 radians and distance 5 the result is about (10, 5).
        Return New Point2d(pPt.X + dDist * Math.Cos(dAng), _
                           pPt.Y + dDist * Math.Sin(dAng))
    End Function

    ''' <summary>
    ''' Draws a solid-filled circle at (x1, y1) and repeats the fill as a grid of SoLuongX columns
    ''' by SoLuongY rows.
    ''' </summary>
    Sub VeDuongTron_Hacth_Array(ByVal x1%, ByVal y1%, ByVal BanKinh As Integer, ByVal LayerStyle As String, ByVal SoLuongY%, ByVal KhoangCachY%, ByVal SoLuongX%, ByVal KhoangCachX%)
        ' While this is in effect a failing statement does not stop the routine: later statements,
        ' Commit among them, still run.
        On Error Resume Next
        Using acTrans As Transaction = acCurDb.TransactionManager.StartTransaction()
            'Lấy Table Block của bản vẽ ra (BlockTable) để thao tác
            Dim acBlkTbl As BlockTable
            acBlkTbl = acTrans.GetObject(acCurDb.BlockTableId, OpenMode.ForRead)

            'Mở Block Table Record cho ghi        
            Dim acBlkTblRec As BlockTableRecord
            acBlkTblRec = acTrans.GetObject(acBlkTbl(BlockTableRecord.ModelSpace), OpenMode.ForWrite)
            Dim acCirc As New Circle
            acCirc.SetDatabaseDefaults()
            acCirc.Center = New Point3d(x1, y1, 0)
            acCirc.Radius = BanKinh
            acCirc.Layer = LayerStyle
            acBlkTblRec.AppendEntity(acCirc)
            acTrans.AddNewlyCreatedDBObject(acCirc, True)

            Dim acObjIdColl As New ObjectIdCollection
            acObjIdColl.Add(acCirc.ObjectId)

            Dim acHatch As New Hatch()
            acBlkTblRec.AppendEntity(acHatch)
            acTrans.AddNewlyCreatedDBObject(acHatch, True)
            acHatch.SetDatabaseDefaults()
            acHatch.SetHatchPattern(HatchPatternType.PreDefined, "solid")

            acHatch.SetHatchPattern(acHatch.PatternType, acHatch.PatternName)
            acHatch.Associative = True

            ' The boundary loop refers to the circle by ObjectId, so the circle has to be added to
            ' model space and the transaction before this call.
            acHatch.AppendLoop(HatchLoopTypes.Outermost, acObjIdColl)
            acHatch.EvaluateHatch(True)

            ' The fill goes on this fixed layer whatever LayerStyle says; only the circle uses
            ' LayerStyle.
            acHatch.Layer = "LA.KHAC"

            Dim SoLuongHang As Integer = SoLuongY
            Dim SoLuongCot As Integer = SoLuongX
            ' Spacings are widened to Double for the polar math; the centre, radius and counts
            ' come in as whole numbers.
            Dim KhoangCachHang As Double = KhoangCachY
            Dim KhoangCachCot As Double = KhoangCachX

            Dim dRotAngle As Double = 0.0
            ' Lấy hệ tọa độ hiện hành để tính góc xoay cho phần tử
            Dim curUCS As Matrix3d = acDoc.Editor.CurrentUserCoordinateSystem
            Dim orientation As CoordinateSystem3d = curUCS.CoordinateSystem3d
            ' now get the angle from the x vector
            Dim acVectX As Vector2d = New Vector2d(orientation.Xaxis.X, orientation.Xaxis.Y)
            ' The UCS X axis is flattened onto the world XY plane, so the grid turns with a
            ' rotated UCS. In the world UCS this angle is 0.
            dRotAngle = dRotAngle + acVectX.Angle
            ' Bắt điểm trên và bên trái của phần tử Cột thứ 1
            Dim acExtents As Extents3d
            Dim ptlTL As Point2d = New Point2d(acExtents.MinPoint.X, acExtents.MaxPoint.Y)

            'Tạo cột với 1 hàng
            Dim acDBObjColl As DBObjectCollection = New DBObjectCollection
            acDBObjColl.Add(acHatch)

            ' The first fill counts as column one, so only SoLuongCot - 1 copies are made. With
            ' SoLuongX of 1 or less the loop body never runs.
            For j As Integer = 1 To SoLuongCot - 1
                ' Tạo một đối tượng copy có tên
                Dim acEntCopy As Entity = acHatch.Clone()
                acDBObjColl.Add(acEntCopy)

                ' ta cần phải dịch chuyển 1 khoảng cách thích hợp về phía bên phải.
                ' => tạo 1 Vector di chuyển (Displacement vector) 
                '    Vậy nên di chuyển đối tượng này theo hướng của Xaxis dương 
                ' Hàm PolarPoints giúp chúng ta di chuyển điểm TL theo hướng 0 radian (Xaxis)
                Dim ptArc As Point2d = PolarPoints(ptlTL, dRotAngle, KhoangCachCot * j)
                ' Only the difference from ptlTL is used, so the offset is KhoangCachCot * j along
                ' dRotAngle whatever ptlTL holds. With spacing 500, j = 2 and angle 0, the copy
                ' moves by (1000, 0).
                Dim vecArc As Vector2d = ptlTL.GetVectorTo(ptArc)
                Dim vecMove As Vector3d = New Vector3d(vecArc.X, vecArc.Y, 0)
                acEntCopy.TransformBy(Matrix3d.Displacement(vecMove))

                'Thêm đối tượng vào CSDL
                acBlkTblRec.AppendEntity(acEntCopy)
                acTrans.AddNewlyCreatedDBObject(acEntCopy, True)
            Next

            ' Lúc này chúng ta chỉ cần di chuyển cột theo trục Y với một khoảng cách thích hợp
            '  về hướng 90 độ hoặc PI/2 radian.
            'PI / 2 radian
            Dim dAngle2 As Double = 90.0 * Math.PI / 180.0

            Dim oColl As New DBObjectCollection
            For Each acObj As DBObject In acDBObjColl
                oColl.Add(acObj)
            Next
            ' Row copies go into oColl, not acDBObjColl, so this loop walks only the first row and
            ' never meets the copies it makes. The total is SoLuongCot * SoLuongHang fills; for
            ' example, 3 columns and 4 rows give 12.
            For Each acEnt As Entity In acDBObjColl
                For i As Integer = 1 To SoLuongHang - 1
                    ' Clone đối tượng hiện hành

                    Dim acEntCopy As Entity = acEnt.Clone()
                    oColl.Add(acEntCopy)

                    ' Di chuyển đối tượng mới theo Y dương
                    Dim ptArc As Point2d = PolarPoints(ptlTL, dRotAngle + dAngle2, KhoangCachHang * i)
                    Dim vecArc As Vector2d = ptlTL.GetVectorTo(ptArc)
                    Dim vecMove As Vector3d = New Vector3d(vecArc.X, vecArc.Y, 0)
                    acEntCopy.TransformBy(Matrix3d.Displacement(vecMove))

                    ' Thêm đối tượng vào bản vẽ
                    acBlkTblRec.AppendEntity(acEntCopy)
                    acTrans.AddNewlyCreatedDBObject(acEntCopy, True)
                Next
            Next
            acTrans.Commit()
        End Using
    End Sub

    ''' <summary>
    ''' Draws a circle at (x1, y1) and repeats it as a grid of SoLuongX columns by SoLuongY rows.
    ''' </summary>
    Sub VeDuongTron_Array(ByVal x1%, ByVal y1%, ByVal BanKinh As Integer, ByVal LayerStyle As String, ByVal SoLuongY%, ByVal KhoangCachY%, ByVal SoLuongX%, ByVal KhoangCachX%)
        On Error Resume Next
        Using acTrans As Transaction = acCurDb.TransactionManager.StartTransaction()
            'Lấy Table Block của bản vẽ ra (BlockTable) để thao tác
            Dim acBlkTbl As BlockTable
            acBlkTbl = acTrans.GetObject(acCurDb.BlockTableId, OpenMode.ForRead)

            'Mở Block Table Record cho ghi        
            Dim acBlkTblRec As BlockTableRecord
            acBlkTblRec = acTrans.GetObject(acBlkTbl(BlockTableRecord.ModelSpace), OpenMode.ForWrite)
            Dim acCirc As New Circle
            acCirc.SetDatabaseDefaults()
            acCirc.Center = New Point3d(x1, y1, 0)
            acCirc.Radius = BanKinh
            acCirc.Layer = LayerStyle
            acBlkTblRec.AppendEntity(acCirc)
            acTrans.AddNewlyCreatedDBObject(acCirc, True)

            Dim SoLuongHang As Integer = SoLuongY
            Dim SoLuongCot As Integer = SoLuongX
            Dim KhoangCachHang As Double = KhoangCachY
            Dim KhoangCachCot As Double = KhoangCachX

            Dim dRotAngle As Double = 0.0
            ' Lấy hệ tọa độ hiện hành để tính góc xoay cho phần tử
            Dim curUCS As Matrix3d = acDoc.Editor.CurrentUserCoordinateSystem
            Dim orientation As CoordinateSystem3d = curUCS.CoordinateSystem3d
            ' now get the angle from the x vector
            Dim acVectX As Vector2d = New Vector2d(orientation.Xaxis.X, orientation.Xaxis.Y)
            dRotAngle = dRotAngle + acVectX.Angle
            ' Bắt điểm trên và bên trái của phần tử Cột thứ 1
            Dim acExtents As Extents3d
            Dim ptlTL As Point2d = New Point2d(acExtents.MinPoint.X, acExtents.MaxPoint.Y)

            'Tạo cột với 1 hàng
            Dim acDBObjColl As DBObjectCollection = New DBObjectCollection
            acDBObjColl.Add(acCirc)

            ' The first circle counts as column one, so only SoLuongCot - 1 copies are made. With
            ' SoLuongX of 1 or less the loop body never runs.
            For j As Integer = 1 To SoLuongCot - 1
                ' Tạo một đối tượng copy có tên
                Dim acEntCopy As Entity = acCirc.Clone()
                acDBObjColl.Add(acEntCopy)

                ' ta cần phải dịch chuyển 1 khoảng cách thích hợp về phía bên phải.
                ' => tạo 1 Vector di chuyển (Displacement vector) 
                '    Vậy nên di chuyển đối tượng này theo hướng của Xaxis dương 
                ' Hàm PolarPoints giúp chúng ta di chuyển điểm TL theo hướng 0 radian (Xaxis)
                Dim ptArc As Point2d = PolarPoints(ptlTL, dRotAngle, KhoangCachCot * j)
                Dim vecArc As Vector2d = ptlTL.GetVectorTo(ptArc)
                Dim vecMove As Vector3d = New Vector3d(vecArc.X, vecArc.Y, 0)
                acEntCopy.TransformBy(Matrix3d.Displacement(vecMove))

                'Thêm đối tượng vào CSDL
                acBlkTblRec.AppendEntity(acEntCopy)
                acTrans.AddNewlyCreatedDBObject(acEntCopy, True)
            Next

            ' Lúc này chúng ta chỉ cần di chuyển cột theo trục Y với một khoảng cách thích hợp
            '  về hướng 90 độ hoặc PI/2 radian.
            'PI / 2 radian
            Dim dAngle2 As Double = 90.0 * Math.PI / 180.0

            Dim oColl As New DBObjectCollection
            For Each acObj As DBObject In acDBObjColl
                oColl.Add(acObj)
            Next
            ' Row copies go into oColl, not acDBObjColl, so this loop walks only the first row and
            ' never meets the copies it makes. The total is SoLuongCot * SoLuongHang circles; for
            ' example, 3 columns and 4 rows give 12.
            For Each acEnt As Entity In acDBObjColl
                For i As Integer = 1 To SoLuongHang - 1
                    ' Clone đối tượng hiện hành

                    Dim acEntCopy As Entity = acEnt.Clone()
                    oColl.Add(acEntCopy)

                    ' Di chuyển đối tượng mới theo Y dương
                    Dim ptArc As Point2d = PolarPoints(ptlTL, dRotAngle + dAngle2, KhoangCachHang * i)
                    Dim vecArc As Vector2d = ptlTL.GetVectorTo(ptArc)
                    Dim vecMove As Vector3d = New Vector3d(vecArc.X, vecArc.Y, 0)
                    acEntCopy.TransformBy(Matrix3d.Displacement(vecMove))

                    ' Thêm đối tượng vào bản vẽ
                    acBlkTblRec.AppendEntity(acEntCopy)
                    acTrans.AddNewlyCreatedDBObject(acEntCopy, True)
                Next
            Next

            acTrans.Commit()
        End Using
    End Sub

    Private Sub txtFi_3_1_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)

    End Sub

    Private Sub txtFi_4_1_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)

    End Sub

    Private Sub btnPick_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        ' The form is hidden so the user can pick in the drawing; it is shown again after both
        ' points are taken.
        Me.Hide()
        GetPointsFromUser()
    End Sub

    Sub GetPointsFromUser()

        ' Lấy dữ liệu hiện hành để phầm sở thao tác
        Dim doc As Document = acApp.DocumentManager.MdiActiveDocument
        Dim db As Database = doc.Database
        ' Yêu cầu nhập điểm đầu tiên từ người dùng
        Dim res As PromptPointResult
        Dim ptOptions As New PromptPointOptions("")
        ptOptions.Message = ("" & vbLf & "Chọn điểm đầu(Pick the start point): ")
        res = doc.Editor.GetPoint(ptOptions)
        Dim ptStart As Point3d = res.Value
        If res.Status <> PromptStatus.OK Then Me.Show() : Exit Sub
        ' Yêu cầu nhập điểm thứ hai từ người dùng
        ptOptions.Message = ("" & vbLf & "Chọn điểm kết thúc(Pick the end point): ")
        ' With the first point as base point, a rubber-band line follows the cursor while the
        ' second point is picked.
        ptOptions.UseBasePoint = True
        ptOptions.BasePoint = ptStart
        res = doc.Editor.GetPoint(ptOptions)
        Dim ptEnd As Point3d = res.Value
        If res.Status <> PromptStatus.OK Then Me.Show() : Exit Sub
        Using acTrans As Transaction = db.TransactionManager.StartTransaction()
            Dim bt As BlockTable
            Dim btr As BlockTableRecord
            bt = acTrans.GetObject(db.BlockTableId, OpenMode.ForRead)
            btr = acTrans.GetObject(bt.Item(BlockTableRecord.ModelSpace), OpenMode.ForWrite)
            acTrans.Commit()
        End Using

        ' Distance is measured in the XY plane only, with Z ignored; for example, (0, 0) to (3, 4)
        ' gives 5, shown rounded to 2 decimals.
        Dim Len As Decimal = (((ptStart.X - ptEnd.X) ^ 2 + (ptStart.Y - ptEnd.Y) ^ 2) ^ 0.5)
        Me.Show()
        txtL.Text = Math.Round(Len, 2)
    End Sub

    Private Sub LinkLabel1_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs)
        LinkLabel1.LinkVisited = True
        System.Diagnostics.Process.Start("http://software-site.example")
    End Sub

    ''' <summary>
    ''' Turns a zero-based index into an axis name: a letter for n Mod 26, with the quotient
    ''' appended when it is not zero. For example, 0 gives "A", 25 gives "Z" and 27 gives "B1".
    ''' </summary>
    Public Function GetChar(ByVal n As Integer) As String
        ' The subtraction leaves an exact multiple of 26, so the division has no remainder to
        ' round.
        Dim TinhThuong As Integer = (n - n Mod 26) / 26
        If TinhThuong = 0 Then
            Return Chr(n Mod 26 + 65)
        Else
            Return Chr(n Mod 26 + 65) & TinhThuong
        End If
    End Function

    Sub listview2()
        If txt_TrucMB.Text <> "" And IsNumeric(txt_RongCotMB.Text) And IsNumeric(txt_KhoangCach.Text) And IsNumeric(txt_Trai.Text) And IsNumeric(txt_Phai.Text) Then
            Dim tongchieudaicu As Integer
            Dim CHIEUDAICU As Integer
            ' Names the row about to be added from the current count. After the add, the box shows
            ' the name the next row will get; with 2 rows this row is "C" and the box then shows
            ' "D".
            txt_TrucMB.Text = GetChar(Liv_MB.Items.Count)
            Dim ListView1_row_Chinh_2 As New ListViewItem(txt_TrucMB.Text)
            ListView1_row_Chinh_2.SubItems.Add(txt_KhoangCach.Text)

            For J As Integer = 0 To Liv_MB.Items.Count - 1
                ' Column 1 holds each row's own spacing, so this sum is the position of the last
                ' axis. For example, spacings 3000 and 3600 followed by a new 4200 give a running
                ' total of 10800.
                tongchieudaicu += Liv_MB.Items.Item(J).SubItems(1).Text
            Next
            ' Adding an Integer to the text converts the text to a number, so this is a sum, not a
            ' string join.
            ListView1_row_Chinh_2.SubItems.Add(tongchieudaicu + txt_KhoangCach.Text)
            ListView1_row_Chinh_2.SubItems.Add(txt_RongCotMB.Text)

            Liv_MB.Items.Add(ListView1_row_Chinh_2)
            txt_TrucMB.Text = GetChar(Liv_MB.Items.Count)
            main()
        Else
            MsgBox("Không hợp lệ", 48, "Thông báo!")
        End If
    End Sub

    Sub THEM_LISTVIEW()
        If txt_TrucMB.Text <> "" And IsNumeric(txt_RongCotMB.Text) And IsNumeric(txt_KhoangCach.Text) And IsNumeric(txt_Trai.Text) And IsNumeric(txt_Phai.Text) Then
            ' The start label is locked once the first row is accepted, so later names keep
            ' counting from it.
            txt_TrucMB.Enabled = False

            If Not IsNumeric(txt_TrucMB.Text) Then
                Dim KY_TU_1 As String
                KY_TU_1 = AscW((txt_TrucMB.Text))
                If Liv_MB.Items.Count = 0 Then
                    ' Letters continue from the first character typed: with "A" typed and 2 rows
                    ' present, the new axis is "C".
                    Dim ListView1_row As New ListViewItem(Chr(Liv_MB.Items.Count + KY_TU_1))
                    ' The first axis is the origin, so its spacing and running total are both 0.
                    ListView1_row.SubItems.Add(0)
                    ListView1_row.SubItems.Add(0)

                    Liv_MB.Items.Add(ListView1_row)
                Else
                    If IsNumeric(txt_KhoangCach.Text) Then
                        Dim ListView1_row As New ListViewItem(Chr(Liv_MB.Items.Count + KY_TU_1))
                        ListView1_row.SubItems.Add(txt_KhoangCach.Text)
                        Dim tongchieudaicu As Integer
                        For J As Integer = 0 To Liv_MB.Items.Count - 1
                            tongchieudaicu += Liv_MB.Items.Item(J).SubItems(1).Text
                        Next
                        tongchieudaicu += txt_KhoangCach.Text
                        ListView1_row.SubItems.Add(tongchieudaicu)

                        Liv_MB.Items.Add(ListView1_row)
                    End If
                End If
                ' i has to equal the index of the row just added for the width and offset to land
                ' on it; it goes up by one for each accepted row.
                Liv_MB.Items(i).SubItems.Add(txt_RongCotMB.Text)
                Liv_MB.Items(i).SubItems.Add(txt_MepTraiDenTim.Text)
                i += 1
            Else
                If Liv_MB.Items.Count = 0 Then
                    ' Numeric axes are numbered 1, 2, 3 from the row count, not from the number
                    ' typed.
                    Dim ListView1_row As New ListViewItem(Liv_MB.Items.Count + 1)
                    ListView1_row.SubItems.Add(0)
                    ListView1_row.SubItems.Add(0)

                    Liv_MB.Items.Add(ListView1_row)
                Else
                    If IsNumeric(txt_KhoangCach.Text) Then
                        Dim ListView1_row As New ListViewItem(Liv_MB.Items.Count + 1)
                        ListView1_row.SubItems.Add(txt_KhoangCach.Text)
                        Dim tongchieudaicu As Integer
                        For J As Integer = 0 To Liv_MB.Items.Count - 1
                            tongchieudaicu += Liv_MB.Items.Item(J).SubItems(1).Text
                        Next
                        tongchieudaicu += txt_KhoangCach.Text
                        ListView1_row.SubItems.Add(tongchieudaicu)

                        Liv_MB.Items.Add(ListView1_row)
                    End If
                End If
                Liv_MB.Items(i).SubItems.Add(txt_RongCotMB.Text)
                Liv_MB.Items(i).SubItems.Add(txt_MepTraiDenTim.Text)
                i += 1
            End If
        Else
            MsgBox("Không hợp lệ", 48, "Thông báo!")
        End If
    End Sub

    Dim bmp As Bitmap
    Dim g As System.Drawing.Graphics
    Sub newbitmap(ByVal pic As System.Windows.Forms.PictureBox)
        Try
            ' The bitmap matches the PictureBox size and is set as its Image, so whatever is drawn
            ' through g shows in the box.
            bmp = New Bitmap(pic.Width, pic.Height)
            g = Graphics.FromImage(bmp)
            Dim r As New Rectangle(0, 0, pic.Width, pic.Height)
            g.SmoothingMode = Drawing2D.SmoothingMode.AntiAlias
            pic.Image = bmp
        Catch ex As Autodesk.AutoCAD.Runtime.Exception
        End Try
    End Sub
End Class

Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Runtime

''' <summary>
''' Command 4T_VALLAVAN. Mode and offset are Shared, so they carry over between runs of the command
''' while the add-in stays loaded.
''' </summary>
Public Class Cmd2_DimDoanThang_Cung

    ''' <summary>
    ''' Tolerance for a near-zero second derivative (straight segment) and a near-zero distance to
    ''' the selection center.
    ''' </summary>
    Private Const EPS As Double = 0.000001

    ' -- Chế độ và offset dùng chung --
    Private Shared s_textOnly As Boolean = True
    ''' <summary>
    ''' Offset in drawing units. It is never negative because the K prompt rejects negatives, and 0
    ''' is allowed.
    ''' </summary>
    Private Shared s_offset As Integer = 200

    ' ============================================================
    ' Lệnh chính: 4T
    ' ============================================================
    <CommandMethod("4T_VALLAVAN")>
    Public Sub Cmd4T()

        Dim doc As Document = Application.DocumentManager.MdiActiveDocument
        If doc Is Nothing Then
            Return
        End If

        Dim db As Database = doc.Database
        Dim ed As Editor = doc.Editor

        ' Lưu biến hệ thống
        Dim clayer As Object = Application.GetSystemVariable("CLAYER")
        ' These values are saved before anything changes, so the Finally block can put them back.
        Dim osmode As Object = Application.GetSystemVariable("OSMODE")
        Dim cmdecho As Object = Application.GetSystemVariable("CMDECHO")

        ' The wildcard matches every entity type whose name ends in LINE, plus ARC. Anything that
        ' is not a Line, Arc or Curve is skipped in the loop below.
        Dim selFilter As New Autodesk.AutoCAD.EditorInput.SelectionFilter(New TypedValue() { New Autodesk.AutoCAD.DatabaseServices.TypedValue(CType(Autodesk.AutoCAD.DatabaseServices.DxfCode.Start, Integer), "*LINE,ARC")})
        
        Dim opts As New PromptSelectionOptions()
        opts.MessageForAdding = MoTaLoiNhac()
        opts.Keywords.Add("D")
        opts.Keywords.Add("K")
        
        ' Handler cho phím tắt D/K ngay trên câu nhắc chính
        Dim kwHandler As New SelectionTextInputEventHandler(
            Sub(sender, e)
                ' Upper-casing accepts d/k, and StartsWith accepts any longer word beginning with
                ' D or K.
                Dim input As String = e.Input.ToUpper()
                If input.StartsWith("D") Then
                    ' Đổi chế độ
                    s_textOnly = Not s_textOnly
                    ed.WriteMessage(vbLf & "-> Đổi chế độ: " & ModeLabel())
                ElseIf input.StartsWith("K") Then
                    ' Nhập offset
                    Try
                        ' Enter leaves the status as None, so the current offset is kept. The Try
                        ' keeps a failed nested prompt from escaping the selection prompt's event.
                        Dim oi As New PromptIntegerOptions(vbLf & "Nhập khoảng cách offset Dim <" & s_offset.ToString() & ">:")
                        oi.AllowNegative = False
                        oi.AllowZero = True
                        oi.AllowNone = True
                        Dim rofs As PromptIntegerResult = ed.GetInteger(oi)
                        If rofs.Status = PromptStatus.OK Then
                            s_offset = rofs.Value
                        End If
                    Catch
                    End Try
                    ed.WriteMessage(vbLf & "-> Offset: " & s_offset.ToString())
                End If
                ' Cập nhật câu nhắc mới sau khi đổi chế độ/offset
                opts.MessageForAdding = MoTaLoiNhac()
            End Sub)
        
        ' The handler is attached only around the prompt loop and removed afterwards, so the
        ' lambda capturing ed and opts does not stay hooked.
        AddHandler opts.KeywordInput, kwHandler
        
        Dim res As PromptSelectionResult
        ' A keyword ends GetSelection with status Keyword, so the prompt is shown again with the
        ' refreshed mode and offset message.
        Do
            res = ed.GetSelection(opts, selFilter)
        Loop While res.Status = PromptStatus.Keyword
        
        RemoveHandler opts.KeywordInput, kwHandler


        ' Cancel or an empty pick returns before any system variable is changed.
        If res.Status <> PromptStatus.OK Then
            Return
        End If

        Try
            ' These changes sit inside Try, so the Finally block restores them even when
            ' dimensioning throws.
            Application.SetSystemVariable("OSMODE", 0)
            Application.SetSystemVariable("CMDECHO", 0)

            Using doc.LockDocument()
                Using tr As Transaction = db.TransactionManager.StartTransaction()
                    ' Dimensions go into whichever space is current, model or paper.
                    Dim space As BlockTableRecord =
                        TryCast(tr.GetObject(db.CurrentSpaceId, OpenMode.ForWrite), BlockTableRecord)
                    If space Is Nothing Then
                        tr.Commit()
                        Return
                    End If

                    Dim ids() As ObjectId = res.Value.GetObjectIds()

                    ' Tinh tam norlazo va tam xoay
                    Dim center As Point3d = TinhTamNorlazo(ids, tr)

                    ' Line and Arc are tested before Curve because both derive from Curve.
                    ' Reordering would send them through the per-segment path.
                    For Each id As ObjectId In ids
                        Dim ent As Entity = TryCast(tr.GetObject(id, OpenMode.ForRead), Entity)
                        If ent Is Nothing Then
                            Continue For
                        ElseIf TypeOf ent Is Line Then
                            DimMotLine(CType(ent, Line), space, tr, db, center)
                        ElseIf TypeOf ent Is Arc Then
                            DimMotCung(CType(ent, Arc), space, tr, db)
                        ElseIf TypeOf ent Is Curve Then
                            DimCacDoanCurve(CType(ent, Curve), space, tr, db, center)
                        End If
                    Next

                    tr.Commit()
                End Using
            End Using

        Finally
            ' Runs after both Using blocks have closed, whether the transaction committed or not.
            Application.SetSystemVariable("CLAYER", clayer)
            Application.SetSystemVariable("OSMODE", osmode)
            Application.SetSystemVariable("CMDECHO", cmdecho)
        End Try

    End Sub


    ' Nhãn chế độ hiện tại
    Private Function ModeLabel() As String
        Return If(s_textOnly, "DIM CHỈ CÓ TEXT", "DIM ĐẦY ĐỦ")
    End Function

    ' Chuỗi câu nhắc chính hiển thị chế độ + tuỳ chọn phím tắt
    Private Function MoTaLoiNhac() As String
        Return vbLf & "Chọn chế độ: " & ModeLabel() & " | Offset: " & s_offset.ToString() & vbLf &
               "Chọn Line/Arc/Polyline (D= Đổi chế độ, K= Nhập khoảng cách)"
    End Function

    ' ------------------------------------------------------------------
    ' Dim một đoạn Line – AlignedDimension
    ' ------------------------------------------------------------------
    Private Sub DimMotLine(ln As Line,
                            space As BlockTableRecord,
                            tr As Transaction,
                            db As Database,
                            center As Point3d)

        Dim ptStart As Point3d = ln.StartPoint
        Dim ptEnd As Point3d = ln.EndPoint
        Dim ptMid As Point3d = MidPoint(ptStart, ptEnd)
        Dim ang As Double = AngleOf(ptStart, ptEnd)

        ' Chế độ chỉ Text  →  dim nằm trên đoạn thẳng  (offset=0) 
        '                       text hiện ở giữa đoạn cắt đoạn thẳng
        ' Chế độ đầy đủ    →  dim nằm ngoài đoạn thẳng (offset>0)
        Dim offDist = If(s_textOnly, 0.0, CDbl(s_offset))
        ' With offset 0 the angle does not move the point, so the dimension line lies on the
        ' segment. The full mode picks the side away from the selection center.
        Dim offAng = If(s_textOnly,
                            ang + Math.PI / 2,
                            ChonHuongOffset(ptMid, ang, center))

        ' Example: midpoint (0,0), angle 90°, offset 200 gives (0,200).
        Dim ptDimLine As Point3d = PolarPoint(ptMid, offAng, offDist)

        ' Empty override text makes the dimension display its measured value.
        Dim [dim] As New AlignedDimension(ptStart, ptEnd, ptDimLine, "", db.Dimstyle)
        [dim].SetDatabaseDefaults()
        space.AppendEntity([dim])
        tr.AddNewlyCreatedDBObject([dim], True)
        ' Suppression is applied after the dimension is in the database. Only the text remains
        ' visible.
        If s_textOnly Then AnTatCaDuong([dim])

    End Sub


    ' Dim một đoạn Arc edge – ArcDimension
    Private Sub DimMotCung(ar As Arc,
                            space As BlockTableRecord,
                            tr As Transaction,
                            db As Database)

        Dim tamArc As Point3d = ar.Center
        Dim banKinh As Double = ar.Radius
        Dim gocDau As Double = ar.StartAngle
        ' Example: start 350°, end 10°. The average is 180°, and adding π gives 0°, the true
        ' middle of the arc.
        Dim gocCuoi As Double = ar.EndAngle

        ' Đặt điểm giữa ở giữa cung —> để kích thước hiện bên ngoài đoạn cung
        Dim midA As Double = (gocDau + gocCuoi) / 2.0
        ' Nếu gãy qua điểm 0° thì cộng pi để điểm giữa nằm đúng giữa cung
        If gocCuoi < gocDau Then midA += Math.PI
        ' Chế độ đầy đủ    →  dim nằm ngoài đoạn cung (offset>0)
        Dim offDist As Double = If(s_textOnly, 0.0, CDbl(s_offset))
        ' Luôn hướng offset ra ngoài cung
        Dim ptOnArc As Point3d = PolarPoint(tamArc, midA, banKinh + offDist)

        Dim [dim] As New ArcDimension(
            tamArc,
            ar.StartPoint,
            ar.EndPoint,
            ptOnArc,
            "", db.Dimstyle)
        [dim].SetDatabaseDefaults()
        space.AppendEntity([dim])
        tr.AddNewlyCreatedDBObject([dim], True)
        If s_textOnly Then AnTatCaDuong([dim])

    End Sub


    ''' <summary>
    ''' Dimensions each parameter span of a curve: straight spans get an aligned dimension, curved
    ''' spans get an arc dimension.
    ''' </summary>
    Private Sub DimCacDoanCurve(cur As Curve,
                                  space As BlockTableRecord,
                                  tr As Transaction,
                                  db As Database,
                                  center As Point3d)

        ' For a polyline each vertex-to-vertex segment is one parameter unit. An open 4-vertex
        ' polyline has EndParam 3, giving 3 segments; Fix drops any fractional tail.
        If TypeOf cur Is Spline OrElse TypeOf cur Is Xline OrElse TypeOf cur Is Ray Then Return
        Dim soDoan As Integer = CInt(Fix(cur.EndParam))
        Dim pl As Polyline = TryCast(cur, Polyline)
        ' Chế độ chỉ Text  →  dim nằm trên đoạn thẳng (offset=0)
        ' Chế độ đầy đủ    →  dim nằm ngoài đoạn thẳng (offset>0)
        Dim offDist = If(s_textOnly, 0.0, CDbl(s_offset))

        For i As Integer = 0 To soDoan - 1
            Dim pt1 As Point3d = cur.GetPointAtParameter(i)
            Dim pt2 As Point3d = cur.GetPointAtParameter(i + 1)
            Dim midPt As Point3d = cur.GetPointAtParameter(i + 0.5)

            ' Kiểm tra đoạn thẳng bằng bulge (chính xác nhất) hoặc đạo hàm
            Dim laDoansThang As Boolean
            If pl IsNot Nothing Then
                ' An exact zero bulge marks a straight polyline segment.
                laDoansThang = (pl.GetBulgeAt(i) = 0.0)
            Else
                ' Other curves count as straight when the curvature term at the span's middle is
                ' below EPS.
                laDoansThang = cur.GetSecondDerivative(i + 0.5).Length < EPS
            End If

            If laDoansThang Then
                Dim ang As Double = AngleOf(pt1, pt2)
                Dim offAng_it As Double = If(s_textOnly,
                                             ang + Math.PI / 2,
                                             ChonHuongOffset(midPt, ang, center))
                Dim ptDim_it As Point3d = PolarPoint(midPt, offAng_it, offDist)

                Dim dimIt As New AlignedDimension(pt1, pt2, ptDim_it, "", db.Dimstyle)
                dimIt.SetDatabaseDefaults()
                space.AppendEntity(dimIt)
                tr.AddNewlyCreatedDBObject(dimIt, True)
                If s_textOnly Then AnTatCaDuong(dimIt)

            Else
                ' Cung tròn hoặc đoạn cong – dùng đạo hàm để tìm tâm
                Dim derivAtMid As Vector3d = cur.GetSecondDerivative(i + 0.5)
                ' The center estimate is midPt shifted by the second derivative. For a circle
                ' traced by angle t, p'' = c − p, so the sum lands on c.
                Dim ptCenter As New Point3d(
                    midPt.X + derivAtMid.X,
                    midPt.Y + derivAtMid.Y,
                    midPt.Z + derivAtMid.Z)
                ' A polyline arc segment gives its exact center.
                If pl IsNot Nothing Then ptCenter = pl.GetArcSegmentAt(i).Center

                ' Hướng offset ra ngoài: từ tâm giả qua midPt rồi tiếp tục
                ' Chế độ chỉ Text thì ptOut = midPt (nằm trên đường)
                Dim ptOut As Point3d = midPt
                ' If the estimated center coincides with midPt (lf ≤ EPS), ptOut stays on the
                ' curve.
                If Not s_textOnly Then
                    Dim dx As Double = midPt.X - ptCenter.X
                    Dim dy As Double = midPt.Y - ptCenter.Y
                    Dim lf As Double = Math.Sqrt(dx * dx + dy * dy)
                    ' Example: center (0,0), midPt (3,4), lf = 5, offset 200 gives (123,164).
                    If lf > EPS Then ptOut = New Point3d(
                        midPt.X + dx / lf * offDist,
                        midPt.Y + dy / lf * offDist,
                        midPt.Z)
                End If

                Dim dimIt As New ArcDimension(ptCenter, pt1, pt2, ptOut, "", db.Dimstyle)
                dimIt.SetDatabaseDefaults()
                space.AppendEntity(dimIt)
                tr.AddNewlyCreatedDBObject(dimIt, True)
                If s_textOnly Then AnTatCaDuong(dimIt)
            End If
        Next

    End Sub


    ' ============================================================
    ' Hàm tìm hướng offset phù hợp
    ' ============================================================

    ' Tính hướng offset khử mơ hồ
    Private Function ChonHuongOffset(segMid As Point3d, ang As Double,
                                      center As Point3d) As Double
        ' Returns one of the two normals, the one pointing away from the selection center, so
        ' every dimension in a multi-selection faces outward. Example: midpoint (10,0), angle 0,
        ' center (0,-5) gives dot 5, so a1 (upward).
        Dim a1 As Double = ang + Math.PI / 2
        Dim a2 As Double = ang - Math.PI / 2
        Dim tx As Double = segMid.X - center.X
        Dim ty As Double = segMid.Y - center.Y
        ' Nếu tâm norlazo nằm quá gần điểm giữa đoạn, dùng trục Y làm tiêu chí
        Dim lenCenter As Double = Math.Sqrt(tx * tx + ty * ty)
        ' A single selected line has its extents center on its own midpoint, so this fallback
        ' decides the side for it.
        If lenCenter < EPS Then
            ' Tâm gần bằng điểm giữa đoạn → dùng sin để phân biệt (sin dương → phía trên)
            Dim s1 As Double = Math.Sin(a1)
            Dim s2 As Double = Math.Sin(a2)
            ' Horizontal segments take the upward normal. For a vertical segment both sines are 0,
            ' and the smaller cosine picks a1 = π (left).
            If Math.Abs(s1 - s2) > EPS Then
                Return If(s1 > s2, a1, a2)
            Else
                ' Trường hợp còn lại: chọn hướng có cos nhỏ hơn
                Return If(Math.Cos(a1) < Math.Cos(a2), a1, a2)
            End If
        End If
        Dim dot As Double = Math.Cos(a1) * tx + Math.Sin(a1) * ty
        ' A center exactly on the segment's line gives dot 0 and picks a1.
        Return If(dot >= 0.0, a1, a2)
    End Function

    ' Tính tọa độ tâm norlazo (Khi chọn nhiều đối tượng cho đồng nhất chiều)
    Private Function TinhTamNorlazo(ids() As ObjectId,
                                 tr As Transaction) As Point3d
        ' Center of the union of all extents. Entities whose extents throw are skipped, and Origin
        ' is returned when none yield extents.
        Dim coEx As Boolean = False
        Dim exMin As Point3d = Point3d.Origin
        Dim exMax As Point3d = Point3d.Origin
        For Each id As ObjectId In ids
            Dim ent As Entity = TryCast(tr.GetObject(id, OpenMode.ForRead), Entity)
            If ent Is Nothing Then Continue For
            Try
                Dim ext As Extents3d = ent.GeometricExtents
                If Not coEx Then
                    exMin = ext.MinPoint : exMax = ext.MaxPoint : coEx = True
                Else
                    exMin = New Point3d(
                        Math.Min(exMin.X, ext.MinPoint.X),
                        Math.Min(exMin.Y, ext.MinPoint.Y),
                        Math.Min(exMin.Z, ext.MinPoint.Z))
                    exMax = New Point3d(
                        Math.Max(exMax.X, ext.MaxPoint.X),
                        Math.Max(exMax.Y, ext.MaxPoint.Y),
                        Math.Max(exMax.Z, ext.MaxPoint.Z))
                End If
            Catch
            End Try
        Next
        If Not coEx Then Return Point3d.Origin
        Return MidPoint(exMin, exMax)
    End Function
    ''' <summary>
    ''' Suppresses both dimension lines and both extension lines, leaving only the text.
    ''' </summary>
    Private Sub AnTatCaDuong(dimEnt As Dimension)

        dimEnt.Dimsd1 = True
        dimEnt.Dimsd2 = True
        dimEnt.Dimse1 = True
        dimEnt.Dimse2 = True

    End Sub


    ' ============================================================
    ' Hàm toán học
    ' ============================================================

    Private Function AngleOf(a As Point3d, b As Point3d) As Double
        ' Measured in the XY plane only, with a result in (−π, π].
        Return Math.Atan2(b.Y - a.Y, b.X - a.X)
    End Function

    ''' <summary>
    ''' Moves in XY and keeps the Z of p.
    ''' </summary>
    Private Function PolarPoint(p As Point3d, ang As Double, dist As Double) As Point3d
        Return New Point3d(
            p.X + dist * Math.Cos(ang),
            p.Y + dist * Math.Sin(ang),
            p.Z)
    End Function

    Private Function MidPoint(a As Point3d, b As Point3d) As Point3d
        Return New Point3d((a.X + b.X) / 2,
                            (a.Y + b.Y) / 2,
                            (a.Z + b.Z) / 2)
    End Function


End Class

' Provides plane geometry helpers for AutoCAD drawing code, plus routines that write a polyline
' and dimensions into the active drawing. The point helpers find offset points, points
' perpendicular to a line, projections, intersections and midpoints, and most of them use only X
' and Y and set Z to 0. Each drawing routine opens its own transaction on the active document,
' appends one entity, adds it to the transaction and commits. DimGoc relies on Polar and
' MidPointTo, which both rely on GetAngleTo. Dimension style names are built by joining
' SYS_DIMSTYLE or SYS_DIMSTYLE_SXC with sys_TyLe().
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.Colors
Imports Autodesk.AutoCAD.EditorInput

Imports Autodesk.AutoCAD
Imports Application = Autodesk.AutoCAD.ApplicationServices.Core.Application

Partial Module mdl_ve
    '————————————————————————————————————————————————
    'Tạo point ngoài 2 đường
    Public Function offsetPointD(ByVal px1 As Double, ByVal py1 As Double, ByVal px2 As Double, ByVal py2 As Double, ByVal Day As Double) As Tuple(Of Point3d, Point3d)
        Dim p1 As Point3d = New Point3d(px1, py1, 0.0)
        Dim p2 As Point3d = New Point3d(px2, py2, 0.0)
        Dim vector As Vector3d = p1.GetVectorTo(p2)
        ' Rotating p1→p2 by -90° gives the unit normal on the clockwise side. For p1 (0,0), p2
        ' (10,0) and Day 2, the normal is (0,-1) and the result is (0,-2),(10,-2).
        Dim vector2 As Vector3d = vector.TransformBy(Matrix3d.Rotation(-System.Math.PI / 2.0, Vector3d.ZAxis, Point3d.Origin)).GetNormal()
        Dim p1_2 As Point3d = p1 + vector2 * Day
        Dim p2_2 As Point3d = p2 + vector2 * Day
        Return Tuple.Create(Of Point3d, Point3d)(p1_2, p2_2)
    End Function
    Public Function offsetPointT(ByVal px1 As Double, ByVal py1 As Double, ByVal px2 As Double, ByVal py2 As Double, ByVal Day As Double) As Tuple(Of Point3d, Point3d)
        Dim p1 As Point3d = New Point3d(px1, py1, 0.0)
        Dim p2 As Point3d = New Point3d(px2, py2, 0.0)
        Dim vector As Vector3d = p1.GetVectorTo(p2)
        ' This matches offsetPointD except for the +90° rotation, so the offset lands on the
        ' counterclockwise side: the same input gives (0,2),(10,2).
        Dim vector2 As Vector3d = vector.TransformBy(Matrix3d.Rotation(System.Math.PI / 2.0, Vector3d.ZAxis, Point3d.Origin)).GetNormal()
        Dim p1_2 As Point3d = p1 + vector2 * Day
        Dim p2_2 As Point3d = p2 + vector2 * Day
        Return Tuple.Create(Of Point3d, Point3d)(p1_2, p2_2)
    End Function
    'Giao điểm 2 đường thẳng
    Public Function Giao(p1 As Point3d, p2 As Point3d, p3 As Point3d, p4 As Point3d) As Point3d
        ' Tạo hai đường thẳng từ hai cặp điểm
        Dim line1 As New Line3d(p1, p2)
        ' Line3d is an unbounded line, so the intersection may lie outside both segments.
        Dim line2 As New Line3d(p3, p4)

        ' Tìm giao điểm
        Dim intersectionPoints = line1.IntersectWith(line2)

        ' Nếu có giao điểm, trả về giao điểm đầu tiên
        If intersectionPoints IsNot Nothing AndAlso intersectionPoints.Length > 0 Then
            ' Parallel lines, or lines with no common point, fall through to the origin. A real
            ' intersection at (0,0,0) returns the same value.
            Return intersectionPoints(0)
        Else
            ' Nếu không có giao điểm, bạn có thể trả về một điểm mặc định hoặc giá trị null tùy theo ý muốn
            ' Ở đây, tôi trả về một điểm mặc định (0, 0, 0)
            Return New Point3d(0, 0, 0)
        End If
    End Function
    '‘Vuông góc với AB đi qua C 1 đoạn doDaiAB
    Public Function GiaoVuongGoc_DaiAB(ByVal B As Point3d, ByVal C As Point3d, ByVal doDaiAB As Double, Optional isPositive As Boolean = True) As Point3d
        ' Vector từ B tới C
        Dim BC As Vector3d = C - B

        ' Độ dài BC
        Dim BClength As Double = BC.X
        ' Only X and Y of BC are used, so the Z difference is ignored.
        Dim ACLength As Double = BC.Y
        Dim normalLength As Double = Math.Sqrt(BClength * BClength + ACLength * ACLength)

        ' Kiểm tra chia cho 0
        If normalLength = 0 Then
            ' If B and C coincide in XY, no direction exists, and B itself is returned.
            Return B
        End If

        ' Vector pháp tuyến từ AB
        Dim normalX As Double = -ACLength / normalLength
        ' (-dy, dx)/length is BC turned 90° counterclockwise. For B (0,0), C (3,4) the normal is
        ' (-0.8,0.6).
        Dim normalY As Double = BClength / normalLength

        Dim P1 As New Point3d(B.X + doDaiAB * normalX, B.Y + doDaiAB * normalY, 0)
        ' The two candidates sit on opposite sides of B at distance doDaiAB. With doDaiAB 10 and
        ' the example above, P1 = (-8,6) and P2 = (8,-6).
        Dim P2 As New Point3d(B.X - doDaiAB * normalX, B.Y - doDaiAB * normalY, 0)

        If isPositive Then
            Return P1
        Else
            Return P2
        End If
    End Function
    ''' <summary>
    ''' This works like GiaoVuongGoc_DaiAB, but the side is chosen by height instead of by a flag.
    ''' </summary>
    Public Function GiaoVuongGoc_Dai_AB(ByVal B As Point3d, ByVal C As Point3d, ByVal doDaiAB As Double) As Point3d
        ' Vector từ B tới C
        Dim BC As Vector3d = C - B

        ' Độ dài BC
        Dim BClength As Double = BC.X
        Dim ACLength As Double = BC.Y
        Dim normalLength As Double = Math.Sqrt(BClength * BClength + ACLength * ACLength)

        ' Kiểm tra chia cho 0
        If normalLength = 0 Then
            Return B
        End If

        ' Vector pháp tuyến từ AB
        Dim normalX As Double = -ACLength / normalLength
        Dim normalY As Double = BClength / normalLength

        Dim P1 As New Point3d(B.X + doDaiAB * normalX, B.Y + doDaiAB * normalY, 0)
        Dim P2 As New Point3d(B.X - doDaiAB * normalX, B.Y - doDaiAB * normalY, 0)

        ' P1 is taken only when it lies strictly above B. If BC is vertical, the normal is
        ' horizontal and P1.Y equals B.Y, so P2 is returned: for B (0,0), C (0,5) and length 3,
        ' that is (3,0).
        If P1.Y > B.Y Then
            Return P1
        Else
            Return P2
        End If
    End Function
    'Vuông góc giữa B đến A điểm giao lên đường thẳng 
    Public Function GiaoVuongGoc(ByVal B As Point3d, ByVal C As Point3d, ByVal A As Point3d) As Point3d
        ' Hướng của đường thẳng BC
        Dim BC As Vector3d = C - B

        ' Vector từ B đến A
        Dim BA As Vector3d = A - B

        ' Tính scalar projection
        Dim bcLengthSquare As Double = BC.DotProduct(BC)

        ' Kiểm tra BC có độ dài bằng 0 hay không
        If bcLengthSquare = 0 Then
            ' A zero-length BC would divide by zero in the projection below.
            Return B ' B và C trùng nhau
        End If

        ' This is the parameter t of the foot of the perpendicular along BC, and it can fall
        ' outside 0..1. For B (0,0), C (10,0), A (3,5): t = 30/100 = 0.3, so the foot is (3,0).
        Dim projectionScalar As Double = BA.DotProduct(BC) / bcLengthSquare

        ' Tìm giao điểm
        Dim intersectionPoint As Point3d = B + projectionScalar * BC

        Return intersectionPoint
    End Function
    ''' <summary>
    ''' Both returned points lie on the counterclockwise normal of BC through A. P1 is Offset away
    ''' from A, and P2 is doDaiAH + Offset away. P0 is used only to build P2.
    ''' </summary>
    Public Function GiaoVuongGoc_AH_Offset(ByVal B As Point3d, ByVal C As Point3d, ByVal A As Point3d, ByVal doDaiAH As Double, ByVal Offset As Double) As Tuple(Of Point3d, Point3d)
        ' Vector từ B tới C
        Dim BC As Vector3d = C - B

        ' Độ dài BC
        Dim BClength As Double = BC.X
        Dim ACLength As Double = BC.Y
        Dim normalLength As Double = BC.Length

        ' Kiểm tra chia cho 0
        If normalLength = 0 Then
            ' A degenerate BC returns A twice.
            Return Tuple.Create(Of Point3d, Point3d)(A, A)
        End If

        ' Vector pháp tuyến từ BC
        Dim normalX As Double = -ACLength / normalLength
        Dim normalY As Double = BClength / normalLength

        ' Vector pháp tuyến từ H đến A
        Dim P0 As New Point3d(A.X + doDaiAH * normalX, A.Y + doDaiAH * normalY, 0)
        Dim P1 As New Point3d(A.X + Offset * normalX, A.Y + Offset * normalY, 0)
        Dim P2 As New Point3d(P0.X + Offset * normalX, P0.Y + Offset * normalY, 0)
        ' For B (0,0), C (10,0), A (5,0), doDaiAH 4 and Offset 1, the normal is (0,1), P1 = (5,1)
        ' and P2 = (5,5).
        Return Tuple.Create(Of Point3d, Point3d)(P1, P2)
    End Function
    Public Function ToaDoMocthep_angle(Pstart As Point3d, Pend As Point3d, length As Double, angleDeg As Double, Optional clockwise As Boolean = False) As Point3d
        Dim vecru = Pend - Pstart
        ' If the two points coincide, no direction exists, so the start point is returned.
        If vecru.Length = 0 Then Return Pstart

        Dim radians = angleDeg * Math.PI / 180
        If clockwise Then radians = -radians

        Dim rotation = Matrix3d.Rotation(radians, Vector3d.ZAxis, Point3d.Origin)
        ' The direction is turned counterclockwise by angleDeg, or clockwise when requested, then
        ' scaled to length. For (0,0)→(10,0), 45° and length 2, the result is about (1.414,1.414).
        Dim hatchAngle = vecru.TransformBy(rotation).GetNormal * length
        Return Pstart + hatchAngle
    End Function

    ''' <summary>
    ''' Despite the normal wording in the body, this moves from A along the direction A→B in XY by
    ''' L, with Z set to 0. For A (0,0), B (3,4) and L 10, the result is (6,8). A negative L goes
    ''' backwards.
    ''' </summary>
    Public Function DoanThangTrungAB(ByVal A As Point3d, ByVal B As Point3d, L As Double) As Point3d
        ' Vector từ B tới C
        Dim BC As Vector3d = B - A

        ' Độ dài BC
        Dim BClength As Double = BC.X
        Dim ACLength As Double = BC.Y
        Dim normalLength As Double = Math.Sqrt(BClength * BClength + ACLength * ACLength)

        ' Kiểm tra chia cho 0
        If normalLength = 0 Then
            Return A
        End If

        ' Vector pháp tuyến từ AB
        Dim normalX As Double = BClength / normalLength
        Dim normalY As Double = ACLength / normalLength

        Dim P1 As New Point3d(A.X + L * normalX, A.Y + L * normalY, 0)
        Return P1
    End Function
    Public Function AddPlines(layer As String, x0 As Double, y0 As Double, ParamArray xylist() As Double) As ObjectId
        ' Any exception is swallowed, and the function returns ObjectId.Null. The transaction is
        ' then disposed without Commit, so nothing is added.
        AddPlines = ObjectId.Null
        Try
            Dim doc As Document = Application.DocumentManager.MdiActiveDocument
            Dim db As Database = doc.Database
            Using trans As Transaction = db.TransactionManager.StartTransaction
                Dim bt As BlockTable = CType(trans.GetObject(db.BlockTableId, OpenMode.ForRead), BlockTable)
                Dim btr As BlockTableRecord = CType(trans.GetObject(bt(BlockTableRecord.ModelSpace), OpenMode.ForWrite), BlockTableRecord)
                Dim pLine As New Polyline
                pLine.SetDatabaseDefaults()
                ' xylist holds relative x,y pairs. An odd count makes xylist(i + 1) go out of
                ' range, which ends in the Null result.
                For i = 0 To xylist.Length - 1 Step 2
                    ' Inserting at index 0 reverses the order. With x0 100, y0 0 and pairs
                    ' (0,0),(10,0),(10,5), the vertices become (110,5),(110,0),(100,0).
                    pLine.AddVertexAt(0, New Point2d((xylist(i) + x0), (xylist(i + 1) + y0)), 0.0, 0.0, 0.0)
                Next
                pLine.Layer = layer
                pLine.Closed = False
                ' The return value is the id given by model space, so callers can find the new
                ' entity.
                AddPlines = btr.AppendEntity(pLine)
                trans.AddNewlyCreatedDBObject(pLine, True)
                trans.Commit()
            End Using
        Catch ex As System.Exception

        End Try
    End Function
    ''' <summary>
    ''' Builds an angular dimension whose vertex is PDim. When dist &gt; 0, the extension points are
    ''' pulled onto a radius of dist along each ray. Otherwise p1 and p2 are used as given.
    ''' </summary>
    Public Sub DimGoc(p1 As Point3d, p2 As Point3d, PDim As Point3d, Optional dist As Double = -1)
        Dim doc As Document = Application.DocumentManager.MdiActiveDocument
        Dim db As Database = doc.Database

        Dim vectorDimstoP1 As Vector3d = p1 - PDim
        Dim vectorDimstoP2 As Vector3d = p2 - PDim

        Dim angle As Double = vectorDimstoP1.GetAngleTo(vectorDimstoP2)
        Dim doc1 As Document = Application.DocumentManager.MdiActiveDocument
        Dim db1 As Database = doc1.Database
        Using trans As Transaction = db.TransactionManager.StartTransaction
            Dim dimstyles As DimStyleTable = CType(trans.GetObject(db1.DimStyleTableId, OpenMode.ForRead), DimStyleTable)

            Dim btr As BlockTableRecord
            ' Unlike AddPlines, this writes into the current space, which may be a layout rather
            ' than model space.
            btr = TryCast(trans.GetObject(db.CurrentSpaceId, OpenMode.ForWrite),
        BlockTableRecord)
            Dim AD As New Point3AngularDimension
            AD.XLine1Point = If(dist > 0, Polar(PDim, p1, dist), p1)
            AD.XLine2Point = If(dist > 0, Polar(PDim, p2, dist), p2)
            AD.CenterPoint = PDim
            ' The arc passes through the midpoint of the chord between the two extension points,
            ' which fixes where the dimension arc is drawn.
            AD.ArcPoint = MidPointTo(AD.XLine1Point, AD.XLine2Point)
            ' Indexing the table by name requires that style to exist in the drawing. There is no
            ' Try here, so any failure reaches the caller.
            AD.DimensionStyle = dimstyles(SYS_DIMSTYLE_SXC & sys_TyLe())
            AD.Layer = LA_DIM()
            btr.AppendEntity(AD)
            trans.AddNewlyCreatedDBObject(AD, True)
            trans.Commit()
        End Using
    End Sub
    ''' <summary>
    ''' Returns the point at distance from basepoint toward pt, using only the XY heading and
    ''' keeping basepoint's Z. For base (0,0) and pt (0,5) with distance 2, the result is (0,2).
    ''' </summary>
    Public Function Polar(basepoint As Point3d, pt As Point3d, distance As Double) As Point3d
        Dim angle As Double = GetAngleTo(basepoint, pt)
        Dim p As New Point3d(basepoint.X + distance * Math.Cos(angle), basepoint.Y + distance * Math.Sin(angle), basepoint.Z)
        Return p
    End Function
    Public Function GetAngleTo(ByVal pt1 As Point3d, ByVal pt2 As Point3d) As Double
        ' The vector is projected onto the default XY plane, and its angle is measured
        ' counterclockwise from +X.
        Return pt1.GetVectorTo(pt2).Convert2d(New Plane).Angle
    End Function
    Public Function MidPointTo(ByVal p1 As Point3d, ByVal p2 As Point3d, Optional param As Double = 0.5) As Point3d
        ' param is the fraction of the p1→p2 distance. The default 0.5 gives the midpoint and 0.25
        ' gives the quarter point.
        Return Polar(p1, p2, param * p1.DistanceTo(p2))
    End Function
    ''' <summary>
    ''' Adds an aligned rotated dimension for the segment (x1,y1)-(x2,y2). The segment is moved by
    ''' (X0,Y0) and shifted Cach2Dim along its counterclockwise normal. The dimension line is then
    ''' raised by kcY in Y from the shifted midpoint.
    ''' </summary>
    Public Sub AddDimA(ByVal x1 As Double, ByVal y1 As Double, ByVal x2 As Double, ByVal y2 As Double, ByVal kcY As Double, ByVal Cach2Dim As Double, ByVal X0 As Double, ByVal Y0 As Double)
        Try
            'phần kích thước AutoCAD
            Dim doc As Document = Application.DocumentManager.MdiActiveDocument
            Dim db As Database = doc.Database
            Using trans As Transaction = db.TransactionManager.StartTransaction
                'Tạo phần kích thước
                Dim bt As BlockTable = CType(trans.GetObject(db.BlockTableId, OpenMode.ForRead), BlockTable)
                Dim btr As BlockTableRecord = CType(trans.GetObject(bt(BlockTableRecord.ModelSpace), OpenMode.ForWrite), BlockTableRecord)
                'Tạo kích thước
                Dim dimstyles As DimStyleTable = CType(trans.GetObject(db.DimStyleTableId, OpenMode.ForRead), DimStyleTable)
                ' Bắt đầu tạo 1 đoạn kích thước
                Dim dimA As New RotatedDimension
                dimA.SetDatabaseDefaults()
                ' Tính toán vector pháp tuyến (đường vuông góc) từ BC
                Dim BClength As Double = x2 - x1
                Dim ACLength As Double = y2 - y1

                ' Tính toán góc của đoạn BC
                Dim angle As Double = Math.Atan2(ACLength, BClength)

                ' Coincident endpoints make this 0, and the divisions below then yield NaN.
                Dim normalLength As Double = Math.Sqrt(BClength * BClength + ACLength * ACLength)

                ' Chuẩn hóa vector pháp tuyến từ BC
                Dim normalX As Double = BClength / normalLength
                Dim normalY As Double = ACLength / normalLength

                ' Tính toán vector pháp tuyến từ H đến A
                Dim BHxIsh As Double = -normalY * Cach2Dim
                Dim BHyIsh As Double = normalX * Cach2Dim
                dimA.XLine1Point = New Point3d(x1 + X0 + BHxIsh, y1 + Y0 + BHyIsh, 0)
                dimA.XLine2Point = New Point3d(x2 + X0 + BHxIsh, y2 + Y0 + BHyIsh, 0)
                dimA.DimLinePoint = New Point3d(((x1 + x2) / 2) + X0 + BHxIsh, ((y1 + y2) / 2) + Y0 + BHyIsh + kcY, 0)
                ' Rotating by the segment angle makes the dimension measure the true segment
                ' length. For (0,0)-(10,0), Cach2Dim 2 and kcY 3: XLine1 (0,2), XLine2 (10,2),
                ' DimLinePoint (5,5), rotation 0.
                dimA.Rotation = angle
                'Đặt Kiểu kích thước
                dimA.DimensionStyle = dimstyles(SYS_DIMSTYLE & sys_TyLe())
                'Đặt trên layer kích thước
                dimA.Layer = LA_DIM()
                btr.AppendEntity(dimA)
                trans.AddNewlyCreatedDBObject(dimA, True)
                trans.Commit()
            End Using
        Catch ex As System.Exception
            ' The exception is rethrown with its stack intact, after Using has disposed the
            ' uncommitted transaction.
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' Despite its name, this returns the point distanceAlongLine from startPoint toward endPoint,
    ''' in full 3D. For (0,0,0)→(0,0,5) and 2, the result is (0,0,2).
    ''' </summary>
    Public Function GetPerpendicularPoint(startPoint As Point3d, endPoint As Point3d, distanceAlongLine As Double) As Point3d
        ' Tính vector đơn vị của đường thẳng
        Dim lineDirection As Vector3d = (endPoint - startPoint).GetNormal()

        ' Tính toán tọa độ của điểm giao vuông góc
        Dim perpendicularPoint As Point3d = startPoint + lineDirection * distanceAlongLine

        Return perpendicularPoint
    End Function
    ''' <summary>
    ''' A plain coordinate average in 3D. Unlike MidPointTo, it does not go through Polar's XY
    ''' angle.
    ''' </summary>
    Public Function MidPointAB(A As Point3d, B As Point3d) As Point3d
        Dim midpoint As Point3d
        Dim x As Double = (A.X + B.X) / 2
        Dim y As Double = (A.Y + B.Y) / 2
        Dim z As Double = (A.Z + B.Z) / 2

        midpoint = New Point3d(x, y, z)
        Return midpoint
    End Function
    ''' <summary>
    ''' A value-type record whose Decimal fields start at 0.
    ''' </summary>
    Public Structure THONG_KE_INFO
        Dim SoLuong As Decimal
        Dim Lx As Decimal
        Dim Ly As Decimal
        Dim Xcc As Decimal
        Dim Ycc As Decimal
        Dim BTL As Decimal
        Dim HDM As Decimal
        Dim HCM As Decimal
        Dim Hcom As Decimal
        Dim Hg As Decimal
        Dim Xcot As Decimal
        Dim Ycot As Decimal
        Dim X1 As Decimal
        Dim Y1 As Decimal
        Dim FaX As Decimal
        Dim FaY As Decimal
        Dim A_Fa_X As Decimal
        Dim A_Fa_Y As Decimal
        Dim SL_FA_X_CC As Decimal
        Dim SL_FA_Y_CC As Decimal
        Dim FA_CC As Decimal
        Dim FA_DAI_CC As Decimal
        Dim A_FA_DAI_CC As Decimal
        Dim P1X As Decimal
        Dim P1Y As Decimal
        Dim P2X As Decimal
        Dim P2Y As Decimal
        ''' <summary>
        ''' This field is a reference type, so copies of the structure share the same collection. It
        ''' starts as Nothing until assigned.
        ''' </summary>
        Dim Point3dCollection As Point3dCollection
    End Structure

End Module

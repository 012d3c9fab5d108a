' Helpers that add entities to the model space of the active AutoCAD drawing, prompt the user for
' points, and do small geometry sums. Each drawing routine follows the same path: start a
' transaction on the active document's database, open model space for write through the block
' table, build the entity, call SetDatabaseDefaults before any override, append it, register it
' with AddNewlyCreatedDBObject, and commit. The polyline routines differ mainly in vertex count,
' whether an offset (x0, y0) is added, and which segments get a width. The point prompts report a
' cancel through the shared flag SYS_GET_OUT, which callers must check right after each call.
Imports Autodesk.AutoCAD.ApplicationServices

Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.Runtime

Partial Module mdl_ve
    ''' <summary>
    ''' Builds a closed eight-vertex polyline from absolute Integer coordinates, with cong as the
    ''' bulge on every second segment and daypoly as the width of all segments. No error handling is
    ''' present, so a failure propagates to the caller.
    ''' </summary>
    Public Sub AddPolylinedai(ByVal x1%, ByVal y1%, ByVal x2%, ByVal y2%, ByVal x3%, ByVal y3%, ByVal x4%, ByVal y4%, ByVal x5%, ByVal y5%, ByVal x6%, ByVal y6%, ByVal x7%, ByVal y7%, ByVal x8%, ByVal y8%, ByVal lays$, ByVal daypoly%, ByVal cong As Double)
        ' On Error Resume Next
        Dim doc As Autodesk.AutoCAD.ApplicationServices.Document
        Dim db As Database
        doc = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
        db = doc.Database
        ' If anything throws before Commit, leaving the Using block disposes the uncommitted
        ' transaction, so no half-built polyline reaches the drawing.
        Using tr As Transaction = db.TransactionManager.StartTransaction
            Dim btr As BlockTable = tr.GetObject(db.BlockTableId, OpenMode.ForRead)
            Dim btrecord As BlockTableRecord = tr.GetObject(btr(BlockTableRecord.ModelSpace), OpenMode.ForWrite)

            Dim pline As New Polyline
            ' Defaults are applied first so that the layer and widths set below override them
            ' rather than being overwritten.
            pline.SetDatabaseDefaults()
            ' AddVertexAt inserts at the given index, so vertices must be added in order 0, 1, 2 …
            ' to keep the point order given by the arguments. The Integer coordinates widen to
            ' Double here.
            pline.AddVertexAt(0, New Point2d(x1, y1), 0, 0, 0)
            pline.AddVertexAt(1, New Point2d(x2, y2), 0, 0, 0)
            pline.AddVertexAt(2, New Point2d(x3, y3), 0, 0, 0)
            pline.AddVertexAt(3, New Point2d(x4, y4), 0, 0, 0)


            pline.AddVertexAt(4, New Point2d(x5, y5), 0, 0, 0)
            pline.AddVertexAt(5, New Point2d(x6, y6), 0, 0, 0)
            pline.AddVertexAt(6, New Point2d(x7, y7), 0, 0, 0)
            pline.AddVertexAt(7, New Point2d(x8, y8), 0, 0, 0)

            ' A bulge on vertex i shapes the segment from vertex i to vertex i+1. Indices 1, 3, 5
            ' and 7 therefore bend segments 2→3, 4→5, 6→7 and 8→1, while the other four stay
            ' straight.
            pline.SetBulgeAt(1, cong)
            pline.SetBulgeAt(3, cong)
            pline.SetBulgeAt(5, cong)
            pline.SetBulgeAt(7, cong)

            ' Start and end width are equal on each of the eight segments, so every edge has the
            ' constant width daypoly.
            For i = 0 To 7

                pline.SetStartWidthAt(i, daypoly)
                pline.SetEndWidthAt(i, daypoly)

            Next

            pline.Layer = lays
            ' Closing is what creates segment 8→1, the one shaped by the bulge set at index 7.
            pline.Closed = True


            btrecord.AppendEntity(pline)
            tr.AddNewlyCreatedDBObject(pline, True)
            tr.Commit()
        End Using
    End Sub


    ''' <summary>
    ''' Adds a six-vertex polyline whose points are (xi + x0, yi + y0), so the same shape can be
    ''' placed anywhere by changing the offset; KhepKin decides whether it is closed.
    ''' </summary>
    Public Sub AddPL6(ByVal x1%, ByVal y1%, ByVal x2%, ByVal y2%, ByVal x3%, ByVal y3%, ByVal x4%, ByVal y4%, ByVal x5%, ByVal y5%, ByVal x6%, ByVal y6%, ByVal lays$, ByVal daypoly%, ByVal KhepKin As Boolean, ByVal x0%, ByVal y0%)
        Try


            Dim doc As Autodesk.AutoCAD.ApplicationServices.Document
            Dim db As Database
            doc = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
            db = doc.Database
            Using tr As Transaction = db.TransactionManager.StartTransaction
                Dim btr As BlockTable = tr.GetObject(db.BlockTableId, OpenMode.ForRead)
                Dim btrecord As BlockTableRecord = tr.GetObject(btr(BlockTableRecord.ModelSpace), OpenMode.ForWrite)

                Dim pline As New Polyline
                pline.SetDatabaseDefaults()
                pline.AddVertexAt(0, New Point2d(x1 + x0, y1 + y0), 0, 0, 0)
                pline.AddVertexAt(1, New Point2d(x2 + x0, y2 + y0), 0, 0, 0)
                pline.AddVertexAt(2, New Point2d(x3 + x0, y3 + y0), 0, 0, 0)
                pline.AddVertexAt(3, New Point2d(x4 + x0, y4 + y0), 0, 0, 0)
                pline.AddVertexAt(4, New Point2d(x5 + x0, y5 + y0), 0, 0, 0)
                pline.AddVertexAt(5, New Point2d(x6 + x0, y6 + y0), 0, 0, 0)
                ' Only the segment that starts at the sixth vertex gets the width. With KhepKin
                ' True, that is the closing segment back to the first vertex.
                pline.SetStartWidthAt(5, daypoly)
                pline.SetEndWidthAt(5, daypoly)
                pline.Layer = lays
                pline.Closed = KhepKin
                btrecord.AppendEntity(pline)
                tr.AddNewlyCreatedDBObject(pline, True)
                tr.Commit()
            End Using
        Catch ex As Exception
            ' Any exception from building or appending ends here with a message box. The
            ' transaction was never committed, so nothing is added.
            MsgBox("Err Pline", vbExclamation, "Thông báo!")
        End Try

    End Sub
    ''' <summary>
    ''' Draws one line in the current space using the "Center" linetype and returns a copy of it, or
    ''' Nothing if that linetype can't be made available.
    ''' </summary>
    Public Function AddlineNetDut1(ByVal x1%, ByVal y1%, ByVal x2%, ByVal y2%, ByVal lays$, ByVal LtypeScale%) As Autodesk.AutoCAD.DatabaseServices.Line
        Dim db As Autodesk.AutoCAD.DatabaseServices.Database = HostApplicationServices.WorkingDatabase()
        ' Reads the drawing's global LTSCALE so the per-object scale below can compensate for it.
        Dim LtScale As Double = db.Ltscale()
        Dim doc As Document = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
        Dim curDb As Database = doc.Database

        ' Biến để lưu đối tượng đường thẳng
        Dim Listline As Autodesk.AutoCAD.DatabaseServices.Line = Nothing

        ' Bắt đầu giao dịch
        Using tr As Transaction = curDb.TransactionManager.StartTransaction()
            ' Unlike the other routines, this one uses CurrentSpaceId, so the line lands in paper
            ' space when a layout is active.
            Dim btr As BlockTableRecord = tr.GetObject(curDb.CurrentSpaceId, OpenMode.ForWrite)

            ' Kiểm tra Linetype 'Center' trước khi thêm đường thẳng
            Dim ltt As LinetypeTable = tr.GetObject(curDb.LinetypeTableId, OpenMode.ForRead)
            If Not ltt.Has("Center") Then
                Try
                    ' Loads the definition from acad.lin into this database. A failure is reported
                    ' on the command line and the function returns Nothing.
                    curDb.LoadLineTypeFile("Center", "acad.lin")
                Catch ex As Exception
                    Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Editor.WriteMessage("Không thể tải Linetype 'Center'. Hãy kiểm tra tệp 'acad.lin'." & vbCrLf)
                    ' Returning from inside the Using block disposes the transaction without
                    ' committing it, so nothing is drawn.
                    Return Nothing ' Thoát nếu không thể tải Linetype
                End Try
            End If

            ' Xác nhận lại Linetype 'Center'
            If Not ltt.Has("Center") Then
                Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Editor.WriteMessage("Kiểu nét 'Center' không tồn tại và không thể tải." & vbCrLf)
                Return Nothing ' Thoát nếu Linetype không thể thêm được
            End If

            ' Tạo đối tượng đường thẳng
            Dim thisLine As New Autodesk.AutoCAD.DatabaseServices.Line(New Point3d(x1, y1, 0), New Point3d(x2, y2, 0))
            thisLine.SetDatabaseDefaults()
            ' The layer comes from mdl_setup_sxcad.LA_TRUC() and not from the lays argument.
            thisLine.Layer = mdl_setup_sxcad.LA_TRUC()
            thisLine.Linetype = "Center"
            ' Effective scale is LTSCALE × LinetypeScale, so dividing by LTSCALE makes the dashes
            ' follow LtypeScale alone. Example: LTSCALE 10 and LtypeScale 20 give 20 / 10 = 2, and
            ' 10 × 2 = 20.
            thisLine.LinetypeScale = LtypeScale / LtScale

            ' Thêm đối tượng vào Block Table Record và giao dịch
            btr.AppendEntity(thisLine)
            tr.AddNewlyCreatedDBObject(thisLine, True)

            ' Gán bản sao cho biến trả về
            Listline = thisLine.Clone()
            tr.Commit()
        End Using

        ' Trả về đối tượng đã vẽ
        Return Listline
    End Function

    ''' <summary>
    ''' Four-vertex offset polyline like AddPL6, plus an explicit colour index colorr. The width is
    ''' applied only to the segment that starts at the fourth vertex.
    ''' </summary>
    Public Sub AddPL44(ByVal x1%, ByVal y1%, ByVal x2%, ByVal y2%, ByVal x3%, ByVal y3%, ByVal x4%, ByVal y4%, ByVal lays$, ByVal colorr%, ByVal daypoly%, ByVal KhepKin As Boolean, ByVal x0%, ByVal y0%)
        Try


            Dim doc As Autodesk.AutoCAD.ApplicationServices.Document
            Dim db As Database
            doc = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
            db = doc.Database
            Using tr As Transaction = db.TransactionManager.StartTransaction
                Dim btr As BlockTable = tr.GetObject(db.BlockTableId, OpenMode.ForRead)
                Dim btrecord As BlockTableRecord = tr.GetObject(btr(BlockTableRecord.ModelSpace), OpenMode.ForWrite)

                Dim pline As New Polyline
                pline.SetDatabaseDefaults()
                pline.AddVertexAt(0, New Point2d(x1 + x0, y1 + y0), 0, 0, 0)
                pline.AddVertexAt(1, New Point2d(x2 + x0, y2 + y0), 0, 0, 0)
                pline.AddVertexAt(2, New Point2d(x3 + x0, y3 + y0), 0, 0, 0)
                pline.AddVertexAt(3, New Point2d(x4 + x0, y4 + y0), 0, 0, 0)

                pline.SetStartWidthAt(3, daypoly)
                pline.SetEndWidthAt(3, daypoly)
                pline.Layer = lays
                ' Set after SetDatabaseDefaults, so this colour replaces the default ByLayer
                ' colour.
                pline.ColorIndex = colorr
                pline.Closed = KhepKin
                btrecord.AppendEntity(pline)
                tr.AddNewlyCreatedDBObject(pline, True)
                tr.Commit()
            End Using
        Catch ex As Exception
            MsgBox("Err Pline", vbExclamation, "Thông báo!")
        End Try

    End Sub

    ''' <summary>
    ''' Five-vertex version of the same offset pattern. The width goes only on the segment that
    ''' starts at the fifth vertex, which is the closing edge when KhepKin is True.
    ''' </summary>
    Public Sub AddPL5(ByVal x1%, ByVal y1%, ByVal x2%, ByVal y2%, ByVal x3%, ByVal y3%, ByVal x4%, ByVal y4%, ByVal x5%, ByVal y5%, ByVal lays$, ByVal daypoly%, ByVal KhepKin As Boolean, ByVal x0%, ByVal y0%)
        Try


            Dim doc As Autodesk.AutoCAD.ApplicationServices.Document
            Dim db As Database
            doc = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
            db = doc.Database
            Using tr As Transaction = db.TransactionManager.StartTransaction
                Dim btr As BlockTable = tr.GetObject(db.BlockTableId, OpenMode.ForRead)
                Dim btrecord As BlockTableRecord = tr.GetObject(btr(BlockTableRecord.ModelSpace), OpenMode.ForWrite)

                Dim pline As New Polyline
                pline.SetDatabaseDefaults()
                pline.AddVertexAt(0, New Point2d(x1 + x0, y1 + y0), 0, 0, 0)
                pline.AddVertexAt(1, New Point2d(x2 + x0, y2 + y0), 0, 0, 0)
                pline.AddVertexAt(2, New Point2d(x3 + x0, y3 + y0), 0, 0, 0)
                pline.AddVertexAt(3, New Point2d(x4 + x0, y4 + y0), 0, 0, 0)
                pline.AddVertexAt(4, New Point2d(x5 + x0, y5 + y0), 0, 0, 0)
                pline.SetStartWidthAt(4, daypoly)
                pline.SetEndWidthAt(4, daypoly)
                pline.Layer = lays
                pline.Closed = KhepKin
                btrecord.AppendEntity(pline)
                tr.AddNewlyCreatedDBObject(pline, True)
                tr.Commit()
            End Using
        Catch ex As Exception
            MsgBox("Err Pline", vbExclamation, "Thông báo!")
        End Try

    End Sub
    ''' <summary>
    ''' Draws a line offset by (X0, Y0) and tags it with a string in XData under the application
    ''' name XData_MAT_BANG_KET_CAU, so the line can be recognised later by that tag.
    ''' </summary>
    Public Sub Add_Line_Xdata_MAT_BANG_KET_CAU(ByVal X1 As Decimal, ByVal Y1 As Decimal, ByVal X2 As Decimal, ByVal Y2 As Decimal, ByVal XData_String As String, ByVal X0 As Decimal, ByVal Y0 As Decimal)
        ' A line whose two end points are equal has zero length and is skipped. The offset is the
        ' same at both ends, so comparing the raw coordinates is enough.
        If X1 = X2 And Y1 = Y2 Then Exit Sub
        Dim doc As Autodesk.AutoCAD.ApplicationServices.Document
        Dim db As Database
        doc = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
        db = doc.Database
        Using tr As Transaction = db.TransactionManager.StartTransaction
            Dim btr As BlockTable = tr.GetObject(db.BlockTableId, OpenMode.ForRead)
            Dim btrecord As BlockTableRecord = tr.GetObject(btr(BlockTableRecord.ModelSpace), OpenMode.ForWrite)

            ' Create the new line
            Dim thisline As New Line(New Point3d(Convert.ToDouble(X1 + X0), Convert.ToDouble(Y1 + Y0), 0), New Point3d(Convert.ToDouble(X2 + X0), Convert.ToDouble(Y2 + Y0), 0))
            thisline.SetDatabaseDefaults()

            ' Add Xdata
            AddRegAppTableRecord(XData_MAT_BANG_KET_CAU)
            ' Group code 1001 carries the registered application name and must come first. Group
            ' code 1000 carries the string value.
            Dim rb As New ResultBuffer(
      New TypedValue(1001, XData_MAT_BANG_KET_CAU),
      New TypedValue(1000, XData_String))
            thisline.XData = rb

            ' Add the new object to the Model Space
            btrecord.AppendEntity(thisline)
            tr.AddNewlyCreatedDBObject(thisline, True)
            tr.Commit()
        End Using
    End Sub

    ''' <summary>
    ''' Double-precision variant of the four-vertex offset polyline that also forces linetype
    ''' ByLayer and a fixed LinetypeScale of 0.03 on the entity.
    ''' </summary>
    Public Sub PLHV_DUT(ByVal x1#, ByVal y1#, ByVal x2#, ByVal y2#, ByVal x3#, ByVal y3#, ByVal x4#, ByVal y4#, ByVal lays$, ByVal daypoly#, ByVal KhepKin As Boolean, ByVal x0#, ByVal y0#)
        Try


            Dim doc As Autodesk.AutoCAD.ApplicationServices.Document
            Dim db As Database
            doc = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
            db = doc.Database
            Using tr As Transaction = db.TransactionManager.StartTransaction
                Dim btr As BlockTable = tr.GetObject(db.BlockTableId, OpenMode.ForRead)
                Dim btrecord As BlockTableRecord = tr.GetObject(btr(BlockTableRecord.ModelSpace), OpenMode.ForWrite)

                Dim pline As New Polyline
                pline.SetDatabaseDefaults()
                pline.AddVertexAt(0, New Point2d(x1 + x0, y1 + y0), 0, 0, 0)
                pline.AddVertexAt(1, New Point2d(x2 + x0, y2 + y0), 0, 0, 0)
                pline.AddVertexAt(2, New Point2d(x3 + x0, y3 + y0), 0, 0, 0)
                pline.AddVertexAt(3, New Point2d(x4 + x0, y4 + y0), 0, 0, 0)
                pline.SetStartWidthAt(3, daypoly)
                pline.SetEndWidthAt(3, daypoly)
                pline.Layer = lays
                pline.Closed = KhepKin
                pline.Linetype = "ByLayer"
                ' This is a per-object factor, multiplied by the drawing's LTSCALE, and is not
                ' adjusted for it as in AddlineNetDut1.
                pline.LinetypeScale = 0.03
                btrecord.AppendEntity(pline)
                tr.AddNewlyCreatedDBObject(pline, True)
                tr.Commit()
            End Using
        Catch ex As Exception
            MsgBox("Err Pline", vbExclamation, "Thông báo!")
        End Try

    End Sub

    ''' <summary>
    ''' Adds a circle of radius BanKinh centred at (x1 + x0, y1 + y0) on layer LayerStyle.
    ''' </summary>
    Public Sub Duong_Tron(ByVal x1 As Double, ByVal y1 As Double, ByVal x0 As Double, ByVal y0 As Double, ByVal BanKinh As Double, ByVal LayerStyle As String)
        ' Any exception, such as an unknown layer or an invalid radius, is swallowed with no
        ' message. The uncommitted transaction is discarded, so no circle appears.
        Try


            Dim doc As Autodesk.AutoCAD.ApplicationServices.Document
            Dim db As Database
            doc = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
            db = doc.Database
            Using tr As Transaction = db.TransactionManager.StartTransaction
                Dim btr As BlockTable = tr.GetObject(db.BlockTableId, OpenMode.ForRead)
                Dim btrecord As BlockTableRecord = tr.GetObject(btr(BlockTableRecord.ModelSpace), OpenMode.ForWrite)

                ' Tạo đối tượng hình tròn
                Dim hinhTron As New Circle
                hinhTron.SetDatabaseDefaults()

                ' Đặt tâm của hình tròn
                hinhTron.Center = New Point3d(x1 + x0, y1 + y0, 0)

                ' Đặt bán kính hình tròn
                hinhTron.Radius = BanKinh

                ' Đặt layer cho hình tròn
                hinhTron.Layer = LayerStyle

                ' Thêm hình tròn vào không gian mô hình
                btrecord.AppendEntity(hinhTron)
                tr.AddNewlyCreatedDBObject(hinhTron, True)

                ' Commit giao dịch
                tr.Commit()
            End Using
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Asks the user for a point with the prompt tText and sets SYS_GET_OUT to tell the caller
    ''' whether the user cancelled.
    ''' </summary>
    Public Function Get_Point_LT(ByVal tText As String) As Point3d
        Dim doc As Document = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument

        Dim pp_option As New PromptPointOptions("")
        pp_option.Message = vbLf & tText

        Dim pp_result As PromptPointResult
        pp_result = doc.Editor.GetPoint(pp_option)

        ' Value is read before the status check. On Cancel it is not used and the function returns
        ' the default Point3d, which is (0, 0, 0).
        Dim pnt As Point3d = pp_result.Value

        ' Only Cancel sets SYS_GET_OUT. Any other status falls into the Else branch and returns
        ' Value with the flag cleared.
        If pp_result.Status = PromptStatus.Cancel Then
            SYS_GET_OUT = True
            Exit Function
        Else
            SYS_GET_OUT = False
            Get_Point_LT = pnt
        End If

    End Function
    ''' <summary>
    ''' Same as Get_Point_LT, but the prompt draws a rubber-band line from BasePoint to the cursor
    ''' while the user picks.
    ''' </summary>
    Public Function Get_Point_LT_with_RLine(ByVal BasePoint As Point3d, ByVal tText As String) As Point3d
        Dim doc As Document = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument

        Dim pp_option As New PromptPointOptions("")
        pp_option.Message = vbLf & tText
        ' UseBasePoint must be True for BasePoint to take effect in the prompt.
        pp_option.UseBasePoint = True
        pp_option.BasePoint = BasePoint
        Dim pp_result As PromptPointResult
        pp_result = doc.Editor.GetPoint(pp_option)

        Dim pnt As Point3d = pp_result.Value

        If pp_result.Status = PromptStatus.Cancel Then
            SYS_GET_OUT = True
            Exit Function
        Else
            SYS_GET_OUT = False
            Get_Point_LT_with_RLine = pnt
        End If

    End Function

    ''' <summary>
    ''' Straight-line distance between (X1, Y1) and (X2, Y2). Example: (0, 0) to (3, 4) gives √(9 +
    ''' 16) = 5.
    ''' </summary>
    Public Function Return_Khoang_Cach_LT(ByVal X1 As Decimal, ByVal Y1 As Decimal, ByVal X2 As Decimal, ByVal Y2 As Decimal) As Decimal
        Dim TINH_KHOANG_CACH As Decimal
        ' The ^ operator works in Double, so the Decimal differences are converted to Double and
        ' the result is converted back to Decimal on assignment.
        TINH_KHOANG_CACH = ((X1 - X2) ^ 2 + (Y1 - Y2) ^ 2) ^ 0.5
        Return TINH_KHOANG_CACH
    End Function
    ''' <summary>
    ''' Six-vertex polyline at absolute Integer coordinates with no offset, left open, and without a
    ''' Try block, so errors reach the caller.
    ''' </summary>
    Public Sub AddPolyline6(ByVal x1%, ByVal y1%, ByVal x2%, ByVal y2%, ByVal x3%, ByVal y3%, ByVal x4%, ByVal y4%, ByVal x5%, ByVal y5%, ByVal x6%, ByVal y6%, ByVal lays$, ByVal daypoly%)
        ' On Error Resume Next
        Dim doc As Autodesk.AutoCAD.ApplicationServices.Document
        Dim db As Database
        doc = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
        db = doc.Database
        Using tr As Transaction = db.TransactionManager.StartTransaction
            Dim btr As BlockTable = tr.GetObject(db.BlockTableId, OpenMode.ForRead)
            Dim btrecord As BlockTableRecord = tr.GetObject(btr(BlockTableRecord.ModelSpace), OpenMode.ForWrite)

            Dim pline As New Polyline
            pline.SetDatabaseDefaults()
            pline.AddVertexAt(0, New Point2d(x1, y1), 0, 0, 0)
            pline.AddVertexAt(1, New Point2d(x2, y2), 0, 0, 0)
            pline.AddVertexAt(2, New Point2d(x3, y3), 0, 0, 0)
            pline.AddVertexAt(3, New Point2d(x4, y4), 0, 0, 0)
            pline.AddVertexAt(4, New Point2d(x5, y5), 0, 0, 0)
            pline.AddVertexAt(5, New Point2d(x6, y6), 0, 0, 0)
            ' The width goes on the segment that starts at the last vertex. Because the polyline
            ' is left open, no drawn segment follows that vertex.
            pline.SetStartWidthAt(5, daypoly)
            pline.SetEndWidthAt(5, daypoly)
            pline.Layer = lays
            btrecord.AppendEntity(pline)
            tr.AddNewlyCreatedDBObject(pline, True)
            tr.Commit()
        End Using
    End Sub
    ''' <summary>
    ''' Flips a drawing angle so labels never read upside down. Angles in (-π/2, π/2] are returned
    ''' unchanged; any other angle is turned 180° into that range. Example: 3π/4 (135°) gives
    ''' -π/4 (-45°), and -3π/4 gives π/4.
    ''' </summary>
    Public Function Xoay_Goc_Ve_Chuan_Quy_Uoc_LT(ByVal Anfa As Double) As Double
        ' Both sides are rounded to 4 decimals so an angle that differs from ±π/2 only by
        ' floating-point noise counts as exactly vertical: +π/2 is kept, -π/2 becomes π/2.
        If Math.Round(Anfa, 4) > Math.Round(Math.PI / 2, 4) Then
            Xoay_Goc_Ve_Chuan_Quy_Uoc_LT = Anfa - Math.PI
        ElseIf Math.Round(Anfa, 4) <= Math.Round(-Math.PI / 2, 4) Then
            Xoay_Goc_Ve_Chuan_Quy_Uoc_LT = Anfa + Math.PI
        Else
            Xoay_Goc_Ve_Chuan_Quy_Uoc_LT = Anfa
        End If
    End Function

End Module

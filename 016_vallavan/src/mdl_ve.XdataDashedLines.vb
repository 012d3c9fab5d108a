' Drawing helpers that each open a transaction on the active document's database, create a line, a
' polyline or a polyline with an associative hatch whose points are the inputs shifted by an x0,y0
' offset, append it and commit. Calls are independent: each finishes its own transaction, and the
' only shared input is the set of XData_App names used to tag lines with one real value per
' registered application. Two dashed-line helpers load their linetype from acad.lin on demand and
' return a copy of what they drew. Failures are handled differently per method: propagated to the
' caller, shown in a message box, written to the command line with Nothing returned, or ignored.
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry

Partial Module mdl_ve
    ''
    Public Sub Add_Line_With_XData(ByVal X1 As Decimal,
                                   ByVal Y1 As Decimal,
                                   ByVal X2 As Decimal,
                                   ByVal Y2 As Decimal,
                                   ByVal Lx As Decimal, 'Chieu dai phan tu
                                   ByVal Ly As Decimal, 'Chieu rong phan tu
                                   ByVal Xcc As Decimal,
                                   ByVal Ycc As Decimal,
                                   ByVal BTL As Decimal,
                                   ByVal HDM As Decimal,
                                   ByVal HCM As Decimal,
                                   ByVal Hcom As Decimal,
                                   ByVal Hg As Decimal,
                                   ByVal Xcot As Decimal,
                                   ByVal Ycot As Decimal,
                                   ByVal X1M As Decimal, 'X1M Tinh theo tam cot
                                   ByVal Y1M As Decimal, 'Y1M Tinh theo tam cot
                                   ByVal FaX As Decimal,
                                   ByVal FaY As Decimal,
                                   ByVal A_Fa_X As Decimal,
                                   ByVal A_Fa_Y As Decimal,
                                   ByVal SL_FA_X_CC As Decimal,
                                   ByVal SL_FA_Y_CC As Decimal,
                                   ByVal FA_CC As Decimal,
                                   ByVal FA_DAI_CC As Decimal,
                                   ByVal A_FA_DAI_CC As Decimal,
                                   ByVal X0 As Decimal,
                                   ByVal Y0 As Decimal)

        ' A zero-length line is skipped before any transaction starts, so no entity is made and no
        ' application name is registered; with X1=X2=3 and Y1=Y2=7 the call does nothing.
        If X1 = X2 And Y1 = Y2 Then Exit Sub
        '
        Dim doc As Document = Core.Application.DocumentManager.MdiActiveDocument
        Dim db As Database = doc.Database
        '
        Using tr As Transaction = db.TransactionManager.StartTransaction() 'Bat dau transaction
            Dim bt As BlockTable = DirectCast(tr.GetObject(db.BlockTableId, OpenMode.ForRead), BlockTable) 'Mo bang Block Table
            ' Model space is opened for write whichever layout is current, unlike Addline3 and
            ' Addline_hidden, which draw into the current space.
            Dim btr As BlockTableRecord = DirectCast(tr.GetObject(bt(BlockTableRecord.ModelSpace), OpenMode.ForWrite), BlockTableRecord)
            '
            'Tao doi tuong
            Dim acLine As New Line(New Point3d(X1 + X0, Y1 + Y0, 0), New Point3d((X2 + X0), (Y2 + Y0), 0))
            ' Stored endpoints are the inputs plus the X0,Y0 offset, so X1=2 with X0=100 gives
            ' 102, while the xdata values below are stored without any offset. No layer or
            ' linetype is set, so the database defaults apply.
            acLine.SetDatabaseDefaults()
            '
            AddRegAppTableRecord(XData_App01)
            ' Each name goes through AddRegAppTableRecord before its buffer is assigned, because
            ' the host rejects xdata naming an application that is not registered in the drawing.
            ' The Decimal input becomes a Double through CDbl, so digits beyond Double precision
            ' are rounded.
            Dim resultBuffer01 As New ResultBuffer(New TypedValue(CInt(DxfCode.ExtendedDataRegAppName), XData_App01), New TypedValue(CInt(DxfCode.ExtendedDataReal), CDbl(Lx)))
            ' Assigning XData replaces only the groups of the applications named in the buffer, so
            ' successive assignments accumulate: after the last one the line carries 22
            ' application groups with one real each. Two XData_App fields holding the same name
            ' would leave only the later value.
            acLine.XData = resultBuffer01
            '
            AddRegAppTableRecord(XData_App02)
            Dim resultBuffer02 As New ResultBuffer(New TypedValue(CInt(DxfCode.ExtendedDataRegAppName), XData_App02), New TypedValue(CInt(DxfCode.ExtendedDataReal), CDbl(Ly)))
            acLine.XData = resultBuffer02
            '
            AddRegAppTableRecord(XData_App1)
            Dim resultBuffer1 As New ResultBuffer(New TypedValue(CInt(DxfCode.ExtendedDataRegAppName), XData_App1), New TypedValue(CInt(DxfCode.ExtendedDataReal), CDbl(Xcc)))
            acLine.XData = resultBuffer1
            '
            AddRegAppTableRecord(XData_App2)
            Dim resultBuffer2 As New ResultBuffer(New TypedValue(CInt(DxfCode.ExtendedDataRegAppName), XData_App2), New TypedValue(CInt(DxfCode.ExtendedDataReal), CDbl(Ycc)))
            acLine.XData = resultBuffer2
            '
            AddRegAppTableRecord(XData_App3)
            Dim resultBuffer3 As New ResultBuffer(New TypedValue(CInt(DxfCode.ExtendedDataRegAppName), XData_App3), New TypedValue(CInt(DxfCode.ExtendedDataReal), CDbl(BTL)))
            acLine.XData = resultBuffer3
            '
            AddRegAppTableRecord(XData_App4)
            Dim resultBuffer4 As New ResultBuffer(New TypedValue(CInt(DxfCode.ExtendedDataRegAppName), XData_App4), New TypedValue(CInt(DxfCode.ExtendedDataReal), CDbl(HDM)))
            acLine.XData = resultBuffer4
            '
            AddRegAppTableRecord(XData_App5)
            Dim resultBuffer5 As New ResultBuffer(New TypedValue(CInt(DxfCode.ExtendedDataRegAppName), XData_App5), New TypedValue(CInt(DxfCode.ExtendedDataReal), CDbl(HCM)))
            acLine.XData = resultBuffer5
            '
            AddRegAppTableRecord(XData_App6)
            Dim resultBuffer6 As New ResultBuffer(New TypedValue(CInt(DxfCode.ExtendedDataRegAppName), XData_App6), New TypedValue(CInt(DxfCode.ExtendedDataReal), CDbl(Hcom)))
            acLine.XData = resultBuffer6
            '
            AddRegAppTableRecord(XData_App7)
            Dim resultBuffer7 As New ResultBuffer(New TypedValue(CInt(DxfCode.ExtendedDataRegAppName), XData_App7), New TypedValue(CInt(DxfCode.ExtendedDataReal), CDbl(Hg)))
            acLine.XData = resultBuffer7
            '
            AddRegAppTableRecord(XData_App8)
            Dim resultBuffer8 As New ResultBuffer(New TypedValue(CInt(DxfCode.ExtendedDataRegAppName), XData_App8), New TypedValue(CInt(DxfCode.ExtendedDataReal), CDbl(Xcot)))
            acLine.XData = resultBuffer8
            '
            AddRegAppTableRecord(XData_App9)
            Dim resultBuffer9 As New ResultBuffer(New TypedValue(CInt(DxfCode.ExtendedDataRegAppName), XData_App9), New TypedValue(CInt(DxfCode.ExtendedDataReal), CDbl(Ycot)))
            acLine.XData = resultBuffer9
            '
            AddRegAppTableRecord(XData_App10)
            Dim resultBuffer10 As New ResultBuffer(New TypedValue(CInt(DxfCode.ExtendedDataRegAppName), XData_App10), New TypedValue(CInt(DxfCode.ExtendedDataReal), CDbl(X1M)))
            acLine.XData = resultBuffer10
            '
            AddRegAppTableRecord(XData_App11)
            Dim resultBuffer11 As New ResultBuffer(New TypedValue(CInt(DxfCode.ExtendedDataRegAppName), XData_App11), New TypedValue(CInt(DxfCode.ExtendedDataReal), CDbl(Y1M)))
            acLine.XData = resultBuffer11
            '
            AddRegAppTableRecord(XData_App12)
            Dim resultBuffer12 As New ResultBuffer(New TypedValue(CInt(DxfCode.ExtendedDataRegAppName), XData_App12), New TypedValue(CInt(DxfCode.ExtendedDataReal), CDbl(FaX)))
            acLine.XData = resultBuffer12
            '
            AddRegAppTableRecord(XData_App13)
            Dim resultBuffer13 As New ResultBuffer(New TypedValue(CInt(DxfCode.ExtendedDataRegAppName), XData_App13), New TypedValue(CInt(DxfCode.ExtendedDataReal), CDbl(FaY)))
            acLine.XData = resultBuffer13
            '
            AddRegAppTableRecord(XData_App14)
            Dim resultBuffer14 As New ResultBuffer(New TypedValue(CInt(DxfCode.ExtendedDataRegAppName), XData_App14), New TypedValue(CInt(DxfCode.ExtendedDataReal), CDbl(A_Fa_X)))
            acLine.XData = resultBuffer14
            '
            AddRegAppTableRecord(XData_App15)
            Dim resultBuffer15 As New ResultBuffer(New TypedValue(CInt(DxfCode.ExtendedDataRegAppName), XData_App15), New TypedValue(CInt(DxfCode.ExtendedDataReal), CDbl(A_Fa_Y)))
            acLine.XData = resultBuffer15
            '
            AddRegAppTableRecord(XData_App16)
            Dim resultBuffer16 As New ResultBuffer(New TypedValue(CInt(DxfCode.ExtendedDataRegAppName), XData_App16), New TypedValue(CInt(DxfCode.ExtendedDataReal), CDbl(SL_FA_X_CC)))
            acLine.XData = resultBuffer16
            '
            AddRegAppTableRecord(XData_App17)
            Dim resultBuffer17 As New ResultBuffer(New TypedValue(CInt(DxfCode.ExtendedDataRegAppName), XData_App17), New TypedValue(CInt(DxfCode.ExtendedDataReal), CDbl(SL_FA_Y_CC)))
            acLine.XData = resultBuffer17
            '
            AddRegAppTableRecord(XData_App18)
            Dim resultBuffer18 As New ResultBuffer(New TypedValue(CInt(DxfCode.ExtendedDataRegAppName), XData_App18), New TypedValue(CInt(DxfCode.ExtendedDataReal), CDbl(FA_CC)))
            acLine.XData = resultBuffer18
            '
            AddRegAppTableRecord(XData_App19)
            Dim resultBuffer19 As New ResultBuffer(New TypedValue(CInt(DxfCode.ExtendedDataRegAppName), XData_App19), New TypedValue(CInt(DxfCode.ExtendedDataReal), CDbl(FA_DAI_CC)))
            acLine.XData = resultBuffer19
            '
            AddRegAppTableRecord(XData_App20)
            Dim resultBuffer20 As New ResultBuffer(New TypedValue(CInt(DxfCode.ExtendedDataRegAppName), XData_App20), New TypedValue(CInt(DxfCode.ExtendedDataReal), CDbl(A_FA_DAI_CC)))
            acLine.XData = resultBuffer20

            ' Nothing here is inside a Try block: an exception before Commit disposes the
            ' transaction uncommitted, so the line is not added, and the exception reaches the
            ' caller.
            btr.AppendEntity(acLine)
            tr.AddNewlyCreatedDBObject(acLine, True) 'Chấp nhận biến
            tr.Commit()
        End Using
    End Sub
    ''' <summary>
    ''' Draws a four-vertex lightweight polyline shifted by x0,y0, closed or open per KhepKin, on
    ''' layer lays, with optional xdata from rb; every failure is reported through a message box
    ''' instead of being thrown.
    ''' </summary>
    Public Sub AddPL4(ByVal x1 As Double, ByVal y1 As Double, ByVal x2 As Double, ByVal y2 As Double, ByVal x3 As Double, ByVal y3 As Double, ByVal x4 As Double, ByVal y4 As Double, ByVal lays As String, ByVal daypoly As Double, ByVal KhepKin As Boolean, ByVal x0 As Double, ByVal y0 As Double, Optional ByVal rb As ResultBuffer = Nothing)
        Try
            Dim doc As Document = Core.Application.DocumentManager.MdiActiveDocument
            Dim db As Database = doc.Database
            '
            Using tr As Transaction = db.TransactionManager.StartTransaction() 'Bat dau transaction
                Dim bt As BlockTable = DirectCast(tr.GetObject(db.BlockTableId, OpenMode.ForRead), BlockTable) 'Mo bang Block Table
                Dim btr As BlockTableRecord = DirectCast(tr.GetObject(bt(BlockTableRecord.ModelSpace), OpenMode.ForWrite), BlockTableRecord)
                Dim pls As New Polyline()
                pls.SetDatabaseDefaults()
                pls.AddVertexAt(0, New Point2d(x1 + x0, y1 + y0), 0, 0, 0)
                pls.AddVertexAt(1, New Point2d(x2 + x0, y2 + y0), 0, 0, 0)
                pls.AddVertexAt(2, New Point2d(x3 + x0, y3 + y0), 0, 0, 0)
                pls.AddVertexAt(3, New Point2d(x4 + x0, y4 + y0), 0, 0, 0)
                ' Only the segment that starts at vertex 3 gets the width daypoly; it runs from
                ' the fourth vertex back to the first and exists only when KhepKin closes the
                ' polyline, so on an open polyline daypoly has no visible effect. The other three
                ' segments keep zero width.
                pls.SetStartWidthAt(3, daypoly)
                pls.SetEndWidthAt(3, daypoly)

                ' Assigning a layer name that does not exist in the drawing raises an exception,
                ' which lands in the Catch below.
                pls.Layer = lays
                pls.Closed = KhepKin
                If rb IsNot Nothing Then
                    ' rb is attached as given; the application names it carries must already be
                    ' registered in the drawing, because nothing in this method registers them.
                    pls.XData = rb
                End If
                btr.AppendEntity(pls)
                tr.AddNewlyCreatedDBObject(pls, True) 'Chấp nhận biến
                tr.Commit()
            End Using
        Catch ex As System.Exception
            ' Every exception, whatever its cause, ends here with the same text; the transaction
            ' was disposed without Commit, so no polyline remains in the drawing.
            MsgBox("Chưa nhập đủ thông tin gõ lệnh SSETUP -> Chọn mặc định", MsgBoxStyle.Exclamation, "Err Pline")
        End Try
    End Sub
    ''' <summary>
    ''' Draws a line on layer lays with the Center linetype, loading it from acad.lin when the
    ''' drawing lacks it, and returns a copy of the line or Nothing when the linetype cannot be made
    ''' available.
    ''' </summary>
    Public Function Addline3(ByVal x1 As Double, ByVal y1 As Double, ByVal x2 As Double, ByVal y2 As Double, ByVal lays As String, ByVal Ltype As String, ByVal LtypeScale As Double, ByVal x0 As Double, ByVal y0 As Double) As Line
        Dim currentDb As Database = HostApplicationServices.WorkingDatabase
        Dim ltScale As Double = currentDb.Ltscale

        Dim doc As Document = Core.Application.DocumentManager.MdiActiveDocument
        Dim db As Database = doc.Database
        ' Stays Nothing unless a line is created below.
        Dim lineID As Line = Nothing
        ' Bắt đầu transaction
        Using tr As Transaction = db.TransactionManager.StartTransaction()
            ' Mở BlockTableRecord cho ModelSpace
            Dim btr As BlockTableRecord = DirectCast(tr.GetObject(db.CurrentSpaceId, OpenMode.ForWrite), BlockTableRecord)
            ' Lấy bảng Linetype
            Dim ltt As LinetypeTable = DirectCast(tr.GetObject(db.LinetypeTableId, OpenMode.ForRead), LinetypeTable)

            ' Kiểm tra nếu Linetype 'Center' đã tồn tại
            If Not ltt.Has("Center") Then
                ' Tải Linetype 'Center' nếu chưa tồn tại
                Try
                    ' A successful load adds the definition to the linetype table, so the Has
                    ' check further down, on the same table object, finds it; a missing file or
                    ' linetype name throws into the Catch.
                    db.LoadLineTypeFile("Center", "acad.lin")
                Catch ex As System.Exception
                    Core.Application.DocumentManager.MdiActiveDocument.Editor.WriteMessage("Không thể tải Linetype 'Center'. Hãy kiểm tra tệp 'acad.lin'." & vbCrLf)
                    ' Returning inside Using disposes the uncommitted transaction, so nothing is
                    ' added to the drawing.
                    Return Nothing
                End Try
            End If

            ' Nếu Linetype 'Center' đã tồn tại hoặc tải thành công
            If ltt.Has("Center") Then
                ' Tạo đối tượng Line
                Dim acLine As New Line(New Point3d(x1 + x0, y1 + y0, 0), New Point3d((x2 + x0), (y2 + y0), 0))
                acLine.SetDatabaseDefaults()

                ' Gán thuộc tính Layer và Linetype
                acLine.Layer = lays
                ' Symbol table names match without regard to case, so "Center" refers to the same
                ' record as the CENTER definition in acad.lin.
                acLine.Linetype = "Center"
                ' Dividing by the global LTSCALE makes the effective dash scale, entity scale
                ' times LTSCALE, equal LtypeScale: with LtypeScale 50 and LTSCALE 10 the entity
                ' gets 5 and its dashes show at 50.
                acLine.LinetypeScale = LtypeScale / ltScale

                ' Thêm Line vào BlockTableRecord và chỉ định Transaction
                btr.AppendEntity(acLine)
                ' The line goes into db.CurrentSpaceId, which is model space or the active
                ' layout's paper space, depending on what is current when the call runs.
                tr.AddNewlyCreatedDBObject(acLine, True) ' Chấp nhận Line

                ' Trả về Line đã clone
                lineID = CType(acLine.Clone(), Line)

                ' Commit Transaction để lưu các thay đổi
                tr.Commit()
            Else
                ' Nếu không thể tải Linetype
                Core.Application.DocumentManager.MdiActiveDocument.Editor.WriteMessage("Kiểu nét 'Center' không tồn tại và không thể tải." & vbCrLf)
                ' Reached only if the table still lacks Center after a load that did not throw;
                ' the transaction is dropped uncommitted.
                Return Nothing
            End If
        End Using
        ' The returned object is the copy made by Clone before Commit, not the entity stored in
        ' the drawing, so changing it does not alter the drawn line.
        Return lineID
    End Function
    '
    Public Function Addline_hidden(ByVal x1 As Double, ByVal y1 As Double, ByVal x2 As Double, ByVal y2 As Double, ByVal lays As String, ByVal Ltype As String, ByVal LtypeScale As Double, ByVal x0 As Double, ByVal y0 As Double) As Line
        ' Follows the same steps as Addline3 with the HIDDEN linetype: load from acad.lin if
        ' missing, divide the requested scale by LTSCALE, draw in the current space, and return a
        ' copy or Nothing.
        Dim currentDb As Database = HostApplicationServices.WorkingDatabase
        Dim ltScale As Double = currentDb.Ltscale
        Dim lineID As Line = Nothing
        Dim doc As Document = Core.Application.DocumentManager.MdiActiveDocument
        Dim db As Database = doc.Database
        ' Bắt đầu transaction
        Using tr As Transaction = db.TransactionManager.StartTransaction()
            ' Mở BlockTableRecord cho ModelSpace
            Dim btr As BlockTableRecord = DirectCast(tr.GetObject(db.CurrentSpaceId, OpenMode.ForWrite), BlockTableRecord)
            ' Lấy bảng Linetype
            Dim ltt As LinetypeTable = DirectCast(tr.GetObject(db.LinetypeTableId, OpenMode.ForRead), LinetypeTable)

            ' Kiểm tra nếu Linetype 'HIDDEN' đã tồn tại
            If Not ltt.Has("HIDDEN") Then
                ' Tải Linetype 'HIDDEN' nếu chưa tồn tại
                Try
                    db.LoadLineTypeFile("HIDDEN", "acad.lin")
                Catch ex As System.Exception
                    Core.Application.DocumentManager.MdiActiveDocument.Editor.WriteMessage("Không thể tải Linetype 'HIDDEN'. Hãy kiểm tra tệp 'acad.lin'." & vbCrLf)
                    ' A failed load returns Nothing without drawing, and the uncommitted
                    ' transaction is discarded.
                    Return Nothing
                End Try
            End If

            ' Nếu Linetype 'HIDDEN' đã tồn tại hoặc tải thành công
            If ltt.Has("HIDDEN") Then
                ' Tạo đối tượng Line
                Dim acLine As New Line(New Point3d(x1 + x0, y1 + y0, 0), New Point3d(x2 + x0, y2 + y0, 0))
                acLine.SetDatabaseDefaults()

                ' Gán thuộc tính Layer và Linetype
                acLine.Layer = lays
                acLine.Linetype = "HIDDEN"
                ' With LtypeScale 20 and LTSCALE 4 the entity scale becomes 5, giving an effective
                ' dash scale of 20.
                acLine.LinetypeScale = LtypeScale / ltScale

                ' Thêm Line vào BlockTableRecord và chỉ định Transaction
                btr.AppendEntity(acLine)
                tr.AddNewlyCreatedDBObject(acLine, True) ' Chấp nhận Line

                ' Trả về Line đã clone
                lineID = CType(acLine.Clone(), Line)

                ' Commit Transaction để lưu các thay đổi
                tr.Commit()
            Else
                ' Nếu không thể tải Linetype 'HIDDEN'
                Core.Application.DocumentManager.MdiActiveDocument.Editor.WriteMessage("Kiểu nét 'HIDDEN' không tồn tại và không thể tải." & vbCrLf)
                Return Nothing
            End If
        End Using
        Return lineID
    End Function
    ''' <summary>
    ''' Draws a closed six-vertex polyline on LayerPoly, fills it with the predefined pattern
    ''' TenVatLieuHacth on LayerHacth, and erases the boundary when XoaPoly is True; any exception
    ''' is swallowed and, with no Commit reached, leaves neither entity.
    ''' </summary>
    Public Sub Hacth6(ByVal x1 As Double, ByVal y1 As Double, ByVal x2 As Double, ByVal y2 As Double, ByVal x3 As Double, ByVal y3 As Double, ByVal x4 As Double, ByVal y4 As Double, ByVal x5 As Double, ByVal y5 As Double, ByVal x6 As Double, ByVal y6 As Double, ByVal LayerPoly As String, ByVal LayerHacth As String, ByVal TenVatLieuHacth As String, ByVal XoaPoly As Boolean, ByVal scale_hacth As Double, ByVal x0 As Double, ByVal y0 As Double)

        Try
            Dim doc As Document = Core.Application.DocumentManager.MdiActiveDocument
            Dim db As Database = doc.Database
            '
            Using tr As Transaction = db.TransactionManager.StartTransaction() 'Bat dau transaction
                Dim bt As BlockTable = DirectCast(tr.GetObject(db.BlockTableId, OpenMode.ForRead), BlockTable) 'Mo bang Block Table
                Dim btr As BlockTableRecord = DirectCast(tr.GetObject(bt(BlockTableRecord.ModelSpace), OpenMode.ForWrite), BlockTableRecord)
                Dim pls As New Polyline()
                pls.SetDatabaseDefaults()
                pls.AddVertexAt(0, New Point2d(x1 + x0, y1 + y0), 0, 0, 0)
                pls.AddVertexAt(1, New Point2d(x2 + x0, y2 + y0), 0, 0, 0)
                pls.AddVertexAt(2, New Point2d(x3 + x0, y3 + y0), 0, 0, 0)
                pls.AddVertexAt(3, New Point2d(x4 + x0, y4 + y0), 0, 0, 0)
                pls.AddVertexAt(4, New Point2d(x5 + x0, y5 + y0), 0, 0, 0)
                pls.AddVertexAt(5, New Point2d(x6 + x0, y6 + y0), 0, 0, 0)
                ' Zero width at the last vertex applies to the closing segment from the sixth
                ' vertex back to the first, which exists because Closed is set to True below.
                pls.SetStartWidthAt(5, 0)
                pls.SetEndWidthAt(5, 0)
                pls.Layer = LayerPoly
                pls.Closed = True
                btr.AppendEntity(pls)
                ' The polyline must be appended and added to the transaction before its ObjectId
                ' is collected below, since a new entity gets its id only when it joins the
                ' database.
                tr.AddNewlyCreatedDBObject(pls, True) 'Chấp nhận biến
                '
                '
                Dim collection As New ObjectIdCollection
                collection.Add(pls.ObjectId)
                ''Tạo hatch mới 
                Dim hatchs As New Autodesk.AutoCAD.DatabaseServices.Hatch
                ' The hatch is placed in the database before its pattern, associativity and loop
                ' are set, because an associative hatch has to be database-resident when its
                ' boundary loop is appended.
                btr.AppendEntity(hatchs)
                tr.AddNewlyCreatedDBObject(hatchs, True)    ''add bộ mới vào data
                hatchs.SetDatabaseDefaults()
                hatchs.SetHatchPattern(HatchPatternType.PreDefined, TenVatLieuHacth) ''Vật liệu hatch
                hatchs.PatternScale = scale_hacth ''tỉ lệ hatch
                ' Applying the same pattern again makes the PatternScale set just above take
                ' effect; setting the scale alone does not rebuild the pattern lines.
                hatchs.SetHatchPattern(hatchs.PatternType, hatchs.PatternName)
                Dim loop1 As HatchLoopTypes = HatchLoopTypes.Outermost
                hatchs.Associative = True
                ' The only loop is the outermost one, formed by the polyline through its id, so
                ' with Associative on, the hatch follows later edits to that polyline.
                hatchs.AppendLoop(loop1, collection)
                ' EvaluateHatch computes the fill from the appended loop, so it must come after
                ' AppendLoop.
                hatchs.EvaluateHatch(True)
                hatchs.Layer = LayerHacth
                doc.Editor.Regen()
                ' When XoaPoly is True the boundary is erased only after the hatch has been
                ' evaluated, so the fill stays in the drawing without its outline.
                pls.Erase(XoaPoly)
                '
                tr.Commit()
            End Using
        Catch ex As System.Exception
        End Try
    End Sub
End Module

' Writes entities into model space of the active AutoCAD drawing and asks the user for points.
' Most drawing helpers follow the same path: open a transaction, open the block table, open model
' space for write, build one entity (text, line, polyline, circle, aligned dimension or block
' reference), set its layer and style by fixed name, append it and commit. Each call is therefore
' a separate, self-contained change. The prompt helpers report cancellation through the shared
' flag SYS_GET_OUT_LT, and callers must check it right after each prompt because the returned
' point is then only a default. Sizes come from shared settings such as SYS_Draw_Scale_LT,
' SYS_Text_Height_LT and SYS_Ao2. Fixed names for layers, text styles, the dimension style and
' blocks must already exist in the drawing; Khoi_Tao_Moi_Truong_Do_Hoa_LT copies selected block
' definitions into it from a template drawing.
Imports Autodesk
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.EditorInput
Imports System.IO
Module molDraw_ORGLT
    ''' <summary>
    ''' Registers an application name in the drawing's RegApp table so extended data tagged with
    ''' that name can be attached; AutoCAD rejects XData whose 1001 group names an unregistered
    ''' application. It runs in its own transaction on the active document, which may be nested
    ''' inside a caller's open transaction, as the XData polyline helpers do.
    ''' </summary>
    Public Sub AddRegAppTableRecord(ByVal regAppName As String)
        Dim doc As Document = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
        Dim ed As Editor = doc.Editor
        Dim db As Database = doc.Database
        Dim tr As Transaction = doc.TransactionManager.StartTransaction

        Using tr
            ' The table is opened for read first and upgraded only when the name is missing, so a
            ' repeated call for an existing name writes nothing.
            Dim rat As RegAppTable = DirectCast(tr.GetObject(db.RegAppTableId, OpenMode.ForRead, False), RegAppTable)
            If Not rat.Has(regAppName) Then
                rat.UpgradeOpen()
                Dim ratr As New RegAppTableRecord
                ratr.Name = regAppName

                rat.Add(ratr)
                tr.AddNewlyCreatedDBObject(ratr, True)
                ' Commit happens only on the add path; when the name already exists the
                ' transaction is disposed uncommitted, which just ends a read-only look-up.
                tr.Commit()
            End If
        End Using

    End Sub

    ''' <summary>
    ''' The parameters are untyped, so both property assignments are resolved by late binding at run
    ''' time. The first attempt sets a member named TextStyle. If that member is missing on the
    ''' object or rejects the value, the exception is swallowed and the same ObjectId goes to
    ''' TextStyleID instead; late-bound names match without regard to case. Callers pass the
    ''' ObjectId returned by the TextStyleTable indexer, so the style name must exist in the
    ''' drawing.
    ''' </summary>
    Public Sub SET_TEXT_STYLE_LT(ByVal acText, ByVal TextTypeTable)
        '
        'Phiên bản đa ngôn ngữ
        '
        Try
            acText.TextStyle = TextTypeTable
        Catch exx As Exception
            acText.TextStyleID = TextTypeTable
        End Try
    End Sub

    ''' <summary>
    ''' Prompts once for a point, showing the given message on a new line. On Cancel it sets
    ''' SYS_GET_OUT_LT and returns without assigning a result, so the caller receives the default
    ''' Point3d (0,0,0) and must test the flag rather than the point. Any other status, errors
    ''' included, clears the flag and returns ppr.Value.
    ''' </summary>
    Public Function Get_Point_LT(ByVal tText As String) As Point3d
        Dim doc As Document = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
        Dim tPoint As Point3d
        '--------- Người dùng đưa một điểm Point -------
        Dim ppr As PromptPointResult
        Dim ppo As New PromptPointOptions("")
        ppo.Message = vbLf & tText
        ppr = doc.Editor.GetPoint(ppo)
        tPoint = ppr.Value
        If ppr.Status = PromptStatus.Cancel Then
            SYS_GET_OUT_LT = True
            Exit Function
        Else
            SYS_GET_OUT_LT = False
            Get_Point_LT = tPoint
        End If
    End Function

    ''' <summary>
    ''' Collects points one prompt at a time until the user presses Enter. AllowNone makes a bare
    ''' Enter return PromptStatus.None, which ends the loop. Items are boxed Point3d values in the
    ''' order picked. An immediate Enter yields an empty list with the flag cleared.
    ''' </summary>
    Public Function Get_Point_LT_Array(ByVal tText As String) As System.Collections.ArrayList
        Dim Array1 As New System.Collections.ArrayList
        Dim doc As Document = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
        Dim tPoint As Point3d
        '~~~~~~~~~~  Xử lý đầu vào  ~~~~~~~~~~~~~
        Dim ppr As PromptPointResult
        Dim ppo As New PromptPointOptions("")
        ppo.Message = vbLf & tText
        ppo.AllowNone = True
        ppr = doc.Editor.GetPoint(ppo)

        ' The loop condition tests only for None; every other status adds ppr.Value to the list,
        ' except Cancel.
        Do While (ppr.Status <> PromptStatus.None)

            tPoint = ppr.Value

            ' A Cancel part-way through still returns the points gathered before it, but with
            ' SYS_GET_OUT_LT set so callers can discard them. Example: pick A, pick B, press Esc
            ' gives the list {A, B} with the flag True.
            If ppr.Status = PromptStatus.Cancel Then
                SYS_GET_OUT_LT = True
                Return Array1
            End If
            Array1.Add(tPoint)
            ' The same options object is reused, so every further prompt shows the same message.
            ppr = doc.Editor.GetPoint(ppo)
        Loop
        SYS_GET_OUT_LT = False
        Return Array1
    End Function

    ''' <summary>
    ''' Same contract as Get_Point_LT, but UseBasePoint together with BasePoint makes the editor
    ''' draw a rubber-band line from BasePoint to the cursor while the user picks.
    ''' </summary>
    Public Function Get_Point_LT_with_RLine(ByVal BasePoint As Point3d, ByVal tText As String) As Point3d
        Dim doc As Document = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
        Dim tPoint As Point3d
        '--------- Người dùng đưa một điểm Point -------
        Dim ppr As PromptPointResult
        Dim ppo As New PromptPointOptions("")
        ppo.Message = vbLf & tText

        ppo.UseBasePoint = True
        ppo.BasePoint = BasePoint
        ppr = doc.Editor.GetPoint(ppo)
        tPoint = ppr.Value
        If ppr.Status = PromptStatus.Cancel Then
            SYS_GET_OUT_LT = True
            Exit Function
        Else
            SYS_GET_OUT_LT = False
            Get_Point_LT_with_RLine = tPoint
        End If
    End Function

    ''' <summary>
    ''' Fills both ByRef points with a window picked by the user. The first point comes from
    ''' Get_Point_LT. If that prompt is cancelled, the sub returns at once with tPoint2 untouched
    ''' and the flag already set.
    ''' </summary>
    Public Sub Get_Window_LT(ByRef tPoint1 As Point3d, ByRef tPoint2 As Point3d)
        '--------- Người dùng đưa một điểm  -------
        tPoint1 = Get_Point_LT("Điểm thứ 1: ")
        If SYS_GET_OUT_LT Then Exit Sub
        '--------- Hết một điểm  ------------------

        Dim doc As Document = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
        Dim ppr As PromptPointResult
        ' GetCorner anchored on tPoint1 shows a rubber-band rectangle, so the second pick is the
        ' opposite corner. The two points are not reordered, so either one may hold the smaller
        ' coordinates.
        Dim ppo As New PromptCornerOptions _
        ("" & vbLf & "Điểm thứ 2: ", tPoint1)
        ppr = doc.Editor.GetCorner(ppo)
        ' This assignment comes before the status check, so on Cancel tPoint2 holds whatever Value
        ' the cancelled result carries; only the flag tells the caller to ignore it.
        tPoint2 = ppr.Value
        If ppr.Status = PromptStatus.Cancel Then
            SYS_GET_OUT_LT = True
            Exit Sub
        Else
            SYS_GET_OUT_LT = False
        End If
    End Sub

    ''' <summary>
    ''' Draws one underlined, left-aligned text at (X, Y) in model space, using style S.BTEXT, layer
    ''' LA.TEXT and colour index 4. Height is the big text height times the drawing scale; for
    ''' example, a big height of 5 with scale 50 gives text 250 units tall. Unlike the line helpers,
    ''' no document lock is taken, so the caller's context must already permit writing to the
    ''' drawing.
    ''' </summary>
    Public Sub Add_Text_L_BIGText(ByVal X As Decimal, ByVal Y As Decimal, ByVal tText As String)
        Dim doc As Document = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
        Dim db As Database = doc.Database

        Using tr As Transaction = db.TransactionManager.StartTransaction
            Dim bt As BlockTable = tr.GetObject(db.BlockTableId, _
                                                OpenMode.ForRead)
            Dim btr As BlockTableRecord = _
                    tr.GetObject(bt(BlockTableRecord.ModelSpace), _
                    OpenMode.ForWrite)
            Dim acTextObj As New DBText
            Dim TextTypeTable As TextStyleTable = tr.GetObject(db.TextStyleTableId, OpenMode.ForRead)

            acTextObj.SetDatabaseDefaults()
            acTextObj.Position = New Point3d(X, Y, 0)
            ' The TextStyleTable indexer looks the style up by name and throws if S.BTEXT is not
            ' defined, in which case the uncommitted transaction is discarded.
            SET_TEXT_STYLE_LT(acTextObj, TextTypeTable("S.BTEXT"))
            acTextObj.Height = SYS_Text_Height_LT_BIG * SYS_Draw_Scale_LT
            ' %%u is the AutoCAD control code that turns on underlining for the text that follows
            ' it.
            acTextObj.TextString = "%%u" & tText
            ' 0.75 narrows each character to three quarters of its normal width; every text helper
            ' in this module uses the same factor.
            acTextObj.WidthFactor = 0.75
            acTextObj.Layer = "LA.TEXT"        'LA.TEXT
            acTextObj.ColorIndex = 4

            btr.AppendEntity(acTextObj)
            tr.AddNewlyCreatedDBObject(acTextObj, True)
            tr.Commit()
        End Using
    End Sub

    ''' <summary>
    ''' Gives the same output as Add_Text_L_BIGText, but the text is centred horizontally on (X, Y).
    ''' </summary>
    Public Sub Add_Text_M_BIGText_LT(ByVal X As Decimal, ByVal Y As Decimal, ByVal tText As String)
        Dim doc As Document = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
        Dim db As Database = doc.Database

        Using tr As Transaction = db.TransactionManager.StartTransaction
            Dim bt As BlockTable = tr.GetObject(db.BlockTableId, _
                                                OpenMode.ForRead)
            Dim btr As BlockTableRecord = _
                    tr.GetObject(bt(BlockTableRecord.ModelSpace), _
                    OpenMode.ForWrite)
            Dim acTextObj As New DBText
            Dim TextTypeTable As TextStyleTable = tr.GetObject(db.TextStyleTableId, OpenMode.ForRead)

            acTextObj.SetDatabaseDefaults()
            ' With a horizontal mode other than left, AutoCAD places the text by AlignmentPoint
            ' and works out Position itself. That is why Position is not set here, as it is in the
            ' left-aligned helper.
            acTextObj.HorizontalMode = TextHorizontalMode.TextCenter
            acTextObj.AlignmentPoint = New Point3d(X, Y, 0)
            SET_TEXT_STYLE_LT(acTextObj, TextTypeTable("S.BTEXT"))
            acTextObj.Height = SYS_Text_Height_LT_BIG * SYS_Draw_Scale_LT
            acTextObj.TextString = "%%u" & tText
            acTextObj.WidthFactor = 0.75
            acTextObj.Layer = "LA.TEXT"        'LA.TEXT
            acTextObj.ColorIndex = 4

            btr.AppendEntity(acTextObj)
            tr.AddNewlyCreatedDBObject(acTextObj, True)
            tr.Commit()
        End Using
    End Sub

    ''' <summary>
    ''' Adds a single line from (X1, Y1) to (X2, Y2) at elevation 0 on layer tLayer, which must
    ''' already exist. Coincident endpoints are rejected before any document access, so no
    ''' zero-length line is created.
    ''' </summary>
    Public Sub Add_Line_LT(ByVal X1 As Double, ByVal Y1 As Double, ByVal X2 As Double, ByVal Y2 As Double, ByVal tLayer As String)
        If X1 = X2 And Y1 = Y2 Then Exit Sub
        Dim doc As Document = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
        Dim db As Database = doc.Database

        ' The document lock is held for the whole transaction, which lets the call work from
        ' contexts such as modeless dialogs, where the active document is not locked
        ' automatically.
        Using doc.LockDocument
            Using tr As Transaction = db.TransactionManager.StartTransaction
                Dim bt As BlockTable = tr.GetObject(db.BlockTableId, _
                                                    OpenMode.ForRead)
                Dim btr As BlockTableRecord = _
                        tr.GetObject(bt(BlockTableRecord.ModelSpace), _
                        OpenMode.ForWrite)

                Dim acLineObj As New Line(New Point3d(X1, Y1, 0), _
                                         New Point3d(X2, Y2, 0))
                ' SetDatabaseDefaults runs before Layer is set, so the explicit layer overrides
                ' the current-layer default instead of being overwritten by it.
                acLineObj.SetDatabaseDefaults()
                acLineObj.Layer = tLayer
                btr.AppendEntity(acLineObj)
                tr.AddNewlyCreatedDBObject(acLineObj, True)
                tr.Commit()
            End Using
        End Using
    End Sub

    ''' <summary>
    ''' Same as Add_Line_LT, but also fixes the colour to the AutoCAD Color Index value Color_ID
    ''' instead of taking the database default.
    ''' </summary>
    Public Sub Add_Line_LT_with_Layer_Color(ByVal X1 As Double, ByVal Y1 As Double, ByVal X2 As Double, ByVal Y2 As Double, ByVal tLayer As String, ByVal Color_ID As Integer)
        If X1 = X2 And Y1 = Y2 Then Exit Sub
        Dim doc As Document = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
        Dim db As Database = doc.Database

        Using doc.LockDocument
            Using tr As Transaction = db.TransactionManager.StartTransaction
                Dim bt As BlockTable = tr.GetObject(db.BlockTableId, _
                                                    OpenMode.ForRead)
                Dim btr As BlockTableRecord = _
                        tr.GetObject(bt(BlockTableRecord.ModelSpace), _
                        OpenMode.ForWrite)

                Dim acLineObj As New Line(New Point3d(X1, Y1, 0), _
                                         New Point3d(X2, Y2, 0))
                acLineObj.SetDatabaseDefaults()
                acLineObj.Layer = tLayer
                acLineObj.ColorIndex = Color_ID
                btr.AppendEntity(acLineObj)
                tr.AddNewlyCreatedDBObject(acLineObj, True)
                tr.Commit()
            End Using
        End Using
    End Sub


    ''' <summary>
    ''' Builds one lightweight polyline whose vertices are the list items in order, each with zero
    ''' bulge and zero start and end width. Every item must be a boxed Point2d; any other type makes
    ''' CType throw InvalidCastException, and nothing is committed. An empty list returns before the
    ''' document is locked. The polyline is left open, so a closed outline needs its first point
    ''' repeated at the end, as Add_Rectangule_LT does.
    ''' </summary>
    Public Sub Add_PLine_LT(ByVal pArray As System.Collections.ArrayList, ByVal tLayer As String)
        Dim doc As Document = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
        Dim db As Database = doc.Database
        If pArray.Count = 0 Then Exit Sub
        Using doc.LockDocument
            Using tr As Transaction = db.TransactionManager.StartTransaction
                Dim bt As BlockTable = tr.GetObject(db.BlockTableId, _
                                                    OpenMode.ForRead)
                Dim btr As BlockTableRecord = _
                        tr.GetObject(bt(BlockTableRecord.ModelSpace), _
                        OpenMode.ForWrite)

                Dim acPolyline As New Polyline
                acPolyline.SetDatabaseDefaults()
                For i As Integer = 0 To pArray.Count - 1
                    Dim pline As Point2d = CType(pArray(i), Point2d)
                    ' Passing i as the index appends each vertex after the previous one, because
                    ' the polyline grows by one vertex per pass.
                    acPolyline.AddVertexAt(i, pline, 0, 0, 0)
                Next
                acPolyline.Layer = tLayer
                btr.AppendEntity(acPolyline)
                tr.AddNewlyCreatedDBObject(acPolyline, True)
                tr.Commit()
            End Using
        End Using
    End Sub

    ''' <summary>
    ''' Like Add_PLine_LT, but also sets a colour, a constant width and one string of extended data
    ''' under the application name held in SYS_XData_App_LT. The colour index is the result of
    ''' Return_Width_Index_LT applied to SYS_Work_Log_LT.Kichthuoc_B, and the width comes from
    ''' SYS_Work_Log_LT.Config_PLWidth. XData_String is stored as a single 1000 group, so other code
    ''' can read it back from the entity.
    ''' </summary>
    Public Sub Add_PLine_LT_with_XData(ByVal pArray As System.Collections.ArrayList, ByVal tLayer As String, ByVal XData_String As String)
        Dim doc As Document = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
        Dim db As Database = doc.Database
        If pArray.Count = 0 Then Exit Sub
        Using doc.LockDocument
            Using tr As Transaction = db.TransactionManager.StartTransaction
                Dim bt As BlockTable = tr.GetObject(db.BlockTableId, _
                                                    OpenMode.ForRead)
                Dim btr As BlockTableRecord = _
                        tr.GetObject(bt(BlockTableRecord.ModelSpace), _
                        OpenMode.ForWrite)

                Dim acPolyline As New Polyline
                acPolyline.SetDatabaseDefaults()
                For i As Integer = 0 To pArray.Count - 1
                    Dim pline As Point2d = CType(pArray(i), Point2d)
                    acPolyline.AddVertexAt(i, pline, 0, 0, 0)
                Next
                acPolyline.Layer = tLayer
                acPolyline.ColorIndex = Return_Width_Index_LT(SYS_Work_Log_LT.Kichthuoc_B)
                acPolyline.ConstantWidth = SYS_Work_Log_LT.Config_PLWidth
                ' The application name must be registered before the XData is assigned.
                ' AddRegAppTableRecord does this in a second transaction on the same database
                ' while this one is still open.
                AddRegAppTableRecord(SYS_XData_App_LT)
                ' XData layout: group 1001 carries the registered application name and must come
                ' first, then group 1000 carries the text value.
                Dim Xd() As TypedValue = _
                        {New TypedValue(1001, SYS_XData_App_LT), _
                         New TypedValue(1000, XData_String)}
                Dim xdata As New ResultBuffer(Xd)
                ' The buffer is attached to the in-memory polyline before it is appended, and it
                ' is saved with the entity when the transaction commits.
                acPolyline.XData = xdata


                btr.AppendEntity(acPolyline)
                tr.AddNewlyCreatedDBObject(acPolyline, True)
                tr.Commit()
            End Using

        End Using
    End Sub

    ''' <summary>
    ''' Same as Add_PLine_LT_with_XData, except that colour index 6, constant width 50 and
    ''' application name APPXDATA are fixed instead of read from shared settings.
    ''' </summary>
    Public Sub Add_PLine_LT_with_XData1(ByVal pArray As System.Collections.ArrayList, ByVal tLayer As String, ByVal XData_String As String)
        Dim doc As Document = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
        Dim db As Database = doc.Database
        If pArray.Count = 0 Then Exit Sub
        Using doc.LockDocument
            Using tr As Transaction = db.TransactionManager.StartTransaction
                Dim bt As BlockTable = tr.GetObject(db.BlockTableId, _
                                                    OpenMode.ForRead)
                Dim btr As BlockTableRecord = _
                        tr.GetObject(bt(BlockTableRecord.ModelSpace), _
                        OpenMode.ForWrite)

                Dim acPolyline As New Polyline
                acPolyline.SetDatabaseDefaults()
                For i As Integer = 0 To pArray.Count - 1
                    Dim pline As Point2d = CType(pArray(i), Point2d)
                    acPolyline.AddVertexAt(i, pline, 0, 0, 0)
                Next
                acPolyline.Layer = tLayer
                acPolyline.ColorIndex = 6
                acPolyline.ConstantWidth = 50
                AddRegAppTableRecord("APPXDATA")
                Dim Xd() As TypedValue = _
                        {New TypedValue(1001, "APPXDATA"), _
                         New TypedValue(1000, XData_String)}
                Dim xdata As New ResultBuffer(Xd)
                acPolyline.XData = xdata


                btr.AppendEntity(acPolyline)
                tr.AddNewlyCreatedDBObject(acPolyline, True)
                tr.Commit()
            End Using

        End Using
    End Sub

    ''' <summary>
    ''' Places left-aligned text at (X, Y) with a height, style name and layer supplied by the
    ''' caller. TextStyle is looked up by name in the style table and must exist, or the indexer
    ''' throws before anything is appended.
    ''' </summary>
    Public Sub Add_Text_Left_with_Height_Style_Layer_LT(ByVal X As Double, ByVal Y As Double, ByVal tText As String, ByVal tHeight As Double, ByVal TextStyle As String, ByVal tLayer As String)
        Dim doc As Document = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
        Dim db As Database = doc.Database

        Using doc.LockDocument
            Using tr As Transaction = db.TransactionManager.StartTransaction
                Dim bt As BlockTable = tr.GetObject(db.BlockTableId, _
                                                    OpenMode.ForRead)
                Dim btr As BlockTableRecord = _
                        tr.GetObject(bt(BlockTableRecord.ModelSpace), _
                        OpenMode.ForWrite)
                Dim acTextObj As New DBText
                Dim TextTypeTable As TextStyleTable = tr.GetObject(db.TextStyleTableId, OpenMode.ForRead)

                acTextObj.SetDatabaseDefaults()
                acTextObj.Position = New Point3d(X, Y, 0)
                SET_TEXT_STYLE_LT(acTextObj, TextTypeTable(TextStyle))
                acTextObj.Height = tHeight
                acTextObj.TextString = tText
                acTextObj.WidthFactor = 0.75
                acTextObj.Layer = tLayer

                btr.AppendEntity(acTextObj)
                tr.AddNewlyCreatedDBObject(acTextObj, True)
                tr.Commit()
            End Using
        End Using
    End Sub

    ''' <summary>
    ''' Places text centred on its baseline at (X, Y), using style S.STEXT on layer LA.TEXT. The
    ''' height is supplied by the caller instead of being derived from the scale settings.
    ''' </summary>
    Public Sub Add_Text_THEP(ByVal X As Double, ByVal Y As Double, ByVal tText As String, ByVal tHeight As Double)
        Dim doc As Document = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
        Dim db As Database = doc.Database

        Using doc.LockDocument
            Using tr As Transaction = db.TransactionManager.StartTransaction
                Dim bt As BlockTable = tr.GetObject(db.BlockTableId, _
                                                    OpenMode.ForRead)
                Dim btr As BlockTableRecord = _
                        tr.GetObject(bt(BlockTableRecord.ModelSpace), _
                        OpenMode.ForWrite)

                Dim acTextObj As New DBText
                Dim TextTypeTable As TextStyleTable = tr.GetObject(db.TextStyleTableId, OpenMode.ForRead)

                acTextObj.SetDatabaseDefaults()
                acTextObj.HorizontalMode = TextHorizontalMode.TextCenter
                acTextObj.AlignmentPoint = New Point3d(X, Y, 0)
                SET_TEXT_STYLE_LT(acTextObj, TextTypeTable("S.STEXT"))
                acTextObj.Height = tHeight
                acTextObj.TextString = tText
                acTextObj.WidthFactor = 0.75
                acTextObj.Layer = "LA.TEXT"

                btr.AppendEntity(acTextObj)
                tr.AddNewlyCreatedDBObject(acTextObj, True)
                tr.Commit()
            End Using
        End Using
    End Sub


    ''' <summary>
    ''' Centres the text both ways on (X, Y). TextVerticalMid puts the middle of the text height,
    ''' not the baseline, at the alignment point, so passing the same centre as Add_Circle_SOTHEP
    ''' puts the text in the middle of that circle.
    ''' </summary>
    Public Sub Add_Text_SOTHEP(ByVal X As Double, ByVal Y As Double, ByVal tText As String, ByVal tHeight As Double)
        Dim doc As Document = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
        Dim db As Database = doc.Database

        Using doc.LockDocument
            Using tr As Transaction = db.TransactionManager.StartTransaction
                Dim bt As BlockTable = tr.GetObject(db.BlockTableId, _
                                                    OpenMode.ForRead)
                Dim btr As BlockTableRecord = _
                        tr.GetObject(bt(BlockTableRecord.ModelSpace), _
                        OpenMode.ForWrite)

                Dim acTextObj As New DBText
                Dim TextTypeTable As TextStyleTable = tr.GetObject(db.TextStyleTableId, OpenMode.ForRead)

                acTextObj.SetDatabaseDefaults()
                acTextObj.VerticalMode = TextVerticalMode.TextVerticalMid
                acTextObj.HorizontalMode = TextHorizontalMode.TextCenter
                acTextObj.AlignmentPoint = New Point3d(X, Y, 0)
                SET_TEXT_STYLE_LT(acTextObj, TextTypeTable("S.STEXT"))
                acTextObj.Height = tHeight
                acTextObj.TextString = tText
                acTextObj.WidthFactor = 0.75
                acTextObj.Layer = "LA.TEXT"

                btr.AppendEntity(acTextObj)
                tr.AddNewlyCreatedDBObject(acTextObj, True)
                tr.Commit()
            End Using
        End Using
    End Sub

    ''' <summary>
    ''' Draws a circle of radius R centred at (X, Y) on layer LA.TEXT with colour index 252; R is
    ''' used exactly as given.
    ''' </summary>
    Public Sub Add_Circle_SOTHEP(ByVal X As Double, ByVal Y As Double, ByVal R As Double)
        Dim doc As Document = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
        Dim db As Database = doc.Database

        Using doc.LockDocument
            Using tr As Transaction = db.TransactionManager.StartTransaction
                Dim bt As BlockTable = tr.GetObject(db.BlockTableId, _
                                                    OpenMode.ForRead)
                Dim btr As BlockTableRecord = _
                        tr.GetObject(bt(BlockTableRecord.ModelSpace), _
                        OpenMode.ForWrite)
                Dim Circle As New Circle

                Circle.SetDatabaseDefaults()
                Circle.Center = New Point3d(X, Y, 0)
                Circle.Radius = R

                Circle.Layer = "LA.TEXT"
                Circle.ColorIndex = 252


                btr.AppendEntity(Circle)
                tr.AddNewlyCreatedDBObject(Circle, True)
                tr.Commit()
            End Using
        End Using

    End Sub

    ''' <summary>
    ''' Draws a horizontal dimension between X1 and X2, measured along the line Y. The parameters
    ''' are untyped, so the comparison and Y + DY are evaluated by late binding, and the values are
    ''' converted to Double when the points are built. Equal X values return before any document
    ''' access.
    ''' </summary>
    Public Sub Add_DimX_LT(ByVal X1, ByVal X2, ByVal Y, ByVal DY)
        Dim doc As Document = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
        Dim db As Database = doc.Database
        If X1 = X2 Then Exit Sub
        Using doc.LockDocument
            Using tr As Transaction = db.TransactionManager.StartTransaction
                Dim bt As BlockTable = tr.GetObject(db.BlockTableId, _
                                                    OpenMode.ForRead)
                Dim btr As BlockTableRecord = _
                        tr.GetObject(bt(BlockTableRecord.ModelSpace), _
                        OpenMode.ForWrite)


                Dim dt As DimStyleTable = tr.GetObject(db.DimStyleTableId, OpenMode.ForRead)

                Dim acAlign As New AlignedDimension()
                acAlign.SetDatabaseDefaults()
                acAlign.XLine1Point = New Point3d(X1, Y, 0)
                acAlign.XLine2Point = New Point3d(X2, Y, 0)
                ' The dimension line sits DY above the measured points, or below them when DY is
                ' negative. Example: X1=0, X2=3000, Y=0, DY=-500 measures 3000, with the dimension
                ' line at Y=-500. Only the Y of this point matters, because both extension points
                ' share the same Y.
                acAlign.DimLinePoint = New Point3d(X2, Y + DY, 0)
                ' The style named by SYS_DIM_STYLE_LT must exist; otherwise the DimStyleTable
                ' lookup throws and the transaction is discarded.
                acAlign.DimensionStyle = dt.Item(SYS_DIM_STYLE_LT)
                acAlign.Layer = "LA.DIM"

                btr.AppendEntity(acAlign)
                tr.AddNewlyCreatedDBObject(acAlign, True)
                tr.Commit()
            End Using
        End Using
    End Sub

    ''' <summary>
    ''' Vertical counterpart of Add_DimX_LT: measures from Y1 to Y2 along the line X and places the
    ''' dimension line DX to the side, to the right for positive DX and to the left for negative.
    ''' Equal Y values are skipped.
    ''' </summary>
    Public Sub Add_DimY_LT(ByVal X, ByVal Y1, ByVal Y2, ByVal DX)
        Dim doc As Document = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
        Dim db As Database = doc.Database
        If Y1 = Y2 Then Exit Sub
        Using doc.LockDocument
            Using tr As Transaction = db.TransactionManager.StartTransaction
                Dim bt As BlockTable = tr.GetObject(db.BlockTableId, _
                                                    OpenMode.ForRead)
                Dim btr As BlockTableRecord = _
                        tr.GetObject(bt(BlockTableRecord.ModelSpace), _
                        OpenMode.ForWrite)


                Dim dt As DimStyleTable = tr.GetObject(db.DimStyleTableId, OpenMode.ForRead)

                Dim acAlign As New AlignedDimension()
                acAlign.SetDatabaseDefaults()
                acAlign.XLine1Point = New Point3d(X, Y1, 0)
                acAlign.XLine2Point = New Point3d(X, Y2, 0)
                acAlign.DimLinePoint = New Point3d(X + DX, Y1, 0)
                acAlign.DimensionStyle = dt.Item(SYS_DIM_STYLE_LT)
                acAlign.Layer = "LA.DIM"

                btr.AppendEntity(acAlign)
                tr.AddNewlyCreatedDBObject(acAlign, True)
                tr.Commit()
            End Using
        End Using
    End Sub

    ''' <summary>
    ''' Draws a general aligned dimension from (X1, Y1) to (X2, Y2), with the dimension line passing
    ''' through (X3, Y3). Unlike the X and Y helpers, coincident points are not filtered out here.
    ''' The measured value is the true distance between the two points; for example, (0,0) to
    ''' (300,400) gives 500.
    ''' </summary>
    Public Sub Add_Dim_XY(ByVal X1, ByVal Y1, ByVal X2, ByVal Y2, ByVal X3, ByVal Y3)
        Dim doc As Document = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
        Dim db As Database = doc.Database

        Using doc.LockDocument
            Using tr As Transaction = db.TransactionManager.StartTransaction
                Dim bt As BlockTable = tr.GetObject(db.BlockTableId, _
                                                    OpenMode.ForRead)
                Dim btr As BlockTableRecord = _
                        tr.GetObject(bt(BlockTableRecord.ModelSpace), _
                        OpenMode.ForWrite)


                Dim dt As DimStyleTable = tr.GetObject(db.DimStyleTableId, OpenMode.ForRead)

                Dim acAlign As New AlignedDimension()
                acAlign.SetDatabaseDefaults()
                acAlign.XLine1Point = New Point3d(X1, Y1, 0)
                acAlign.XLine2Point = New Point3d(X2, Y2, 0)
                acAlign.DimLinePoint = New Point3d(X3, Y3, 0)
                acAlign.DimensionStyle = dt.Item(SYS_DIM_STYLE_LT)
                acAlign.Layer = "LA.DIM"


                btr.AppendEntity(acAlign)
                tr.AddNewlyCreatedDBObject(acAlign, True)
                tr.Commit()
            End Using
        End Using
    End Sub

    ''' <summary>
    ''' Inserts one reference to the block definition BLOCK.TC at (X, Y) on layer LA.TC, with the
    ''' constructor's default scale of 1 and rotation of 0. The block must already be defined in the
    ''' drawing's block table, or the indexer throws. No document lock is taken.
    ''' </summary>
    Public Sub Add_SNode_LT(ByVal X As Decimal, ByVal Y As Decimal)
        Dim doc As Document = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
        Dim db As Database = doc.Database

        Using tr As Transaction = db.TransactionManager.StartTransaction
            Dim bt As BlockTable = tr.GetObject(db.BlockTableId, _
                                                OpenMode.ForRead)
            Dim btr As BlockTableRecord = _
                    tr.GetObject(bt(BlockTableRecord.ModelSpace), _
                    OpenMode.ForWrite)

            'Tạo Dim khối tham chiếu theo ObjectId của khối
            Dim btReferenceId As ObjectId = bt("BLOCK.TC")
            Dim br As New BlockReference _
              (New Point3d(X, Y, 0), btReferenceId)
            br.Layer = "LA.TC"

            btr.AppendEntity(br)
            tr.AddNewlyCreatedDBObject(br, True)
            tr.Commit()
        End Using
    End Sub
    ''' <summary>
    ''' Draws a short 45-degree tick centred on (X, Y) on layer LA.KHAC in colour index 3. Each end
    ''' is offset by 0.2 × SYS_Text_Height_LT × SYS_Draw_Scale_LT in both X and Y. With a text
    ''' height of 2.5 and scale 100 the offset is 50, giving a line from (X−50, Y−50) to (X+50,
    ''' Y+50), about 141 units long. A zero offset produces coincident endpoints, which
    ''' Add_Line_LT_with_Layer_Color skips.
    ''' </summary>
    Public Sub Add_Stick_LT(ByVal X As Decimal, ByVal Y As Decimal)
        Add_Line_LT_with_Layer_Color(CDbl(X) - 0.2 * SYS_Text_Height_LT * SYS_Draw_Scale_LT, CDbl(Y) - 0.2 * SYS_Text_Height_LT * SYS_Draw_Scale_LT, CDbl(X) + 0.2 * SYS_Text_Height_LT * SYS_Draw_Scale_LT, CDbl(Y) + 0.2 * SYS_Text_Height_LT * SYS_Draw_Scale_LT, "LA.KHAC", 3)
    End Sub

    ''' <summary>
    ''' Outlines an axis-aligned rectangle with lower-left corner (X1, Y1), width W and height H by
    ''' passing five points to Add_PLine_LT. The fifth point repeats the first so the open polyline
    ''' draws the closing side. Example: X1=0, Y1=0, W=200, H=300 gives (0,0), (200,0), (200,300),
    ''' (0,300), (0,0). A negative W or H flips the rectangle to the left or downward.
    ''' </summary>
    Public Sub Add_Rectangule_LT(ByVal X1 As Decimal, ByVal Y1 As Decimal, ByVal W As Decimal, ByVal H As Decimal, ByVal tLayer As String)
        Dim Array1 As New System.Collections.ArrayList
        Dim tPoint As Point2d
        ' The points are built as Point2d because Add_PLine_LT casts every list item to Point2d.
        tPoint = New Point2d(CDbl(X1), CDbl(Y1))
        Array1.Add(tPoint)
        tPoint = New Point2d(CDbl(X1 + W), CDbl(Y1))
        Array1.Add(tPoint)
        tPoint = New Point2d(CDbl(X1 + W), CDbl(Y1 + H))
        Array1.Add(tPoint)
        tPoint = New Point2d(CDbl(X1), CDbl(Y1 + H))
        Array1.Add(tPoint)
        tPoint = New Point2d(CDbl(X1), CDbl(Y1))
        Array1.Add(tPoint)
        Add_PLine_LT(Array1, tLayer)
    End Sub

    ''' <summary>
    ''' Places right-aligned text ending at (X, Y) with style S.STEXT on LA.TEXT. The height is
    ''' SYS_Draw_Scale_LT × SYS_Text_Height_LT, the same small height used by the other SMText
    ''' helpers and by Add_Text_ST.
    ''' </summary>
    Public Sub Add_Text_R_SMText_LT(ByVal X As Decimal, ByVal Y As Decimal, ByVal tText As String)
        Dim doc As Document = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
        Dim db As Database = doc.Database

        Using tr As Transaction = db.TransactionManager.StartTransaction
            Dim bt As BlockTable = tr.GetObject(db.BlockTableId, _
                                                OpenMode.ForRead)
            Dim btr As BlockTableRecord = _
                    tr.GetObject(bt(BlockTableRecord.ModelSpace), _
                    OpenMode.ForWrite)
            Dim acTextObj As New DBText
            Dim TextTypeTable As TextStyleTable = tr.GetObject(db.TextStyleTableId, OpenMode.ForRead)

            acTextObj.SetDatabaseDefaults()
            acTextObj.HorizontalMode = TextHorizontalMode.TextRight
            acTextObj.AlignmentPoint = New Point3d(X, Y, 0)
            SET_TEXT_STYLE_LT(acTextObj, TextTypeTable("S.STEXT"))
            acTextObj.Height = SYS_Draw_Scale_LT * SYS_Text_Height_LT
            acTextObj.TextString = tText
            acTextObj.WidthFactor = 0.75
            acTextObj.Layer = "LA.TEXT"        'LA.TEXT

            btr.AppendEntity(acTextObj)
            tr.AddNewlyCreatedDBObject(acTextObj, True)
            tr.Commit()
        End Using
    End Sub

    ''' <summary>
    ''' Centred variant of the small text helpers: AlignmentPoint marks the middle of the baseline.
    ''' </summary>
    Public Sub Add_Text_M_SMText_LT(ByVal X As Decimal, ByVal Y As Decimal, ByVal tText As String)
        Dim doc As Document = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
        Dim db As Database = doc.Database

        Using tr As Transaction = db.TransactionManager.StartTransaction
            Dim bt As BlockTable = tr.GetObject(db.BlockTableId, _
                                                OpenMode.ForRead)
            Dim btr As BlockTableRecord = _
                    tr.GetObject(bt(BlockTableRecord.ModelSpace), _
                    OpenMode.ForWrite)
            Dim acTextObj As New DBText
            Dim TextTypeTable As TextStyleTable = tr.GetObject(db.TextStyleTableId, OpenMode.ForRead)

            acTextObj.SetDatabaseDefaults()
            acTextObj.HorizontalMode = TextHorizontalMode.TextCenter
            acTextObj.AlignmentPoint = New Point3d(X, Y, 0)
            SET_TEXT_STYLE_LT(acTextObj, TextTypeTable("S.STEXT"))
            acTextObj.Height = SYS_Draw_Scale_LT * SYS_Text_Height_LT
            acTextObj.TextString = tText
            acTextObj.WidthFactor = 0.75
            acTextObj.Layer = "LA.TEXT"        'LA.TEXT

            btr.AppendEntity(acTextObj)
            tr.AddNewlyCreatedDBObject(acTextObj, True)
            tr.Commit()
        End Using
    End Sub

    ''' <summary>
    ''' Places centred small text with an explicit height and rotation instead of the scale-derived
    ''' height. DBText.Rotation is measured in radians, so Rote must be an angle in radians; for
    ''' text running upward, pass about 1.5708, not 90.
    ''' </summary>
    Public Sub Add_Text_M_SMText_LT_with_Height_Rotation(ByVal X As Decimal, ByVal Y As Decimal, ByVal tText As String, ByVal Text_H As Decimal, ByVal Rote As Decimal)
        Dim doc As Document = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
        Dim db As Database = doc.Database

        Using tr As Transaction = db.TransactionManager.StartTransaction
            Dim bt As BlockTable = tr.GetObject(db.BlockTableId, _
                                                OpenMode.ForRead)
            Dim btr As BlockTableRecord = _
                    tr.GetObject(bt(BlockTableRecord.ModelSpace), _
                    OpenMode.ForWrite)
            Dim acTextObj As New DBText
            Dim TextTypeTable As TextStyleTable = tr.GetObject(db.TextStyleTableId, OpenMode.ForRead)

            acTextObj.SetDatabaseDefaults()
            acTextObj.HorizontalMode = TextHorizontalMode.TextCenter
            acTextObj.AlignmentPoint = New Point3d(X, Y, 0)
            acTextObj.Rotation = CDbl(Rote)
            SET_TEXT_STYLE_LT(acTextObj, TextTypeTable("S.STEXT"))
            acTextObj.Height = CDbl(Text_H)
            acTextObj.TextString = tText
            acTextObj.WidthFactor = 0.75
            acTextObj.Layer = "LA.TEXT"        'LA.TEXT

            btr.AppendEntity(acTextObj)
            tr.AddNewlyCreatedDBObject(acTextObj, True)
            tr.Commit()
        End Using
    End Sub


    ''' <summary>
    ''' Every step matches Add_Text_M_SMText_LT_with_Height_Rotation, but the two are separate, so
    ''' an edit to one does not change the other.
    ''' </summary>
    Public Sub Add_Text_M_SMText_LT_with_Height_Rotation1(ByVal X As Decimal, ByVal Y As Decimal, ByVal tText As String, ByVal Text_H As Decimal, ByVal Rote As Decimal)
        Dim doc As Document = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
        Dim db As Database = doc.Database

        Using tr As Transaction = db.TransactionManager.StartTransaction
            Dim bt As BlockTable = tr.GetObject(db.BlockTableId, _
                                                OpenMode.ForRead)
            Dim btr As BlockTableRecord = _
                    tr.GetObject(bt(BlockTableRecord.ModelSpace), _
                    OpenMode.ForWrite)
            Dim acTextObj As New DBText
            Dim TextTypeTable As TextStyleTable = tr.GetObject(db.TextStyleTableId, OpenMode.ForRead)

            acTextObj.SetDatabaseDefaults()
            acTextObj.HorizontalMode = TextHorizontalMode.TextCenter
            acTextObj.AlignmentPoint = New Point3d(X, Y, 0)
            acTextObj.Rotation = CDbl(Rote)
            SET_TEXT_STYLE_LT(acTextObj, TextTypeTable("S.STEXT"))
            acTextObj.Height = CDbl(Text_H)
            acTextObj.TextString = tText
            acTextObj.WidthFactor = 0.75
            acTextObj.Layer = "LA.TEXT"        'LA.TEXT

            btr.AppendEntity(acTextObj)
            tr.AddNewlyCreatedDBObject(acTextObj, True)
            tr.Commit()
        End Using
    End Sub

    ''' <summary>
    ''' Copies block definitions from Data\Template.dwg under the application folder into the active
    ''' drawing. If the file is absent, the user sees a message box, SYS_GET_OUT_LT is set and
    ''' nothing is changed. Otherwise the template is read into a separate database with no
    ''' document, the matching block definitions are cloned across, and the flag is cleared on
    ''' success.
    ''' </summary>
    Public Sub Khoi_Tao_Moi_Truong_Do_Hoa_LT()
        'Đưa Block về model
        Dim doc As DocumentCollection = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager
        Dim ed As Editor = doc.MdiActiveDocument.Editor
        Dim destCurrentDb As Database = doc.MdiActiveDocument.Database
        ' These arguments create an empty database with no default drawing and no document, to be
        ' filled by ReadDwgFile rather than built from scratch.
        Dim SourceBaseDb As Database = New Database(False, True)
        ' Return_App_Path_LT must end with a path separator, because Data\Template.dwg is appended
        ' to it directly.
        Dim TextTemplate As String = Return_App_Path_LT() & "Data\Template.dwg"
        If Not IO.File.Exists(TextTemplate) Then
            MsgBox("Không tìm thấy file 'Template.dwg'!" & TextTemplate, MsgBoxStyle.Critical, "Lỗi:")
            SourceBaseDb.Dispose()
            SYS_GET_OUT_LT = True
            Exit Sub
        End If

        Dim acDoc As Document = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
        Dim acDb As Database = acDoc.Database

        ' The lock covers the clone into destCurrentDb, which writes to the active document's
        ' block table.
        Using acDoc.LockDocument
          Try
            ' The template is opened with read sharing; True allows code-page conversion, and the
            ' last argument is the password.
            SourceBaseDb.ReadDwgFile(TextTemplate, IO.FileShare.Read, True, "")

            Dim idCurrentSpace As ObjectIdCollection = New ObjectIdCollection()
            Dim db As Autodesk.AutoCAD.DatabaseServices.TransactionManager = SourceBaseDb.TransactionManager
            ' This transaction only reads the template's block table to gather ids, and it is
            ' disposed without a commit, which is all a read-only pass needs.
            Using db.StartTransaction()
                Dim bt As BlockTable = db.GetObject(SourceBaseDb.BlockTableId, OpenMode.ForRead, False)
                Dim btr As BlockTableRecord
                ' Selection rule: the exact names TIEUDE.BTKD and BLOCK.XDIT, plus every
                ' definition whose name begins with TH., are collected; everything else, including
                ' model and paper space, is left behind.
                For Each objID As ObjectId In bt
                    btr = db.GetObject(objID, OpenMode.ForRead, False)
                    If btr.Name = "TIEUDE.BTKD" Then idCurrentSpace.Add(objID)
                    If Left(btr.Name, 3) = "TH." Then idCurrentSpace.Add(objID)
                    If btr.Name = "BLOCK.XDIT" Then idCurrentSpace.Add(objID)
                Next
            End Using
            Dim objIdMapping As IdMapping = New IdMapping
            ' WblockCloneObjects copies the collected definitions, along with the objects they
            ' reference, into the current drawing's block table. DuplicateRecordCloning.Replace
            ' overwrites any definition of the same name that is already present, so running this
            ' again refreshes the blocks from the template instead of keeping the older copies.
            SourceBaseDb.WblockCloneObjects(idCurrentSpace, destCurrentDb.BlockTableId, objIdMapping, DuplicateRecordCloning.Replace, False)

          Finally
            ' The side database is disposed in Finally, so the template file is released even if
            ' reading or cloning throws. Such an exception then reaches the caller, and
            ' SYS_GET_OUT_LT keeps its earlier value.
            SourceBaseDb.Dispose()
          End Try
        End Using

        SYS_GET_OUT_LT = False
    End Sub

    ''' <summary>
    ''' Draws a numbered marker: a circle plus the SoThep text, both centred on the same point. The
    ''' circle radius and the text height both equal SYS_Draw_Scale_LT × SYS_Text_Height_LT, so with
    ''' a product of 250 the text is 250 tall inside a circle 500 across.
    ''' </summary>
    Public Sub Add_SoThep_LT(ByVal X, ByVal Y, ByVal SoThep)
        Add_Circle_ST(X, Y)
        Add_Text_ST(X, Y, SoThep)
    End Sub
    ''' <summary>
    ''' Draws a circle on LA.TEXT in colour index 252, with a radius equal to the small text height
    ''' at the current scale.
    ''' </summary>
    Public Sub Add_Circle_ST(ByVal X As Decimal, ByVal Y As Decimal)
        Dim doc As Document = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
        Dim db As Database = doc.Database

        Using tr As Transaction = db.TransactionManager.StartTransaction
            Dim bt As BlockTable = tr.GetObject(db.BlockTableId, _
                                                OpenMode.ForRead)
            Dim btr As BlockTableRecord = _
                    tr.GetObject(bt(BlockTableRecord.ModelSpace), _
                    OpenMode.ForWrite)
            Dim Circle As New Circle

            Circle.SetDatabaseDefaults()
            Circle.Center = New Point3d(X, Y, 0)
            Circle.Radius = SYS_Draw_Scale_LT * SYS_Text_Height_LT

            Circle.Layer = "LA.TEXT"
            Circle.ColorIndex = 252


            btr.AppendEntity(Circle)
            tr.AddNewlyCreatedDBObject(Circle, True)
            tr.Commit()
        End Using
    End Sub

    ''' <summary>
    ''' Places small text centred both horizontally and vertically on (X, Y), so it sits in the
    ''' middle of the circle from Add_Circle_ST.
    ''' </summary>
    Public Sub Add_Text_ST(ByVal X As Decimal, ByVal Y As Decimal, ByVal tText As String)
        Dim doc As Document = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
        Dim db As Database = doc.Database

        Using tr As Transaction = db.TransactionManager.StartTransaction
            Dim bt As BlockTable = tr.GetObject(db.BlockTableId, _
                                                OpenMode.ForRead)
            Dim btr As BlockTableRecord = _
                    tr.GetObject(bt(BlockTableRecord.ModelSpace), _
                    OpenMode.ForWrite)
            Dim acTextObj As New DBText
            Dim TextTypeTable As TextStyleTable = tr.GetObject(db.TextStyleTableId, OpenMode.ForRead)

            acTextObj.SetDatabaseDefaults()
            acTextObj.HorizontalMode = TextHorizontalMode.TextCenter
            acTextObj.VerticalMode = TextVerticalMode.TextVerticalMid
            acTextObj.AlignmentPoint = New Point3d(X, Y, 0)
            SET_TEXT_STYLE_LT(acTextObj, TextTypeTable("S.STEXT"))
            acTextObj.Height = SYS_Draw_Scale_LT * SYS_Text_Height_LT
            acTextObj.TextString = tText
            acTextObj.Layer = "LA.TEXT"
            acTextObj.WidthFactor = 0.75
            btr.AppendEntity(acTextObj)
            tr.AddNewlyCreatedDBObject(acTextObj, True)
            tr.Commit()
        End Using
    End Sub

    ''' <summary>
    ''' Places left-aligned small text whose baseline starts at (X, Y). Left alignment uses
    ''' Position, so no AlignmentPoint is set.
    ''' </summary>
    Public Sub Add_Text_L_SMText_LT(ByVal X As Decimal, ByVal Y As Decimal, ByVal tText As String)
        Dim doc As Document = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
        Dim db As Database = doc.Database

        Using tr As Transaction = db.TransactionManager.StartTransaction
            Dim bt As BlockTable = tr.GetObject(db.BlockTableId, _
                                                OpenMode.ForRead)
            Dim btr As BlockTableRecord = _
                    tr.GetObject(bt(BlockTableRecord.ModelSpace), _
                    OpenMode.ForWrite)
            Dim acTextObj As New DBText
            Dim TextTypeTable As TextStyleTable = tr.GetObject(db.TextStyleTableId, OpenMode.ForRead)

            acTextObj.SetDatabaseDefaults()
            acTextObj.Position = New Point3d(X, Y, 0)
            SET_TEXT_STYLE_LT(acTextObj, TextTypeTable("S.STEXT"))
            acTextObj.Height = SYS_Draw_Scale_LT * SYS_Text_Height_LT
            acTextObj.TextString = tText
            acTextObj.WidthFactor = 0.75
            acTextObj.Layer = "LA.TEXT"        'LA.TEXT

            btr.AppendEntity(acTextObj)
            tr.AddNewlyCreatedDBObject(acTextObj, True)
            tr.Commit()
        End Using
    End Sub

    ''' <summary>
    ''' Draws an open polyline with half-circle ends on layer LA.TC. Taking a as SYS_Ao2, the
    ''' Left_Site path starts with a short tail at x = Xo+a and goes across the top. It then runs
    ''' down the long side at x = Xo−a over height H, across the bottom, and up a final tail of
    ''' length a at x = Xo+a. The other branch mirrors this about x = Xo.
    ''' </summary>
    Public Sub Add_Stirrup_CY(ByVal Xo As Decimal, ByVal Yo As Decimal, ByVal H As Decimal, ByVal Left_Site As Boolean)
        Dim doc As Document = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
        Dim db As Database = doc.Database

        Using tr As Transaction = db.TransactionManager.StartTransaction
            Dim bt As BlockTable = tr.GetObject(db.BlockTableId, _
                                                OpenMode.ForRead)
            Dim btr As BlockTableRecord = _
                    tr.GetObject(bt(BlockTableRecord.ModelSpace), _
                    OpenMode.ForWrite)
            Dim acPolyline As New Polyline
            acPolyline.SetDatabaseDefaults()
            If Left_Site Then
                acPolyline.AddVertexAt(0, New Point2d(Xo + SYS_Ao2, Yo - SYS_Ao2), 0, 0, 0)
                acPolyline.AddVertexAt(1, New Point2d(Xo + SYS_Ao2, Yo), 0, 0, 0)
                acPolyline.AddVertexAt(2, New Point2d(Xo - SYS_Ao2, Yo), 0, 0, 0)
                acPolyline.AddVertexAt(3, New Point2d(Xo - SYS_Ao2, Yo - H), 0, 0, 0)
                acPolyline.AddVertexAt(4, New Point2d(Xo + SYS_Ao2, Yo - H), 0, 0, 0)
                acPolyline.AddVertexAt(5, New Point2d(Xo + SYS_Ao2, Yo - H + SYS_Ao2), 0, 0, 0)
                ' A bulge of 1 turns the segment after that vertex into a half circle of diameter
                ' 2a, since bulge is the tangent of a quarter of the arc angle. Positive bulge
                ' runs counter-clockwise, so the top arc bows above Yo to Yo+a and the bottom arc
                ' bows below Yo−H to Yo−H−a.
                acPolyline.SetBulgeAt(1, 1)
                acPolyline.SetBulgeAt(3, 1)
            Else
                acPolyline.AddVertexAt(0, New Point2d(Xo - SYS_Ao2, Yo - SYS_Ao2), 0, 0, 0)
                acPolyline.AddVertexAt(1, New Point2d(Xo - SYS_Ao2, Yo), 0, 0, 0)
                acPolyline.AddVertexAt(2, New Point2d(Xo + SYS_Ao2, Yo), 0, 0, 0)
                acPolyline.AddVertexAt(3, New Point2d(Xo + SYS_Ao2, Yo - H), 0, 0, 0)
                acPolyline.AddVertexAt(4, New Point2d(Xo - SYS_Ao2, Yo - H), 0, 0, 0)
                acPolyline.AddVertexAt(5, New Point2d(Xo - SYS_Ao2, Yo - H + SYS_Ao2), 0, 0, 0)
                ' Here the vertices run in the opposite horizontal direction, so a bulge of −1
                ' (clockwise) keeps both half circles bowing outward, above Yo and below Yo−H.
                acPolyline.SetBulgeAt(1, -1)
                acPolyline.SetBulgeAt(3, -1)
            End If

            acPolyline.Layer = "LA.TC"
            btr.AppendEntity(acPolyline)
            tr.AddNewlyCreatedDBObject(acPolyline, True)
            tr.Commit()
        End Using


    End Sub
    ''' <summary>
    ''' Horizontal counterpart of Add_Stirrup_CY on layer LA.TC, with a standing for SYS_Ao2. It
    ''' draws a straight bottom run of length B at y = Yo−a and half-circle ends at x = Xo and x =
    ''' Xo+B that bow outward by a. Two top tails of length Chan point inward at y = Yo+a.
    ''' </summary>
    Public Sub Add_Stirrup_CX(ByVal Xo As Decimal, ByVal Yo As Decimal, ByVal B As Decimal)
        Dim Chan As Decimal
        Chan = SYS_Ao2
        ' Widths under 110 use tails of 10 instead of SYS_Ao2. Example: B=100 gives tails from
        ' Xo+10 to Xo and from Xo+90 to Xo+100, while B=200 gives tails of length SYS_Ao2.
        If B < 110 Then Chan = 10


        Dim doc As Document = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
        Dim db As Database = doc.Database

        Using tr As Transaction = db.TransactionManager.StartTransaction
            Dim bt As BlockTable = tr.GetObject(db.BlockTableId, _
                                                OpenMode.ForRead)
            Dim btr As BlockTableRecord = _
                    tr.GetObject(bt(BlockTableRecord.ModelSpace), _
                    OpenMode.ForWrite)
            Dim acPolyline As New Polyline
            acPolyline.SetDatabaseDefaults()

            acPolyline.AddVertexAt(0, New Point2d(Xo + Chan, Yo + SYS_Ao2), 0, 0, 0)
            acPolyline.AddVertexAt(1, New Point2d(Xo, Yo + SYS_Ao2), 0, 0, 0)

            acPolyline.AddVertexAt(2, New Point2d(Xo, Yo - SYS_Ao2), 0, 0, 0)
            acPolyline.AddVertexAt(3, New Point2d(Xo + B, Yo - SYS_Ao2), 0, 0, 0)
            acPolyline.AddVertexAt(4, New Point2d(Xo + B, Yo + SYS_Ao2), 0, 0, 0)
            acPolyline.AddVertexAt(5, New Point2d(Xo + B - Chan, Yo + SYS_Ao2), 0, 0, 0)
            ' Vertex 1 starts the downward left end and vertex 3 starts the upward right end. A
            ' positive bulge of 1 makes each a counter-clockwise half circle, which for these
            ' directions bows outward to x = Xo−a and x = Xo+B+a.
            acPolyline.SetBulgeAt(1, 1)
            acPolyline.SetBulgeAt(3, 1)


            acPolyline.Layer = "LA.TC"
            btr.AppendEntity(acPolyline)
            tr.AddNewlyCreatedDBObject(acPolyline, True)
            tr.Commit()
        End Using
    End Sub

    ''' <summary>
    ''' Draws a closed, rounded outline on layer LA.TC around the box whose top-left corner is (Xo,
    ''' Yo), with width B and height H. Each side is pushed out by a = SYS_Ao2, and vertex 8 repeats
    ''' vertex 0 so the open polyline closes. The outline is B+2a wide and H+2a tall.
    ''' </summary>
    Public Sub Add_Stirrup_Main_LT(ByVal Xo As Decimal, ByVal Yo As Decimal, ByVal B As Decimal, ByVal H As Decimal, ByVal Full_Mode As Boolean)
        Dim doc As Document = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
        Dim db As Database = doc.Database

        Using tr As Transaction = db.TransactionManager.StartTransaction
            Dim bt As BlockTable = tr.GetObject(db.BlockTableId, _
                                                OpenMode.ForRead)
            Dim btr As BlockTableRecord = _
                    tr.GetObject(bt(BlockTableRecord.ModelSpace), _
                    OpenMode.ForWrite)
            Dim acPolyline As New Polyline
            acPolyline.SetDatabaseDefaults()
            ' The vertices run counter-clockwise: down the left side, along the bottom, up the
            ' right side and back along the top, with a corner arc between each pair of sides.
            acPolyline.AddVertexAt(0, New Point2d(Xo - SYS_Ao2, Yo), 0, 0, 0)
            acPolyline.AddVertexAt(1, New Point2d(Xo - SYS_Ao2, Yo - H), 0, 0, 0)
            acPolyline.AddVertexAt(2, New Point2d(Xo, Yo - H - SYS_Ao2), 0, 0, 0)

            acPolyline.AddVertexAt(3, New Point2d(Xo + B, Yo - H - SYS_Ao2), 0, 0, 0)
            acPolyline.AddVertexAt(4, New Point2d(Xo + B + SYS_Ao2, Yo - H), 0, 0, 0)
            acPolyline.AddVertexAt(5, New Point2d(Xo + B + SYS_Ao2, Yo), 0, 0, 0)
            acPolyline.AddVertexAt(6, New Point2d(Xo + B, Yo + SYS_Ao2), 0, 0, 0)
            acPolyline.AddVertexAt(7, New Point2d(Xo, Yo + SYS_Ao2), 0, 0, 0)
            acPolyline.AddVertexAt(8, New Point2d(Xo - SYS_Ao2, Yo), 0, 0, 0)


            ' 0.41421356 is tan(22.5°), the bulge of a 90-degree arc. Each of the four corner arcs
            ' has radius a and is centred on a corner of the B×H box: (Xo, Yo−H), (Xo+B, Yo−H),
            ' (Xo+B, Yo) and (Xo, Yo). Positive bulge matches the counter-clockwise travel, so
            ' every corner bows outward.
            acPolyline.SetBulgeAt(1, 0.41421356237309515)
            acPolyline.SetBulgeAt(3, 0.41421356237309515)
            acPolyline.SetBulgeAt(5, 0.41421356237309515)
            acPolyline.SetBulgeAt(7, 0.41421356237309515)


            acPolyline.Layer = "LA.TC"
            btr.AppendEntity(acPolyline)
            tr.AddNewlyCreatedDBObject(acPolyline, True)
            tr.Commit()
        End Using
    End Sub

End Module

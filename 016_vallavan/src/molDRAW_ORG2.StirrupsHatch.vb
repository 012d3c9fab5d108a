' Adds drafting entities to model space of the active AutoCAD document: vertical dimensions, a
' concrete-hatched rectangle, bent-bar and stirrup polylines, circles, centred labels and a block
' reference carrying steel data. Each drawing method starts its own transaction on the active
' document's database, opens model space for write, appends new entities and commits, so no call
' depends on another having run first. Rounded corners and hooks are arcs stored as polyline
' bulges, not separate arc entities. Layers, scale-dependent sizes and style names come from
' helper functions shared across the module.
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports vallavan.Tao_Thep
Imports vallavan.sxBasic
Imports Application = Autodesk.AutoCAD.ApplicationServices.Core.Application

Partial Module molDRAW_ORG2
    ''' <summary>
    ''' Parameters are untyped, so values are late-bound. Draws a vertical dimension from (X,Y1) to
    ''' (X,Y2) with its dimension line offset DX along X; for example X=0, Y1=0, Y2=500, DX=200
    ''' measures 500 with the line at x=200.
    ''' </summary>
    Public Sub Add_DimY2(ByVal X, ByVal Y1, ByVal Y2, ByVal DX)
        Dim M_ADoc As Document = Application.DocumentManager.MdiActiveDocument
        Dim AcCurDb As Database = M_ADoc.Database
        ' Equal ends would give a zero-length dimension, so the method returns before any
        ' transaction is opened.
        If Y1 = Y2 Then Exit Sub
        Using AcTrans As Transaction = AcCurDb.TransactionManager.StartTransaction
            Dim M_BloTbl As BlockTable = AcTrans.GetObject(AcCurDb.BlockTableId, OpenMode.ForRead)
            Dim M_BloTblRec As BlockTableRecord = AcTrans.GetObject(M_BloTbl(BlockTableRecord.ModelSpace), OpenMode.ForWrite)

            Dim M_DimStyleTable As DimStyleTable = AcTrans.GetObject(M_ADoc.Database.DimStyleTableId, OpenMode.ForRead)
            Dim M_Dim As RotatedDimension = New RotatedDimension
            M_Dim.SetDatabaseDefaults()
            M_Dim.XLine1Point = New Point3d(X, Y1, 0)
            M_Dim.XLine2Point = New Point3d(X, Y2, 0)
            ' A rotation of a quarter turn makes the dimension measure the vertical distance
            ' between the two points rather than the horizontal one.
            M_Dim.Rotation = Math.PI / 2
            ' For a vertical dimension only the X of this point places the line; its Y just has to
            ' lie somewhere on it.
            M_Dim.DimLinePoint = New Point3d(X + DX, Y1, 0)
            ' The style name joins a prefix to the current scale string; the table indexer throws
            ' if that style is not defined, and the uncommitted transaction then adds nothing.
            M_Dim.DimensionStyle = M_DimStyleTable(SYS_DIMSTYLE_SXC & sys_TyLe())
            M_Dim.Layer = LA_DIM()
            M_BloTblRec.AppendEntity(M_Dim)
            AcTrans.AddNewlyCreatedDBObject(M_Dim, True)
            AcTrans.Commit()
        End Using
    End Sub
    ''' <summary>
    ''' Hatches the rectangle X1..X2, Y1..Y2 with AR-CONC by building four temporary boundary lines,
    ''' hatching inside them, then erasing them. AutoCAD runtime exceptions are caught and ignored,
    ''' so a failure leaves the drawing unchanged without reporting anything.
    ''' </summary>
    Public Sub Add_HATCH_COT(ByVal X1 As Decimal, ByVal Y1 As Decimal, ByVal X2 As Decimal, ByVal Y2 As Decimal)
        Try
            Dim M_ADoc As Document = Application.DocumentManager.MdiActiveDocument
            Dim M_ADb As Database = M_ADoc.Database
            Using M_ATrans As Transaction = M_ADb.TransactionManager.StartTransaction
                Dim M_Block As BlockTable = M_ATrans.GetObject(M_ADb.BlockTableId, OpenMode.ForRead)
                Dim M_Space As BlockTableRecord = M_ATrans.GetObject(M_Block(BlockTableRecord.ModelSpace), OpenMode.ForWrite)
                ' The lines go bottom, right, top, left, forming one closed loop; they must be
                ' appended first because AppendLoop takes their ObjectIds.
                Dim FL1 As New Line(New Point3d(X1, Y1, 0), New Point3d(X2, Y1, 0))
                FL1.SetDatabaseDefaults()
                FL1.Layer = LA_BT()
                FL1.ColorIndex = 5
                M_Space.AppendEntity(FL1)
                M_ATrans.AddNewlyCreatedDBObject(FL1, True)
                Dim FL2 As New Line(New Point3d(X2, Y1, 0), New Point3d(X2, Y2, 0))
                FL2.SetDatabaseDefaults()
                FL2.Layer = LA_BT()
                FL2.ColorIndex = 5
                M_Space.AppendEntity(FL2)
                M_ATrans.AddNewlyCreatedDBObject(FL2, True)
                Dim FL3 As New Line(New Point3d(X1, Y2, 0), New Point3d(X2, Y2, 0))
                FL3.SetDatabaseDefaults()
                FL3.Layer = LA_BT()
                FL3.ColorIndex = 5
                M_Space.AppendEntity(FL3)
                M_ATrans.AddNewlyCreatedDBObject(FL3, True)
                Dim FL4 As New Line(New Point3d(X1, Y1, 0), New Point3d(X1, Y2, 0))
                FL4.SetDatabaseDefaults()
                FL4.Layer = LA_BT()
                FL4.ColorIndex = 5
                M_Space.AppendEntity(FL4)
                M_ATrans.AddNewlyCreatedDBObject(FL4, True)

                Dim M_SHIdc As ObjectIdCollection = New ObjectIdCollection
                M_SHIdc.Add(FL1.ObjectId)
                M_SHIdc.Add(FL2.ObjectId)
                M_SHIdc.Add(FL3.ObjectId)
                M_SHIdc.Add(FL4.ObjectId)
                ' The hatch is put into the database before its pattern and loop are set, because
                ' an associative hatch must be database-resident to link to its boundary.
                Dim M_HATCH = New Hatch()
                M_Space.AppendEntity(M_HATCH)
                M_ATrans.AddNewlyCreatedDBObject(M_HATCH, True)
                M_HATCH.SetDatabaseDefaults()
                M_HATCH.SetHatchPattern(HatchPatternType.PreDefined, "AR-CONC")
                M_HATCH.PatternScale = hatch_bt_MD()
                ' Setting the pattern again after changing PatternScale makes the new scale apply
                ' to the pattern lines.
                M_HATCH.SetHatchPattern(M_HATCH.PatternType, M_HATCH.PatternName)
                M_HATCH.Associative = True
                M_HATCH.AppendLoop(HatchLoopTypes.Outermost, M_SHIdc)
                M_HATCH.EvaluateHatch(True)
                M_HATCH.Layer = LA_KHAC()

                ' Erasing the boundary lines after EvaluateHatch leaves the computed hatch as the
                ' only visible result.
                FL1.Erase(True)
                FL2.Erase(True)
                FL3.Erase(True)
                FL4.Erase(True)

                M_ATrans.Commit()
            End Using
        Catch ex As Autodesk.AutoCAD.Runtime.Exception
        End Try
    End Sub
    Public Sub View_AutoCAD()
        Dim M_Editor As Editor = Application.DocumentManager.MdiActiveDocument.Editor
        Dim M_Values(0) As TypedValue
        ' Group code 0 (DxfCode.Start) filters by entity type name, so the prompt accepts only
        ' entities of type GHOST.
        M_Values.SetValue(New TypedValue(DxfCode.Start, "GHOST"), 0)
        Dim M_SFil As New SelectionFilter(M_Values)

        Dim M_SSetRes As PromptSelectionResult
        M_SSetRes = M_Editor.GetSelection(M_SFil)
    End Sub
    ''' <summary>
    ''' Draws an open U-shaped bar from (X1,Y1) down or up to level Y2, across to X2, then to Y3,
    ''' with 30-unit rounded bends. Equal Y1 and Y2 make the Decimal division throw before anything
    ''' is drawn.
    ''' </summary>
    Public Sub Add_U_Bar_X(ByVal X1 As Decimal, ByVal X2 As Decimal, ByVal Y1 As Decimal, ByVal Y2 As Decimal, ByVal Y3 As Decimal)
        Dim M_ADoc As Document = Application.DocumentManager.MdiActiveDocument
        Dim AcCurDb As Database = M_ADoc.Database
        Using AcTrans As Transaction = AcCurDb.TransactionManager.StartTransaction
            Dim M_BloTbl As BlockTable = AcTrans.GetObject(AcCurDb.BlockTableId, OpenMode.ForRead)
            Dim M_BloTblRec As BlockTableRecord = AcTrans.GetObject(M_BloTbl(BlockTableRecord.ModelSpace), OpenMode.ForWrite)

            Dim M_PLine As Polyline = New Polyline
            M_PLine.SetDatabaseDefaults()

            ' DA is +1 when Y1 is above Y2 and -1 when below, so the bend start points stay 30 on
            ' the Y1 side of Y2. Example X1=0, X2=400, Y1=500, Y2=0, Y3=500 gives
            ' (0,500),(0,30),(30,0),(370,0),(400,30),(400,500).
            Dim DA As Decimal = (Y1 - Y2) / Math.Abs(Y1 - Y2)
            M_PLine.AddVertexAt(0, New Point2d(X1, Y1), 0, 0, 0)
            M_PLine.AddVertexAt(1, New Point2d(X1, Y2 + 30 * DA), 0, 0, 0)
            M_PLine.AddVertexAt(2, New Point2d(X1 + 30, Y2), 0, 0, 0)
            M_PLine.AddVertexAt(3, New Point2d(X2 - 30, Y2), 0, 0, 0)
            M_PLine.AddVertexAt(4, New Point2d(X2, Y2 + 30 * DA), 0, 0, 0)
            M_PLine.AddVertexAt(5, New Point2d(X2, Y3), 0, 0, 0)

            ' A bulge of tan(90°/4) = √2−1 turns segments 1→2 and 3→4 into quarter arcs of radius
            ' 30; multiplying by DA flips the arc direction when the bar opens downward.
            M_PLine.SetBulgeAt(1, (Math.Sqrt(2) - 1) * DA)
            M_PLine.SetBulgeAt(3, (Math.Sqrt(2) - 1) * DA)

            M_PLine.Layer = LA_TC()
            M_BloTblRec.AppendEntity(M_PLine)
            AcTrans.AddNewlyCreatedDBObject(M_PLine, True)

            AcTrans.Commit()
        End Using
    End Sub
    ''' <summary>
    ''' Draws a stirrup rectangle from corner (X1,Y1) to (X2,Y2) with 30-unit rounded corners;
    ''' repeating the first vertex at the end closes the outline without setting the Closed flag.
    ''' </summary>
    Public Sub Add_Stirrup_Rec(ByVal X1 As Decimal, ByVal Y1 As Decimal, ByVal X2 As Decimal, ByVal Y2 As Decimal)
        Dim M_ADoc As Document = Application.DocumentManager.MdiActiveDocument
        Dim AcCurDb As Database = M_ADoc.Database
        Using AcTrans As Transaction = AcCurDb.TransactionManager.StartTransaction
            Dim M_BloTbl As BlockTable = AcTrans.GetObject(AcCurDb.BlockTableId, OpenMode.ForRead)
            Dim M_BloTblRec As BlockTableRecord = AcTrans.GetObject(M_BloTbl(BlockTableRecord.ModelSpace), OpenMode.ForWrite)

            Dim M_PLine As Polyline = New Polyline
            M_PLine.SetDatabaseDefaults()

            ' Vertices run counter-clockwise (bottom, right side, top, left side) when X1<X2 and
            ' Y1<Y2, which is what the positive bulges need to bend outward. Example 0,0 to
            ' 200,300: the first corner arc is centred at (30,30).
            M_PLine.AddVertexAt(0, New Point2d(X1, Y1 + 30), 0, 0, 0)
            M_PLine.AddVertexAt(1, New Point2d(X1 + 30, Y1), 0, 0, 0)
            M_PLine.AddVertexAt(2, New Point2d(X2 - 30, Y1), 0, 0, 0)
            M_PLine.AddVertexAt(3, New Point2d(X2, Y1 + 30), 0, 0, 0)
            M_PLine.AddVertexAt(4, New Point2d(X2, Y2 - 30), 0, 0, 0)
            M_PLine.AddVertexAt(5, New Point2d(X2 - 30, Y2), 0, 0, 0)
            M_PLine.AddVertexAt(6, New Point2d(X1 + 30, Y2), 0, 0, 0)
            M_PLine.AddVertexAt(7, New Point2d(X1, Y2 - 30), 0, 0, 0)
            M_PLine.AddVertexAt(8, New Point2d(X1, Y1 + 30), 0, 0, 0)

            M_PLine.SetBulgeAt(0, (Math.Sqrt(2) - 1))
            M_PLine.SetBulgeAt(2, (Math.Sqrt(2) - 1))
            M_PLine.SetBulgeAt(4, (Math.Sqrt(2) - 1))
            M_PLine.SetBulgeAt(6, (Math.Sqrt(2) - 1))

            M_PLine.Layer = LA_TD()
            M_BloTblRec.AppendEntity(M_PLine)
            AcTrans.AddNewlyCreatedDBObject(M_PLine, True)

            AcTrans.Commit()
        End Using
    End Sub
    ''' <summary>
    ''' Draws an open stirrup centred on level Y with semicircular ends of radius 22 and hooks 30
    ''' long pointing inward along Y−22.
    ''' </summary>
    Public Sub Add_Stirrup_C(ByVal X1 As Decimal, ByVal X2 As Decimal, ByVal Y As Decimal)
        Dim M_ADoc As Document = Application.DocumentManager.MdiActiveDocument
        Dim AcCurDb As Database = M_ADoc.Database
        Using AcTrans As Transaction = AcCurDb.TransactionManager.StartTransaction
            Dim M_BloTbl As BlockTable = AcTrans.GetObject(AcCurDb.BlockTableId, OpenMode.ForRead)
            Dim M_BloTblRec As BlockTableRecord = AcTrans.GetObject(M_BloTbl(BlockTableRecord.ModelSpace), OpenMode.ForWrite)

            Dim M_PLine As Polyline = New Polyline
            M_PLine.SetDatabaseDefaults()

            M_PLine.AddVertexAt(0, New Point2d(X1 + 52, Y - 22), 0, 0, 0)
            M_PLine.AddVertexAt(1, New Point2d(X1 + 22, Y - 22), 0, 0, 0)
            M_PLine.AddVertexAt(2, New Point2d(X1 + 22, Y + 22), 0, 0, 0)
            M_PLine.AddVertexAt(3, New Point2d(X2 - 22, Y + 22), 0, 0, 0)
            M_PLine.AddVertexAt(4, New Point2d(X2 - 22, Y - 22), 0, 0, 0)
            M_PLine.AddVertexAt(5, New Point2d(X2 - 52, Y - 22), 0, 0, 0)

            ' A bulge of −1 is a clockwise half circle; from (X1+22,Y−22) to (X1+22,Y+22) it
            ' swings out to x=X1, and the second one reaches x=X2. Example X1=0, X2=300, Y=100
            ' spans x 0..300 and y 78..122.
            M_PLine.SetBulgeAt(1, -1)
            M_PLine.SetBulgeAt(3, -1)

            M_PLine.Layer = LA_TC()
            M_BloTblRec.AppendEntity(M_PLine)
            AcTrans.AddNewlyCreatedDBObject(M_PLine, True)

            AcTrans.Commit()
        End Using
    End Sub
    ''' <summary>
    ''' Inserts block BLOCK.TC at (X,Y) and attaches steel data: L1 and L3 are M, L2 is L, DAI is
    ''' M+L+M, and SLA is SLCK×SL; for example M=100, L=2000, SLCK=4, SL=10 give DAI=2200 and
    ''' SLA=40. If the block is not defined nothing is inserted, though the transaction still
    ''' commits.
    ''' </summary>
    Public Sub Add_SNode2(ByVal X As Decimal, ByVal Y As Decimal, ByVal L As Decimal, ByVal M As Decimal, ByVal TENCK As String, ByVal SLCK As Double, ByVal SH As String, ByVal DK As Double, ByVal SL As Double, Optional ByVal xmb As String = "MIVELIA.MBD.TCT.MB")
        Dim M_ADoc As Document = Application.DocumentManager.MdiActiveDocument
        Dim AcCurDb As Database = M_ADoc.Database
        Using AcTrans As Transaction = AcCurDb.TransactionManager.StartTransaction
            Dim M_BloTbl As BlockTable = AcTrans.GetObject(AcCurDb.BlockTableId, OpenMode.ForRead)
            Dim M_BloTblRec As BlockTableRecord = AcTrans.GetObject(M_BloTbl(BlockTableRecord.ModelSpace), OpenMode.ForWrite)

            Dim iID As ObjectId = Tbls.Search(HostApplicationServices.WorkingDatabase, "BLOCK.TC", Tbls.TBType.Block)
            If iID <> ObjectId.Null Then
                Dim bref1 As New BlockReference(New Point3d(X, Y, 0), iID)
                M_BloTblRec.AppendEntity(bref1)
                AcTrans.AddNewlyCreatedDBObject(bref1, True)

                Dim infor As New SteelInfor With {.Block = "TH.9", .L1 = M, .L2 = L, .L3 = M, .DAI = M + L + M, .CauKien = TENCK, .SLA = SLCK * SL, .SH = SH, .DK = DK, .SL1 = SL}
                ' The data is saved only when infor.IsNN holds.
                If infor.IsNN Then infor.SaveTo(bref1)

                ' Extended data is added under the name in xmb, with an empty value, only when
                ' xmb.IsNN holds.
                If xmb.IsNN Then Call Xdatas.AddXdata(bref1, xmb, "")
            End If

            AcTrans.Commit()
        End Using

    End Sub
    Public Sub Add_SNode2_2(ByVal X As Decimal, ByVal Y As Decimal)
        ' Marks a node with a radius 12 circle on the LA_TC layer using colour index 3.
        Add_Circle2c_with_Color(X, Y, 12, LA_TC, 3)
    End Sub
    Public Sub Add_Circle2c_ST(ByVal X As Decimal, ByVal Y As Decimal)
        Dim M_ADoc As Document = Application.DocumentManager.MdiActiveDocument
        Dim AcCurDb As Database = M_ADoc.Database
        Using AcTrans As Transaction = AcCurDb.TransactionManager.StartTransaction
            Dim M_BloTbl As BlockTable = AcTrans.GetObject(AcCurDb.BlockTableId, OpenMode.ForRead)
            Dim M_BloTblRec As BlockTableRecord = AcTrans.GetObject(M_BloTbl(BlockTableRecord.ModelSpace), OpenMode.ForWrite)

            Dim M_Circle As Circle = New Circle
            M_Circle.SetDatabaseDefaults()
            M_Circle.Center = New Point3d(X, Y, 0)
            ' The radius comes from the same caochu_MD value Add_Text_ST uses as text height, so
            ' this circle scales with that text.
            M_Circle.Radius = caochu_MD()
            M_Circle.Layer = LA_KHAC()
            M_Circle.ColorIndex = 251
            M_BloTblRec.AppendEntity(M_Circle)
            AcTrans.AddNewlyCreatedDBObject(M_Circle, True)
            AcTrans.Commit()
        End Using
    End Sub
    Public Sub Add_Text_ST(ByVal X As Decimal, ByVal Y As Decimal, ByVal tText As String)
        Dim M_ADoc As Document = Application.DocumentManager.MdiActiveDocument
        Dim AcCurDb As Database = M_ADoc.Database
        Using AcTrans As Transaction = AcCurDb.TransactionManager.StartTransaction
            Dim M_BloTbl As BlockTable = AcTrans.GetObject(AcCurDb.BlockTableId, OpenMode.ForRead)
            Dim M_BloTblRec As BlockTableRecord = AcTrans.GetObject(M_BloTbl(BlockTableRecord.ModelSpace), OpenMode.ForWrite)
            Dim M_TextStyleTable As TextStyleTable = AcTrans.GetObject(M_ADoc.Database.TextStyleTableId, OpenMode.ForRead)
            Dim M_Text As DBText = New DBText
            M_Text.SetDatabaseDefaults()
            ' Both alignments are centred, so AutoCAD places the text by AlignmentPoint and (X,Y)
            ' is its middle.
            M_Text.HorizontalMode = TextHorizontalMode.TextCenter
            M_Text.VerticalMode = TextVerticalMode.TextVerticalMid
            M_Text.AlignmentPoint = New Point3d(X, Y, 0)
            ' The style indexer throws if the named style is missing, and the uncommitted
            ' transaction then adds no text.
            SET_TEXT_STYLE2(M_Text, M_TextStyleTable(SYS_TS_TextStyleSM2))
            M_Text.Height = caochu_MD()
            M_Text.TextString = tText
            M_Text.Layer = LA_TEXT()
            ' A width factor of 0.7 narrows each character to 70% of its normal width at the
            ' chosen height.
            M_Text.WidthFactor = 0.7
            M_BloTblRec.AppendEntity(M_Text)
            AcTrans.AddNewlyCreatedDBObject(M_Text, True)
            AcTrans.Commit()
        End Using
    End Sub
End Module

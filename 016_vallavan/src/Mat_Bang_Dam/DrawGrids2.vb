' Draws a rectangular structural grid into model space, with horizontal lines lettered A, B, C…
' and vertical lines numbered 1, 2, 3…, plus chained and overall dimensions and a marker block at
' both ends of every line. Drawwing_Axis runs the whole layout inside one outer transaction and
' calls small helpers for each entity: AddlineNetDut for lines, AddDim_MB for dimensions,
' Insert_Block1 for markers and AddtextMidCenter for labels. Each helper opens its own
' transaction, which nests inside the outer one, so the entities are only kept when the outer
' transaction commits. The blocks TX2 and TY2 must already be defined in the drawing, for example
' loaded by NewProject, or the markers are silently left out.
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry

Namespace Mat_Bang_Dam
Module DrawGrids2
    ' Function to convert a number to an alphabetic character
    Function ToABC(ByVal number As Integer, Optional isCaps As Boolean = True) As String
        Return ChrW((If(isCaps, 65, 97)) + number).ToString
    End Function

    ''' <summary>
    ''' Liv_X and Liv_Y hold grid offsets measured from pt, and the largest value in each sets the
    ''' extent of the grid in that direction. Example: Liv_Y = {0, 6000} and Liv_X = {0, 4000, 8000}
    ''' give lines A and B at Y 0 and 6000, each running from X -700 to 8700.
    ''' </summary>
    Sub Drawwing_Axis(ByVal pt As Point3d, ByVal Liv_X As List(Of Double), ByVal Liv_Y As List(Of Double))

        ' Any failing statement is skipped and the sub carries on. An empty list makes Max throw,
        ' which leaves its extent at 0, and that list's loop then does not run.
        On Error Resume Next

        Dim LSXLX As Integer
        Dim LSXLY As Integer
        LSXLX = Liv_X.Max
        LSXLY = Liv_Y.Max
        ' Distances from the grid edge: 700 is the overshoot of each line, 1000 is where
        ' dimensions measure from, 1800 is where the chained dimension line sits, and 2600 is
        ' where the overall dimension and the markers sit.
        Dim kcXL As Integer = 700
        Dim kcXL1 As Integer = 1000
        Dim kcXL2 As Integer = 800 + kcXL1
        Dim kcXL3 As Integer = 1600 + kcXL1

        Using tr As Transaction = HostApplicationServices.WorkingDatabase.TransactionManager.StartTransaction()
            For i = 0 To Liv_Y.Count - 1
                Dim Y_Nhip As Integer = Liv_Y(i)
                Dim l1 As Line = AddlineNetDut(pt.X - kcXL, pt.Y + Y_Nhip, pt.X + LSXLX + kcXL, pt.Y + Y_Nhip, LA_TRUC, 30)
                If i < Liv_Y.Count - 1 Then
                    Dim Y1 As Decimal = Liv_Y(i)
                    Dim Y2 As Decimal = Liv_Y(i + 1)
                    ' Chains the spacing of neighbouring lines on both the left and right sides.
                    ' The Decimal values are rounded when passed to AddDim_MB's Integer
                    ' parameters.
                    AddDim_MB(pt.X - kcXL1, pt.Y + Y1, pt.X - kcXL1, pt.Y + Y2, pt.X - kcXL2, pt.Y, 90)
                    AddDim_MB(pt.X + kcXL1 + LSXLX, pt.Y + Y1, pt.X + kcXL1 + LSXLX, pt.Y + Y2, pt.X + kcXL2 + LSXLX, pt.Y, 90)
                End If
                ' Both markers take 2600 as their offset, but the left one is shifted a further
                ' 980 outward. Both labels end up 3090 from the grid edge: 2600+570+100-180 on the
                ' left, and 2600+410-100+180 on the right.
                Insert_Block1(-kcXL3 - 980, Y_Nhip, "TX2", pt.X, pt.Y)
                Insert_Block1(kcXL3 + LSXLX, Y_Nhip, "TX2", pt.X, pt.Y)
                Dim NTEXT As String = ToABC(i, True)
                AddtextMidCenter(pt.X - kcXL3 - 570 - 100 + 180, pt.Y + Y_Nhip, 300, NTEXT, LA_TEXT(), 0.7)

                AddtextMidCenter(pt.X + kcXL3 + 410 + LSXLX - 100 + 180, pt.Y + Y_Nhip, 300, NTEXT, LA_TEXT(), 0.7)
                ' The grid-line xdata is only added when a line object came back from
                ' AddlineNetDut.
                If l1 IsNot Nothing Then
                    Xdatas.AddXdata(l1, "vallaVan.MBKC.Grid", {NTEXT, 0, Point3d.Origin})
                End If
            Next

            ' Overall dimension from 0 to the largest Y offset, placed outside the chained
            ' dimensions.
            AddDim_MB(pt.X - kcXL1, pt.Y, pt.X - kcXL1, pt.Y + LSXLY, pt.X - kcXL3, pt.Y, 90)
            AddDim_MB(pt.X + kcXL1 + LSXLX, pt.Y, pt.X + kcXL1 + LSXLX, pt.Y + LSXLY, pt.X + kcXL3 + LSXLX, pt.Y, 90)

            kcXL1 = 1000
            kcXL2 = 800 + kcXL1
            kcXL3 = 1600 + kcXL1
            For i = 0 To Liv_X.Count - 1
                Dim X_Nhip As Integer = Liv_X(i)
                Dim l1 As Line = AddlineNetDut(pt.X + X_Nhip, pt.Y - kcXL, pt.X + X_Nhip, pt.Y + LSXLY + kcXL, LA_TRUC, 30)
                If i < Liv_X.Count - 1 Then
                    Dim X1 As Decimal = Liv_X(i)
                    Dim X2 As Decimal = Liv_X(i + 1)

                    AddDim_MB(pt.X + X1, pt.Y - kcXL1, pt.X + X2, pt.Y - kcXL1, pt.X, pt.Y - kcXL2, 0)

                    AddDim_MB(pt.X + X1, pt.Y + LSXLY + kcXL1, pt.X + X2, pt.Y + LSXLY + kcXL1, pt.X, pt.Y + LSXLY + kcXL2, 0)
                End If
                ' On this axis the top marker carries the extra 980 offset, not the bottom one.
                ' The labels still land 3090 from the edge on both sides: 2600+610-120 below and
                ' 310+2600+180 above.
                Insert_Block1(X_Nhip, -kcXL3, "TY2", pt.X, pt.Y)
                Insert_Block1(X_Nhip, 980 + LSXLY + kcXL3, "TY2", pt.X, pt.Y)
                ' Vertical lines are numbered starting at 1, while horizontal lines are lettered
                ' starting at A.
                Dim NTEXT As String = (i + 1).ToString
                AddtextMidCenter(pt.X + X_Nhip, pt.Y - kcXL3 - 610 + 120, 300, NTEXT, LA_TEXT(), 0.7)
                AddtextMidCenter(pt.X + X_Nhip, pt.Y + 310 + LSXLY + kcXL3 + 180, 300, NTEXT, LA_TEXT, 0.7)
                If l1 IsNot Nothing Then
                    Xdatas.AddXdata(l1, "vallaVan.MBKC.Grid", {NTEXT, 0, Point3d.Origin})
                End If
            Next

            AddDim_MB(pt.X, pt.Y - kcXL1, pt.X + LSXLX, pt.Y - kcXL1, pt.X, pt.Y - kcXL3, 0)
            AddDim_MB(pt.X, pt.Y + LSXLY + kcXL1, pt.X + LSXLX, pt.Y + LSXLY + kcXL1, pt.X, pt.Y + LSXLY + kcXL3, 0)

            tr.Commit()
        End Using

    End Sub
    '=====================hàm chiều dài Đoạn Dim=======================

    Sub AddDim_MB(x1 As Integer, y1 As Integer, x2 As Integer, y2 As Integer, kcX As Integer, kcY As Integer, Goc As Integer)
        Try

            Dim dm1 As Document = Core.Application.DocumentManager.MdiActiveDocument

            Dim db1 As Database = dm1.Database


            Using tr As Transaction = db1.TransactionManager.StartTransaction()
                Dim bt As BlockTable = tr.GetObject(db1.BlockTableId, OpenMode.ForRead)
                Dim btr As BlockTableRecord = tr.GetObject(bt(BlockTableRecord.ModelSpace), OpenMode.ForWrite)
                Dim dsTable As DimStyleTable = tr.GetObject(db1.DimStyleTableId, OpenMode.ForRead)

                Dim baseDim As New RotatedDimension
                baseDim.SetDatabaseDefaults()
                baseDim.XLine1Point = New Point3d(x1, y1, 0)
                baseDim.XLine2Point = New Point3d(x2, y2, 0)
                baseDim.DimLinePoint = New Point3d(kcX, kcY, 0)
                baseDim.Rotation = cDegree * Goc
                baseDim.DimensionStyle = db1.Dimstyle

                ' Replaces the style set on the line above with the named style. The DimStyleTable
                ' indexer throws when no style has that name.
                baseDim.DimensionStyle = dsTable(SYS_DIMSTYLE_SXC & text_hight_luoi_truc_mb)
                baseDim.Layer = LA_DIM()
                btr.AppendEntity(baseDim)


                tr.AddNewlyCreatedDBObject(baseDim, True)
                tr.Commit()
            End Using


        Catch ex As Exception
            MsgBox("Err Dim", vbExclamation, "Thông báo!")
        End Try
    End Sub
    '=====================================================
    Sub AddtextMidCenter(x1 As Integer, y1 As Integer, Height As Integer, NameText As String, LayerStyle As String, WidthF As Double)
        Try
            Using tr As Transaction = HostApplicationServices.WorkingDatabase.TransactionManager.StartTransaction()
                Dim bt As BlockTable = tr.GetObject(HostApplicationServices.WorkingDatabase.BlockTableId, OpenMode.ForRead)
                Dim btr As BlockTableRecord = tr.GetObject(bt(BlockTableRecord.ModelSpace), OpenMode.ForWrite)
                Dim TextTable As TextStyleTable = DirectCast(tr.GetObject(HostApplicationServices.WorkingDatabase.TextStyleTableId, OpenMode.ForRead), TextStyleTable)
                Dim line As New DBText
                line.SetDatabaseDefaults()
                line.Position = New Point3d(x1, y1, 0)
                SET_TEXT_STYLE(line, TextTable("STEXT"))
                line.Height = Height
                line.TextString = NameText
                line.Layer = LayerStyle
                line.WidthFactor = WidthF
                line.HorizontalMode = TextHorizontalMode.TextCenter
                line.VerticalMode = TextVerticalMode.TextVerticalMid
                ' For centred, middle-justified text the alignment point is what places the text,
                ' so it gets the same coordinates as Position.
                line.AlignmentPoint = New Point3d(x1, y1, 0)
                btr.AppendEntity(line)

                tr.AddNewlyCreatedDBObject(line, True)
                tr.Commit()
            End Using
        Catch ex As Exception
        End Try

    End Sub

    ''' <summary>
    ''' Adds a model-space line and tags it with xdata. There is no error handler, so an exception
    ''' goes back to the caller, where Drawwing_Axis's On Error Resume Next absorbs it.
    ''' </summary>
    Private Function AddlineNetDut(ByVal x1 As Integer, y1 As Integer, x2 As Integer, y2 As Integer, lays As String, LtypeScale As Integer) As Line
        Dim ln As Line
        Dim db As Database = HostApplicationServices.WorkingDatabase
        Dim Manhinh As Double = db.Ltscale

        Using tr As Transaction = HostApplicationServices.WorkingDatabase.TransactionManager.StartTransaction()
            Dim bt As BlockTable = tr.GetObject(HostApplicationServices.WorkingDatabase.BlockTableId, OpenMode.ForRead)
            Dim btr As BlockTableRecord = tr.GetObject(bt(BlockTableRecord.ModelSpace), OpenMode.ForWrite)
            ln = New Line(New Point3d(x1, y1, 0), New Point3d(x2, y2, 0))
            ln.SetDatabaseDefaults()
            ln.Layer = lays
            ' Dividing by the drawing-wide LTSCALE makes the visible dash scale equal LtypeScale
            ' whatever LTSCALE is set to. For example, 30 with LTSCALE 10 stores 3, and 3 × 10
            ' gives 30.
            ln.LinetypeScale = LtypeScale / Manhinh
            btr.AppendEntity(ln)
            tr.AddNewlyCreatedDBObject(ln, True)
            Xdatas.AddXdata(ln, "MIVELIA.MBD.GRI", {"MIVELIA.MBD.GRI"})
            tr.Commit()

        End Using
        Return ln
    End Function
    ''' <summary>
    ''' Works like AddlineNetDut, but the endpoints are offsets from (x0, y0) and no xdata is
    ''' attached.
    ''' </summary>
    Function AddlineDut_ckn(ByVal x1 As Integer, y1 As Integer, x2 As Integer, y2 As Integer, lays As String, LtypeScale As Integer, x0 As Integer, y0 As Integer) As Line
        Dim ln As Line
        Dim db As Database = HostApplicationServices.WorkingDatabase
        Dim Manhinh As Double = db.Ltscale
        Using tr As Transaction = HostApplicationServices.WorkingDatabase.TransactionManager.StartTransaction()
            Dim bt As BlockTable = tr.GetObject(HostApplicationServices.WorkingDatabase.BlockTableId, OpenMode.ForRead)
            Dim btr As BlockTableRecord = tr.GetObject(bt(BlockTableRecord.ModelSpace), OpenMode.ForWrite)
            ln = New Line(New Point3d(x0 + x1, y0 + y1, 0), New Point3d(x0 + x2, y0 + y2, 0))
            ln.SetDatabaseDefaults()
            ln.Layer = lays
            ln.LinetypeScale = LtypeScale / Manhinh

            btr.AppendEntity(ln)
            tr.AddNewlyCreatedDBObject(ln, True)

            tr.Commit()
        End Using
        Return ln
    End Function
    ''' <summary>
    ''' Copies one block definition from a DWG file that sits in the same folder as the running
    ''' assembly into the active drawing. If the file is missing, the sub exits without a message.
    ''' </summary>
    Sub NewProject(ByVal NameBlock As String, ByVal NameFile As String)
        Try
            Dim doc As DocumentCollection = Core.Application.DocumentManager
            Dim ed As Editor = doc.MdiActiveDocument.Editor
            Dim db As Database = doc.MdiActiveDocument.Database
            Using sourceDb As New Database(False, True)

            Dim executionPath As String = System.Reflection.Assembly.GetExecutingAssembly().Location
            Dim Path As String = System.IO.Directory.GetParent(executionPath).ToString
            If Right(Path, 1) <> "\" Then
                Path = Path & "\"
            End If
            Dim Expath As String = Path & NameFile

            If System.IO.File.Exists(Expath) = False Then Exit Sub
            ' The source database is only read. The file is opened with read sharing, so other
            ' programs can still open it.
            sourceDb.ReadDwgFile(Expath, IO.FileShare.Read, True, "")
            Dim blkIds As New ObjectIdCollection()
            Dim tm As Autodesk.AutoCAD.DatabaseServices.TransactionManager = sourceDb.TransactionManager
            Using tr As Transaction = tm.StartTransaction()
                Dim bt As BlockTable =
                            CType(tm.GetObject(sourceDb.BlockTableId,
                                              OpenMode.ForRead, False),
                                              BlockTable)
                ' Goes through every block table record, including the layout spaces, and keeps
                ' only the record whose name equals NameBlock.
                For Each btrId As ObjectId In bt
                    Dim btr As BlockTableRecord =
                        CType(tm.GetObject(btrId, OpenMode.ForRead, False), BlockTableRecord)
                    If btr.Name = NameBlock Then
                        blkIds.Add(btrId)
                    End If
                Next
            End Using
            Dim im As New IdMapping
            ' With Replace, a block definition of the same name already in the active drawing is
            ' overwritten by the copy from the file.
            sourceDb.WblockCloneObjects(blkIds, db.BlockTableId, im, DuplicateRecordCloning.Replace, False)
            End Using
        Catch ex As Exception
            MsgBox("Err thư viện", vbExclamation, "Thông báo!")
        End Try
    End Sub
    ''' <summary>
    ''' Inserts the block at (x0+x1, y0+y1), then explodes it and erases the reference, so only the
    ''' block's loose entities stay in model space. If the block is not defined, the lookup throws,
    ''' the error is caught silently and nothing is drawn.
    ''' </summary>
    Sub Insert_Block1(x1 As Integer, y1 As Integer, ByVal Block_Name As String, x0 As Integer, y0 As Integer)
        Try
            ' Get the current document and database, and start a transaction
            Dim doc1 As Document = Core.Application.DocumentManager.MdiActiveDocument
            Dim db1 As Database = doc1.Database
            Using acTrans As Transaction = db1.TransactionManager.StartTransaction()
                ' Open the Block table record Model space for write
                Dim blkTbl As BlockTable
                blkTbl = acTrans.GetObject(db1.BlockTableId, OpenMode.ForRead)

                Dim blkTblModel As BlockTableRecord
                blkTblModel = acTrans.GetObject(blkTbl(BlockTableRecord.ModelSpace), OpenMode.ForWrite)
                Dim blockId As ObjectId = blkTbl(Block_Name) ' Tên block trong bản vẽ 
                Dim blkRef As New BlockReference(New Point3d(x1 + x0, y1 + y0, 0), blockId)
                blkTblModel.AppendEntity(blkRef)
                acTrans.AddNewlyCreatedDBObject(blkRef, True)
                ' The exploded pieces are added to model space before the reference is erased.
                ' Without the erase, the drawing would hold both the pieces and the reference.
                blkRef.ExplodeToOwnerSpace()
                blkRef.Erase()
                acTrans.Commit()
            End Using

        Catch ex As Exception

        End Try
    End Sub
End Module
End Namespace

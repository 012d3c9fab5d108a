Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.ApplicationServices
Imports Application = Autodesk.AutoCAD.ApplicationServices.Core.Application
Imports System

Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry

Imports System.Collections

Imports Autodesk.AutoCAD.Colors
Imports Autodesk.AutoCAD
Imports System.Math

Imports System.IO
Imports System.Data.SqlClient
Imports System.Windows.Forms

Namespace Ve_Cot
Module mdl2
    ''' <summary>
    ''' Copies every named, non-layout block definition from the template drawing into the active
    ''' drawing and clears SYS_GET_OUTc on success. When the template file is absent it shows a
    ''' message box naming the path, sets SYS_GET_OUTc to True and returns without touching the
    ''' drawing, so callers should test that flag before inserting those blocks.
    ''' </summary>
    Public Sub Khoi_Tao_Block_From_Template()
        Dim DocManager As DocumentCollection = Application.DocumentManager
        Dim ed As Editor = DocManager.MdiActiveDocument.Editor
        Dim a_Db As Database = DocManager.MdiActiveDocument.Database
        ' The side database is created empty (no default drawing contents) and without an attached
        ' document, because ReadDwgFile fills it entirely from the file; the Using block disposes
        ' it on every exit path.
        Using ImportDB As New Database(False, True)

        Dim Template_Str As String = Return_App_Pathc() & "Data\Template.dwg"
        ' Exit Sub here leaves the Using block, so ImportDB is still disposed; the flag stays True
        ' until a later successful run resets it.
        If Not System.IO.File.Exists(Template_Str) Then MsgBox("Không tìm thấy file 'Template.dwg'!" & Template_Str, MsgBoxStyle.Critical, "Lỗi:") : SYS_GET_OUTc = True : Exit Sub
        ' Opened with shared read access and code-page conversion allowed; the empty string is the
        ' password argument.
        ImportDB.ReadDwgFile(Template_Str, IO.FileShare.Read, True, "")

        ' Collects the ids to clone; the transaction below only reads the template, and the copy
        ' happens after it ends.
        Dim blockIds As New ObjectIdCollection
        Dim tm As DatabaseServices.TransactionManager = ImportDB.TransactionManager
        ' The transaction is never committed; it only opens records for reading, so ending it
        ' without Commit changes nothing in either database.
        Using tr As Transaction = tm.StartTransaction()
            Dim bt As BlockTable = tm.GetObject(ImportDB.BlockTableId, OpenMode.ForRead, False)
            For Each btrId As ObjectId In bt
                Dim btr As BlockTableRecord = tm.GetObject(btrId, OpenMode.ForRead, False)
                ' Layout records such as model and paper space, and anonymous blocks whose names
                ' begin with '*', fall into the empty branch; only ordinary named definitions
                ' reach blockIds.
                If btr.IsLayout OrElse btr.IsAnonymous Then
                Else
                    blockIds.Add(btrId)
                End If
            Next
        End Using

        ' IdMapping records source-to-clone id pairs during the copy; it is not read afterwards
        ' here.
        Dim mapping As New IdMapping()
        ' Clones into the active drawing's block table. With DuplicateRecordCloning.Replace, a
        ' definition already present under the same name is overwritten by the template's version,
        ' so a rerun refreshes the blocks rather than failing or keeping the old ones. The last
        ' argument asks for id translation to happen now rather than being deferred.
        ImportDB.WblockCloneObjects(blockIds, a_Db.BlockTableId, mapping, DuplicateRecordCloning.Replace, False)

        End Using
        ' Reached only after the clone returned; an exception from ReadDwgFile or the clone
        ' propagates and leaves the flag unchanged.
        SYS_GET_OUTc = False
    End Sub

    ' Tao kieu dimension style cho Sub
    Public Sub Create_Dim_Style_Subc(ByVal Draw_Scale As Integer)
        ' Builds a dimension style named "S.DIM25." followed by the scale, e.g. Draw_Scale 50
        ' gives "S.DIM25.50". Creation is skipped when the table already has an entry under the
        ' name held in SYS_DIMSTYLE_SUBcc; the existence check uses that shared value, not
        ' tDimStyleName.
        Dim tDimStyleName As String = "S.DIM25" & "." & Draw_Scale
        Dim acDoc As Document = Application.DocumentManager.MdiActiveDocument
        Dim acCurDb As Database = acDoc.Database

        Using acTrans As Transaction = acCurDb.TransactionManager.StartTransaction()
            Dim acBlkTbl As BlockTable
            acBlkTbl = acTrans.GetObject(acCurDb.BlockTableId, OpenMode.ForRead)

            Dim acBlkTblRec As BlockTableRecord
            acBlkTblRec = acTrans.GetObject(acBlkTbl(BlockTableRecord.ModelSpace), OpenMode.ForRead)

            Dim objDimstyleTbl As DimStyleTable = acTrans.GetObject(acCurDb.DimStyleTableId, OpenMode.ForRead)

            ' An existing style is left as it is, so new settings below never reach drawings that
            ' already have one under that name.
            If objDimstyleTbl.Has(SYS_DIMSTYLE_SUBcc) Then
            Else

                ' The S.STEXT entry is looked up by name below, so that text style has to be
                ' present in the drawing before this runs.
                Dim acTextStyleTbl As TextStyleTable = acTrans.GetObject(acCurDb.TextStyleTableId, OpenMode.ForRead)

                ' The table was opened for read; adding a record needs it write-enabled, and the
                ' guard avoids upgrading an object that is already open for write.
                If Not objDimstyleTbl.IsWriteEnabled Then objDimstyleTbl.UpgradeOpen()

                Dim objDimStyleTblRec As DimStyleTableRecord = New DimStyleTableRecord

                objDimStyleTblRec.Name = tDimStyleName
                With objDimStyleTblRec
                    ' Dimension text uses the S.STEXT style at height 62.5, the same height the
                    ' small-text helpers further down use.
                    .Dimtxsty = acTextStyleTbl.Item("S.STEXT")
                    .Dimclrt = Autodesk.AutoCAD.Colors.Color.FromColorIndex(Autodesk.AutoCAD.Colors.ColorMethod.ByColor, 60)  ' mau chu mau vang
                    .Dimtxt = 62.5
                    ' Integer / Integer with the / operator yields a Double, so the linear factor
                    ' can be fractional. Draw_Scale 50 gives 2.0, so a 1000-unit segment is
                    ' labelled 2000. Draw_Scale 25 gives 1.0 and 10 gives 0.4. A Draw_Scale of 0
                    ' gives factor 0, so every label reads zero.
                    .Dimlfac = Draw_Scale / 25
                    .Dimaltd = 0
                    .Dimalttd = 0
                    .Dimalttz = 13
                    .Dimaltz = 13
                    ' Both the overall arrowhead and the first arrowhead use the "_ArchTick"
                    ' block, so that entry must be in the block table for these lookups to
                    ' succeed.
                    .Dimblk = acBlkTbl("_ArchTick")
                    .Dimblk1 = acBlkTbl("_ArchTick")
                    .Dimasz = 40
                    .Dimcen = 0
                    .Dimclrd = Autodesk.AutoCAD.Colors.Color.FromColorIndex(Autodesk.AutoCAD.Colors.ColorMethod.ByColor, 251)  ' mau xam
                    .Dimdle = 25
                    ' Dimtofl draws the dimension line between the extension lines even when the
                    ' text ends up outside them.
                    .Dimtofl = True
                    .Dimdli = 25
                    .Dimclre = Autodesk.AutoCAD.Colors.Color.FromColorIndex(Autodesk.AutoCAD.Colors.ColorMethod.ByColor, 251)  ' mau xam
                    .Dimexe = 30
                    ' Extension lines start exactly at the measured points with zero offset, and
                    ' run 30 past the dimension line.
                    .Dimexo = 0
                    .Dimtmove = 2
                    ' Zero decimal places for primary values; the tolerance setting below matches
                    ' it.
                    .Dimdec = 0
                    ' Dimtix keeps the text between the extension lines even when the gap is
                    ' narrow.
                    .Dimtix = True
                    .Dimtih = False
                    .Dimgap = 25
                    .Dimtoh = False
                    ' Dimtad 1 places the text above the dimension line rather than centred on it,
                    ' with the 25 gap set just above.
                    .Dimtad = 1
                    .Dimtdec = 0
                    .Dimtzin = 13
                    .Dimzin = 13
                End With

                ' Add must come first so the record gets its id and owner from the table.
                ' AddNewlyCreatedDBObject then lets the transaction track it, so Commit keeps it
                ' and an abort drops it.
                objDimstyleTbl.Add(objDimStyleTblRec)
                acTrans.AddNewlyCreatedDBObject(objDimStyleTblRec, True)
            End If
            ' Commit runs on both branches; when the style already exists nothing was modified, so
            ' it only closes the objects opened for read.
            acTrans.Commit()
        End Using
    End Sub

    ' Nhap toa do diem
    Public Function Get_Pointc(ByVal tText) As Point3d
        ' Prompts for a point with tText as the message on a new line. On Cancel it sets
        ' SYS_GET_OUTc to True and returns Nothing, which for the Point3d structure is the origin,
        ' so callers must test the flag rather than the point. Any other status clears the flag
        ' and returns whatever Value holds.
        Dim acDoc As Document = Application.DocumentManager.MdiActiveDocument

        Dim PtResults As PromptPointResult
        Dim PtOptions As PromptPointOptions

        ' The message starts with vbLf so the prompt begins on a fresh command-line row.
        PtOptions = New PromptPointOptions("")
        PtOptions.Message = vbLf & tText

        PtResults = acDoc.Editor.GetPoint(PtOptions)
        Dim ptStart As Point3d = PtResults.Value

        If PtResults.Status = PromptStatus.Cancel Then SYS_GET_OUTc = True : Return Nothing
        SYS_GET_OUTc = False
        Return ptStart
    End Function

    ''' <summary>
    ''' Both parameters are untyped, so the assignments are late-bound and resolved by member name
    ''' at run time. Setting TextStyle is tried first; if that throws, the same value is assigned to
    ''' TextStyleID, which late binding matches without regard to case. An exception from the
    ''' fallback is not caught and reaches the caller. Every text helper below passes a DBText and a
    ''' text style ObjectId.
    ''' </summary>
    Public Sub SET_TEXT_STYLEc(ByVal acText, ByVal TextTypeTable)
        Try
            acText.TextStyle = TextTypeTable
        Catch ex As System.Exception
            acText.TextStyleID = TextTypeTable
        End Try
    End Sub

    '=================================================
    '====================== LINE =====================
    '=================================================

    Public Sub Add_Linec_with_Color(ByVal X1 As Decimal, ByVal Y1 As Decimal, ByVal X2 As Decimal, ByVal Y2 As Decimal, ByVal tLayer As String, ByVal tColor_ID As Integer)
        ' Draws one line on tLayer with an explicit colour index. A zero-length segment, where
        ' both ends are equal, is skipped, so no degenerate entity is created. Decimal coordinates
        ' widen to Double in Point3d. Each call commits on its own, so an exception in a later
        ' call does not undo earlier ones.
        If X1 = X2 And Y1 = Y2 Then Exit Sub
        Dim acDoc As Document = Application.DocumentManager.MdiActiveDocument
        Dim acCurDb As Database = acDoc.Database

        Using acTrans As Transaction = acCurDb.TransactionManager.StartTransaction()
            Dim acBlkTbl As BlockTable
            acBlkTbl = acTrans.GetObject(acCurDb.BlockTableId, OpenMode.ForRead)

            Dim acBlkTblRec As BlockTableRecord
            ' Model space is opened for write because entities are appended to it; the block table
            ' itself only needs reading.
            acBlkTblRec = acTrans.GetObject(acBlkTbl(BlockTableRecord.ModelSpace), OpenMode.ForWrite)

            Dim tLine As Line = New Line(New Point3d(X1, Y1, 0), New Point3d(X2, Y2, 0))

            ' Drawing defaults are applied first, so the explicit Layer and ColorIndex assignments
            ' that follow override them.
            tLine.SetDatabaseDefaults()
            tLine.Layer = tLayer
            ' ColorIndex overrides the layer colour for this one line; the other line helpers
            ' leave colour at the default.
            tLine.ColorIndex = tColor_ID

            ' AppendEntity gives the line an id in model space, and AddNewlyCreatedDBObject lets
            ' the transaction track it so Commit writes it. The same pair of steps appears in
            ' every drawing helper below.
            acBlkTblRec.AppendEntity(tLine)
            acTrans.AddNewlyCreatedDBObject(tLine, True)

            acTrans.Commit()
        End Using
    End Sub

    ''' <summary>
    ''' Same as Add_Linec_with_Color, but the colour stays at the default set by
    ''' SetDatabaseDefaults. The grid-bubble and marker helpers use it for their legs, stems and
    ''' shelves.
    ''' </summary>
    Public Sub Add_Linec(ByVal X1 As Decimal, ByVal Y1 As Decimal, ByVal X2 As Decimal, ByVal Y2 As Decimal, ByVal tLayer As String)
        If X1 = X2 And Y1 = Y2 Then Exit Sub
        Dim acDoc As Document = Application.DocumentManager.MdiActiveDocument
        Dim acCurDb As Database = acDoc.Database

        Using acTrans As Transaction = acCurDb.TransactionManager.StartTransaction()
            Dim acBlkTbl As BlockTable
            acBlkTbl = acTrans.GetObject(acCurDb.BlockTableId, OpenMode.ForRead)

            Dim acBlkTblRec As BlockTableRecord
            acBlkTblRec = acTrans.GetObject(acBlkTbl(BlockTableRecord.ModelSpace), OpenMode.ForWrite)

            Dim tLine As Line = New Line(New Point3d(X1, Y1, 0), New Point3d(X2, Y2, 0))

            tLine.SetDatabaseDefaults()
            tLine.Layer = tLayer

            acBlkTblRec.AppendEntity(tLine)
            acTrans.AddNewlyCreatedDBObject(tLine, True)

            acTrans.Commit()
        End Using
    End Sub

    ''' <summary>
    ''' Same as Add_Linec with an added linetype name. That linetype has to be loaded in the drawing
    ''' for the assignment to be accepted.
    ''' </summary>
    Public Sub Add_Linec_with_LineType(ByVal X1 As Decimal, ByVal Y1 As Decimal, ByVal X2 As Decimal, ByVal Y2 As Decimal, ByVal tLayer As String, ByVal tLineType As String)
        If X1 = X2 And Y1 = Y2 Then Exit Sub
        Dim acDoc As Document = Application.DocumentManager.MdiActiveDocument
        Dim acCurDb As Database = acDoc.Database

        Using acTrans As Transaction = acCurDb.TransactionManager.StartTransaction()
            Dim acBlkTbl As BlockTable
            acBlkTbl = acTrans.GetObject(acCurDb.BlockTableId, OpenMode.ForRead)

            Dim acBlkTblRec As BlockTableRecord
            acBlkTblRec = acTrans.GetObject(acBlkTbl(BlockTableRecord.ModelSpace), OpenMode.ForWrite)

            Dim tLine As Line = New Line(New Point3d(X1, Y1, 0), New Point3d(X2, Y2, 0))

            tLine.SetDatabaseDefaults()
            tLine.Layer = tLayer
            tLine.Linetype = tLineType

            acBlkTblRec.AppendEntity(tLine)
            acTrans.AddNewlyCreatedDBObject(tLine, True)

            acTrans.Commit()
        End Using
    End Sub

    '=====================================================
    '====================== POLY LINE ====================
    '=====================================================

    Public Sub Add_PLinec(ByVal pArray As ArrayList, ByVal tLayer As String)
        ' Builds one open lightweight polyline through the Point2d items of pArray in list order,
        ' with straight segments (bulge 0) and zero start and end widths. An empty list draws
        ' nothing. Closed is never set, so a closed outline has to repeat its first point at the
        ' end, as Add_Rectangule does.
        Dim acDoc As Document = Application.DocumentManager.MdiActiveDocument
        Dim acCurDb As Database = acDoc.Database

        If pArray.Count = 0 Then Exit Sub

        Using acTrans As Transaction = acCurDb.TransactionManager.StartTransaction()
            Dim acBlkTbl As BlockTable
            acBlkTbl = acTrans.GetObject(acCurDb.BlockTableId, OpenMode.ForRead)

            Dim acBlkTblRec As BlockTableRecord
            acBlkTblRec = acTrans.GetObject(acBlkTbl(BlockTableRecord.ModelSpace), OpenMode.ForWrite)

            Dim acPoly As Polyline = New Polyline()

            acPoly.SetDatabaseDefaults()

            For i As Integer = 0 To pArray.Count - 1
                ' Each item is converted from Object to Point2d; an item of another type makes
                ' this conversion throw inside the transaction, and nothing is committed.
                Dim p2dVertex2 As Point2d = pArray(i)
                ' Vertex index i equals the list index, so each vertex is appended after the
                ' previous one.
                acPoly.AddVertexAt(i, p2dVertex2, 0, 0, 0)
            Next

            acPoly.Layer = tLayer

            acBlkTblRec.AppendEntity(acPoly)
            acTrans.AddNewlyCreatedDBObject(acPoly, True)

            acTrans.Commit()
        End Using
    End Sub

    ''' <summary>
    ''' Draws an axis-aligned rectangle as a five-vertex polyline whose last vertex repeats the
    ''' first. Example: X1 = 100, Y1 = 200, W = 300, H = 50 gives (100,200), (400,200), (400,250),
    ''' (100,250), (100,200). A negative W or H draws to the left of or below the start corner. With
    ''' W and H both zero the five points coincide, since no guard applies here.
    ''' </summary>
    Public Sub Add_Rectangule(ByVal X1 As Decimal, ByVal Y1 As Decimal, ByVal W As Decimal, ByVal H As Decimal, ByVal tLayer As String)
        Dim pArray As New ArrayList
        Dim p As Point2d

        p = New Point2d(X1, Y1)
        pArray.Add(p)

        p = New Point2d(X1 + W, Y1)
        pArray.Add(p)

        p = New Point2d(X1 + W, Y1 + H)
        pArray.Add(p)

        p = New Point2d(X1, Y1 + H)
        pArray.Add(p)

        p = New Point2d(X1, Y1)
        pArray.Add(p)

        Add_PLinec(pArray, tLayer)

    End Sub

    '==================================================
    '================== BREAK LINE ====================
    '==================================================

    ' Break theo truc X
    Public Sub Add_BreakLineXc(ByVal tX1, ByVal tX2, ByVal Y)
        ' Draws a horizontal break-line symbol at height Y between tX1 and tX2, in either order.
        ' The line overruns each end by R = 25. At the midpoint it zig-zags: up 25, then
        ' diagonally to 25 below across a horizontal run of T = 6.25, then back to the line.
        ' Example: tX1 = 1000, tX2 = 0, Y = 500 gives (-25,500), (496.875,500), (496.875,525),
        ' (503.125,475), (503.125,500), (1025,500). The parameters are untyped, so this arithmetic
        ' is late-bound.
        Dim acDoc As Document = Application.DocumentManager.MdiActiveDocument
        Dim acCurDb As Database = acDoc.Database

        Using acTrans As Transaction = acCurDb.TransactionManager.StartTransaction()
            Dim acBlkTbl As BlockTable
            acBlkTbl = acTrans.GetObject(acCurDb.BlockTableId, OpenMode.ForRead)

            Dim acBlkTblRec As BlockTableRecord
            acBlkTblRec = acTrans.GetObject(acBlkTbl(BlockTableRecord.ModelSpace), OpenMode.ForWrite)

            ' Min and Max order the ends, so the 25 overrun always points outward whatever the
            ' argument order.
            Dim X1 = Math.Min(tX1, tX2)
            Dim X2 = Math.Max(tX1, tX2)
            Dim acPoly As Polyline = New Polyline()
            Dim XC As Decimal = (X1 + X2) / 2
            Dim T As Decimal = 6.25
            Dim R As Decimal = 25

            acPoly.SetDatabaseDefaults()

            acPoly.AddVertexAt(0, New Point2d(X1 - R, Y), 0, 0, 0)
            acPoly.AddVertexAt(1, New Point2d(XC - T / 2, Y), 0, 0, 0)
            acPoly.AddVertexAt(2, New Point2d(XC - T / 2, Y + R), 0, 0, 0)
            acPoly.AddVertexAt(3, New Point2d(XC + T / 2, Y - R), 0, 0, 0)
            acPoly.AddVertexAt(4, New Point2d(XC + T / 2, Y), 0, 0, 0)
            acPoly.AddVertexAt(5, New Point2d(X2 + R, Y), 0, 0, 0)

            ' Layer and colour are fixed here rather than passed in, unlike the generic line
            ' helpers.
            acPoly.Layer = "LA.BT"
            acPoly.ColorIndex = 251

            acBlkTblRec.AppendEntity(acPoly)
            acTrans.AddNewlyCreatedDBObject(acPoly, True)

            acTrans.Commit()
        End Using
    End Sub

    ' Break theo truc Y
    Public Sub Add_BreakLineYc(ByVal X, ByVal tY1, ByVal tY2)
        ' Vertical counterpart of Add_BreakLineXc, with the two constants' roles swapped. T = 25
        ' is both the end overrun and the sideways swing, and R = 6.25 is the vertical run of the
        ' zig-zag. Example: X = 0, tY1 = 0, tY2 = 1000 gives (0,-25), (0,496.875), (-25,496.875),
        ' (25,503.125), (0,503.125), (0,1025).
        Dim acDoc As Document = Application.DocumentManager.MdiActiveDocument
        Dim acCurDb As Database = acDoc.Database

        Using acTrans As Transaction = acCurDb.TransactionManager.StartTransaction()
            Dim acBlkTbl As BlockTable
            acBlkTbl = acTrans.GetObject(acCurDb.BlockTableId, OpenMode.ForRead)

            Dim acBlkTblRec As BlockTableRecord
            acBlkTblRec = acTrans.GetObject(acBlkTbl(BlockTableRecord.ModelSpace), OpenMode.ForWrite)

            Dim Y1 = Math.Min(tY1, tY2)
            Dim Y2 = Math.Max(tY1, tY2)
            Dim acPoly As Polyline = New Polyline()
            Dim YC As Decimal = (Y1 + Y2) / 2
            Dim T As Decimal = 25
            Dim R As Decimal = 6.25

            acPoly.SetDatabaseDefaults()

            acPoly.AddVertexAt(0, New Point2d(X, Y1 - T), 0, 0, 0)
            acPoly.AddVertexAt(1, New Point2d(X, YC - R / 2), 0, 0, 0)
            acPoly.AddVertexAt(2, New Point2d(X - T, YC - R / 2), 0, 0, 0)
            acPoly.AddVertexAt(3, New Point2d(X + T, YC + R / 2), 0, 0, 0)
            acPoly.AddVertexAt(4, New Point2d(X, YC + R / 2), 0, 0, 0)
            acPoly.AddVertexAt(5, New Point2d(X, Y2 + T), 0, 0, 0)

            acPoly.Layer = "LA.BT"
            acPoly.ColorIndex = 251

            acBlkTblRec.AppendEntity(acPoly)
            acTrans.AddNewlyCreatedDBObject(acPoly, True)

            acTrans.Commit()
        End Using
    End Sub

    '=====================================================
    '====================== DIM STYLE ====================
    '=====================================================

    Public Sub Add_DimXc(ByVal X1, ByVal X2, ByVal Y, ByVal DY)
        ' Adds an aligned dimension between (X1, Y) and (X2, Y), so it measures a horizontal
        ' distance. DY sets how far above (positive) or below (negative) the dimension line sits.
        ' Equal X values draw nothing. The style "S.DIM25" must already exist for the lookup
        ' below.
        Dim acDoc As Document = Application.DocumentManager.MdiActiveDocument
        Dim acCurDb As Database = acDoc.Database

        If X1 = X2 Then Exit Sub

        Using acTrans As Transaction = acCurDb.TransactionManager.StartTransaction()
            Dim acBlkTbl As BlockTable
            acBlkTbl = acTrans.GetObject(acCurDb.BlockTableId, OpenMode.ForRead)

            Dim acBlkTblRec As BlockTableRecord
            acBlkTblRec = acTrans.GetObject(acBlkTbl(BlockTableRecord.ModelSpace), OpenMode.ForWrite)

            Dim tDimStyle As DimStyleTable = acTrans.GetObject(acCurDb.DimStyleTableId, OpenMode.ForRead)

            Dim tAlDim As AlignedDimension = New AlignedDimension()

            tAlDim.SetDatabaseDefaults()

            tAlDim.XLine1Point = New Point3d(X1, Y, 0)
            tAlDim.XLine2Point = New Point3d(X2, Y, 0)
            ' The measured points lie on a horizontal line, so only the offset DY of this point
            ' decides where the dimension line sits; X2 just places the point on it.
            tAlDim.DimLinePoint = New Point3d(X2, Y + DY, 0)

            ' The style is assigned after SetDatabaseDefaults, so it replaces the drawing's
            ' current dimension style for this entity.
            tAlDim.DimensionStyle = tDimStyle.Item("S.DIM25")
            tAlDim.Layer = "LA.DIM"

            acBlkTblRec.AppendEntity(tAlDim)
            acTrans.AddNewlyCreatedDBObject(tAlDim, True)
            acTrans.Commit()
        End Using
    End Sub

    ''' <summary>
    ''' Vertical counterpart of Add_DimXc. It measures between (X, Y1) and (X, Y2), with the
    ''' dimension line offset by DX to the right (positive) or left (negative). Equal Y values draw
    ''' nothing. Example: X = 0, Y1 = 0, Y2 = 3000, DX = -400 puts the dimension line at X = -400.
    ''' </summary>
    Public Sub Add_DimYc(ByVal X, ByVal Y1, ByVal Y2, ByVal DX)
        Dim acDoc As Document = Application.DocumentManager.MdiActiveDocument
        Dim acCurDb As Database = acDoc.Database

        If Y1 = Y2 Then Exit Sub

        Using acTrans As Transaction = acCurDb.TransactionManager.StartTransaction()
            Dim acBlkTbl As BlockTable
            acBlkTbl = acTrans.GetObject(acCurDb.BlockTableId, OpenMode.ForRead)

            Dim acBlkTblRec As BlockTableRecord
            acBlkTblRec = acTrans.GetObject(acBlkTbl(BlockTableRecord.ModelSpace), OpenMode.ForWrite)

            Dim tDimStyle As DimStyleTable = acTrans.GetObject(acCurDb.DimStyleTableId, OpenMode.ForRead)

            Dim tAlDim As AlignedDimension = New AlignedDimension()

            tAlDim.SetDatabaseDefaults()

            tAlDim.XLine1Point = New Point3d(X, Y1, 0)
            tAlDim.XLine2Point = New Point3d(X, Y2, 0)
            tAlDim.DimLinePoint = New Point3d(X + DX, Y1, 0)

            tAlDim.DimensionStyle = tDimStyle.Item("S.DIM25")
            tAlDim.Layer = "LA.DIM"

            acBlkTblRec.AppendEntity(tAlDim)
            acTrans.AddNewlyCreatedDBObject(tAlDim, True)
            acTrans.Commit()
        End Using
    End Sub

    ''' <summary>
    ''' General aligned dimension between two arbitrary points. Because the measured line can be
    ''' sloped, the dimension line runs parallel to it through the third point (X3, Y3).
    ''' </summary>
    Public Sub Add_Dim_XY(ByVal X1, ByVal Y1, ByVal X2, ByVal Y2, ByVal X3, ByVal Y3)
        Dim acDoc As Document = Application.DocumentManager.MdiActiveDocument
        Dim acCurDb As Database = acDoc.Database

        Using acTrans As Transaction = acCurDb.TransactionManager.StartTransaction()
            Dim acBlkTbl As BlockTable
            acBlkTbl = acTrans.GetObject(acCurDb.BlockTableId, OpenMode.ForRead)

            Dim acBlkTblRec As BlockTableRecord
            acBlkTblRec = acTrans.GetObject(acBlkTbl(BlockTableRecord.ModelSpace), OpenMode.ForWrite)

            Dim tDimStyle As DimStyleTable = acTrans.GetObject(acCurDb.DimStyleTableId, OpenMode.ForRead)

            Dim tAlDim As AlignedDimension = New AlignedDimension()

            tAlDim.SetDatabaseDefaults()

            tAlDim.XLine1Point = New Point3d(X1, Y1, 0)
            tAlDim.XLine2Point = New Point3d(X2, Y2, 0)
            tAlDim.DimLinePoint = New Point3d(X3, Y3, 0)

            tAlDim.DimensionStyle = tDimStyle.Item("S.DIM25")
            tAlDim.Layer = "LA.DIM"

            acBlkTblRec.AppendEntity(tAlDim)
            acTrans.AddNewlyCreatedDBObject(tAlDim, True)
            acTrans.Commit()
        End Using
    End Sub

    ''' <summary>
    ''' Same as Add_DimYc, but it uses the style whose name is held in SYS_DIMSTYLE_SUBcc, the same
    ''' value Create_Dim_Style_Subc checks. That style must exist when this runs.
    ''' </summary>
    Public Sub Add_DimYc_Sub(ByVal X, ByVal Y1, ByVal Y2, ByVal DX)
        Dim acDoc As Document = Application.DocumentManager.MdiActiveDocument
        Dim acCurDb As Database = acDoc.Database

        If Y1 = Y2 Then Exit Sub

        Using acTrans As Transaction = acCurDb.TransactionManager.StartTransaction()
            Dim acBlkTbl As BlockTable
            acBlkTbl = acTrans.GetObject(acCurDb.BlockTableId, OpenMode.ForRead)

            Dim acBlkTblRec As BlockTableRecord
            acBlkTblRec = acTrans.GetObject(acBlkTbl(BlockTableRecord.ModelSpace), OpenMode.ForWrite)

            Dim tDimStyle As DimStyleTable = acTrans.GetObject(acCurDb.DimStyleTableId, OpenMode.ForRead)

            Dim tAlDim As AlignedDimension = New AlignedDimension()

            tAlDim.SetDatabaseDefaults()

            tAlDim.XLine1Point = New Point3d(X, Y1, 0)
            tAlDim.XLine2Point = New Point3d(X, Y2, 0)
            tAlDim.DimLinePoint = New Point3d(X + DX, Y1, 0)

            tAlDim.DimensionStyle = tDimStyle.Item(SYS_DIMSTYLE_SUBcc)
            tAlDim.Layer = "LA.DIM"

            acBlkTblRec.AppendEntity(tAlDim)
            acTrans.AddNewlyCreatedDBObject(tAlDim, True)
            acTrans.Commit()
        End Using
    End Sub


    '=================================================
    '====================== BLOCK ====================
    '=================================================

    Public Sub Add_Frame_Block_1(ByVal X As Decimal, ByVal Y As Decimal)  ' Tam
        ' Inserts the "FRAME_BLOCK_1" definition at (X, Y), explodes it into model space and
        ' erases the reference, so only its component entities remain and each can be edited on
        ' its own. The definition must already be in the drawing, for instance copied in by
        ' Khoi_Tao_Block_From_Template.
        Dim DocManager As DocumentCollection = Application.DocumentManager
        Dim acDoc As Document = DocManager.MdiActiveDocument
        Dim acad_DB As Database = acDoc.Database

        Using acTrans As Transaction = acad_DB.TransactionManager.StartTransaction()
            Dim acBlkTbl As BlockTable
            acBlkTbl = acTrans.GetObject(acad_DB.BlockTableId, OpenMode.ForRead)

            Dim acBlkTblRec As BlockTableRecord
            acBlkTblRec = acTrans.GetObject(acBlkTbl(BlockTableRecord.ModelSpace), OpenMode.ForWrite)

            Dim acBlockTableitemID As ObjectId = acBlkTbl.Item("FRAME_BLOCK_1")
            Dim acBlockReference As BlockReference = New BlockReference(New Point3d(X, Y, 0), acBlockTableitemID)

            acBlockReference.Layer = "LA.TEXT"

            acBlkTblRec.AppendEntity(acBlockReference)
            acTrans.AddNewlyCreatedDBObject(acBlockReference, True)

            ' ExplodeToOwnerSpace adds the pieces to the reference's owner, model space, so the
            ' reference must be appended first. Erasing it afterwards, in the same transaction,
            ' leaves only the pieces.
            acBlockReference.ExplodeToOwnerSpace()
            acBlockReference.Erase()

            acTrans.Commit()
        End Using
    End Sub

    ''' <summary>
    ''' Picks a block name from the shared setting SYS_Vi_Tri_Noi_Thep, adds the suffix from
    ''' Get_SYS_Frame_Cy(), then inserts, explodes and erases as in Add_Frame_Block_1.
    ''' </summary>
    Public Sub Add_Frame_Block_2(ByVal X As Decimal, ByVal Y As Decimal)  ' Cot
        Const BlockName = "FRAME_BLOCK_2_"
        Dim DocManager As DocumentCollection = Application.DocumentManager
        Dim acDoc As Document = DocManager.MdiActiveDocument
        Dim acad_DB As Database = acDoc.Database

        Using acTrans As Transaction = acad_DB.TransactionManager.StartTransaction()
            Dim acBlkTbl As BlockTable
            acBlkTbl = acTrans.GetObject(acad_DB.BlockTableId, OpenMode.ForRead)

            Dim acBlkTblRec As BlockTableRecord
            acBlkTblRec = acTrans.GetObject(acBlkTbl(BlockTableRecord.ModelSpace), OpenMode.ForWrite)

            Dim tString1 As String = BlockName
            ' GiuaCot picks "FRAME_BLOCK_2_" plus the suffix, and ChanCot picks "FRAME_BLOCK_21_"
            ' plus the suffix. For a suffix of "3" this gives "FRAME_BLOCK_2_3" or
            ' "FRAME_BLOCK_21_3". Any other value keeps the bare prefix "FRAME_BLOCK_2_", which
            ' then has to exist as a block name itself.
            Select Case SYS_Vi_Tri_Noi_Thep
                Case ViTriNoiThep.GiuaCot
                    tString1 = BlockName & Get_SYS_Frame_Cy()
                Case ViTriNoiThep.ChanCot
                    tString1 = "FRAME_BLOCK_21_" & Get_SYS_Frame_Cy()
            End Select

            ' A name with no matching definition makes this lookup fail, and the transaction ends
            ' without drawing anything.
            Dim acBlockTableitemID As ObjectId = acBlkTbl.Item(tString1)
            Dim acBlockReference As BlockReference = New BlockReference(New Point3d(X, Y, 0), acBlockTableitemID)

            acBlockReference.Layer = "LA.KHAC"

            acBlkTblRec.AppendEntity(acBlockReference)
            acTrans.AddNewlyCreatedDBObject(acBlockReference, True)

            acBlockReference.ExplodeToOwnerSpace()
            acBlockReference.Erase()

            acTrans.Commit()
        End Using
    End Sub

    ''' <summary>
    ''' Same pattern as Add_Frame_Block_2, using the "FRAME_BLOCK_3_" and "FRAME_BLOCK_31_"
    ''' families.
    ''' </summary>
    Public Sub Add_Frame_Block_3(ByVal X As Decimal, ByVal Y As Decimal)  ' Cot
        Const BlockName = "FRAME_BLOCK_3_"
        Dim DocManager As DocumentCollection = Application.DocumentManager
        Dim acDoc As Document = DocManager.MdiActiveDocument
        Dim acad_DB As Database = acDoc.Database

        Using acTrans As Transaction = acad_DB.TransactionManager.StartTransaction()
            Dim acBlkTbl As BlockTable
            acBlkTbl = acTrans.GetObject(acad_DB.BlockTableId, OpenMode.ForRead)

            Dim acBlkTblRec As BlockTableRecord
            acBlkTblRec = acTrans.GetObject(acBlkTbl(BlockTableRecord.ModelSpace), OpenMode.ForWrite)

            Dim tString1 As String = BlockName
            ' Any other value of SYS_Vi_Tri_Noi_Thep falls through with the bare prefix, as in
            ' Add_Frame_Block_2.
            Select Case SYS_Vi_Tri_Noi_Thep
                Case ViTriNoiThep.GiuaCot
                    tString1 = BlockName & Get_SYS_Frame_Cy()
                Case ViTriNoiThep.ChanCot
                    tString1 = "FRAME_BLOCK_31_" & Get_SYS_Frame_Cy()
            End Select

            Dim acBlockTableitemID As ObjectId = acBlkTbl.Item(tString1)
            Dim acBlockReference As BlockReference = New BlockReference(New Point3d(X, Y, 0), acBlockTableitemID)

            acBlockReference.Layer = "LA.KHAC"

            acBlkTblRec.AppendEntity(acBlockReference)
            acTrans.AddNewlyCreatedDBObject(acBlockReference, True)

            acBlockReference.ExplodeToOwnerSpace()
            acBlockReference.Erase()

            acTrans.Commit()
        End Using
    End Sub

    ''' <summary>
    ''' Same pattern, but the names carry no suffix: "FRAME_BLOCK_4" for GiuaCot and any unmatched
    ''' value, and "FRAME_BLOCK_41" for ChanCot.
    ''' </summary>
    Public Sub Add_Frame_Block_4(ByVal X As Decimal, ByVal Y As Decimal)  ' Cot
        Const BlockName = "FRAME_BLOCK_4"
        Dim DocManager As DocumentCollection = Application.DocumentManager
        Dim acDoc As Document = DocManager.MdiActiveDocument
        Dim acad_DB As Database = acDoc.Database

        Using acTrans As Transaction = acad_DB.TransactionManager.StartTransaction()
            Dim acBlkTbl As BlockTable
            acBlkTbl = acTrans.GetObject(acad_DB.BlockTableId, OpenMode.ForRead)

            Dim acBlkTblRec As BlockTableRecord
            acBlkTblRec = acTrans.GetObject(acBlkTbl(BlockTableRecord.ModelSpace), OpenMode.ForWrite)

            Dim tString1 As String = BlockName
            Select Case SYS_Vi_Tri_Noi_Thep
                Case ViTriNoiThep.GiuaCot
                    tString1 = BlockName
                Case ViTriNoiThep.ChanCot
                    tString1 = "FRAME_BLOCK_41"
            End Select

            Dim acBlockTableitemID As ObjectId = acBlkTbl.Item(tString1)
            Dim acBlockReference As BlockReference = New BlockReference(New Point3d(X, Y, 0), acBlockTableitemID)

            acBlockReference.Layer = "LA.KHAC"

            acBlkTblRec.AppendEntity(acBlockReference)
            acTrans.AddNewlyCreatedDBObject(acBlockReference, True)

            acBlockReference.ExplodeToOwnerSpace()
            acBlockReference.Erase()

            acTrans.Commit()
        End Using
    End Sub

    ''' <summary>
    ''' Inserts "BLOCK.TC" on layer LA.TC at (X, Y). By default it is exploded and the reference
    ''' erased, as in the frame helpers. Passing explode = False keeps a single block reference,
    ''' which can then be selected or moved as one object.
    ''' </summary>
    Public Sub Add_SNodec(ByVal X As Decimal, ByVal Y As Decimal, Optional ByVal explode As Boolean = True)  ' Cot
        Dim acDoc As Document = Application.DocumentManager.MdiActiveDocument
        Dim acCurDb As Database = acDoc.Database

        Using acTrans As Transaction = acCurDb.TransactionManager.StartTransaction()
            Dim acBlkTbl As BlockTable
            acBlkTbl = acTrans.GetObject(acCurDb.BlockTableId, OpenMode.ForRead)

            Dim acBlkTblRec As BlockTableRecord
            acBlkTblRec = acTrans.GetObject(acBlkTbl(BlockTableRecord.ModelSpace), OpenMode.ForWrite)

            Dim acBlockTableitemID As ObjectId = acBlkTbl.Item("BLOCK.TC")
            Dim acBlockReference As BlockReference = New BlockReference(New Point3d(X, Y, 0), acBlockTableitemID)

            acBlockReference.Layer = "LA.TC"

            acBlkTblRec.AppendEntity(acBlockReference)
            acTrans.AddNewlyCreatedDBObject(acBlockReference, True)
            If explode = True Then
                acBlockReference.ExplodeToOwnerSpace()
                acBlockReference.Erase()
            End If
            acTrans.Commit()
        End Using
    End Sub

    ''' <summary>
    ''' Draws a short 45-degree slash centred on (X, Y). Both ends are offset by 14.0625 on each
    ''' axis, so the line spans 28.125 across and up and is about 39.77 long. Layer and colour are
    ''' fixed.
    ''' </summary>
    Public Sub Add_Stickc(ByVal X As Decimal, ByVal Y As Decimal)
        Dim acDoc As Document = Application.DocumentManager.MdiActiveDocument
        Dim acCurDb As Database = acDoc.Database

        Using acTrans As Transaction = acCurDb.TransactionManager.StartTransaction()
            Dim acBlkTbl As BlockTable
            acBlkTbl = acTrans.GetObject(acCurDb.BlockTableId, OpenMode.ForRead)

            Dim acBlkTblRec As BlockTableRecord
            acBlkTblRec = acTrans.GetObject(acBlkTbl(BlockTableRecord.ModelSpace), OpenMode.ForWrite)

            Dim tLine As Line = New Line(New Point3d(X - 14.0625, Y - 14.0625, 0), New Point3d(X + 14.0625, Y + 14.0625, 0))

            tLine.SetDatabaseDefaults()

            tLine.Layer = "LA.KHAC"
            tLine.ColorIndex = 251

            acBlkTblRec.AppendEntity(tLine)
            acTrans.AddNewlyCreatedDBObject(tLine, True)

            acTrans.Commit()
        End Using
    End Sub

    ''' <summary>
    ''' Same slash as Add_Stickc, but on a layer the caller chooses and with colour index 3.
    ''' </summary>
    Public Sub Add_Stickc_with_Layer(ByVal X As Decimal, ByVal Y As Decimal, ByVal tLayer As String)
        Dim acDoc As Document = Application.DocumentManager.MdiActiveDocument
        Dim acCurDb As Database = acDoc.Database

        Using acTrans As Transaction = acCurDb.TransactionManager.StartTransaction()
            Dim acBlkTbl As BlockTable
            acBlkTbl = acTrans.GetObject(acCurDb.BlockTableId, OpenMode.ForRead)

            Dim acBlkTblRec As BlockTableRecord
            acBlkTblRec = acTrans.GetObject(acBlkTbl(BlockTableRecord.ModelSpace), OpenMode.ForWrite)

            Dim tLine As Line = New Line(New Point3d(X - 14.0625, Y - 14.0625, 0), New Point3d(X + 14.0625, Y + 14.0625, 0))

            tLine.SetDatabaseDefaults()

            tLine.Layer = tLayer
            tLine.ColorIndex = 3

            acBlkTblRec.AppendEntity(tLine)
            acTrans.AddNewlyCreatedDBObject(tLine, True)

            acTrans.Commit()
        End Using
    End Sub

    ''' <summary>
    ''' Circle of radius R centred on (X, Y) on tLayer, with colour from the drawing defaults. The
    ''' grid bubbles call it with R = 80.
    ''' </summary>
    Public Sub Add_Circle(ByVal X As Decimal, ByVal Y As Decimal, ByVal R As Decimal, ByVal tLayer As String)
        Dim acDoc As Document = Application.DocumentManager.MdiActiveDocument
        Dim acCurDb As Database = acDoc.Database

        Using acTrans As Transaction = acCurDb.TransactionManager.StartTransaction()
            Dim acBlkTbl As BlockTable
            acBlkTbl = acTrans.GetObject(acCurDb.BlockTableId, OpenMode.ForRead)

            Dim acBlkTblRec As BlockTableRecord
            acBlkTblRec = acTrans.GetObject(acBlkTbl(BlockTableRecord.ModelSpace), OpenMode.ForWrite)

            Dim tame As Circle = New Circle()

            tame.SetDatabaseDefaults()
            tame.Center = New Point3d(X, Y, 0)
            tame.Radius = R

            tame.Layer = tLayer

            acBlkTblRec.AppendEntity(tame)
            acTrans.AddNewlyCreatedDBObject(tame, True)

            acTrans.Commit()
        End Using
    End Sub

    ''' <summary>
    ''' Circle of fixed radius 62.5 on LA.TEXT, drawn around the tag text by Add_SoThepc and
    ''' Add_SoThepc_R90. Its radius equals the S.STEXT height of the text placed inside it.
    ''' </summary>
    Public Sub Add_Circle_ST(ByVal X As Decimal, ByVal Y As Decimal)
        Dim acDoc As Document = Application.DocumentManager.MdiActiveDocument
        Dim acCurDb As Database = acDoc.Database

        Using acTrans As Transaction = acCurDb.TransactionManager.StartTransaction()
            Dim acBlkTbl As BlockTable
            acBlkTbl = acTrans.GetObject(acCurDb.BlockTableId, OpenMode.ForRead)

            Dim acBlkTblRec As BlockTableRecord
            acBlkTblRec = acTrans.GetObject(acBlkTbl(BlockTableRecord.ModelSpace), OpenMode.ForWrite)

            Dim tame As Circle = New Circle()

            tame.SetDatabaseDefaults()
            tame.Center = New Point3d(X, Y, 0)
            tame.Radius = 62.5

            tame.Layer = "LA.TEXT"
            tame.ColorIndex = 251

            acBlkTblRec.AppendEntity(tame)
            acTrans.AddNewlyCreatedDBObject(tame, True)

            acTrans.Commit()
        End Using
    End Sub

    '=================================================
    '====================== TEXT =====================
    '=================================================

    Public Sub Add_Text_L_SMTextc(ByVal X As Decimal, ByVal Y As Decimal, ByVal tText As String)
        ' Places single-line text at (X, Y) with its default left-baseline justification: S.STEXT,
        ' height 62.5, width factor 0.75, on LA.TEXT. With left justification, Position is the
        ' insertion point; the helpers that change HorizontalMode set AlignmentPoint instead.
        Dim acDoc As Document = Application.DocumentManager.MdiActiveDocument
        Dim acCurDb As Database = acDoc.Database

        Using acTrans As Transaction = acCurDb.TransactionManager.StartTransaction()
            Dim acBlkTbl As BlockTable
            acBlkTbl = acTrans.GetObject(acCurDb.BlockTableId, OpenMode.ForRead)

            Dim acBlkTblRec As BlockTableRecord
            acBlkTblRec = acTrans.GetObject(acBlkTbl(BlockTableRecord.ModelSpace), OpenMode.ForWrite)

            Dim acTextStyleTbl As TextStyleTable = acTrans.GetObject(acCurDb.TextStyleTableId, OpenMode.ForRead)

            Dim acText As DBText = New DBText()

            acText.SetDatabaseDefaults()

            acText.Position = New Point3d(X, Y, 0)
            ' The style id from the text style table is handed to SET_TEXT_STYLEc, which tries the
            ' two property names through late binding.
            SET_TEXT_STYLEc(acText, acTextStyleTbl.Item("S.STEXT"))

            acText.Height = 62.5
            acText.TextString = tText
            acText.WidthFactor = 0.75

            acText.Layer = "LA.TEXT"

            acBlkTblRec.AppendEntity(acText)
            acTrans.AddNewlyCreatedDBObject(acText, True)

            acTrans.Commit()
        End Using
    End Sub

    ''' <summary>
    ''' Same as Add_Text_L_SMTextc, but the caller chooses both height and layer.
    ''' </summary>
    Public Sub Add_Text_L_SMTextc_with_Height_Layer(ByVal X As Decimal, ByVal Y As Decimal, ByVal tText As String, ByVal tHeight As Decimal, ByVal tLayer As String)
        Dim acDoc As Document = Application.DocumentManager.MdiActiveDocument
        Dim acCurDb As Database = acDoc.Database

        Using acTrans As Transaction = acCurDb.TransactionManager.StartTransaction()
            Dim acBlkTbl As BlockTable
            acBlkTbl = acTrans.GetObject(acCurDb.BlockTableId, OpenMode.ForRead)

            Dim acBlkTblRec As BlockTableRecord
            acBlkTblRec = acTrans.GetObject(acBlkTbl(BlockTableRecord.ModelSpace), OpenMode.ForWrite)

            Dim acTextStyleTbl As TextStyleTable = acTrans.GetObject(acCurDb.TextStyleTableId, OpenMode.ForRead)

            Dim acText As DBText = New DBText()

            acText.SetDatabaseDefaults()

            acText.Position = New Point3d(X, Y, 0)
            SET_TEXT_STYLEc(acText, acTextStyleTbl.Item("S.STEXT"))

            acText.Height = tHeight
            acText.TextString = tText
            acText.WidthFactor = 0.75
            acText.Layer = tLayer

            acBlkTblRec.AppendEntity(acText)
            acTrans.AddNewlyCreatedDBObject(acText, True)

            acTrans.Commit()
        End Using
    End Sub

    ''' <summary>
    ''' Same as Add_Text_L_SMTextc, with only the layer chosen by the caller.
    ''' </summary>
    Public Sub Add_Text_L_SMTextc_with_Layer(ByVal X As Decimal, ByVal Y As Decimal, ByVal tText As String, ByVal tLayer As String)
        Dim acDoc As Document = Application.DocumentManager.MdiActiveDocument
        Dim acCurDb As Database = acDoc.Database

        Using acTrans As Transaction = acCurDb.TransactionManager.StartTransaction()
            Dim acBlkTbl As BlockTable
            acBlkTbl = acTrans.GetObject(acCurDb.BlockTableId, OpenMode.ForRead)

            Dim acBlkTblRec As BlockTableRecord
            acBlkTblRec = acTrans.GetObject(acBlkTbl(BlockTableRecord.ModelSpace), OpenMode.ForWrite)

            Dim acTextStyleTbl As TextStyleTable = acTrans.GetObject(acCurDb.TextStyleTableId, OpenMode.ForRead)

            Dim acText As DBText = New DBText()

            acText.SetDatabaseDefaults()

            acText.Position = New Point3d(X, Y, 0)
            SET_TEXT_STYLEc(acText, acTextStyleTbl.Item("S.STEXT"))

            acText.Height = 62.5
            acText.TextString = tText
            acText.WidthFactor = 0.75

            acText.Layer = tLayer

            acBlkTblRec.AppendEntity(acText)
            acTrans.AddNewlyCreatedDBObject(acText, True)

            acTrans.Commit()
        End Using
    End Sub

    ''' <summary>
    ''' Left-justified small text turned a quarter turn counter-clockwise, so it starts at (X, Y)
    ''' and reads upward.
    ''' </summary>
    Public Sub Add_Text_L_SMTextc_with_Layer_R90(ByVal X As Decimal, ByVal Y As Decimal, ByVal tText As String, ByVal tLayer As String)
        Dim acDoc As Document = Application.DocumentManager.MdiActiveDocument
        Dim acCurDb As Database = acDoc.Database

        Using acTrans As Transaction = acCurDb.TransactionManager.StartTransaction()
            Dim acBlkTbl As BlockTable
            acBlkTbl = acTrans.GetObject(acCurDb.BlockTableId, OpenMode.ForRead)

            Dim acBlkTblRec As BlockTableRecord
            acBlkTblRec = acTrans.GetObject(acBlkTbl(BlockTableRecord.ModelSpace), OpenMode.ForWrite)

            Dim acTextStyleTbl As TextStyleTable = acTrans.GetObject(acCurDb.TextStyleTableId, OpenMode.ForRead)

            Dim acText As DBText = New DBText()

            acText.SetDatabaseDefaults()
            ' Rotation is in radians, so PI / 2 is 90 degrees; Imports System.Math lets PI appear
            ' unqualified.
            acText.Rotation = PI / 2

            acText.Position = New Point3d(X, Y, 0)
            SET_TEXT_STYLEc(acText, acTextStyleTbl.Item("S.STEXT"))

            acText.Height = 62.5
            acText.TextString = tText
            acText.WidthFactor = 0.75

            acText.Layer = tLayer

            acBlkTblRec.AppendEntity(acText)
            acTrans.AddNewlyCreatedDBObject(acText, True)

            acTrans.Commit()
        End Using
    End Sub

    ''' <summary>
    ''' Centre-justified small text. For any justification other than left, text is placed by
    ''' AlignmentPoint, so that is set instead of Position; (X, Y) becomes the middle of the
    ''' baseline.
    ''' </summary>
    Public Sub Add_Text_M_SMText_with_Layer(ByVal X As Decimal, ByVal Y As Decimal, ByVal tText As String, ByVal tLayer As String)
        Dim acDoc As Document = Application.DocumentManager.MdiActiveDocument
        Dim acCurDb As Database = acDoc.Database

        Using acTrans As Transaction = acCurDb.TransactionManager.StartTransaction()
            Dim acBlkTbl As BlockTable
            acBlkTbl = acTrans.GetObject(acCurDb.BlockTableId, OpenMode.ForRead)

            Dim acBlkTblRec As BlockTableRecord
            acBlkTblRec = acTrans.GetObject(acBlkTbl(BlockTableRecord.ModelSpace), OpenMode.ForWrite)

            Dim acTextStyleTbl As TextStyleTable = acTrans.GetObject(acCurDb.TextStyleTableId, OpenMode.ForRead)

            Dim acText As DBText = New DBText()

            acText.SetDatabaseDefaults()

            acText.HorizontalMode = TextHorizontalMode.TextCenter

            acText.AlignmentPoint = New Point3d(X, Y, 0)
            SET_TEXT_STYLEc(acText, acTextStyleTbl.Item("S.STEXT"))

            acText.Height = 62.5
            acText.TextString = tText
            acText.WidthFactor = 0.75

            acText.Layer = tLayer

            acBlkTblRec.AppendEntity(acText)
            acTrans.AddNewlyCreatedDBObject(acText, True)

            acTrans.Commit()
        End Using
    End Sub

    ''' <summary>
    ''' Right-justified small text ending at (X, Y), in colour index 60. Add_CosCDc and
    ''' Add_CosCDc_IN use it so their stacked labels line up on the right edge.
    ''' </summary>
    Public Sub Add_Text_R_SMText_with_Layer(ByVal X As Decimal, ByVal Y As Decimal, ByVal tText As String, ByVal tLayer As String)
        Dim acDoc As Document = Application.DocumentManager.MdiActiveDocument
        Dim acCurDb As Database = acDoc.Database

        Using acTrans As Transaction = acCurDb.TransactionManager.StartTransaction()
            Dim acBlkTbl As BlockTable
            acBlkTbl = acTrans.GetObject(acCurDb.BlockTableId, OpenMode.ForRead)

            Dim acBlkTblRec As BlockTableRecord
            acBlkTblRec = acTrans.GetObject(acBlkTbl(BlockTableRecord.ModelSpace), OpenMode.ForWrite)

            Dim acTextStyleTbl As TextStyleTable = acTrans.GetObject(acCurDb.TextStyleTableId, OpenMode.ForRead)

            Dim acText As DBText = New DBText()

            acText.SetDatabaseDefaults()

            acText.HorizontalMode = TextHorizontalMode.TextRight

            acText.AlignmentPoint = New Point3d(X, Y, 0)
            SET_TEXT_STYLEc(acText, acTextStyleTbl.Item("S.STEXT"))

            acText.Height = 62.5
            acText.TextString = tText
            acText.WidthFactor = 0.75

            acText.Layer = tLayer
            acText.ColorIndex = 60

            acBlkTblRec.AppendEntity(acText)

            acTrans.AddNewlyCreatedDBObject(acText, True)

            acTrans.Commit()
        End Using
    End Sub

    ''' <summary>
    ''' Right-justified and rotated 90 degrees, so the text reads upward and ends at (X, Y),
    ''' extending below that point. Unlike Add_Text_R_SMText_with_Layer, it leaves the colour at the
    ''' default.
    ''' </summary>
    Public Sub Add_Text_R_SMText_with_Layer_R90(ByVal X As Decimal, ByVal Y As Decimal, ByVal tText As String, ByVal tLayer As String)
        Dim acDoc As Document = Application.DocumentManager.MdiActiveDocument
        Dim acCurDb As Database = acDoc.Database

        Using acTrans As Transaction = acCurDb.TransactionManager.StartTransaction()
            Dim acBlkTbl As BlockTable
            acBlkTbl = acTrans.GetObject(acCurDb.BlockTableId, OpenMode.ForRead)

            Dim acBlkTblRec As BlockTableRecord
            acBlkTblRec = acTrans.GetObject(acBlkTbl(BlockTableRecord.ModelSpace), OpenMode.ForWrite)

            Dim acTextStyleTbl As TextStyleTable = acTrans.GetObject(acCurDb.TextStyleTableId, OpenMode.ForRead)

            Dim acText As DBText = New DBText()

            acText.SetDatabaseDefaults()

            acText.Rotation = PI / 2

            acText.HorizontalMode = TextHorizontalMode.TextRight

            acText.AlignmentPoint = New Point3d(X, Y, 0)
            SET_TEXT_STYLEc(acText, acTextStyleTbl.Item("S.STEXT"))

            acText.Height = 62.5
            acText.TextString = tText
            acText.WidthFactor = 0.75

            acText.Layer = tLayer

            acBlkTblRec.AppendEntity(acText)

            acTrans.AddNewlyCreatedDBObject(acText, True)

            acTrans.Commit()
        End Using
    End Sub

    ''' <summary>
    ''' Centre-justified S.BTEXT text at height 80 on LA.TEXT in colour 60, with (X, Y) as the
    ''' middle of the baseline.
    ''' </summary>
    Public Sub Add_Text_M_MIDText(ByVal X As Decimal, ByVal Y As Decimal, ByVal tText As String)
        Dim acDoc As Document = Application.DocumentManager.MdiActiveDocument
        Dim acCurDb As Database = acDoc.Database

        Using acTrans As Transaction = acCurDb.TransactionManager.StartTransaction()
            Dim acBlkTbl As BlockTable
            acBlkTbl = acTrans.GetObject(acCurDb.BlockTableId, OpenMode.ForRead)

            Dim acBlkTblRec As BlockTableRecord
            acBlkTblRec = acTrans.GetObject(acBlkTbl(BlockTableRecord.ModelSpace), OpenMode.ForWrite)

            Dim acTextStyleTbl As TextStyleTable = acTrans.GetObject(acCurDb.TextStyleTableId, OpenMode.ForRead)

            Dim acText As DBText = New DBText()

            acText.SetDatabaseDefaults()


            ' Vertical mode stays at the baseline default, so (X, Y) is the baseline centre rather
            ' than the visual middle of the letters.
            acText.HorizontalMode = TextHorizontalMode.TextCenter

            acText.AlignmentPoint = New Point3d(X, Y, 0)
            SET_TEXT_STYLEc(acText, acTextStyleTbl.Item("S.BTEXT"))

            acText.Height = 80
            acText.TextString = tText
            acText.WidthFactor = 0.75

            acText.Layer = "LA.TEXT"
            acText.ColorIndex = 60

            acBlkTblRec.AppendEntity(acText)

            acTrans.AddNewlyCreatedDBObject(acText, True)

            acTrans.Commit()
        End Using
    End Sub

    ''' <summary>
    ''' Middle-centre text, centred both horizontally and vertically, so the visual middle of the
    ''' text sits on (X, Y). The grid bubbles rely on this to centre labels inside their circles.
    ''' </summary>
    Public Sub Add_Text_MC_MIDText_with_Layer(ByVal X As Decimal, ByVal Y As Decimal, ByVal tText As String, ByVal tLayer As String)
        Dim acDoc As Document = Application.DocumentManager.MdiActiveDocument
        Dim acCurDb As Database = acDoc.Database

        Using acTrans As Transaction = acCurDb.TransactionManager.StartTransaction()
            Dim acBlkTbl As BlockTable
            acBlkTbl = acTrans.GetObject(acCurDb.BlockTableId, OpenMode.ForRead)

            Dim acBlkTblRec As BlockTableRecord
            acBlkTblRec = acTrans.GetObject(acBlkTbl(BlockTableRecord.ModelSpace), OpenMode.ForWrite)

            Dim acTextStyleTbl As TextStyleTable = acTrans.GetObject(acCurDb.TextStyleTableId, OpenMode.ForRead)

            Dim acText As DBText = New DBText()

            acText.SetDatabaseDefaults()

            acText.HorizontalMode = TextHorizontalMode.TextCenter
            acText.VerticalMode = TextVerticalMode.TextVerticalMid

            acText.AlignmentPoint = New Point3d(X, Y, 0)
            SET_TEXT_STYLEc(acText, acTextStyleTbl.Item("S.BTEXT"))

            acText.Height = 80
            acText.TextString = tText
            acText.WidthFactor = 0.75

            acText.Layer = tLayer
            acText.ColorIndex = 60

            acBlkTblRec.AppendEntity(acText)

            acTrans.AddNewlyCreatedDBObject(acText, True)

            acTrans.Commit()
        End Using
    End Sub

    ''' <summary>
    ''' Left-justified S.BTEXT text at height 80 with a caller-set width factor WF; the other
    ''' big-text helpers fix it at 0.75. A WF below 1 narrows each character and above 1 widens it.
    ''' </summary>
    Public Sub Add_Text_L_BIGText_with_WF(ByVal X As Decimal, ByVal Y As Decimal, ByVal tText As String, ByVal WF As Decimal)
        Dim acDoc As Document = Application.DocumentManager.MdiActiveDocument
        Dim acCurDb As Database = acDoc.Database

        Using acTrans As Transaction = acCurDb.TransactionManager.StartTransaction()
            Dim acBlkTbl As BlockTable
            acBlkTbl = acTrans.GetObject(acCurDb.BlockTableId, OpenMode.ForRead)

            Dim acBlkTblRec As BlockTableRecord
            acBlkTblRec = acTrans.GetObject(acBlkTbl(BlockTableRecord.ModelSpace), OpenMode.ForWrite)

            Dim acTextStyleTbl As TextStyleTable = acTrans.GetObject(acCurDb.TextStyleTableId, OpenMode.ForRead)

            Dim acText As DBText = New DBText()

            acText.SetDatabaseDefaults()

            acText.Position = New Point3d(X, Y, 0)
            SET_TEXT_STYLEc(acText, acTextStyleTbl.Item("S.BTEXT"))

            acText.Height = 80
            acText.TextString = tText
            acText.WidthFactor = WF

            acText.Layer = "LA.TEXT"
            acText.ColorIndex = 60

            acBlkTblRec.AppendEntity(acText)
            acTrans.AddNewlyCreatedDBObject(acText, True)

            acTrans.Commit()
        End Using
    End Sub

    ''' <summary>
    ''' Baseline-centre S.BTEXT text at height 80 on LA.TEXT in colour 60; it sets the same
    ''' properties as Add_Text_M_MIDText.
    ''' </summary>
    Public Sub Add_Text_M_BIGText(ByVal X As Decimal, ByVal Y As Decimal, ByVal tText As String)
        Dim acDoc As Document = Application.DocumentManager.MdiActiveDocument
        Dim acCurDb As Database = acDoc.Database

        Using acTrans As Transaction = acCurDb.TransactionManager.StartTransaction()
            Dim acBlkTbl As BlockTable
            acBlkTbl = acTrans.GetObject(acCurDb.BlockTableId, OpenMode.ForRead)

            Dim acBlkTblRec As BlockTableRecord
            acBlkTblRec = acTrans.GetObject(acBlkTbl(BlockTableRecord.ModelSpace), OpenMode.ForWrite)

            Dim acTextStyleTbl As TextStyleTable = acTrans.GetObject(acCurDb.TextStyleTableId, OpenMode.ForRead)

            Dim acText As DBText = New DBText()

            acText.SetDatabaseDefaults()

            acText.HorizontalMode = TextHorizontalMode.TextCenter

            acText.AlignmentPoint = New Point3d(X, Y, 0)

            SET_TEXT_STYLEc(acText, acTextStyleTbl.Item("S.BTEXT"))

            acText.Height = 80
            acText.TextString = tText
            acText.WidthFactor = 0.75

            acText.Layer = "LA.TEXT"
            acText.ColorIndex = 60

            acBlkTblRec.AppendEntity(acText)

            acTrans.AddNewlyCreatedDBObject(acText, True)

            acTrans.Commit()
        End Using
    End Sub

    ''' <summary>
    ''' Same as Add_Text_M_BIGText, with a width factor the caller sets.
    ''' </summary>
    Public Sub Add_Text_M_BIGText_with_WF(ByVal X As Decimal, ByVal Y As Decimal, ByVal tText As String, ByVal WF As Decimal)
        Dim acDoc As Document = Application.DocumentManager.MdiActiveDocument
        Dim acCurDb As Database = acDoc.Database

        Using acTrans As Transaction = acCurDb.TransactionManager.StartTransaction()
            Dim acBlkTbl As BlockTable
            acBlkTbl = acTrans.GetObject(acCurDb.BlockTableId, OpenMode.ForRead)

            Dim acBlkTblRec As BlockTableRecord
            acBlkTblRec = acTrans.GetObject(acBlkTbl(BlockTableRecord.ModelSpace), OpenMode.ForWrite)

            Dim acTextStyleTbl As TextStyleTable = acTrans.GetObject(acCurDb.TextStyleTableId, OpenMode.ForRead)

            Dim acText As DBText = New DBText()

            acText.SetDatabaseDefaults()

            acText.HorizontalMode = TextHorizontalMode.TextCenter

            acText.AlignmentPoint = New Point3d(X, Y, 0)

            SET_TEXT_STYLEc(acText, acTextStyleTbl.Item("S.BTEXT"))

            acText.Height = 80
            acText.TextString = tText
            acText.WidthFactor = WF

            acText.Layer = "LA.TEXT"
            acText.ColorIndex = 60

            acBlkTblRec.AppendEntity(acText)

            acTrans.AddNewlyCreatedDBObject(acText, True)

            acTrans.Commit()
        End Using
    End Sub

    ''' <summary>
    ''' Same as Add_Text_M_BIGText, but rotated 90 degrees so it reads upward, centred along its
    ''' length on (X, Y).
    ''' </summary>
    Public Sub Add_Text_M_BIGText_R90(ByVal X As Decimal, ByVal Y As Decimal, ByVal tText As String)
        Dim acDoc As Document = Application.DocumentManager.MdiActiveDocument
        Dim acCurDb As Database = acDoc.Database

        Using acTrans As Transaction = acCurDb.TransactionManager.StartTransaction()
            Dim acBlkTbl As BlockTable
            acBlkTbl = acTrans.GetObject(acCurDb.BlockTableId, OpenMode.ForRead)

            Dim acBlkTblRec As BlockTableRecord
            acBlkTblRec = acTrans.GetObject(acBlkTbl(BlockTableRecord.ModelSpace), OpenMode.ForWrite)

            Dim acTextStyleTbl As TextStyleTable = acTrans.GetObject(acCurDb.TextStyleTableId, OpenMode.ForRead)

            Dim acText As DBText = New DBText()

            acText.SetDatabaseDefaults()
            acText.Rotation = PI / 2

            acText.HorizontalMode = TextHorizontalMode.TextCenter

            acText.AlignmentPoint = New Point3d(X, Y, 0)

            SET_TEXT_STYLEc(acText, acTextStyleTbl.Item("S.BTEXT"))

            acText.Height = 80
            acText.TextString = tText
            acText.WidthFactor = 0.75

            acText.Layer = "LA.TEXT"
            acText.ColorIndex = 60

            acBlkTblRec.AppendEntity(acText)

            acTrans.AddNewlyCreatedDBObject(acText, True)

            acTrans.Commit()
        End Using
    End Sub

    ''' <summary>
    ''' Middle-centre small text on LA.TEXT, centred on (X, Y) both ways, so it sits in the middle
    ''' of the circle from Add_Circle_ST.
    ''' </summary>
    Public Sub Add_Text_ST(ByVal X As Decimal, ByVal Y As Decimal, ByVal tText As String)
        Dim acDoc As Document = Application.DocumentManager.MdiActiveDocument
        Dim acCurDb As Database = acDoc.Database

        Using acTrans As Transaction = acCurDb.TransactionManager.StartTransaction()
            Dim acBlkTbl As BlockTable
            acBlkTbl = acTrans.GetObject(acCurDb.BlockTableId, OpenMode.ForRead)

            Dim acBlkTblRec As BlockTableRecord
            acBlkTblRec = acTrans.GetObject(acBlkTbl(BlockTableRecord.ModelSpace), OpenMode.ForWrite)

            Dim acTextStyleTbl As TextStyleTable = acTrans.GetObject(acCurDb.TextStyleTableId, OpenMode.ForRead)

            Dim acText As DBText = New DBText()

            acText.SetDatabaseDefaults()
            acText.HorizontalMode = TextHorizontalMode.TextCenter
            acText.VerticalMode = TextVerticalMode.TextVerticalMid

            acText.AlignmentPoint = New Point3d(X, Y, 0)
            SET_TEXT_STYLEc(acText, acTextStyleTbl.Item("S.STEXT"))

            acText.Height = 62.5
            acText.TextString = tText
            acText.Layer = "LA.TEXT"
            acText.WidthFactor = 0.75

            acBlkTblRec.AppendEntity(acText)
            acTrans.AddNewlyCreatedDBObject(acText, True)

            acTrans.Commit()
        End Using
    End Sub

    ''' <summary>
    ''' Rotated form of Add_Text_ST, still middle-centred on (X, Y); Add_SoThepc_R90 uses it.
    ''' </summary>
    Public Sub Add_Text_ST_R90(ByVal X As Decimal, ByVal Y As Decimal, ByVal tText As String)
        Dim acDoc As Document = Application.DocumentManager.MdiActiveDocument
        Dim acCurDb As Database = acDoc.Database

        Using acTrans As Transaction = acCurDb.TransactionManager.StartTransaction()
            Dim acBlkTbl As BlockTable
            acBlkTbl = acTrans.GetObject(acCurDb.BlockTableId, OpenMode.ForRead)

            Dim acBlkTblRec As BlockTableRecord
            acBlkTblRec = acTrans.GetObject(acBlkTbl(BlockTableRecord.ModelSpace), OpenMode.ForWrite)

            Dim acTextStyleTbl As TextStyleTable = acTrans.GetObject(acCurDb.TextStyleTableId, OpenMode.ForRead)

            Dim acText As DBText = New DBText()

            acText.SetDatabaseDefaults()
            acText.Rotation = PI / 2

            acText.HorizontalMode = TextHorizontalMode.TextCenter
            acText.VerticalMode = TextVerticalMode.TextVerticalMid

            acText.AlignmentPoint = New Point3d(X, Y, 0)
            SET_TEXT_STYLEc(acText, acTextStyleTbl.Item("S.STEXT"))

            acText.Height = 62.5
            acText.TextString = tText
            acText.Layer = "LA.TEXT"
            acText.WidthFactor = 0.75

            acBlkTblRec.AppendEntity(acText)
            acTrans.AddNewlyCreatedDBObject(acText, True)

            acTrans.Commit()
        End Using
    End Sub

    ''' <summary>
    ''' Draws a numbered circle tag: a circle of radius 62.5 and middle-centred text on the same
    ''' centre. The two calls run separate transactions, so if the text call fails the circle stays
    ''' in the drawing. The arguments are untyped and are converted to Decimal and String at the
    ''' calls.
    ''' </summary>
    Public Sub Add_SoThepc(ByVal X, ByVal Y, ByVal SoThep)
        Add_Circle_ST(X, Y)
        Add_Text_ST(X, Y, SoThep)
    End Sub

    ''' <summary>
    ''' Same tag with the text rotated 90 degrees; a circle looks the same either way, so it is
    ''' drawn unrotated.
    ''' </summary>
    Public Sub Add_SoThepc_R90(ByVal X, ByVal Y, ByVal SoThep)
        Add_Circle_ST(X, Y)
        Add_Text_ST_R90(X, Y, SoThep)
    End Sub

    ' ban danh truc luoi
    Public Sub Add_Axis_Bubble_X(ByVal X As Decimal, ByVal Y As Decimal, ByVal tGrid_Info As DATA_GRID_LINE_INFO, ByVal Have_Leg As Boolean)
        ' Grid label bubble. A blank or whitespace-only label draws nothing at all. Otherwise it
        ' draws a circle of radius 80 centred on (X, Y), with the trimmed label middle-centred
        ' inside. With Have_Leg, a leg 40 long runs upward from the top of the circle; Y = 1000
        ' gives a line from (X, 1080) to (X, 1120).
        If tGrid_Info.A_Label.Trim = "" Then Exit Sub
        Add_Circle(X, Y, 80, "LA.KHAC")
        Add_Text_MC_MIDText_with_Layer(X, Y, tGrid_Info.A_Label.Trim, "LA.TEXT")
        If Have_Leg Then
            Add_Linec(X, Y + 80, X, Y + 80 + 40, "LA.KHAC")
        End If
    End Sub

    ''' <summary>
    ''' Same bubble for the other direction; the leg leaves the left side of the circle, so X = 500
    ''' gives a line from (420, Y) to (380, Y).
    ''' </summary>
    Public Sub Add_Axis_Bubble_Y(ByVal X As Decimal, ByVal Y As Decimal, ByVal tGrid_Info As DATA_GRID_LINE_INFO, ByVal Have_Leg As Boolean)
        If tGrid_Info.A_Label.Trim = "" Then Exit Sub
        Add_Circle(X, Y, 80, "LA.KHAC")
        Add_Text_MC_MIDText_with_Layer(X, Y, tGrid_Info.A_Label.Trim, "LA.TEXT")
        If Have_Leg Then
            Add_Linec(X - 80, Y, X - 80 - 40, Y, "LA.KHAC")
        End If
    End Sub

    ''' <summary>
    ''' Inserts the "BLOCK.COS" definition as a block reference at (X, Y) on LA.KHAC. Unlike the
    ''' frame blocks it is not exploded, so it stays one selectable object.
    ''' </summary>
    Public Sub Add_CosCDc_Symbol(ByVal X As Decimal, ByVal Y As Decimal)
        Dim acDoc As Document = Application.DocumentManager.MdiActiveDocument
        Dim acCurDb As Database = acDoc.Database

        Using acTrans As Transaction = acCurDb.TransactionManager.StartTransaction()
            Dim acBlkTbl As BlockTable
            acBlkTbl = acTrans.GetObject(acCurDb.BlockTableId, OpenMode.ForWrite)

            Dim acBlkTblRec As BlockTableRecord
            acBlkTblRec = acTrans.GetObject(acBlkTbl(BlockTableRecord.ModelSpace), OpenMode.ForWrite)

            Dim acBlockTableitemID As ObjectId = acBlkTbl.Item("BLOCK.COS")
            Dim acBlockReference As BlockReference = New BlockReference(New Point3d(X, Y, 0), acBlockTableitemID)

            acBlockReference.Layer = "LA.KHAC"

            acBlkTblRec.AppendEntity(acBlockReference)
            acTrans.AddNewlyCreatedDBObject(acBlockReference, True)

            acTrans.Commit()
        End Using
    End Sub

    ''' <summary>
    ''' Same as Add_CosCDc_Symbol but with the "BLOCK.COSMI" definition; Add_CosCDc_IN uses it.
    ''' </summary>
    Public Sub Add_CosCDc_Symbol_IN(ByVal X As Decimal, ByVal Y As Decimal)
        Dim acDoc As Document = Application.DocumentManager.MdiActiveDocument
        Dim acCurDb As Database = acDoc.Database

        Using acTrans As Transaction = acCurDb.TransactionManager.StartTransaction()
            Dim acBlkTbl As BlockTable
            acBlkTbl = acTrans.GetObject(acCurDb.BlockTableId, OpenMode.ForWrite)

            Dim acBlkTblRec As BlockTableRecord
            acBlkTblRec = acTrans.GetObject(acBlkTbl(BlockTableRecord.ModelSpace), OpenMode.ForWrite)

            Dim acBlockTableitemID As ObjectId = acBlkTbl.Item("BLOCK.COSMI")
            Dim acBlockReference As BlockReference = New BlockReference(New Point3d(X, Y, 0), acBlockTableitemID)

            acBlockReference.Layer = "LA.KHAC"

            acBlkTblRec.AppendEntity(acBlockReference)
            acTrans.AddNewlyCreatedDBObject(acBlockReference, True)

            acTrans.Commit()
        End Using
    End Sub

    ''' <summary>
    ''' Draws an upward marker. It places the symbol at (X, Y), a vertical stem at X + 87.5, a
    ''' horizontal shelf at Y + 115 from X + 12.5 to X + 362.5, and one right-aligned signed label
    ''' per value, stacked 100 apart. With three values the stem runs to Y + 450, and the labels end
    ''' at X + 362.5 on Y + 135, Y + 235 and Y + 335. The first value therefore sits lowest, just
    ''' above the shelf. Each part is drawn in its own transaction.
    ''' </summary>
    Public Sub Add_CosCDc(ByVal X As Decimal, ByVal Y As Decimal, ByVal EL_Array As ArrayList)
        Add_CosCDc_Symbol(X, Y)

        ' The stem grows by 100 for each value beyond the first: 250 for one value, 350 for two.
        ' An empty list still draws the symbol, a stem to Y + 150 and the shelf, but no labels.
        Add_Linec(X + 87.5, Y, X + 87.5, Y + 250 + (EL_Array.Count - 1) * 100, "LA.KHAC")
        Add_Linec(X + 87.5 - 75, Y + 115, X + 87.5 - 75 + 350, Y + 115, "LA.KHAC")
        For i As Integer = 1 To EL_Array.Count
            ' Each item is converted to Decimal. A non-numeric item makes this conversion throw
            ' after the symbol and lines are already committed.
            Dim tDouble As Decimal = EL_Array.Item(i - 1)
            ' The value is rounded to three decimals and turned into text with Str. Trim removes
            ' the leading space Str gives non-negative numbers. The steps below then shape the
            ' text into a signed, three-decimal form.
            Dim EL As String = Str(Math.Round(tDouble, 3)).Trim
            If tDouble >= 0 Then  ' truong hop cao do duong
                ' Values of 1 or more get a plus sign. Below 1, a plus is added only when the text
                ' begins with a bare point, so ".25" becomes "+0.25".
                If tDouble >= 1 Then
                    EL = "+" & EL
                Else
                    If Left(EL, 1) = "." Then EL = "+0" & EL
                End If
                '================================================
                If Left(Right(EL, 2), 1) = "." Then EL = EL & "00"
                ' Together with the check above and the one below, this pads the text to exactly
                ' three decimals, one case per check. The earlier check turns "+1.5" into
                ' "+1.500", this one turns "+2.25" into "+2.250", and the next turns "+3", which
                ' has no point four places from the end, into "+3.000". Once text is padded, the
                ' later checks no longer match, so nothing is padded twice.
                If Left(Right(EL, 3), 1) = "." Then EL = EL & "0"
                If Left(Right(EL, 4), 1) <> "." Then EL = EL & ".000"
            Else ' truong hop cao do am
                If tDouble > -1 Then
                    ' Between -1 and 0, text such as "-.75" loses its leading minus and gains "-0"
                    ' in front, giving "-0.75", which the padding below turns into "-0.750".
                    ' Negative values keep their own minus and get no other sign.
                    If Left(EL, 2) = "-." Then EL = "-0" & Right(EL, Len(EL) - 1)
                End If
                If Left(Right(EL, 2), 1) = "." Then EL = EL & "00"
                If Left(Right(EL, 3), 1) = "." Then EL = EL & "0"
                If Left(Right(EL, 4), 1) <> "." Then EL = EL & ".000"
            End If
            ' Every label's right edge is the shelf's right end, X + 362.5; each label sits 20
            ' above the shelf plus 100 for each earlier value.
            Add_Text_R_SMText_with_Layer(X + 87.5 - 75 + 350, Y + 115 + 20 + 100 * (i - 1), EL, "LA.KHAC")
        Next

    End Sub

    ''' <summary>
    ''' Downward counterpart of Add_CosCDc, using BLOCK.COSMI: the stem runs down from Y, the shelf
    ''' sits at Y - 100, and the labels stack below it. With three values the stem ends at Y - 425,
    ''' and the labels sit at Y - 400, Y - 300 and Y - 200 for the first, second and third values.
    ''' The last value is nearest the shelf, so the list still reads in order from bottom to top.
    ''' </summary>
    Public Sub Add_CosCDc_IN(ByVal X As Decimal, ByVal Y As Decimal, ByVal EL_Array As ArrayList)
        Add_CosCDc_Symbol_IN(X, Y)

        ' The stem is 225 long for one value, plus 100 for each extra value.
        Add_Linec(X + 87.5, Y, X + 87.5, Y - 225 - (EL_Array.Count - 1) * 100, "LA.KHAC")
        Add_Linec(X + 87.5 - 75, Y - 100, X + 87.5 - 75 + 350, Y - 100, "LA.KHAC")
        For i As Integer = 1 To EL_Array.Count
            Dim tDouble As Decimal = EL_Array.Item(i - 1)
            ' The rounding and sign rules are the same as in Add_CosCDc and are written out again
            ' here, so a format change has to be made in both places.
            Dim EL As String = Str(Math.Round(tDouble, 3)).Trim
            If tDouble >= 0 Then  ' truong hop cao do duong
                If tDouble >= 1 Then
                    EL = "+" & EL
                Else
                    If Left(EL, 1) = "." Then EL = "+0" & EL
                End If
                '================================================
                If Left(Right(EL, 2), 1) = "." Then EL = EL & "00"
                If Left(Right(EL, 3), 1) = "." Then EL = EL & "0"
                If Left(Right(EL, 4), 1) <> "." Then EL = EL & ".000"
            Else ' truong hop cao do am
                If tDouble > -1 Then
                    If Left(EL, 2) = "-." Then EL = "-0" & Right(EL, Len(EL) - 1)
                End If
                If Left(Right(EL, 2), 1) = "." Then EL = EL & "00"
                If Left(Right(EL, 3), 1) = "." Then EL = EL & "0"
                If Left(Right(EL, 4), 1) <> "." Then EL = EL & ".000"
            End If
            ' Label heights count from the end of the list: the last value (i equal to the count)
            ' lands on Y - 200, and each earlier value sits 100 lower.
            Add_Text_R_SMText_with_Layer(X + 87.5 - 75 + 350, Y - 200 - 100 * (EL_Array.Count - i), EL, "LA.KHAC")
        Next

    End Sub

End Module
End Namespace

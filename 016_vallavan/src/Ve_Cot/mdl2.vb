' Draws geometry, annotation and symbol blocks into the model space of the active AutoCAD
' document, committing one transaction per call. The primitive helpers create lines, polylines,
' circles, aligned dimensions and single-line text. Their sizes come from shared globals such as
' SYS_D_TextH_SMc, SYS_D_TextH_MIDc and SYS_D_TextH_BIGc, and their layers come from the LA_
' functions. Composite helpers such as the numbered circle, the axis bubble and the elevation
' marker call those primitives in sequence, so each piece is committed separately. Blocks, the
' STEXT text style and dimension styles are looked up by name, so the drawing must already define
' them before these helpers run.
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Colors
Imports vallavan.Ve_Cot.mdl_setup_sxcad
Imports vallavan.Ve_Cot.mdl13
Imports vallavan.Ve_Cot.mdl6
Imports vallavan.Ve_Cot.mdlBarMark
Imports vallavan.Ve_Cot.mdlAddFrameBlocks


Namespace Ve_Cot
Module mdl2

    '=========================================++++++++
    Public Sub SET_TEXT_STYLE(acText, TextTypeTable)

        Try
            ' Both parameters are untyped, so this assignment is late-bound. If the object rejects
            ' the TextStyle member, the exception falls through to the TextStyleID assignment.
            ' Callers pass an ObjectId read from the text style table, so either path applies the
            ' same style. An exception from the second assignment is not caught and reaches the
            ' caller.
            acText.TextStyle = TextTypeTable
        Catch ex As Exception
            acText.TextStyleID = TextTypeTable
        End Try


    End Sub


    Public Sub Create_Dim_Style_Subc(Draw_Scale As Integer)
        Dim tDimStyleName As String
        ' The new style is named by joining SYS_DIM_STYLE and the scale with a dot, so a scale of
        ' 50 gives SYS_DIM_STYLE followed by ".50".
        tDimStyleName = SYS_DIM_STYLE & "." & Draw_Scale

        Dim acDoc As Document
        acDoc = Application.DocumentManager.MdiActiveDocument


        Dim acCurDb As Database
        acCurDb = acDoc.Database

        Using acTrans As Transaction = acCurDb.TransactionManager.StartTransaction()

            Dim acBlkTbl As BlockTable
            acBlkTbl = acTrans.GetObject(acCurDb.BlockTableId, OpenMode.ForRead)

            Dim acBlkTblRec As BlockTableRecord
            acBlkTblRec = acTrans.GetObject(acBlkTbl(BlockTableRecord.ModelSpace), OpenMode.ForRead)

            Dim acDimStyTbl As DimStyleTable
            acDimStyTbl = acTrans.GetObject(acCurDb.DimStyleTableId, OpenMode.ForRead)

            ' The record is built only when the table has no entry called SYS_DIMSTYLE_SUBcc.
            ' Otherwise the transaction commits with nothing changed.
            If acDimStyTbl.Has(SYS_DIMSTYLE_SUBcc) = False Then

                Dim acTextStyTbl As TextStyleTable
                acTextStyTbl = acTrans.GetObject(acCurDb.TextStyleTableId, OpenMode.ForRead)

                ' Adding a record needs the table open for write. It was opened ForRead above, so
                ' it is upgraded only here, once a style is actually going to be added.
                If acDimStyTbl.IsWriteEnabled = False Then
                    acDimStyTbl.UpgradeOpen()
                End If

                Dim acDimStyTblRec As DimStyleTableRecord
                acDimStyTblRec = New DimStyleTableRecord()

                acDimStyTblRec.Name = tDimStyleName
                With acDimStyTblRec
                    ' The text style STEXT and the block _ArchTick are looked up by name, so both
                    ' must already exist in the drawing for these lookups to return an id.
                    .Dimtxsty = acTextStyTbl.Item("STEXT")
                    .Dimclrt = Color.FromColorIndex(ColorMethod.ByColor, 60)
                    .Dimtxt = 62.5
                    ' The linear factor multiplies every measured length before it is shown. With
                    ' Draw_Scale 50 it is 50 / 25 = 2, so a 300 unit span is labelled 600. With
                    ' Draw_Scale 25 values are shown unchanged. VB's "/" gives a fractional
                    ' result, so a scale of 10 yields 0.4 rather than 0.
                    .Dimlfac = Draw_Scale / 25
                    .Dimaltd = 0
                    .Dimalttd = 0
                    .Dimalttz = 13
                    .Dimaltz = 13
                    ' The same tick block is used for both ends of the dimension line.
                    .Dimblk = acBlkTbl("_ArchTick")
                    .Dimblk1 = acBlkTbl("_ArchTick")
                    .Dimasz = 40
                    .Dimcen = 0
                    .Dimclrd = Color.FromColorIndex(ColorMethod.ByColor, 251)
                    .Dimdle = 25
                    ' Dimtofl keeps a dimension line drawn between the extension lines even when
                    ' the text is placed outside them.
                    .Dimtofl = True
                    .Dimdli = 25
                    .Dimclre = Color.FromColorIndex(ColorMethod.ByColor, 251)
                    .Dimexe = 30
                    .Dimexo = 0
                    .Dimtmove = 2

                    'Chi lay 0 so
                    .Dimdec = 0
                    .Dimtix = True

                    'Chi hien thi so do trong Dimension Line
                    .Dimtih = False

                    'Khoang Cach gua duong ghi kich thuoc va Text
                    .Dimgap = 25

                    'Khong the hien so do voi cac DimensionLine la //
                    .Dimtoh = False

                    'Ghi Text phia tren Dimension Line
                    .Dimtad = 1

                    'Ghi 0 so
                    .Dimtdec = 0

                    'Ghi 0 so
                    .Dimzin = 13
                    .Dimtzin = 13

                End With

                ' The record is added to the table first, and only then does
                ' AddNewlyCreatedDBObject register it with the transaction. Both steps come before
                ' the commit, so the style persists.
                acDimStyTbl.Add(acDimStyTblRec)
                acTrans.AddNewlyCreatedDBObject(acDimStyTblRec, True)
            End If

            ' The commit runs even when nothing was added, ending the transaction normally in both
            ' branches.
            acTrans.Commit()
        End Using


    End Sub


    '=========================================================
    Public Function Get_Pointc(tText) As Point3d
        ' Prompts for a single point and reports cancellation through the shared flag SYS_GET_OUTc
        ' rather than through the return value. On cancel the function returns without assigning,
        ' so the result is the default Point3d. Callers must therefore test SYS_GET_OUTc before
        ' using the point. Any status other than Cancel is treated as success and returns
        ' tPt.Value.
        Dim acDoc As Document
        acDoc = Application.DocumentManager.MdiActiveDocument

        Dim tPt As PromptPointResult
        Dim tPtOps As New PromptPointOptions("")
        ' The leading line feed makes the prompt start on a fresh command-line row.
        tPtOps.Message = vbLf & tText
        tPt = acDoc.Editor.GetPoint(tPtOps)

        Dim X As Point3d
        X = tPt.Value
        If tPt.Status = PromptStatus.Cancel Then
            SYS_GET_OUTc = True
        Else
            SYS_GET_OUTc = False
            Get_Pointc = X
        End If


    End Function


    Public Sub Add_Linec_with_Color(X1 As Decimal, Y1 As Decimal, X2 As Decimal, Y2 As Decimal, tLayer As String, tColor_ID As Integer)
        ' A zero-length line is skipped before any transaction opens, so identical end points draw
        ' nothing. The Decimal inputs widen to Double when the Point3d values are built, and Z is
        ' always 0.
        If X1 = X2 And Y1 = Y2 Then
            Exit Sub
        End If

        Dim acDoc As Document
        acDoc = Application.DocumentManager.MdiActiveDocument

        Dim acCurDb As Database
        acCurDb = acDoc.Database


        Using acTrans As Transaction = acCurDb.TransactionManager.StartTransaction()
            Dim acBlkTbl As BlockTable
            acBlkTbl = acTrans.GetObject(acCurDb.BlockTableId, OpenMode.ForRead)

            Dim acBlkTblRec As BlockTableRecord
            ' Model space is opened ForWrite because AppendEntity modifies it. The block table
            ' itself is only read.
            acBlkTblRec = acTrans.GetObject(acBlkTbl(BlockTableRecord.ModelSpace), OpenMode.ForWrite)


            Dim acPoly As Line = New Line(New Point3d(X1, Y1, 0), New Point3d(X2, Y2, 0))
            ' SetDatabaseDefaults runs before the explicit layer and color. That way the given
            ' values override the database's current settings instead of being overwritten by
            ' them.
            acPoly.SetDatabaseDefaults()
            acPoly.Layer = tLayer
            ' An explicit color index replaces ByLayer color, so the line keeps tColor_ID even if
            ' its layer's color changes later.
            acPoly.ColorIndex = tColor_ID


            acBlkTblRec.AppendEntity(acPoly)
            acTrans.AddNewlyCreatedDBObject(acPoly, True)

            acTrans.Commit()
        End Using


    End Sub

    Public Sub Add_Linec(X1 As Decimal, Y1 As Decimal, X2 As Decimal, Y2 As Decimal, tLayer As String)
        ' Same steps as Add_Linec_with_Color, but no color index is set, so the line keeps
        ' whatever color SetDatabaseDefaults assigns.
        If X1 = X2 And Y1 = Y2 Then
            Exit Sub
        End If

        Dim acDoc As Document
        acDoc = Application.DocumentManager.MdiActiveDocument

        Dim acCurDb As Database
        acCurDb = acDoc.Database


        Using acTrans As Transaction = acCurDb.TransactionManager.StartTransaction()
            Dim acBlkTbl As BlockTable
            acBlkTbl = acTrans.GetObject(acCurDb.BlockTableId, OpenMode.ForRead)

            Dim acBlkTblRec As BlockTableRecord
            acBlkTblRec = acTrans.GetObject(acBlkTbl(BlockTableRecord.ModelSpace), OpenMode.ForWrite)


            Dim acPoly As Line = New Line(New Point3d(X1, Y1, 0), New Point3d(X2, Y2, 0))
            acPoly.SetDatabaseDefaults()
            acPoly.Layer = tLayer


            acBlkTblRec.AppendEntity(acPoly)
            acTrans.AddNewlyCreatedDBObject(acPoly, True)

            acTrans.Commit()
        End Using


    End Sub


    Public Sub Add_Linec_with_LineType(X1 As Decimal, Y1 As Decimal, X2 As Decimal, Y2 As Decimal, tLayer As String, tLineType As String)
        ' tLineType must name a linetype already loaded in the drawing. It is set after the
        ' defaults so it takes precedence over the current linetype.
        If X1 = X2 And Y1 = Y2 Then
            Exit Sub
        End If

        Dim acDoc As Document
        acDoc = Application.DocumentManager.MdiActiveDocument

        Dim acCurDb As Database
        acCurDb = acDoc.Database


        Using acTrans As Transaction = acCurDb.TransactionManager.StartTransaction()
            Dim acBlkTbl As BlockTable
            acBlkTbl = acTrans.GetObject(acCurDb.BlockTableId, OpenMode.ForRead)

            Dim acBlkTblRec As BlockTableRecord
            acBlkTblRec = acTrans.GetObject(acBlkTbl(BlockTableRecord.ModelSpace), OpenMode.ForWrite)


            Dim acPoly As Line = New Line(New Point3d(X1, Y1, 0), New Point3d(X2, Y2, 0))
            acPoly.SetDatabaseDefaults()
            acPoly.Layer = tLayer
            acPoly.Linetype = tLineType


            acBlkTblRec.AppendEntity(acPoly)
            acTrans.AddNewlyCreatedDBObject(acPoly, True)

            acTrans.Commit()
        End Using


    End Sub

    Public Sub Add_PLinec(pArray As ArrayList, tLayer As String)
        Dim acDoc As Document
        acDoc = Application.DocumentManager.MdiActiveDocument

        Dim acCurDb As Database
        acCurDb = acDoc.Database

        ' An empty list returns before a transaction starts, so no empty polyline is ever created.
        If pArray.Count = 0 Then Exit Sub

        Using acTrans As Transaction = acCurDb.TransactionManager.StartTransaction()
            Dim acBlkTbl As BlockTable
            acBlkTbl = acTrans.GetObject(acCurDb.BlockTableId, OpenMode.ForRead)

            Dim acBlkTblRec As BlockTableRecord
            acBlkTblRec = acTrans.GetObject(acBlkTbl(BlockTableRecord.ModelSpace), OpenMode.ForWrite)


            Dim acPoly As Polyline = New Polyline()
            acPoly.SetDatabaseDefaults()

            ' Each item is assigned to a Point2d, so every element of pArray must be a Point2d.
            ' The vertex index equals the list position, which makes each AddVertexAt append at
            ' the end. Zero bulge and widths give straight, thin segments, and the polyline is
            ' left open.
            For i = 0 To pArray.Count - 1
                Dim pt As Point2d
                pt = pArray(i)
                acPoly.AddVertexAt(i, pt, 0.0, 0.0, 0.0)
            Next

            acPoly.Layer = tLayer

            acBlkTblRec.AppendEntity(acPoly)
            acTrans.AddNewlyCreatedDBObject(acPoly, True)

            acTrans.Commit()
        End Using


    End Sub


    ''' <summary>
    ''' Builds the outline as five points, counter-clockwise from (X1, Y1). It repeats the first
    ''' point to close the shape instead of setting the polyline's Closed flag. For X1 0, Y1 0, W
    ''' 400, H 300 the vertices are (0,0), (400,0), (400,300), (0,300), (0,0). A negative W or H
    ''' mirrors the rectangle about the start corner.
    ''' </summary>
    Public Sub Add_Rectangule(X1 As Decimal, Y1 As Decimal, W As Decimal, H As Decimal, tLayer As String)
        Dim tArr_Pl As New ArrayList
        Dim P2 As Point2d

        P2 = New Autodesk.AutoCAD.Geometry.Point2d(X1, Y1)
        tArr_Pl.Add(P2)

        P2 = New Autodesk.AutoCAD.Geometry.Point2d(X1 + W, Y1)
        tArr_Pl.Add(P2)

        P2 = New Autodesk.AutoCAD.Geometry.Point2d(X1 + W, Y1 + H)
        tArr_Pl.Add(P2)

        P2 = New Autodesk.AutoCAD.Geometry.Point2d(X1, Y1 + H)
        tArr_Pl.Add(P2)


        P2 = New Autodesk.AutoCAD.Geometry.Point2d(X1, Y1)
        tArr_Pl.Add(P2)

        Add_PLinec(tArr_Pl, tLayer)

    End Sub

    ''' <summary>
    ''' Draws a horizontal break-line symbol: a straight run with a zigzag at its midpoint, extended
    ''' past both ends. The X values are untyped and are sorted first, so they may be given in
    ''' either order.
    ''' </summary>
    Public Sub Add_BreakLineXc(tX1, tX2, Y)
        Dim acDoc As Document
        acDoc = Application.DocumentManager.MdiActiveDocument

        Dim acCurDb As Database
        acCurDb = acDoc.Database

        Using acTrans As Transaction = acCurDb.TransactionManager.StartTransaction()

            Dim acBlkTbl As BlockTable
            acBlkTbl = acTrans.GetObject(acCurDb.BlockTableId, OpenMode.ForRead)

            Dim acBlkTblRec As BlockTableRecord
            acBlkTblRec = acTrans.GetObject(acBlkTbl(BlockTableRecord.ModelSpace), OpenMode.ForWrite)


            Dim X1
            Dim X2
            X1 = System.Math.Min(tX1, tX2)
            X2 = System.Math.Max(tX1, tX2)

            Dim acPoly As Polyline
            acPoly = New Polyline()

            Dim Xc As Decimal
            Dim T1 As Decimal
            Dim Sh As Decimal

            ' T1 is the width of the zigzag, and Sh is both its height and the overshoot past each
            ' end. With SYS_D_TextH_SMc 25, T1 is 25 and Sh is 10. For X from 0 to 1000 the six
            ' vertices are then (-10,Y), (487.5,Y), (487.5,Y+10), (512.5,Y-10), (512.5,Y),
            ' (1010,Y).
            Xc = (X1 + X2) / 2
            T1 = SYS_D_TextH_SMc
            Sh = SYS_D_TextH_SMc / 2.5


            acPoly.SetDatabaseDefaults()
            acPoly.AddVertexAt(0, New Point2d(X1 - Sh, Y), 0.0, 0.0, 0.0)
            acPoly.AddVertexAt(1, New Point2d(Xc - T1 / 2, Y), 0.0, 0.0, 0.0)

            acPoly.AddVertexAt(2, New Point2d(Xc - T1 / 2, Y + Sh), 0.0, 0.0, 0.0)
            acPoly.AddVertexAt(3, New Point2d(Xc + T1 / 2, Y - Sh), 0.0, 0.0, 0.0)

            acPoly.AddVertexAt(4, New Point2d(Xc + T1 / 2, Y), 0.0, 0.0, 0.0)
            acPoly.AddVertexAt(5, New Point2d(X2 + Sh, Y), 0.0, 0.0, 0.0)

            ' Layer and color are fixed here rather than passed in: the layer comes from LA_BT and
            ' the color index is 251.
            acPoly.Layer = LA_BT()
            acPoly.ColorIndex = 251

            acBlkTblRec.AppendEntity(acPoly)
            acTrans.AddNewlyCreatedDBObject(acPoly, True)

            acTrans.Commit()
        End Using


    End Sub

    ''' <summary>
    ''' Vertical counterpart of Add_BreakLineXc, with the Y values sorted the same way. The roles of
    ''' the two sizes swap so that the zigzag runs along Y.
    ''' </summary>
    Public Sub Add_BreakLineYc(X, tY1, tY2)
        Dim acDoc As Document
        acDoc = Application.DocumentManager.MdiActiveDocument

        Dim acCurDb As Database
        acCurDb = acDoc.Database

        Using acTrans As Transaction = acCurDb.TransactionManager.StartTransaction()

            Dim acBlkTbl As BlockTable
            acBlkTbl = acTrans.GetObject(acCurDb.BlockTableId, OpenMode.ForRead)

            Dim acBlkTblRec As BlockTableRecord
            acBlkTblRec = acTrans.GetObject(acBlkTbl(BlockTableRecord.ModelSpace), OpenMode.ForWrite)


            Dim Y1
            Dim Y2
            Y1 = System.Math.Min(tY1, tY2)
            Y2 = System.Math.Max(tY1, tY2)

            Dim acPoly As Polyline
            acPoly = New Polyline()

            Dim Yc As Decimal
            Dim T1 As Decimal
            Dim Sh As Decimal

            ' Here T1 is the sideways offset and the overshoot, and Sh is the zigzag length. With
            ' SYS_D_TextH_SMc 25, T1 is 10 and Sh is 25. For Y from 0 to 1000 the vertices are
            ' (X,-10), (X,487.5), (X-10,487.5), (X+10,512.5), (X,512.5), (X,1010).
            Yc = (Y1 + Y2) / 2
            T1 = SYS_D_TextH_SMc / 2.5
            Sh = SYS_D_TextH_SMc


            acPoly.SetDatabaseDefaults()
            acPoly.AddVertexAt(0, New Point2d(X, Y1 - T1), 0.0, 0.0, 0.0)
            acPoly.AddVertexAt(1, New Point2d(X, Yc - Sh / 2), 0.0, 0.0, 0.0)

            acPoly.AddVertexAt(2, New Point2d(X - T1, Yc - Sh / 2), 0.0, 0.0, 0.0)
            acPoly.AddVertexAt(3, New Point2d(X + T1, Yc + Sh / 2), 0.0, 0.0, 0.0)

            acPoly.AddVertexAt(4, New Point2d(X, Yc + Sh / 2), 0.0, 0.0, 0.0)
            acPoly.AddVertexAt(5, New Point2d(X, Y2 + T1), 0.0, 0.0, 0.0)

            acPoly.Layer = LA_BT()
            acPoly.ColorIndex = 251

            acBlkTblRec.AppendEntity(acPoly)
            acTrans.AddNewlyCreatedDBObject(acPoly, True)

            acTrans.Commit()
        End Using


    End Sub

    ''' <summary>
    ''' Adds an aligned dimension between (X1, Y) and (X2, Y), with its dimension line offset DY
    ''' along Y; a negative DY puts it below. Equal X values exit before a transaction opens, so no
    ''' zero-length dimension is created.
    ''' </summary>
    Public Sub Add_DimXc(X1, X2, Y, DY)
        Dim acDoc As Document
        acDoc = Application.DocumentManager.MdiActiveDocument

        Dim acCurDb As Database
        acCurDb = acDoc.Database

        If X1 = X2 Then
            Exit Sub
        End If


        Using acTrans As Transaction = acCurDb.TransactionManager.StartTransaction()

            Dim acBlkTbl As BlockTable
            acBlkTbl = acTrans.GetObject(acCurDb.BlockTableId, OpenMode.ForRead)

            Dim acBlkTblRec As BlockTableRecord
            acBlkTblRec = acTrans.GetObject(acBlkTbl(BlockTableRecord.ModelSpace), OpenMode.ForWrite)

            Dim acDimStyTbl As DimStyleTable
            acDimStyTbl = acTrans.GetObject(acCurDb.DimStyleTableId, OpenMode.ForRead)

            Dim acDim As AlignedDimension
            acDim = New AlignedDimension()

            acDim.SetDatabaseDefaults()
            acDim.XLine1Point = New Point3d(X1, Y, 0)
            acDim.XLine2Point = New Point3d(X2, Y, 0)
            ' The dimension line point only fixes the offset. What is measured is the distance
            ' between the two extension line origins, whatever X this point has.
            acDim.DimLinePoint = New Point3d(X2, Y + DY, 0)
            ' SYS_DIM_STYLE must name an existing dimension style. The lookup happens before
            ' AppendEntity, so if it fails the exception skips the commit, and the disposed
            ' transaction adds nothing.
            acDim.DimensionStyle = acDimStyTbl(SYS_DIM_STYLE)
            acDim.Layer = LA_DIM()

            acBlkTblRec.AppendEntity(acDim)

            acTrans.AddNewlyCreatedDBObject(acDim, True)

            acTrans.Commit()
        End Using
    End Sub

    ''' <summary>
    ''' Vertical counterpart of Add_DimXc. It measures from (X, Y1) to (X, Y2) and places the
    ''' dimension line DX away along X, to the left when DX is negative. Equal Y values draw
    ''' nothing.
    ''' </summary>
    Public Sub Add_DimYc(X, Y1, Y2, DX)

        Dim acDoc As Document
        acDoc = Application.DocumentManager.MdiActiveDocument


        Dim acCurDb As Database
        acCurDb = acDoc.Database

        If Y1 = Y2 Then
            Exit Sub
        End If

        Using acTrans As Transaction = acCurDb.TransactionManager.StartTransaction()

            Dim acBlkTbl As BlockTable
            acBlkTbl = acTrans.GetObject(acCurDb.BlockTableId, OpenMode.ForRead)

            Dim acBlkTblRec As BlockTableRecord
            acBlkTblRec = acTrans.GetObject(acBlkTbl(BlockTableRecord.ModelSpace), OpenMode.ForWrite)

            Dim acDimStyTbl As DimStyleTable
            acDimStyTbl = acTrans.GetObject(acCurDb.DimStyleTableId, OpenMode.ForRead)

            Dim acDim As AlignedDimension
            acDim = New AlignedDimension()

            acDim.SetDatabaseDefaults()
            acDim.XLine1Point = New Point3d(X, Y1, 0)
            acDim.XLine2Point = New Point3d(X, Y2, 0)
            acDim.DimLinePoint = New Point3d(X + DX, Y1, 0)
            acDim.DimensionStyle = acDimStyTbl(SYS_DIM_STYLE)
            acDim.Layer = LA_DIM()


            acBlkTblRec.AppendEntity(acDim)

            acTrans.AddNewlyCreatedDBObject(acDim, True)

            acTrans.Commit()
        End Using
    End Sub


    ''' <summary>
    ''' General aligned dimension between any two points, with (X3, Y3) fixing where the dimension
    ''' line passes. Unlike the X and Y helpers, it has no zero-length check.
    ''' </summary>
    Public Sub Add_Dim_XY(X1, Y1, X2, Y2, X3, Y3)

        Dim acDoc As Document
        acDoc = Application.DocumentManager.MdiActiveDocument


        Dim acCurDb As Database
        acCurDb = acDoc.Database

        Using acTrans As Transaction = acCurDb.TransactionManager.StartTransaction()

            Dim acBlkTbl As BlockTable
            acBlkTbl = acTrans.GetObject(acCurDb.BlockTableId, OpenMode.ForRead)

            Dim acBlkTblRec As BlockTableRecord
            acBlkTblRec = acTrans.GetObject(acBlkTbl(BlockTableRecord.ModelSpace), OpenMode.ForWrite)

            Dim acDimStyTbl As DimStyleTable
            acDimStyTbl = acTrans.GetObject(acCurDb.DimStyleTableId, OpenMode.ForRead)

            Dim acDim As AlignedDimension
            acDim = New AlignedDimension()

            acDim.SetDatabaseDefaults()
            acDim.XLine1Point = New Point3d(X1, Y1, 0)
            acDim.XLine2Point = New Point3d(X2, Y2, 0)
            acDim.DimLinePoint = New Point3d(X3, Y3, 0)
            acDim.DimensionStyle = acDimStyTbl(SYS_DIM_STYLE)
            acDim.Layer = LA_DIM()


            acBlkTblRec.AppendEntity(acDim)

            acTrans.AddNewlyCreatedDBObject(acDim, True)

            acTrans.Commit()
        End Using
    End Sub

    ''' <summary>
    ''' Same construction as Add_DimYc except that it applies the SYS_DIMSTYLE_SUBcc style, which
    ''' must already be defined in the drawing.
    ''' </summary>
    Public Sub Add_DimYc_Sub(X, Y1, Y2, DX)

        Dim acDoc As Document
        acDoc = Application.DocumentManager.MdiActiveDocument


        Dim acCurDb As Database
        acCurDb = acDoc.Database

        If Y1 = Y2 Then
            Exit Sub
        End If

        Using acTrans As Transaction = acCurDb.TransactionManager.StartTransaction()

            Dim acBlkTbl As BlockTable
            acBlkTbl = acTrans.GetObject(acCurDb.BlockTableId, OpenMode.ForRead)

            Dim acBlkTblRec As BlockTableRecord
            acBlkTblRec = acTrans.GetObject(acBlkTbl(BlockTableRecord.ModelSpace), OpenMode.ForWrite)

            Dim acDimStyTbl As DimStyleTable
            acDimStyTbl = acTrans.GetObject(acCurDb.DimStyleTableId, OpenMode.ForRead)

            Dim acDim As AlignedDimension
            acDim = New AlignedDimension()

            acDim.SetDatabaseDefaults()
            acDim.XLine1Point = New Point3d(X, Y1, 0)
            acDim.XLine2Point = New Point3d(X, Y2, 0)
            acDim.DimLinePoint = New Point3d(X + DX, Y1, 0)
            acDim.DimensionStyle = acDimStyTbl(SYS_DIMSTYLE_SUBcc)
            acDim.Layer = LA_DIM()


            acBlkTblRec.AppendEntity(acDim)

            acTrans.AddNewlyCreatedDBObject(acDim, True)

            acTrans.Commit()
        End Using
    End Sub


    ''' <summary>
    ''' Inserts the FRAME_BLOCK_1 definition at (X, Y) and explodes it into loose model space
    ''' entities with their text heights reset. It then erases the reference, so only the exploded
    ''' pieces remain after the commit. The block must already be defined in the drawing.
    ''' </summary>
    Public Sub Add_Frame_Block_1(X As Decimal, Y As Decimal)
        Dim acDoc As Document
        acDoc = Application.DocumentManager.MdiActiveDocument

        Dim acCurDb As Database
        acCurDb = acDoc.Database

        Using acTrans As Transaction = acCurDb.TransactionManager.StartTransaction()
            Dim acBlkTbl As BlockTable
            acBlkTbl = acTrans.GetObject(acCurDb.BlockTableId, OpenMode.ForRead)

            Dim acBlkTblRec As BlockTableRecord
            acBlkTblRec = acTrans.GetObject(acBlkTbl(BlockTableRecord.ModelSpace), OpenMode.ForWrite)

            Dim acBkRfId As ObjectId
            acBkRfId = acBlkTbl.Item("FRAME_BLOCK_1")


            Dim acBkRf As BlockReference
            acBkRf = New BlockReference(New Point3d(X, Y, 0), acBkRfId)
            acBkRf.Layer = LA_TEXT()
            acBlkTblRec.AppendEntity(acBkRf)
            acTrans.AddNewlyCreatedDBObject(acBkRf, True)


            ' Exploding, appending the pieces and erasing the reference all happen inside this one
            ' transaction. If any step throws, the commit is never reached, and neither the
            ' reference nor the pieces are kept.
            ExplodeAndSetTextHeight(acBkRf, acTrans, acBlkTblRec)
            acBkRf.Erase()

            acTrans.Commit()
        End Using

    End Sub

    Public Sub Add_Frame_Block_2(X As Decimal, Y As Decimal)
        Dim acDoc As Document
        acDoc = Application.DocumentManager.MdiActiveDocument

        Dim acCurDb As Database
        acCurDb = acDoc.Database

        Using acTrans As Transaction = acCurDb.TransactionManager.StartTransaction()
            Dim acBlkTbl As BlockTable
            acBlkTbl = acTrans.GetObject(acCurDb.BlockTableId, OpenMode.ForRead)

            Dim acBlkTblRec As BlockTableRecord
            acBlkTblRec = acTrans.GetObject(acBlkTbl(BlockTableRecord.ModelSpace), OpenMode.ForWrite)

            Dim tFrame As String
            tFrame = "FRAME_BLOCK_2_"
            ' The block name depends on SYS_Vi_Tri_Noi_Thep. GiuaCot uses FRAME_BLOCK_2_ plus
            ' Get_SYS_Frame_Cy(), and ChanCot uses FRAME_BLOCK_21_ plus the same suffix. Any other
            ' value leaves the bare name FRAME_BLOCK_2_. If the suffix is 3 under ChanCot, the
            ' block looked up is FRAME_BLOCK_21_3. Each name reached this way must exist as a
            ' block definition.
            Select Case SYS_Vi_Tri_Noi_Thep
                Case ViTriNoiThep.GiuaCot
                    tFrame = "FRAME_BLOCK_2_" & Get_SYS_Frame_Cy()
                Case ViTriNoiThep.ChanCot
                    tFrame = "FRAME_BLOCK_21_" & Get_SYS_Frame_Cy()
            End Select

            Dim acBkRfId As ObjectId
            acBkRfId = acBlkTbl.Item(tFrame)


            Dim acBkRf As BlockReference
            acBkRf = New BlockReference(New Point3d(X, Y, 0), acBkRfId)
            ' The temporary reference goes on the LA_KHAC layer, whereas Add_Frame_Block_1 uses
            ' LA_TEXT.
            acBkRf.Layer = LA_KHAC()
            acBlkTblRec.AppendEntity(acBkRf)
            acTrans.AddNewlyCreatedDBObject(acBkRf, True)

            ExplodeAndSetTextHeight(acBkRf, acTrans, acBlkTblRec)
            acBkRf.Erase()

            acTrans.Commit()
        End Using

    End Sub

    Public Sub Add_Frame_Block_3(X As Decimal, Y As Decimal)
        Dim acDoc As Document
        acDoc = Application.DocumentManager.MdiActiveDocument

        Dim acCurDb As Database
        acCurDb = acDoc.Database

        Using acTrans As Transaction = acCurDb.TransactionManager.StartTransaction()
            Dim acBlkTbl As BlockTable
            acBlkTbl = acTrans.GetObject(acCurDb.BlockTableId, OpenMode.ForRead)

            Dim acBlkTblRec As BlockTableRecord
            acBlkTblRec = acTrans.GetObject(acBlkTbl(BlockTableRecord.ModelSpace), OpenMode.ForWrite)

            Dim tFrame As String
            tFrame = "FRAME_BLOCK_3_"
            ' Same selection as Add_Frame_Block_2, using the 3 and 31 stems; for example,
            ' FRAME_BLOCK_31_ plus the suffix under ChanCot.
            Select Case SYS_Vi_Tri_Noi_Thep
                Case ViTriNoiThep.GiuaCot
                    tFrame = "FRAME_BLOCK_3_" & Get_SYS_Frame_Cy()
                Case ViTriNoiThep.ChanCot
                    tFrame = "FRAME_BLOCK_31_" & Get_SYS_Frame_Cy()
            End Select

            Dim acBkRfId As ObjectId
            acBkRfId = acBlkTbl.Item(tFrame)


            Dim acBkRf As BlockReference
            acBkRf = New BlockReference(New Point3d(X, Y, 0), acBkRfId)
            acBkRf.Layer = LA_KHAC()
            acBlkTblRec.AppendEntity(acBkRf)
            acTrans.AddNewlyCreatedDBObject(acBkRf, True)

            ExplodeAndSetTextHeight(acBkRf, acTrans, acBlkTblRec)
            acBkRf.Erase()

            acTrans.Commit()
        End Using

    End Sub

    ''' <summary>
    ''' Explode fills the collection with new entities that are not yet in the database. The loop
    ''' appends each one to model space and registers it with the caller's transaction, and
    ''' committing is left to the caller. The reference passed in is not erased here, so callers
    ''' erase it afterwards. Every exploded item is treated as an Entity by the For Each.
    ''' </summary>
    Public Sub ExplodeAndSetTextHeight(BlockRef As BlockReference, acTrans As Transaction, acBlkTblRec As BlockTableRecord)
        Dim Entryt As New DBObjectCollection
        Dim acCaoChu As Object = caochu_MD()
        BlockRef.Explode(Entryt)
        ' Heights are changed before the pieces are appended, while they are still plain in-memory
        ' objects.
        SetTextHeight(Entryt)
        For Each acEnt As Entity In Entryt
            acBlkTblRec.AppendEntity(acEnt)
            acTrans.AddNewlyCreatedDBObject(acEnt, True)
        Next
    End Sub

    ''' <summary>
    ''' Walks the collection and gives every single-line text the height returned by caochu_MD.
    ''' Every rotated or aligned dimension gets a text height override of the same value, and other
    ''' entity types are left as they are. The value is held as Object and converted on each
    ''' assignment.
    ''' </summary>
    Public Sub SetTextHeight(dbs As DBObjectCollection)

        Dim acCaoChu As Object = caochu_MD()

        For Each obj As Entity In dbs
            ' TryCast yields Nothing for a non-matching type, so each of the three checks touches
            ' only its own type. Multi-line text is not a DBText and keeps its height.
            Dim acMText As DBText = TryCast(obj, DBText)
            If Not (TryCast(obj, DBText) Is Nothing) Then
                acMText.Height = acCaoChu
            End If

            Dim RotatedDimension As RotatedDimension = TryCast(obj, RotatedDimension)
            If Not (TryCast(obj, RotatedDimension) Is Nothing) Then
                RotatedDimension.Dimtxt = acCaoChu
            End If

            Dim acAliDim As AlignedDimension = TryCast(obj, AlignedDimension)
            If Not (TryCast(obj, AlignedDimension) Is Nothing) Then
                acAliDim.Dimtxt = acCaoChu
            End If
        Next


    End Sub
    ''' <summary>
    ''' Unlike frames 2 and 3, this name takes no suffix: it is FRAME_BLOCK_41 for ChanCot and
    ''' FRAME_BLOCK_4 otherwise.
    ''' </summary>
    Public Sub Add_Frame_Block_4(X As Decimal, Y As Decimal)
        Dim acDoc As Document
        acDoc = Application.DocumentManager.MdiActiveDocument

        Dim acCurDb As Database
        acCurDb = acDoc.Database

        Using acTrans As Transaction = acCurDb.TransactionManager.StartTransaction()
            Dim acBlkTbl As BlockTable
            acBlkTbl = acTrans.GetObject(acCurDb.BlockTableId, OpenMode.ForRead)

            Dim acBlkTblRec As BlockTableRecord
            acBlkTblRec = acTrans.GetObject(acBlkTbl(BlockTableRecord.ModelSpace), OpenMode.ForWrite)

            Dim tFrame As String
            tFrame = "FRAME_BLOCK_4"
            Select Case SYS_Vi_Tri_Noi_Thep
                Case ViTriNoiThep.GiuaCot
                    tFrame = "FRAME_BLOCK_4"
                Case ViTriNoiThep.ChanCot
                    tFrame = "FRAME_BLOCK_41"
            End Select

            Dim acBkRfId As ObjectId
            acBkRfId = acBlkTbl.Item(tFrame)


            Dim acBkRf As BlockReference
            acBkRf = New BlockReference(New Point3d(X, Y, 0), acBkRfId)
            acBkRf.Layer = LA_KHAC()
            acBlkTblRec.AppendEntity(acBkRf)
            acTrans.AddNewlyCreatedDBObject(acBkRf, True)

            ExplodeAndSetTextHeight(acBkRf, acTrans, acBlkTblRec)
            acBkRf.Erase()

            acTrans.Commit()
        End Using

    End Sub


    ''' <summary>
    ''' Inserts BLOCK.TC at (X, Y) on the LA_TC layer. By default the reference is exploded into
    ''' model space and erased, leaving loose entities. Passing ExPlode False keeps it as a single
    ''' block reference.
    ''' </summary>
    Public Sub Add_SNodec(X As Decimal, Y As Decimal, Optional ExPlode As Boolean = True)
        Dim acDoc As Document
        acDoc = Application.DocumentManager.MdiActiveDocument

        Dim acCurDb As Database
        acCurDb = acDoc.Database

        Using acTrans As Transaction = acCurDb.TransactionManager.StartTransaction()
            Dim acBlkTbl As BlockTable
            acBlkTbl = acTrans.GetObject(acCurDb.BlockTableId, OpenMode.ForRead)

            Dim acBlkTblRec As BlockTableRecord
            acBlkTblRec = acTrans.GetObject(acBlkTbl(BlockTableRecord.ModelSpace), OpenMode.ForWrite)

            Dim acBkRfId As ObjectId
            acBkRfId = acBlkTbl.Item("BLOCK.TC")


            Dim acBkRf As BlockReference
            acBkRf = New BlockReference(New Point3d(X, Y, 0), acBkRfId)
            acBkRf.Layer = LA_TC()

            acBlkTblRec.AppendEntity(acBkRf)

            acTrans.AddNewlyCreatedDBObject(acBkRf, True)

            If ExPlode = True Then
                ' ExplodeToOwnerSpace adds the exploded pieces directly to the space that owns the
                ' reference. That is why the reference is appended to model space before this
                ' call.
                acBkRf.ExplodeToOwnerSpace()
                acBkRf.Erase()
            End If
            acTrans.Commit()
        End Using

    End Sub

    ''' <summary>
    ''' Same insertion as Add_SNodec, but with a caller-supplied block name and no explode step, so
    ''' the result is a block reference. TenBlock must name an existing definition.
    ''' </summary>
    Public Sub Add_SNodec_tenBlock(X As Decimal, Y As Decimal, TenBlock As String)
        Dim acDoc As Document
        acDoc = Application.DocumentManager.MdiActiveDocument

        Dim acCurDb As Database
        acCurDb = acDoc.Database

        Using acTrans As Transaction = acCurDb.TransactionManager.StartTransaction()
            Dim acBlkTbl As BlockTable
            acBlkTbl = acTrans.GetObject(acCurDb.BlockTableId, OpenMode.ForRead)

            Dim acBlkTblRec As BlockTableRecord
            acBlkTblRec = acTrans.GetObject(acBlkTbl(BlockTableRecord.ModelSpace), OpenMode.ForWrite)

            Dim acBkRfId As ObjectId
            acBkRfId = acBlkTbl.Item(TenBlock)

            Dim acBkRf As BlockReference
            acBkRf = New BlockReference(New Point3d(X, Y, 0), acBkRfId)
            acBkRf.Layer = LA_TC()

            acBlkTblRec.AppendEntity(acBkRf)

            acTrans.AddNewlyCreatedDBObject(acBkRf, True)


            acTrans.Commit()
        End Using

    End Sub

    ''' <summary>
    ''' Draws a short diagonal tick centered on (X, Y), rising to the right at 45 degrees and sized
    ''' from the small text height. With SYS_D_TextH_SMc 25, each end is offset 5.625 along both
    ''' axes, giving a tick about 15.9 long.
    ''' </summary>
    Public Sub Add_Stickc(X As Decimal, Y As Decimal)
        Dim acDoc As Document
        acDoc = Application.DocumentManager.MdiActiveDocument

        Dim acCurDb As Database
        acCurDb = acDoc.Database

        Using acTrans As Transaction = acCurDb.TransactionManager.StartTransaction()
            Dim acBlkTbl As BlockTable
            acBlkTbl = acTrans.GetObject(acCurDb.BlockTableId, OpenMode.ForRead)

            Dim acBlkTblRec As BlockTableRecord
            acBlkTblRec = acTrans.GetObject(acBlkTbl(BlockTableRecord.ModelSpace), OpenMode.ForWrite)

            Dim acPoly As Line = New Line(New Point3d(X - 0.225 * SYS_D_TextH_SMc, Y - 0.225 * SYS_D_TextH_SMc, 0), New Point3d(X + 0.225 * SYS_D_TextH_SMc, Y + 0.225 * SYS_D_TextH_SMc, 0))
            acPoly.SetDatabaseDefaults()
            acPoly.Layer = LA_KHAC()
            acPoly.ColorIndex = 251

            acBlkTblRec.AppendEntity(acPoly)
            acTrans.AddNewlyCreatedDBObject(acPoly, True)

            acTrans.Commit()
        End Using

    End Sub

    ''' <summary>
    ''' Same tick, but drawn on the caller's layer with color index 3 instead of LA_KHAC and 251.
    ''' </summary>
    Public Sub Add_Stickc_with_Layer(X As Decimal, Y As Decimal, tLayer As String)
        Dim acDoc As Document
        acDoc = Application.DocumentManager.MdiActiveDocument

        Dim acCurDb As Database
        acCurDb = acDoc.Database

        Using acTrans As Transaction = acCurDb.TransactionManager.StartTransaction()
            Dim acBlkTbl As BlockTable
            acBlkTbl = acTrans.GetObject(acCurDb.BlockTableId, OpenMode.ForRead)

            Dim acBlkTblRec As BlockTableRecord
            acBlkTblRec = acTrans.GetObject(acBlkTbl(BlockTableRecord.ModelSpace), OpenMode.ForWrite)

            Dim acPoly As Line = New Line(New Point3d(X - 0.225 * SYS_D_TextH_SMc, Y - 0.225 * SYS_D_TextH_SMc, 0), New Point3d(X + 0.225 * SYS_D_TextH_SMc, Y + 0.225 * SYS_D_TextH_SMc, 0))
            acPoly.SetDatabaseDefaults()
            acPoly.Layer = tLayer
            acPoly.ColorIndex = 3

            acBlkTblRec.AppendEntity(acPoly)
            acTrans.AddNewlyCreatedDBObject(acPoly, True)

            acTrans.Commit()
        End Using

    End Sub

    ''' <summary>
    ''' Circle of radius R centered at (X, Y) on the given layer, keeping the database's default
    ''' color.
    ''' </summary>
    Public Sub Add_Circle(X As Decimal, Y As Decimal, R As Decimal, tLayer As String)
        Dim acDoc As Document
        acDoc = Application.DocumentManager.MdiActiveDocument

        Dim acCurDb As Database
        acCurDb = acDoc.Database

        Using acTrans As Transaction = acCurDb.TransactionManager.StartTransaction()
            Dim acBlkTbl As BlockTable
            acBlkTbl = acTrans.GetObject(acCurDb.BlockTableId, OpenMode.ForRead)

            Dim acBlkTblRec As BlockTableRecord
            acBlkTblRec = acTrans.GetObject(acBlkTbl(BlockTableRecord.ModelSpace), OpenMode.ForWrite)

            Dim acPoly As Circle = New Circle()
            acPoly.SetDatabaseDefaults()

            acPoly.Center = New Point3d(X, Y, 0)
            acPoly.Radius = R
            acPoly.Layer = tLayer

            acBlkTblRec.AppendEntity(acPoly)
            acTrans.AddNewlyCreatedDBObject(acPoly, True)

            acTrans.Commit()
        End Using


    End Sub

    ''' <summary>
    ''' Circle whose radius equals the small text height, drawn on LA_TEXT with color 251.
    ''' Add_SoThepc and Add_SoThepc_R90 center a label on it.
    ''' </summary>
    Public Sub Add_Circle_ST(X As Decimal, Y As Decimal)
        Dim acDoc As Document
        acDoc = Application.DocumentManager.MdiActiveDocument

        Dim acCurDb As Database
        acCurDb = acDoc.Database

        Using acTrans As Transaction = acCurDb.TransactionManager.StartTransaction()
            Dim acBlkTbl As BlockTable
            acBlkTbl = acTrans.GetObject(acCurDb.BlockTableId, OpenMode.ForRead)

            Dim acBlkTblRec As BlockTableRecord
            acBlkTblRec = acTrans.GetObject(acBlkTbl(BlockTableRecord.ModelSpace), OpenMode.ForWrite)

            Dim acPoly As Circle = New Circle()

            acPoly.SetDatabaseDefaults()

            acPoly.Center = New Point3d(X, Y, 0)
            acPoly.Radius = SYS_D_TextH_SMc
            acPoly.Layer = LA_TEXT()
            acPoly.ColorIndex = 251

            acBlkTblRec.AppendEntity(acPoly)
            acTrans.AddNewlyCreatedDBObject(acPoly, True)

            acTrans.Commit()
        End Using


    End Sub

    ''' <summary>
    ''' Left-aligned single-line text placed by Position at (X, Y). It uses the STEXT style, the
    ''' small height, the shared width factor SYS_D_TextWFc and the LA_TEXT layer. The STEXT id is
    ''' read by name, so that style must exist.
    ''' </summary>
    Public Sub Add_Text_L_SMTextc(X As Decimal, Y As Decimal, tText As String)
        Dim acDoc As Document
        acDoc = Application.DocumentManager.MdiActiveDocument

        Dim acCurDb As Database
        acCurDb = acDoc.Database

        Using acTrans As Transaction = acCurDb.TransactionManager.StartTransaction()
            Dim acBlkTbl As BlockTable
            acBlkTbl = acTrans.GetObject(acCurDb.BlockTableId, OpenMode.ForRead)

            Dim acBlkTblRec As BlockTableRecord
            acBlkTblRec = acTrans.GetObject(acBlkTbl(BlockTableRecord.ModelSpace), OpenMode.ForWrite)

            Dim acTextStyTbl As TextStyleTable
            acTextStyTbl = acTrans.GetObject(acCurDb.TextStyleTableId, OpenMode.ForRead)

            Dim acText As DBText = New DBText()

            acText.SetDatabaseDefaults()
            acText.Position = New Point3d(X, Y, 0)
            ' The style is applied after SetDatabaseDefaults, so it replaces the current style the
            ' defaults assigned.
            SET_TEXT_STYLE(acText, acTextStyTbl.Item("STEXT"))

            acText.Height = SYS_D_TextH_SMc
            acText.TextString = tText
            acText.WidthFactor = SYS_D_TextWFc
            acText.Layer = LA_TEXT()

            acBlkTblRec.AppendEntity(acText)
            acTrans.AddNewlyCreatedDBObject(acText, True)

            acTrans.Commit()
        End Using

    End Sub

    ''' <summary>
    ''' Same as Add_Text_L_SMTextc, except that the caller supplies the height and layer.
    ''' </summary>
    Public Sub Add_Text_L_SMTextc_with_Height_Layer(X As Decimal, Y As Decimal, tText As String, tHeight As Decimal, tLayer As String)
        Dim acDoc As Document
        acDoc = Application.DocumentManager.MdiActiveDocument

        Dim acCurDb As Database
        acCurDb = acDoc.Database

        Using acTrans As Transaction = acCurDb.TransactionManager.StartTransaction()
            Dim acBlkTbl As BlockTable
            acBlkTbl = acTrans.GetObject(acCurDb.BlockTableId, OpenMode.ForRead)

            Dim acBlkTblRec As BlockTableRecord
            acBlkTblRec = acTrans.GetObject(acBlkTbl(BlockTableRecord.ModelSpace), OpenMode.ForWrite)

            Dim acTextStyTbl As TextStyleTable
            acTextStyTbl = acTrans.GetObject(acCurDb.TextStyleTableId, OpenMode.ForRead)

            Dim acText As DBText = New DBText()

            acText.SetDatabaseDefaults()
            acText.Position = New Point3d(X, Y, 0)
            SET_TEXT_STYLE(acText, acTextStyTbl.Item("STEXT"))

            acText.Height = tHeight
            acText.TextString = tText
            acText.WidthFactor = SYS_D_TextWFc
            acText.Layer = tLayer

            acBlkTblRec.AppendEntity(acText)
            acTrans.AddNewlyCreatedDBObject(acText, True)

            acTrans.Commit()
        End Using

    End Sub

    ''' <summary>
    ''' Same as Add_Text_L_SMTextc, except that the caller supplies the layer.
    ''' </summary>
    Public Sub Add_Text_L_SMTextc_with_Layer(X As Decimal, Y As Decimal, tText As String, tLayer As String)
        Dim acDoc As Document
        acDoc = Application.DocumentManager.MdiActiveDocument

        Dim acCurDb As Database
        acCurDb = acDoc.Database

        Using acTrans As Transaction = acCurDb.TransactionManager.StartTransaction()
            Dim acBlkTbl As BlockTable
            acBlkTbl = acTrans.GetObject(acCurDb.BlockTableId, OpenMode.ForRead)

            Dim acBlkTblRec As BlockTableRecord
            acBlkTblRec = acTrans.GetObject(acBlkTbl(BlockTableRecord.ModelSpace), OpenMode.ForWrite)

            Dim acTextStyTbl As TextStyleTable
            acTextStyTbl = acTrans.GetObject(acCurDb.TextStyleTableId, OpenMode.ForRead)

            Dim acText As DBText = New DBText()

            acText.SetDatabaseDefaults()
            acText.Position = New Point3d(X, Y, 0)
            SET_TEXT_STYLE(acText, acTextStyTbl.Item("STEXT"))

            acText.Height = SYS_D_TextH_SMc
            acText.TextString = tText
            acText.WidthFactor = SYS_D_TextWFc
            acText.Layer = tLayer

            acBlkTblRec.AppendEntity(acText)
            acTrans.AddNewlyCreatedDBObject(acText, True)

            acTrans.Commit()
        End Using

    End Sub


    ''' <summary>
    ''' A rotation of pi/2 turns the text a quarter turn counter-clockwise, so it reads upward from
    ''' the insertion point.
    ''' </summary>
    Public Sub Add_Text_L_SMTextc_with_Layer_R90(X As Decimal, Y As Decimal, tText As String, tLayer As String)
        Dim acDoc As Document
        acDoc = Application.DocumentManager.MdiActiveDocument

        Dim acCurDb As Database
        acCurDb = acDoc.Database

        Using acTrans As Transaction = acCurDb.TransactionManager.StartTransaction()
            Dim acBlkTbl As BlockTable
            acBlkTbl = acTrans.GetObject(acCurDb.BlockTableId, OpenMode.ForRead)

            Dim acBlkTblRec As BlockTableRecord
            acBlkTblRec = acTrans.GetObject(acBlkTbl(BlockTableRecord.ModelSpace), OpenMode.ForWrite)

            Dim acTextStyTbl As TextStyleTable
            acTextStyTbl = acTrans.GetObject(acCurDb.TextStyleTableId, OpenMode.ForRead)

            Dim acText As DBText = New DBText()

            acText.SetDatabaseDefaults()
            acText.Rotation = Math.PI / 2
            acText.Position = New Point3d(X, Y, 0)
            SET_TEXT_STYLE(acText, acTextStyTbl.Item("STEXT"))

            acText.Height = SYS_D_TextH_SMc
            acText.TextString = tText
            acText.WidthFactor = SYS_D_TextWFc
            acText.Layer = tLayer

            acBlkTblRec.AppendEntity(acText)
            acTrans.AddNewlyCreatedDBObject(acText, True)

            acTrans.Commit()
        End Using

    End Sub

    ''' <summary>
    ''' Centered text. For any justification other than left, placement comes from AlignmentPoint,
    ''' so that is the point set here and Position is not set.
    ''' </summary>
    Public Sub Add_Text_M_SMText_with_Layer(X As Decimal, Y As Decimal, tText As String, tLayer As String)
        Dim acDoc As Document
        acDoc = Application.DocumentManager.MdiActiveDocument

        Dim acCurDb As Database
        acCurDb = acDoc.Database

        Using acTrans As Transaction = acCurDb.TransactionManager.StartTransaction()
            Dim acBlkTbl As BlockTable
            acBlkTbl = acTrans.GetObject(acCurDb.BlockTableId, OpenMode.ForRead)

            Dim acBlkTblRec As BlockTableRecord
            acBlkTblRec = acTrans.GetObject(acBlkTbl(BlockTableRecord.ModelSpace), OpenMode.ForWrite)

            Dim acTextStyTbl As TextStyleTable
            acTextStyTbl = acTrans.GetObject(acCurDb.TextStyleTableId, OpenMode.ForRead)

            Dim acText As DBText = New DBText()

            acText.SetDatabaseDefaults()
            acText.HorizontalMode = TextHorizontalMode.TextCenter
            acText.AlignmentPoint = New Point3d(X, Y, 0)
            SET_TEXT_STYLE(acText, acTextStyTbl.Item("STEXT"))

            acText.Height = SYS_D_TextH_SMc
            acText.TextString = tText
            acText.WidthFactor = SYS_D_TextWFc
            acText.Layer = tLayer

            acBlkTblRec.AppendEntity(acText)
            acTrans.AddNewlyCreatedDBObject(acText, True)

            acTrans.Commit()
        End Using

    End Sub

    ''' <summary>
    ''' Right-aligned, so the text ends at (X, Y). Color index 60 is fixed here, unlike the
    ''' left-aligned and centered small-text helpers.
    ''' </summary>
    Public Sub Add_Text_R_SMText_with_Layer(X As Decimal, Y As Decimal, tText As String, tLayer As String)
        Dim acDoc As Document
        acDoc = Application.DocumentManager.MdiActiveDocument

        Dim acCurDb As Database
        acCurDb = acDoc.Database

        Using acTrans As Transaction = acCurDb.TransactionManager.StartTransaction()
            Dim acBlkTbl As BlockTable
            acBlkTbl = acTrans.GetObject(acCurDb.BlockTableId, OpenMode.ForRead)

            Dim acBlkTblRec As BlockTableRecord
            acBlkTblRec = acTrans.GetObject(acBlkTbl(BlockTableRecord.ModelSpace), OpenMode.ForWrite)

            Dim acTextStyTbl As TextStyleTable
            acTextStyTbl = acTrans.GetObject(acCurDb.TextStyleTableId, OpenMode.ForRead)

            Dim acText As DBText = New DBText()

            acText.SetDatabaseDefaults()
            acText.HorizontalMode = TextHorizontalMode.TextRight
            acText.AlignmentPoint = New Point3d(X, Y, 0)
            SET_TEXT_STYLE(acText, acTextStyTbl.Item("STEXT"))

            acText.Height = SYS_D_TextH_SMc
            acText.TextString = tText
            acText.WidthFactor = SYS_D_TextWFc
            acText.Layer = tLayer
            acText.ColorIndex = 60

            acBlkTblRec.AppendEntity(acText)
            acTrans.AddNewlyCreatedDBObject(acText, True)

            acTrans.Commit()
        End Using

    End Sub

    ''' <summary>
    ''' Right-aligned and turned a quarter turn, so the upward-reading string lies below (X, Y) and
    ''' ends there.
    ''' </summary>
    Public Sub Add_Text_R_SMText_with_Layer_R90(X As Decimal, Y As Decimal, tText As String, tLayer As String)
        Dim acDoc As Document
        acDoc = Application.DocumentManager.MdiActiveDocument

        Dim acCurDb As Database
        acCurDb = acDoc.Database

        Using acTrans As Transaction = acCurDb.TransactionManager.StartTransaction()
            Dim acBlkTbl As BlockTable
            acBlkTbl = acTrans.GetObject(acCurDb.BlockTableId, OpenMode.ForRead)

            Dim acBlkTblRec As BlockTableRecord
            acBlkTblRec = acTrans.GetObject(acBlkTbl(BlockTableRecord.ModelSpace), OpenMode.ForWrite)

            Dim acTextStyTbl As TextStyleTable
            acTextStyTbl = acTrans.GetObject(acCurDb.TextStyleTableId, OpenMode.ForRead)

            Dim acText As DBText = New DBText()

            acText.SetDatabaseDefaults()
            acText.Rotation = Math.PI / 2
            acText.HorizontalMode = TextHorizontalMode.TextRight
            acText.AlignmentPoint = New Point3d(X, Y, 0)
            SET_TEXT_STYLE(acText, acTextStyTbl.Item("STEXT"))

            acText.Height = SYS_D_TextH_SMc
            acText.TextString = tText
            acText.WidthFactor = SYS_D_TextWFc
            acText.Layer = tLayer

            acBlkTblRec.AppendEntity(acText)
            acTrans.AddNewlyCreatedDBObject(acText, True)

            acTrans.Commit()
        End Using

    End Sub

    ''' <summary>
    ''' Centered horizontally on (X, Y) at the baseline, using the middle text height, the LA_TEXT
    ''' layer and color 60.
    ''' </summary>
    Public Sub Add_Text_M_MIDText(X As Decimal, Y As Decimal, tText As String)
        Dim acDoc As Document
        acDoc = Application.DocumentManager.MdiActiveDocument

        Dim acCurDb As Database
        acCurDb = acDoc.Database

        Using acTrans As Transaction = acCurDb.TransactionManager.StartTransaction()
            Dim acBlkTbl As BlockTable
            acBlkTbl = acTrans.GetObject(acCurDb.BlockTableId, OpenMode.ForRead)

            Dim acBlkTblRec As BlockTableRecord
            acBlkTblRec = acTrans.GetObject(acBlkTbl(BlockTableRecord.ModelSpace), OpenMode.ForWrite)

            Dim acTextStyTbl As TextStyleTable
            acTextStyTbl = acTrans.GetObject(acCurDb.TextStyleTableId, OpenMode.ForRead)

            Dim acText As DBText = New DBText()

            acText.SetDatabaseDefaults()
            acText.HorizontalMode = TextHorizontalMode.TextCenter
            acText.AlignmentPoint = New Point3d(X, Y, 0)
            SET_TEXT_STYLE(acText, acTextStyTbl.Item("STEXT"))
            acText.Height = SYS_D_TextH_MIDc
            acText.TextString = tText
            acText.WidthFactor = SYS_D_TextWFc

            acText.Layer = LA_TEXT()
            acText.ColorIndex = 60

            acBlkTblRec.AppendEntity(acText)
            acTrans.AddNewlyCreatedDBObject(acText, True)

            acTrans.Commit()
        End Using

    End Sub

    ''' <summary>
    ''' Centered both horizontally and vertically, so (X, Y) is the visual middle of the text. The
    ''' axis bubbles rely on this to put their label in the middle of the circle.
    ''' </summary>
    Public Sub Add_Text_MC_MIDText_with_Layer(X As Decimal, Y As Decimal, tText As String, tLayer As String)
        Dim acDoc As Document
        acDoc = Application.DocumentManager.MdiActiveDocument

        Dim acCurDb As Database
        acCurDb = acDoc.Database

        Using acTrans As Transaction = acCurDb.TransactionManager.StartTransaction()
            Dim acBlkTbl As BlockTable
            acBlkTbl = acTrans.GetObject(acCurDb.BlockTableId, OpenMode.ForRead)

            Dim acBlkTblRec As BlockTableRecord
            acBlkTblRec = acTrans.GetObject(acBlkTbl(BlockTableRecord.ModelSpace), OpenMode.ForWrite)

            Dim acTextStyTbl As TextStyleTable
            acTextStyTbl = acTrans.GetObject(acCurDb.TextStyleTableId, OpenMode.ForRead)

            Dim acText As DBText = New DBText()

            acText.SetDatabaseDefaults()
            acText.HorizontalMode = TextHorizontalMode.TextCenter
            acText.VerticalMode = TextVerticalMode.TextVerticalMid
            acText.AlignmentPoint = New Point3d(X, Y, 0)
            SET_TEXT_STYLE(acText, acTextStyTbl.Item("STEXT"))
            acText.Height = SYS_D_TextH_MIDc
            acText.TextString = tText
            acText.WidthFactor = SYS_D_TextWFc
            acText.Layer = tLayer
            acText.ColorIndex = 60

            acBlkTblRec.AppendEntity(acText)
            acTrans.AddNewlyCreatedDBObject(acText, True)

            acTrans.Commit()
        End Using

    End Sub


    ''' <summary>
    ''' Left-aligned large text that takes the width factor from the caller instead of
    ''' SYS_D_TextWFc.
    ''' </summary>
    Public Sub Add_Text_L_BIGText_with_WF(X As Decimal, Y As Decimal, tText As String, WF As Decimal)
        Dim acDoc As Document
        acDoc = Application.DocumentManager.MdiActiveDocument

        Dim acCurDb As Database
        acCurDb = acDoc.Database

        Using acTrans As Transaction = acCurDb.TransactionManager.StartTransaction()
            Dim acBlkTbl As BlockTable
            acBlkTbl = acTrans.GetObject(acCurDb.BlockTableId, OpenMode.ForRead)

            Dim acBlkTblRec As BlockTableRecord
            acBlkTblRec = acTrans.GetObject(acBlkTbl(BlockTableRecord.ModelSpace), OpenMode.ForWrite)

            Dim acTextStyTbl As TextStyleTable
            acTextStyTbl = acTrans.GetObject(acCurDb.TextStyleTableId, OpenMode.ForRead)

            Dim acText As DBText = New DBText()

            acText.SetDatabaseDefaults()
            acText.Position = New Point3d(X, Y, 0)
            SET_TEXT_STYLE(acText, acTextStyTbl.Item("STEXT"))


            acText.Height = SYS_D_TextH_BIGc
            acText.TextString = tText
            acText.WidthFactor = WF
            acText.Layer = LA_TEXT()
            acText.ColorIndex = 60

            acBlkTblRec.AppendEntity(acText)
            acTrans.AddNewlyCreatedDBObject(acText, True)

            acTrans.Commit()
        End Using

    End Sub

    ''' <summary>
    ''' Large text centered at the baseline, on LA_TEXT with color 60.
    ''' </summary>
    Public Sub Add_Text_M_BIGText(X As Decimal, Y As Decimal, tText As String)
        Dim acDoc As Document
        acDoc = Application.DocumentManager.MdiActiveDocument

        Dim acCurDb As Database
        acCurDb = acDoc.Database

        Using acTrans As Transaction = acCurDb.TransactionManager.StartTransaction()
            Dim acBlkTbl As BlockTable
            acBlkTbl = acTrans.GetObject(acCurDb.BlockTableId, OpenMode.ForRead)

            Dim acBlkTblRec As BlockTableRecord
            acBlkTblRec = acTrans.GetObject(acBlkTbl(BlockTableRecord.ModelSpace), OpenMode.ForWrite)

            Dim acTextStyTbl As TextStyleTable
            acTextStyTbl = acTrans.GetObject(acCurDb.TextStyleTableId, OpenMode.ForRead)

            Dim acText As DBText = New DBText()

            acText.SetDatabaseDefaults()
            acText.HorizontalMode = TextHorizontalMode.TextCenter
            acText.AlignmentPoint = New Point3d(X, Y, 0)
            SET_TEXT_STYLE(acText, acTextStyTbl.Item("STEXT"))

            acText.Height = SYS_D_TextH_BIGc
            acText.TextString = tText
            acText.WidthFactor = SYS_D_TextWFc
            acText.Layer = LA_TEXT()
            acText.ColorIndex = 60

            acBlkTblRec.AppendEntity(acText)
            acTrans.AddNewlyCreatedDBObject(acText, True)

            acTrans.Commit()
        End Using

    End Sub

    ''' <summary>
    ''' Same as Add_Text_M_BIGText, but with the width factor passed in.
    ''' </summary>
    Public Sub Add_Text_M_BIGText_with_WF(X As Decimal, Y As Decimal, tText As String, WF As Decimal)
        Dim acDoc As Document
        acDoc = Application.DocumentManager.MdiActiveDocument

        Dim acCurDb As Database
        acCurDb = acDoc.Database

        Using acTrans As Transaction = acCurDb.TransactionManager.StartTransaction()
            Dim acBlkTbl As BlockTable
            acBlkTbl = acTrans.GetObject(acCurDb.BlockTableId, OpenMode.ForRead)

            Dim acBlkTblRec As BlockTableRecord
            acBlkTblRec = acTrans.GetObject(acBlkTbl(BlockTableRecord.ModelSpace), OpenMode.ForWrite)

            Dim acTextStyTbl As TextStyleTable
            acTextStyTbl = acTrans.GetObject(acCurDb.TextStyleTableId, OpenMode.ForRead)

            Dim acText As DBText = New DBText()

            acText.SetDatabaseDefaults()
            acText.HorizontalMode = TextHorizontalMode.TextCenter
            acText.AlignmentPoint = New Point3d(X, Y, 0)
            SET_TEXT_STYLE(acText, acTextStyTbl.Item("STEXT"))

            acText.Height = SYS_D_TextH_BIGc
            acText.TextString = tText
            acText.WidthFactor = WF
            acText.Layer = LA_TEXT()
            acText.ColorIndex = 60

            acBlkTblRec.AppendEntity(acText)
            acTrans.AddNewlyCreatedDBObject(acText, True)

            acTrans.Commit()
        End Using

    End Sub

    ''' <summary>
    ''' Large centered text turned a quarter turn, so it reads upward with its baseline midpoint at
    ''' (X, Y).
    ''' </summary>
    Public Sub Add_Text_M_BIGText_R90(X As Decimal, Y As Decimal, tText As String)
        Dim acDoc As Document
        acDoc = Application.DocumentManager.MdiActiveDocument

        Dim acCurDb As Database
        acCurDb = acDoc.Database

        Using acTrans As Transaction = acCurDb.TransactionManager.StartTransaction()
            Dim acBlkTbl As BlockTable
            acBlkTbl = acTrans.GetObject(acCurDb.BlockTableId, OpenMode.ForRead)

            Dim acBlkTblRec As BlockTableRecord
            acBlkTblRec = acTrans.GetObject(acBlkTbl(BlockTableRecord.ModelSpace), OpenMode.ForWrite)

            Dim acTextStyTbl As TextStyleTable
            acTextStyTbl = acTrans.GetObject(acCurDb.TextStyleTableId, OpenMode.ForRead)

            Dim acText As DBText = New DBText()

            acText.SetDatabaseDefaults()
            acText.Rotation = Math.PI / 2
            acText.HorizontalMode = TextHorizontalMode.TextCenter
            acText.AlignmentPoint = New Point3d(X, Y, 0)
            SET_TEXT_STYLE(acText, acTextStyTbl.Item("STEXT"))

            acText.Height = SYS_D_TextH_BIGc
            acText.TextString = tText
            acText.WidthFactor = SYS_D_TextWFc
            acText.Layer = LA_TEXT()
            acText.ColorIndex = 60

            acBlkTblRec.AppendEntity(acText)
            acTrans.AddNewlyCreatedDBObject(acText, True)

            acTrans.Commit()
        End Using

    End Sub

    ''' <summary>
    ''' Small text centered both ways on (X, Y). No color index is set, so it takes the default
    ''' color.
    ''' </summary>
    Public Sub Add_Text_ST(X As Decimal, Y As Decimal, tText As String)
        Dim acDoc As Document
        acDoc = Application.DocumentManager.MdiActiveDocument

        Dim acCurDb As Database
        acCurDb = acDoc.Database

        Using acTrans As Transaction = acCurDb.TransactionManager.StartTransaction()
            Dim acBlkTbl As BlockTable
            acBlkTbl = acTrans.GetObject(acCurDb.BlockTableId, OpenMode.ForRead)

            Dim acBlkTblRec As BlockTableRecord
            acBlkTblRec = acTrans.GetObject(acBlkTbl(BlockTableRecord.ModelSpace), OpenMode.ForWrite)

            Dim acTextStyTbl As TextStyleTable
            acTextStyTbl = acTrans.GetObject(acCurDb.TextStyleTableId, OpenMode.ForRead)

            Dim acText As DBText = New DBText()

            acText.SetDatabaseDefaults()
            acText.HorizontalMode = TextHorizontalMode.TextCenter
            acText.VerticalMode = TextVerticalMode.TextVerticalMid
            acText.AlignmentPoint = New Point3d(X, Y, 0)
            SET_TEXT_STYLE(acText, acTextStyTbl.Item("STEXT"))

            acText.Height = SYS_D_TextH_SMc
            acText.TextString = tText
            acText.Layer = LA_TEXT()
            acText.WidthFactor = SYS_D_TextWFc

            acBlkTblRec.AppendEntity(acText)
            acTrans.AddNewlyCreatedDBObject(acText, True)

            acTrans.Commit()
        End Using

    End Sub

    ''' <summary>
    ''' Same as Add_Text_ST, but rotated a quarter turn about its middle point.
    ''' </summary>
    Public Sub Add_Text_ST_R90(X As Decimal, Y As Decimal, tText As String)
        Dim acDoc As Document
        acDoc = Application.DocumentManager.MdiActiveDocument

        Dim acCurDb As Database
        acCurDb = acDoc.Database

        Using acTrans As Transaction = acCurDb.TransactionManager.StartTransaction()
            Dim acBlkTbl As BlockTable
            acBlkTbl = acTrans.GetObject(acCurDb.BlockTableId, OpenMode.ForRead)

            Dim acBlkTblRec As BlockTableRecord
            acBlkTblRec = acTrans.GetObject(acBlkTbl(BlockTableRecord.ModelSpace), OpenMode.ForWrite)

            Dim acTextStyTbl As TextStyleTable
            acTextStyTbl = acTrans.GetObject(acCurDb.TextStyleTableId, OpenMode.ForRead)

            Dim acText As DBText = New DBText()

            acText.SetDatabaseDefaults()
            acText.Rotation = Math.PI / 2
            acText.HorizontalMode = TextHorizontalMode.TextCenter
            acText.VerticalMode = TextVerticalMode.TextVerticalMid
            acText.AlignmentPoint = New Point3d(X, Y, 0)
            SET_TEXT_STYLE(acText, acTextStyTbl.Item("STEXT"))

            acText.Height = SYS_D_TextH_SMc
            acText.TextString = tText
            acText.Layer = LA_TEXT()

            acText.WidthFactor = SYS_D_TextWFc

            acBlkTblRec.AppendEntity(acText)
            acTrans.AddNewlyCreatedDBObject(acText, True)

            acTrans.Commit()
        End Using

    End Sub


    ''' <summary>
    ''' Draws the circle first, then the label centered on the same point, so the label sits inside
    ''' the circle. Each call commits its own transaction, so if the text step fails the circle
    ''' stays. SoThep is untyped and is converted to String when passed on.
    ''' </summary>
    Public Sub Add_SoThepc(X, Y, SoThep)
        Add_Circle_ST(X, Y)
        Add_Text_ST(X, Y, SoThep)
    End Sub

    ''' <summary>
    ''' Same pairing, with the label rotated a quarter turn.
    ''' </summary>
    Public Sub Add_SoThepc_R90(X, Y, SoThep)
        Add_Circle_ST(X, Y)
        Add_Text_ST_R90(X, Y, SoThep)
    End Sub

    ''' <summary>
    ''' If the label is blank after trimming, the sub exits before drawing anything. Otherwise the
    ''' circle radius equals the middle text height, so the middle-centered label lands at its
    ''' center. With Have_Leg, a vertical stub starts at the top of the circle and runs up 0.64
    ''' times the small text height. For heights 40 and 25, it spans Y+40 to Y+56.
    ''' </summary>
    Public Sub Add_Axis_Bubble_X(X As Decimal, Y As Decimal, tGrid_Info As DATA_GRID_LINE_INFO, Have_Leg As Boolean)
        If tGrid_Info.A_Label.Trim = "" Then
            Exit Sub
        End If
        Add_Circle(X, Y, SYS_D_TextH_MIDc, LA_KHAC)
        Add_Text_MC_MIDText_with_Layer(X, Y, tGrid_Info.A_Label.Trim, LA_TEXT)
        If Have_Leg = True Then
            Add_Linec(X, Y + SYS_D_TextH_MIDc, X, Y + SYS_D_TextH_MIDc + 0.64 * SYS_D_TextH_SMc, LA_KHAC)
        End If
    End Sub


    ''' <summary>
    ''' Same bubble, but the leg leaves the left edge of the circle and runs left along Y. For
    ''' heights 40 and 25, it spans X-40 to X-56.
    ''' </summary>
    Public Sub Add_Axis_Bubble_Y(X As Decimal, Y As Decimal, tGrid_Info As DATA_GRID_LINE_INFO, Have_Leg As Boolean)
        If tGrid_Info.A_Label.Trim = "" Then
            Exit Sub
        End If
        Add_Circle(X, Y, SYS_D_TextH_MIDc, LA_KHAC)
        Add_Text_MC_MIDText_with_Layer(X, Y, tGrid_Info.A_Label.Trim, LA_TEXT)

        If Have_Leg = True Then
            Add_Linec(X - SYS_D_TextH_MIDc, Y, X - SYS_D_TextH_MIDc - 0.64 * SYS_D_TextH_SMc, Y, LA_KHAC)
        End If
    End Sub

    ''' <summary>
    ''' Inserts BLOCK.COS at (X, Y) on LA_KHAC and keeps it whole as one reference, without
    ''' exploding it.
    ''' </summary>
    Public Sub Add_CosCDc_Symbol(X As Decimal, Y As Decimal)
        Dim acDoc As Document
        acDoc = Application.DocumentManager.MdiActiveDocument

        Dim acCurDb As Database
        acCurDb = acDoc.Database

        Using acTrans As Transaction = acCurDb.TransactionManager.StartTransaction()
            Dim acBlkTbl As BlockTable
            acBlkTbl = acTrans.GetObject(acCurDb.BlockTableId, OpenMode.ForWrite)

            Dim acBlkTblRec As BlockTableRecord
            acBlkTblRec = acTrans.GetObject(acBlkTbl(BlockTableRecord.ModelSpace), OpenMode.ForWrite)

            Dim acBkRfId As ObjectId
            acBkRfId = acBlkTbl.Item("BLOCK.COS")


            Dim acBkRf As BlockReference
            acBkRf = New BlockReference(New Point3d(X, Y, 0), acBkRfId)
            acBkRf.Layer = LA_KHAC()
            acBlkTblRec.AppendEntity(acBkRf)
            acTrans.AddNewlyCreatedDBObject(acBkRf, True)
            acTrans.Commit()
        End Using

    End Sub

    ''' <summary>
    ''' Same as Add_CosCDc_Symbol, but inserts the BLOCK.COSMI definition. Add_CosCDc_IN uses it for
    ''' the downward marker.
    ''' </summary>
    Public Sub Add_CosCDc_Symbol_IN(X As Decimal, Y As Decimal)
        Dim acDoc As Document
        acDoc = Application.DocumentManager.MdiActiveDocument

        Dim acCurDb As Database
        acCurDb = acDoc.Database

        Using acTrans As Transaction = acCurDb.TransactionManager.StartTransaction()
            Dim acBlkTbl As BlockTable
            acBlkTbl = acTrans.GetObject(acCurDb.BlockTableId, OpenMode.ForWrite)

            Dim acBlkTblRec As BlockTableRecord
            acBlkTblRec = acTrans.GetObject(acBlkTbl(BlockTableRecord.ModelSpace), OpenMode.ForWrite)

            Dim acBkRfId As ObjectId
            acBkRfId = acBlkTbl.Item("BLOCK.COSMI")


            Dim acBkRf As BlockReference
            acBkRf = New BlockReference(New Point3d(X, Y, 0), acBkRfId)
            acBkRf.Layer = LA_KHAC()
            acBlkTblRec.AppendEntity(acBkRf)
            acTrans.AddNewlyCreatedDBObject(acBkRf, True)
            acTrans.Commit()
        End Using

    End Sub


    ''' <summary>
    ''' Draws the upward elevation marker. It places the BLOCK.COS symbol at (X, Y), a vertical stem
    ''' at X+87.5 and a horizontal rule at Y+115 from X+12.5 to X+362.5. The stem rises 250 plus 100
    ''' per extra value, so it ends at Y+450 with three values and at Y+150 with none. All offsets
    ''' are fixed drawing units, independent of the text height globals.
    ''' </summary>
    Public Sub Add_CosCDc(X As Decimal, Y As Decimal, EL_Array As ArrayList)
        Dim i As Integer
        Add_CosCDc_Symbol(X, Y)
        Add_Linec(X + 87.5, Y, X + 87.5, Y + 250 + (EL_Array.Count - 1) * 100, LA_KHAC)
        Add_Linec(X + 87.5 - 75, Y + 115, X + 87.5 - 75 + 350, Y + 115, LA_KHAC)

        ' The loop is 1-based and reads item i-1. Each element must convert to Decimal.
        For i = 1 To EL_Array.Count
            Dim nc As Decimal
            nc = EL_Array.Item(i - 1)
            Dim tt As String
            ' Each value is rounded to three decimals and converted with Str, which pads
            ' non-negative numbers with a leading space that Trim removes.
            tt = Str(Math.Round(nc, 3)).Trim

            ' A non-negative value gains a '+' when it is 1 or more, or when its string starts
            ' with '.', which becomes '+0.'. Zero and other values under 1 that do not start with
            ' '.' get no sign. Worked through the padding below: '1.5' becomes '+1.5' then
            ' '+1.500'; '.25' becomes '+0.25' then '+0.250'; '2' becomes '+2.000'; '0' becomes
            ' '0.000'.
            If nc >= 0 Then
                If nc >= 1 Then
                    tt = "+" & tt
                Else
                    If Left(tt, 1) = "." Then
                        tt = "+0" & tt
                    End If
                End If
                ' Each check looks at the character 2, 3 or 4 places from the end. A '.' second
                ' from the end means one decimal and adds "00". A '.' third from the end means two
                ' decimals and adds "0". If the fourth character from the end is still not '.',
                ' the value had no fraction and gets ".000".
                If Left(Right(tt, 2), 1) = "." Then
                    tt = tt & "00"
                End If
                If Left(Right(tt, 3), 1) = "." Then
                    tt = tt & "0"
                End If

                If Left(Right(tt, 4), 1) <> "." Then
                    tt = tt & ".000"
                End If

            Else
                ' A negative value keeps the '-' produced by Str. Between -1 and 0, a leading '-.'
                ' gets a zero inserted, so '-.5' becomes '-0.5' and then '-0.500'. A value such as
                ' '-1.25' only needs padding and becomes '-1.250'.
                If nc > -1 Then
                    If Left(tt, 2) = "-." Then
                        ' Right(tt, Len(tt) - 1) drops only the '-', so the '.' and the digits
                        ' follow the inserted '-0'.
                        tt = "-0" & (Right(tt, Len(tt) - 1))
                    End If
                End If
                If Left(Right(tt, 2), 1) = "." Then
                    tt = tt & "00"
                End If
                If Left(Right(tt, 3), 1) = "." Then
                    tt = tt & "0"
                End If

                If Left(Right(tt, 4), 1) <> "." Then
                    tt = tt & ".000"
                End If

            End If
            ' Row i is placed 100 above row i-1, with the first row 20 above the rule. The labels
            ' are right-aligned at X+362.5, the rule's right end, so each one ends flush with it.
            Add_Text_R_SMText_with_Layer(X + 87.5 - 75 + 350, Y + 115 + 20 + 100 * (i - 1), tt, LA_KHAC)

        Next
    End Sub
    ''' <summary>
    ''' Downward variant of Add_CosCDc. It uses the BLOCK.COSMI symbol and a stem from Y down to
    ''' Y-225 minus 100 per extra value, with the rule at Y-100 from X+12.5 to X+362.5. The labels
    ''' sit below the rule with the last value nearest it. For three values, the first label is at
    ''' Y-400, the second at Y-300 and the third at Y-200, and the stem ends at Y-425.
    ''' </summary>
    Public Sub Add_CosCDc_IN(X As Decimal, Y As Decimal, EL_Array As ArrayList)
        Dim i As Integer
        Add_CosCDc_Symbol_IN(X, Y)
        Add_Linec(X + 87.5, Y, X + 87.5, Y - 225 - (EL_Array.Count - 1) * 100, LA_KHAC)
        Add_Linec(X + 87.5 - 75, Y - 100, X + 87.5 - 75 + 350, Y - 100, LA_KHAC)

        For i = 1 To EL_Array.Count
            Dim nc As Decimal
            nc = EL_Array.Item(i - 1)
            Dim tt As String
            ' The same three-decimal, signed formatting as in Add_CosCDc.
            tt = Str(Math.Round(nc, 3)).Trim

            If nc >= 0 Then
                If nc >= 1 Then
                    tt = "+" & tt
                Else
                    If Left(tt, 1) = "." Then
                        tt = "+0" & tt
                    End If
                End If
                If Left(Right(tt, 2), 1) = "." Then
                    tt = tt & "00"
                End If
                If Left(Right(tt, 3), 1) = "." Then
                    tt = tt & "0"
                End If

                If Left(Right(tt, 4), 1) <> "." Then
                    tt = tt & ".000"
                End If

            Else
                If nc > -1 Then
                    If Left(tt, 2) = "-." Then
                        tt = "-0" & (Right(tt, Len(tt) - 1))
                    End If
                End If
                If Left(Right(tt, 2), 1) = "." Then
                    tt = tt & "00"
                End If
                If Left(Right(tt, 3), 1) = "." Then
                    tt = tt & "0"
                End If

                If Left(Right(tt, 4), 1) <> "." Then
                    tt = tt & ".000"
                End If

            End If
            ' (EL_Array.Count - i) counts the rows after this one. The last value therefore gets
            ' offset 0 and sits at Y-200, 100 below the rule.
            Add_Text_R_SMText_with_Layer(X + 87.5 - 75 + 350, Y - 100 - 100 - (EL_Array.Count - i) * 100, tt, LA_KHAC)

        Next
    End Sub

End Module
End Namespace

' Provides shared AutoCAD drawing helpers for model space: creating layers, dimensions, text,
' lines, rectangles, polylines, donuts, circles, arcs and groups, plus picking, selecting,
' rotating, intersecting, measuring extents and testing whether a point lies inside a polyline.
' Most creation methods open their own transaction on the given document, add the target layer if
' it is missing, append one entity to model space, commit, and return the entity or its ObjectId.
' Methods that take no document work on the active MDI document. Interactive moving goes through
' MoveDrawJigCad, which builds a MoveDrawJig and stores it in the shared jigger field. The editor
' then drags a preview, and the displacement is applied only when the drag ends with OK.
Imports System.IO

Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Colors
Imports Autodesk.AutoCAD

Namespace Mat_Bang_Dam
''' <summary>
''' Holds no state apart from the shared jigger field. Every method declared directly here is Shared
''' except the two-point private DrawLine, and each one works on the document it is given or on the
''' active one.
''' </summary>
Public Class MatCatDam
    ''' <summary>
    ''' Lets the user drag the given entities from pStart, showing message as the prompt. Returns
    ''' True only when a point was accepted and the entities were moved.
    ''' </summary>
    Public Shared Function MoveDrawJigCad(doc As Document, objectIdCollection As ObjectIdCollection, pStart As Point3d, message As String) As Boolean
        ' Stays False on cancel, on error status and when an exception is thrown.
        Dim flagMove As Boolean = False

        Try
            Dim db As Database = doc.Database
            Dim ed As Editor = doc.Editor

            ' Committed only after a successful drag and transform, and aborted otherwise.
            Using tr As Transaction = db.TransactionManager.StartTransaction()
                ' Kept in the shared jigger field, so the most recently built jig stays reachable
                ' after this call returns.
                jigger = New MoveDrawJig(doc, objectIdCollection, pStart, message)
                ' Drag calls the jig's Sampler and WorldDraw repeatedly until the user accepts a
                ' point or cancels. The active document's editor is used here, not the one from
                ' doc.
                Dim res As PromptResult = Application.DocumentManager.MdiActiveDocument.Editor.Drag(jigger)
                If res.Status = PromptStatus.OK Then
                    ' Makes permanent the base-to-location displacement that the preview only drew
                    ' as an offset.
                    jigger.TransformEntities()
                    flagMove = True
                    tr.Commit()
                Else

                    tr.Abort()
                End If

            End Using
        Catch ex As System.Exception
            ' Any exception is written to the command line and swallowed, so the caller only sees
            ' a False result.
            Application.DocumentManager.MdiActiveDocument.Editor.WriteMessage(ex.ToString())
        End Try

        Return flagMove
    End Function

    ''' <summary>
    ''' tạo layer
    ''' </summary>
    ''' <param name="acDoc">doc</param>
    ''' <param name="layerName">tên layer</param>
    ''' <remarks></remarks>
    Public Shared Sub CreatLayer(acDoc As Document, layerName As String)

        ' Existing layers are left untouched, including their color. Only a missing name is
        ' created, with ACI color 4.
        Dim acCurDb As Database = acDoc.Database

        '' Start a transaction
        Using acTrans As Transaction = acCurDb.TransactionManager.StartTransaction()
            Dim acLyrTbl As LayerTable

            acLyrTbl = TryCast(acTrans.GetObject(acCurDb.LayerTableId,
                                                 OpenMode.ForRead), LayerTable)

            If Not acLyrTbl.Has(layerName) Then
                Dim acLyrTblRec As LayerTableRecord = New LayerTableRecord()

                ' Assign the layer the ACI color 4 and a name
                acLyrTblRec.Color = Color.FromColorIndex(ColorMethod.ByAci, 4)
                acLyrTblRec.Name = layerName
                ' The table is read-opened first and upgraded to write only when a record must be
                ' added.
                acLyrTbl.UpgradeOpen()

                acLyrTbl.Add(acLyrTblRec)
                acTrans.AddNewlyCreatedDBObject(acLyrTblRec, True)
            End If

            ' Commits whether or not a layer was added.
            acTrans.Commit()
        End Using
    End Sub

    ''' <summary>
    ''' tạo kích thước
    ''' </summary>
    ''' <param name="acDoc">doc</param>
    ''' <param name="point1">get điểm bắt đầu kích thước</param>
    ''' <param name="point2">get điểm kết thúc kích thước</param>
    ''' <param name="pointEnd">get dịm đặt kích thước hoặc điểm kéo dim</param>
    ''' <param name="layer">get layer</param>
    ''' <param name="height">get chiều cao vẽ kích thước</param>
    ''' <param name="angle">get góc quay kích thước</param>
    ''' <returns></returns>
    Public Shared Function CreateDimension(acDoc As Document, point1 As Point3d, point2 As Point3d, pointEnd As Point3d, layer As String, height As Double, Optional angle As Double = 0.0) As RotatedDimension
        ' The dimension is built before the transaction and returned after the commit, so the
        ' caller receives the database-resident entity.
        Dim acCurDb As Database = acDoc.Database

        Dim acDimAligned As RotatedDimension = New RotatedDimension()
        Using acTrans As Transaction = acCurDb.TransactionManager.StartTransaction()
            Dim acBlkTbl As BlockTable

            acBlkTbl = TryCast(acTrans.GetObject(acCurDb.BlockTableId, OpenMode.ForRead), BlockTable)
            Dim acBlkTblRec As BlockTableRecord

            acBlkTblRec = TryCast(acTrans.GetObject(acBlkTbl(BlockTableRecord.ModelSpace), OpenMode.ForWrite), BlockTableRecord)
            ' CreatLayer runs its own transaction while this one is open, so the layer exists
            ' before the Layer property is set below.
            CreatLayer(acDoc, layer)
            acDimAligned.SetDatabaseDefaults()
            ' The two extension-line origins define what is measured. Rotation, in radians, sets
            ' the direction the distance is taken along, so 0 measures the horizontal distance,
            ' and the dimension line passes through pointEnd.
            acDimAligned.XLine1Point = point1
            acDimAligned.XLine2Point = point2
            acDimAligned.Rotation = angle
            acDimAligned.DimLinePoint = pointEnd ' point3

            ' The database's current style is assigned first and then replaced by the result of
            ' the "SDIM25" lookup two lines down.
            acDimAligned.DimensionStyle = acCurDb.Dimstyle
            acDimAligned.Layer = layer
            acDimAligned.DimensionStyle = Tbls.Search(acCurDb, "SDIM25", Tbls.TBType.DimStyle)
            ' Dimscale multiplies every size in the style. For example, height 125 gives 125 /
            ' 62.5 = 2, and height 62.5 gives 1.
            acDimAligned.Dimscale = height / 62.5
            acBlkTblRec.AppendEntity(acDimAligned)
            acTrans.AddNewlyCreatedDBObject(acDimAligned, True)
            acTrans.Commit()

        End Using
        Return acDimAligned
    End Function

    ''' <summary>
    ''' tạo text
    ''' </summary>
    ''' <param name="acDoc">doc</param>
    ''' <param name="nameText">get nội dung text</param>
    ''' <param name="heightText">get chiều cao text</param>
    ''' <param name="pointText">get điểm đặt text</param>
    ''' <param name="widthFactor">get chiều rộng text</param>
    ''' <param name="colorIndex">get màu vẽ text</param>
    ''' <param name="layerName">get layer vẽ text</param>
    ''' <param name="attachmentPoint">get vị trí đặt text so với điểm đặt</param>
    ''' <returns></returns>
#Region "Text"
    ''' <summary>
    ''' Passes ObjectId.Null, so the main overload falls back to looking up the "STEXT" style.
    ''' </summary>
    Public Shared Function CreatText(acDoc As Document, nameText As String, heightText As Double, pointText As Point3d, widthFactor As Double, colorIndex As Integer, layerName As String, attachmentPoint As AttachmentPoint) As DBText
        Return CreatText(acDoc, nameText, heightText, pointText, widthFactor, colorIndex, layerName, attachmentPoint, ObjectId.Null)

    End Function

    ''' <summary>
    ''' Creates single-line text in model space. It adds a missing layer, sets justification,
    ''' position, size, color and style, and returns the committed DBText.
    ''' </summary>
    Public Shared Function CreatText(acDoc As Document, nameText As String, heightText As Double,
                                     pointText As Point3d, widthFactor As Double, colorIndex As Integer,
                                     layerName As String,
                                     attachmentPoint As AttachmentPoint,
                                     styleid As ObjectId) As DBText
        Dim acCurDb As Database = acDoc.Database
        Dim text As DBText
        Using acTrans As Transaction = acCurDb.TransactionManager.StartTransaction()

            Dim acLyrTbl As LayerTable
            acLyrTbl = TryCast(acTrans.GetObject(acCurDb.LayerTableId, OpenMode.ForRead), LayerTable)

            ' A missing layer is created with ACI color 1 in this same transaction, before the
            ' text is placed on it.
            If Not acLyrTbl.Has(layerName) Then
                Dim acLyrTblRec As New LayerTableRecord()
                'Assign the layer the ACI color 1 and a name
                acLyrTblRec.Color = Color.FromColorIndex(ColorMethod.ByAci, 1)
                acLyrTblRec.Name = layerName

                acLyrTbl.UpgradeOpen()

                acLyrTbl.Add(acLyrTblRec)

                acTrans.AddNewlyCreatedDBObject(acLyrTblRec, True)

            End If

            Dim acBlkTbl As BlockTable
            acBlkTbl = TryCast(acTrans.GetObject(acCurDb.BlockTableId, OpenMode.ForRead), BlockTable)

            Dim acBlkTblRec As BlockTableRecord
            acBlkTblRec = TryCast(acTrans.GetObject(acBlkTbl(BlockTableRecord.ModelSpace), OpenMode.ForWrite), BlockTableRecord)

            'create text

            Dim objText As New DBText()
            objText.SetDatabaseDefaults()
            ' Justify is set before AlignmentPoint, so pointText is taken as the point that the
            ' chosen attachment is anchored to.
            objText.Justify = attachmentPoint
            objText.AlignmentPoint = pointText
            objText.Height = heightText
            objText.WidthFactor = widthFactor
            objText.TextString = nameText

            ' The entity color is set explicitly and does not follow the layer color.
            objText.ColorIndex = colorIndex

            ' An empty layerName keeps the layer set by SetDatabaseDefaults, which is the
            ' database's current layer.
            If Not Equals(layerName, "") Then
                objText.Layer = layerName
            End If

            acBlkTblRec.AppendEntity(objText)
            acTrans.AddNewlyCreatedDBObject(objText, True)
            text = objText
            ' With no style passed, the "STEXT" text style is looked up. If that also yields a
            ' null id, the style from SetDatabaseDefaults is kept.
            If (styleid.IsNull) Then
                styleid = TBLS.Search(acCurDb, "STEXT", TBLS.TBType.TextStyle)
            End If
            If (Not styleid.IsNull) Then
                text.TextStyleId = styleid
            End If

            acTrans.Commit()

        End Using
        Return text
    End Function

#End Region
#Region "Line"
    ''' <summary>
    ''' Draws a plain line on the active document with database defaults for layer and color and
    ''' returns its new ObjectId. Unlike the overloads below, this one is an instance method.
    ''' </summary>
    Private Function DrawLine(point1 As Point3d, point2 As Point3d) As ObjectId
        Dim doc = Application.DocumentManager.MdiActiveDocument
        Dim db As Database = doc.Database

        Using trans = db.TransactionManager.StartTransaction()
            Dim bt As BlockTable = DirectCast(trans.GetObject(db.BlockTableId, OpenMode.ForRead), BlockTable)
            Dim btr As BlockTableRecord = DirectCast(trans.GetObject(bt(BlockTableRecord.ModelSpace), OpenMode.ForWrite), BlockTableRecord)

            'Create the Line object
            Dim Line As New Line(point1, point2)

            Line.SetDatabaseDefaults()

            Dim idLine = btr.AppendEntity(Line)
            trans.AddNewlyCreatedDBObject(Line, True)

            trans.Commit()

            ' Returning inside the Using block still disposes the transaction, after the commit
            ' above.
            Return idLine
        End Using
    End Function
    ''' <summary>
    ''' vẽ line
    ''' </summary>
    ''' <param name="acDoc">doc</param>
    ''' <param name="point1">get điểm đầu line</param>
    ''' <param name="point2">get điểm cuối line</param>
    ''' <param name="colorIndex">get màu vẽ line</param>
    ''' <param name="layerName">get layer vẽ</param>
    ''' <returns></returns>
    Public Shared Function DrawLine(acDoc As Document, point1 As Point3d, point2 As Point3d, colorIndex As Integer, layerName As String) As ObjectId
        ' Draws a line in model space with an explicit color, creating the layer first when
        ' missing, and returns the new line's ObjectId.
        Dim acCurDb As Database = acDoc.Database
        Dim idLine As ObjectId
        Using acTrans As Transaction = acCurDb.TransactionManager.StartTransaction()

            Dim acLyrTbl As LayerTable
            acLyrTbl = TryCast(acTrans.GetObject(acCurDb.LayerTableId, OpenMode.ForRead), LayerTable)

            ' A missing layer gets ACI color 1.
            If Not acLyrTbl.Has(layerName) Then
                Dim acLyrTblRec As New LayerTableRecord()
                'Assign the layer the ACI color 1 and a name
                acLyrTblRec.Color = Color.FromColorIndex(ColorMethod.ByAci, 1)
                acLyrTblRec.Name = layerName

                acLyrTbl.UpgradeOpen()

                acLyrTbl.Add(acLyrTblRec)

                acTrans.AddNewlyCreatedDBObject(acLyrTblRec, True)

            End If

            Dim acBlkTbl As BlockTable
            acBlkTbl = TryCast(acTrans.GetObject(acCurDb.BlockTableId, OpenMode.ForRead), BlockTable)

            Dim acBlkTblRec As BlockTableRecord
            acBlkTblRec = TryCast(acTrans.GetObject(acBlkTbl(BlockTableRecord.ModelSpace), OpenMode.ForWrite), BlockTableRecord)
            Dim objLine As New Line(point1, point2)

            objLine.SetDatabaseDefaults()
            objLine.ColorIndex = colorIndex
            ' An empty layerName leaves the current layer from SetDatabaseDefaults.
            If Not Equals(layerName, "") Then
                objLine.Layer = layerName
            End If
            Dim id As ObjectId = acBlkTblRec.AppendEntity(objLine)
            acTrans.AddNewlyCreatedDBObject(objLine, True)

            acTrans.Commit()
            idLine = id
        End Using
        Return idLine
    End Function
    ''' <summary>
    ''' Same flow as the previous overload, and also sets the line's linetype by name from the enum.
    ''' </summary>
    Public Shared Function DrawLine(acDoc As Document, point1 As Point3d, point2 As Point3d, colorIndex As Integer, layerName As String, ltScale As Double, linetyleName As eLineType) As ObjectId
        Dim acCurDb As Database = acDoc.Database
        Dim idLine As ObjectId
        Using acTrans As Transaction = acCurDb.TransactionManager.StartTransaction()
            Dim acLyrTbl As LayerTable
            acLyrTbl = TryCast(acTrans.GetObject(acCurDb.LayerTableId, OpenMode.ForRead), LayerTable)
            If Not acLyrTbl.Has(layerName) Then
                Dim acLyrTblRec As New LayerTableRecord()
                'Assign the layer the ACI color 1 and a name
                acLyrTblRec.Color = Color.FromColorIndex(ColorMethod.ByAci, 1)
                acLyrTblRec.Name = layerName
                acLyrTbl.UpgradeOpen()
                acLyrTbl.Add(acLyrTblRec)
                acTrans.AddNewlyCreatedDBObject(acLyrTblRec, True)

            End If
            Dim acBlkTbl As BlockTable
            acBlkTbl = TryCast(acTrans.GetObject(acCurDb.BlockTableId, OpenMode.ForRead), BlockTable)
            Dim acBlkTblRec As BlockTableRecord
            acBlkTblRec = TryCast(acTrans.GetObject(acBlkTbl(BlockTableRecord.ModelSpace), OpenMode.ForWrite), BlockTableRecord)

            Dim objLine As New Line(point1, point2)
            objLine.SetDatabaseDefaults()
            objLine.ColorIndex = colorIndex
            ' The enum member's name becomes the linetype name. For example, eLineType.DASHED
            ' gives "DASHED".
            objLine.Linetype = linetyleName.ToString
            If Not Equals(layerName, "") Then
                objLine.Layer = layerName
            End If
            Dim id As ObjectId = acBlkTblRec.AppendEntity(objLine)
            acTrans.AddNewlyCreatedDBObject(objLine, True)

            acTrans.Commit()
            idLine = id
        End Using
        Return idLine
    End Function
    ''' <summary>
    ''' Members are used only by name through ToString, so renaming a member changes the linetype
    ''' requested from the drawing.
    ''' </summary>
    Public Enum eLineType
        CENTER
        CONTINUOUS
        HIDDEN
        BORDER
        DASHDOT
        DASHED
        DIVIDE
        DOT
    End Enum
#End Region

#Region "Rectang"
    ''' <summary>
    ''' vẽ hình chữ nhật
    ''' </summary>
    ''' <param name="acDoc">doc</param>
    ''' <param name="point1">get điểm đầu đỉnh chữ nhật</param>
    ''' <param name="point2">get điểm đối diện đỉnh còn lại</param>
    ''' <param name="colorIndex">get màu vẽ</param>
    ''' <param name="layerName">get layer vẽ</param>
    ''' <returns></returns>
    Public Shared Function DrawRectang(acDoc As Document, point1 As Point3d, point2 As Point3d, colorIndex As Integer, layerName As String) As ObjectId
        ' Draws an axis-aligned closed rectangle from two opposite corners as a lightweight
        ' polyline and returns its ObjectId.
        Dim acCurDb As Database = acDoc.Database
        Dim idLine As ObjectId
        Using acTrans As Transaction = acCurDb.TransactionManager.StartTransaction()

            Dim acLyrTbl As LayerTable
            acLyrTbl = TryCast(acTrans.GetObject(acCurDb.LayerTableId, OpenMode.ForRead), LayerTable)

            '===============================

            If Not acLyrTbl.Has(layerName) Then
                Dim acLyrTblRec As New LayerTableRecord()

                'Assign the layer the ACI color 1 and a name
                acLyrTblRec.Color = Color.FromColorIndex(ColorMethod.ByAci, 1)
                acLyrTblRec.Name = layerName

                acLyrTbl.UpgradeOpen()

                acLyrTbl.Add(acLyrTblRec)

                acTrans.AddNewlyCreatedDBObject(acLyrTblRec, True)


            End If

            '================================

            Dim acBlkTbl As BlockTable

            acBlkTbl = TryCast(acTrans.GetObject(acCurDb.BlockTableId, OpenMode.ForRead), BlockTable)

            Dim acBlkTblRec As BlockTableRecord

            acBlkTblRec = TryCast(acTrans.GetObject(acBlkTbl(BlockTableRecord.ModelSpace), OpenMode.ForWrite), BlockTableRecord)
            '==============================

            Dim pline As New Polyline()
            ' Vertices go point1, (x2, y1), point2, (x1, y2), and Z is dropped. For example, (0,0)
            ' and (10,5) give (0,0), (10,0), (10,5), (0,5).
            pline.AddVertexAt(0, New Point2d(point1.X, point1.Y), 0, 0, 0)
            pline.AddVertexAt(1, New Point2d(point2.X, point1.Y), 0, 0, 0)
            pline.AddVertexAt(2, New Point2d(point2.X, point2.Y), 0, 0, 0)
            pline.AddVertexAt(3, New Point2d(point1.X, point2.Y), 0, 0, 0)
            pline.Closed = True
            pline.ColorIndex = colorIndex
            ' The layer is assigned even when layerName is empty, unlike DrawLine, which skips
            ' empty names.
            pline.Layer = layerName
            Dim id As ObjectId = acBlkTblRec.AppendEntity(pline)

            acTrans.AddNewlyCreatedDBObject(pline, True)

            '==================================
            acTrans.Commit()
            idLine = id
        End Using
        Return idLine
    End Function
#End Region
#Region "Polyline"

    ''' <summary>
    ''' vẽ đường thẳng có chiều rộng
    ''' </summary>
    ''' <param name="acDoc">docc</param>
    ''' <param name="point2dCollection">get điểm polyline</param>
    ''' <param name="layer">get layer</param>
    ''' <param name="closed">get polyline khép kín</param>
    ''' <returns></returns>
    Public Shared Function DrawPolyline(acDoc As Document, point2dCollection As Point2dCollection, layer As String, Optional closed As Boolean = True) As Polyline
        ' Builds a lightweight polyline through the given 2D points and returns the committed
        ' entity. No layer is created here, and the layer name is assigned as given.
        Dim acCurDb As Database = acDoc.Database

        Dim acPolyline As Polyline

        Using acTrans As Transaction = acCurDb.TransactionManager.StartTransaction()
            Dim acBlkTbl As BlockTable

            acBlkTbl = TryCast(acTrans.GetObject(acCurDb.BlockTableId, OpenMode.ForRead), BlockTable)
            Dim acBlkTblRec As BlockTableRecord

            acBlkTblRec = TryCast(acTrans.GetObject(acBlkTbl(BlockTableRecord.ModelSpace), OpenMode.ForWrite), BlockTableRecord)

            Dim pline As Polyline = New Polyline()
            Dim index As Integer = 0


            ' Each point is added at the next index in collection order, with zero bulge and zero
            ' width. An empty collection adds no vertices.
            For Each item As Point2d In point2dCollection
                '===================================
                pline.SetDatabaseDefaults()
                pline.AddVertexAt(index, item, 0, 0, 0) '<< autocad hỏi thêm chỗ này 
                'setup
                index += 1
                Continue For
            Next
            ' When closed is True, a final segment joins the last point back to the first.
            pline.Closed = closed
            pline.Layer = layer
            acBlkTblRec.AppendEntity(pline)
            acTrans.AddNewlyCreatedDBObject(pline, True)

            acTrans.Commit()
            acPolyline = pline
        End Using
        Return acPolyline
    End Function
    ''' <summary>
    ''' vẽ poyline có độ rộng
    ''' </summary>
    ''' <param name="acDoc">docc</param>
    ''' <param name="point1">get điểm đầu poly</param>
    ''' <param name="point2">get điểm cuối polyline</param>
    ''' <param name="colorIndex">get màu</param>
    ''' <param name="layer">get tên layer</param>
    ''' <param name="width">get chiều rộng polyline</param>
    ''' <returns></returns>
    Public Shared Function DrawPolyline(acDoc As Document, point1 As Point3d, point2 As Point3d, colorIndex As Integer, layer As String, width As Double) As Polyline
        ' Draws a single-segment polyline between two points with a constant width, dropping the Z
        ' values of both points.
        Dim acCurDb As Database = acDoc.Database

        Dim acPolyline As Polyline

        Using acTrans As Transaction = acCurDb.TransactionManager.StartTransaction()
            Dim acBlkTbl As BlockTable

            acBlkTbl = TryCast(acTrans.GetObject(acCurDb.BlockTableId, OpenMode.ForRead), BlockTable)
            Dim acBlkTblRec As BlockTableRecord

            acBlkTblRec = TryCast(acTrans.GetObject(acBlkTbl(BlockTableRecord.ModelSpace), OpenMode.ForWrite), BlockTableRecord)

            Dim pline As Polyline = New Polyline()
            pline.AddVertexAt(0, point1.To2d, 0, 0, 0)
            pline.AddVertexAt(1, point2.To2d, 0, 0, 0)
            ' ConstantWidth gives every segment the same start and end width, here the only one.
            pline.ConstantWidth = width
            pline.ColorIndex = colorIndex
            pline.Layer = layer
            acBlkTblRec.AppendEntity(pline)
            acTrans.AddNewlyCreatedDBObject(pline, True)

            acTrans.Commit()
            acPolyline = pline
        End Using
        Return acPolyline
    End Function

    ''' <summary>
    ''' Draws a filled ring as a closed two-vertex polyline on the layer named by
    ''' mdl_setup_sxcad.LA_TD and returns it.
    ''' </summary>
    Public Shared Function MakeDonut(acDoc As Document, center As Point2d, internalDiameter As Double, externalDiameter As Double) As Polyline
        Dim acCurDb As Database = acDoc.Database

        Dim acPolyline As Polyline

        Using acTrans As Transaction = acCurDb.TransactionManager.StartTransaction()
            Dim acBlkTbl As BlockTable

            acBlkTbl = TryCast(acTrans.GetObject(acCurDb.BlockTableId, OpenMode.ForRead), BlockTable)
            Dim acBlkTblRec As BlockTableRecord

            acBlkTblRec = TryCast(acTrans.GetObject(acBlkTbl(BlockTableRecord.ModelSpace), OpenMode.ForWrite), BlockTableRecord)

            ' Vertices sit this far from the center. For example, internal 2 and external 4 put
            ' them 3 units either side of the center, with width 2 from the line below.
            Dim radius = (internalDiameter + externalDiameter) / 2
            Dim pline As Polyline = New Polyline(2)

            ' Bulge 1 turns each segment into a half circle, so two opposite vertices plus Closed
            ' form a full ring.
            pline.AddVertexAt(0, New Point2d(center.X + radius, center.Y), 1, 0, 0)
            pline.AddVertexAt(1, New Point2d(center.X - radius, center.Y), 1, 0, 0)
            pline.Closed = True
            ' Abs keeps the width positive even when the diameters are passed in reverse order.
            pline.ConstantWidth = Math.Abs(externalDiameter - internalDiameter)
            pline.SetLayer(mdl_setup_sxcad.LA_TD)

            ' ACI 256 means ByLayer, so the ring takes its layer's color.
            pline.ColorIndex = 256

            acBlkTblRec.AppendEntity(pline)
            acTrans.AddNewlyCreatedDBObject(pline, True)

            acTrans.Commit()
            acPolyline = pline
        End Using
        Return acPolyline
    End Function

#End Region

    '#Region "Circle"
    Public Shared Function DrawCirle(acDoc As Document, pointCenter As Point3d, radiusR As Double, layer As String, colorIndex As Integer) As Circle
        ' Draws a circle in model space and returns the committed entity, creating its layer when
        ' missing.
        Dim acCurDb As Database = acDoc.Database
        Dim circle As Circle
        Using acTrans As Transaction = acCurDb.TransactionManager.StartTransaction()
            Dim acBlkTbl As BlockTable

            acBlkTbl = TryCast(acTrans.GetObject(acCurDb.BlockTableId, OpenMode.ForRead), BlockTable)
            Dim acBlkTblRec As BlockTableRecord

            acBlkTblRec = TryCast(acTrans.GetObject(acBlkTbl(BlockTableRecord.ModelSpace), OpenMode.ForWrite), BlockTableRecord)

            '===========================
            Dim acLyrTbl As LayerTable
            acLyrTbl = TryCast(acTrans.GetObject(acCurDb.LayerTableId, OpenMode.ForRead), LayerTable)

            '===============================

            If Not acLyrTbl.Has(layer) Then
                Dim acLyrTblRec As New LayerTableRecord()

                'Assign the layer the given ACI color and a name

                acLyrTblRec.Color = Color.FromColorIndex(ColorMethod.ByAci, CShort(colorIndex))
                acLyrTblRec.Name = layer

                acLyrTbl.UpgradeOpen()

                acLyrTbl.Add(acLyrTblRec)

                acTrans.AddNewlyCreatedDBObject(acLyrTblRec, True)
            End If

            ' Create a circle

            Dim cirle1 As New Circle()

            cirle1.SetDatabaseDefaults()
            cirle1.Center = pointCenter
            cirle1.Radius = radiusR
            cirle1.ColorIndex = colorIndex
            cirle1.Layer = layer
            acBlkTblRec.AppendEntity(cirle1)
            acTrans.AddNewlyCreatedDBObject(cirle1, True)

            circle = cirle1
            acTrans.Commit()
        End Using
        Return circle
    End Function

    '#End Region
    '#Region "Arc"
    Public Shared Function DrawArc(acDoc As Document, pointCenter As Point3d, radiusR As Double, layer As String, colorIndex As Integer, startAngle As Double, endAngle As Double) As Arc
        ' Draws an arc in model space and returns it, creating a missing layer with ACI color 1.
        Dim acCurDb As Database = acDoc.Database
        Dim arc As Arc
        Using acTrans As Transaction = acCurDb.TransactionManager.StartTransaction()
            Dim acBlkTbl As BlockTable

            acBlkTbl = TryCast(acTrans.GetObject(acCurDb.BlockTableId, OpenMode.ForRead), BlockTable)
            Dim acBlkTblRec As BlockTableRecord

            acBlkTblRec = TryCast(acTrans.GetObject(acBlkTbl(BlockTableRecord.ModelSpace), OpenMode.ForWrite), BlockTableRecord)
            '============
            Dim acLyrTbl As LayerTable
            acLyrTbl = TryCast(acTrans.GetObject(acCurDb.LayerTableId, OpenMode.ForRead), LayerTable)

            '===============================

            If Not acLyrTbl.Has(layer) Then
                Dim acLyrTblRec As New LayerTableRecord()

                'Assign the layer the ACI color 1 and a name

                acLyrTblRec.Color = Color.FromColorIndex(ColorMethod.ByAci, 1)
                acLyrTblRec.Name = layer

                acLyrTbl.UpgradeOpen()

                acLyrTbl.Add(acLyrTblRec)

                acTrans.AddNewlyCreatedDBObject(acLyrTblRec, True)
            End If

            ' Create an arc
            Dim acArc As New Arc(pointCenter, radiusR, startAngle, endAngle)
            acArc.SetDatabaseDefaults()
            acArc.ColorIndex = colorIndex
            acArc.Layer = layer

            acBlkTblRec.AppendEntity(acArc)
            acTrans.AddNewlyCreatedDBObject(acArc, True)
            arc = acArc
            acTrans.Commit()
        End Using
        Return arc
    End Function
    '#End Region
    Public Shared Function CreatGroup(ids As ObjectIdCollection, nameGroup As String) As ObjectId

        ' Works on the active document and returns the ObjectId of the new group's dictionary
        ' entry.
        Dim doc = Application.DocumentManager.MdiActiveDocument
        Dim db As Database = doc.Database

        Using tr = db.TransactionManager.StartTransaction()
            'Open the Group dictionary

            Dim dict = DirectCast(tr.GetObject(db.GroupDictionaryId, OpenMode.ForRead), DBDictionary)

            'Create our new group
            Dim acGroup As Group = New Group(nameGroup, True)

            'Add the new group to the dictionary
            dict.UpgradeOpen()
            ' The entry is stored under the key "*", not nameGroup. nameGroup goes into the Group
            ' constructor's description argument, and True makes the group selectable.
            Dim id = dict.SetAt("*", acGroup)
            tr.AddNewlyCreatedDBObject(acGroup, True)

            Dim bt = DirectCast(tr.GetObject(db.BlockTableId, OpenMode.ForRead), BlockTable)

            Dim btr = DirectCast(tr.GetObject(bt(BlockTableRecord.ModelSpace), OpenMode.ForWrite), BlockTableRecord)

            ' The ids are inserted only after the group is in the database, all at position 0 in
            ' the order of the collection.
            acGroup.InsertAt(0, ids)
            tr.Commit()
            Return id
        End Using
    End Function

    ''' <summary>
    ''' Rotates each entity about pointOrigin and returns the ids of the rotated entities. When
    ''' checkExistsOb is True, existing database entities are reopened by ObjectId and rotated in
    ''' place. When it is False, the given in-memory entities are rotated and then appended to model
    ''' space as new objects.
    ''' </summary>
    Public Shared Function RotationObject(listObject As List(Of Entity), pointOrigin As Point3d, angle As Double, checkExistsOb As Boolean) As ObjectIdCollection
        Dim doc = Application.DocumentManager.MdiActiveDocument
        Dim db As Database = doc.Database

        Dim listIdAfterRotation As New ObjectIdCollection()
        Using tr = db.TransactionManager.StartTransaction()
            Dim bt = TryCast(tr.GetObject(db.BlockTableId, OpenMode.ForRead), BlockTable)
            Dim btr = TryCast(tr.GetObject(bt(BlockTableRecord.ModelSpace), OpenMode.ForWrite), BlockTableRecord)
            Dim CurrentUCSMatrix = doc.Editor.CurrentUserCoordinateSystem
            Dim CurrentUCS = CurrentUCSMatrix.CoordinateSystem3d
            For Each item In listObject
                Dim ent1 = If(checkExistsOb, TryCast(tr.GetObject(item.ObjectId, OpenMode.ForWrite), Entity), item)
                ' Rotation is about the current UCS Z axis through pointOrigin. The angle is in
                ' radians, and positive values turn counterclockwise when viewed down that axis.
                Dim TMW = Matrix3d.Rotation(angle, CurrentUCS.Zaxis, pointOrigin)
                ent1.TransformBy(TMW)
                If Not checkExistsOb Then
                    ' AppendEntity assigns the ObjectId that is returned, so these entities must
                    ' not already belong to a database.
                    listIdAfterRotation.Add(btr.AppendEntity(ent1))
                    tr.AddNewlyCreatedDBObject(ent1, True)
                Else
                    listIdAfterRotation.Add(ent1.ObjectId)
                End If
            Next
            tr.Commit()
        End Using
        Return listIdAfterRotation
    End Function
    ''' <summary>
    ''' Averages each coordinate. For example, (0,0,0) and (4,2,6) give (2,1,3).
    ''' </summary>
    Public Shared Function GetMidPoint(point1 As Point3d, point2 As Point3d) As Point3d
        Dim x As Double = (point1.X + point2.X) / 2.0
        Dim y As Double = (point1.Y + point2.Y) / 2.0
        Dim z As Double = (point1.Z + point2.Z) / 2.0
        Return New Point3d(x, y, z)
    End Function
    ''' <summary>
    ''' With the default OnBothOperands, only points lying on both actual curves are returned, while
    ''' other Intersect values extend one or both. An empty collection means no intersection was
    ''' found.
    ''' </summary>
    Public Shared Function GetIntersectionTwoEntity(entity1 As Entity, entity2 As Entity, Optional intersect As Intersect = Intersect.OnBothOperands) As Point3dCollection
        Dim intersectionPoints As Point3dCollection = New Point3dCollection()
        entity1.IntersectWith(entity2, intersect, intersectionPoints, IntPtr.Zero, IntPtr.Zero)
        Return intersectionPoints
    End Function
    ''' <summary>
    ''' Collects the points where entity meets the Line objects that result from exploding blk,
    ''' keeping only lines on the given layer.
    ''' </summary>
    Public Shared Function GetIntersectionEntityAndBlock(entity As Entity, blk As BlockReference, layer As String) As List(Of Point3d)
        Dim listPointIntersection As New List(Of Point3d)
        Using objectSet As New DBObjectCollection()

            ' Explode fills objectSet with new in-memory entities carrying the block reference's
            ' transform, and none of them are added to the database.
            blk.Explode(objectSet)

            For Each obj As DBObject In objectSet
                ' Now you can access each exploded entity
                Dim entityBlock As Entity = obj
                Dim intersectionPoints As New Point3dCollection
                If TypeOf entityBlock Is Line Then
                    ' The layer comparison ignores case, so "Wall" matches "WALL".
                    If entityBlock.Layer.ToUpper = layer.ToUpper Then
                        entity.IntersectWith(entityBlock, Intersect.OnBothOperands, intersectionPoints, IntPtr.Zero, IntPtr.Zero)
                    End If
                End If
                For Each item In intersectionPoints
                    Dim p As Point3d = CType(item, Point3d)
                    listPointIntersection.Add(p)
                Next
                ' Every exploded object is disposed once examined, including those that are not
                ' lines.
                obj.Dispose()
            Next
        End Using
        Return listPointIntersection
    End Function
    ''' <summary>
    ''' Prompts for one entity and returns its ObjectId.
    ''' </summary>
    Public Shared Function PickObject(stringTilte As String) As ObjectId
        Dim doc = Application.DocumentManager.MdiActiveDocument
        Dim ed As Editor = doc.Editor
        Dim db As Database = doc.Database

        Dim entityoptions As New PromptEntityOptions(vbLf & stringTilte & ": ")
        ' With AllowNone, pressing Enter ends the prompt with status None. That outcome and a
        ' cancel both leave id as ObjectId.Null.
        entityoptions.AllowNone = True
        entityoptions.AllowObjectOnLockedLayer = False
        Dim entityresult As PromptEntityResult = ed.GetEntity(entityoptions)
        Dim id As New ObjectId()
        If (entityresult.Status = PromptStatus.OK) Then
            Using trans As Transaction = db.TransactionManager.StartTransaction()
                Dim id1 As ObjectId = entityresult.ObjectId
                trans.Commit()
                id = id1
            End Using
        End If

        Return id
    End Function
    ''' <summary>
    ''' Prompts for a point, prefixing the title with a line feed and appending ": ".
    ''' </summary>
    Public Shared Function PickPoint(stringTilte As String) As Point3d
        Dim doc = Application.DocumentManager.MdiActiveDocument
        Dim ed = doc.Editor
        Dim pPtOpts As PromptPointOptions = New PromptPointOptions(vbLf & stringTilte & ": ")
        ' Don't allow Enter to be an acceptable default with null input
        pPtOpts.AllowNone = False
        Dim pPtRes As PromptPointResult
        ' GetPoint reports the point in the current UCS.
        pPtRes = ed.GetPoint(pPtOpts)
        Return pPtRes.Value
    End Function
#Region "Khai Norlazo"


    ''' <summary>
    ''' Set by MoveDrawJigCad on each call and holds the last jig created.
    ''' </summary>
    Public Shared jigger As MoveDrawJig
#End Region

    ''' <summary>
    ''' Returns lines on one layer from the whole drawing. Line entities are returned directly,
    ''' while other matched curves are exploded into lines.
    ''' </summary>
    Public Shared Function SelectAllLine(acDoc As Document, layerName As String) As List(Of Line)
        Dim ed As Editor = acDoc.Editor
        Dim db As Database = acDoc.Database
        Dim promptSelectionOptions As New PromptSelectionOptions
        promptSelectionOptions.RejectObjectsOnLockedLayers = True
        Dim typeValue(1) As Autodesk.AutoCAD.DatabaseServices.TypedValue
        ' The wildcard matches every DXF type name ending in LINE, such as LINE, LWPOLYLINE, XLINE
        ' and SPLINE.
        Dim val0 As New TypedValue(DxfCode.Start, "*LINE")
        ' The layer name is matched as a filter pattern, with no case conversion done here.
        Dim val1 As New TypedValue(DxfCode.LayerName, CType(layerName, Object))
        typeValue.SetValue(val0, 0)
        typeValue.SetValue(val1, 1)

        Dim filter = New SelectionFilter(typeValue)
        Dim selAll As PromptSelectionResult = ed.SelectAll(filter)
        Dim listLine As New List(Of Line)
        ' An empty list is returned when nothing matches or the selection fails.
        If selAll.Status <> PromptStatus.OK Then
            Return listLine
        End If

        Dim selSet As SelectionSet = selAll.Value
        Dim idArray = selSet.GetObjectIds()
        Using tran As Transaction = db.TransactionManager.StartTransaction()
            For Each id In idArray
                ' Each object is opened for write and kept in the list after the transaction
                ' commits.
                Dim ent As Entity = TryCast(tran.GetObject(id, OpenMode.ForWrite), Entity)
                Dim objLine As Line = TryCast(ent, Line)
                If objLine IsNot Nothing Then
                    listLine.Add(objLine)
                Else
                    ' Non-Line entities are passed to Curves.Explode, and the Line objects from
                    ' its result are appended to the list.
                    ListExtensions.Add(listLine, DBObjectCollections.ToList(Of Line)(Curves.Explode(ent), Nothing))
                End If

            Next
            tran.Commit()
        End Using
        Return listLine
    End Function

    ''' <summary>
    ''' chuyển objectID sang entity
    ''' </summary>
    ''' <param name="objectIdCollection">get listID</param>
    ''' <returns>trả về list entity</returns>
    Public Shared Function ConverToEntity(objectIdCollection As ObjectIdCollection) As List(Of Entity)
        ' Opens every id in the active document for write and returns the entities in collection
        ' order.
        Dim doc = Application.DocumentManager.MdiActiveDocument
        Dim ed As Editor = doc.Editor
        Dim db As Database = doc.Database


        ' For an empty collection the bound is -1, giving a zero-length array and an empty result
        ' list.
        Dim idArray(objectIdCollection.Count - 1) As ObjectId
        objectIdCollection.CopyTo(idArray, 0)

        Dim entityList As New List(Of Entity)
        Using tran As Transaction = db.TransactionManager.StartTransaction()
            For Each id In idArray
                ' TryCast yields Nothing for an object that is not an Entity, and that Nothing is
                ' still added.
                Dim ent As Entity = TryCast(tran.GetObject(id, OpenMode.ForWrite), Entity)
                If entityList IsNot Nothing Then
                    entityList.Add(ent)
                End If

            Next
            tran.Commit()
        End Using
        Return entityList
    End Function

    ''' <summary>
    ''' chuyển objectID sang entity
    ''' </summary>
    ''' <param name="objectId">truyền vào object</param>
    ''' <returns>trả về entity</returns>
    Public Shared Function ConverToEntity(objectId As ObjectId) As Entity
        ' Opens one object for write on the active document, returning Nothing when it is not an
        ' Entity.
        Dim doc = Application.DocumentManager.MdiActiveDocument
        Dim ed As Editor = doc.Editor
        Dim db As Database = doc.Database
        Dim entity As Entity
        Using tran As Transaction = db.TransactionManager.StartTransaction()

            entity = TryCast(tran.GetObject(objectId, OpenMode.ForWrite), Entity)

            tran.Commit()
        End Using
        Return entity
    End Function

    ''' <summary>
    ''' tìm điểm max min 1
    ''' </summary>
    ''' <param name="entity">get entity</param>
    ''' <returns></returns>
    Public Shared Function FindMinMaxPointObject(entity As Entity) As List(Of Point3d)
        ' Returns a two-item list from the entity's bounding box, with the minimum corner at index
        ' 0 and the maximum corner at index 1.
        Dim listPoint As List(Of Point3d) = New List(Of Point3d)
        Dim doc = Application.DocumentManager.MdiActiveDocument
        Dim db As Database = doc.Database

        Dim extents = New Extents3d()
        Using trans As Transaction = db.TransactionManager.StartTransaction()

            ' GeometricExtents is read straight from the entity object passed in.
            extents.AddExtents(entity.GeometricExtents)

            trans.Commit()
        End Using

        listPoint.Add(extents.MinPoint)
        listPoint.Add(extents.MaxPoint)

        Return listPoint
    End Function

    ''' <summary>
    ''' tìm điểm max min 2
    ''' </summary>
    ''' <param name="objectIdCollection">get listObjectId nhiều đối tượng</param>
    ''' <returns></returns>
    Public Shared Function FindMinMaxPointObject(objectIdCollection As ObjectIdCollection) As List(Of Point3d)
        ' Unions the bounding boxes of all entities, returning the minimum corner at index 0 and
        ' the maximum corner at index 1.
        Dim listPoint As List(Of Point3d) = New List(Of Point3d)
        Dim doc = Application.DocumentManager.MdiActiveDocument
        Dim db As Database = doc.Database

        Dim extents = New Extents3d()
        Using trans As Transaction = db.TransactionManager.StartTransaction()

            ' ConverToEntity opens its own transaction inside this one.
            Dim listEnt As List(Of Entity) = ConverToEntity(objectIdCollection)

            For Each ent In listEnt
                extents.AddExtents(ent.GeometricExtents)
            Next
            trans.Commit()
        End Using

        listPoint.Add(extents.MinPoint)
        listPoint.Add(extents.MaxPoint)

        Return listPoint
    End Function

    ''' <summary>
    ''' lấy object dimstyle trong file
    ''' </summary>
    ''' <param name="acDoc">doc</param>
    ''' <param name="dimstyleName">get tên dimstyle</param>
    ''' <returns></returns>
    Public Shared Function GetDimensionStyles(acDoc As Document, dimstyleName As String) As ObjectId
        ' Returns the ObjectId of the dimension style whose name matches through Eq, or
        ' ObjectId.Null when none matches.
        Dim acCurDb As Database = acDoc.Database
        Dim objectStyle As New ObjectId

        Using acTrans As Transaction = acCurDb.TransactionManager.StartTransaction()

            Dim blkTbl As DimStyleTable = TryCast(acTrans.GetObject(acCurDb.DimStyleTableId,
                                                OpenMode.ForRead), DimStyleTable)
            Dim acDstyleTblList As New List(Of DimStyleTableRecord)
            ' Records are visited in table order, and the loop stops at the first match.
            For Each item In blkTbl
                Dim dimStyleRec As DimStyleTableRecord = TryCast(acTrans.GetObject(item, OpenMode.ForRead), DimStyleTableRecord)

                If dimStyleRec.Name.Eq(dimstyleName) Then
                    objectStyle = item
                    Exit For
                End If
                acDstyleTblList.Add(dimStyleRec)
            Next

            acTrans.Commit()
        End Using
        Return objectStyle
    End Function

    ''' <summary>
    ''' check điểm có nằm kín trong polyline không
    ''' </summary>
    ''' <param name="point"></param>
    ''' <param name="polyline"></param>
    ''' <returns></returns>
    Public Shared Function IsPointInsidePolylineRayCasting(point As Point3d, polyline As Polyline) As Boolean
        ' Even-odd ray casting: it counts how many polygon edges a horizontal ray from the point
        ' toward +X crosses, and an odd count means inside. Only vertex positions are used, so
        ' bulged segments count as straight chords. Z is ignored, and the last vertex always joins
        ' the first, whatever the Closed flag is.
        Dim numVertices As Integer = polyline.NumberOfVertices
        ' Fewer than three vertices cannot enclose an area, so the result is False.
        If numVertices < 3 Then
            ' A polygon must have at least three vertices.
            Return False
        End If

        Dim crossings As Integer = 0
        For i As Integer = 0 To numVertices - 1
            Dim vertex1 As Point2d = polyline.GetPoint2dAt(i)
            ' Mod wraps the last index back to 0, closing the ring.
            Dim vertex2 As Point2d = polyline.GetPoint2dAt((i + 1) Mod numVertices)

            ' The half-open Y range (min, max] makes a vertex shared by two edges count only once
            ' when the ray passes exactly through it.
            If point.Y > Math.Min(vertex1.Y, vertex2.Y) AndAlso point.Y <= Math.Max(vertex1.Y, vertex2.Y) Then
                ' Horizontal edges are skipped, which also avoids division by zero below.
                If point.X <= Math.Max(vertex1.X, vertex2.X) AndAlso vertex1.Y <> vertex2.Y Then
                    ' The edge's X at the point's height. For example, an edge from (0,0) to
                    ' (10,10) at Y = 5 gives X = 5.
                    Dim xIntersection As Double = (point.Y - vertex1.Y) * (vertex2.X - vertex1.X) / (vertex2.Y - vertex1.Y) + vertex1.X
                    ' A vertical edge is counted directly once the point lies left of or on it.
                    If vertex1.X = vertex2.X OrElse point.X <= xIntersection Then
                        crossings += 1
                    End If
                End If
            End If
        Next
        ' For the square (0,0), (10,0), (10,10), (0,10), the point (5,5) crosses only the right
        ' edge, giving 1 and inside, while (15,5) crosses none, giving 0 and outside.
        Return (crossings Mod 2) = 1
    End Function
#Region "   move draw "
    ''' <summary>
    ''' Drag jig that previews a set of entities offset from a base point to the cursor without
    ''' changing them. TransformEntities then applies the same offset permanently.
    ''' </summary>
    Public Class MoveDrawJig
        Inherits DrawJig

        ''' <summary>
        ''' World-coordinate point the displacement is measured from.
        ''' </summary>
        Dim mBase As Point3d
        ''' <summary>
        ''' Latest cursor point accepted by Sampler. It starts at the origin until the first sample.
        ''' </summary>
        Dim mLocation As Point3d
        ''' <summary>
        ''' Prompt text shown while dragging.
        ''' </summary>
        Dim mMessage As String
        ''' <summary>
        ''' Entities opened in the constructor. Each one is both drawn in the preview and moved by
        ''' TransformEntities.
        ''' </summary>
        Dim mEntities As List(Of Entity)

        Public Property Base() As Point3d
            Get
                Return mBase
            End Get
            Set(ByVal value As Point3d)
                mBase = value
            End Set
        End Property

        Public Property Location() As Point3d
            Get
                Return mLocation
            End Get
            Set(ByVal value As Point3d)
                mLocation = value
            End Set
        End Property

        ''' <summary>
        ''' Read from the active editor on every access, so it reflects the UCS current at that
        ''' moment.
        ''' </summary>
        Public ReadOnly Property UCS() As Matrix3d
            Get
                Return Application.
                DocumentManager.MdiActiveDocument.Editor.
                CurrentUserCoordinateSystem
            End Get
        End Property

        ' Constructor initializing the entities
        Public Sub New(
            ByVal doc As Document,
            ByVal _mEntities As ObjectIdCollection,
            ByVal basePt As Point3d,
            ByVal _message As String
        )
            ' Just store the base point
            mBase = basePt.TransformBy(UCS)
            ' The base point above is stored after applying the current UCS matrix, so callers
            ' pass it in UCS coordinates, as PickPoint returns it.
            mEntities = New List(Of Entity)()
            mMessage = _message
            ' Store each entity
            Dim db As Database = doc.Database

            ' Each id is opened for write and kept after the commit. DirectCast throws
            ' InvalidCastException for an id that is not an entity.
            Using tr As Transaction = db.TransactionManager.StartTransaction()
                For Each objID As ObjectId In _mEntities
                    Dim temporary As Entity =
                        DirectCast(
                            tr.GetObject(objID, OpenMode.ForWrite),
                            Entity
                        )
                    mEntities.Add(temporary)
                Next
                tr.Commit()
            End Using
        End Sub

        ''' <summary>
        ''' An entity added here is previewed and moved just like those opened in the constructor.
        ''' </summary>
        Public Sub AddEntity(ByVal ent As Entity)
            mEntities.Add(ent)
        End Sub

        ''' <summary>
        ''' Moves every held entity by the vector from mBase to mLocation. For example, base (0,0,0)
        ''' and location (5,3,0) shift each entity by (5,3,0).
        ''' </summary>
        Public Sub TransformEntities()
            ' Translate each of the entities
            Dim vec As Matrix3d =
                Matrix3d.Displacement(mBase.GetVectorTo(mLocation))

            For Each ent As Entity In mEntities
                ent.TransformBy(vec)
            Next
        End Sub

        ''' <summary>
        ''' Draws every entity through a temporary displacement, so the preview moves while the
        ''' entities themselves stay put.
        ''' </summary>
        Protected Overrides Function WorldDraw(draw As Autodesk.AutoCAD.GraphicsInterface.WorldDraw) As Boolean
            ' Transform the entity to the current location,
            ' relative to the original base point and draw it

            Dim mat As Matrix3d = Matrix3d.Displacement(mBase.GetVectorTo(mLocation))

            Dim geoWorldDraw As Autodesk.AutoCAD.GraphicsInterface.WorldGeometry = draw.Geometry

            If geoWorldDraw IsNot Nothing Then
                ' The transform pushed here must be popped after drawing, so that later geometry
                ' is not offset too.
                geoWorldDraw.PushModelTransform(mat)

                For Each ent As Entity In mEntities
                    ' Draw the transformed entity
                    geoWorldDraw.Draw(ent)
                Next

                geoWorldDraw.PopModelTransform()
            End If
            Return True
        End Function

        ''' <summary>
        ''' Reads the cursor point for each drag step and tells Drag whether the preview must be
        ''' redrawn.
        ''' </summary>
        Protected Overrides Function Sampler(prompts As JigPrompts) As SamplerStatus
            Dim opts As New JigPromptPointOptions(vbLf & mMessage & "n:")
            opts.UseBasePoint = False
            Dim res As PromptPointResult = prompts.AcquirePoint(opts)

            ' Cancel and Error stop the drag, and Drag then returns a status other than OK to
            ' MoveDrawJigCad.
            If res.Status = PromptStatus.Cancel OrElse res.Status = PromptStatus.Error Then
                Return SamplerStatus.Cancel
            ElseIf mLocation.IsEqualTo(res.Value, New Tolerance(0.000000001, 0.000000001)) Then
                Return SamplerStatus.NoChange
            Else
                ' The new location is stored before OK is returned, so the next WorldDraw and
                ' TransformEntities both use it.
                mLocation = res.Value

                Return SamplerStatus.OK
            End If
        End Function
    End Class
#End Region
End Class
End Namespace

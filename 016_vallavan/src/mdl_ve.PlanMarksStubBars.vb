' Draws plan-view reinforcement marks into the model space of the active AutoCAD drawing. Two
' label routines place a circle and two single-line texts around a reference point, to its right
' or below it. One routine inserts a block at an offset point, and three routines build a
' six-vertex bar polyline with one arc segment, then mirror it, shift it or repeat it along the
' UCS X direction. Each routine opens, fills and commits its own transaction and keeps no shared
' state, so callers may use them in any order. They depend on the drawing already defining the
' text style "STEXT" and the block "BLOCK.TC".
#Region "Imports"
Imports System.Diagnostics.CodeAnalysis
Imports System.Runtime.InteropServices
Imports Acad = Autodesk.AutoCAD.ApplicationServices.Application
Imports CadApp = Autodesk.AutoCAD.ApplicationServices.Core.Application
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.ApplicationServices.Application
Imports Autodesk.AutoCAD.ApplicationServices.Core.Application
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.Internal
Imports Autodesk.AutoCAD.Internal.Utils
Imports Autodesk.AutoCAD.Internal.DatabaseServices
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.Colors
Imports sxcad.mdl_setup_sxcad
Imports sxcad.mdlInsertBlock
Imports System.Windows
Imports System.Buffers
Imports System.Reflection
Imports System.Windows.Documents

#End Region

Partial Module mdl_ve
    ''' <summary>
    ''' Labels a bar running in Y by putting the circle to the right of the point (x1 + x0, y1 +
    ''' y0). The circle's left edge sits 25 units from that point. For example, with x1 = 1000, x0 =
    ''' 0 and Bankinh = 100, the centre is at x = 1125 and the left edge is at x = 1025.
    ''' </summary>
    Public Sub Kyhieuthep_matbang_Y(ByVal x1 As Integer, ByVal y1 As Integer, ByVal Layer_Duongtron As String, ByVal Bankinh As Integer, ByVal TextNoiDung As String, ByVal TextKyHieu As String, ByVal Height As Integer, ByVal Layer_text As String, ByVal WidthF As Double, ByVal Ro As Integer, ByVal x0 As Integer, ByVal y0 As Integer)
        ' Any exception, including a missing "STEXT" style, skips Commit. Disposing the
        ' uncommitted transaction aborts it, so the circle and texts already appended are
        ' discarded and the user only sees the message box.
        Try
            Dim acDoc As Document = CadApp.DocumentManager.MdiActiveDocument
            Dim acCurDb As Database = acDoc.Database
            Using acTrans As Transaction = acCurDb.TransactionManager.StartTransaction()
                Dim acBlkTbl As BlockTable
                acBlkTbl = acTrans.GetObject(acCurDb.BlockTableId, OpenMode.ForRead)
                Dim acBlkTblRec As BlockTableRecord
                acBlkTblRec = acTrans.GetObject(acBlkTbl(BlockTableRecord.ModelSpace), OpenMode.ForWrite)
                Dim acCirR1 As New Circle
                acCirR1.SetDatabaseDefaults()
                acCirR1.Center = New Point3d(x1 + Bankinh + x0 + 25, y1 + y0, 0)
                acCirR1.Radius = Bankinh
                acCirR1.Layer = Layer_Duongtron
                acBlkTblRec.AppendEntity(acCirR1)
                acTrans.AddNewlyCreatedDBObject(acCirR1, True)
                Dim txtStyletbl As TextStyleTable = acTrans.GetObject(acCurDb.TextStyleTableId, OpenMode.ForRead)
                Dim acNewDBText1 As DBText = New DBText()
                acNewDBText1.SetDatabaseDefaults()
                ' The symbol text starts 30 units right of the circle centre and 20 units below
                ' it. In the example above that is x = 1155.
                acNewDBText1.Position = New Point3d(x1 + x0 + 25 + Bankinh + 30, y1 + y0 - 20, 0)
                SET_TEXT_STYLE(acNewDBText1, txtStyletbl("STEXT"))
                acNewDBText1.Height = Height
                acNewDBText1.TextString = TextKyHieu
                acNewDBText1.Layer = Layer_text
                acNewDBText1.WidthFactor = WidthF
                ' Ro is in degrees and DBText takes radians, so Ro = 90 becomes π/2.
                acNewDBText1.Rotation = Ro * Math.PI / 180
                acBlkTblRec.AppendEntity(acNewDBText1)
                acTrans.AddNewlyCreatedDBObject(acNewDBText1, True)


                Dim acNewDBText2 As DBText = New DBText()
                acNewDBText2.SetDatabaseDefaults()
                ' The content text goes 25 units left of the reference point and 150 units below
                ' it, under the circle instead of beside it.
                acNewDBText2.Position = New Point3d(x1 + x0 - 25, y1 + y0 - 150, 0)
                SET_TEXT_STYLE(acNewDBText2, txtStyletbl("STEXT"))
                acNewDBText2.Height = Height
                acNewDBText2.TextString = TextNoiDung
                acNewDBText2.Layer = Layer_text
                acNewDBText2.WidthFactor = WidthF
                acNewDBText2.Rotation = Ro * Math.PI / 180
                acBlkTblRec.AppendEntity(acNewDBText2)
                acTrans.AddNewlyCreatedDBObject(acNewDBText2, True)

                acTrans.Commit()
            End Using
        Catch ex As System.Exception
            MsgBox("Err ký hiệu thép...", vbExclamation, "Thông báo!")
            Exit Sub
        End Try
    End Sub
    ''' <summary>
    ''' Places one "BLOCK.TC" reference at (X + x0, Y + y0) with no rotation or scale set. The
    ''' Decimal sum is taken before conversion to Double. This method has no Try, so a failure such
    ''' as the block name not being in the block table reaches the caller.
    ''' </summary>
    Public Sub Add_thep_tron(ByVal X As Decimal, ByVal Y As Decimal, ByVal x0 As Decimal, ByVal y0 As Decimal)
        Dim acDoc As Document = CadApp.DocumentManager.MdiActiveDocument
        Dim acCurDb As Database = acDoc.Database
        Using acTrans As Transaction = acCurDb.TransactionManager.StartTransaction()
            Dim acBlkTbl As BlockTable
            acBlkTbl = acTrans.GetObject(acCurDb.BlockTableId, OpenMode.ForRead)
            Dim acBlkTblRec As BlockTableRecord
            acBlkTblRec = acTrans.GetObject(acBlkTbl(BlockTableRecord.ModelSpace), OpenMode.ForWrite)
            Dim acBlockId As ObjectId
            ' The BlockTable indexer looks the block up by name. The block must already be defined
            ' in this drawing, because this code does not load or create it.
            acBlockId = acBlkTbl("BLOCK.TC")

            Dim acBlockRef As BlockReference
            acBlockRef = New BlockReference(New Point3d(Convert.ToDouble(X + x0), Convert.ToDouble(Y + y0), 0), _
                acBlockId)
            ' The layer name comes from LA_TC, so every block inserted here goes on the layer that
            ' function gives.
            acBlockRef.Layer = LA_TC()

            acBlkTblRec.AppendEntity(acBlockRef)

            acTrans.AddNewlyCreatedDBObject(acBlockRef, True)
            acTrans.Commit()
        End Using
    End Sub
    ''' <summary>
    ''' Labels a bar running in X by hanging the circle below the point (x1 + x0, y1 + y0). Its top
    ''' edge sits 25 units beneath that point. For example, with y1 + y0 = 2000 and Bankinh = 100,
    ''' the centre is at y = 1875 and the top edge is at y = 1975.
    ''' </summary>
    Public Sub Kyhieuthep_matbang_X(ByVal x1 As Integer, ByVal y1 As Integer, ByVal Layer_Duongtron As String, ByVal Bankinh As Integer, ByVal TextNoiDung As String, ByVal TextKyHieu As String, ByVal Height As Integer, ByVal Layer_text As String, ByVal WidthF As Double, ByVal Ro As Integer, ByVal x0 As Integer, ByVal y0 As Integer)
        ' As in the Y version, an exception aborts the whole transaction, so no partial label is
        ' left in the drawing.
        Try
            Dim acDoc As Document = CadApp.DocumentManager.MdiActiveDocument
            Dim acCurDb As Database = acDoc.Database
            Using acTrans As Transaction = acCurDb.TransactionManager.StartTransaction()
                Dim acBlkTbl As BlockTable
                acBlkTbl = acTrans.GetObject(acCurDb.BlockTableId, OpenMode.ForRead)
                Dim acBlkTblRec As BlockTableRecord
                acBlkTblRec = acTrans.GetObject(acBlkTbl(BlockTableRecord.ModelSpace), OpenMode.ForWrite)
                Dim acCirR1 As New Circle
                acCirR1.SetDatabaseDefaults()
                acCirR1.Center = New Point3d(x1 + x0, y1 + y0 - Bankinh - 25, 0)
                acCirR1.Radius = Bankinh
                acCirR1.Layer = Layer_Duongtron
                acBlkTblRec.AppendEntity(acCirR1)
                acTrans.AddNewlyCreatedDBObject(acCirR1, True)
                Dim txtStyletbl As TextStyleTable = acTrans.GetObject(acCurDb.TextStyleTableId, OpenMode.ForRead)
                Dim acNewDBText1 As DBText = New DBText()
                acNewDBText1.SetDatabaseDefaults()
                ' The symbol text starts 20 units left of the circle centre and 30 units below it.
                ' In the example above that is y = 1845.
                acNewDBText1.Position = New Point3d(x1 + x0 - 20, y1 + y0 - 25 - Bankinh - 30, 0)
                SET_TEXT_STYLE(acNewDBText1, txtStyletbl("STEXT"))
                acNewDBText1.Height = Height
                acNewDBText1.TextString = TextKyHieu
                acNewDBText1.Layer = Layer_text
                acNewDBText1.WidthFactor = WidthF
                acNewDBText1.Rotation = Ro * Math.PI / 180
                acBlkTblRec.AppendEntity(acNewDBText1)
                acTrans.AddNewlyCreatedDBObject(acNewDBText1, True)

                Dim acNewDBText2 As DBText = New DBText()
                acNewDBText2.SetDatabaseDefaults()
                ' The content text goes 150 units left of the reference point and 25 units above
                ' it, on the other side of the bar from the circle.
                acNewDBText2.Position = New Point3d(x1 + x0 - 150, y1 + y0 + 25, 0)
                SET_TEXT_STYLE(acNewDBText2, txtStyletbl("STEXT"))
                acNewDBText2.Height = Height
                acNewDBText2.TextString = TextNoiDung
                acNewDBText2.Layer = Layer_text
                acNewDBText2.WidthFactor = WidthF
                acNewDBText2.Rotation = Ro * Math.PI / 180
                acBlkTblRec.AppendEntity(acNewDBText2)
                acTrans.AddNewlyCreatedDBObject(acNewDBText2, True)

                acTrans.Commit()
            End Using
        Catch ex As System.Exception
            MsgBox("Err ký hiệu thép...", vbExclamation, "Thông báo!")
            Exit Sub
        End Try
    End Sub
    ''' <summary>
    ''' Draws a six-vertex bar polyline and a mirror image of it across the line through (X11, Y11)
    ''' and (X22, Y22), so a symmetric pair comes from one outline. Both copies end up in model
    ''' space with the same layer, width and arc.
    ''' </summary>
    Public Sub Ve_Thep_Doc_Co_Cot(ByVal x1 As Integer, ByVal y1 As Integer, ByVal x2 As Integer, ByVal y2 As Integer _
    , ByVal x3 As Integer, ByVal y3 As Integer, ByVal x4 As Integer, ByVal y4 As Integer _
    , ByVal x5 As Integer, ByVal y5 As Integer, ByVal x6 As Integer, ByVal y6 As Integer, ByVal lays As String _
    , ByVal daypoly As Integer, ByVal cong As Double, ByVal X11 As Integer, ByVal Y11 As Integer, ByVal X22 As Integer, ByVal Y22 As Integer)

        Dim acDoc As Document = CadApp.DocumentManager.MdiActiveDocument
        Dim acCurDb As Database = acDoc.Database
        Using acTrans As Transaction = acCurDb.TransactionManager.StartTransaction
            Dim acBlkTbl As BlockTable
            acBlkTbl = acTrans.GetObject(acCurDb.BlockTableId, OpenMode.ForRead)

            Dim acBlkTblRec As BlockTableRecord
            acBlkTblRec = acTrans.GetObject(acBlkTbl(BlockTableRecord.ModelSpace), OpenMode.ForWrite)
            'Đa tuyến

            Dim pLine As New Polyline
            pLine.SetDatabaseDefaults()
            ' Vertices are added in order at indices 0 to 5. The bulge index and the width loop
            ' below depend on exactly this count.
            pLine.AddVertexAt(0, New Point2d(x1, y1), 0, 0, 0)
            pLine.AddVertexAt(1, New Point2d(x2, y2), 0, 0, 0)
            pLine.AddVertexAt(2, New Point2d(x3, y3), 0, 0, 0)
            pLine.AddVertexAt(3, New Point2d(x4, y4), 0, 0, 0)
            pLine.AddVertexAt(4, New Point2d(x5, y5), 0, 0, 0)
            pLine.AddVertexAt(5, New Point2d(x6, y6), 0, 0, 0)
            ' Bulge 2 belongs to the segment from vertex 2 to vertex 3, and its value is the
            ' tangent of a quarter of the included angle. cong = 1 gives a half circle, positive
            ' values curve counterclockwise and 0 leaves the segment straight.
            pLine.SetBulgeAt(2, cong)

            ' Widths are set on all six vertices, so the bar has the constant thickness daypoly
            ' along its whole length. The value on the last vertex only matters for a closed
            ' polyline.
            For i As Integer = 0 To 5
                pLine.SetStartWidthAt(i, daypoly)
                pLine.SetEndWidthAt(i, daypoly)
            Next
            pLine.Layer = lays
            'biến đổi -đối tượng
            Dim acEntMirrored As Polyline = pLine.Clone
            Dim pt1 As Point3d = New Point3d(X11, Y11, 0.0)
            Dim pt2 As Point3d = New Point3d(X22, Y22, 0.0)
            Dim acLineObj As Line3d = New Line3d(pt1, pt2)
            ' The reflection is about the 3D line through the two points in the Z = 0 plane.
            ' Reflecting a polyline also reverses the direction of its arc, so the mirrored bend
            ' bulges the other way as seen on screen.
            Dim acMirMat As Matrix3d = Matrix3d.Mirroring(acLineObj)
            acEntMirrored.TransformBy(acMirMat)
            acBlkTblRec.AppendEntity(acEntMirrored)
            acTrans.AddNewlyCreatedDBObject(acEntMirrored, True)
            acBlkTblRec.AppendEntity(pLine)
            acTrans.AddNewlyCreatedDBObject(pLine, True)
            acTrans.Commit()
        End Using
    End Sub
    ''' <summary>
    ''' Draws the same six-vertex bar as Ve_Thep_Doc_Co_Cot but adds (X0, Y0) to every vertex and
    ''' makes no mirror. The local coordinates x1..y6 can therefore be reused for bars at different
    ''' base points.
    ''' </summary>
    Public Sub Ve_Thep_Doc_Co_Cot1(ByVal x1 As Integer, ByVal y1 As Integer, ByVal x2 As Integer, ByVal y2 As Integer _
, ByVal x3 As Integer, ByVal y3 As Integer, ByVal x4 As Integer, ByVal y4 As Integer _
, ByVal x5 As Integer, ByVal y5 As Integer, ByVal x6 As Integer, ByVal y6 As Integer, ByVal lays As String _
, ByVal daypoly As Integer, ByVal cong As Double, ByVal X0 As Integer, ByVal Y0 As Integer)

        Dim acDoc As Document = CadApp.DocumentManager.MdiActiveDocument
        Dim acCurDb As Database = acDoc.Database
        Using acTrans As Transaction = acCurDb.TransactionManager.StartTransaction
            Dim acBlkTbl As BlockTable
            acBlkTbl = acTrans.GetObject(acCurDb.BlockTableId, OpenMode.ForRead)

            Dim acBlkTblRec As BlockTableRecord
            acBlkTblRec = acTrans.GetObject(acBlkTbl(BlockTableRecord.ModelSpace), OpenMode.ForWrite)
            'Đa tuyến
            Dim pLine As New Polyline
            pLine.SetDatabaseDefaults()
            pLine.AddVertexAt(0, New Point2d(x1 + X0, y1 + Y0), 0, 0, 0)
            pLine.AddVertexAt(1, New Point2d(x2 + X0, y2 + Y0), 0, 0, 0)
            pLine.AddVertexAt(2, New Point2d(x3 + X0, y3 + Y0), 0, 0, 0)
            pLine.AddVertexAt(3, New Point2d(x4 + X0, y4 + Y0), 0, 0, 0)
            pLine.AddVertexAt(4, New Point2d(x5 + X0, y5 + Y0), 0, 0, 0)
            pLine.AddVertexAt(5, New Point2d(x6 + X0, y6 + Y0), 0, 0, 0)
            pLine.SetBulgeAt(2, cong)

            For i As Integer = 0 To 5
                pLine.SetStartWidthAt(i, daypoly)
                pLine.SetEndWidthAt(i, daypoly)
            Next
            pLine.Layer = lays
            acBlkTblRec.AppendEntity(pLine)
            acTrans.AddNewlyCreatedDBObject(pLine, True)
            acTrans.Commit()
        End Using
    End Sub
    ''' <summary>
    ''' Draws the six-vertex bar, then adds shifted copies of it along the X axis of the current
    ''' UCS, KCX units apart, counting through SLX. Each copy is cloned from the bar, moved by a
    ''' displacement matrix and appended to model space inside the same transaction.
    ''' </summary>
    Public Sub Ve_Thep_Doc_Co_Cot_AR(ByVal x1 As Integer, ByVal y1 As Integer, ByVal x2 As Integer, ByVal y2 As Integer _
, ByVal x3 As Integer, ByVal y3 As Integer, ByVal x4 As Integer, ByVal y4 As Integer _
, ByVal x5 As Integer, ByVal y5 As Integer, ByVal x6 As Integer, ByVal y6 As Integer, ByVal lays As String _
, ByVal daypoly As Integer, ByVal cong As Double, ByVal SLX As Integer, ByVal KCX As Integer)

        Dim acDoc As Document = CadApp.DocumentManager.MdiActiveDocument
        Dim acCurDb As Database = acDoc.Database
        Using acTrans As Transaction = acCurDb.TransactionManager.StartTransaction
            Dim acBlkTbl As BlockTable
            acBlkTbl = acTrans.GetObject(acCurDb.BlockTableId, OpenMode.ForRead)

            Dim acBlkTblRec As BlockTableRecord
            acBlkTblRec = acTrans.GetObject(acBlkTbl(BlockTableRecord.ModelSpace), OpenMode.ForWrite)
            'Đa tuyến
            Dim pLine As New Polyline
            pLine.SetDatabaseDefaults()
            pLine.AddVertexAt(0, New Point2d(x1, y1), 0, 0, 0)
            pLine.AddVertexAt(1, New Point2d(x2, y2), 0, 0, 0)
            pLine.AddVertexAt(2, New Point2d(x3, y3), 0, 0, 0)
            pLine.AddVertexAt(3, New Point2d(x4, y4), 0, 0, 0)
            pLine.AddVertexAt(4, New Point2d(x5, y5), 0, 0, 0)
            pLine.AddVertexAt(5, New Point2d(x6, y6), 0, 0, 0)
            pLine.SetBulgeAt(2, cong)
            For i As Integer = 0 To 5
                pLine.SetStartWidthAt(i, daypoly)
                pLine.SetEndWidthAt(i, daypoly)
            Next
            pLine.Layer = lays
            ' The bar is appended to model space before it is cloned, so each Clone below copies
            ' an entity that is already in the database, and each copy still has to be appended on
            ' its own.
            acBlkTblRec.AppendEntity(pLine)
            acTrans.AddNewlyCreatedDBObject(pLine, True)
            'vế theo X
            Dim SLY As Integer = 0
            Dim soLanX As Integer = SLX
            Dim offsetD As Double = 0
            Dim offsetDist As Double = KCX
            Dim dirn As Double = 0

            ' The current UCS gives the direction of the copies. If the UCS is rotated, the row
            ' follows the rotated X axis and not the world X axis.
            Dim pUCS As Matrix3d = acDoc.Editor.CurrentUserCoordinateSystem

            Dim ocs As CoordinateSystem3d = pUCS.CoordinateSystem3d

            ' Only the X and Y of the UCS X axis are used, so the angle is measured in the world
            ' XY plane. A UCS rotated 30° about Z gives dirn = π/6.
            Dim uVec As New Vector2d(ocs.Xaxis.X, ocs.Xaxis.Y)

            'convert UCS direction to WCS
            dirn += uVec.Angle

            Dim ext As Extents3d

            Dim pt1 As Point2d = New Point2d(ext.MinPoint.X, ext.MaxPoint.Y)
            Dim ar As New DBObjectCollection

            ar.Add(pLine)

            Dim sanglanX As Integer = 1
            ' The count starts at 1, so SLX = 4 yields copies at index 1, 2 and 3, that is at
            ' distances KCX, 2·KCX and 3·KCX. With SLX of 1 or less the loop body never runs.
            While sanglanX < soLanX
                Dim clonedEnt As Entity = pLine.Clone
                ar.Add(clonedEnt)
                ' The move vector runs from pt1 to the point PolarPoints returns for angle dirn
                ' and distance KCX times the index. The copies are therefore placed relative to
                ' one another by this vector, not by the value of pt1.
                Dim pt2 As Point2d = PolarPoints(pt1, dirn, offsetDist * sanglanX)
                Dim vec As Vector2d = pt1.GetVectorTo(pt2)
                Dim mv As Matrix3d = Matrix3d.Displacement(New Vector3d(vec.X, vec.Y, 0))
                ' TransformBy moves the clone in place before it is appended. Each copy is made
                ' from pLine again, not from the previous copy, so offsets do not add up from one
                ' copy to the next.
                clonedEnt.TransformBy(mv)
                acBlkTblRec.AppendEntity(clonedEnt)
                acTrans.AddNewlyCreatedDBObject(clonedEnt, True)
                sanglanX += 1
            End While

            'vế ngược lại theo Y
            Dim angY As Double = Math.PI / 2

            Dim objCollY As New DBObjectCollection
            ' objCollY starts with every entity already in ar, meaning the bar and its X copies,
            ' and the clones made by the loop below are added after them.
            For Each ent As DBObject In ar
                objCollY.Add(ent)
            Next

            For Each ent As Entity In ar
                Dim giatriY As Integer = 1
                While giatriY < SLY
                    Dim clonedEnt As Entity = ent.Clone
                    objCollY.Add(clonedEnt)

                    Dim pt2 As Point2d = PolarPoints(pt1, dirn + angY, offsetD * giatriY)
                    Dim vec As Vector2d = pt1.GetVectorTo(pt2)
                    Dim mv As Matrix3d = Matrix3d.Displacement(New Vector3d(vec.X, vec.Y, 0))
                    clonedEnt.TransformBy(mv)
                    acBlkTblRec.AppendEntity(clonedEnt)
                    acTrans.AddNewlyCreatedDBObject(clonedEnt, True)
                    giatriY += 1
                End While

            Next

            pLine.Erase(True)
            acTrans.Commit()
        End Using
    End Sub
End Module

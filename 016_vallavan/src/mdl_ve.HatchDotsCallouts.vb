Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.Colors
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.Runtime
Imports acApp = Autodesk.AutoCAD.ApplicationServices.Core.Application

Partial Module mdl_ve

    ''' <summary>
    ''' Draws one solid-filled circle at (x1 + x0, y1 + y0) and copies its hatch into a grid of
    ''' SoLuongPhuongX columns by SoLuongPhuongY rows. KhoangRaiX and KhoangRaiY are the total spans
    ''' between the first and last copy, not the step. The grid follows the current UCS X direction.
    ''' </summary>
    Public Sub Hacth_Array2(x1 As Double, y1 As Double, BanKinhDuongTron As Double, LayerDuongTron As String, LayerHacth As String, SoLuongPhuongX As Double, SoLuongPhuongY As Double, KhoangRaiX As Double, KhoangRaiY As Double, x0 As Double, y0 As Double)
        Try
            ' Get the current document and database
            Dim acDoc As Document = acApp.DocumentManager.MdiActiveDocument
            Dim acCurDb As Database = acDoc.Database

            ' Start a transaction
            Using acTrans As Transaction = acCurDb.TransactionManager.StartTransaction()
                ' Open the Block table record for read
                Dim acBlkTbl As BlockTable
                acBlkTbl = acTrans.GetObject(acCurDb.BlockTableId, OpenMode.ForRead)

                ' Open the Block table record Model space for write
                Dim acBlkTblRec As BlockTableRecord
                acBlkTblRec = acTrans.GetObject(acBlkTbl(BlockTableRecord.ModelSpace), OpenMode.ForWrite)

                Dim myCircle As New Circle()
                myCircle.SetDatabaseDefaults()

                myCircle.Center = New Point3d(x1 + x0, y1 + y0, 0)
                myCircle.Radius = BanKinhDuongTron

                myCircle.Layer = LayerDuongTron
                ' Thêm đối tượng đường tròn vào BlockTableRecord
                acBlkTblRec.AppendEntity(myCircle)

                acTrans.AddNewlyCreatedDBObject(myCircle, True)

                ' Create ObjectIdCollection for circles
                Dim boundaryObjIds As New ObjectIdCollection()
                ' This ObjectId is only valid because the circle was appended and added to the
                ' transaction above. Moving this line earlier would pass a null id.
                boundaryObjIds.Add(myCircle.ObjectId)
                ' Create hatch

                Dim objhatch1 As New Hatch()

                ' The hatch is added to the database before its pattern and loop are set.
                ' Associative boundary loops given by ObjectId need a database-resident hatch.
                acBlkTblRec.AppendEntity(objhatch1)
                acTrans.AddNewlyCreatedDBObject(objhatch1, True)
                objhatch1.SetDatabaseDefaults()

                ' Set pattern and make it associative
                objhatch1.SetHatchPattern(HatchPatternType.PreDefined, "solid")
                objhatch1.SetHatchPattern(objhatch1.PatternType, objhatch1.PatternName)
                objhatch1.Associative = True
                ' Add circle loop
                objhatch1.AppendLoop(HatchLoopTypes.Outermost, boundaryObjIds)

                ' The fill is evaluated before any cloning, so every copy starts from a computed
                ' hatch.
                objhatch1.EvaluateHatch(True)
                objhatch1.Layer = LayerHacth

                ' Converting the Double counts to Integer rounds to the nearest whole number, with
                ' halves going to even, so 2.5 becomes 2 and 3.5 becomes 4.
                Dim m As Integer = SoLuongPhuongY ' Số lượng phương chứa phương mới
                Dim n As Integer = SoLuongPhuongX
                ' The step is span / (count - 1), so a span of 400 with 5 rows gives a step of
                ' 100. With a count of 1 the step is infinite, but the matching loop then never
                ' runs, so the step is never used.
                Dim oa As Double = KhoangRaiY / (SoLuongPhuongY - 1) ' khoảng cách rải
                Dim oc As Double = KhoangRaiX / (SoLuongPhuongX - 1)

                Dim d As Double = 0.0

                Dim ed As Editor
                ed = acDoc.Editor

                Dim ccs As Matrix3d = ed.CurrentUserCoordinateSystem
                Dim ucs As CoordinateSystem3d = ccs.CoordinateSystem3d
                Dim d1 As New Vector2d(ucs.Xaxis.X, ucs.Xaxis.Y)
                ' This is the angle of the UCS X axis projected onto the world XY plane. Columns
                ' are laid along it and rows along it plus 90 degrees.
                d += d1.Angle

                Dim ext As Extents3d
                ' ext is never filled in, so pt stays at its default value. pt only serves as a
                ' base point: the vector from pt to PolarPoints(pt, ...) equals the polar offset
                ' whatever pt is.
                Dim pt As New Point2d(ext.MinPoint.X, ext.MaxPoint.Y)

                Dim ents As New DBObjectCollection()

                ' Add the original series to the collection so that it gets copied
                ents.Add(objhatch1)

                ' Builds the first row: the original hatch plus n - 1 copies spaced by oc along
                ' angle d. Everything goes into ents for the row pass below.
                For i As Integer = 1 To n - 1
                    ' Clone the original series and add the new series to the collection
                    Dim ent As Entity
                    ' Only the hatch is cloned; the boundary circle stays only at the first
                    ' position.
                    ent = CType(objhatch1.Clone(), Entity)
                    ents.Add(ent)
                    Dim ptOffset As Point2d = CType( _
                                     PolarPoints(pt, d, oc * i), Point2d)
                    Dim vct As Vector2d = pt.GetVectorTo(ptOffset)
                    Dim vct3d As New Vector3d(vct.X, vct.Y, 0.0)
                    ent.TransformBy(Matrix3d.Displacement(vct3d))
                    acBlkTblRec.AppendEntity(ent)
                    acTrans.AddNewlyCreatedDBObject(ent, True)

                Next

                ' Adding a quarter turn to d gives the row direction, perpendicular to the
                ' columns.
                Dim offset As Double = Math.PI / 2.0

                ' Create a collection containing the original series and the series
                ' created above
                Dim ents2 As New DBObjectCollection()
                For Each e As DBObject In ents
                    ents2.Add(e)
                Next

                ' Now iterate over the original series and its copies
                ' and offset each one
                For Each e As Entity In ents
                    ' ents is not changed inside this loop, so only the first row is copied
                    ' upward. That gives n * m hatches in total, for example 3 columns by 4 rows:
                    ' 3 + 3 * 3 = 12.
                    For i As Integer = 1 To m - 1
                        Dim ent As Entity
                        ent = CType(e.Clone(), Entity)
                        ents2.Add(ent)
                        Dim ptOffset As Point2d = CType( _
                            PolarPoints(pt, d + offset, oa * i), Point2d)
                        Dim vct As Vector2d = pt.GetVectorTo(ptOffset)
                        Dim vct3d As New Vector3d(vct.X, vct.Y, 0.0)
                        ent.TransformBy(Matrix3d.Displacement(vct3d))
                        acBlkTblRec.AppendEntity(ent)
                        acTrans.AddNewlyCreatedDBObject(ent, True)

                    Next
                Next
                ' update the display
                acTrans.Commit()
            End Using

        Catch ex As System.Exception
            ' Any exception leaves the Using block without Commit, so the transaction is aborted
            ' and nothing from this call is drawn. This includes a layer name that does not exist
            ' in the drawing.
            MsgBox("Err Hacth Array", vbExclamation, "Thông báo!")
        End Try
    End Sub

    ''' <summary>
    ''' The angle is in radians, measured from the X axis. From (0,0) at PI/2 with distance 100 the
    ''' result is about (0,100). The function has no declared type and returns Object, so callers
    ''' convert the result with CType.
    ''' </summary>
    Function PolarPoints(pPt As Point2d, dAng As Double, dDist As Double)

        Return New Point2d(pPt.X + dDist * Math.Cos(dAng), pPt.Y + dDist * Math.Sin(dAng))

    End Function

    ''' <summary>
    ''' Draws a single solid-filled circle, the same way as the first step of Hacth_Array2, with
    ''' integer inputs.
    ''' </summary>
    Public Sub Ve_hatch_tron(x1 As Integer, y1 As Integer, BanKinhDuongTron As Integer, LayerDuongTron As String, LayerHacth As String, x0 As Integer, y0 As Integer)
        Try
            ' Get the current document and database
            Dim acDoc As Document = acApp.DocumentManager.MdiActiveDocument
            Dim acCurDb As Database = acDoc.Database

            ' Start a transaction
            Using acTrans As Transaction = acCurDb.TransactionManager.StartTransaction()
                ' Open the Block table record for read
                Dim acBlkTbl As BlockTable
                acBlkTbl = acTrans.GetObject(acCurDb.BlockTableId, OpenMode.ForRead)

                ' Open the Block table record Model space for write
                Dim acBlkTblRec As BlockTableRecord
                acBlkTblRec = acTrans.GetObject(acBlkTbl(BlockTableRecord.ModelSpace), OpenMode.ForWrite)

                Dim myCircle As New Circle()
                myCircle.SetDatabaseDefaults()

                myCircle.Center = New Point3d(x1 + x0, y1 + y0, 0)
                myCircle.Radius = BanKinhDuongTron

                myCircle.Layer = LayerDuongTron
                ' Thêm đối tượng đường tròn vào BlockTableRecord
                acBlkTblRec.AppendEntity(myCircle)

                acTrans.AddNewlyCreatedDBObject(myCircle, True)

                ' Create ObjectIdCollection for circles
                Dim boundaryObjIds As New ObjectIdCollection()
                boundaryObjIds.Add(myCircle.ObjectId)
                ' Create hatch

                Dim objhatch1 As New Hatch()

                acBlkTblRec.AppendEntity(objhatch1)
                acTrans.AddNewlyCreatedDBObject(objhatch1, True)
                objhatch1.SetDatabaseDefaults()

                ' Set pattern and make it associative
                objhatch1.SetHatchPattern(HatchPatternType.PreDefined, "solid")
                objhatch1.SetHatchPattern(objhatch1.PatternType, objhatch1.PatternName)
                objhatch1.Associative = True
                ' Add circle loop
                objhatch1.AppendLoop(HatchLoopTypes.Outermost, boundaryObjIds)

                objhatch1.EvaluateHatch(True)
                objhatch1.Layer = LayerHacth


                ' update the display
                acTrans.Commit()
            End Using

        Catch ex As System.Exception
            MsgBox("Err Circle Array", vbExclamation, "Thông báo!")
        End Try

    End Sub

    ''' <summary>
    ''' Draws a three-point leader from (x1,y1) through (x2,y2) to (x3,y3), shifted by (x0,y0),
    ''' using dimension style SDIM25.
    ''' </summary>
    Public Sub AddLeader(x1 As Integer, y1 As Integer, x2 As Integer, y2 As Integer, x3 As Integer, y3 As Integer, LayerStyle As String, x0 As Integer, y0 As Integer)
        Try
            ' Get the current document and database
            Dim acDoc As Document = acApp.DocumentManager.MdiActiveDocument
            Dim acCurDb As Database = acDoc.Database

            ' Start a transaction
            Using acTrans As Transaction = acCurDb.TransactionManager.StartTransaction()
                ' Open the Block table record for read
                Dim acBlkTbl As BlockTable
                acBlkTbl = acTrans.GetObject(acCurDb.BlockTableId, OpenMode.ForRead)

                ' Open the Block table record Model space for write
                Dim acBlkTblRec As BlockTableRecord
                acBlkTblRec = acTrans.GetObject(acBlkTbl(BlockTableRecord.ModelSpace), OpenMode.ForWrite)

                ' Open the DimStyleTable
                Dim acDimStyleTbl As DimStyleTable
                acDimStyleTbl = acTrans.GetObject(acCurDb.DimStyleTableId, OpenMode.ForRead)

                ' Create a Leader and add it to the block table record
                Dim acLeader As New Leader()
                ' A leader draws its arrowhead at the first vertex appended, so (x1,y1) is the
                ' arrow tip.
                acLeader.SetDatabaseDefaults()

                ' Specify three vertices in the Leader
                acLeader.AppendVertex(New Point3d(x1 + x0, y1 + y0, 0))
                acLeader.AppendVertex(New Point3d(x2 + x0, y2 + y0, 0))
                acLeader.AppendVertex(New Point3d(x3 + x0, y3 + y0, 0))

                ' Ensure the Leader has an arrow head
                acLeader.HasArrowHead = True

                ' Get our style from the table and set it on the Leader
                acLeader.DimensionStyle = acDimStyleTbl.Item("SDIM25")
                acLeader.Layer = LayerStyle
                ' Add the new object to Model space and the transaction
                acBlkTblRec.AppendEntity(acLeader)
                acTrans.AddNewlyCreatedDBObject(acLeader, True)
                acTrans.Commit()
            End Using

        Catch ex As System.Exception
            ' A missing SDIM25 style or an unknown layer name ends up here with nothing drawn. The
            ' message points the user to the SSETUP command.
            MsgBox("Chưa nhập đủ thông tin gõ lệnh SSETUP -> Chọn mặc định", vbExclamation, "Err Leader")
        End Try
    End Sub

    ''' <summary>
    ''' Draws a callout with the circle to the right of the leader end (x3,y3). The symbol text sits
    ''' inside the circle and the description text sits to the left of the leader end, above it.
    ''' </summary>
    Public Sub KyHieuR(x1 As Double, y1 As Double, x2 As Double, y2 As Double, x3 As Double, y3 As Double, LayerLeader As String, Bankinh As Double, TextNoiDung As String, TextKyHieu As String, HeightText As Double, WidthText As Double, LayerText As String, x0 As Double, y0 As Double)
        Try
            ' Get the current document and database
            Dim acDoc As Document = acApp.DocumentManager.MdiActiveDocument
            Dim acCurDb As Database = acDoc.Database

            ' Start a transaction
            Using acTrans As Transaction = acCurDb.TransactionManager.StartTransaction()
                ' Open the Block table record for read
                Dim acBlkTbl As BlockTable
                acBlkTbl = acTrans.GetObject(acCurDb.BlockTableId, OpenMode.ForRead)

                ' Open the Block table record Model space for write
                Dim acBlkTblRec As BlockTableRecord
                acBlkTblRec = acTrans.GetObject(acBlkTbl(BlockTableRecord.ModelSpace), OpenMode.ForWrite)

                ' tạo đường leader
                ' Create a Leader and add it to the block table record
                Dim acLeader As New Leader()
                acLeader.SetDatabaseDefaults()

                ' Specify three vertices in the Leader
                acLeader.AppendVertex(New Point3d(x1 + x0, y1 + y0, 0))
                acLeader.AppendVertex(New Point3d(x2 + x0, y2 + y0, 0))
                acLeader.AppendVertex(New Point3d(x3 + x0, y3 + y0, 0))

                ' Open the DimStyleTable, get our style from the
                ' table and set it on the Leader
                Dim acDimStyleTbl As DimStyleTable
                acDimStyleTbl = acTrans.GetObject(acCurDb.DimStyleTableId, OpenMode.ForRead)
                ' Item throws if SDIM25 is not in the drawing; the Catch then aborts the whole
                ' callout.
                acLeader.DimensionStyle = acDimStyleTbl.Item("SDIM25")
                ' Ensure the Leader has an arrow head
                acLeader.HasArrowHead = True
                acLeader.Layer = LayerLeader
                ' Add the new object to Model space and the transaction
                acBlkTblRec.AppendEntity(acLeader)
                acTrans.AddNewlyCreatedDBObject(acLeader, True)

                ' Tạo đường tròn 
                Dim myCircle As New Circle()
                myCircle.SetDatabaseDefaults()
                ' The center is one radius right of the leader end, so the circle's left edge
                ' touches the leader end.
                myCircle.Center = New Point3d(x3 + Bankinh + x0, y3 + y0, 0)
                myCircle.Radius = Bankinh
                myCircle.Layer = LayerLeader
                ' Thêm đối tượng đường tròn vào BlockTableRecord
                acBlkTblRec.AppendEntity(myCircle)
                acTrans.AddNewlyCreatedDBObject(myCircle, True)

                ' tạo text kí hiện 
                ' 1. Text Kí Hiệu:
                ' Create a new DBText object
                Dim acText As New DBText()
                ' The symbol text is placed at (x3 + 3R/4, y3 - R/2) inside the circle. With R = 4
                ' that is x3 + 3, y3 - 2.
                acText.SetDatabaseDefaults()
                ' Open the Text Style table for read
                Dim acTextStyleTbl As TextStyleTable
                ' STEXT must exist in the text style table, or the lookup throws and nothing is
                ' drawn.
                acTextStyleTbl = acTrans.GetObject(acCurDb.TextStyleTableId, OpenMode.ForRead)
                ' Set the text style of the DBText object to the "STEXT" style
                SET_TEXT_STYLE(acText, acTextStyleTbl("STEXT"))

                ' Set the position of the text
                acText.Position = New Point3d(x3 + Bankinh - (Bankinh / 4) + x0, y3 - Bankinh / 2 + y0, 0)

                ' Set the height of the text
                acText.Height = HeightText

                ' Set the string for the text
                acText.TextString = TextKyHieu
                acText.Layer = LayerText
                acText.WidthFactor = WidthText
                ' Add the new object to the block table record and the transaction
                acBlkTblRec.AppendEntity(acText)
                acTrans.AddNewlyCreatedDBObject(acText, True)

                ' 2. Text nội dung Kí Hiệu:
                ' Create a new DBText object
                Dim acText2 As New DBText()
                ' The description text starts 4.5 radii left of the leader end and R/4.5 above it.
                ' With R = 9 that is x3 - 40.5, y3 + 2.
                acText2.SetDatabaseDefaults()
                ' Set the position of the text
                acText2.Position = New Point3d(x3 - 4.5 * Bankinh + x0, y3 + Bankinh / 4.5 + y0, 0)
                ' Set the text style of the DBText object to the "STEXT" style
                SET_TEXT_STYLE(acText2, acTextStyleTbl("STEXT"))
                ' Set the height of the text
                acText2.Height = HeightText

                ' Set the string for the text
                acText2.TextString = TextNoiDung
                acText2.Layer = LayerText
                acText2.WidthFactor = WidthText
                ' Add the new object to the block table record and the transaction
                acBlkTblRec.AppendEntity(acText2)
                acTrans.AddNewlyCreatedDBObject(acText2, True)
                ' update the display
                acTrans.Commit()
            End Using

        Catch ex As System.Exception
            MsgBox("Chưa nhập đủ thông tin gõ lệnh SSETUP -> Chọn mặc định", vbExclamation, "Err Leader")
        End Try
    End Sub

    ''' <summary>
    ''' This is the mirror of KyHieuR: the circle is to the left of the leader end and the
    ''' description text starts just right of it.
    ''' </summary>
    Public Sub KyHieuL(x1 As Integer, y1 As Integer, x2 As Integer, y2 As Integer, x3 As Integer, y3 As Integer, LayerLeader As String, Bankinh As Integer, TextNoiDung As String, TextKyHieu As String, HeightText As Double, WidthText As Double, LayerText As String, x0 As Integer, y0 As Integer)
        Try
            ' Get the current document and database
            Dim acDoc As Document = acApp.DocumentManager.MdiActiveDocument
            Dim acCurDb As Database = acDoc.Database

            ' Start a transaction
            Using acTrans As Transaction = acCurDb.TransactionManager.StartTransaction()
                ' Open the Block table record for read
                Dim acBlkTbl As BlockTable
                acBlkTbl = acTrans.GetObject(acCurDb.BlockTableId, OpenMode.ForRead)

                ' Open the Block table record Model space for write
                Dim acBlkTblRec As BlockTableRecord
                acBlkTblRec = acTrans.GetObject(acBlkTbl(BlockTableRecord.ModelSpace), OpenMode.ForWrite)

                ' Tạo đường leader
                ' Create a Leader and add it to the block table record
                Dim acLeader As New Leader()
                acLeader.SetDatabaseDefaults()

                acLeader.AppendVertex(New Point3d(x1 + x0, y1 + y0, 0))
                acLeader.AppendVertex(New Point3d(x2 + x0, y2 + y0, 0))
                acLeader.AppendVertex(New Point3d(x3 + x0, y3 + y0, 0))

                ' Open the DimStyleTable, get our style from the
                ' table and set it on the Leader
                Dim acDimStyleTbl As DimStyleTable
                acDimStyleTbl = acTrans.GetObject(acCurDb.DimStyleTableId, OpenMode.ForRead)
                acLeader.DimensionStyle = acDimStyleTbl.Item("SDIM25")
                ' Ensure the Leader has an arrow head
                acLeader.HasArrowHead = True
                acLeader.Layer = LayerLeader
                ' Add the new object to Model space and the transaction
                acBlkTblRec.AppendEntity(acLeader)
                acTrans.AddNewlyCreatedDBObject(acLeader, True)

                ' Tạo đường tròn
                Dim myCircle As New Circle()
                myCircle.SetDatabaseDefaults()

                ' The center is one radius left of the leader end, so the circle's right edge
                ' touches the leader end.
                myCircle.Center = New Point3d(x3 - Bankinh + x0, y3 + y0, 0)
                myCircle.Radius = Bankinh
                myCircle.Layer = LayerLeader
                ' Thêm đối tượng đường tròn vào BlockTableRecord
                acBlkTblRec.AppendEntity(myCircle)
                acTrans.AddNewlyCreatedDBObject(myCircle, True)

                ' tạo text kí hiện 
                ' 1. Text Kí Hiệu:
                ' Create a new DBText object
                Dim acText As New DBText()
                ' The symbol text starts at x3 - 5R/4, inside the circle. "/" divides as floating
                ' point even with Integer inputs, so R = 5 gives an offset of 6.25, not 6.
                acText.SetDatabaseDefaults()
                ' Open the Text Style table for read
                Dim acTextStyleTbl As TextStyleTable
                acTextStyleTbl = acTrans.GetObject(acCurDb.TextStyleTableId, OpenMode.ForRead)

                ' Set the position of the text
                acText.Position = New Point3d(x3 - Bankinh - (Bankinh / 4) + x0, y3 - (Bankinh / 2) + y0, 0)

                ' Set the text style of the DBText object to the "STEXT" style
                SET_TEXT_STYLE(acText, acTextStyleTbl("STEXT"))
                ' Set the height of the text
                acText.Height = HeightText

                ' Set the string for the text
                acText.TextString = TextKyHieu
                acText.Layer = LayerText
                acText.WidthFactor = WidthText
                ' Add the new object to the block table record and the transaction
                acBlkTblRec.AppendEntity(acText)
                acTrans.AddNewlyCreatedDBObject(acText, True)

                ' 2. Text nội dung Kí Hiệu:
                ' Create a new DBText object
                Dim acText2 As New DBText()
                ' The description text starts R/4.5 right of and above the leader end. With R = 9
                ' that is x3 + 2, y3 + 2.
                acText2.SetDatabaseDefaults()
                ' Set the position of the text
                acText2.Position = New Point3d(x3 + Bankinh / 4.5 + x0, y3 + Bankinh / 4.5 + y0, 0)
                ' Set the text style of the DBText object to the "STEXT" style
                SET_TEXT_STYLE(acText2, acTextStyleTbl("STEXT"))
                ' Set the height of the text
                acText2.Height = HeightText
                ' Set the string for the text
                acText2.TextString = TextNoiDung
                acText2.Layer = LayerText
                acText2.WidthFactor = WidthText
                ' Add the new object to the block table record and the transaction
                acBlkTblRec.AppendEntity(acText2)
                acTrans.AddNewlyCreatedDBObject(acText2, True)
                ' update the display
                acTrans.Commit()
            End Using

        Catch ex As System.Exception
            ' The transaction is not committed, so a failure at any step leaves none of the
            ' leader, circle or texts in the drawing.
            MsgBox("Err Leader", vbExclamation, "Thông báo!")
        End Try
    End Sub

End Module

' Draws reinforcement-style geometry into the model space of the active drawing: arrays of circles
' or solid-hatched dots, plain lines, hooked and zigzag polylines, and block references. Every
' routine follows the same path, opening the block table for read, opening model space for write,
' creating new entities, appending each one and registering it with the transaction, then
' committing. Any exception before the commit leaves the drawing unchanged because the transaction
' is disposed without committing. Caller coordinates are shifted by an x0, y0 origin in most
' routines, and the polyline routines also lock the document held by Curs first.
Imports System.Runtime.InteropServices.Marshal

Imports Excel = Microsoft.Office.Interop.Excel
Imports Autodesk.AutoCAD.Colors
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.ApplicationServices.Core.Application
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.GraphicsInterface
Imports Autodesk.AutoCAD.Geometry.Point3d
Imports Autodesk.AutoCAD.Geometry.Vector3d
Imports Autodesk.AutoCAD.ApplicationServices.Application
Imports Autodesk.AutoCAD.EditorInput


Partial Module mdl_ve

    ''' <summary>
    ''' Draws one circle, fills it with an associative solid hatch, then repeats only the hatch in a
    ''' grid of SoLuongX columns by SoLuongY rows aligned to the current UCS X axis. For example,
    ''' SoLuongX=3, SoLuongY=2, KhoangCachX=KhoangCachY=100 in the world UCS gives six hatches, with
    ''' offsets (0,0), (100,0), (200,0), (0,100), (100,100) and (200,100). The circle itself is
    ''' drawn only once. Counts of 1 or less give no copies in that direction.
    ''' </summary>
    Public Sub VeDuongTron_Hacth_Array11(ByVal x1 As Integer, ByVal y1 As Integer, _
                                    ByVal BanKinh As Integer, ByVal LayerStyle As String, _
                                    ByVal SoLuongY As Integer, ByVal KhoangCachY As Integer, _
                                    ByVal SoLuongX As Integer, ByVal KhoangCachX As Integer)

        Dim ansDwg As Document = Autodesk.AutoCAD.ApplicationServices. _
            Core.Application.DocumentManager.MdiActiveDocument

        Dim db As Database = ansDwg.Database
        Using tr As Transaction = db.TransactionManager.StartTransaction()
            Dim bt As BlockTable
            bt = tr.GetObject(db.BlockTableId, OpenMode.ForRead)

            Dim btr As BlockTableRecord
            btr = tr.GetObject(bt(BlockTableRecord.ModelSpace), _
                               OpenMode.ForWrite)
            ' SetDatabaseDefaults runs before Layer is assigned, so LayerStyle overrides the
            ' default layer.
            Dim circle As New Circle
            circle.SetDatabaseDefaults()
            circle.Center = New Point3d(x1, y1, 0)
            circle.Radius = BanKinh
            circle.Layer = LayerStyle
            btr.AppendEntity(circle)
            tr.AddNewlyCreatedDBObject(circle, True)

            ' The hatch boundary is the circle just added, so the circle must already be
            ' database-resident for its ObjectId to be valid here.
            Dim objIds As New ObjectIdCollection
            objIds.Add(circle.ObjectId)
            ' The hatch is appended and registered before its properties are set, because an
            ' associative hatch must already be in the database when the loop is attached.
            Dim hatch As New Hatch
            btr.AppendEntity(hatch)
            tr.AddNewlyCreatedDBObject(hatch, True)
            hatch.SetDatabaseDefaults()
            hatch.SetHatchPattern(HatchPatternType.PreDefined, "solid")
            hatch.SetHatchPattern(hatch.PatternType, hatch.PatternName)
            ' Associative is set before AppendLoop so that the boundary link to the circle is
            ' created when the loop is added. EvaluateHatch then builds the fill geometry.
            hatch.Associative = True
            hatch.AppendLoop(HatchLoopTypes.Outermost, objIds)
            hatch.EvaluateHatch(True)
            ' The hatch layer is fixed here and does not follow LayerStyle, which only the circle
            ' uses.
            hatch.Layer = "LA.KHAC"

            Dim nCanY As Integer = SoLuongY
            Dim nCanX As Integer = SoLuongX
            Dim aCanY As Double = KhoangCachY
            Dim aCanX As Double = KhoangCachX
            Dim aRotation As Double = 0

            ' The array direction is the angle of the current UCS X axis projected onto the XY
            ' plane. This is zero in the world UCS, so with a rotated UCS the columns follow that
            ' rotation.
            Dim cs_view As CoordinateSystem3d = _
            ansDwg.Editor.CurrentUserCoordinateSystem.CoordinateSystem3d
            Dim axisXleft As New Vector2d(cs_view.Xaxis.X, cs_view.Xaxis.Y)
            aRotation += axisXleft.Angle

            ' Only the difference between ptleft and the point that PolarPoints returns is used,
            ' so this top-left extents corner serves only as a base point for computing the offset
            ' vectors.
            Dim ptleft As New Point2d(circle.GeometricExtents.MinPoint.X, circle.GeometricExtents.MaxPoint.Y)

            Dim acoll As New DBObjectCollection
            acoll.Add(hatch)
            '================Hàng ngang
            'Add Hang Ngang------------------------------------------------------
            For i = 1 To nCanX - 1
                ' Each column copy is a clone of the original hatch. Copy i is displaced by the
                ' vector from ptleft to the PolarPoints result at angle aRotation and distance
                ' aCanX*i.
                Dim acentnew As Entity = hatch.Clone
                acoll.Add(acentnew)
                'move entity to ne point if any
                Dim ptnew As Point2d = PolarPoints(ptleft, aRotation, aCanX * i)
                Dim vtmove As Vector2d = ptleft.GetVectorTo(ptnew)
                acentnew.TransformBy(Matrix3d.Displacement(New Vector3d(vtmove.X, vtmove.Y, 0)))
                btr.AppendEntity(acentnew)
                tr.AddNewlyCreatedDBObject(acentnew, True)
            Next

            ' In VB the / operator divides as Double, so 1/0 is positive infinity and Atan gives
            ' π/2. Rows are therefore laid out 90° from the column direction.
            Dim anggoc90 As Double = Math.Atan(1 / 0)

            Dim Coll As DBObjectCollection = New DBObjectCollection
            For Each blk As DBObject In acoll
                Coll.Add(blk)
            Next

            ' acoll holds the original hatch plus every column copy, so each row copy is cloned
            ' from one member of the first row. This yields nCanX*nCanY entities in total.
            For Each en As Entity In acoll
                For j As Integer = 1 To nCanY - 1
                    Dim acentnew1 As Entity = en.Clone
                    Coll.Add(acentnew1)

                    ' Row offsets are measured from the same base point and do not accumulate. For
                    ' example, with aCanY=100 and j=2 the copy moves 200 along the rotated Y
                    ' direction.
                    Dim ptnew As Point2d = PolarPoints(ptleft, aRotation + anggoc90, aCanY * j)
                    Dim vtmove As Vector2d = ptleft.GetVectorTo(ptnew)
                    acentnew1.TransformBy(Matrix3d.Displacement(New Vector3d(vtmove.X, vtmove.Y, 0)))
                    btr.AppendEntity(acentnew1)
                    tr.AddNewlyCreatedDBObject(acentnew1, True)

                Next
            Next
            ' The hatch and all of its copies are committed together in one step.
            tr.Commit()
        End Using
    End Sub


    ''' <summary>
    ''' Draws a circle and repeats it in a grid of SoLuongX columns by SoLuongY rows along the
    ''' current UCS axes. The circle itself fills the first cell, so counts of 3 and 2 give six
    ''' circles. No error handling is done here, so an exception such as an unknown layer name
    ''' propagates to the caller and nothing is committed.
    ''' </summary>
    Public Sub VeDuongTron_Array11(ByVal x1 As Integer, ByVal y1 As Integer, _
                                    ByVal BanKinh As Integer, ByVal LayerStyle As String, _
                                   ByVal SoLuongY As Integer, ByVal KhoangCachY As Integer, _
                                   ByVal SoLuongX As Integer, ByVal KhoangCachX As Integer)

        Dim ansDwg As Document = Autodesk.AutoCAD.ApplicationServices. _
            Core.Application.DocumentManager.MdiActiveDocument

        Dim db As Database = ansDwg.Database
        Using tr As Transaction = db.TransactionManager.StartTransaction()
            Dim bt As BlockTable
            bt = tr.GetObject(db.BlockTableId, OpenMode.ForRead)

            Dim btr As BlockTableRecord
            btr = tr.GetObject(bt(BlockTableRecord.ModelSpace), _
                               OpenMode.ForWrite)
            Dim circle As New Circle
            circle.SetDatabaseDefaults()
            circle.Center = New Point3d(x1, y1, 0)
            circle.Radius = BanKinh
            circle.Layer = LayerStyle
            btr.AppendEntity(circle)
            tr.AddNewlyCreatedDBObject(circle, True)

            Dim nCanY As Integer = SoLuongY
            Dim nCanX As Integer = SoLuongX
            Dim aCanY As Double = KhoangCachY
            Dim aCanX As Double = KhoangCachX
            Dim aRotation As Double = 0

            Dim cs_view As CoordinateSystem3d = _
            ansDwg.Editor.CurrentUserCoordinateSystem.CoordinateSystem3d
            Dim axisXleft As New Vector2d(cs_view.Xaxis.X, cs_view.Xaxis.Y)
            aRotation += axisXleft.Angle

            ' ptleft is the base point for every offset vector below, and its extents are read
            ' after the circle is database-resident.
            Dim ptleft As New Point2d(circle.GeometricExtents.MinPoint.X, circle.GeometricExtents.MaxPoint.Y)

            Dim acoll As New DBObjectCollection
            ' The original circle is the first member of the row, so the row loop only creates
            ' nCanX-1 extra copies.
            acoll.Add(circle)
            '================Hàng ngang
            'Add Hang Ngang------------------------------------------------------
            For i = 1 To nCanX - 1
                Dim acentnew As Entity = circle.Clone
                acoll.Add(acentnew)
                'move entity to ne point if any
                Dim ptnew As Point2d = PolarPoints(ptleft, aRotation, aCanX * i)
                Dim vtmove As Vector2d = ptleft.GetVectorTo(ptnew)
                acentnew.TransformBy(Matrix3d.Displacement(New Vector3d(vtmove.X, vtmove.Y, 0)))
                btr.AppendEntity(acentnew)
                tr.AddNewlyCreatedDBObject(acentnew, True)
            Next

            ' π/2, which turns the column direction into the row direction.
            Dim anggoc90 As Double = Math.Atan(1 / 0)

            Dim Coll As DBObjectCollection = New DBObjectCollection
            For Each blk As DBObject In acoll
                Coll.Add(blk)
            Next

            ' Each circle in the first row is cloned nCanY-1 times toward the rotated Y direction
            ' by aCanY*j. For example, KhoangCachY=50 places the copies of one column at 50, 100,
            ' and so on.
            For Each en As Entity In acoll
                For j As Integer = 1 To nCanY - 1
                    Dim acentnew1 As Entity = en.Clone
                    Coll.Add(acentnew1)

                    Dim ptnew As Point2d = PolarPoints(ptleft, aRotation + anggoc90, aCanY * j)
                    Dim vtmove As Vector2d = ptleft.GetVectorTo(ptnew)
                    acentnew1.TransformBy(Matrix3d.Displacement(New Vector3d(vtmove.X, vtmove.Y, 0)))
                    btr.AppendEntity(acentnew1)
                    tr.AddNewlyCreatedDBObject(acentnew1, True)

                Next

            Next

            tr.Commit()
        End Using
    End Sub

    ''' <summary>
    ''' Draws one line from (x1,y1) to (x2,y2), shifted by the origin (x0,y0), on layer LayName with
    ''' the ACI color index Color. For example, endpoints (0,0) and (100,0) with origin (500,200)
    ''' give the line from (500,200) to (600,200).
    ''' </summary>
    Public Sub Addline2(ByVal x1 As Integer, ByVal y1 As Integer, ByVal x2 As Integer, ByVal y2 As Integer, ByVal LayName As String, ByVal Color As Integer, ByVal x0 As Integer, ByVal y0 As Integer)
        Try

            Dim ansDwg As Document = Autodesk.AutoCAD.ApplicationServices. _
                    Core.Application.DocumentManager.MdiActiveDocument
            Dim db As Database = ansDwg.Database

            Using tr As Transaction = db.TransactionManager.StartTransaction()
                Dim bt As BlockTable
                bt = tr.GetObject(db.BlockTableId, OpenMode.ForRead)
                Dim btr As BlockTableRecord
                btr = tr.GetObject(bt(BlockTableRecord.ModelSpace), OpenMode.ForWrite)
                ' create the new line with the given start/end points
                Dim acLine As New Line(New Point3d(x1 + x0, y1 + y0, 0), New Point3d(x2 + x0, y2 + y0, 0))

                ' initialize its non-position-related properties
                acLine.SetDatabaseDefaults()
                ' Layer and color are set after SetDatabaseDefaults so that they replace the
                ' defaults it assigns.
                acLine.Layer = LayName
                acLine.ColorIndex = Color
                ' add the line to the ModelSpace
                btr.AppendEntity(acLine)
                tr.AddNewlyCreatedDBObject(acLine, True)

                ' save the change
                tr.Commit()
            End Using

        Catch ex As System.Exception
            ' On failure only a message box appears and nothing is drawn, and the exception is not
            ' passed back to the caller.
            MsgBox("Err Addline", MsgBoxStyle.Exclamation, "Thông báo!")
        End Try
    End Sub

    ''' <summary>
    ''' Draws a four-vertex open polyline of constant width daypoly: a straight hook of length L to
    ''' the left of the start point, the main segment, and a 45° end hook whose direction comes from
    ''' the sign of M.
    ''' </summary>
    Public Sub Ve_Thep_L(ByVal x1 As Integer, ByVal y1 As Integer, ByVal x2 As Integer, ByVal y2 As Integer, _
                     ByVal lays As String, ByVal daypoly As Integer, ByVal L As Integer, ByVal M As Integer, _
                     ByVal x0 As Integer, ByVal y0 As Integer)
        ' On any exception the transaction is disposed without Commit, so nothing is drawn and a
        ' message is shown.
        Try
            Using Curs.Document.LockDocument()
                Dim ansDwg As Document = Autodesk.AutoCAD.ApplicationServices. _
                    Core.Application.DocumentManager.MdiActiveDocument
                Dim db As Database = ansDwg.Database

                Using tr As Transaction = db.TransactionManager.StartTransaction()
                    Dim bt As BlockTable
                    bt = tr.GetObject(db.BlockTableId, OpenMode.ForRead)
                    Dim btr As BlockTableRecord
                    btr = tr.GetObject(bt(BlockTableRecord.ModelSpace), OpenMode.ForWrite)
                    ' Vertices are (x1-L,y1), (x1,y1), (x2,y2) and (x2+M,y2+|M|), all shifted by
                    ' (x0,y0). For example, (0,0) to (1000,0) with L=100 and M=-50 gives (-100,0),
                    ' (0,0), (1000,0), (950,50).
                    Dim pline As New Polyline()
                    pline.SetDatabaseDefaults()
                    ' add polyline vertices to the polyline   
                    pline.AddVertexAt(0, New Point2d(x1 - L + x0, y1 + y0), 0, 0, 0)
                    pline.AddVertexAt(1, New Point2d(x1 + x0, y1 + y0), 0, 0, 0)
                    pline.AddVertexAt(2, New Point2d(x2 + x0, y2 + y0), 0, 0, 0)
                    ' Math.Abs makes the end hook always rise in Y, while the sign of M alone
                    ' chooses left or right.
                    pline.AddVertexAt(3, New Point2d(x2 + M + x0, y2 + Math.Abs(M) + y0), 0, 0, 0)
                    ' Indices 0 to 3 cover all four vertices, so every segment has the same start
                    ' and end width.
                    For sc As Integer = 0 To 3
                        pline.SetStartWidthAt(sc, daypoly)
                        pline.SetEndWidthAt(sc, daypoly)
                    Next
                    pline.Layer = lays
                    pline.Closed = False
                    ' add the line to the ModelSpace
                    btr.AppendEntity(pline)
                    tr.AddNewlyCreatedDBObject(pline, True)
                    tr.Commit()
                End Using

            End Using
        Catch ex As System.Exception
            MsgBox("Err Ve_Thep_L", MsgBoxStyle.Exclamation, "Thông báo!")
        End Try
    End Sub

    ''' <summary>
    ''' Draws a four-vertex open polyline of width daypoly. The main segment runs from (x1,y1) to
    ''' (x2,y2), with a 45° hook at each end that is offset by the same M in X.
    ''' </summary>
    Public Sub Ve_Thep_Thang(ByVal x1 As Integer, ByVal y1 As Integer, ByVal x2 As Integer, ByVal y2 As Integer, _
                     ByVal lays As String, ByVal daypoly As Integer, ByVal M As Integer, ByVal x0 As Integer, ByVal y0 As Integer)

        Try
            Using Curs.Document.LockDocument()
                Dim ansDwg As Document = Autodesk.AutoCAD.ApplicationServices. _
                    Core.Application.DocumentManager.MdiActiveDocument
                Dim db As Database = ansDwg.Database

                Using tr As Transaction = db.TransactionManager.StartTransaction()
                    Dim bt As BlockTable
                    bt = tr.GetObject(db.BlockTableId, OpenMode.ForRead)
                    Dim btr As BlockTableRecord
                    btr = tr.GetObject(bt(BlockTableRecord.ModelSpace), OpenMode.ForWrite)
                    ' The start hook drops by |M| and the end hook rises by |M|, so the two hooks
                    ' point away from each other in Y. For example, (0,0) to (0,500) with M=30
                    ' gives (30,-30), (0,0), (0,500), (30,530) before the origin shift.
                    Dim pline As New Polyline()
                    pline.SetDatabaseDefaults()
                    ' add polyline vertices to the polyline   
                    pline.AddVertexAt(0, New Point2d(x1 + M + x0, y1 - Math.Abs(M) + y0), 0, 0, 0)
                    pline.AddVertexAt(1, New Point2d(x1 + x0, y1 + y0), 0, 0, 0)
                    pline.AddVertexAt(2, New Point2d(x2 + x0, y2 + y0), 0, 0, 0)
                    pline.AddVertexAt(3, New Point2d(x2 + M + x0, y2 + Math.Abs(M) + y0), 0, 0, 0)
                    For sc As Integer = 0 To 3
                        pline.SetStartWidthAt(sc, daypoly)
                        pline.SetEndWidthAt(sc, daypoly)
                    Next
                    pline.Layer = lays
                    pline.Closed = False
                    ' add the line to the ModelSpace
                    btr.AppendEntity(pline)
                    tr.AddNewlyCreatedDBObject(pline, True)
                    tr.Commit()
                End Using

            End Using
        Catch ex As System.Exception
            MsgBox("Err Ve_Thep_Thang", MsgBoxStyle.Exclamation, "Thông báo!")
        End Try
    End Sub

    ''' <summary>
    ''' Draws a seven-vertex zigzag polyline of width daypoly that alternates between x1-D and x1
    ''' while stepping down in Y by 0.5*a. It spans from y1+1.5a to y1-1.5a, centered on (x1,y1)
    ''' plus the origin.
    ''' </summary>
    Public Sub Thep_dai_xoan(ByVal x1 As Integer, ByVal y1 As Integer, ByVal D As Integer, ByVal a As Integer, _
                     ByVal lays As String, ByVal daypoly As Integer, ByVal x0 As Integer, ByVal y0 As Integer)


        Try
            Using Curs.Document.LockDocument()
                Dim ansDwg As Document = Autodesk.AutoCAD.ApplicationServices. _
                    Core.Application.DocumentManager.MdiActiveDocument
                Dim db As Database = ansDwg.Database

                Using tr As Transaction = db.TransactionManager.StartTransaction()
                    Dim bt As BlockTable
                    bt = tr.GetObject(db.BlockTableId, OpenMode.ForRead)
                    Dim btr As BlockTableRecord
                    btr = tr.GetObject(bt(BlockTableRecord.ModelSpace), OpenMode.ForWrite)
                    ' With D=200, a=100 and a zero origin, the vertices are (-200,150), (0,100),
                    ' (-200,50), (0,0), (-200,-50), (0,-100), (-200,-150). The multipliers 1.5 and
                    ' 0.5 make these Y values Double, so odd values of a are not rounded.
                    Dim pline As New Polyline()
                    pline.SetDatabaseDefaults()
                    ' add polyline vertices to the polyline   
                    pline.AddVertexAt(0, New Point2d(x1 - D + x0, y1 + 1.5 * a + y0), 0, 0, 0)
                    pline.AddVertexAt(1, New Point2d(x1 + x0, y1 + a + y0), 0, 0, 0)
                    pline.AddVertexAt(2, New Point2d(x1 - D + x0, y1 + 0.5 * a + y0), 0, 0, 0)
                    pline.AddVertexAt(3, New Point2d(x1 + x0, y1 + y0), 0, 0, 0)
                    pline.AddVertexAt(4, New Point2d(x1 - D + x0, y1 - 0.5 * a + y0), 0, 0, 0)
                    pline.AddVertexAt(5, New Point2d(x1 + x0, y1 - a + y0), 0, 0, 0)
                    pline.AddVertexAt(6, New Point2d(x1 - D + x0, y1 - 1.5 * a + y0), 0, 0, 0)
                    ' Indices 0 to 6 match the seven vertices added above.
                    For sc As Integer = 0 To 6
                        pline.SetStartWidthAt(sc, daypoly)
                        pline.SetEndWidthAt(sc, daypoly)
                    Next
                    pline.Layer = lays
                    pline.Closed = False
                    ' add the line to the ModelSpace
                    btr.AppendEntity(pline)
                    tr.AddNewlyCreatedDBObject(pline, True)
                    tr.Commit()
                End Using

            End Using
        Catch ex As System.Exception
            MsgBox("Err Thep_dai_xoan", MsgBoxStyle.Exclamation, "Thông báo!")
        End Try

    End Sub

    ''' <summary>
    ''' Inserts a reference to the named block at (x1+x0, y1+y0) in model space and returns the
    ''' entities produced by exploding it. The reference itself stays in the drawing.
    ''' </summary>
    Public Function Insert_Block1(ByVal x1 As Double, ByVal y1 As Double, ByVal Block_Name As String, _
                                  ByVal x0 As Double, ByVal y0 As Double) As DBObjectCollection
        Dim acoll As New DBObjectCollection
        Try
            Dim ansDwg As Document = Autodesk.AutoCAD.ApplicationServices. _
                            Core.Application.DocumentManager.MdiActiveDocument
            Dim db As Database = ansDwg.Database
            Using tr As Transaction = db.TransactionManager.StartTransaction()
                Dim bt As BlockTable
                bt = tr.GetObject(db.BlockTableId, OpenMode.ForRead)
                Dim btr As BlockTableRecord
                btr = tr.GetObject(bt(BlockTableRecord.ModelSpace), OpenMode.ForWrite)
                Dim blkRecId As ObjectId
                ' An unknown block name throws here. The catch below then swallows the error,
                ' nothing is committed, and an empty collection is returned.
                blkRecId = bt.Item(Block_Name)
                Dim acBlkRef As New BlockReference(New Point3d(x1 + x0, y1 + y0, 0), blkRecId)
                btr.AppendEntity(acBlkRef)
                tr.AddNewlyCreatedDBObject(acBlkRef, True)
                ' Explode fills acoll with new entities that are not added to the database, so the
                ' caller must append them if they are to appear in the drawing.
                acBlkRef.Explode(acoll)
                tr.Commit()
            End Using


        Catch ex As System.Exception

        End Try
        ' Returned even after a failure, so the caller cannot tell an error apart from a block
        ' that has no entities.
        Return acoll
    End Function

    ''' <summary>
    ''' Inserts a reference to the named block at insPoint, with no origin offset and no exploding.
    ''' Any exception, such as an unknown block name, propagates to the caller and nothing is
    ''' committed.
    ''' </summary>
    Public Sub Insert_Blog(ByVal insPoint As Point3d, ByVal Ten_Block As String)
        Dim ansDwg As Document = Autodesk.AutoCAD.ApplicationServices. _
                            Core.Application.DocumentManager.MdiActiveDocument
        Dim db As Database = ansDwg.Database

        Using tr As Transaction = db.TransactionManager.StartTransaction()
            Dim bt As BlockTable
            bt = tr.GetObject(db.BlockTableId, OpenMode.ForRead)
            Dim btr As BlockTableRecord
            btr = tr.GetObject(bt(BlockTableRecord.ModelSpace), OpenMode.ForWrite)
            Dim blkRecId As ObjectId
            ' The name is looked up in the block table, so the block definition must already exist
            ' in this drawing.
            blkRecId = bt.Item(Ten_Block)
            Dim acBlkRef As New BlockReference(insPoint, blkRecId)
            btr.AppendEntity(acBlkRef)
            tr.AddNewlyCreatedDBObject(acBlkRef, True)
            tr.Commit()
        End Using
    End Sub


End Module

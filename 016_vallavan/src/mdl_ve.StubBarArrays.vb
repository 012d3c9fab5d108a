' Builds lightweight polylines in model space from integer vertex coordinates shifted by a base
' offset. Each polyline gets one uniform width and a caller-chosen layer, and the six-vertex
' shapes get one arc segment; some routines then repeat the shape in a grid along the current UCS
' X direction and its perpendicular. Each routine opens its own transaction on the active document
' and appends every new entity to model space. It commits only after all copies are placed, so an
' exception before the commit leaves the drawing unchanged. Copying first clones the polyline
' along UCS X into a collection, and a second loop then repeats every member of that collection
' along the perpendicular direction. Of these routines, only Ve_Thep_Doc_Co_Cot_AR1 locks the
' document and catches errors.
Imports sxcad.TextJustify
Imports sxcad.basDary
Imports System.Data.OleDb
Imports System.Windows.Automation.Provider
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.ApplicationServices.Core
Imports Autodesk.AutoCAD.Colors
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.GraphicsInterface
Imports Autodesk.AutoCAD.Internal
Imports Autodesk.AutoCAD.Internal.Utility
Imports Autodesk.AutoCAD.Runtime
Imports ModPlus
Imports CAC
Imports CutSteel
Imports Autodesk.AutoCAD.Internal.OverrunCollection
Imports Autodesk.AutoCAD.Internal.DouFormatting
Imports Autodesk.AutoCAD.Internal.PropertyInspector
Imports Application = Autodesk.AutoCAD.ApplicationServices.Core.Application


Partial Module mdl_ve

    ''' <summary>
    ''' Draws a six-vertex polyline at offset (X0, Y0) and clones it SLX times along the UCS X
    ''' direction. It then erases the original, so only the clones remain. For example, with SLX=3
    ''' and KCX=200, the distances 200, 400 and 600 are passed to PolarPoints, which gives three
    ''' polylines and none at the original spot.
    ''' </summary>
    Public Sub Ve_Thep_Doc_Co_Cot_AR11(ByVal x1 As Integer, ByVal y1 As Integer, ByVal x2 As Integer, ByVal y2 As Integer, ByVal x3 As Integer, ByVal y3 As Integer, ByVal x4 As Integer, ByVal y4 As Integer, ByVal x5 As Integer, ByVal y5 As Integer, ByVal x6 As Integer, ByVal y6 As Integer, ByVal lays As String, ByVal daypoly As Integer, ByVal cong As Double, ByVal SLX As Integer, ByVal KCX As Integer, ByVal X0 As Integer, ByVal Y0 As Integer)
        Dim doc As Document = Application.DocumentManager.MdiActiveDocument
        Dim db As Database = doc.Database

        ' Nothing is saved until Commit at the end of the block; if any step throws, disposing the
        ' uncommitted transaction discards every entity created here.
        Using trans As Transaction = db.TransactionManager.StartTransaction
            Dim myBlkTbl As BlockTable = trans.GetObject(db.BlockTableId, OpenMode.ForRead)
            ' Model space is opened for write because both the polyline and its clones are
            ' appended to it.
            Dim modelSpace As BlockTableRecord = trans.GetObject(myBlkTbl.Item(BlockTableRecord.ModelSpace), OpenMode.ForWrite)
            Dim pplAr As New Polyline
            pplAr.SetDatabaseDefaults()
            ' Each vertex is the caller's coordinate plus the base offset, summed as Integer
            ' before widening into the Point2d.
            pplAr.AddVertexAt(0, New Point2d(x1 + X0, y1 + Y0), 0, 0, 0)
            pplAr.AddVertexAt(1, New Point2d(x2 + X0, y2 + Y0), 0, 0, 0)
            pplAr.AddVertexAt(2, New Point2d(x3 + X0, y3 + Y0), 0, 0, 0)
            pplAr.AddVertexAt(3, New Point2d(x4 + X0, y4 + Y0), 0, 0, 0)
            pplAr.AddVertexAt(4, New Point2d(x5 + X0, y5 + Y0), 0, 0, 0)
            pplAr.AddVertexAt(5, New Point2d(x6 + X0, y6 + Y0), 0, 0, 0)
            ' A bulge at index 2 turns the segment from the third to the fourth vertex into an
            ' arc. The bulge is the tangent of a quarter of the arc's included angle, so 0 keeps
            ' the segment straight, 1 gives a half circle, and the sign picks the bending side.
            pplAr.SetBulgeAt(2, cong)
            ' Start and end widths are set at every vertex, so the whole polyline has the constant
            ' width daypoly.
            For i = 0 To 5
                pplAr.SetStartWidthAt(i, daypoly)
                pplAr.SetEndWidthAt(i, daypoly)
            Next
            pplAr.Layer = lays
            modelSpace.AppendEntity(pplAr)
            ' AppendEntity and AddNewlyCreatedDBObject are needed together for the transaction to
            ' own the new entity.
            trans.AddNewlyCreatedDBObject(pplAr, True)

            'copy ar00
            Dim i_x As Integer = 0
            Dim i_y As Integer = 0
            Dim Xng As Integer = 0
            Dim gcAr As Integer = SLX ' so luong canh the 1->x
            Dim disAr As Double = 0 'the 1-ngang
            Dim d_x As Double = 0
            Dim disAr1 As Double = KCX ' the 1-doc
            Dim d_y As Double = 0
            Dim Angl As Double = 0
            ' Angl is the angle of the UCS X axis projected onto the world XY plane. It is 0 in
            ' the world UCS; with a UCS rotated 30 degrees about Z, the copies run at 30 degrees.
            Dim ucs1 As Matrix3d = doc.Editor.CurrentUserCoordinateSystem
            Dim ucs As CoordinateSystem3d = ucs1.CoordinateSystem3d
            Dim ucsVec As New Vector2d(ucs.Xaxis.X, ucs.Xaxis.Y)
            Angl = Angl + ucsVec.Angle
            Dim ext As Extents3d
            Dim basePnt As New Point2d(ext.MinPoint.X, ext.MaxPoint.Y)
            Dim objs As New DBObjectCollection


            ' The original goes into objs first, so the perpendicular pass also treats it as a
            ' source.
            objs.Add(pplAr)

            ' When SLX is below 1 this loop does not run and no X copies are made.
            For i_x = 1 To SLX 'cac day cot theo truc 1->x
                ' Clone yields a copy that is not yet in the database; it stays invisible until
                ' appended below.
                Dim pasteObj As Entity = pplAr.Clone 'copy ie đa tuyen 0
                objs.Add(pasteObj)
                Dim pastePnt As Point2d = PolarPoints(basePnt, Angl, KCX * i_x)
                ' Only the vector from basePnt to the returned point is used, so each clone moves
                ' relative to its own position by the distance KCX * i_x at angle Angl.
                Dim diffVec As Vector2d = basePnt.GetVectorTo(pastePnt)
                ' The Z component is 0, so clones keep the original's elevation.
                Dim TrA00 As Matrix3d = Matrix3d.Displacement(New Vector3d(diffVec.X, diffVec.Y, 0))
                pasteObj.TransformBy(TrA00)
                modelSpace.AppendEntity(pasteObj)
                trans.AddNewlyCreatedDBObject(pasteObj, True)
            Next i_x

            Dim Align As Double = (Math.PI / 2)
            Dim objs1 As New DBObjectCollection
            For Each ob1 As DBObject In objs
                objs1.Add(ob1)
            Next
            'chep theo truc y
            For Each en As Entity In objs
                For i_y = 1 To Xng

                    Dim pasteObjD As Entity = en.Clone
                    objs1.Add(pasteObjD)
                    Dim pastePntD As Point2d = PolarPoints(basePnt, Angl + Align, disAr * i_y)
                    Dim diffVecD As Vector2d = basePnt.GetVectorTo(pastePntD)
                    Dim TrA00D As Matrix3d = Matrix3d.Displacement(New Vector3d(diffVecD.X, diffVecD.Y, 0))
                    pasteObjD.TransformBy(TrA00D)
                    modelSpace.AppendEntity(pasteObjD)
                    trans.AddNewlyCreatedDBObject(pasteObjD, True)
                Next i_y
            Next


            ' The clones are separate entities, so erasing the source polyline removes only it;
            ' the erasure is committed with the rest.
            pplAr.Erase(True)
            trans.Commit()

        End Using


    End Sub
    ''' <summary>
    ''' Draws only the single six-vertex polyline, with the same offset, arc and width rules, and
    ''' makes no copies.
    ''' </summary>
    Public Sub Ve_Thep_Doc_Co_Cot_ok(ByVal x1 As Integer, ByVal y1 As Integer, ByVal x2 As Integer, ByVal y2 As Integer, ByVal x3 As Integer, ByVal y3 As Integer, ByVal x4 As Integer, ByVal y4 As Integer, ByVal x5 As Integer, ByVal y5 As Integer, ByVal x6 As Integer, ByVal y6 As Integer, ByVal lays As String, ByVal daypoly As Integer, ByVal cong As Double, ByVal x0 As Integer, ByVal y0 As Integer)
        Dim doc As Document = Application.DocumentManager.MdiActiveDocument
        Dim db As Database = doc.Database

        Using trans As Transaction = db.TransactionManager.StartTransaction
            Dim myBlkTbl As BlockTable = trans.GetObject(db.BlockTableId, OpenMode.ForRead)
            Dim modelSpace As BlockTableRecord = trans.GetObject(myBlkTbl.Item(BlockTableRecord.ModelSpace), OpenMode.ForWrite)
            Dim pplAr As New Polyline
            pplAr.SetDatabaseDefaults()
            pplAr.AddVertexAt(0, New Point2d(x1 + x0, y1 + y0), 0, 0, 0)
            pplAr.AddVertexAt(1, New Point2d(x2 + x0, y2 + y0), 0, 0, 0)
            pplAr.AddVertexAt(2, New Point2d(x3 + x0, y3 + y0), 0, 0, 0)
            pplAr.AddVertexAt(3, New Point2d(x4 + x0, y4 + y0), 0, 0, 0)
            pplAr.AddVertexAt(4, New Point2d(x5 + x0, y5 + y0), 0, 0, 0)
            pplAr.AddVertexAt(5, New Point2d(x6 + x0, y6 + y0), 0, 0, 0)
            pplAr.SetBulgeAt(2, cong)
            For i = 0 To 5
                pplAr.SetStartWidthAt(i, daypoly)
                pplAr.SetEndWidthAt(i, daypoly)
            Next
            pplAr.Layer = lays
            modelSpace.AppendEntity(pplAr)
            trans.AddNewlyCreatedDBObject(pplAr, True)

            ' The commit makes the polyline part of the drawing; without it the Using block
            ' discards it.
            trans.Commit()
        End Using
    End Sub

    ''' <summary>
    ''' Builds a square grid: SLX clones along UCS X, then SLX perpendicular clones of each member
    ''' of objs, all spaced KCX apart. With SLX=2 and KCX=100, objs holds 3 polylines, the second
    ''' pass adds 6, and erasing the original leaves 8 with the corner position empty.
    ''' </summary>
    Public Sub Ve_Thep_Doc_Co_Cot_AR1(ByVal x1 As Integer, ByVal y1 As Integer, ByVal x2 As Integer, ByVal y2 As Integer, ByVal x3 As Integer, ByVal y3 As Integer, ByVal x4 As Integer, ByVal y4 As Integer, ByVal x5 As Integer, ByVal y5 As Integer, ByVal x6 As Integer, ByVal y6 As Integer, ByVal lays As String, ByVal daypoly As Integer, ByVal cong As Double, ByVal SLX As Integer, ByVal KCX As Integer, ByVal x0 As Integer, ByVal y0 As Integer)
        Try
            ' The lock is taken on Curs.Document and held around the whole transaction. The inner
            ' Using closes the transaction before the lock is released.
            Using doclock As DocumentLock = Curs.Document.LockDocument
                Dim doc As Document = Application.DocumentManager.MdiActiveDocument
                Dim db As Database = doc.Database

                Using trans As Transaction = db.TransactionManager.StartTransaction
                    Dim myBlkTbl As BlockTable = trans.GetObject(db.BlockTableId, OpenMode.ForRead)
                    Dim modelSpace As BlockTableRecord = trans.GetObject(myBlkTbl.Item(BlockTableRecord.ModelSpace), OpenMode.ForWrite)
                    Dim pplAr As New Polyline
                    pplAr.SetDatabaseDefaults()
                    pplAr.AddVertexAt(0, New Point2d(x1 + x0, y1 + y0), 0, 0, 0)
                    pplAr.AddVertexAt(1, New Point2d(x2 + x0, y2 + y0), 0, 0, 0)
                    pplAr.AddVertexAt(2, New Point2d(x3 + x0, y3 + y0), 0, 0, 0)
                    pplAr.AddVertexAt(3, New Point2d(x4 + x0, y4 + y0), 0, 0, 0)
                    pplAr.AddVertexAt(4, New Point2d(x5 + x0, y5 + y0), 0, 0, 0)
                    pplAr.AddVertexAt(5, New Point2d(x6 + x0, y6 + y0), 0, 0, 0)
                    pplAr.SetBulgeAt(2, cong)
                    For i As Integer = 0 To 5
                        pplAr.SetStartWidthAt(i, daypoly)
                        pplAr.SetEndWidthAt(i, daypoly)
                    Next
                    pplAr.Layer = lays
                    modelSpace.AppendEntity(pplAr)
                    trans.AddNewlyCreatedDBObject(pplAr, True)

                    'copy ar00
                    Dim i_x As Integer = 0
                    Dim i_y As Integer = 0
                    Dim gcAr As Integer = SLX ' so luong canh the 1->x
                    Dim disAr As Double = 0 'the 1-ngang
                    Dim d_x As Double = 0
                    Dim disAr1 As Double = KCX ' the 1-doc
                    Dim d_y As Double = 0
                    Dim Angl As Double = 0
                    Dim ucs1 As Matrix3d = doc.Editor.CurrentUserCoordinateSystem
                    Dim ucs As CoordinateSystem3d = ucs1.CoordinateSystem3d
                    Dim ucsVec As New Vector2d(ucs.Xaxis.X, ucs.Xaxis.Y)
                    Angl = Angl + ucsVec.Angle
                    Dim ext As Extents3d
                    Dim basePnt As New Point2d(ext.MinPoint.X, ext.MaxPoint.Y)
                    Dim objs As New DBObjectCollection


                    objs.Add(pplAr)

                    For i_x = 1 To SLX 'cac day cot theo truc 1->x
                        Dim pasteObj As Entity = pplAr.Clone 'copy ie đa tuyen 0
                        objs.Add(pasteObj)
                        Dim pastePnt As Point2d = PolarPoints(basePnt, Angl, KCX * i_x)
                        Dim diffVec As Vector2d = basePnt.GetVectorTo(pastePnt)
                        Dim TrA00 As Matrix3d = Matrix3d.Displacement(New Vector3d(diffVec.X, diffVec.Y, 0))
                        pasteObj.TransformBy(TrA00)
                        modelSpace.AppendEntity(pasteObj)
                        trans.AddNewlyCreatedDBObject(pasteObj, True)
                    Next i_x

                    Dim Align As Double = (Math.PI / 2)
                    Dim objs1 As New DBObjectCollection
                    For Each ob1 As DBObject In objs
                        objs1.Add(ob1)
                    Next
                    'chep theo truc y
                    For Each en As Entity In objs
                        ' Every entity in objs, including the original, gets SLX copies in this
                        ' direction.
                        For i_y = 1 To SLX

                            Dim pasteObjD As Entity = en.Clone
                            objs1.Add(pasteObjD)
                            ' Angl + π/2 points 90 degrees counterclockwise from the UCS X
                            ' projection, so the rows are perpendicular to the first pass.
                            Dim pastePntD As Point2d = PolarPoints(basePnt, Angl + Align, KCX * i_y)
                            Dim diffVecD As Vector2d = basePnt.GetVectorTo(pastePntD)
                            Dim TrA00D As Matrix3d = Matrix3d.Displacement(New Vector3d(diffVecD.X, diffVecD.Y, 0))
                            pasteObjD.TransformBy(TrA00D)
                            modelSpace.AppendEntity(pasteObjD)
                            trans.AddNewlyCreatedDBObject(pasteObjD, True)
                        Next i_y
                    Next


                    ' Erasing here removes only the grid corner; the perpendicular clones made
                    ' from the original stay in place.
                    pplAr.Erase(True)
                    trans.Commit()

                End Using
            End Using
        Catch ex As Exception
            ' On failure the message goes to EDs.WriteLine. The transaction was never committed,
            ' so nothing from this call remains in the drawing.
            EDs.WriteLine("Addpolyline Cổ cột: " & ex.Message, "")
        End Try
    End Sub
    ''' <summary>
    ''' Draws a straight two-point polyline and repeats it in a square grid of side SLx+1 spaced KCx
    ''' apart. The original is kept, so SLx=2 yields 9 polylines.
    ''' </summary>
    Public Sub Ve_Line_Ar_x(ByVal x1 As Integer, ByVal y1 As Integer, ByVal x2 As Integer, ByVal y2 As Integer, ByVal lays As String, ByVal daypoly As Integer, ByVal cong As Double, ByVal SLx As Integer, ByVal KCx As Integer, ByVal x0 As Integer, ByVal y0 As Integer)
        Dim doc As Document = Application.DocumentManager.MdiActiveDocument
        Dim db As Database = doc.Database

        Using trans As Transaction = db.TransactionManager.StartTransaction
            Dim myBlkTbl As BlockTable = trans.GetObject(db.BlockTableId, OpenMode.ForRead)
            Dim modelSpace As BlockTableRecord = trans.GetObject(myBlkTbl.Item(BlockTableRecord.ModelSpace), OpenMode.ForWrite)
            Dim pplAr As New Polyline
            pplAr.SetDatabaseDefaults()
            pplAr.AddVertexAt(0, New Point2d(x1 + x0, y1 + y0), 0, 0, 0)
            pplAr.AddVertexAt(1, New Point2d(x2 + x0, y2 + y0), 0, 0, 0)
            ' Both vertices get the width, so the single segment is uniform.
            For i = 0 To 1
                pplAr.SetStartWidthAt(i, daypoly)
                pplAr.SetEndWidthAt(i, daypoly)
            Next
            pplAr.Layer = lays
            modelSpace.AppendEntity(pplAr)
            trans.AddNewlyCreatedDBObject(pplAr, True)

            'copy ar00
            Dim i_x As Integer = 0
            Dim i_y As Integer = 0
            Dim gcAr As Integer = SLx ' so luong canh the 1->x
            Dim disAr As Double = 0 'the 1-ngang
            Dim d_x As Double = 0
            Dim disAr1 As Double = KCx ' the 1-doc
            Dim d_y As Double = 0
            Dim Angl As Double = 0
            Dim ucs1 As Matrix3d = doc.Editor.CurrentUserCoordinateSystem
            Dim ucs As CoordinateSystem3d = ucs1.CoordinateSystem3d
            Dim ucsVec As New Vector2d(ucs.Xaxis.X, ucs.Xaxis.Y)
            Angl = Angl + ucsVec.Angle
            Dim ext As Extents3d
            Dim basePnt As New Point2d(ext.MinPoint.X, ext.MaxPoint.Y)
            Dim objs As New DBObjectCollection


            objs.Add(pplAr)

            ' With SLx below 1 neither loop runs, and only the first polyline is drawn.
            For i_x = 1 To SLx 'cac day cot theo truc 1->x
                Dim pasteObj As Entity = pplAr.Clone 'copy ie đa tuyen 0
                objs.Add(pasteObj)
                Dim pastePnt As Point2d = PolarPoints(basePnt, Angl, KCx * i_x)
                Dim diffVec As Vector2d = basePnt.GetVectorTo(pastePnt)
                Dim TrA00 As Matrix3d = Matrix3d.Displacement(New Vector3d(diffVec.X, diffVec.Y, 0))
                pasteObj.TransformBy(TrA00)
                modelSpace.AppendEntity(pasteObj)
                trans.AddNewlyCreatedDBObject(pasteObj, True)
            Next i_x

            Dim Align As Double = (Math.PI / 2)
            Dim objs1 As New DBObjectCollection
            For Each ob1 As DBObject In objs
                objs1.Add(ob1)
            Next
            'chep theo truc y
            For Each en As Entity In objs
                For i_y = 1 To SLx

                    Dim pasteObjD As Entity = en.Clone
                    objs1.Add(pasteObjD)
                    ' Each copy is offset KCx * i_y along the direction perpendicular to the UCS X
                    ' projection.
                    Dim pastePntD As Point2d = PolarPoints(basePnt, Angl + Align, KCx * i_y)
                    Dim diffVecD As Vector2d = basePnt.GetVectorTo(pastePntD)
                    Dim TrA00D As Matrix3d = Matrix3d.Displacement(New Vector3d(diffVecD.X, diffVecD.Y, 0))
                    pasteObjD.TransformBy(TrA00D)
                    modelSpace.AppendEntity(pasteObjD)
                    trans.AddNewlyCreatedDBObject(pasteObjD, True)
                Next i_y
            Next

            ' No erase precedes this commit, so the original polyline stays as the grid's corner.
            trans.Commit()
        End Using
    End Sub
End Module

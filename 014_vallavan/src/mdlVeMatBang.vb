' AutoCAD helpers that prompt the user and add geometry to the active drawing: single lines,
' closed four-vertex polylines, and a hatch filled inside a temporary boundary. The intersection
' routine takes a user selection filtered to LINE entities and reads each line's two endpoints in
' its own short transaction. It tests every unordered pair once as bounded segments and writes a
' point object to model space at each intersection found. Each drawing routine opens and commits
' its own transaction, so the calls do not depend on each other or on call order.
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.ApplicationServices

Module mdlVeMatBang
    ''' <summary>
    ''' Wraps Editor.GetPoint. ptRet is written only when the status is OK, so after a cancel the
    ''' caller's variable keeps its previous value. Callers must check the returned status before
    ''' trusting ptRet.
    ''' </summary>
    Friend Function GetPoint(ByVal pBase As Point3d, ByRef ptRet As Point3d, ParamArray mess As String()) As PromptStatus
        Dim doc = Application.DocumentManager.MdiActiveDocument
        Dim PPR As PromptPointResult
        Dim PPO As PromptPointOptions = New PromptPointOptions("")

        ' Prompt for the point
        PPO.Message = If(mess.Length > 0 AndAlso mess(0) <> String.Empty, mess(0), vbLf & "Pick a Point: ")
        PPO.AllowNone = False
        ' A base point equal to the origin means "no base point", so the rubber-band line starts
        ' at pBase only when pBase lies elsewhere; a real base at the origin cannot be requested
        ' this way.
        If pBase <> Point3d.Origin Then ' <> ->> Khác
            PPO.UseBasePoint = True
            PPO.BasePoint = pBase
        End If
        PPR = doc.Editor.GetPoint(PPO)
        If PPR.Status = PromptStatus.OK Then ptRet = PPR.Value
        Return PPR.Status
    End Function
    ''' <summary>
    ''' Writes to db.CurrentSpaceId, so the line lands in whichever space is active, unlike
    ''' AddlineCL, which always targets model space. Coordinates are whole drawing units with Z
    ''' fixed at zero.
    ''' </summary>
    Public Sub AddlineNetDut1(ByVal x1 As Integer, ByVal y1 As Integer, ByVal x2 As Integer, ByVal y2 As Integer, ByVal lays As String, ByVal LtypeScale As Integer)
        Dim doc As Document = Application.DocumentManager.MdiActiveDocument
        Dim db As Database = doc.Database
        Using tr As Transaction = db.TransactionManager.StartTransaction
            Dim acBlkTblRec As BlockTableRecord
            acBlkTblRec = tr.GetObject(db.CurrentSpaceId, OpenMode.ForWrite)
            '----------------
            Dim Line As New Line(New Point3d(x1, y1, 0), New Point3d(x2, y2, 0))
            Line.SetDatabaseDefaults()
            Line.Layer = lays
            Line.LinetypeScale = LtypeScale
            acBlkTblRec.AppendEntity(Line)
            tr.AddNewlyCreatedDBObject(Line, True)
            tr.Commit()
        End Using
    End Sub
    ''' <summary>
    ''' Shows thongbao, then asks for a selection restricted by sf. On cancel or any non-OK status
    ''' it returns the empty collection created at the start, never Nothing, so callers can test
    ''' Count directly.
    ''' </summary>
    Public Function Get_Selection1(ByVal thongbao As String, ByVal sf As SelectionFilter) As ObjectIdCollection
        Dim ReVal As New ObjectIdCollection
        Dim doc As Document = Application.DocumentManager.MdiActiveDocument
        Dim db As Database = doc.Database
        Dim ed As Editor = doc.Editor
        Dim Entss As SelectionSet
        ' The transaction's Using is nested inside the document lock's Using, so the transaction
        ' is disposed before the lock is released.
        Dim trans As Transaction = db.TransactionManager.StartTransaction
        Using acDocLock As DocumentLock = doc.LockDocument()
            Using trans
                doc.Editor.WriteMessage(thongbao)
                Dim pmtSSRes As PromptSelectionResult = doc.Editor.GetSelection(sf)
                If pmtSSRes.Status = PromptStatus.OK Then
                    Entss = pmtSSRes.Value
                    ReVal = New ObjectIdCollection(Entss.GetObjectIds)
                End If
                trans.Commit()
            End Using
        End Using
        Return ReVal
    End Function
    ''' <summary>
    ''' With Extend True, both inputs become unbounded lines; otherwise they are finite segments, so
    ''' a hit must lie on both. Example: (0,0)-(1,0) and (2,-1)-(2,1) meet at (2,0) only when
    ''' extended. The result can be Nothing, which callers check.
    ''' </summary>
    Public Function Inters(p1 As Point3d, p2 As Point3d, p3 As Point3d, p4 As Point3d, Extend As Boolean) As Point3d()
        Dim l1 As LinearEntity3d
        Dim l2 As LinearEntity3d
        If Extend Then
            l1 = New Line3d(p1, p2)
            l2 = New Line3d(p3, p4)
        Else
            l1 = New LineSegment3d(p1, p2)
            l2 = New LineSegment3d(p3, p4)
        End If
        Return l1.IntersectWith(l2)
    End Function
    ''' <summary>
    ''' Returns the start and end points for a Line and an empty collection for any other entity
    ''' type, so callers use Count = 2 as the "is a line" test.
    ''' </summary>
    Public Function Get_Line_Vertex(ByVal Lid As ObjectId) As Point3dCollection
        Dim pts As New Point3dCollection
        Dim doc As Document = Application.DocumentManager.MdiActiveDocument
        Dim db As Database = doc.Database
        Dim trans As Transaction = db.TransactionManager.StartTransaction
        Using doc.LockDocument()
            Using trans
                Dim ent As Entity = TryCast(trans.GetObject(Lid, OpenMode.ForRead), Entity)
                Dim line As Line = TryCast(ent, Line)
                If line IsNot Nothing Then
                    pts.Add(line.StartPoint)
                    pts.Add(line.EndPoint)
                End If
                trans.Commit()
            End Using
        End Using
        Return pts
    End Function
    Public Sub GetIntersection_FromLines()
        Dim FList(0) As TypedValue
        ' DxfCode.Start matches the entity type name, so only LINE objects can be picked.
        FList.SetValue(New TypedValue(DxfCode.Start, "LINE"), 0)
        Dim selFilter = New SelectionFilter(FList)
        Dim idcArr = Get_Selection1(vbLf & "Chọn các đối tượng Line: ", selFilter)
        Dim pts As New Point3dCollection
        Dim id0 As ObjectId
        ' Removing the head id before scanning the remainder compares each pair exactly once and
        ' never compares a line with itself. With 4 lines this gives 3+2+1 = 6 comparisons.
        While idcArr.Count > 0
            id0 = idcArr.Item(0)
            idcArr.RemoveAt(0)
            Dim ptc As Point3dCollection = Get_Line_Vertex(id0) 'Lấy ptc từ ObjectId đang xu lý
            If ptc.Count = 2 Then
                Dim pt1, pt2 As Point3d
                pt1 = ptc.Item(0)
                pt2 = ptc.Item(1)
                For Each id1 As ObjectId In idcArr
                    Dim ptc1 As Point3dCollection 'biến chứa vértex
                    ' Endpoints are re-read through a new transaction on every comparison, so an
                    ' inner line is fetched again for each outer line that reaches it.
                    ptc1 = Get_Line_Vertex(id1)
                    'Lấy pt2 từ collections của đối tượng Id1 trong IdsArr
                    If ptc1.Count = 2 Then
                        Dim pt3, pt4 As Point3d
                        Dim ReV As Point3d()
                        pt3 = ptc1.Item(0)
                        pt4 = ptc1.Item(1)
                        'Xac dinh giao diem
                        ReV = Inters(pt1, pt2, pt3, pt4, False)
                        If ReV IsNot Nothing Then
                            ' Points are added per pair, not deduplicated. Three lines crossing at
                            ' one spot add that spot three times, so the reported count is a count
                            ' of intersecting pairs.
                            For Each p0 In ReV
                                pts.Add(p0)
                            Next
                        End If
                    End If
                Next
            End If
        End While
        Dim doc As Document = Autodesk.AutoCAD.ApplicationServices.Application.DocumentManager.MdiActiveDocument
        doc.Editor.WriteMessage(vbLf & "Có {0} giao điểm trong tập các đường thẳng được chọn:", pts.Count)
        Dim i As Integer = 1
        For Each pt As Point3d In pts
            Dim db As Autodesk.AutoCAD.DatabaseServices.Database = doc.Database
            ' Each point gets its own transaction, and that transaction always writes to model
            ' space.
            Using trans As Autodesk.AutoCAD.DatabaseServices.Transaction = db.TransactionManager.StartTransaction()
                Dim bt As Autodesk.AutoCAD.DatabaseServices.BlockTable = CType(trans.GetObject(db.BlockTableId, Autodesk.AutoCAD.DatabaseServices.OpenMode.ForRead), Autodesk.AutoCAD.DatabaseServices.BlockTable)
                Dim btr As Autodesk.AutoCAD.DatabaseServices.BlockTableRecord = CType(trans.GetObject(bt(Autodesk.AutoCAD.DatabaseServices.BlockTableRecord.ModelSpace), Autodesk.AutoCAD.DatabaseServices.OpenMode.ForWrite),
                                   Autodesk.AutoCAD.DatabaseServices.BlockTableRecord)
                ' Z is forced to zero, so intersections are placed flat in the XY plane.
                Dim pd As New Autodesk.AutoCAD.DatabaseServices.DBPoint(New Autodesk.AutoCAD.Geometry.Point3d(pt.X, pt.Y, 0))
                pd.SetDatabaseDefaults()
                btr.AppendEntity(pd)
                trans.AddNewlyCreatedDBObject(pd, True)
                ' Pdmode and Pdsize are drawing-wide settings, so they change the display of every
                ' point in the drawing, not only the new ones.
                db.Pdmode = 34
                db.Pdsize = 2
                trans.Commit()
            End Using
            i = i + 1
        Next
    End Sub
    ''' <summary>
    ''' Builds a closed four-vertex polyline, fills it with a hatch, then erases the polyline,
    ''' leaving only the hatch. The polyline must already be in the database before its ObjectId is
    ''' added to the loop collection.
    ''' </summary>
    Public Sub AddHacthPolyline44(ByVal x1 As Integer, ByVal y1 As Integer, ByVal x2 As Integer, ByVal y2 As Integer, ByVal x3 As Integer, ByVal y3 As Integer, ByVal x4 As Integer, ByVal y4 As Integer,
                                  ByVal NAMEHATCH As String, ByVal TYLEHATCH As Integer, ByVal NAMELAYER As String)
        Dim doc As Document = Application.DocumentManager.MdiActiveDocument
        Dim db As Database = doc.Database
        Using acTrans As Transaction = db.TransactionManager.StartTransaction()
            Dim acBlkTbl As BlockTable = acTrans.GetObject(db.BlockTableId, OpenMode.ForRead)
            Dim acBlkTblRec As BlockTableRecord = acTrans.GetObject(acBlkTbl(BlockTableRecord.ModelSpace), OpenMode.ForWrite)
            Dim p As New Polyline()
            p.SetDatabaseDefaults()
            p.AddVertexAt(0, New Point2d(x1, y1), 0, 0, 0)
            p.AddVertexAt(1, New Point2d(x2, y2), 0, 0, 0)
            p.AddVertexAt(2, New Point2d(x3, y3), 0, 0, 0)
            p.AddVertexAt(3, New Point2d(x4, y4), 0, 0, 0)
            p.Closed = True
            acBlkTblRec.AppendEntity(p)
            acTrans.AddNewlyCreatedDBObject(p, True)
            ' Create the associated hatch and append it to the model space
            Dim col As New ObjectIdCollection()
            col.Add(p.ObjectId)
            Dim hatch As New Hatch()
            acBlkTblRec.AppendEntity(hatch)
            acTrans.AddNewlyCreatedDBObject(hatch, True)
            hatch.SetDatabaseDefaults()
            ' The pattern is set, the scale assigned, and the pattern set again with its own type
            ' and name so the new scale is applied to the pattern definition.
            hatch.SetHatchPattern(HatchPatternType.PreDefined, NAMEHATCH)
            hatch.PatternScale = TYLEHATCH
            hatch.SetHatchPattern(hatch.PatternType, hatch.PatternName)
            hatch.Associative = True
            ' Append the hatch to the outer boundary
            hatch.AppendLoop(HatchLoopTypes.Outermost, col)
            ' Computes the fill from the boundary loop now, while the polyline still exists.
            hatch.EvaluateHatch(True)
            hatch.Layer = NAMELAYER
            doc.Editor.Regen()
            ' The hatch geometry was already evaluated, so the hatch stays after its boundary is
            ' erased in the same transaction.
            p.Erase(True)
            acTrans.Commit()
        End Using
    End Sub
    ''' <summary>
    ''' Adds a closed four-vertex polyline on layer lays in model space.
    ''' </summary>
    Public Sub AddPolyline4(ByVal x1 As Integer, ByVal y1 As Integer, ByVal x2 As Integer, ByVal y2 As Integer, ByVal x3 As Integer, ByVal y3 As Integer, ByVal x4 As Integer, ByVal y4 As Integer, ByVal lays As String, ByVal daypoly As Integer)
        Dim doc As Document = Application.DocumentManager.MdiActiveDocument
        Dim db As Database = doc.Database
        Using Trans As Transaction = db.TransactionManager.StartTransaction
            Dim acBlkTbl As BlockTable = Trans.GetObject(db.BlockTableId, OpenMode.ForRead)
            Dim acBlkTblRec As BlockTableRecord = Trans.GetObject(acBlkTbl(BlockTableRecord.ModelSpace), OpenMode.ForWrite)
            '----------------
            Dim plin4 As New Polyline
            plin4.SetDatabaseDefaults()
            plin4.AddVertexAt(0, New Point2d(x1, y1), 0, 0, 0)
            plin4.AddVertexAt(1, New Point2d(x2, y2), 0, 0, 0)
            plin4.AddVertexAt(2, New Point2d(x3, y3), 0, 0, 0)
            plin4.AddVertexAt(3, New Point2d(x4, y4), 0, 0, 0)
            ' Width applies only at vertex index 3, which is the closing segment back to the first
            ' vertex. With corners (0,0),(10,0),(10,5),(0,5) and daypoly 1, only the edge
            ' (0,5)-(0,0) is 1 unit wide; the other three edges keep zero width.
            plin4.SetStartWidthAt(3, daypoly)
            plin4.SetEndWidthAt(3, daypoly)
            plin4.Layer = lays
            plin4.Closed = True
            acBlkTblRec.AppendEntity(plin4)
            Trans.AddNewlyCreatedDBObject(plin4, True)
            Trans.Commit()
        End Using
    End Sub
    ''' <summary>
    ''' Adds a model-space line whose ColorIndex overrides the layer color with the given AutoCAD
    ''' color index, while staying on layer lays.
    ''' </summary>
    Public Sub AddlineCL(ByVal x1 As Integer, ByVal y1 As Integer, ByVal x2 As Integer, ByVal y2 As Integer, ByVal lays As String, ByVal Color As Integer)
        Dim doc As Document = Application.DocumentManager.MdiActiveDocument
        Dim db As Database = doc.Database
        Using Trans As Transaction = db.TransactionManager.StartTransaction
            Dim acBlkTbl As BlockTable = Trans.GetObject(db.BlockTableId, OpenMode.ForRead)
            Dim acBlkTblRec As BlockTableRecord = Trans.GetObject(acBlkTbl(BlockTableRecord.ModelSpace), OpenMode.ForWrite)
            '----------------
            Dim Line As New Line(New Point3d(x1, y1, 0), New Point3d(x2, y2, 0))
            Line.SetDatabaseDefaults()
            Line.Layer = lays
            Line.ColorIndex = Color
            acBlkTblRec.AppendEntity(Line)
            Trans.AddNewlyCreatedDBObject(Line, True)
            Trans.Commit()
        End Using
    End Sub
End Module

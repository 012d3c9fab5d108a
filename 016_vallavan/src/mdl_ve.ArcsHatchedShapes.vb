' Draws entities into the model space of the active drawing: a wide open polyline with two arc
' segments, a three-point arc, two-vertex polylines, rectangles, and four-sided outlines filled
' with an associative predefined hatch. Every public Sub follows the same path. It opens its own
' transaction, builds the entity, appends it to model space, registers it with the transaction and
' commits. Any exception is caught and shown as a message box, and the uncommitted transaction is
' discarded when the Using block ends. All coordinates are shifted by x0, y0 before use.
' HacthCuTram also calls NetCatX inside the same transaction, so the hatch commits only if that
' call succeeds.
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry

Partial Module mdl_ve

    ''' <summary>
    ''' Builds an open six-vertex polyline. Vertices 0 to 2 are placed around (x1, y1) and vertices
    ''' 3 to 5 around (x2, y2), each shifted by x0, y0. Integer inputs are added to Double offsets
    ''' such as 23.5, so the vertices keep fractional coordinates.
    ''' </summary>
    Public Sub VeDaiMOC_Dung(ByVal x1 As Integer, ByVal y1 As Integer, ByVal x2 As Integer, ByVal y2 As Integer, _
                            ByVal lays As String, ByVal daypoly As Integer, ByVal Lopbv As Double, ByVal x0 As Integer, ByVal y0 As Integer)
        Try
            ' Fails with an exception caught below if no document is active.
            Dim adoc As Document = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
            Dim db As Database = adoc.Database
            Using tr As Autodesk.AutoCAD.DatabaseServices.Transaction = db.TransactionManager.StartTransaction()
                Dim bt As BlockTable = CType(tr.GetObject(db.BlockTableId, OpenMode.ForRead), BlockTable)
                ' Model space is opened for write because the new entity is appended to it.
                Dim btr As BlockTableRecord = CType(tr.GetObject(bt(BlockTableRecord.ModelSpace), OpenMode.ForWrite), BlockTableRecord)
                Dim acPoly As Polyline = New Polyline()
                acPoly.SetDatabaseDefaults()

                '############################################
                acPoly.AddVertexAt(0, New Autodesk.AutoCAD.Geometry.Point2d(x1 - 23.5 + x0, y1 - 40 + y0), 0.0, 0.0, 0.0)
                ' Vertex 1 starts the first arc segment (1 to 2). Segments 0 to 1, 2 to 3 and 4 to
                ' 5 stay straight.
                acPoly.AddVertexAt(1, New Autodesk.AutoCAD.Geometry.Point2d(x1 - 8.47 + x0, y1 - 27 + y0), 0.0, 0.0, 0.0)
                acPoly.AddVertexAt(2, New Autodesk.AutoCAD.Geometry.Point2d(x1 + 16.47 + x0, y1 - 35 + y0), 0.0, 0.0, 0.0)
                acPoly.AddVertexAt(3, New Autodesk.AutoCAD.Geometry.Point2d(x2 + 16.47 + x0, y2 + 35 + y0), 0.0, 0.0, 0.0)
                acPoly.AddVertexAt(4, New Autodesk.AutoCAD.Geometry.Point2d(x2 - 8.47 + x0, y2 + 27 + y0), 0.0, 0.0, 0.0)
                acPoly.AddVertexAt(5, New Autodesk.AutoCAD.Geometry.Point2d(x2 - 23.5 + x0, y2 + 40 + y0), 0.0, 0.0, 0.0)
                ' Lopbv cancels out for any non-zero value, so the bulge is always -(1.4142 /
                ' 3.4142) ≈ -0.4142. That equals -tan(22.5°), and since bulge is tan(angle/4), it
                ' gives a 90° clockwise arc from vertex 1 to vertex 2.
                acPoly.SetBulgeAt(1, -((Lopbv / 3.4142) / (Lopbv / 1.4142)))
                ' Same 90° clockwise arc, here on segment 3 to 4, mirroring the arc near (x1, y1).
                acPoly.SetBulgeAt(3, -((Lopbv / 3.4142) / (Lopbv / 1.4142)))
                '############################################
                For i As Integer = 0 To 5
                    ' Gives every vertex a constant width of daypoly, so every segment is drawn
                    ' with the same thickness, including the arcs.
                    acPoly.SetStartWidthAt(i, daypoly)
                    acPoly.SetEndWidthAt(i, daypoly)
                Next

                acPoly.Layer = lays
                ' Stays open, so there is no sixth segment from vertex 5 back to vertex 0.
                acPoly.Closed = False

                ' The entity must be appended to model space and then registered with the
                ' transaction before Commit, or it would not be saved.
                btr.AppendEntity(acPoly)
                tr.AddNewlyCreatedDBObject(acPoly, True)
                tr.Commit()
            End Using
        Catch ex As Exception
            ' Any failure reaches here without Commit, so the polyline is not kept.
            MsgBox("Err Pline", MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, "Thông báo!")
        End Try
    End Sub
    '----------------------------------------------------------------------------
    Public Function NewArc(ByVal p1 As Point3d, ByVal p2 As Point3d, ByVal p3 As Point3d) As Arc
        ' Returns Nothing instead of an arc when the Inside check reports true for p2 against p1
        ' and p3, using tolerance 1e-10.
        If Mat_Bang_Dam.GeometryExtensions.Inside(p2, p1, p3, 0.0000000001) Then Return Nothing
        ' Builds the geometric circle arc that starts at p1, passes through p2 and ends at p3.
        Dim carc3d As New CircularArc3d(p1, p2, p3)
        ' Converts the geometry curve into a database Arc. TryCast yields Nothing if the converted
        ' curve is not an Arc.
        Return TryCast(Curve.CreateFromGeCurve(carc3d), Arc)
    End Function
    '----------------------------------------------------------------------------
    Public Sub AddARC(ByVal x1 As Integer, ByVal y1 As Integer, ByVal x2 As Integer, ByVal y2 As Integer, ByVal x3 As Integer, ByVal y3 As Integer, ByVal LayName As String, ByVal x0 As Integer, ByVal y0 As Integer)
        Try
            Dim adoc As Document = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
            Dim db As Database = adoc.Database
            Using tr As Autodesk.AutoCAD.DatabaseServices.Transaction = db.TransactionManager.StartTransaction()
                Dim bt As BlockTable = CType(tr.GetObject(db.BlockTableId, OpenMode.ForRead), BlockTable)
                Dim btr As BlockTableRecord = CType(tr.GetObject(bt(BlockTableRecord.ModelSpace), OpenMode.ForWrite), BlockTableRecord)

                Dim acArc As Arc
                ' If NewArc returns Nothing, the next line throws. The Catch then shows "Err Arc"
                ' and nothing is committed.
                acArc = NewArc(New Point3d(x1 + x0, y1 + y0, 0), New Point3d(x2 + x0, y2 + y0, 0), New Point3d(x3 + x0, y3 + y0, 0))

                ' Defaults are applied first, so the layer assignment below overrides the default
                ' layer.
                acArc.SetDatabaseDefaults()
                acArc.Layer = LayName
                btr.AppendEntity(acArc)
                tr.AddNewlyCreatedDBObject(acArc, True)
                tr.Commit()
            End Using
        Catch ex As Exception
            MsgBox("Err Arc", MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, "Thông báo!")
        End Try
    End Sub
    '----------------------------------------------------------------------------
    Public Sub AddPL2(ByVal x1 As Double, ByVal y1 As Double, ByVal x2 As Double, ByVal y2 As Double, ByVal lays As String, ByVal daypoly As Double, ByVal x0 As Double, ByVal y0 As Double)
        Try
            Dim doc As Document = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
            Dim db As Database = doc.Database
            Using myT As Transaction = db.TransactionManager.StartTransaction
                Dim bt As BlockTable = myT.GetObject(db.BlockTableId, OpenMode.ForRead)
                Dim btr As BlockTableRecord = myT.GetObject(bt.Item(BlockTableRecord.ModelSpace), OpenMode.ForWrite)
                Dim acPoly As Polyline = New Polyline()
                acPoly.SetDatabaseDefaults()
                acPoly.AddVertexAt(0, New Autodesk.AutoCAD.Geometry.Point2d(x1 + x0, y1 + y0), 0, 0, 0)
                acPoly.AddVertexAt(1, New Autodesk.AutoCAD.Geometry.Point2d(x2 + x0, y2 + y0), 0, 0, 0)
                ' Only vertex 1 gets the width. With the polyline closed, that width applies to
                ' the closing segment from vertex 1 back to vertex 0, while segment 0 to 1 keeps
                ' width 0.
                acPoly.SetStartWidthAt(1, daypoly)
                acPoly.SetEndWidthAt(1, daypoly)
                acPoly.Layer = lays
                ' Color index 1 is red in the AutoCAD Color Index, overriding the color from
                ' SetDatabaseDefaults.
                acPoly.ColorIndex = 1
                acPoly.Closed = True
                btr.AppendEntity(acPoly)
                myT.AddNewlyCreatedDBObject(acPoly, True)
                myT.Commit()
            End Using
        Catch ex As Exception
            MsgBox("Err Pline", MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, "Thông báo!")
        End Try
    End Sub
    '----------------------------------------------------------------------------
    Public Sub AddPL22(ByVal x1 As Integer, ByVal y1 As Integer, ByVal x2 As Integer, ByVal y2 As Integer, ByVal lays As String, ByVal daypoly As Integer, ByVal x0 As Integer, ByVal y0 As Integer)
        Try
            Dim doc As Document = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
            Dim db As Database = doc.Database
            Using myT As Transaction = db.TransactionManager.StartTransaction
                Dim bt As BlockTable = myT.GetObject(db.BlockTableId, OpenMode.ForRead)
                Dim btr As BlockTableRecord = myT.GetObject(bt.Item(BlockTableRecord.ModelSpace), OpenMode.ForWrite)
                Dim acPoly As Polyline = New Polyline()
                acPoly.SetDatabaseDefaults()
                acPoly.AddVertexAt(0, New Autodesk.AutoCAD.Geometry.Point2d(x1 + x0, y1 + y0), 0, 0, 0)
                acPoly.AddVertexAt(1, New Autodesk.AutoCAD.Geometry.Point2d(x2 + x0, y2 + y0), 0, 0, 0)
                acPoly.SetStartWidthAt(1, daypoly)
                acPoly.SetEndWidthAt(1, daypoly)
                acPoly.Layer = lays
                acPoly.Closed = True
                btr.AppendEntity(acPoly)
                myT.AddNewlyCreatedDBObject(acPoly, True)
                myT.Commit()
            End Using
        Catch ex As Exception
            MsgBox("Err Pline", MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, "Thông báo!")
        End Try
    End Sub
    '----------------------------------------------------------------------------
    Public Sub HacthHCN(ByVal x1 As Double, ByVal y1 As Double, ByVal x3 As Double, ByVal y3 As Double, ByVal LayerPoly As String, ByVal LayerHacth As String, ByVal TenVatLieuHacth As String, ByVal XoaPoly As Boolean, ByVal scale_hacth As Decimal, ByVal x0 As Double, ByVal y0 As Double)
        Try
            Dim doc As Document = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
            Dim db As Database = doc.Database
            Using myT As Transaction = db.TransactionManager.StartTransaction
                Dim bt As BlockTable = myT.GetObject(db.BlockTableId, OpenMode.ForRead)
                Dim btr As BlockTableRecord = myT.GetObject(bt.Item(BlockTableRecord.ModelSpace), OpenMode.ForWrite)
                Dim acPoly As Polyline = New Polyline()
                acPoly.SetDatabaseDefaults()
                ' Corners run (x1,y1), (x1,y3), (x3,y3), (x3,y1). For x1=0, y1=0, x3=100, y3=50
                ' with zero offsets, that is (0,0), (0,50), (100,50), (100,0).
                acPoly.AddVertexAt(0, New Autodesk.AutoCAD.Geometry.Point2d(x1 + x0, y1 + y0), 0, 0, 0)
                acPoly.AddVertexAt(1, New Autodesk.AutoCAD.Geometry.Point2d(x1 + x0, y3 + y0), 0, 0, 0)
                acPoly.AddVertexAt(2, New Autodesk.AutoCAD.Geometry.Point2d(x3 + x0, y3 + y0), 0, 0, 0)
                acPoly.AddVertexAt(3, New Autodesk.AutoCAD.Geometry.Point2d(x3 + x0, y1 + y0), 0, 0, 0)
                ' AddVertexAt already set zero widths, so every edge of the boundary stays thin.
                acPoly.SetStartWidthAt(3, 0)
                acPoly.SetEndWidthAt(3, 0)
                acPoly.Layer = LayerPoly
                acPoly.Closed = True
                btr.AppendEntity(acPoly)
                myT.AddNewlyCreatedDBObject(acPoly, True)
                ' The boundary must already be in the database for its ObjectId to be valid as a
                ' hatch loop.
                Dim oids As New ObjectIdCollection() : oids.Add(acPoly.ObjectId)
                ' The hatch is made database-resident before it is configured, because an
                ' associative loop links it to another database object.
                Dim hObj As Hatch = New Hatch : btr.AppendEntity(hObj) : myT.AddNewlyCreatedDBObject(hObj, True)
                hObj.SetDatabaseDefaults()
                hObj.SetHatchPattern(HatchPatternType.PreDefined, TenVatLieuHacth)
                ' The Decimal scale is converted to Double on assignment.
                hObj.PatternScale = scale_hacth
                ' Re-applies the current pattern so the new PatternScale is used when the pattern
                ' lines are generated.
                hObj.SetHatchPattern(hObj.PatternType, hObj.PatternName)
                hObj.Associative = True
                ' The rectangle becomes the single outer loop. Associative is set beforehand so
                ' the hatch is tied to the boundary object.
                hObj.AppendLoop(HatchLoopTypes.Outermost, oids)
                ' Computes the fill lines from the loop. Pattern, scale and loop must already be
                ' set at this point.
                hObj.EvaluateHatch(True)
                hObj.Layer = LayerHacth
                doc.Editor.Regen()
                ' Erase(True) removes the boundary, leaving only the evaluated hatch. Erase(False)
                ' leaves the still-unerased boundary in place.
                acPoly.Erase(XoaPoly)
                myT.Commit()
            End Using
        Catch ex As Exception
            MsgBox("Err Hatch", MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, "Thông báo!")
        End Try
    End Sub
    '----------------------------------------------------------------------------
    Public Sub HacthCuTram(ByVal x1 As Double, ByVal y1 As Double, ByVal x3 As Double, ByVal y3 As Double,
                           ByVal LayerPoly As String, ByVal LayerHacth As String, ByVal TenVatLieuHacth As String,
                           ByVal XoaPoly As Boolean, ByVal scale_hacth As Decimal, ByVal x0 As Double, ByVal y0 As Double)
        Try
            Dim doc As Document = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
            Dim db As Database = doc.Database
            Using myT As Transaction = db.TransactionManager.StartTransaction
                Dim bt As BlockTable = myT.GetObject(db.BlockTableId, OpenMode.ForRead)
                Dim btr As BlockTableRecord = myT.GetObject(bt.Item(BlockTableRecord.ModelSpace), OpenMode.ForWrite)
                Dim acPoly As Polyline = New Polyline()
                acPoly.SetDatabaseDefaults()
                acPoly.AddVertexAt(0, New Autodesk.AutoCAD.Geometry.Point2d(x1 + x0, y1 + y0), 0, 0, 0)
                acPoly.AddVertexAt(1, New Autodesk.AutoCAD.Geometry.Point2d(x1 + x0, y3 + y0), 0, 0, 0)
                acPoly.AddVertexAt(2, New Autodesk.AutoCAD.Geometry.Point2d(x3 + x0, y3 + y0), 0, 0, 0)
                acPoly.AddVertexAt(3, New Autodesk.AutoCAD.Geometry.Point2d(x3 + x0, y1 + y0), 0, 0, 0)
                acPoly.SetStartWidthAt(3, 0)
                acPoly.SetEndWidthAt(3, 0)
                acPoly.Layer = LayerPoly
                acPoly.Closed = True
                btr.AppendEntity(acPoly)
                myT.AddNewlyCreatedDBObject(acPoly, True)
                Dim oids As New ObjectIdCollection() : oids.Add(acPoly.ObjectId)
                Dim hObj As Hatch = New Hatch : btr.AppendEntity(hObj) : myT.AddNewlyCreatedDBObject(hObj, True)
                hObj.SetDatabaseDefaults()
                hObj.SetHatchPattern(HatchPatternType.PreDefined, TenVatLieuHacth)
                hObj.PatternScale = scale_hacth
                hObj.SetHatchPattern(hObj.PatternType, hObj.PatternName)
                hObj.Associative = True
                hObj.AppendLoop(HatchLoopTypes.Outermost, oids)
                hObj.EvaluateHatch(True)
                hObj.Layer = LayerHacth
                doc.Editor.Regen()
                acPoly.Erase(XoaPoly)
                ' This runs before Commit. If NetCatX throws, the Catch skips the commit,
                ' and the hatch and boundary are discarded too.
                Call NetCatX(x1, y1, x3, y1, LA_KHAC, 10, x0, y0)
                myT.Commit()
            End Using
        Catch ex As Exception
            MsgBox("Err Hatch", MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, "Thông báo!")
        End Try
    End Sub
    '----------------------------------------------------------------------------
    Public Sub Hacth4(ByVal x1 As Integer, ByVal y1 As Integer, ByVal x2 As Integer, ByVal y2 As Integer, ByVal x3 As Integer, ByVal y3 As Integer, ByVal x4 As Integer, ByVal y4 As Integer, ByVal LayerPoly As String, ByVal LayerHacth As String, ByVal TenVatLieuHacth As String, ByVal XoaPoly As Boolean, ByVal x0 As Integer, ByVal y0 As Integer)
        Try
            Dim doc As Document = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
            Dim db As Database = doc.Database
            Using myT As Transaction = db.TransactionManager.StartTransaction
                Dim bt As BlockTable = myT.GetObject(db.BlockTableId, OpenMode.ForRead)
                Dim btr As BlockTableRecord = myT.GetObject(bt.Item(BlockTableRecord.ModelSpace), OpenMode.ForWrite)
                Dim acPoly As Polyline = New Polyline()
                acPoly.SetDatabaseDefaults()
                acPoly.AddVertexAt(0, New Autodesk.AutoCAD.Geometry.Point2d(x1 + x0, y1 + y0), 0, 0, 0)
                acPoly.AddVertexAt(1, New Autodesk.AutoCAD.Geometry.Point2d(x2 + x0, y2 + y0), 0, 0, 0)
                acPoly.AddVertexAt(2, New Autodesk.AutoCAD.Geometry.Point2d(x3 + x0, y3 + y0), 0, 0, 0)
                acPoly.AddVertexAt(3, New Autodesk.AutoCAD.Geometry.Point2d(x4 + x0, y4 + y0), 0, 0, 0)
                acPoly.SetStartWidthAt(3, 0)
                acPoly.SetEndWidthAt(3, 0)
                acPoly.Layer = LayerPoly
                acPoly.Closed = True
                btr.AppendEntity(acPoly)
                myT.AddNewlyCreatedDBObject(acPoly, True)
                Dim oids As New ObjectIdCollection() : oids.Add(acPoly.ObjectId)
                Dim hObj As Hatch = New Hatch : btr.AppendEntity(hObj) : myT.AddNewlyCreatedDBObject(hObj, True)
                hObj.SetDatabaseDefaults()
                hObj.SetHatchPattern(HatchPatternType.PreDefined, TenVatLieuHacth)
                ' Re-applies the same pattern even though no scale is changed before this call.
                hObj.SetHatchPattern(hObj.PatternType, hObj.PatternName)
                hObj.Associative = True
                hObj.AppendLoop(HatchLoopTypes.Outermost, oids)
                hObj.EvaluateHatch(True)
                hObj.Layer = LayerHacth
                doc.Editor.Regen()
                ' XoaPoly decides whether the outline survives alongside the hatch.
                acPoly.Erase(XoaPoly)
                myT.Commit()
            End Using
        Catch ex As Exception
            MsgBox("Err Hatch", MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, "Thông báo!")
        End Try
    End Sub
    '----------------------------------------------------------------------------
    Public Sub Ve_hinh_chu_nhat(ByVal x1 As Integer, ByVal y1 As Integer, ByVal x3 As Integer, ByVal y3 As Integer, ByVal LayerPoly As String, ByVal x0 As Integer, ByVal y0 As Integer)
        Try
            Dim doc As Document = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
            Dim db As Database = doc.Database
            Using myT As Transaction = db.TransactionManager.StartTransaction
                Dim bt As BlockTable = myT.GetObject(db.BlockTableId, OpenMode.ForRead)
                Dim btr As BlockTableRecord = myT.GetObject(bt.Item(BlockTableRecord.ModelSpace), OpenMode.ForWrite)
                Dim acPoly As Polyline = New Polyline()
                acPoly.SetDatabaseDefaults()
                acPoly.AddVertexAt(0, New Autodesk.AutoCAD.Geometry.Point2d(x1 + x0, y1 + y0), 0, 0, 0)
                acPoly.AddVertexAt(1, New Autodesk.AutoCAD.Geometry.Point2d(x1 + x0, y3 + y0), 0, 0, 0)
                acPoly.AddVertexAt(2, New Autodesk.AutoCAD.Geometry.Point2d(x3 + x0, y3 + y0), 0, 0, 0)
                acPoly.AddVertexAt(3, New Autodesk.AutoCAD.Geometry.Point2d(x3 + x0, y1 + y0), 0, 0, 0)
                ' The vertices already have zero width, so this only restates zero for the last
                ' vertex.
                acPoly.SetStartWidthAt(3, 0)
                acPoly.SetEndWidthAt(3, 0)
                acPoly.Layer = LayerPoly
                acPoly.Closed = True
                btr.AppendEntity(acPoly)
                myT.AddNewlyCreatedDBObject(acPoly, True)
                doc.Editor.Regen()
                myT.Commit()
            End Using
        Catch ex As Exception
            MsgBox("Err Pline", MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, "Thông báo!")
        End Try
    End Sub
    '-------------------------------
End Module

Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports Application = Autodesk.AutoCAD.ApplicationServices.Core.Application

Partial Public Class frm_MongBang
    ''' <summary>
    ''' The footing values frm_MongBang reads (its own h1, h2 serve as H1, H2); each form holds its own.
    ''' </summary>
    Public TenCauKien As String ' String of name
    Public SoLuong As Int32
    ''' <summary>
    ''' These values are shared state on the form. The drawing methods below receive every
    ''' coordinate, layer and size as parameters and read none of these fields, so setting them has
    ''' no effect on what those methods draw.
    ''' </summary>
    Public Lm, Bm, B1, HD, BD, CDM As Decimal

    Public Fi_1, A_1, Fi_2, A_2, SL_3_1, Fi_3_1, SL_3_2, Fi_3_2, SL_4_1, Fi_4_1, SL_4_2, Fi_4_2, Fi_5, A_5, SL_6, Fi_6, Fi_7, A_7 As Decimal

    ''' <summary>
    ''' Sets the current view so the rectangle from (x1, y1) to (x2, y2) fills the screen. The
    ''' center is the midpoint, and height and width are the coordinate differences. For (0, 0) to
    ''' (2000, 1000), the center is (1000, 500), the width is 2000 and the height is 1000. Pass the
    ''' lower-left corner first so both differences come out positive. The Decimal arguments widen
    ''' to Double when the Point2d values are built.
    ''' </summary>
    Public Sub Zoom(ByVal x1 As Decimal, ByVal y1 As Decimal, ByVal x2 As Decimal, ByVal y2 As Decimal)
        Dim adoc As Document = Application.DocumentManager.MdiActiveDocument
        Dim ed As Editor = adoc.Editor
        Dim P1 As New Point2d(x1, y1)
        Dim P2 As New Point2d(x2, y2)

        Dim view As New ViewTableRecord()
        ' P2 - P1 is a Vector2d; adding half of it to P1 yields the midpoint as a Point2d.
        view.CenterPoint = P1 + (P2 - P1) / 2
        view.Height = P2.Y - P1.Y
        view.Width = P2.X - P1.X
        ' Nothing here is caught, so a failure in SetCurrentView reaches the caller.
        ed.SetCurrentView(view)
    End Sub
    ''' <summary>
    ''' Adds an open six-vertex polyline on layer lays, with vertices in argument order and no
    ''' origin offset. Under On Error Resume Next, any failing statement (for example, assigning a
    ''' layer name the drawing lacks) is skipped and the remaining steps still run. The entity can
    ''' therefore be committed with default properties, and no error is reported.
    ''' </summary>
    Sub AddPolyline6(ByVal x1 As Integer, ByVal y1 As Integer, ByVal x2 As Integer, ByVal y2 As Integer, ByVal x3 As Integer, ByVal y3 As Integer, ByVal x4 As Integer, ByVal y4 As Integer, ByVal x5 As Integer, ByVal y5 As Integer, ByVal x6 As Integer, ByVal y6 As Integer, ByVal lays As String, ByVal daypoly As Integer)
        ' tao poly 
        On Error Resume Next
        Dim adoc As Document = Application.DocumentManager.MdiActiveDocument
        Dim db As Database = adoc.Database
        Using tr As Transaction = db.TransactionManager.StartTransaction()
            Dim bt As BlockTable = tr.GetObject(db.BlockTableId, OpenMode.ForRead)
            Dim btr As BlockTableRecord = tr.GetObject(bt(BlockTableRecord.ModelSpace), OpenMode.ForWrite)
            Dim pl As New Polyline
            pl.SetDatabaseDefaults()
            pl.AddVertexAt(0, New Point2d(x1, y1), 0, 0, 0)
            pl.AddVertexAt(1, New Point2d(x2, y2), 0, 0, 0)
            pl.AddVertexAt(2, New Point2d(x3, y3), 0, 0, 0)
            pl.AddVertexAt(3, New Point2d(x4, y4), 0, 0, 0)
            pl.AddVertexAt(4, New Point2d(x5, y5), 0, 0, 0)
            pl.AddVertexAt(5, New Point2d(x6, y6), 0, 0, 0)
            ' Only vertex index 5 receives the width daypoly. Vertices 0 to 4 keep the zero widths
            ' passed to AddVertexAt.
            pl.SetStartWidthAt(5, daypoly)
            pl.SetEndWidthAt(5, daypoly)
            pl.Layer = lays
            btr.AppendEntity(pl)
            ' The entity is appended to model space first and then registered with the
            ' transaction. Commit makes both steps permanent, while disposing the transaction
            ' without Commit undoes them and adds nothing.
            tr.AddNewlyCreatedDBObject(pl, True)
            tr.Commit()
        End Using
    End Sub


    ''' <summary>
    ''' Fills a four-point closed outline with the predefined AR-CONC pattern at scale 10 and keeps
    ''' only the fill. The outline polyline is built on LA.KHAC, used as the hatch boundary and then
    ''' erased, leaving the hatch on LA.DIM. Coordinates are absolute, with no origin offset.
    ''' </summary>
    Public Sub HacthPL4(ByVal x1 As Integer, ByVal y1 As Integer, ByVal x2 As Integer, ByVal y2 As Integer, ByVal x3 As Integer, ByVal y3 As Integer, ByVal x4 As Integer, ByVal y4 As Integer)


        ' tao poly 
        On Error Resume Next
        Dim adoc As Document = Application.DocumentManager.MdiActiveDocument
        Dim db As Database = adoc.Database
        Using tr As Transaction = db.TransactionManager.StartTransaction()
            Dim bt As BlockTable = tr.GetObject(db.BlockTableId, OpenMode.ForRead)
            Dim btr As BlockTableRecord = tr.GetObject(bt(BlockTableRecord.ModelSpace), OpenMode.ForWrite)
            Dim pl As New Polyline
            pl.SetDatabaseDefaults()
            pl.AddVertexAt(0, New Point2d(x1, y1), 0, 0, 0)
            pl.AddVertexAt(1, New Point2d(x2, y2), 0, 0, 0)
            pl.AddVertexAt(2, New Point2d(x3, y3), 0, 0, 0)
            pl.AddVertexAt(3, New Point2d(x4, y4), 0, 0, 0)
            pl.SetStartWidthAt(3, 0)
            pl.SetEndWidthAt(3, 0)
            pl.Layer = "LA.KHAC"
            ' Closing the polyline adds the segment from vertex 3 back to vertex 0, so the outline
            ' forms a complete loop that can serve as a hatch boundary.
            pl.Closed = True
            btr.AppendEntity(pl)
            tr.AddNewlyCreatedDBObject(pl, True)

            'tao Hatch

            Dim Perim As ObjectIdCollection = New ObjectIdCollection()
            ' The boundary is passed by ObjectId, so the polyline has to be appended and
            ' registered before this point to have a valid id.
            Perim.Add(pl.ObjectId)
            Dim myHT As Hatch = New Hatch()
            ' The hatch is placed in model space before its pattern, associativity and loop are
            ' set, which is the order the API expects for an associative hatch.
            btr.AppendEntity(myHT)
            tr.AddNewlyCreatedDBObject(myHT, True)
            myHT.SetDatabaseDefaults()
            myHT.SetHatchPattern(HatchPatternType.PreDefined, "AR-CONC") : myHT.PatternScale = 10
            ' Setting the pattern again after PatternScale makes the new scale take effect.
            ' Without this second call, the fill keeps the scale it had when the pattern was first
            ' applied.
            myHT.SetHatchPattern(myHT.PatternType, myHT.PatternName)

            myHT.Associative = True
            ' The Outermost loop type makes the polyline the single outer boundary, and
            ' EvaluateHatch then computes the fill geometry from it.
            myHT.AppendLoop(HatchLoopTypes.Outermost, Perim)
            myHT.EvaluateHatch(True)
            myHT.Layer = "LA.DIM"
            adoc.Editor.Regen()

            ' Erasing the boundary after EvaluateHatch leaves the computed fill in place, so the
            ' drawing ends up with only the AR-CONC hatch and no outline.
            pl.Erase(True)

            tr.Commit()
        End Using

    End Sub
    ''' <summary>
    ''' Adds an open four-vertex polyline on layer lays at absolute coordinates. Only vertex index 3
    ''' gets the width daypoly; the others keep zero. Failing statements are skipped silently under
    ''' On Error Resume Next.
    ''' </summary>
    Public Sub Polyline4_BT(ByVal x1 As Integer, ByVal y1 As Integer, ByVal x2 As Integer, ByVal y2 As Integer, ByVal x3 As Integer, ByVal y3 As Integer, ByVal x4 As Integer, ByVal y4 As Integer, ByVal lays As String, ByVal daypoly As Integer)


        ' tao poly 
        On Error Resume Next
        Dim adoc As Document = Application.DocumentManager.MdiActiveDocument
        Dim db As Database = adoc.Database
        Using tr As Transaction = db.TransactionManager.StartTransaction()
            Dim bt As BlockTable = tr.GetObject(db.BlockTableId, OpenMode.ForRead)
            Dim btr As BlockTableRecord = tr.GetObject(bt(BlockTableRecord.ModelSpace), OpenMode.ForWrite)
            Dim pl As New Polyline
            pl.SetDatabaseDefaults()
            pl.AddVertexAt(0, New Point2d(x1, y1), 0, 0, 0)
            pl.AddVertexAt(1, New Point2d(x2, y2), 0, 0, 0)
            pl.AddVertexAt(2, New Point2d(x3, y3), 0, 0, 0)
            pl.AddVertexAt(3, New Point2d(x4, y4), 0, 0, 0)
            pl.SetStartWidthAt(3, daypoly)
            pl.SetEndWidthAt(3, daypoly)
            pl.Layer = lays
            btr.AppendEntity(pl)
            tr.AddNewlyCreatedDBObject(pl, True)
            tr.Commit()
        End Using

    End Sub
    ''' <summary>
    ''' Builds the same open four-vertex polyline, but every point is shifted by (X0, Y0) and all
    ''' four vertices get the width daypoly. For example, x1 = 0, y1 = 0, X0 = 1000 and Y0 = 500
    ''' place vertex 0 at (1000, 500), so one local shape can be placed at any origin.
    ''' </summary>
    Public Sub Polyline4_BT1(ByVal x1 As Integer, ByVal y1 As Integer, ByVal x2 As Integer, ByVal y2 As Integer, ByVal x3 As Integer, ByVal y3 As Integer, ByVal x4 As Integer, ByVal y4 As Integer, ByVal lays As String, ByVal daypoly As Integer, ByVal X0 As Integer, ByVal Y0 As Integer)


        ' tao poly 
        On Error Resume Next
        Dim adoc As Document = Application.DocumentManager.MdiActiveDocument
        Dim db As Database = adoc.Database
        Using tr As Transaction = db.TransactionManager.StartTransaction()
            Dim bt As BlockTable = tr.GetObject(db.BlockTableId, OpenMode.ForRead)
            Dim btr As BlockTableRecord = tr.GetObject(bt(BlockTableRecord.ModelSpace), OpenMode.ForWrite)
            Dim pl As New Polyline
            pl.SetDatabaseDefaults()
            pl.AddVertexAt(0, New Point2d(x1 + X0, y1 + Y0), 0, 0, 0)
            pl.AddVertexAt(1, New Point2d(x2 + X0, y2 + Y0), 0, 0, 0)
            pl.AddVertexAt(2, New Point2d(x3 + X0, y3 + Y0), 0, 0, 0)
            pl.AddVertexAt(3, New Point2d(x4 + X0, y4 + Y0), 0, 0, 0)
            ' Setting both start and end width at each index from 0 to 3 gives every segment the
            ' constant width daypoly.
            For i As Int32 = 0 To 3
                pl.SetStartWidthAt(i, daypoly)
                pl.SetEndWidthAt(i, daypoly)
            Next
            pl.Layer = lays
            btr.AppendEntity(pl)
            tr.AddNewlyCreatedDBObject(pl, True)
            tr.Commit()
        End Using

    End Sub

    ''' <summary>
    ''' Draws the same shape as Polyline4_BT1, but under a document lock and with exception
    ''' handling. Any error leaves the transaction uncommitted, so no partial polyline is added. The
    ''' message is written through EDs with the prefix Addpolyline.
    ''' </summary>
    Public Sub Ve_PL_bon_diem(ByVal x1 As Integer, ByVal y1 As Integer, ByVal x2 As Integer, ByVal y2 As Integer, ByVal x3 As Integer, ByVal y3 As Integer, ByVal x4 As Integer, ByVal y4 As Integer, ByVal lays As String, ByVal daypoly As Integer, ByVal x0 As Integer, ByVal y0 As Integer)
        Try
            ' The lock covers the whole transaction and is released only after the transaction is
            ' disposed. A database change made outside a command context needs such a lock.
            Using Curs.Document.LockDocument
                ' tao poly 
                Dim adoc As Document = Application.DocumentManager.MdiActiveDocument
                Dim db As Database = adoc.Database
                Using tr As Transaction = db.TransactionManager.StartTransaction()
                    Dim bt As BlockTable = tr.GetObject(db.BlockTableId, OpenMode.ForRead)
                    Dim btr As BlockTableRecord = tr.GetObject(bt(BlockTableRecord.ModelSpace), OpenMode.ForWrite)
                    Dim pl As New Polyline
                    pl.SetDatabaseDefaults()
                    pl.AddVertexAt(0, New Point2d(x1 + x0, y1 + y0), 0, 0, 0)
                    pl.AddVertexAt(1, New Point2d(x2 + x0, y2 + y0), 0, 0, 0)
                    pl.AddVertexAt(2, New Point2d(x3 + x0, y3 + y0), 0, 0, 0)
                    pl.AddVertexAt(3, New Point2d(x4 + x0, y4 + y0), 0, 0, 0)
                    For i As Int32 = 0 To 3
                        pl.SetStartWidthAt(i, daypoly)
                        pl.SetEndWidthAt(i, daypoly)
                    Next
                    pl.Layer = lays
                    btr.AppendEntity(pl)
                    tr.AddNewlyCreatedDBObject(pl, True)
                    tr.Commit()
                End Using
            End Using
        Catch ex As Exception
            EDs.WriteLine("Addpolyline: " & ex.Message, "")
        End Try

    End Sub
    ''' <summary>
    ''' Builds a closed, axis-aligned rectangle from the opposite corners (x1, y1) and (x3, y3),
    ''' visiting (x1,y1), (x1,y3), (x3,y3), (x3,y1) in that order, all shifted by (x0, y0). For
    ''' example, corners (0,0) and (400,300) with origin (1000,500) give (1000,500), (1000,800),
    ''' (1400,800) and (1400,500). There is no error handling and no lock, so an exception reaches
    ''' the caller and the disposed transaction adds nothing.
    ''' </summary>
    Sub hinh_vuong(ByVal x1 As Integer, ByVal y1 As Integer, ByVal x3 As Integer, ByVal y3 As Integer, ByVal lays As String, ByVal daypoly As Integer, ByVal x0 As Integer, ByVal y0 As Integer)
        ' tao poly 
        Dim adoc As Document = Application.DocumentManager.MdiActiveDocument
        Dim db As Database = adoc.Database
        Using tr As Transaction = db.TransactionManager.StartTransaction()
            Dim bt As BlockTable = tr.GetObject(db.BlockTableId, OpenMode.ForRead)
            Dim btr As BlockTableRecord = tr.GetObject(bt(BlockTableRecord.ModelSpace), OpenMode.ForWrite)
            Dim pl As New Polyline
            pl.SetDatabaseDefaults()
            pl.AddVertexAt(0, New Point2d(x1 + x0, y1 + y0), 0, 0, 0)
            pl.AddVertexAt(1, New Point2d(x1 + x0, y3 + y0), 0, 0, 0)
            pl.AddVertexAt(2, New Point2d(x3 + x0, y3 + y0), 0, 0, 0)
            pl.AddVertexAt(3, New Point2d(x3 + x0, y1 + y0), 0, 0, 0)
            For i As Int32 = 0 To 3
                pl.SetStartWidthAt(i, daypoly)
                pl.SetEndWidthAt(i, daypoly)
            Next
            pl.Layer = lays
            ' Closed adds the fourth side back to the first corner, which is why four vertices are
            ' enough.
            pl.Closed = True
            btr.AppendEntity(pl)
            tr.AddNewlyCreatedDBObject(pl, True)
            tr.Commit()
        End Using

    End Sub

    ''' <summary>
    ''' Adds single-line text at (x1, y1) with the S.STEXT text style, applied through
    ''' Ve_Cot.mdl2.SET_TEXT_STYLE. If that style is missing from the text style table, the indexer
    ''' throws and the Catch writes the message through EDs. No text is added because the
    ''' transaction is never committed.
    ''' </summary>
    Public Sub Addtext(ByVal x1 As Integer, ByVal y1 As Integer, ByVal Height As Integer, ByVal NameText As String, ByVal LayerStyle As String, ByVal WidthF As Double)
        Try
            Dim adoc As Document = Application.DocumentManager.MdiActiveDocument
            Dim db As Database = adoc.Database
            Using Curs.Document.LockDocument
                Using tr As Transaction = db.TransactionManager.StartTransaction()
                    Dim bt As BlockTable = tr.GetObject(db.BlockTableId, OpenMode.ForRead)
                    Dim btr As BlockTableRecord = tr.GetObject(bt(BlockTableRecord.ModelSpace), OpenMode.ForWrite)
                    Dim acTextstyletbl As TextStyleTable
                    acTextstyletbl = tr.GetObject(db.TextStyleTableId, OpenMode.ForRead)
                    Dim acText As New DBText
                    acText.SetDatabaseDefaults()
                    ' With the default left justification, Position is the left end of the text
                    ' baseline.
                    acText.Position = New Point3d(x1, y1, 0)
                    Ve_Cot.mdl2.SET_TEXT_STYLE(acText, acTextstyletbl("S.STEXT"))
                    acText.Height = Height
                    acText.TextString = NameText
                    acText.Layer = LayerStyle
                    ' WidthFactor scales each character's width: 1 keeps the style's proportions,
                    ' and 0.8 narrows every character to 80 percent.
                    acText.WidthFactor = WidthF
                    btr.AppendEntity(acText)
                    tr.AddNewlyCreatedDBObject(acText, True)
                    tr.Commit()
                End Using
            End Using
        Catch ex As Exception
            EDs.WriteLine("Addtext: " & ex.Message, "")
        End Try

    End Sub
    ''' <summary>
    ''' Works like Addtext, but the insertion point is (x1 + X0, y1 + y0), and the lock is taken
    ''' before the active document is read. Errors are reported with the same Addtext prefix.
    ''' </summary>
    Public Sub ADD__TEXT(ByVal x1 As Integer, ByVal y1 As Integer, ByVal Height As Integer, ByVal NameText As String, ByVal LayerStyle As String, ByVal WidthF As Double, ByVal X0 As Integer, ByVal y0 As Integer)
        Try
            Using Curs.Document.LockDocument
                Dim adoc As Document = Application.DocumentManager.MdiActiveDocument
                Dim db As Database = adoc.Database
                Using tr As Transaction = db.TransactionManager.StartTransaction()
                    Dim bt As BlockTable = tr.GetObject(db.BlockTableId, OpenMode.ForRead)
                    Dim btr As BlockTableRecord = tr.GetObject(bt(BlockTableRecord.ModelSpace), OpenMode.ForWrite)
                    Dim acTextstyletbl As TextStyleTable
                    acTextstyletbl = tr.GetObject(db.TextStyleTableId, OpenMode.ForRead)
                    Dim acText As New DBText
                    acText.SetDatabaseDefaults()
                    acText.Position = New Point3d(x1 + X0, y1 + y0, 0)
                    Ve_Cot.mdl2.SET_TEXT_STYLE(acText, acTextstyletbl("S.STEXT"))
                    acText.Height = Height
                    acText.TextString = NameText
                    acText.Layer = LayerStyle
                    acText.WidthFactor = WidthF
                    btr.AppendEntity(acText)
                    tr.AddNewlyCreatedDBObject(acText, True)
                    tr.Commit()
                End Using
            End Using
        Catch ex As Exception
            EDs.WriteLine("Addtext: " & ex.Message, "")
        End Try

    End Sub

    ''' <summary>
    ''' Adds a leader that runs through three points in order, starting at (x1, y1) and ending at
    ''' (x3, y3), with no annotation attached. On Error Resume Next hides any failure, such as an
    ''' unknown layer name, and the leader may still be committed.
    ''' </summary>
    Public Sub AddLeader3(ByVal x1 As Integer, ByVal y1 As Integer, ByVal x2 As Integer, ByVal y2 As Integer, ByVal x3 As Integer, ByVal y3 As Integer, ByVal LayerStyle As String)
        ' tao đường dẫn 2 đoạn của thang lan
        On Error Resume Next
        Dim adoc As Document = Application.DocumentManager.MdiActiveDocument
        Dim db As Database = adoc.Database
        Using tr As Transaction = db.TransactionManager.StartTransaction()
            Dim bt As BlockTable = tr.GetObject(db.BlockTableId, OpenMode.ForRead)
            Dim btr As BlockTableRecord = tr.GetObject(bt(BlockTableRecord.ModelSpace), OpenMode.ForWrite)
            Dim oLeader As New Leader

            oLeader.SetDatabaseDefaults()

            oLeader.AppendVertex(New Point3d(x1, y1, 0))
            oLeader.AppendVertex(New Point3d(x2, y2, 0))
            oLeader.AppendVertex(New Point3d(x3, y3, 0))

            ' The arrowhead is drawn at the first appended vertex, so callers pass the pointed-at
            ' location as x1, y1.
            oLeader.HasArrowHead = True

            oLeader.Layer = LayerStyle
            btr.AppendEntity(oLeader)
            tr.AddNewlyCreatedDBObject(oLeader, True)

            'commit the transaction
            tr.Commit()
        End Using
    End Sub
    ''' <summary>
    ''' Adds one circle centered at (x1, y1) with an integer radius on layer LayerStyle, at absolute
    ''' coordinates. Failures are reported through EDs under the prefix AddCircle, and nothing is
    ''' committed.
    ''' </summary>
    Public Sub AddCircle(ByVal x1 As Integer, ByVal y1 As Integer, ByVal BanKinh As Integer, ByVal LayerStyle As String)
        Try
            Dim adoc As Document = Application.DocumentManager.MdiActiveDocument
            Dim db As Database = adoc.Database
            Using tr As Transaction = db.TransactionManager.StartTransaction()
                Dim bt As BlockTable = tr.GetObject(db.BlockTableId, OpenMode.ForRead)
                Dim btr As BlockTableRecord = tr.GetObject(bt(BlockTableRecord.ModelSpace), OpenMode.ForWrite)
                Dim cc As New Circle
                cc.SetDatabaseDefaults()
                Dim my_center As New Point3d(x1, y1, 0)
                cc.Center = my_center
                ' The API rejects a radius of zero or less. The Catch then writes the message and
                ' no circle is added.
                cc.Radius = BanKinh
                cc.Layer = LayerStyle
                btr.AppendEntity(cc)
                tr.AddNewlyCreatedDBObject(cc, True)
                tr.Commit()
            End Using
        Catch ex As Exception
            EDs.WriteLine("AddCircle: " & ex.Message, "")
        End Try

    End Sub
    ''' <summary>
    ''' Works like AddCircle, but the center is (x1 + x0, y1 + y0); for example, x1 = 150, x0 =
    ''' 1000, y1 = 0 and y0 = 500 give center (1150, 500). The parameter order places the origin
    ''' before the radius, unlike the polyline and text methods, which take the origin last. There
    ''' is no document lock here.
    ''' </summary>
    Public Sub Duong_Tron(ByVal x1 As Integer, ByVal y1 As Integer, ByVal x0 As Integer, ByVal y0 As Integer, ByVal BanKinh As Integer, ByVal LayerStyle As String)
        Try
            Dim adoc As Document = Application.DocumentManager.MdiActiveDocument
            Dim db As Database = adoc.Database
            Using tr As Transaction = db.TransactionManager.StartTransaction()
                Dim bt As BlockTable = tr.GetObject(db.BlockTableId, OpenMode.ForRead)
                Dim btr As BlockTableRecord = tr.GetObject(bt(BlockTableRecord.ModelSpace), OpenMode.ForWrite)
                Dim cc As New Circle
                cc.SetDatabaseDefaults()
                Dim my_center As New Point3d(x1 + x0, y1 + y0, 0)
                cc.Center = my_center
                cc.Radius = BanKinh
                cc.Layer = LayerStyle
                btr.AppendEntity(cc)
                tr.AddNewlyCreatedDBObject(cc, True)
                tr.Commit()
            End Using
        Catch ex As Exception
            EDs.WriteLine("Duong_Tron: " & ex.Message, "")
        End Try

    End Sub
    ''' <summary>
    ''' Adds a closed eight-vertex polyline whose odd-index segments are arcs with bulge cong and
    ''' whose even-index segments stay straight. Bulge is the tangent of a quarter of the arc's
    ''' included angle. A cong of 1 gives a half circle, about 0.4142 gives a quarter circle, and 0
    ''' gives a straight segment. A negative value bends the arc the other way (clockwise).
    ''' </summary>
    Sub AddPolylinedai(ByVal x1 As Integer, ByVal y1 As Integer, ByVal x2 As Integer, ByVal y2 As Integer, ByVal x3 As Integer, ByVal y3 As Integer, ByVal x4 As Integer, ByVal y4 As Integer, ByVal x5 As Integer, ByVal y5 As Integer, ByVal x6 As Integer, ByVal y6 As Integer, ByVal x7 As Integer, ByVal y7 As Integer, ByVal x8 As Integer, ByVal y8 As Integer, ByVal lays As String, ByVal daypoly As Integer, ByVal cong As Double)
        ' tao poly 
        On Error Resume Next
        Dim adoc As Document = Application.DocumentManager.MdiActiveDocument
        Dim db As Database = adoc.Database
        Using tr As Transaction = db.TransactionManager.StartTransaction()
            Dim bt As BlockTable = tr.GetObject(db.BlockTableId, OpenMode.ForRead)
            Dim btr As BlockTableRecord = tr.GetObject(bt(BlockTableRecord.ModelSpace), OpenMode.ForWrite)
            Dim pl As New Polyline
            pl.SetDatabaseDefaults()
            pl.AddVertexAt(0, New Point2d(x1, y1), 0, 0, 0)
            pl.AddVertexAt(1, New Point2d(x2, y2), 0, 0, 0)
            pl.AddVertexAt(2, New Point2d(x3, y3), 0, 0, 0)
            pl.AddVertexAt(3, New Point2d(x4, y4), 0, 0, 0)
            pl.AddVertexAt(4, New Point2d(x5, y5), 0, 0, 0)
            pl.AddVertexAt(5, New Point2d(x6, y6), 0, 0, 0)
            pl.AddVertexAt(6, New Point2d(x7, y7), 0, 0, 0)
            pl.AddVertexAt(7, New Point2d(x8, y8), 0, 0, 0)
            pl.SetBulgeAt(1, cong)
            pl.SetBulgeAt(3, cong)
            pl.SetBulgeAt(5, cong)
            ' Vertex 7 starts the closing segment back to vertex 0, which exists only because
            ' Closed is set below. Its bulge turns that closing segment into the fourth arc.
            pl.SetBulgeAt(7, cong)
            For i As Int32 = 0 To 7
                pl.SetStartWidthAt(i, daypoly)
                pl.SetEndWidthAt(i, daypoly)
            Next
            pl.Layer = lays
            pl.Closed = True
            btr.AppendEntity(pl)
            tr.AddNewlyCreatedDBObject(pl, True)
            tr.Commit()
        End Using

    End Sub
    ''' <summary>
    ''' Adds an open six-vertex polyline at absolute coordinates. Segments 1 to 2 and 3 to 4 are
    ''' arcs with bulge cong, while segments 0 to 1, 2 to 3 and 4 to 5 stay straight, all at
    ''' constant width daypoly. Failures are skipped silently under On Error Resume Next.
    ''' </summary>
    Sub AddPolylinethep3canh(ByVal x1 As Integer, ByVal y1 As Integer, ByVal x2 As Integer, ByVal y2 As Integer, ByVal x3 As Integer, ByVal y3 As Integer, ByVal x4 As Integer, ByVal y4 As Integer, ByVal x5 As Integer, ByVal y5 As Integer, ByVal x6 As Integer, ByVal y6 As Integer, ByVal lays As String, ByVal daypoly As Integer, ByVal cong As Double)
        ' tao poly 
        On Error Resume Next
        Dim adoc As Document = Application.DocumentManager.MdiActiveDocument
        Dim db As Database = adoc.Database
        Using tr As Transaction = db.TransactionManager.StartTransaction()
            Dim bt As BlockTable = tr.GetObject(db.BlockTableId, OpenMode.ForRead)
            Dim btr As BlockTableRecord = tr.GetObject(bt(BlockTableRecord.ModelSpace), OpenMode.ForWrite)
            Dim pl As New Polyline
            pl.SetDatabaseDefaults()
            pl.AddVertexAt(0, New Point2d(x1, y1), 0, 0, 0)
            pl.AddVertexAt(1, New Point2d(x2, y2), 0, 0, 0)
            pl.AddVertexAt(2, New Point2d(x3, y3), 0, 0, 0)
            pl.AddVertexAt(3, New Point2d(x4, y4), 0, 0, 0)
            pl.AddVertexAt(4, New Point2d(x5, y5), 0, 0, 0)
            pl.AddVertexAt(5, New Point2d(x6, y6), 0, 0, 0)
            pl.SetBulgeAt(1, cong)
            pl.SetBulgeAt(3, cong)
            For i As Int32 = 0 To 5
                pl.SetStartWidthAt(i, daypoly)
                pl.SetEndWidthAt(i, daypoly)
            Next
            pl.Layer = lays
            btr.AppendEntity(pl)
            tr.AddNewlyCreatedDBObject(pl, True)
            tr.Commit()
        End Using

    End Sub

    ''' <summary>
    ''' Builds the same shape as AddPolylinethep3canh, with every vertex moved by (x0, y0) and the
    ''' work done under a document lock. Any error aborts the whole polyline and is written through
    ''' EDs instead of being skipped.
    ''' </summary>
    Public Sub AddPolylinethep3canh1(ByVal x1 As Integer, ByVal y1 As Integer, ByVal x2 As Integer, ByVal y2 As Integer, ByVal x3 As Integer, ByVal y3 As Integer, ByVal x4 As Integer, ByVal y4 As Integer, ByVal x5 As Integer, ByVal y5 As Integer, ByVal x6 As Integer, ByVal y6 As Integer, ByVal lays As String, ByVal daypoly As Integer, ByVal cong As Double, ByVal x0 As Integer, ByVal y0 As Integer)
        ' tao poly 

        Try
            Dim adoc As Document = Application.DocumentManager.MdiActiveDocument
            Dim db As Database = adoc.Database
            Using Curs.Document.LockDocument
                Using tr As Transaction = db.TransactionManager.StartTransaction()
                    Dim bt As BlockTable = tr.GetObject(db.BlockTableId, OpenMode.ForRead)
                    Dim btr As BlockTableRecord = tr.GetObject(bt(BlockTableRecord.ModelSpace), OpenMode.ForWrite)
                    Dim pl As New Polyline
                    pl.SetDatabaseDefaults()
                    pl.AddVertexAt(0, New Point2d(x1 + x0, y1 + y0), 0, 0, 0)
                    pl.AddVertexAt(1, New Point2d(x2 + x0, y2 + y0), 0, 0, 0)
                    pl.AddVertexAt(2, New Point2d(x3 + x0, y3 + y0), 0, 0, 0)
                    pl.AddVertexAt(3, New Point2d(x4 + x0, y4 + y0), 0, 0, 0)
                    pl.AddVertexAt(4, New Point2d(x5 + x0, y5 + y0), 0, 0, 0)
                    pl.AddVertexAt(5, New Point2d(x6 + x0, y6 + y0), 0, 0, 0)
                    pl.SetBulgeAt(1, cong)
                    pl.SetBulgeAt(3, cong)
                    For i As Int32 = 0 To 5
                        pl.SetStartWidthAt(i, daypoly)
                        pl.SetEndWidthAt(i, daypoly)
                    Next
                    pl.Layer = lays
                    btr.AppendEntity(pl)
                    tr.AddNewlyCreatedDBObject(pl, True)
                    tr.Commit()
                End Using
            End Using
        Catch ex As Exception
            EDs.WriteLine("Addpolyline thép mặt cắt dọc: " & ex.Message, "")
        End Try
    End Sub

    ''' <summary>
    ''' Adds a rotated linear dimension between the two extension points, with the dimension line
    ''' passing through (kcX, kcY). Goc is in degrees and is converted to radians. The style S.DIM25
    ''' and the layer LA.DIM must exist; otherwise the exception aborts the transaction and a
    ''' generic Err Dim message box appears.
    ''' </summary>
    Sub AddDim(ByVal x1 As Integer, ByVal y1 As Integer, ByVal x2 As Integer, ByVal y2 As Integer, ByVal kcX As Integer, ByVal kcY As Integer, ByVal Goc As Integer)
        Try
            Dim adoc As Document = Application.DocumentManager.MdiActiveDocument
            Dim db As Database = adoc.Database
            Using tr As Transaction = db.TransactionManager.StartTransaction()
                Dim bt As BlockTable = tr.GetObject(db.BlockTableId, OpenMode.ForRead)
                Dim btr As BlockTableRecord = tr.GetObject(bt(BlockTableRecord.ModelSpace), OpenMode.ForWrite)
                Dim acDimStyle As DimStyleTable
                acDimStyle = tr.GetObject(db.DimStyleTableId, OpenMode.ForRead)
                Dim acDim As New RotatedDimension
                acDim.SetDatabaseDefaults()
                acDim.XLine1Point = New Point3d(x1, y1, 0)
                acDim.XLine2Point = New Point3d(x2, y2, 0)
                acDim.DimLinePoint = New Point3d(kcX, kcY, 0)
                ' For example, points (0,0) and (600,300) measure 600 at Goc = 0 and 300 at Goc =
                ' 90, where the rotation becomes pi/2, about 1.5708.
                acDim.Rotation = Math.PI / 180 * Goc
                ' The style is first set to the database's current style and then replaced by the
                ' named one, so only the second assignment decides the result. If the named lookup
                ' throws, the dimension is never committed.
                acDim.DimensionStyle = db.Dimstyle 'mở recet lại màu là đc
                acDim.DimensionStyle = acDimStyle("S.DIM25")
                acDim.Layer = "LA.DIM"

                btr.AppendEntity(acDim)
                tr.AddNewlyCreatedDBObject(acDim, True)
                tr.Commit()
            End Using
        Catch ex As Exception
            MsgBox("Err Dim", MsgBoxStyle.Exclamation + 0, "Thông báo!")
        End Try
    End Sub
    ''' <summary>
    ''' Works like AddDim, but every point, including the dimension line point, is shifted by (X0,
    ''' Y0), so kcX and kcY are local coordinates relative to that origin.
    ''' </summary>
    Sub AddDimGM(ByVal x1 As Integer, ByVal y1 As Integer, ByVal x2 As Integer, ByVal y2 As Integer, ByVal kcX As Integer, ByVal kcY As Integer, ByVal Goc As Integer, ByVal X0 As Integer, ByVal Y0 As Integer)
        Try
            Dim adoc As Document = Application.DocumentManager.MdiActiveDocument
            Dim db As Database = adoc.Database
            Using tr As Transaction = db.TransactionManager.StartTransaction()
                Dim bt As BlockTable = tr.GetObject(db.BlockTableId, OpenMode.ForRead)
                Dim btr As BlockTableRecord = tr.GetObject(bt(BlockTableRecord.ModelSpace), OpenMode.ForWrite)
                Dim acDimStyle As DimStyleTable
                acDimStyle = tr.GetObject(db.DimStyleTableId, OpenMode.ForRead)
                Dim acDim As New RotatedDimension
                acDim.SetDatabaseDefaults()
                acDim.XLine1Point = New Point3d(x1 + X0, y1 + Y0, 0)
                acDim.XLine2Point = New Point3d(x2 + X0, y2 + Y0, 0)
                acDim.DimLinePoint = New Point3d((kcX + X0), (kcY + Y0), 0)
                acDim.Rotation = Math.PI / 180 * Goc
                acDim.DimensionStyle = db.Dimstyle 'mở recet lại màu là đc
                acDim.DimensionStyle = acDimStyle("S.DIM25")
                acDim.Layer = "LA.DIM"

                btr.AppendEntity(acDim)
                tr.AddNewlyCreatedDBObject(acDim, True)
                tr.Commit()
            End Using
        Catch ex As Exception
            MsgBox("Err Dim", MsgBoxStyle.Exclamation + 0, "Thông báo!")
        End Try
    End Sub
    ''' <summary>
    ''' Matches AddDimGM in every respect except the dimension style, which is S.DIM.T100.
    ''' </summary>
    Sub AddDimBEPHOT(ByVal x1 As Integer, ByVal y1 As Integer, ByVal x2 As Integer, ByVal y2 As Integer, ByVal kcX As Integer, ByVal kcY As Integer, ByVal Goc As Integer, ByVal X0 As Integer, ByVal Y0 As Integer)
        Try
            Dim adoc As Document = Application.DocumentManager.MdiActiveDocument
            Dim db As Database = adoc.Database
            Using tr As Transaction = db.TransactionManager.StartTransaction()
                Dim bt As BlockTable = tr.GetObject(db.BlockTableId, OpenMode.ForRead)
                Dim btr As BlockTableRecord = tr.GetObject(bt(BlockTableRecord.ModelSpace), OpenMode.ForWrite)
                Dim acDimStyle As DimStyleTable
                acDimStyle = tr.GetObject(db.DimStyleTableId, OpenMode.ForRead)
                Dim acDim As New RotatedDimension
                acDim.SetDatabaseDefaults()
                acDim.XLine1Point = New Point3d(x1 + X0, y1 + Y0, 0)
                acDim.XLine2Point = New Point3d(x2 + X0, y2 + Y0, 0)
                acDim.DimLinePoint = New Point3d((kcX + X0), (kcY + Y0), 0)
                acDim.Rotation = Math.PI / 180 * Goc
                acDim.DimensionStyle = db.Dimstyle 'mở recet lại màu là đc
                acDim.DimensionStyle = acDimStyle("S.DIM.T100")
                acDim.Layer = "LA.DIM"

                btr.AppendEntity(acDim)
                tr.AddNewlyCreatedDBObject(acDim, True)
                tr.Commit()
            End Using
        Catch ex As Exception
            MsgBox("Err Dim", MsgBoxStyle.Exclamation + 0, "Thông báo!")
        End Try
    End Sub
    ''' <summary>
    ''' Adds a vertical dimension (rotation pi/2) that measures the Y distance between the two
    ''' points, using the named style StyleDim. KC_CHAN is a String added to Integers, so Visual
    ''' Basic converts it to a number, which shifts both extension points and the dimension line
    ''' along X. Text that is not numeric throws and leads to the Err Dim box.
    ''' </summary>
    Public Sub ADD_DIM_Y_OK(ByVal x1 As Integer, ByVal y1 As Integer, ByVal x2 As Integer, ByVal y2 As Integer, ByVal kcX As Integer, ByVal StyleDim As String, ByVal KC_CHAN As String, ByVal X0 As Integer, ByVal Y0 As Integer)
        Try
            Dim adoc As Document = Application.DocumentManager.MdiActiveDocument
            Dim db As Database = adoc.Database
            Using tr As Transaction = db.TransactionManager.StartTransaction()
                Dim bt As BlockTable = tr.GetObject(db.BlockTableId, OpenMode.ForRead)
                Dim btr As BlockTableRecord = tr.GetObject(bt(BlockTableRecord.ModelSpace), OpenMode.ForWrite)
                Dim acDimStyle As DimStyleTable
                acDimStyle = tr.GetObject(db.DimStyleTableId, OpenMode.ForRead)
                Dim acDim As New RotatedDimension
                acDim.SetDatabaseDefaults()
                acDim.XLine1Point = New Point3d(x1 + X0 + KC_CHAN, y1 + Y0, 0)
                acDim.XLine2Point = New Point3d(x2 + X0 + KC_CHAN, y2 + Y0, 0)
                ' The dimension line sits kcX to the side of the first point. For example, x1 = 0,
                ' y1 = 0, x2 = 0, y2 = 500, kcX = -200, KC_CHAN "100", X0 = 1000 and Y0 = 0 give
                ' extension points (1100,0) and (1100,500) and a line through (900,0), labelled
                ' 500.
                acDim.DimLinePoint = New Point3d((kcX + X0 + x1 + KC_CHAN), 0 + Y0 + y1, 0)
                acDim.Rotation = Math.PI / 2
                acDim.DimensionStyle = db.Dimstyle 'mở recet lại màu là đc
                acDim.DimensionStyle = acDimStyle(StyleDim)
                acDim.Layer = "LA.DIM"

                btr.AppendEntity(acDim)
                tr.AddNewlyCreatedDBObject(acDim, True)
                tr.Commit()
            End Using
        Catch ex As Exception
            MsgBox("Err Dim", MsgBoxStyle.Exclamation + 0, "Thông báo!")
        End Try
    End Sub
    ''' <summary>
    ''' The horizontal counterpart of ADD_DIM_Y_OK: rotation 0 measures the X distance, and KC_CHAN
    ''' is converted to a number and shifts every point along Y. The dimension line runs kcY above
    ''' the first point, or below it when kcY is negative.
    ''' </summary>
    Public Sub ADD_DIM_X_OK(ByVal x1 As Integer, ByVal y1 As Integer, ByVal x2 As Integer, ByVal y2 As Integer, ByVal kcY As Integer, ByVal StyleDim As String, ByVal KC_CHAN As String, ByVal X0 As Integer, ByVal Y0 As Integer)
        Try
            Dim adoc As Document = Application.DocumentManager.MdiActiveDocument
            Dim db As Database = adoc.Database
            Using tr As Transaction = db.TransactionManager.StartTransaction()
                Dim bt As BlockTable = tr.GetObject(db.BlockTableId, OpenMode.ForRead)
                Dim btr As BlockTableRecord = tr.GetObject(bt(BlockTableRecord.ModelSpace), OpenMode.ForWrite)
                Dim acDimStyle As DimStyleTable
                acDimStyle = tr.GetObject(db.DimStyleTableId, OpenMode.ForRead)
                Dim acDim As New RotatedDimension
                acDim.SetDatabaseDefaults()
                acDim.XLine1Point = New Point3d(x1 + X0, y1 + Y0 + KC_CHAN, 0)
                acDim.XLine2Point = New Point3d(x2 + X0, y2 + Y0 + KC_CHAN, 0)
                ' For example, x1 = 0, y1 = 0, x2 = 800, y2 = 0, kcY = -300, KC_CHAN "50", X0 = 0
                ' and Y0 = 1000 give extension points (0,1050) and (800,1050) and a line through
                ' (0,750), labelled 800.
                acDim.DimLinePoint = New Point3d(0 + X0 + x1, kcY + Y0 + y1 + KC_CHAN, 0)
                acDim.Rotation = 0
                acDim.DimensionStyle = db.Dimstyle 'mở recet lại màu là đc
                acDim.DimensionStyle = acDimStyle(StyleDim)
                acDim.Layer = "LA.DIM"

                btr.AppendEntity(acDim)
                tr.AddNewlyCreatedDBObject(acDim, True)
                tr.Commit()
            End Using
        Catch ex As Exception
            MsgBox("Err Dim", MsgBoxStyle.Exclamation + 0, "Thông báo!")
        End Try
    End Sub


    ''' <summary>
    ''' Uses the same absolute coordinates and degree-based rotation as AddDim, but with the
    ''' DIM_MB100 style.
    ''' </summary>
    Sub AddDim_MB(ByVal x1 As Integer, ByVal y1 As Integer, ByVal x2 As Integer, ByVal y2 As Integer, ByVal kcX As Integer, ByVal kcY As Integer, ByVal Goc As Integer)
        Try
            Dim adoc As Document = Application.DocumentManager.MdiActiveDocument
            Dim db As Database = adoc.Database
            Using tr As Transaction = db.TransactionManager.StartTransaction()
                Dim bt As BlockTable = tr.GetObject(db.BlockTableId, OpenMode.ForRead)
                Dim btr As BlockTableRecord = tr.GetObject(bt(BlockTableRecord.ModelSpace), OpenMode.ForWrite)
                Dim acDimStyle As DimStyleTable
                acDimStyle = tr.GetObject(db.DimStyleTableId, OpenMode.ForRead)
                Dim acDim As New RotatedDimension
                acDim.SetDatabaseDefaults()
                acDim.XLine1Point = New Point3d(x1, y1, 0)
                acDim.XLine2Point = New Point3d(x2, y2, 0)
                acDim.DimLinePoint = New Point3d(kcX, kcY, 0)
                acDim.Rotation = Math.PI / 180 * Goc
                acDim.DimensionStyle = db.Dimstyle 'mở recet lại màu là đc
                acDim.DimensionStyle = acDimStyle("DIM_MB100")
                acDim.Layer = "LA.DIM"

                btr.AppendEntity(acDim)
                tr.AddNewlyCreatedDBObject(acDim, True)
                tr.Commit()
            End Using
        Catch ex As Exception
            MsgBox("Err Dim", MsgBoxStyle.Exclamation + 0, "Thông báo!")
        End Try
    End Sub
    ''' <summary>
    ''' Adds one straight line from (x1, y1) to (x2, y2) on layer lays; failures are skipped
    ''' silently under On Error Resume Next.
    ''' </summary>
    Public Sub Addline(ByVal x1 As Integer, ByVal y1 As Integer, ByVal x2 As Integer, ByVal y2 As Integer, ByVal lays As String)
        On Error Resume Next
        Dim adoc As Document = Application.DocumentManager.MdiActiveDocument
        Dim db As Database = adoc.Database
        Using tr As Transaction = db.TransactionManager.StartTransaction()
            Dim bt As BlockTable = tr.GetObject(db.BlockTableId, OpenMode.ForRead)
            Dim btr As BlockTableRecord = tr.GetObject(bt(BlockTableRecord.ModelSpace), OpenMode.ForWrite)
            Dim ln As New Line(New Point3d(x1, y1, 0), New Point3d(x2, y2, 0))
            ln.SetDatabaseDefaults()
            ln.Layer = lays
            btr.AppendEntity(ln)
            tr.AddNewlyCreatedDBObject(ln, True)
            tr.Commit()
        End Using
    End Sub

    ''' <summary>
    ''' Draws a rectangular grid of identical circles. The first is at (x1, y1); then SoLuongX - 1
    ''' copies go along the UCS X direction at steps of KhoangCachX. Each circle in that row is then
    ''' copied SoLuongY - 1 times at steps of KhoangCachY, 90 degrees further round. With SoLuongX =
    ''' 3, SoLuongY = 2 and both spacings 200 under the world UCS, the six centers sit at x1 + 0,
    ''' 200 and 400 on rows y1 and y1 + 200. A count of 1 or less adds no copies in that direction.
    ''' </summary>
    Sub VeDuongTron_Array11(ByVal x1 As Integer, ByVal y1 As Integer, ByVal BanKinh As Integer, ByVal LayerStyle As String, ByVal SoLuongY As Integer, ByVal KhoangCachY As Integer, ByVal SoLuongX As Integer, ByVal KhoangCachX As Integer)
        ' TẠO ĐƯỜNG TRÒN VÀ DUPLICATE RA 2 BÊN
        On Error Resume Next
        Dim adoc As Document = Application.DocumentManager.MdiActiveDocument
        Dim db As Database = adoc.Database
        Using tr As Transaction = db.TransactionManager.StartTransaction()
            Dim bt As BlockTable = tr.GetObject(db.BlockTableId, OpenMode.ForRead)
            Dim btr As BlockTableRecord = tr.GetObject(bt(BlockTableRecord.ModelSpace), OpenMode.ForWrite)

            ' tạo đường tròn
            Dim cc As New Circle
            cc.SetDatabaseDefaults()
            Dim my_center As New Point3d(x1, y1, 0)
            cc.Center = my_center
            cc.Radius = BanKinh
            cc.Layer = LayerStyle
            btr.AppendEntity(cc)
            tr.AddNewlyCreatedDBObject(cc, True)
            Dim NumRowY As Int32 = SoLuongY '2
            Dim NumRowX As Int32 = SoLuongX '3
            Dim intervalRowY As Double = KhoangCachY '200
            Dim intervalRowX As Double = KhoangCachX '200
            Dim angle1 As Double = 0
            ' Get the current view dir
            Dim ucsMat As Matrix3d
            ' The UCS X axis, projected onto the XY plane, sets the row direction, so a rotated
            ' UCS turns the whole grid about the first circle. Under the world UCS the axis is (1,
            ' 0, 0) and angle1 stays 0.
            ucsMat = adoc.Editor.CurrentUserCoordinateSystem
            Dim ucs As CoordinateSystem3d = ucsMat.CoordinateSystem3d

            ' Get the angle of the view direction
            Dim vd2 As New Vector2d(ucs.Xaxis.X, ucs.Xaxis.Y)
            angle1 += vd2.Angle
            Dim sxExtent3d As Extents3d
            Dim p As New Point2d(0, 0)
            Dim basePoint As Point2d
            p = New Point2d(sxExtent3d.MinPoint.X, sxExtent3d.MaxPoint.Y)

            Dim circleCol As New DBObjectCollection
            circleCol.Add(cc)
            For i As Integer = 1 To NumRowX - 1
                ' Clone gives a copy that is not yet in the database, so it has to be appended and
                ' registered like the original to appear in the drawing.
                Dim hole As Entity = CType(cc.Clone, Entity)
                circleCol.Add(hole)

                ' The displacement is the vector from p to the point PolarPoints returns for
                ' direction angle1 and distance intervalRowX * i. Copy i is therefore moved from
                ' the original circle's position, not from the previous copy.
                basePoint = PolarPoints(p, angle1, intervalRowX * i)

                Dim moveVect As Vector2d = p.GetVectorTo(basePoint)
                Dim vect3d As Vector3d = New Vector3d(moveVect.X, moveVect.Y, 0)
                hole.TransformBy(Matrix3d.Displacement(vect3d))
                btr.AppendEntity(hole)
                tr.AddNewlyCreatedDBObject(hole, True)
            Next

            Dim AngleX As Double = Math.PI / 2 '90 degree
            Dim circleRow As New DBObjectCollection
            For Each ci As DBObject In circleCol
                circleRow.Add(ci)
            Next

            ' The loop walks circleCol, which holds the original and its X copies, while new
            ' copies go into circleRow. This keeps the loop from visiting the circles it creates
            ' itself.
            For Each ent As Entity In circleCol
                For i As Integer = 1 To NumRowY - 1
                    Dim newHole As Entity = CType(ent.Clone, Entity)
                    circleRow.Add(newHole)
                    ' The direction angle1 + AngleX is perpendicular to the row, and each copy of
                    ' ent moves intervalRowY * i away from ent, so every column gets the same
                    ' spacing.
                    basePoint = PolarPoints(p, angle1 + AngleX, intervalRowY * i)
                    Dim moveVect As Vector2d = p.GetVectorTo(basePoint)
                    Dim vect3d As Vector3d = New Vector3d(moveVect.X, moveVect.Y, 0)
                    newHole.TransformBy(Matrix3d.Displacement(vect3d))
                    btr.AppendEntity(newHole)
                    tr.AddNewlyCreatedDBObject(newHole, True)
                Next
            Next
            ' A single Commit adds the whole grid at once. Because statements that fail are
            ' skipped under On Error Resume Next, a partly built grid can still be committed.
            tr.Commit()
        End Using
    End Sub
    ''' <summary>
    ''' Uses the same grid layout as VeDuongTron_Array11, but the first circle gets a solid fill on
    ''' LA.KHAC, and only that fill is copied across the grid. The circle outline exists once, at
    ''' (x1, y1), on LayerStyle; the other grid positions hold filled hatches alone.
    ''' </summary>
    Sub VeDuongTron_Hacth_Array11(ByVal x1 As Integer, ByVal y1 As Integer, ByVal BanKinh As Integer, ByVal LayerStyle As String, ByVal SoLuongY As Integer, ByVal KhoangCachY As Integer, ByVal SoLuongX As Integer, ByVal KhoangCachX As Integer)
        ' TẠO ĐƯỜNG TRÒN VÀ DUPLICATE RA 2 BÊN
        On Error Resume Next
        Dim adoc As Document = Application.DocumentManager.MdiActiveDocument
        Dim db As Database = adoc.Database
        Using tr As Transaction = db.TransactionManager.StartTransaction()
            Dim bt As BlockTable = tr.GetObject(db.BlockTableId, OpenMode.ForRead)
            Dim btr As BlockTableRecord = tr.GetObject(bt(BlockTableRecord.ModelSpace), OpenMode.ForWrite)

            ' tạo đường tròn
            Dim cc As New Circle
            cc.SetDatabaseDefaults()
            Dim my_center As New Point3d(x1, y1, 0)
            cc.Center = my_center
            cc.Radius = BanKinh
            cc.Layer = LayerStyle
            btr.AppendEntity(cc)

            '*******************************************************
            '**************************HACTH************************
            '*******************************************************
            tr.AddNewlyCreatedDBObject(cc, True)

            Dim Perim As ObjectIdCollection = New ObjectIdCollection()
            ' The circle must already be registered in the database before its ObjectId can serve
            ' as the hatch boundary, which is why AddNewlyCreatedDBObject comes ahead of building
            ' the loop.
            Perim.Add(cc.ObjectId)
            Dim myHT As Hatch = New Hatch()
            btr.AppendEntity(myHT)
            tr.AddNewlyCreatedDBObject(myHT, True)
            myHT.SetDatabaseDefaults()
            myHT.SetHatchPattern(HatchPatternType.PreDefined, "solid")
            ' Unlike HacthPL4, no PatternScale is set, since a solid fill has no pattern lines to
            ' scale.
            myHT.SetHatchPattern(myHT.PatternType, myHT.PatternName)

            myHT.Associative = True
            myHT.AppendLoop(HatchLoopTypes.Outermost, Perim)
            myHT.EvaluateHatch(True)
            myHT.Layer = "LA.KHAC"
            '*******************************************************
            '**************************HACTH************************
            '*******************************************************

            Dim NumRowY As Int32 = SoLuongY '2
            Dim NumRowX As Int32 = SoLuongX '3
            Dim intervalRowY As Double = KhoangCachY '200
            Dim intervalRowX As Double = KhoangCachX '200
            Dim angle1 As Double = 0
            ' Get the current view dir
            Dim ucsMat As Matrix3d
            ucsMat = adoc.Editor.CurrentUserCoordinateSystem
            Dim ucs As CoordinateSystem3d = ucsMat.CoordinateSystem3d

            ' Get the angle of the view direction
            Dim vd2 As New Vector2d(ucs.Xaxis.X, ucs.Xaxis.Y)
            angle1 += vd2.Angle
            Dim sxExtent3d As Extents3d
            Dim p As New Point2d(0, 0)
            Dim basePoint As Point2d
            p = New Point2d(sxExtent3d.MinPoint.X, sxExtent3d.MaxPoint.Y)

            Dim circleCol As New DBObjectCollection
            ' The collection starts with the hatch rather than the circle, so Clone below copies
            ' fills, each moved by its displacement from the first fill.
            circleCol.Add(myHT)
            For i As Integer = 1 To NumRowX - 1
                Dim hole As Entity = CType(myHT.Clone, Entity)
                circleCol.Add(hole)

                basePoint = PolarPoints(p, angle1, intervalRowX * i)

                Dim moveVect As Vector2d = p.GetVectorTo(basePoint)
                Dim vect3d As Vector3d = New Vector3d(moveVect.X, moveVect.Y, 0)
                hole.TransformBy(Matrix3d.Displacement(vect3d))
                btr.AppendEntity(hole)
                tr.AddNewlyCreatedDBObject(hole, True)
            Next

            Dim AngleX As Double = Math.PI / 2 '90 degree
            Dim circleRow As New DBObjectCollection
            For Each ci As DBObject In circleCol
                circleRow.Add(ci)
            Next

            ' The same perpendicular copying as in the plain circle grid runs over the fills. When
            ' both counts are at least 1, this gives SoLuongX times SoLuongY fills in total.
            For Each ent As Entity In circleCol
                For i As Integer = 1 To NumRowY - 1
                    Dim newHole As Entity = CType(ent.Clone, Entity)
                    circleRow.Add(newHole)
                    basePoint = PolarPoints(p, angle1 + AngleX, intervalRowY * i)
                    Dim moveVect As Vector2d = p.GetVectorTo(basePoint)
                    Dim vect3d As Vector3d = New Vector3d(moveVect.X, moveVect.Y, 0)
                    newHole.TransformBy(Matrix3d.Displacement(vect3d))
                    btr.AppendEntity(newHole)
                    tr.AddNewlyCreatedDBObject(newHole, True)
                Next
            Next
            tr.Commit()
        End Using
    End Sub

End Class

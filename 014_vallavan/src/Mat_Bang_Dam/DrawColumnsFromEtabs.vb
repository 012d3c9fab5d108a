' Draws the columns of several ETABS storeys into the current drawing space, stacking the storeys
' one below another. DrawColumns gives each storey a base point and a displacement.
' GenerateColumns uses that displacement to build each column as a rectangle outline relative to
' its own location, move it into place and fill it with an associative solid hatch. The hatches
' are collected and sent to the bottom of the draw order after the column transaction commits, so
' the outlines stay visible above the fill. Storey names and grids are drawn afterwards in the
' outer transaction.
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry

Namespace Mat_Bang_Dam
Module DrawColumnsFromEtabs
    Public Sub DrawColumns(fls As List(Of SanEtabsWPF))
        ' Any exception ends the command with its message. The outer transaction then disposes
        ' without Commit, so none of the storeys drawn so far are kept.
        Try
            If fls Is Nothing OrElse fls.Count = 0 Then Exit Sub
            Dim pts = DrawItems.GetLocationForDraw(fls)
            ' When no location is returned, nothing is drawn and no transaction is opened.
            If pts Is Nothing Then Exit Sub
            Dim p0 As Point3d = pts(0)
            Using Curs.Document.LockDocument()
                Dim db = Curs.Database
                Dim dis = DrawItems.dy  ' Khoang cach giua cac tang
                Using tr As Transaction = Curs.StartTransaction(db)
                    Dim btr = TryCast(tr.GetObject(db.CurrentSpaceId, OpenMode.ForWrite), BlockTableRecord)
                    ' The extents of the first storey are the reference for every storey, so all
                    ' storeys keep the same offset from their own base point.
                    Dim e3d = DrawItems.GetExtends(fls(0))
                    EDs.Princ("DrawColumns: e3d=" & e3d.MinPoint.ToXY(e3d.MaxPoint), "")
                    For i = 0 To fls.Count - 1
                        ' Each storey is shifted down by the storey spacing times its index; with
                        ' a spacing of 10, storey 2 sits 20 units below p0.
                        Dim pt = p0.Move(0, -dis * i, 0)
                        EDs.Princ("DrawColumns: pt=" & pt.ToXY & " p0=" & p0.ToXY, "")
                        Dim fl = fls(i)
                        ' Maps the reference extents' lower-left corner onto pt, so the storey is
                        ' drawn with that corner at pt.
                        Dim m3d = Matrix3d.Displacement(e3d.MinPoint.GetVectorTo(pt))

                        ' This opens its own transaction nested inside tr, so its commit only
                        ' becomes permanent when tr commits.
                        GenerateColumns(fl.FLS.Columns, m3d)

                        DrawGridsFromEtabs.DrawMBName(fl, e3d, pt).ToDatabase(tr, btr)
                        DrawGridsFromEtabs.DrawGrids(fl, m3d, tr, btr)
                    Next
                    tr.Commit()
                End Using
            End Using
        Catch ex As Exception
            EDs.WriteLine("DrawColumns: " & ex.Message, "")
        End Try
    End Sub
    ''' <summary>
    ''' Returns the outline id and then the hatch id for each column whose first generated entity is
    ''' a polyline.
    ''' </summary>
    Public Function GenerateColumns(cls As List(Of ColumnInfor), m3d As Matrix3d) As List(Of ObjectId)
        Dim oids As List(Of ObjectId) = New List(Of ObjectId)()
        Dim oid As ObjectId = ObjectId.Null
        Dim db As Database = HostApplicationServices.WorkingDatabase
        Dim cho_huy_hat As New ObjectIdCollection
        Using tr = db.TransactionManager.StartTransaction
            Dim btr = TryCast(tr.GetObject(db.CurrentSpaceId, OpenMode.ForWrite), BlockTableRecord)
            For Each cl In cls
                ' The location is moved into the storey's placement and written back to the column
                ' as Position, so the input objects are changed.
                Dim p As Point3d = cl.Location.TransformBy(m3d)
                cl.Position = p
                Dim ent = GenerateColumns(cl)
                Dim pl = TryCast(ent(0), Polyline)
                If pl IsNot Nothing Then
                    Tbls.SetLayer(pl, "LA.BT")
                    ' The outline is built around the origin, so displacing it by p's vector
                    ' places it at the column's position.
                    pl.TransformBy(Matrix3d.Displacement(p.GetAsVector))
                    oids.Add(btr.AppendEntity(pl))
                    tr.AddNewlyCreatedDBObject(pl, True)
                    ' The hatch is made only after the outline is in the database, because its
                    ' boundary is given by the outline's id.
                    Dim oidHat = NewHatch(pl.ObjectId, tr, btr, "SOLID", 256, 1, 0)
                    Tbls.SetLayer(oidHat, "LA.KHAC")
                    ' The Xdata records the outline id on the hatch under "MIVELIA.VHH.HAT".
                    Xdatas.AddXdata(oidHat, "MIVELIA.VHH.HAT", pl.ObjectId)
                    oids.Add(oidHat.ObjectId)
                    cho_huy_hat.Add(oidHat.ObjectId)
                    ' Only the outline is kept; the size labels are disposed without ever being
                    ' added to the database.
                    For k = 1 To ent.Count - 1
                        ent(k).Dispose()
                    Next
                End If
            Next
            tr.Commit()
        End Using
        ' The draw order is changed after the commit, in a separate transaction on the active
        ' document.
        If (cho_huy_hat.Count > 0) Then
            MoveToBottom(cho_huy_hat)
        End If

        Return oids

    End Function

    ''' <summary>
    ''' Creates a hatch bounded by the single object i. Colour 256 is ByLayer, and the angle is
    ''' given in degrees and converted to radians, so 90 becomes π/2.
    ''' </summary>
    Public Function NewHatch(i As ObjectId, tr As Transaction, btr As BlockTableRecord,
                             Optional pattern$ = "SOLID",
                             Optional color% = 256,
                             Optional scale# = 1, Optional angle# = 0) As Hatch
        Dim hatch = New Hatch()
        hatch.SetHatchPattern(HatchPatternType.PreDefined, pattern)
        hatch.ColorIndex = color
        hatch.PatternScale = scale
        hatch.PatternAngle = angle * Math.PI / 180
        ' The hatch is appended and registered before Associative and AppendLoop are set, because
        ' associating a boundary needs a database-resident hatch.
        btr.AppendEntity(hatch)
        tr.AddNewlyCreatedDBObject(hatch, True)
        hatch.Associative = True
        hatch.AppendLoop(HatchLoopTypes.External, New ObjectIdCollection({i}))
        hatch.EvaluateHatch(True)
        Return hatch
    End Function
    ''' <summary>
    ''' Moves the given ids to the bottom of the current space's draw order, so the hatches render
    ''' beneath other entities.
    ''' </summary>
    Public Sub MoveToBottom(objToMove As ObjectIdCollection)
        Dim acadDoc As Autodesk.AutoCAD.ApplicationServices.Document = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
        Dim acadDB As Database = acadDoc.Database
        Using acTrans As Transaction = acadDB.TransactionManager.StartTransaction()
            ' Open the block table records
            Dim acBlkTbl As BlockTable = TryCast(acTrans.GetObject(acadDB.BlockTableId, OpenMode.ForRead), BlockTable)
            Dim acBlkTblRec As BlockTableRecord = TryCast(acTrans.GetObject(acadDB.CurrentSpaceId, OpenMode.ForRead), BlockTableRecord)
            Dim dot As DrawOrderTable = TryCast(acTrans.GetObject(acBlkTblRec.DrawOrderTableId, OpenMode.ForWrite), DrawOrderTable)
            dot.MoveToBottom(objToMove)
            acTrans.Commit()
        End Using
    End Sub
    ''' <summary>
    ''' Builds the column outline and two size labels without adding anything to a database. The B
    ''' by H rectangle is shifted by (-Left, -Bottom). With B = 0.4, H = 0.6, Left = 0.2 and Bottom
    ''' = 0.3, it runs from (-0.2, -0.3) to (0.2, 0.3). The outline is always element 0, which the
    ''' caller relies on.
    ''' </summary>
    Public Function GenerateColumns(cl As ColumnInfor) As DBObjectCollection
        Dim cms As New DBObjectCollection
        Dim pl = Curves.FromExtents(Point3d.Origin, New Point3d(cl.B, cl.H, 0))
        Dim m3d = Matrix3d.Displacement(New Vector3d(-cl.Left, -cl.Bottom, 0))
        pl.TransformBy(m3d)
        cl.Save(pl)
        If pl Is Nothing Then Return cms
        cms.Add(pl)
        ' Text height is 5% of B + H. "B" is a literal in the format, giving for example "B0.40".
        ' The label is centred on the bottom edge by subtracting half its width, then moved with
        ' the same offset as the outline.
        cms.Add(New DBText With {.Height = 0.05 * (cl.B + cl.H), .TextString = cl.B.ToString("B0.00"),
                 .Position = New Point3d(0.5 * cl.B - 0.5 * (.GeometricExtents.MaxPoint.X - .GeometricExtents.MinPoint.X), 0.025 * cl.B, 0).TransformBy(m3d)})
        ' The height label is rotated 90 degrees and placed just left of the left edge, centred
        ' vertically the same way.
        cms.Add(New DBText With {.Height = 0.05 * (cl.B + cl.H), .TextString = cl.H.ToString("H0.00"),
                 .Position = New Point3d(-0.025 * cl.H, 0.5 * cl.H - 0.5 * (.GeometricExtents.MaxPoint.Y - .GeometricExtents.MinPoint.Y), 0).TransformBy(m3d),
                 .Rotation = Math.PI / 2})
        Dim dBText As New DBText With {.Height = 0.05 * (cl.B + cl.H), .TextString = cl.Left.ToString("C0.00"),
                                       .Position = New Point3d(0.1 * cl.Left, cl.H + 0.1 * cl.Left, 0),
                                       .Rotation = Math.PI / 4
                                       }
        dBText.Dispose()
        Dim l As New Line(New Point3d(cl.B, cl.H, 0), New Point3d(cl.B + 0.5 * cl.Left, cl.H + 0.5 * cl.Left, 0)) With {.ColorIndex = 251}
        l.Dispose()
        l = New Line(New Point3d(0, cl.H, 0), New Point3d(0.5 * cl.Left, cl.H + 0.5 * cl.Left, 0)) With {.ColorIndex = 251}
        l.Dispose()
        l = New Line(New Point3d(cl.B, 0, 0), New Point3d(cl.B + 0.5 * cl.Left, 0.5 * cl.Left, 0)) With {.ColorIndex = 251}
        l.Dispose()
        l = New Line(New Point3d(0.5 * cl.Left, cl.H + 0.5 * cl.Left, 0),
                     New Point3d(cl.B + 0.5 * cl.Left, cl.H + 0.5 * cl.Left, 0)) With {.ColorIndex = 251}
        l.Dispose()
        l = New Line(New Point3d(cl.B + 0.5 * cl.Left, 0.5 * cl.Left, 0),
                     New Point3d(cl.B + 0.5 * cl.Left, cl.H + 0.5 * cl.Left, 0)) With {.ColorIndex = 251}
        l.Dispose()
        Return cms
    End Function

End Module
End Namespace

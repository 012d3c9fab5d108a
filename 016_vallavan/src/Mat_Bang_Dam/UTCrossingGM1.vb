' Trims road curves where they cross one another and reports the ids that survive.
' UT_CrossingTrimGM1 opens the selected entities in one transaction. It gathers RotatedDimensions
' tagged with the "MIVELIA.MBD.GM" XData and curves on the LA_BT layer. It then hands both sets to
' RoadBreakInSetsGM1, which breaks each curve at its intersections and keeps one piece per curve.
' It commits only after the pieces are written.
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports vallavan.Mat_Bang_Dam
Imports Autodesk.AutoCAD.GraphicsInterface

Namespace Mat_Bang_Dam
Module UTCrossingGM1

    '' ===========================================================================
    '' UT_CrossingTrim - Crossing trim
    '' ===========================================================================
    Public Function UT_CrossingTrimGM1(ids As List(Of ObjectId)) As ObjectIdCollection
        Princ("UT_CrossingTrim: ids=" & ids.Count, "")
        Dim doc As Document = Application.DocumentManager.MdiActiveDocument
        Dim db As Database = doc.Database
        Dim rtids As ObjectIdCollection = New ObjectIdCollection

        Using tr As Transaction = db.TransactionManager.StartTransaction()
            Dim btr0 As BlockTableRecord = TryCast(tr.GetObject(db.CurrentSpaceId, OpenMode.ForWrite), BlockTableRecord)
            Dim dbsctl As List(Of RotatedDimension) = New List(Of RotatedDimension)
            Dim cvs As List(Of Curve) = New List(Of Curve)

            Dim allFieldExtents As Extents3d = New Extents3d()
            For Each objid As ObjectId In ids.Where(Function(x) Not x.IsErased)
                Dim ent As Entity = TryCast(tr.GetObject(objid, OpenMode.ForWrite), Entity)
                ' Entities without geometric bounds are skipped entirely, so they are neither
                ' collected nor returned.
                If ent Is Nothing OrElse Not ent.Bounds.HasValue Then Continue For
                allFieldExtents.AddExtents(ent.Bounds.Value)
                Dim dbmc As RotatedDimension = TryCast(ent, RotatedDimension)

                If dbmc IsNot Nothing Then
                    ' Only tagged dimensions become GiangMong sources, and their ids are returned
                    ' alongside the trimmed curves.
                    If dbmc.GetXDataForApplication("MIVELIA.MBD.GM") IsNot Nothing Then
                        dbsctl.Add(dbmc)
                        rtids.AddIfs(objid)
                    End If
                Else
                    Dim cv As Curve = TryCast(ent, Curve)

                    If cv IsNot Nothing AndAlso cv.Layer = LA_BT() Then
                        cvs.Add(cv)
                    End If
                End If
            Next

            rtids.AddIfs(RoadBreakInSetsGM1(cvs, dbsctl, tr, btr0))

            tr.Commit()
        End Using
        Return rtids
    End Function

    Private Function RoadBreakInSetsGM1(cvs As List(Of Curve), dbsctl As List(Of RotatedDimension), tr As Transaction, btr As BlockTableRecord) As List(Of ObjectId)
        Dim rtids As List(Of ObjectId) = New List(Of ObjectId)

        Dim breakers As New DBObjectCollection
        Dim gmis As List(Of GiangMong) = New List(Of GiangMong)
        For Each dbmc In dbsctl
            Dim gmi As GiangMong = GiangMong.ReadFrom(dbmc)

            ' Only GiangMong with positive B act as breakers. Each one contributes clones of its
            ' centre curve and both side curves.
            If gmi.B > 0 Then
                gmis.Add(gmi)
                breakers.Add(TryCast(gmi.Curve.Clone(), Line))
                breakers.Add(TryCast(gmi.CLeft.Clone(), Line))
                breakers.Add(TryCast(gmi.CRight.Clone(), Line))
            End If
        Next

        For Each cv In cvs
            If Not cv.Bounds.HasValue Then Continue For

            ' Each curve is cut at every point where it meets any other collected curve. For
            ' example, two crossings give two points and up to three pieces.
            Dim pts As List(Of Point3d) = cv.IntersectWith(cvs.Where(Function(x) x <> cv).ToList(), Intersect.OnBothOperands, 0.001).ToList()
            Dim cvf0 As List(Of Curve) = cv.BreakByPoints(pts)

            ' A single piece means nothing crossed the curve, so the original keeps its id and is
            ' not erased.
            If cvf0.Count = 1 Then
                rtids.Add(cv.ObjectId)
            Else
                ' The longest piece that touches no breaker line is preferred. For example, with
                ' pieces of length 3, 8 and 5 where the 8 crosses a breaker, the 5 is kept.
                Dim cvfck = cvf0.Where(Function(x) Not x.IntersectP(breakers, Intersect.OnBothOperands)).OrderBy(Function(x) x.Length).LastOrDefault
                If cvfck IsNot Nothing Then
                    rtids.Add(cvfck.ToDatabase(tr, btr))
                Else
                    ' When every piece touches a breaker, the longest piece is kept regardless.
                    cvfck = cvf0.OrderBy(Function(x) x.Length).LastOrDefault
                    rtids.Add(cvfck.ToDatabase(tr, btr))
                End If

                cv.Erase(True)
            End If
            ' Pieces that were never added to the database are disposed. The original curve is
            ' excluded from this.
            For Each pc In cvf0
                If pc IsNot cv AndAlso pc.ObjectId.IsNull Then pc.Dispose()
            Next
        Next
        For Each o As DBObject In breakers
            If o IsNot Nothing Then o.Dispose()
        Next
        ' Ids of objects erased by this point are dropped from the result.
        Return rtids.Where(Function(x) Not x.IsErased).ToList
    End Function



End Module
End Namespace

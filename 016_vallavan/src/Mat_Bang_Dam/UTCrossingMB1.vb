' Trims the selected curves on the LA_BT() layer where they cross one another, keeping one piece
' of each. Tagged dimensions in the selection supply guide lines that the kept piece should avoid.
' UT_CrossingTrimMB1 sorts the selection inside one write transaction and passes curves and
' dimensions to RoadBreakInSetsMB1. That function writes replacement pieces into the current space
' and erases the originals. The returned ids hold the tagged dimensions plus the surviving curves.
Imports vallavan.Mat_Bang_Dam
Imports ATTRIB = Autodesk.AutoCAD.DatabaseServices.AttributeReference
Imports CTLR = Autodesk.AutoCAD.DatabaseServices.RotatedDimension
Imports LWP = Autodesk.AutoCAD.DatabaseServices.Polyline
Imports ACCSET = Autodesk.AutoCAD.EditorInput.ObjectSnapModes
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.ApplicationServices
Namespace Mat_Bang_Dam
Module UTCrossingMB1
    Public Function UT_CrossingTrimMB1(ids As List(Of ObjectId)) As ObjectIdCollection
        EDs.Princ("UT_CrossingTrim: ids=" & ids.Count, "")
        Dim doc = Core.Application.DocumentManager.MdiActiveDocument
        Dim db = doc.Database
        Dim ents_tr_id As New ObjectIdCollection
        Using tr = db.TransactionManager.StartTransaction
            Dim btr = TryCast(tr.GetObject(db.CurrentSpaceId, 1), BlockTableRecord)
            Dim ctlrs As New List(Of RotatedDimension)
            Dim curveList As New List(Of Curve)
            Dim ext As New Extents3d


            For Each id In ids.Where(Function(x) Not x.IsErased)
                Dim ent = TryCast(tr.GetObject(id, 1), Entity)
                If ent Is Nothing OrElse Not ent.Bounds.HasValue Then Continue For
                ext.AddExtents(ent.Bounds.Value)
                Dim dbctl = TryCast(ent, RotatedDimension)
                If dbctl IsNot Nothing Then
                    ' Only dimensions carrying MIVELIA.MBD.FOU xdata are used, and their ids also
                    ' go into the result.
                    If dbctl.GetXDataForApplication("MIVELIA.MBD.FOU") IsNot Nothing Then
                        ctlrs.Add(dbctl)
                        ents_tr_id.AddIfs(id)
                    End If
                Else
                    Dim cv = TryCast(ent, Curve)
                    If cv IsNot Nothing AndAlso ent.Layer = LA_BT() Then
                        curveList.Add(cv)
                    End If
                End If
            Next
            ents_tr_id.AddIfs(RoadBreakInSetsMB1(curveList, ctlrs, tr, btr))
            tr.Commit()
        End Using
        Return ents_tr_id
    End Function
    Private Function RoadBreakInSetsMB1(cvs As List(Of Curve), dbsctl As List(Of RotatedDimension), tr As Transaction,
                                     btr As BlockTableRecord) As List(Of ObjectId)
        Dim ents As New List(Of ObjectId)
        Dim cvBreaks As New DBObjectCollection
        Dim mbs As New List(Of MongBang)
        For Each ctl In dbsctl
            Dim mb = MongBang.ReadFrom(ctl)
            If mb.B > 0 Then
                mbs.Add(mb)
                ' A clone that is not a Line becomes Nothing here; the final cleanup loop skips
                ' such entries.
                cvBreaks.Add(TryCast(mb.Curve.Clone, Line))
                cvBreaks.Add(TryCast(mb.CLeft.Clone, Line))
                cvBreaks.Add(TryCast(mb.CRight.Clone, Line))
            End If
        Next
        For Each cv In cvs
            If Not cv.Bounds.HasValue Then Continue For
            ' Cut points are this curve's crossings with every other input curve, at 0.001
            ' tolerance.
            Dim pts = cv.IntersectWith(cvs.Where(Function(x) x <> cv).ToList, 0, 1 / 1000).ToList
            Dim cvs_breaked = cv.BreakByPoints(pts)
            ' When no cut splits the curve, the original stays and its own id is returned.
            If cvs_breaked.Count = 1 Then
                For Each pc In cvs_breaked
                    If pc IsNot cv AndAlso pc.ObjectId.IsNull Then pc.Dispose()
                Next
                ents.Add(cv.ObjectId)
                Continue For
            End If
            ' Example: pieces of length 4, 10 and 6, where the 10 piece crosses a guide line, keep
            ' the 6 piece. If every piece crosses a guide line, the longest piece is kept anyway.
            Dim cmax = cvs_breaked.Where(Function(x) Not x.IntersectP(cvBreaks, 0)).OrderBy(Function(x) x.Length).LastOrDefault
            If cmax IsNot Nothing Then
                ents.Add(cmax.ToDatabase(tr, btr))
            Else
                Dim cvmax = cvs_breaked.OrderBy(Function(x) x.Length).LastOrDefault
                ents.Add(cvmax.ToDatabase(tr, btr))
            End If
            ' Pieces never added to the database are disposed; the added piece now has an id and
            ' is kept.
            For Each pc In cvs_breaked
                If pc IsNot cv AndAlso pc.ObjectId.IsNull Then pc.Dispose()
            Next

            cv.Erase(True)
        Next
        For Each o As DBObject In cvBreaks
            If o IsNot Nothing Then o.Dispose()
        Next
        ' Ids erased by the time of return are dropped from the result.
        Return ents.Where(Function(x) Not x.IsErased()).ToList
    End Function
End Module
End Namespace

' Trims crossing curves in a selection of an AutoCAD drawing. UT_CrossingTrimMB opens the selected
' entities in one transaction. It collects tagged rotated dimensions and tagged curves on the
' LA_BT layer, then passes both to RoadBreakInSetsMB. That function splits each curve where it
' meets the others and keeps only its longest piece. Both functions share the caller's transaction
' and current-space record, so new pieces and erasures take effect only when UT_CrossingTrimMB
' commits.
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.Colors
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.Runtime
Imports sxcad.ObjectIdExtensions
Imports sxcad.Curves
Imports sxcad.EDs
Imports sxcad.DatabaseExtentstions


Namespace Mat_Bang_Dam
Module UTCrossingMB

    Public Function UT_CrossingTrimMB(ids As List(Of ObjectId)) As ObjectIdCollection
        Princ("UT_CrossingTrim: ids=" & ids.Count, "")
        Dim doc As Document = Core.Application.DocumentManager.MdiActiveDocument
        Dim db As Database = doc.Database
        Dim sl As New ObjectIdCollection
        Using tr As Transaction = db.TransactionManager.StartTransaction
            Dim cs = TryCast(tr.GetObject(db.CurrentSpaceId, OpenMode.ForWrite), BlockTableRecord)
            Dim dimDoors As List(Of RotatedDimension) = New List(Of RotatedDimension)()
            Dim CurvesCutted As New List(Of Curve)()
            Dim ext As New Extents3d()
            ' Erased ids are skipped before opening, and entities without bounds are skipped
            ' before any type checks.
            For Each id As ObjectId In ids.Where(Function(x) x.IsErased = False)
                Dim ent = TryCast(tr.GetObject(id, OpenMode.ForWrite), Entity)
                If ent Is Nothing OrElse Not ent.Bounds.HasValue Then
                    Continue For
                Else
                    ext.AddExtents(ent.Bounds.Value)
                End If

                Dim [dim] = TryCast(ent, RotatedDimension)

                If [dim] IsNot Nothing Then
                    ' Only dimensions carrying the MIVELIA.MBD.FOU xdata are collected, and their
                    ' ids go straight into the returned collection.
                    If [dim].GetXDataForApplication("MIVELIA.MBD.FOU") IsNot Nothing Then
                        dimDoors.Add([dim])
                        sl.AddIfs(id)
                    End If
                Else
                    Dim cvt = TryCast(ent, Curve)
                    ' A curve qualifies only when it is on the LA_BT layer and also carries the
                    ' MIVELIA.MBD.FOU.MIA xdata.
                    If cvt IsNot Nothing AndAlso cvt.Layer = LA_BT() AndAlso cvt.GetXDataForApplication("MIVELIA.MBD.FOU.MIA") IsNot Nothing Then
                        CurvesCutted.Add(cvt)
                    End If
                End If
            Next
            sl.AddIfs(RoadBreakInSetsMB(CurvesCutted, dimDoors, tr, cs))

            tr.Commit()


        End Using
        Return sl
    End Function




    Public Function RoadBreakInSetsMB(ByVal cvs As List(Of Curve), ByVal dbsctl As List(Of RotatedDimension), tr As Transaction, btr As BlockTableRecord) As List(Of ObjectId)
        Dim ids_sl As New List(Of ObjectId)
        Dim Lines As New List(Of Curve)
        Dim MBs As New List(Of MongBang)
        For Each dim_Ctl In dbsctl
            Dim mb = MongBang.ReadFrom(dim_Ctl)
            ' Dimensions whose read B or H is zero or negative are dropped.
            If mb.B > 0 AndAlso mb.H > 0 Then
                MBs.Add(mb)
                Lines.Add(TryCast(mb.Curve.Clone, Line))
            End If
        Next
        Dim pts As New List(Of Point3d)
        For Each cv In cvs
            If Not cv.Bounds.HasValue Then Continue For

            ' Each curve is intersected with every other collected curve, requiring the point to
            ' lie on both, within a 0.001 tolerance.
            Dim ipts = Curves.IntersectWith(cv, cvs.Where(Function(x) x <> cv).ToList, Intersect.OnBothOperands, 0.001).ToList
            Dim subCvs = BreakByPoints(cv, ipts)
            If subCvs.Count = 1 Then
                ids_sl.Add(cv.ObjectId)
            Else
                ' If the break yields pieces of lengths 2, 5 and 3, only the 5-long piece is added
                ' to btr, and the original is erased.
                Dim cvI = subCvs.OrderBy(Function(x) Length(x)).LastOrDefault()
                ids_sl.Add(cvI.ToDatabase(tr, btr))
                cv.Erase(True)
            End If
        Next
        ' Erased originals are filtered out, so the caller gets only ids still present.
        Return ids_sl.Where(Function(x) x.IsErased = False).ToList
    End Function


End Module
End Namespace

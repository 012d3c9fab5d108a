' Splits tagged wall curves where they cross one another in the current space, keeping only the
' longest piece of each. UT_CrossingTrimW opens the given entities in one transaction and sorts
' them into tagged rotated dimensions and tagged break curves. It passes both lists to
' RoadBreakInSetsW, which writes the replacement pieces into the same space record. The
' transaction commits only after that step, so the new pieces and the erasures are saved together.
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports vallavan.Mat_Bang_Dam

Namespace Mat_Bang_Tuong
Module UTCrossingW

    Public Function UT_CrossingTrimW(ids As List(Of ObjectId)) As ObjectIdCollection
        EDs.Princ($"UT_CrossingTrim: ids={ids.Count}", "")

        Dim doc As Document = Core.Application.DocumentManager.MdiActiveDocument
        Dim db = doc.Database
        Dim results = New ObjectIdCollection()

        Using tr As Transaction = db.TransactionManager.StartTransaction()
            Dim btr = TryCast(tr.GetObject(db.CurrentSpaceId, OpenMode.ForWrite), BlockTableRecord)
            Dim skDims As New List(Of RotatedDimension)
            Dim skLines As New List(Of Curve)
            Dim extLsts As New Extents3d
            ' Erased ids are skipped before opening, and entities without bounds are skipped
            ' after.
            For Each id As ObjectId In ids.Where(Function(x) Not x.IsErased)
                Dim obj As Entity = TryCast(tr.GetObject(id, OpenMode.ForWrite), Entity)
                If obj Is Nothing OrElse obj.Bounds.HasValue = False Then Continue For
                extLsts.AddExtents(obj.Bounds.Value)

                Dim RD As RotatedDimension = TryCast(obj, RotatedDimension)
                ' Dimensions count only when they carry the vallaVan.MBT.BEA data, and their ids
                ' go straight into the returned collection.
                If RD IsNot Nothing Then
                    If RD.GetXDataForApplication("vallaVan.MBT.BEA") IsNot Nothing Then ' ktra ID xem phải ID của đối tượng cần tìm k
                        skDims.Add(RD)
                        results.AddIfs(id)
                    End If
                Else
                    Dim BREAK_LINE As Curve = TryCast(obj, Curve)
                    ' A curve counts as a break line only when it is on the LA_BT layer and
                    ' carries the vallaVan.MBT.BEA.MIA data.
                    If BREAK_LINE IsNot Nothing AndAlso BREAK_LINE.Layer = LA_BT() Then
                        If BREAK_LINE.GetXDataForApplication("vallaVan.MBT.BEA.MIA") IsNot Nothing Then
                            skLines.Add(BREAK_LINE)
                        End If
                    End If
                End If
            Next

            results.AddIfs(RoadBreakInSetsW(skLines, skDims, tr, btr))

            tr.Commit()
        End Using

        Return results

    End Function


    Private Function RoadBreakInSetsW(cvs As List(Of Curve), dbsctl As List(Of RotatedDimension), tr As Transaction, btr As BlockTableRecord) As List(Of ObjectId)
        Dim results As New List(Of ObjectId)
        Dim BREAK_LINES As New List(Of Curve)
        Dim BSCTL As New List(Of WallInfor)
        For Each RD As RotatedDimension In dbsctl
            Dim D As WallInfor = WallInfor.ReadFrom(RD)
            If D.B > 0 AndAlso D.H > 0 Then
                BSCTL.Add(D)
                BREAK_LINES.Add(TryCast(D.Curve.Clone, Line))
            End If

        Next

        Dim lstP3Ds As New List(Of Point3d)

        For Each cv In cvs
            If cv.Bounds.HasValue = False Then Continue For

            ' Each curve is intersected with every other collected break curve at a 0.001
            ' tolerance, so a curve that crosses nothing gives no points.
            Dim Points As List(Of Point3d) = cv.IntersectWith(cvs.Where(Function(x) x <> cv).ToList, Intersect.OnBothOperands, 0.001).ToList

            Dim pieces As List(Of Curve) = cv.BreakByPoints(Points)
            ' A single piece means nothing split the curve, so the original object is kept
            ' unchanged.
            If pieces.Count = 1 Then
                results.Add(cv.ObjectId)
                Continue For
            End If
            ' Keeps the longest piece: a curve 10 long crossed 3 from its start gives pieces of 3
            ' and 7, and only the 7-long piece is written to the database while the other is
            ' disposed.
            Dim r As Curve = pieces.OrderBy(Function(x) x.Length).LastOrDefault
            results.Add(r.ToDatabase(tr, btr))
            For Each p As Curve In pieces.Where(Function(x) x IsNot r)
                p.Dispose()
            Next
            ' The original is erased only after its replacement has been added, and the final
            ' filter drops any erased id still in the list.
            cv.Erase(True)

        Next


        For Each bl As Curve In BREAK_LINES
            bl?.Dispose()
        Next

        Return results.Where(Function(x) Not x.IsErased).ToList
    End Function

End Module
End Namespace

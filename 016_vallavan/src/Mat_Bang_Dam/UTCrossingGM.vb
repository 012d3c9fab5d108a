' Trims crossing tie-beam outline curves so that each keeps only its longest piece.
' UT_CrossingTrimGM sorts the given ids into GM rotated dimensions and MIA outline curves within
' one transaction. It then hands the curves to RoadBreakInSetsGM, which breaks them against each
' other and writes replacements into the current space. The surviving ids of both sets are
' returned.
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry


Namespace Mat_Bang_Dam
Module UTCrossingGM
    ''' <summary>
    ''' Collects tie-beam dimensions carrying MIVELIA.MBD.GM data and MIA outline curves on the LA_BT
    ''' layer, trims the crossing curves, and returns the dimension ids plus the ids of the curves
    ''' that remain. Already-erased ids are skipped.
    ''' </summary>
    <System.Runtime.CompilerServices.Extension>
    Public Function UT_CrossingTrimGM(ids As List(Of ObjectId)) As ObjectIdCollection
        Princ("UT_CrossingTrim: ids=" & ids.Count, "")
        Dim doc As Document = Application.DocumentManager.MdiActiveDocument
        Dim db As Database = doc.Database
        Dim _ret As New ObjectIdCollection
        Using tr = db.TransactionManager.StartTransaction
            Dim btr As BlockTableRecord = TryCast(tr.GetObject(db.CurrentSpaceId, OpenMode.ForWrite), BlockTableRecord)

            Dim dbsctl As New List(Of RotatedDimension)
            Dim cvs As New List(Of Curve)
            Dim extbtr As New Extents3d
            ' Entities are opened for write because trimmed curves are erased later in the same
            ' transaction.
            For Each id In ids.Where(Function(x) Not x.IsErased)

                Dim entc As Entity = TryCast(tr.GetObject(id, OpenMode.ForWrite), Entity)
                If entc Is Nothing OrElse Not entc.Bounds.HasValue Then Continue For
                extbtr.AddExtents(entc.Bounds.Value)
                If TypeOf entc Is RotatedDimension Then
                    Dim rd As RotatedDimension = entc
                    If rd.GetXDataForApplication("MIVELIA.MBD.GM") IsNot Nothing Then
                        dbsctl.Add(rd)
                        _ret.AddIfs(id)
                    End If

                ElseIf TypeOf entc Is Curve Then
                    Dim cv As Curve = entc
                    If cv.Layer = LA_BT() Then
                        If cv.GetXDataForApplication("MIVELIA.MBD.GM.MIA") IsNot Nothing Then
                            cvs.Add(cv)
                        End If

                    End If
                End If
            Next

            ' Curve results are appended after the dimension ids.
            _ret.AddIfs(RoadBreakInSetsGM(cvs, dbsctl, tr, btr))
            tr.Commit()
        End Using
        Return _ret

    End Function
    Private Function RoadBreakInSetsGM(cvs As List(Of Curve), dbsctl As List(Of RotatedDimension), tr As Transaction, btr As BlockTableRecord) As List(Of ObjectId)
        Dim _ret As New List(Of ObjectId)
        Dim cvsbreak As New List(Of Curve)
        Dim gms As New List(Of GiangMong)
        For Each rd In dbsctl
            Dim gm = GiangMong.ReadFrom(rd)
            If gm.B > 0 AndAlso gm.H > 0 Then
                gms.Add(gm)
                cvsbreak.Add(TryCast(gm.Curve.Clone, Line))
            End If
        Next
        Dim IntersectionPoints As New List(Of Point3d)
        For Each cvi In cvs
            If Not cvi.Bounds.HasValue Then Continue For

            ' Intersections are taken against all other collected curves at a 0.001 tolerance.
            ' Originals stay in cvs after being erased, so later curves are still cut against
            ' their full original shape.
            Dim IsPs As IEnumerable(Of Point3d) = Curves.IntersectWith(cvi, cvs.Where(Function(x) x <> cvi).ToList, Intersect.OnBothOperands, 0.001)
            Dim cutcvs As List(Of Curve) = Curves.BreakByPoints(cvi, IsPs.ToList)
            ' A single piece means the curve was not split, so the original is kept. Otherwise,
            ' for a 10-unit line crossed at 3, the pieces are 3 and 7, the 7-unit piece is added
            ' to the drawing and the original is erased.
            If cutcvs.Count = 1 Then
                _ret.Add(cvi.ObjectId)
            Else
                Dim cvmax = cutcvs.OrderBy(Function(x) x.Length).LastOrDefault
                _ret.Add(cvmax.ToDatabase(tr, btr))
                cvi.Erase(True)
            End If
        Next

        ' Drops ids whose objects are erased by the end of the loop.
        Return _ret.Where(Function(x) Not x.IsErased).ToList

    End Function
End Module
End Namespace

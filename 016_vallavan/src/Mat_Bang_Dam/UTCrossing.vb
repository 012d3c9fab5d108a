' Cuts beam outline curves where they cross one another and drops the pieces that lie inside a
' beam's body. UT_CrossingTrim opens the given ids for write and sorts them into beam dimensions
' carrying MIVELIA.MBD.BEA XData and curves on the LA_BT() layer. It then hands both lists to
' RoadBreakInSets inside the same transaction. RoadBreakInSets breaks each curve at its crossings
' and uses BeamBodyContains to decide which pieces to discard. It writes the kept pieces to the
' current space and erases the curve they came from. The returned ids are the beam dimensions
' followed by the surviving or newly created curves.
Imports vallavan.Mat_Bang_Dam
Imports Autodesk.AutoCAD.ApplicationServices.Application
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.Windows
Imports Autodesk.AutoCAD.Runtime
Imports System.Windows.Forms
Imports Microsoft.Win32
Namespace Mat_Bang_Dam
Friend Module UTCrossing
    Public Function UT_CrossingTrim(ByVal ids As List(Of ObjectId)) As ObjectIdCollection
        EDs.Princ("UT_CrossingTrim: ids=" & ids.Count, "")
        Dim doc As Document = Core.Application.DocumentManager.MdiActiveDocument
        Dim db As Database = doc.Database
        Dim resultIds As New ObjectIdCollection()
        Using tr As Transaction = db.TransactionManager.StartTransaction()
            ' The current space is opened for write because RoadBreakInSets appends the kept
            ' pieces to it.
            Dim btr = TryCast(tr.GetObject(db.CurrentSpaceId, OpenMode.ForWrite), BlockTableRecord)

            Dim beamDimensions As New List(Of RotatedDimension)
            Dim breakedInCvs As New List(Of Curve)
            Dim indents = New Extents3d
            ' Only dimensions with MIVELIA.MBD.BEA XData count as beams, and only curves on the
            ' LA_BT() layer are split.
            For Each id In ids.Where(Function(x) Not x.IsErased)
                Dim ent = TryCast(tr.GetObject(id, OpenMode.ForWrite), Entity)
                ' Entities without bounds are skipped and are neither split nor returned.
                If ent Is Nothing OrElse ent.Bounds Is Nothing Then
                    Continue For
                End If
                indents.AddExtents(ent.Bounds.Value)
                Dim [dim] = TryCast(ent, RotatedDimension)
                If Not [dim] Is Nothing Then
                    If Not ([dim].GetXDataForApplication("MIVELIA.MBD.BEA") Is Nothing) Then
                        beamDimensions.Add([dim])
                        resultIds.AddIfs(id)
                    End If
                Else
                    Dim cv = TryCast(ent, Curve)
                    If Not cv Is Nothing AndAlso cv.Layer = LA_BT() Then
                        breakedInCvs.Add(cv)
                    End If
                End If
            Next
            ' Curve ids are appended after the dimension ids, in the same transaction, so a single
            ' Commit saves both the new pieces and the erasures.
            resultIds.AddIfs(RoadBreakInSets(breakedInCvs, beamDimensions, tr, btr))
            tr.Commit()
        End Using
        Return resultIds
    End Function

    Public Function RoadBreakInSets(cvs As List(Of Curve),
                                     dbsctl As List(Of RotatedDimension),
                                     tr As Transaction, btr As BlockTableRecord) As List(Of ObjectId)
        Dim ids = New List(Of ObjectId)
        Dim bis = New List(Of BeamInfor)
        For Each dbs In dbsctl
            Dim fo = BeamInfor.ReadFrom(dbs)
            ' Beams with zero or negative width or height are not used for trimming.
            If fo.B > 0 AndAlso fo.H > 0 Then
                bis.Add(fo)
            End If
        Next
        Dim mgd = New Dictionary(Of Curve, List(Of Curve))
        For Each cv In cvs
            If Not cv.Bounds.HasValue Then
                Continue For
            End If
            ' The crossing points are taken against every other curve in the set, with a tolerance
            ' of 0.001.
            Dim pts = Curves.IntersectWith(cv, cvs.Where(Function(x) x <> cv).ToList(), Intersect.OnBothOperands, 0.001).ToList()
            Dim brokenCvs = Curves.BreakByPoints(cv, pts)
            ' A curve that breaks into one piece has no crossing. It is kept unchanged, and a
            ' Nothing entry means the original id is returned.
            If brokenCvs.Count = 1 Then
                mgd(cv) = Nothing
                Continue For
            End If
            Dim rsbi = New List(Of BeamInfor)()
            For Each tmp In cvs.Where(Function(x) x <> cv AndAlso
                                          Curves.IntersectWith(cv, New List(Of Curve) From {x}, Intersect.OnBothOperands, 0.001).Count > 0)
                ' A crossing curve is matched to a beam through the first id in its
                ' MIVELIA.MBD.BEA.MIA XData.
                Dim bi = bis.FirstOrDefault(Function(x) x.ObjectId = Xdatas.IDNth(tmp, 1, "MIVELIA.MBD.BEA.MIA"))
                If Not bi Is Nothing AndAlso Not bi.Curve Is Nothing Then
                    rsbi.Add(bi)
                End If
            Next
            Dim cvsMg As List(Of Curve) = New List(Of Curve)()
            Dim bakDelete As Boolean = False
            ' When no crossing curve matches a beam, only the longest piece survives. For example,
            ' pieces of length 2, 5 and 3 leave just the 5, and the original curve is replaced.
            If rsbi.Count = 0 Then
                cvsMg.Add(brokenCvs.OrderByDescending(Function(x) Curves.Length(x)).First())
                bakDelete = True
            Else
                For Each tmp In brokenCvs
                    ' Pieces shorter than 0.01 are discarded without forcing a replacement.
                    If Curves.Length(tmp) < 0.01 Then
                        Continue For
                    End If
                    If rsbi.Any(Function(bi) BeamBodyContains(tmp, bi)) Then
                        bakDelete = True
                    Else
                        cvsMg.Add(tmp)
                    End If
                Next
                ' If every piece fell inside a beam body, the longest piece is still kept so that
                ' the curve does not vanish.
                If cvsMg.Count = 0 Then
                    cvsMg.Add(brokenCvs.OrderByDescending(Function(x) Curves.Length(x)).First())
                    bakDelete = True
                End If
            End If
            If bakDelete Then
                mgd(cv) = cvsMg
            Else
                mgd(cv) = Nothing
            End If
            For Each tmp In brokenCvs
                ' Pieces that will not be written to the database are disposed here, since they
                ' were never added to it.
                If Not (bakDelete AndAlso cvsMg.Contains(tmp)) AndAlso tmp.ObjectId.IsNull Then tmp.Dispose()
            Next
        Next
        ' Replacement and erasure wait until every curve has been measured, so later intersection
        ' tests still see the original curves.
        For Each md In mgd
            Dim mothercv = md.Key
            Dim subcvs = md.Value
            If subcvs Is Nothing Then
                ids.Add(mothercv.ObjectId)
            Else
                For Each tmp In subcvs
                    ids.Add(tmp.ToDatabase(tr, btr))
                Next
                ' The original curve is erased only after its kept pieces have been added.
                mothercv.Erase(True)
            End If
        Next
        ' Erased ids are filtered out of the result.
        Return ids.Where(Function(x) Not x.IsErased).ToList()
    End Function
    ''' <summary>
    ''' Measures the distance from the piece's midpoint to the infinite line through the beam's Line
    ''' as the length of unit direction × (midpoint − start). For a beam from (0,0) to (1000,0) with
    ''' B = 300, a midpoint at (500,120) is 120 away, which is less than 150, so the result is True.
    ''' Beams drawn as anything other than a Line return False, and so do degenerate beams shorter
    ''' than 0.001.
    ''' </summary>
    Private Function BeamBodyContains(ByVal seg As Curve, ByVal bi As BeamInfor) As Boolean
        Dim cv = TryCast(bi.Curve, Line)
        If cv Is Nothing Then
            Return False
        End If
        Dim v = cv.StartPoint.GetVectorTo(cv.EndPoint)
        If v.Length < 0.001 Then
            Return False
        End If
        Dim pt = seg.GetPointAtDist(Curves.Length(seg) / 2)
        Dim vn = v.GetNormal()
        vn = vn.CrossProduct(cv.StartPoint.GetVectorTo(pt))
        Dim dist = vn.Length
        Return dist < bi.B / 2
    End Function

End Module
End Namespace

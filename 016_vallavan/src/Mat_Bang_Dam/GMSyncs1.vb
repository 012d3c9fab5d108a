' Removes connector curves linked to one GiangMong and reshapes the curves that touched them.
' Connectors are chosen when their first XData id matches `ctl` and they lie near `ctl`'s curve.
' Each neighbour that meets a connector at exactly one end is redrawn as a straight segment and
' extended back toward that joint before the connector is erased.
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry

Namespace Mat_Bang_Dam
Module GMSyncs1
    Private Sub TryToDeleteConnections1(ctl As GiangMong, ByRef miascvs As List(Of Curve), rds As List(Of GiangMong))

        ' The search radius comes from the widest member of `rds` plus 100, then doubled. An empty
        ' `rds` makes Max throw.
        Dim maxw = rds.Max(Function(x) x.W + 100)
        For Each cv In miascvs.Where(Function(x) Xdatas.IDNth(x, 1, "") = ctl.ObjectId _
                                                 AndAlso TimGiaoCat.MinDist(Curves.MidPoint(x), ctl.Curve, False) < 2 * maxw)
            For Each cvi In miascvs.Where(Function(x) Not x.IsErased AndAlso x <> cv AndAlso x.IsConnectedTo(cv, 1))

                ' Only the neighbour's endpoints lying on the connector within 0.1 are kept. A
                ' count of exactly one means a single end touches it, so the neighbour keeps its
                ' far endpoint as the other end.
                Dim ptck As List(Of Point3d) = New List(Of Point3d) From {cvi.StartPoint, cvi.EndPoint}.Where(Function(x) MinDist(x, cv, False).Eq(0, 0.1)).ToList

                If ptck.Count = 1 Then
                    Dim pt1 As Point3d = ptck(0)
                    Dim opt1 As Point3d = pt1.Far(cvi.StartPoint, cvi.EndPoint)
                    cvi.Set(New Point3dCollection({pt1, opt1}), Nothing)

                    Dim gmstep As GiangMong = rds.FirstOrDefault(Function(x) x.ObjectId = Xdatas.IDNth(cvi, 1, ""))
                    If gmstep IsNot Nothing Then
                        ' When the neighbour belongs to a GiangMong, the target moves to that
                        ' GiangMong's nearer curve end. It is then projected onto the neighbour's
                        ' extended line, so the extension stays collinear.
                        pt1 = pt1.Near(gmstep.Curve.StartPoint, gmstep.Curve.EndPoint).GetClosestPointTo(cvi, True)
                    End If

                    'extend
                    cvi.MCRTryExtend(pt1)
                End If
            Next

            cv.Erase(True)
        Next
    End Sub
End Module
End Namespace

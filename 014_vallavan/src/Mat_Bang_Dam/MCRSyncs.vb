' Applies edited beam properties to the selected dimensions and rebuilds their curves. MCRSync
' takes the selection and locks the document around RMC_Update. For each selected rotated
' dimension, RMC_Update first erases its tagged curves through TryToDeleteConnections. It reshapes
' the curves that touched those erased curves. It then overwrites the dimension's fields and text.
' Last, it calls MCR_apply to regenerate curves, still inside its own open transaction.
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry

Namespace Mat_bang_dam
Module MCRSyncs
    Public Sub MCRSync(ByVal beam As BeamInfor)
        Dim ids As List(Of ObjectId) = MyCommands.taodamwpf.SelectedSet

        Princ(vbLf & "MCRSync: Preparing to Sync: ids=" & ids.Count)
        If ids.Count <= 0 Then
            Exit Sub
        End If
        Dim activeDoc As Document = EDs.DOC()
        ' The lock covers the whole update, including the nested MCR_apply run.
        Using activeDoc.LockDocument
            RMC_Update(ids, beam)
        End Using
    End Sub
    Public Function RMC_Update(ByVal IDS As List(Of ObjectId), ByVal beam As BeamInfor) As Dictionary(Of BeamInfor, ObjectIdCollection)
        Dim ed As Editor = Curs.Editor
        ' Unlike MCR_apply's lookup, arcs are included here, so curved pieces can be trimmed too.
        Dim miaids As List(Of ObjectId) = EDs.SelectAll(ed, {0, "*LINE,ARC", -3, 1001, "MIVELIA.MBD.BEA.MIA"})
        Dim ctlids As List(Of ObjectId) = EDs.SelectAll(ed, {0, "*DIMENSION", -3, 1001, "MIVELIA.MBD.BEA"})
        Dim bm3ids As List(Of ObjectId) = New List(Of ObjectId)
        Dim mchagkot As Dictionary(Of BeamInfor, ObjectIdCollection) = New Dictionary(Of BeamInfor, ObjectIdCollection)
        Dim rdtemp As RotatedDimension = Nothing
        Dim cvs As List(Of Curve)
        Dim bds As List(Of BeamInfor)
        Using trans As Transaction = HostApplicationServices.WorkingDatabase.TransactionManager.StartTransaction
            ' Opened for write because TryToDeleteConnections reshapes and erases these curves.
            cvs = DBObjectCollections.ToList(Of Curve)(miaids, trans, OpenMode.ForWrite, Nothing)
            bds = New List(Of BeamInfor)
            For Each id As ObjectId In ctlids
                Dim rd As RotatedDimension = TryCast(trans.GetObject(id, OpenMode.ForRead), RotatedDimension)
                If rd IsNot Nothing AndAlso rd.Measurement > 1 Then
                    bds.Add(BeamInfor.ReadFrom(rd))
                End If
            Next

            For Each ID As ObjectId In IDS
                ' The extra arguments open erased objects and objects on locked layers.
                Dim ent As Entity = TryCast(trans.GetObject(ID, OpenMode.ForWrite, True, True), Entity)
                If ent Is Nothing OrElse Not ent.Bounds.HasValue Then
                    Continue For
                End If

                rdtemp = TryCast(ent, RotatedDimension)
                If rdtemp IsNot Nothing Then
                    Dim bf As BeamInfor = BeamInfor.ReadFrom(rdtemp)

                    TryToDeleteConnections(bf, cvs, bds)
                    ' Computed before any override, so it records whether height or width really
                    ' change (tolerance 0.1).
                    Dim ltxt As Boolean = (Not Eq(beam.H, bf.H, 0.1) OrElse Not Eq(beam.B, bf.B, 0.1))


                    ' Only non-empty or positive fields override; with beam.B = 0 and bf.B = 300,
                    ' width stays 300.
                    If beam.Name <> "" Then bf.Name = beam.Name
                    If beam.B > 0 Then bf.B = beam.B
                    If beam.H > 0 Then bf.H = beam.H
                    If beam.Dx <> bf.Dx AndAlso Not beam.Dx.Any("varies") Then
                        bf.Dx = beam.Dx
                    End If
                    If bf.B > 0 AndAlso bf.H > 0 OrElse ltxt Then
                        rdtemp.DimensionText = bf.GetTXT
                    End If
                    ' Writes the merged values back onto the dimension before MCR_apply reads it
                    ' again.
                    bf.SaveTo(rdtemp)
                End If
            Next
            ' Runs as a nested transaction; its work is only final when the commit below succeeds.
            MCR_apply(IDS.ToCollection, True)

            trans.Commit()
        End Using
        Return mchagkot
    End Function

    Public Sub TryToDeleteConnections(ByVal ctl As BeamInfor, ByRef miascvs As List(Of Curve),
                                      ByVal rds As List(Of BeamInfor))
        ' Targets this dimension's curves whose midpoint lies within 1000 of the beam curve.
        For Each micam As Autodesk.AutoCAD.DatabaseServices.Curve In miascvs.Where(Function(x) Xdatas.IDNth(x, 1, "") = ctl.ObjectId AndAlso TimGiaoCat.MinDist(x.MidPoint(), ctl.Curve, False) < 1000)


            ' Erased curves are skipped, so curves already removed for an earlier dimension are
            ' not reshaped.
            For Each mica As Autodesk.AutoCAD.DatabaseServices.Curve In miascvs.Where(Function(x) Not x.IsErased AndAlso x <> micam AndAlso x.IsConnectedTo(micam, 1))
                Dim pts As List(Of Autodesk.AutoCAD.Geometry.Point3d) = (New List(Of Point3d) From {mica.StartPoint, mica.EndPoint}).Where(Function(x) Eq(TimGiaoCat.MinDist(x, micam, False), 0, 0.1)).ToList
                ' Only a curve touching at one end is adjusted; one lying along micam at both ends
                ' is left alone.
                If pts.Count = 1 Then
                    Dim pt As Point3d = pts(0)
                    Dim pt1 As Point3d = pt.Far(mica.StartPoint, mica.EndPoint)
                    mica.Set(New Point3dCollection From {pt, pt1}, Nothing)

                    Dim nbr As BeamInfor = rds.FirstOrDefault(Function(x) x.ObjectId = Xdatas.IDNth(mica, 1, ""))
                    If nbr IsNot Nothing Then
                        ' If the touching curve belongs to a known beam, the target point moves to
                        ' that beam's near end, projected onto the curve.
                        pt = pt.Near(nbr.Curve.StartPoint, nbr.Curve.EndPoint).GetClosestPointTo(mica, True)
                    End If
                    mica.MCRTryExtend(pt)
                End If
            Next
            ' Erased only after its neighbours are handled, since they are measured against it.
            micam.Erase(True)
        Next

    End Sub
End Module
End Namespace

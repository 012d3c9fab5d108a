' Turns selected rotated dimensions into pairs of side curves and then tidies how those curves
' meet. MCR_apply keeps dimensions measuring at least 10 whose width is above 1, and gets two
' curves for each from GetOffsetBeam. It puts the curves on layer LA.BT, tags each with the source
' dimension's handle, and adds them to the current space. After committing, it can add
' neighbouring dimensions and their tagged curves through GetMIAAndCTLbyCTL. It then hands
' everything to the crossing-trim and extend steps.
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.ApplicationServices.Core
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.Runtime
Imports vallavan.Mat_Bang_Dam
Imports sxcad.MyCommands

Namespace Mat_bang_dam
Module MCRApply
    Public Function MCR_apply(ByVal ids As Autodesk.AutoCAD.DatabaseServices.ObjectIdCollection, ByVal find_outside As Boolean) As List(Of ObjectId)
        Dim la As String = "LA.BT"

        Dim lret As New List(Of ObjectId)

        Dim doc As Document = Core.Application.DocumentManager.MdiActiveDocument
        Dim db As Database = doc.Database

        Princ("MCR_apply: ids=" & ids.Count)
        If ids.Count < 1 Then Return lret
        Using trans As Transaction = doc.TransactionManager.StartTransaction
            ' New curves are appended to whichever space is current, model or paper.
            Dim cs As BlockTableRecord = TryCast(trans.GetObject(db.CurrentSpaceId, OpenMode.ForWrite), BlockTableRecord)
            For Each id As ObjectId In ids
                Dim rd As RotatedDimension = TryCast(trans.GetObject(id, OpenMode.ForWrite), RotatedDimension)
                ' Same guard as GetOffsetBeam, so a dimension passing here is never skipped there
                ' for size.
                If rd Is Nothing OrElse Not rd.Bounds.HasValue OrElse rd.Measurement < 10 Then
                    Continue For
                End If

                Dim bf As BeamInfor = BeamInfor.ReadFrom(rd)

                If bf.B <= 1 Then
                    Continue For
                End If

                ' The dimension itself goes into the result even if no curves follow, so the list
                ' mixes dimensions and curves.
                lret.Add(id)
                Dim lmc As Boolean = False

                If lmc Then
                    Markup(bf.Curve.ConvertToList, MarkupOverrides.MarkupHow.Highlight, MarkupOverrides.ClearWhen.AnyCommand)
                    Markup(bf.CLeft.ConvertToList, MarkupOverrides.MarkupHow.Highlight, MarkupOverrides.ClearWhen.AnyCommand)
                    Markup(bf.CRight.ConvertToList, MarkupOverrides.MarkupHow.Highlight, MarkupOverrides.ClearWhen.AnyCommand)
                    Continue For
                End If

                Dim cvs As List(Of Curve) = GetOffsetBeam(rd)
                If ids.Count < 3 Then
                    Princ("MCR_apply: cvs=" & cvs.Count)
                End If
                ' GetOffsetBeam returns either none or exactly two curves; anything else is
                ' skipped.
                If cvs.Count <> 2 Then
                    Continue For
                End If
                For Each cv As Curve In cvs
                    ' Colour index 256 is ByLayer, so the curves take the LA.BT layer colour.
                    cv.ColorIndex = 256
                    Tbls.SetLayer(cv, la)
                    ' This tag links the curve back to its dimension; GetMIAAndCTLbyCTL and
                    ' TryToDeleteConnections select and match curves through it.
                    Xdatas.AddXdata(cv, "MIVELIA.MBD.BEA.MIA", rd.Handle)
                    ' AppendEntity gives the new id, and AddNewlyCreatedDBObject must follow
                    ' inside the same transaction or the curve is not kept.
                    lret.Add(cs.AppendEntity(cv))
                    trans.AddNewlyCreatedDBObject(cv, True)
                Next
            Next
            ' Committing first means the trim and extend steps below work on curves already in the
            ' database.
            trans.Commit()
        End Using
        If find_outside Then
            lret.AddIfs(GetMIAAndCTLbyCTL(ids.ToList))
        End If
        ' The trim receives dimension ids too, plus any neighbours when find_outside is set.
        Dim kqs As ObjectIdCollection = UTCrossing.UT_CrossingTrim(lret)
        FCExtends.FCIDS(kqs, find_outside)

        NoiDauDamConsole.FillTheConsole(ids.ToList)

        Return lret
    End Function
    ''' <summary>
    ''' For each given dimension, collects it, every tagged dimension whose extension-line points
    ''' come near it, and the tagged curves belonging to those neighbours.
    ''' </summary>
    Public Function GetMIAAndCTLbyCTL(ByVal idsctl As List(Of ObjectId)) As List(Of ObjectId)
        Dim lret As New List(Of ObjectId)

        If idsctl.Count = 0 Then Return lret

        Dim ed As Editor = Curs.Editor

        ' DXF filter: code 0 is the entity type, -3 with 1001 requires xdata under the named
        ' application.
        Dim ctls As List(Of ObjectId) = EDs.SelectAll(ed, {0, "*DIMENSION", -3, 1001, "MIVELIA.MBD.BEA"})
        Dim mias As List(Of ObjectId) = EDs.SelectAll(ed, {0, "*LINE", -3, 1001, "MIVELIA.MBD.BEA.MIA"})

        Dim mcbmcs As New List(Of Autodesk.AutoCAD.Geometry.Point3dCollection)
        ' The earlier empty check keeps idsctl(0) valid; all ids are assumed to share this
        ' database.
        Using trans As Transaction = idsctl(0).Database.TransactionManager.StartTransaction
            Dim mctls As New Dictionary(Of ObjectId, ObjectId)
            Dim trids As New List(Of RotatedDimension)
            For Each id As ObjectId In mias
                Dim mia As Autodesk.AutoCAD.DatabaseServices.Curve = TryCast(trans.GetObject(id, OpenMode.ForRead), Autodesk.AutoCAD.DatabaseServices.Curve)
                If mia IsNot Nothing AndAlso mia.Length > 0 Then
                    If mia.GetXDataForApplication("MIVELIA.MBD.BEA.MIA") IsNot Nothing Then
                        Dim ctl As ObjectId = Xdatas.IDNth(mia, 1, "MIVELIA.MBD.BEA.MIA")
                        ' Curves whose linked dimension is null or erased are left out of the
                        ' curve-to-dimension map.
                        If ctl <> ObjectId.Null AndAlso Not ctl.IsErased Then
                            mctls.Add(id, ctl)
                        End If
                    End If
                End If
            Next
            For Each id As ObjectId In ctls
                Dim rd As RotatedDimension = TryCast(trans.GetObject(id, OpenMode.ForRead), RotatedDimension)
                If rd IsNot Nothing AndAlso rd.Measurement > 1 Then
                    trids.Add(rd)
                End If
            Next

            For Each idctl As ObjectId In idsctl
                Dim ctl As RotatedDimension = TryCast(trans.GetObject(idctl, OpenMode.ForRead), RotatedDimension)
                If ctl Is Nothing Then
                    Continue For
                End If
                lret.Add(idctl)
                ' Neighbour if the smallest of the four point-to-point distances is under 3. For
                ' example, points (0,0) and (2,0) give 2, so they match. A tagged given dimension
                ' also matches itself at 0.
                For Each itrids In trids.Where(Function(x) Min({x.XLine1Point.Dist2d(ctl.XLine1Point), x.XLine1Point.Dist2d(ctl.XLine2Point), x.XLine2Point.Dist2d(ctl.XLine1Point), x.XLine2Point.Dist2d(ctl.XLine2Point)}) < 3)
                    lret.AddIf({itrids.ObjectId})
                    ' Scans the whole map for curves whose linked dimension is this neighbour.
                    For Each imctl In mctls.Where(Function(x) (x.Value = itrids.ObjectId))
                        lret.AddIf({imctl.Key})
                    Next
                Next
            Next
        End Using

        Return lret
    End Function
    Public Function GetOffsetBeam(ByVal rd As Autodesk.AutoCAD.DatabaseServices.RotatedDimension) As List(Of Autodesk.AutoCAD.DatabaseServices.Curve)
        Dim lret As New List(Of Autodesk.AutoCAD.DatabaseServices.Curve)
        ' Returns an empty list for missing, unbounded or short (under 10) dimensions.
        If rd Is Nothing OrElse Not rd.Bounds.HasValue OrElse rd.Measurement < 10 Then
            Return lret
        End If

        Dim nf As BeamInfor = BeamInfor.ReadFrom(rd)
        ' The left and right curves come from BeamInfor and are returned unsaved, for the caller
        ' to append.
        Dim cvl As Autodesk.AutoCAD.DatabaseServices.Curve = nf.CLeft
        cvl.ColorIndex = 256
        Tbls.SetLayer(cvl, "LA.BT")
        lret.Add(cvl)
        Dim cvr As Autodesk.AutoCAD.DatabaseServices.Curve = nf.CRight
        cvr.ColorIndex = 256

        Tbls.SetLayer(cvr, "LA.BT")
        lret.Add(cvr)

        Return lret
    End Function
End Module
End Namespace

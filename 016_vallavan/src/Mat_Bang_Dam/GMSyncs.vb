' Pushes edited tie-beam settings from the editing window onto the selected GM rotated dimensions,
' then rebuilds their drawn outlines. MCRSync holds one document lock and first runs
' RMC_Update_Infor. That step rewrites each selected dimension's data, text and dimension line,
' and reports whether a geometry value changed. Only in that case does RMC_Delete_All grow the
' selection to every connected GM dimension and erase the MIA and MIA1 curves tied to that group.
' GM_apply and then GM_apply1 redraw the group it returns.
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.Runtime
Imports sxcad.MyCommands

Namespace Mat_Bang_Dam
    Module GMSyncs
        ''' <summary>
        ''' An empty selection does nothing, and a change limited to H or the name updates the text
        ''' only, because RMC_Update_Infor's result ignores those values.
        ''' </summary>
        Public Sub MCRSync(beam As GiangMong)
            Dim IDS = MyCommands._EditGMWPF.SelectedSet
            Princ(vbLf & "MCRSync: Preparing to Sync: ids=" & IDS.Count, "")

            If (IDS.Count > 0) Then

                Using EDs.DOC.LockDocument
                    Dim res = RMC_Update_Infor(IDS, beam)
                    If res Then
                        Dim enIDS = RMC_Delete_All(IDS)
                        GMApply.GM_apply(enIDS.ToCollection, False)
                        GMApply1.GM_apply1(enIDS.ToCollection, False)
                    End If
                End Using
            End If
        End Sub

        Private Function RMC_Delete_All(ByVal IDS As List(Of ObjectId)) As List(Of ObjectId)
            Dim _ret As New List(Of ObjectId)
            Dim ed = Curs.Editor
            ' The filter pairs match entity types ending in LINE, plus arcs, and with -3 and 1001
            ' they keep only entities carrying the named xdata application.
            Dim cvIDs As List(Of ObjectId) = ed.SelectAll(0, "*LINE,ARC", -3, 1001, "MIVELIA.MBD.GM.MIA")
            Dim cvIDs1 As List(Of ObjectId) = ed.SelectAll(0, "*LINE,ARC", -3, 1001, "MIVELIA.MBD.GM.MIA1")
            Dim ModelName As String = "MIVELIA.MBD.GM"
            Dim allDims As List(Of ObjectId) = ed.SelectAll(0, "*DIMENSION", -3, 1001, ModelName)
            Dim newIds As New List(Of ObjectId)
            Dim dictGms As New Dictionary(Of GiangMong, ObjectIdCollection)
            Using tr As Transaction = HostApplicationServices.WorkingDatabase.TransactionManager.StartTransaction

                Dim gms As List(Of GiangMong) = GetGiangMongs(IDS, tr)
                ' Candidates are the GM dimensions outside the selection; GetGiangMongs drops
                ' non-rotated ones and those measuring 1.0 or less.
                Dim gms0 As List(Of GiangMong) = GetGiangMongs(allDims.Except(IDS), tr)
                Dim newgms As List(Of GiangMong) = GetConnected(gms, gms0)
                ' Repeats until a pass finds no new neighbour, so each round pulls in dimensions
                ' touching those added in the previous round.
                Do While newgms.Any
                    gms.Add(newgms)
                    gms0.Remove(newgms)
                    newgms = GetConnected(gms, gms0)
                Loop

                Dim cvs As List(Of Curve) = cvIDs.ToList(Of Curve)(tr, OpenMode.ForWrite, Nothing)
                Dim cvs1 As List(Of Curve) = cvIDs1.ToList(Of Curve)(tr, OpenMode.ForWrite, Nothing)
                For Each cv As Curve In cvs.Union(cvs1)
                    Dim rdID As ObjectId = Xdatas.IDNth(cv, 1, "")
                    Dim rdID_2 As ObjectId = Xdatas.IDNth(cv, 2, "")
                    ' A curve belongs to the group when either of the first two ids stored in its
                    ' xdata matches a group dimension.
                    Dim isIn = gms.Any(Function(x) x.ObjectId = rdID OrElse x.ObjectId = rdID_2)
                    If isIn Then
                        cv.Erase(True)

                    End If
                Next


                _ret = (From gm As GiangMong In gms
                            Select gm.ObjectId).ToList
                tr.Commit()
            End Using
            Return _ret
        End Function

        ''' <summary>
        ''' Ids that are not rotated dimensions measuring more than 1.0 are skipped, so the result
        ''' may be shorter than IDS.
        ''' </summary>
        Public Function GetGiangMongs(IDS As IEnumerable(Of ObjectId), tr As Transaction) As List(Of GiangMong)
            Dim gms As New List(Of GiangMong)
            For Each id In IDS
                Dim rd As RotatedDimension = TryCast(tr.GetObject(id, OpenMode.ForRead), RotatedDimension)
                If rd IsNot Nothing Then
                    If rd.Measurement > 1.0 Then
                        gms.Add(GiangMong.ReadFrom(rd))
                    End If
                End If

            Next
            Return gms
        End Function
        Public Function GetConnected(rds0 As List(Of GiangMong), rds As List(Of GiangMong)) As List(Of GiangMong)
            Dim ret As New List(Of GiangMong)
            For Each rd In rds
                ' Dimensions are connected when their midpoints, taken halfway between the
                ' extension line points, lie closer than 1.1 times the sum of their measurements;
                ' for measurements 2 and 3 the limit is 5.5.
                If rds0.Any(Function(x) x.RD.XLine1Point.MidPointTo(x.RD.XLine2Point, 0.5).Dist2d(rd.RD.XLine1Point.MidPointTo(rd.RD.XLine2Point, 0.5)) < 1.1 * (x.RD.Measurement + rd.RD.Measurement)) Then
                    ret.Add(rd)
                End If
            Next
            Return ret
        End Function

        ''' <summary>
        ''' Returns True when B, Dx, W, DWx or LoaiMong differs on any selected rotated dimension.
        ''' </summary>
        Private Function RMC_Update_Infor(ByVal IDS As List(Of ObjectId), beam As GiangMong) As Boolean
            Dim ed = Curs.Editor
            Dim ModelName As String = "MIVELIA.MBD.GM"
            Dim allDims As List(Of ObjectId) = ed.SelectAll(0, "*DIMENSION", -3, 1001, ModelName)
            Dim resault As Boolean = False
            Using tr As Transaction = HostApplicationServices.WorkingDatabase.TransactionManager.StartTransaction
                Dim gms As New List(Of GiangMong)
                For Each id In allDims
                    Dim rd As RotatedDimension = TryCast(tr.GetObject(id, OpenMode.ForRead), RotatedDimension)
                    If rd IsNot Nothing Then
                        If rd.Measurement > 1.0 Then
                            gms.Add(GiangMong.ReadFrom(rd))
                        End If
                    End If

                Next
                For Each idd In IDS
                    ' Also opens erased entities and those on locked layers; null entities or ones
                    ' without bounds are skipped.
                    Dim myXDataEnt As Entity = TryCast(tr.GetObject(idd, OpenMode.ForWrite, True, True), Entity)

                    If myXDataEnt Is Nothing OrElse Not myXDataEnt.Bounds.HasValue Then Continue For

                    If TypeOf myXDataEnt Is RotatedDimension Then

                        Dim RD As RotatedDimension = myXDataEnt
                        Dim beamd As GiangMong = GiangMong.ReadFrom(RD)

                        ' A change of H or B forces the text to be rebuilt below, even when B is
                        ' not positive.
                        Dim isHi As Boolean = Not beam.H.Eq(beamd.H, 0.1) OrElse Not beam.B.Eq(beamd.B, 0.1)

                        resault = resault OrElse Not (beam.B.Eq(beamd.B, 0.1) AndAlso beam.Dx.Eq(beamd.Dx, 0.1) AndAlso beam.W.Eq(beamd.W, 0.1) AndAlso beam.DWx.Eq(beamd.DWx, 0.1)) _
                            OrElse Not beam.LoaiMong.Equals(beamd.LoaiMong)

                        ' Sizes of 1 or less in the edited beam leave the stored value as it is,
                        ' while Dx and DWx are taken from the edited beam.
                        If beam.B > 1 Then beamd.B = beam.B
                        If beam.H > 1 Then beamd.H = beam.H
                        If beam.H1 > 1 Then beamd.H1 = beam.H1
                        If beam.H2 > 1 Then beamd.H2 = beam.H2
                        If beam.W > 1 Then beamd.W = beam.W
                        If Not beam.Dx = beamd.Dx Then beamd.Dx = beam.Dx
                        beamd.DWx = beam.DWx
                        TongHopGiangMongs.CopyCauTao(beamd, beam)
                        ' For B 300, Dx 100, tick size 2.5 and dimension scale 50 the offset is
                        ' 300 - 100 + 62.5 = 262.5.
                        Dim offset As Double = beamd.B - beam.Dx + 0.5 * RD.Dimtsz * RD.Dimscale
                        ' The dimension line is moved perpendicular to the line between the
                        ' extension points, measured from their midpoint.
                        RD.DimLinePoint = RD.XLine1Point.MidPointTo(RD.XLine2Point, 0.5).Polar(RD.XLine1Point.GetAngleTo((RD.XLine2Point)) + Math.PI / 2, offset)
                        ' A non-empty prefix box replaces the name before the text is built.
                        If MyCommands._EditGMWPF.tbTienToKhac.Text <> "" Then
                            beamd.Name = MyCommands._EditGMWPF.tbTienToKhac.Text
                        End If
                        If beamd.B > 0 OrElse isHi Then
                            RD.DimensionText = beamd.GetTXT
                        End If



                        beamd.SaveTo(RD)

                    End If

                Next
                tr.Commit()
            End Using
            Return resault
        End Function

    End Module
End Namespace

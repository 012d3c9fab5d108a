Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports vallavan.Mat_Bang_Dam
Imports vallavan.PR_Tool
Imports vallavan.sxBasic
Namespace Shop_Thep_Dam
Partial Module AnalyzerSteels
    Public Function FindPointProfiles(txts As List(Of DBText),
                                     ByRef cvmains As List(Of SteelSegment),
                                     ByRef all_Curves As List(Of Curve),
                                     ByRef foundccs As List(Of Circle)) As List(Of PointProfile)
        'find and remove circles
        Dim ccs As List(Of Circle) = DBObjectCollections.ToList(Of Circle)(all_Curves, Nothing)
        For Each cc As Circle In ccs
            all_Curves.Remove(cc)
        Next
        'remove text nospace
        txts.RemoveAll(Function(x) x.TextString.Trim = "" OrElse x.TextString.Trim = ",")
        Dim foundPps As New List(Of PointProfile)
        ' Find only txt with string has dia symbol
        Dim diaTxts = txts.Where(Function(x) x.TextString.Any(DiaSymbols.ToArray)).ToList
        ' Profiles whose D0 is 5 or less are dropped before any matching.
        Dim pps As List(Of PointProfile) = (From x In diaTxts Select New PointProfile(x)).Where(Function(x As PointProfile) x.D0 > 5).ToList
        Dim layers_SH As List(Of String) = If(MyCommands._ShopThepWPF.IsNN, ListExtensions.ConvertToList(Of String)(MyCommands._ShopThepWPF.LayerSH.Text), New List(Of String)) _
            .Union(Defs.LayerSH()).ToList
        'find text without dia symbol or on layer SH
        Dim t1 As List(Of DBText) = txts.Where(Function(x As DBText) Not x.TextString.Any(DiaSymbols.ToArray) OrElse
                                                   (layers_SH.Any(Function(s As String) mdl_MongDonNew.Eq(s, x.Layer)) AndAlso
                                                   Not pps.Any(Function(pp As PointProfile) pp.Text Is x))).ToList
        If pps.Count > 0 Then
            'find cvmains between
            For Each p As PointProfile In pps
                ' isCount stops a profile from being matched twice.
                If p.isCount Then Continue For
                p.isCount = True
                ' The search radius includes the curve length, so a long bar whose middle is far
                ' from the label still counts. For example, D0 16 and Height 200 give at least
                ' max(1600, 2000) = 2000.
                Dim cvs As List(Of SteelSegment) = cvmains.Where(Function(cv As SteelSegment) cv.Curve.Bounds.Value.MiddleCenter.Dist2d(p.Bottom) < Maths.Max(100 * p.D0, 10 * p.Height, Curves.Length(cv.Curve))).ToList
                Dim near_curves As List(Of Curve) = all_Curves.Where(Function(cv As Curve) cv.MiddleCenter.Dist2d(p.Bottom) < Maths.Max(100 * p.D0, 10 * p.Height)).ToList
                Dim cvlet As Curve = near_curves.OrderBy(Function(x As Curve) MinDist(x, p.Bottom)).
                    FirstOrDefault(Function(cv As Curve) MinDist(cv, p.Bottom) < p.Height * 0.5)
                Dim cvmain_closest As SteelSegment = cvs.OrderBy(Function(x As SteelSegment) MinDist(x.Curve, p.Bottom)).
                    FirstOrDefault(Function(cv As SteelSegment) MinDist(cv.Curve, p.Bottom) < p.Height)
                ' A main segment wins over the nearest loose curve when that curve is missing or
                ' is an arc or circle, or when the segment lies closer to the label's bottom
                ' point.
                If Not (cvlet IsNot Nothing AndAlso Not TypeOf cvlet Is Circle AndAlso Not TypeOf cvlet Is Arc) OrElse
                    (cvmain_closest IsNot Nothing AndAlso MinDist(p.Bottom, cvmain_closest.Curve) < MinDist(p.Bottom, cvlet)) Then
                    If cvmain_closest IsNot Nothing Then cvlet = cvmain_closest.Curve
                End If
                If cvlet IsNot Nothing AndAlso Not TypeOf cvlet Is Arc AndAlso Not TypeOf cvlet Is Circle Then
                    If cvs.Any(Function(x) x.Curve Is cvlet) Then
                        Dim cvmain As SteelSegment = cvs.FirstOrDefault(Function(x) x.Curve Is cvlet)
                        p.Position = cvmain.Curve.GetClosestPointTo(p.Bottom, False)
                        p.Note = "Found cvmain: " + EDs.ToXY(cvmain.Curve)
                        Xdatas.AddXdata(p.Text, "MIVELIA.BRT.PPT", p.Text.TextString, cvlet.ObjectId, EDs.ToXY(cvlet))
                        cvmain.SteelInfor.DK = p.Dimensions.FirstOrDefault
                    Else
                        ' FindLeader removes the joined curves from all_Curves, so a later label
                        ' cannot claim the same leader.
                        Dim cvLeader As Curve = FindLeader(cvlet, near_curves, all_Curves, p.Bottom)
                        If cvLeader Is Nothing Then
                            cvLeader = TryCast(cvlet.Clone, Curve)
                        End If
                        Dim dist_cvLeader_p As Double = cvLeader.GetDistAtPoint(p.Bottom.GetClosestPointTo(cvLeader, False))
                        ' The point nearest the label must become the start, so Last is the far
                        ' end of the leader, where the bar is. Reversing a clone keeps the
                        ' drawing's curve unchanged.
                        If dist_cvLeader_p > 0.5 * Curves.Length(cvLeader) Then 'to revert if cvlet near from right
                            cvLeader.ReverseCurve()
                        End If
                        Dim ptsLeader As Point3dCollection = Curves.Coordinates(cvLeader)
                        p.Position = ptsLeader.Last
                        p.Tolerance = p.Dimensions(0).SplitToDouble().Max()
                        p.Note = "Found leader: " + EDs.ToXY(ptsLeader)
                        p.SteelInfor.DK = p.Dimensions(0)
                        foundPps.Add(p)

                        ' Shape mark candidates sit within 10 text heights of the leader start and
                        ' within half a text height of the leader, with the leader extended.
                        ' Nearest come first.
                        Dim dias0 As List(Of DBText) = (
                            From x As DBText In t1
                            Where x.Bounds.Value.MiddleCenter.Dist2d(ptsLeader(0)) < 10 * x.Height AndAlso
                            MinDist(x.MiddleCenter, cvLeader, True) < 0.5 * x.Height
                            Order By x.MiddleCenter.Dist2d(ptsLeader(0))
                            ).ToList
                        ' This is a fallback for drawings with texts on an LA.TEXT layer. It
                        ' allows 1.5 text heights from the extended leader and takes the texts
                        ' from top to bottom, not by distance.
                        If dias0.Count = 0 AndAlso t1.Any(Function(x) x.Layer.Any("LA.TEXT")) Then
                            dias0 = (From x As DBText In t1
                                     Where x.Bounds.Value.MiddleCenter.Dist2d(ptsLeader(0)) < 10 * x.Height AndAlso
                                     MinDist(x.MiddleCenter, cvLeader, True) < 1.5 * x.Height
                                     Order By -x.MiddleCenter.Y).ToList
                        End If

                        If dias0.Count > 0 Then
                            Dim dia1 As DBText = dias0.FirstOrDefault
                            If p.Diameters.Count = 1 Then
                                p.Diameters(0).SH = dia1.TextString
                            ElseIf p.Diameters.Count >= 2 Then
                                ' Shape marks are only assigned when there are at least as many
                                ' candidate texts as diameters. The nearest ones are paired with
                                ' the diameters from left to right. With fewer texts, none is
                                ' assigned.
                                If dias0.Count >= p.Diameters.Count Then
                                    Dim dias1 As List(Of DBText) = dias0.Take(p.Diameters.Count).OrderBy(Function(x) x.Position.X).ToList
                                    For i As Integer = 0 To p.Diameters.Count - 1
                                        p.Diameters(i).SH = dias1(i).TextString
                                    Next
                                End If
                            End If
                        End If
                        If ptsLeader.Count >= 2 Then
                            Xdatas.AddXdata(p.Text, "MIVELIA.BRT.PPT", p.Text.TextString, cvlet.ObjectId, EDs.ToXY(cvlet))
                            ' The segment must pass within half of p.Tolerance of the leader end.
                            ' Tolerance is the largest number in the first dimension.
                            Dim cvmain_found As SteelSegment = cvs.Where(
                                Function(x As SteelSegment) MinDist(x.CurveFull, p.Position) < p.Tolerance * 0.5
                                    ).OrderBy(Function(x As SteelSegment) MinDist(x.CurveFull, p.Position)).
                                FirstOrDefault
                            If cvmain_found.IsNN Then
                                p.Note += vbLf + "Found seg at point p.pos=" + EDs.ToXY(p.Position) + EDs.ToXY(cvLeader)
                                cvmain_found.SteelInfor.DK = p.Dimensions.FirstOrDefault
                                cvmain_found.SteelInfor.SaveTo(cvmain_found.Curve)
                                cvmain_found.PointProfiles.Add(p)
                            End If
                        End If
                    End If
                End If
            Next

        End If
        ' Only profiles resolved through a leader are returned. Labels matched directly on a main
        ' segment update that segment but are not in this list.
        Return foundPps.ToList

    End Function
End Module
End Namespace

' Counts and lays out tile pieces cut from regions against a full panel of size w by h.
' PICCountSimple groups pieces of nearly equal area, labels each group with a prefix plus a
' running number, tags the regions with extended data and returns one tab-separated report row per
' group. PICCount packs the pieces onto whole panels placed on a grid of ten per row, draws the
' pieces with labels and writes a summary of panel count and waste. Both take n0 by reference, so
' numbering carries across calls, and PICCount also moves p0 down so the next layout starts below
' this one.
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.SymbolTables
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports vallavan.Mat_Bang_Dam
Imports Microsoft.Office.Interop
Imports Microsoft.Office.Interop.Excel
Imports vallavan.sxBasic

Namespace Panel_in_place
Module cmdPIC
    ''' <summary>
    ''' The lists ss, idss and cvs are filled in step, one entry per group, so index k in each
    ''' refers to the same group. n0 is raised once per group before it is used, so labels continue
    ''' from earlier calls.
    ''' </summary>
    Function PICCountSimple(dbs As List(Of Region), detail As Boolean, ByRef n0 As Integer, w As Double, h As Double, name As String,
                            ByRef idss As List(Of KeyValuePair(Of ItemSegmentType, List(Of ObjectId))), ByRef cvs As List(Of Curve),
                            Optional vname As String = "V") As List(Of String)
        Dim db As Database = HostApplicationServices.WorkingDatabase
        Dim ss = New List(Of String)
        Dim doc As Document = Autodesk.AutoCAD.ApplicationServices.Application.DocumentManager.MdiActiveDocument
        Dim ed As Editor = doc.Editor
        Using doc.LockDocument
            Using tr As Transaction = db.TransactionManager.StartTransaction()
                Dim btr As BlockTableRecord
                btr = tr.GetObject(db.CurrentSpaceId, OpenMode.ForWrite)
                Dim vv = "0"
                Dim rs = New List(Of Mat_Bang_Dam.Rectangle)
                For Each r As Region In dbs
                    Dim pl As Polyline = r.ToPolylineSingle
                    ' Skips regions that give no single polyline, have no bounds, or are slivers
                    ' under 0.1% of a panel; for example, w=600 and h=300 give a threshold of 180.
                    If pl Is Nothing OrElse Not pl.Bounds.HasValue OrElse pl.Area < 0.001 * w * h Then Continue For
                    Dim x As New Mat_Bang_Dam.Rectangle(pl)
                    x.ObjectId = r.ObjectId
                    x.Region = r
                    rs.Add(x)
                Next
                If rs.Count > 0 Then
                    ' Not x.HasValue puts the HasValue pieces first because False sorts before
                    ' True, and descending area then makes each group's leader its largest member.
                    rs = rs.OrderBy(Function(x) Not x.HasValue).ThenBy(Function(x) -x.Curve.Area).ToList
                    For Each x1 As Mat_Bang_Dam.Rectangle In rs
                        If x1.IsCount Then Continue For
                        ' The group holds every uncounted piece with the same HasValue and an area
                        ' within 1% of the leader, so a leader of 10000 accepts 9900 to 10100. x1
                        ' is included because it has not been marked yet.
                        Dim xs As List(Of Mat_Bang_Dam.Rectangle) = rs.Where(
                        Function(x) Not x.IsCount AndAlso x.HasValue = x1.HasValue AndAlso x.Curve.Area.Eq(x1.Curve.Area, 0.01 * x1.Curve.Area)).ToList
                        ' In detail mode a piece without HasValue is not merged with lookalikes,
                        ' and the group becomes whatever x1.ConvertToList returns.
                        If detail AndAlso Not x1.HasValue Then xs = x1.ConvertToList
                        n0 += 1
                        Dim V As String = vname & n0
                        For Each x As Mat_Bang_Dam.Rectangle In xs
                            ' Marking pieces as counted here stops later outer iterations from
                            ' leading or joining another group with them.
                            x.IsCount = True
                            ' Only pieces on the two full-panel layers that are smaller than 99.9%
                            ' of a panel get a text label.
                            If (x.Curve.Layer.Eq(LPanFull) OrElse
                                    x.Curve.Layer.Eq(LPanFull1)) AndAlso
                                    x.Curve.Area < 0.999 * (w * h) Then
                                Dim t = New DBText()
                                ' The height comes from the tbChieuCaoText box when _LatSanWPF
                                ' exists, otherwise 100, and it never drops below 1.
                                t.Height = Math.Max(1, If(MyCommands._LatSanWPF IsNot Nothing, MyCommands._LatSanWPF.tbChieuCaoText.Text.ToDouble(100), 100))
                                t.TextString = V
                                t.Position = x.Curve.MiddleCenter
                                t.HorizontalMode = TextHorizontalMode.TextCenter
                                t.VerticalMode = TextVerticalMode.TextVerticalMid
                                t.ColorIndex = x.Curve.ColorIndex
                                t.AlignmentPoint = x.Curve.MiddleCenter
                                btr.AppendEntity(t)
                                tr.AddNewlyCreatedDBObject(t, True)
                            End If
                            ' PICCount later reads this xdata back through r.Nth(2, PIPExts.XName)
                            ' to name its pieces.
                            If x.Region.IsNN Then AddXdata(x.Region, PIPExts.XName, name, V)
                        Next
                        Dim sx As New List(Of String)
                        If x1.HasValue Then
                            If detail Then
                                ' Sizes are scaled by 1000 and formatted with "0", so a Dai of 0.6
                                ' becomes "600". The name appears only on the first row, and
                                ' detail rows carry an extra blank column.
                                sx.Add({If(ss.Count = 0, name, ""), V, "", xs.Count, (1000 * x1.Dai).ToString(vv), (1000 * x1.Rong).ToString(vv)})
                            Else
                                sx.Add({If(ss.Count = 0, name, ""), V, xs.Count, (1000 * x1.Dai).ToString(vv), (1000 * x1.Rong).ToString(vv)})
                            End If
                        Else
                            ' A piece without HasValue reports its bounding size from GetBound
                            ' when one exists, and falls back to its own Dai and Rong otherwise.
                            Dim y1 = x1.GetBound
                            If y1.IsNN Then
                                If detail Then
                                    sx.Add({If(ss.Count = 0, name, ""), V, "", xs.Count, (1000 * y1.Dai).ToString(vv), (1000 * y1.Rong).ToString(vv)})
                                Else
                                    sx.Add({If(ss.Count = 0, name, ""), V, xs.Count, (1000 * y1.Dai).ToString(vv), (1000 * y1.Rong).ToString(vv)})
                                End If
                            Else
                                If detail Then
                                    sx.Add({If(ss.Count = 0, name, ""), V, "", xs.Count, (1000 * x1.Dai).ToString(vv), (1000 * x1.Rong).ToString(vv)})
                                Else
                                    sx.Add({If(ss.Count = 0, name, ""), V, xs.Count, (1000 * x1.Dai).ToString(vv), (1000 * x1.Rong).ToString(vv)})
                                End If
                            End If
                        End If
                        If sx.Count > 0 Then
                            ss.Add(String.Join(vbTab, sx))
                            idss.Add(New KeyValuePair(Of ItemSegmentType, List(Of ObjectId))(ItemSegmentType.Pan, xs.Select(Function(x) x.ObjectId).ToList))
                            cvs.Add(x1.Curve.Clone)
                        End If
                    Next
                End If
                tr.Commit()
            End Using
        End Using
        Return ss
    End Function

    Sub PICCount(_dbs As List(Of Region), ByRef n0 As Integer,
                 w As Double, h As Double, ByRef p0 As Point3d)
        ' Only pieces between 0.1% and 99.9% of a panel are packed, so whole panels and slivers
        ' are dropped.
        Dim dbs = _dbs.Where(Function(x) x.Area.Inside(0.001 * w * h, 0.999 * w * h)).ToList
        Dim db As Database = HostApplicationServices.WorkingDatabase
        Dim x0 As Integer = 0, y0 As Integer = 0
        Dim pans As New List(Of PanelInPlace)
        Dim rs As New List(Of Region)
        ' Two pieces each larger than half a panel cannot share one, so each such piece opens its
        ' own panel. Those with color 30 are still added to rs, which keeps them out of the second
        ' pass as well.
        For Each r As Region In dbs.Where(Function(x) x.Area > 0.501 * w * h)
            rs.Add(r)
            If r.ColorIndex = 30 Then
                Continue For
            ElseIf r.Area > 1.001 * w * h Then
                Continue For
            Else
                ' Grid pitch is 1.5w across and 1.5 times max(w,h) downward. After the tenth panel
                ' in a row, x0 resets and y0 moves to the next row.
                Dim pan As New PanelInPlace(New Point3d(p0.X + x0 * 1.5 * w, p0.Y - y0 * 1.5 * Max(w, h), 0), w, h)
                pan.Name = If(r.Nth(2, PIPExts.XName), "")
                pan.Append(r, True, pan.Name)
                pans.Add(pan)
                x0 += 1
                If x0 = 10 Then
                    x0 = 0
                    y0 += 1
                End If
            End If
        Next
        ' The remaining pieces go in largest first: each joins the first panel whose Append
        ' accepts it, otherwise it opens a new panel at the next grid slot. Colors 30 and 4 are
        ' left out.
        For Each r As Region In dbs.Except(rs).OrderBy(Function(x) -x.Area)
            If r.ColorIndex = 30 OrElse r.ColorIndex = 4 Then
                Continue For
            Else
                Dim name = If(r.Nth(2, PIPExts.XName), "")
                Dim added = False
                If pans.Count > 0 Then
                    Dim i = 0
                    Do While i < pans.Count
                        If pans(i).Append(r, False, name) Then
                            added = True
                            Exit Do
                        End If
                        Threading.Interlocked.Increment(i)
                    Loop
                End If
                If Not added Then
                    Dim pan As New PanelInPlace(New Point3d(p0.X + x0 * 1.5 * w, p0.Y - y0 * 1.5 * Max(w, h), 0), w, h)
                    pan.Name = name
                    pan.Append(r, False, pan.Name)
                    pans.Add(pan)
                    x0 += 1
                    If x0 = 10 Then
                        x0 = 0
                        y0 += 1
                    End If
                End If
            End If
        Next
        If x0 = 10 Then y0 -= 1
        Using tr As Transaction = db.TransactionManager.StartTransaction()
            Dim btr As BlockTableRecord = tr.GetObject(db.CurrentSpaceId, OpenMode.ForWrite)
            Dim cc = 1
            Dim aa As Double = 0
            Dim i = 0
            Do While i < pans.Count
                ' aa sums the area the pieces actually use, for the waste figure below.
                aa += pans(i).TotalArea
                Dim o = pans(i).Margin
                If o IsNot Nothing Then
                    btr.AppendEntity(o)
                    tr.AddNewlyCreatedDBObject(o, True)
                End If
                ' Unnamed pieces get the panel label plus a letter from ChrW(65+j); for example,
                ' with n0=3, the third piece of the second panel is "P5C".
                Dim ss = "P" & (i + 1 + n0).ToString
                Dim j = 0
                For Each x As Polyline In pans(i).DBs
                    Dim k = pans(i).DBs.IndexOf(x)
                    btr.AppendEntity(x)
                    tr.AddNewlyCreatedDBObject(x, True)
                    Dim t = New DBText()
                    t.Height = Min(0.5 * h, 0.1 * w)
                    t.TextString = If(String.IsNullOrEmpty(pans(i).DBNames(k)), ss & ChrW(j + 65).ToString, pans(i).DBNames(k))
                    t.Position = x.MiddleCenter
                    t.HorizontalMode = TextHorizontalMode.TextCenter
                    t.VerticalMode = TextVerticalMode.TextVerticalMid
                    ' Colors cycle per panel through cc Mod 8, so the eighth panel gets index 0.
                    t.ColorIndex = cc Mod 8
                    t.AlignmentPoint = x.MiddleCenter
                    btr.AppendEntity(t)
                    tr.AddNewlyCreatedDBObject(t, True)
                    Dim tid = t.ObjectId
                    ' Unnamed pieces get a second text at pans(i).PTs(j), whose content is a field
                    ' bound to the first text's TextString through its ObjectId, so renaming the
                    ' label updates the copy.
                    If String.IsNullOrEmpty(pans(i).DBNames(k)) Then
                        t = TryCast(t.Clone, DBText)
                        Dim fe As Field = New Field("%<\AcObjProp Object(%<\_ObjId " & tid.OldIdPtr.ToString & ">%).TextString>%")
                        fe.Evaluate()
                        t.SetField(fe)
                        t.AlignmentPoint = pans(i).PTs(j)
                        btr.AppendEntity(t)
                        tr.AddNewlyCreatedDBObject(t, True)
                    End If
                    Threading.Interlocked.Increment(j)
                Next
                cc += 1
                Threading.Interlocked.Increment(i)
            Loop
            ' Advancing n0 by the panel count lets the next call continue the P numbering.
            n0 += pans.Count
            ' Waste is the area of all panels used minus the area of the pieces; for example, 3
            ' panels of 0.6 by 0.3 give 0.54, and with 0.45 used, 0.09 is wasted.
            aa = pans.Count * w * h - aa
            EDs.WriteLine("Using total: " & pans.Count.ToString & " Panel(s). Wasted area: " & aa.ToString("0.00"), "")
            Dim tt = New DBText()
            tt.Height = 0.25 * w
            ' When w*h is under 10, sizes are printed as given. Otherwise lengths are scaled by
            ' 0.001 and areas by 0.000001, so the totals appear in square metres when inputs are
            ' in millimetres.
            tt.TextString = If(w * h < 10,
                            "Sử dụng tối thiểu:" & pans.Count.ToString & "Viên*" & w.ToString("0.00") & h.ToString("*0.00") & (pans.Count * w * h).ToString("=0.00") & aa.ToString("/Hao hụt:0.00m2"),
                            "Sử dụng tối thiểu:" & pans.Count.ToString & "Viên*" & (0.001 * w).ToString("0.00") & (0.001 * h).ToString("*0.00") & (0.000001 * pans.Count * w * h).ToString("=0.00") & (0.000001 * aa).ToString("/Hao hụt:0.00m2"))
            EDs.WriteLine(tt.TextString, "")
            ' The summary sits below the last grid row, offset by half a panel height plus two
            ' text heights.
            tt.Position = New Point3d(p0.X, p0.Y - y0 * 1.5 * Max(w, h) - 0.5 * h - tt.Height * 2, 0)
            btr.AppendEntity(tt)
            tr.AddNewlyCreatedDBObject(tt, True)
            ' p0 is returned 10h below the summary, so the next call lays out beneath it.
            p0 = tt.Position.Move(0, -10 * h, 0)
            tr.Commit()
        End Using
    End Sub
End Module
End Namespace

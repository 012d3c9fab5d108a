Imports Acad = Autodesk.AutoCAD.ApplicationServices.Core.Application
Imports AcadDoc = Autodesk.AutoCAD.ApplicationServices.Document
Imports AcadDb = Autodesk.AutoCAD.DatabaseServices
Imports AcadGeo = Autodesk.AutoCAD.Geometry
Imports AcadGi = Autodesk.AutoCAD.GraphicsInterface
Imports AcadUtils = Autodesk.AutoCAD.Internal.Utils

Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports vallavan.Mat_Bang_Dam

Namespace Tao_Thep
Partial Public Class MyCommands
    <CommandMethod("ToExcel", CommandFlags.UsePickSet Or CommandFlags.Redraw)>
    Public Sub BlockTable_To_Excel_TK_B2E()
        BlockTable_To_Excel_TK_Block()
    End Sub

    Public Shared Sub BlockTable_To_Excel_TK_Block()
        Dim _path As String = "Counting\Data\BlockToExcel"
        Dim doc As AcadDoc = Acad.DocumentManager.MdiActiveDocument
        Dim ed As Editor = doc.Editor
        WriteLine("Export Table to Excel by VB", "")

        Dim userSelect As Boolean = False
        Dim ids As ObjectIdCollection = Gets.Select(New SelectionFilter({New TypedValue(0, "*TEXT,INSERT,*LINE,ARC,CIRCLE,*DIM*")}), True)
        If ids.Count = 0 Then
            EDs.Princ("ids.Count=" & ids.Count.ToString(), "")
            Exit Sub
        End If
        Dim sw As New Stopwatch()
        sw.Start()
        Dim pm As ProgressMeter = New ProgressMeter()
        pm.SetLimit(ids.Count)
        pm.Start("Reading infor:...")

        'List Text:
        Dim stpls As List(Of SteelProfile) = New List(Of SteelProfile)
        Dim txtInfos As List(Of TextInfor) = New List(Of TextInfor)
        Dim lineInfos As List(Of LineInfor) = New List(Of LineInfor)
        Dim lineInfos1 As List(Of LineInfor) = New List(Of LineInfor)
        Dim linelists As List(Of Ln3d) = New List(Of Ln3d)
        Dim ext3dblk = New Extents3d
        Dim extEmpty As Boolean = True
        Dim rheightblk As Double = 0
        Dim _textTypes = New List(Of Type) From {
            GetType(DBText), GetType(MText),
            GetType(AttributeDefinition), GetType(AttributeReference)}
        Dim tmpLayer = ""
        Dim _TCAR = New List(Of String) From {LA_TC(), LA_DIM(), "sxCAD.Steel", "vallaVan.PIP.PAN.FULL", "vallaVan.PIP.PAN.FULL1", "sxCAD.PIP.PAN.FULL2"}
        Dim astd = 1.0 '1 m, 1000mm
        Using tr As Transaction = doc.Database.TransactionManager.StartTransaction
            ' First pass: takes the layer of the first non-text entity on one of the _TCAR layers
            ' inside the first block that has one. Loose curves on that layer are then treated as
            ' profile lines.
            For Each id As ObjectId In ids
                Dim idc = TryCast(tr.GetObject(id, OpenMode.ForRead), BlockReference)
                If IsNothing(idc) OrElse Not idc.Bounds.HasValue Then Continue For
                Dim dBObjColl = idc.Explode()
                Dim entlis = dBObjColl.ToList(Of Entity)(Nothing)
                Dim entlis1 = entlis.Where(
                        Function(x) x.Layer.Any(_TCAR.ToArray) AndAlso Not _textTypes.Contains(x.GetType))
                Dim entlis2 = entlis1.ToList()
                If entlis2.Count > 0 Then
                    tmpLayer = entlis2.FirstOrDefault().Layer
                    Exit For
                End If
            Next
            tr.Commit()
        End Using
        Using tr As Transaction = doc.Database.TransactionManager.StartTransaction
            For Each id As ObjectId In ids
                System.Threading.Thread.Sleep(1) 'Optional
                pm.MeterProgress()
                Dim idc = TryCast(tr.GetObject(id, OpenMode.ForRead), Entity)
                If idc Is Nothing Then Continue For
                ' Entities without bounds still widen the extents through their base point. The
                ' tolerances are derived from these extents.
                If idc.Bounds.HasValue Then
                    If extEmpty Then ext3dblk = idc.Bounds.Value Else ext3dblk.AddExtents(idc.Bounds.Value)
                Else
                    Dim bp As Point3d = Ents.BasePoint(idc)
                    If extEmpty Then ext3dblk = New Extents3d(bp, bp) Else ext3dblk.AddPoint(bp)
                End If
                extEmpty = False

                Dim blkref As BlockReference = Nothing
                Dim dbtx As DBText = Nothing
                Dim dbcurve As Curve = Nothing

                'Xử lý Block
                blkref = TryCast(idc, BlockReference)
                If Not (blkref Is Nothing) Then
                    Dim name1 = blkref.RealName()
                    EDs.Princ("RealName=" & name1, "")

                    'Get Attriture:
                    Dim txtsFromBlk As List(Of TextInfor) = New List(Of TextInfor)
                    For Each attId As ObjectId In blkref.AttributeCollection
                        Dim attRef = TryCast(tr.GetObject(attId, OpenMode.ForRead), AttributeReference)
                        ' Attributes on layer ketcau-3 shorter than 0.001 × the block's X scale
                        ' are skipped. Attributes without bounds are dropped too.
                        If attRef.Layer.Any({"ketcau-3"}) AndAlso attRef.Height < 0.001 * blkref.ScaleFactors.X Then Continue For
                        If attRef.Bounds.HasValue Then txtsFromBlk.Add(New TextInfor(attRef))
                    Next
                    txtInfos.Add(txtsFromBlk)

                    Dim dBObjColl = blkref.Explode()
                    For Each enti In dBObjColl
                        ' Attributes were already read from AttributeCollection. Skipping them
                        ' here avoids counting them twice. Only DBText pieces are taken.
                        If TypeOf enti Is AttributeDefinition OrElse TypeOf enti Is AttributeReference Then Continue For
                        dbtx = TryCast(enti, DBText)
                        If dbtx IsNot Nothing Then txtInfos.Add(New TextInfor(dbtx))
                    Next
                    Dim entlis = dBObjColl.ToList(Of Entity)(Nothing)
                    Dim entlis1 = entlis.Where(
                        Function(x) TypeOf x Is Curve AndAlso x.Layer.Any(_TCAR.ToArray))
                    Dim entlis2 = entlis1.ToList()
                    EDs.Princ("entities=" & entlis2.Count.ToString(), "")
                    ' A block with curves on profile layers contributes those curves to the
                    ' profile. Its height feeds roundy, and its other visible curves become grid
                    ' lines.
                    If entlis2.Count > 0 Then
                        If blkref.Bounds.HasValue Then
                            If rheightblk < Defs.GetHeight(blkref, "") Then rheightblk = Defs.GetHeight(blkref, "")
                        End If
                        lineInfos1.AddCurve(entlis2) 'Lines in Profile

                        Dim entlis3 = entlis.Except(entlis2)
                        For Each dbcurve In entlis3.Where(
                            Function(x) TypeOf x Is Curve AndAlso x.Visible AndAlso x.Bounds.HasValue)
                            lineInfos.AddCurve(dbcurve)
                        Next

                    Else
                        For Each dbcurve In entlis.Where(Function(x) TypeOf x Is Curve AndAlso x.Bounds.HasValue)
                            lineInfos.AddCurve(dbcurve)
                        Next
                    End If
                Else 'If idc Is Not Block Then
                    ' A non-block entity without bounds adds nothing but its base point to the
                    ' extents.
                    If idc.Bounds.HasValue Then '2025.07.12 may tinh khong nhan dang ben ngoai dung kich thuoc lon
                        dbcurve = TryCast(idc, Curve)
                        If dbcurve IsNot Nothing Then
                            If _TCAR.Contains(dbcurve.Layer) OrElse
                                (tmpLayer <> "" AndAlso dbcurve.Layer = tmpLayer) Then
                                lineInfos1.AddCurve(dbcurve)
                            Else
                                lineInfos.AddCurve(dbcurve)
                            End If
                        ElseIf TypeOf idc Is DBText OrElse TypeOf idc Is MText Then
                            txtInfos.Add(New TextInfor(idc))
                        ElseIf TypeOf idc Is Dimension OrElse TypeOf idc Is RotatedDimension Then
                            ' Dimensions are exploded only to collect their text.
                            Dim dbObjColl = idc.Explode()
                            For Each enti In dbObjColl
                                If TypeOf enti Is DBText OrElse TypeOf enti Is MText Then
                                    txtInfos.Add(New TextInfor(CType(enti, Entity)))
                                End If
                            Next
                        End If
                    End If
                End If
            Next

            tr.Commit()
        End Using
        ' End iterating thorugh the transaction
        EDs.Princ("e3d he/wi=" & ext3dblk.Height.ToString() & "/" & ext3dblk.Width.ToString, "")
        ' Snapping tolerance for x. It is 0.5% of the width, or 0.0625% of width plus height if
        ' that is smaller. For example, W=4000 and H=2000 give min(20, 3.75) = 3.75.
        Dim round As Double = astd * System.Math.Min(0.005 * ext3dblk.Width, 0.000625 * (ext3dblk.Width + ext3dblk.Height))
        ' The y tolerance is 10% of the tallest profile block, but only when that block is shorter
        ' than the whole selection. Otherwise it is 1.5 × round. A block height of 300 gives
        ' roundy = 30.
        Dim roundy As Double = If(rheightblk < ext3dblk.Height AndAlso rheightblk > 0.00001, 0.1 * rheightblk, 1.5 * round)
        ' Keeps round at most roundy/1.5. A block height of 20 gives roundy = 2, so round is
        ' clamped to 1.333.
        If round > roundy Then round = roundy / 1.5
        EDs.Princ("e3dblk=" & rheightblk & "/" & ext3dblk.Height.ToString(), "")
        EDs.Princ("round=" & round.ToString() & "/roundy=" & roundy.ToString(), "")
        Dim lpxlist = New List(Of Double)
        Dim lpylist = New List(Of Double)
        For Each lnl In lineInfos
            For Each pt In lnl.PTS
                ' First-come clustering: a coordinate within tolerance of one already kept is
                ' dropped. The result therefore depends on selection order.
                If Not lpxlist.Any(Function(x) Maths.Eq(x, pt.X, round)) Then lpxlist.Add(pt.X)
                If Not lpylist.Any(Function(x) Maths.Eq(x, pt.Y, roundy)) Then lpylist.Add(pt.Y)
            Next
        Next
        ' Fewer than two distinct x or y lines means no cell can be formed, so nothing is
        ' exported.
        If lpxlist.Count < 2 OrElse lpylist.Count < 2 Then
            EDs.Princ("lpxlist.Count=" & lpxlist.Count.ToString() & " lpylist.Count=" & lpylist.Count.ToString(), "")
            Exit Sub
        End If
        lpxlist.Sort()
        ' Rows run top to bottom and columns left to right. Every index below depends on this
        ' order.
        lpylist.Sort(Function(a, b) b.CompareTo(a))
        EDs.Princ("lpxlist00=" & String.Join(", ", lpxlist), "")
        EDs.Princ("lpylist00=" & String.Join(", ", lpylist), "")
        Dim lnsdbl = New List(Of LineInfor)
        ' A text whose centre lies above the top grid line is treated as a title row.
        Dim lblib As TextInfor = txtInfos.FirstOrDefault(Function(x) x.Extents3d.MiddleCenter().Y > lpylist.Max)
        If lblib IsNot Nothing Then
            Dim extlb As Extents3d = New Extents3d(New Point3d(lpxlist.FirstOrDefault(), lpylist.Max(), 0), New Point3d(lpxlist.LastOrDefault(), lpylist.Max() + 2.0 * (lblib.Extents3d.MiddleCenter().Y - lpylist.Max()), 0))
            ' Left, top and right edges only. The existing top grid line serves as the band's
            ' bottom.
            lnsdbl.Add(New LineInfor(New Line(extlb.MinPoint, extlb.TopLeft())))
            lnsdbl.Add(New LineInfor(New Line(extlb.MaxPoint, extlb.TopLeft())))
            lnsdbl.Add(New LineInfor(New Line(extlb.MaxPoint, extlb.BottomRight())))
            lineInfos.Add(lnsdbl)
            ' Inserted at index 0 because the band top is above every other y, which keeps the
            ' descending order.
            lpylist.Insert(0, extlb.MaxPoint.Y.RoundUp(round))
        End If
        If lineInfos1.Count > 0 Then stpls.Add(lineInfos1, txtInfos, lpxlist, lpylist)
        ' Only non-profile curves, plus the lines generated below, count as cell borders. Profile
        ' curves in lineInfos1 never split cells.
        For Each lni In lineInfos
            linelists.Add(lni.LNS)
        Next
        EDs.Princ("lpxlist0=" & String.Join(", ", lpxlist), "")
        EDs.Princ("lpylist0=" & String.Join(", ", lpylist), "")

        ''Tim diem chia
        Dim sphold As SteelProfile = stpls.OrderBy(Function(x) x.TXTS.Count).LastOrDefault(Function(x) x.Entities.Count > 0)
        If sphold IsNot Nothing AndAlso lpxlist.Count > 1 Then
            Dim _dis0 = sphold.d0
            Dim _dis1 = sphold.d1
            ' Ten equal parts give nine interior x lines. For d0=0 and d1=1000 they are 100, 200,
            ' …, 900.
            Dim _distance As Double = (_dis1 - _dis0) / 10
            For i As Integer = 1 To 9
                If Not lpxlist.Contains(RoundUp(_dis0 + i * _distance, round)) Then lpxlist.Add(RoundUp(_dis0 + i * _distance, round))
            Next
            lpxlist.Sort()
            For Each sph In stpls
                Dim htp = sph.h0
                Dim hbt = sph.h1
                For i As Integer = 1 To 9
                    ' These vertical lines are added as borders so the merge probes below see the
                    ' new columns.
                    Dim ln3d1 = New Ln3d(New Point3d(_dis0 + i * _distance, htp, 0), New Point3d(_dis0 + i * _distance, hbt, 0))
                    linelists.Add(ln3d1)
                Next
                If sph.TXTS.Any Then
                    Dim caddivide As Double
                    Dim cel As New List(Of CellInfor)
                    For Each Text As TextInfor In sph.TXTS
                        If Text.Center.X > _dis0 AndAlso Text.Center.X < _dis1 Then
                            Text.IsDimension = True
                            Dim cellText = New CellInfor(Text, lpxlist, lpylist)
                            If cel.Any(Function(x) x.Rpos = cellText.Rpos AndAlso x.Cpos = cellText.Cpos) Then
                                cellText = cel.FirstOrDefault(Function(x) x.Rpos = cellText.Rpos AndAlso x.Cpos = cellText.Cpos)
                                cellText.TextList.Add(Text)
                            Else
                                cel.Add(cellText)
                            End If
                        End If
                    Next
                    ' The largest number of texts that fell into one cell. The profile height is
                    ' split into that many rows.
                    caddivide = If(cel.Any(), cel.Select(Function(x) x.TextList.Count).Max(), 1)
                    If caddivide > 1.0 Then
                        Dim hgfdx = (hbt - htp) / caddivide
                        ' Only cells that hold exactly caddivide texts are redistributed.
                        For Each celi In cel.Where(Function(x) x.TextList.Count = caddivide)
                            Dim w2 = celi.TextList.OrderBy(Function(x) x.Center.Y).ToList()
                            For st As Integer = 0 To CInt(caddivide - 1)
                                Dim Text = w2(st)
                                Dim tempS = Text.Center
                                ' A text near or past a band's first edge, within 15% of the band
                                ' height, moves to 15% into the band. A text near or past the
                                ' second edge moves to 85%. This keeps each text inside its own
                                ' row.
                                If Maths.Eq(Text.Center.Y, htp + st * hgfdx, 0.15 * hgfdx) OrElse
                                    Text.Center.Y < htp + st * hgfdx - 0.15 * hgfdx Then
                                    Text.Center = New Point3d(Text.Center.X, htp + (st + 0.15) * hgfdx, 0)
                                ElseIf Maths.Eq(Text.Center.Y, htp + (st + 1) * hgfdx, 0.15 * hgfdx) OrElse
                                        Text.Center.Y > htp + (st + 1) * hgfdx + 0.15 * hgfdx Then
                                    Text.Center = New Point3d(Text.Center.X, htp + (st + 0.85) * hgfdx, 0)
                                End If
                                If st > 0 Then
                                    ' Each new row boundary becomes both a y line and a border
                                    ' spanning d0 to d1.
                                    If Not lpylist.Contains(RoundUp(htp + st * hgfdx, round)) Then lpylist.Add(RoundUp(htp + st * hgfdx, round))
                                    linelists.Add(New Ln3d(New Point3d(_dis0, htp + st * hgfdx, 0), New Point3d(_dis1, htp + st * hgfdx, 0)))
                                End If
                            Next
                        Next
                        lpylist.Sort(Function(a, b) b.CompareTo(a))
                    End If
                End If
            Next
        End If

        '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
        Threading.Thread.Sleep(10)
        pm.Stop()
        sw.Stop()
        WriteLine("Total time for Reading infor: " & sw.Elapsed.TotalMilliseconds, "")
        '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
        sw.Restart()
        pm.SetLimit(txtInfos.Count)
        pm.Start("Sorting infor:...")
        ' Re-sorted because x and y lines were appended above.
        lpxlist.Sort()
        lpylist.Sort(Function(a, b) b.CompareTo(a))

        Dim chieudai = New List(Of Double)
        Dim chieungang = New List(Of Double)
        Dim khoangcach_Y = New List(Of Double)
        Dim khoangcach_X = New List(Of Double)
        ' Offsets of each x line from the first. For x = 0, 100, 250 this gives 100, 250, and
        ' khoangcach_Y holds the widths 100, 150.
        chieudai = lpxlist.Select(Function(x) x - lpxlist.First).Skip(1).ToList()
        Dim n As Integer = lpxlist.Count - 1
        For i As Integer = 1 To n
            khoangcach_Y.Add(lpxlist(i) - lpxlist(i - 1))
        Next
        ' Depth of each y line below the top. For y = 500, 400, 100 this gives 100, 400, and
        ' khoangcach_X holds the heights 100, 300.
        chieungang = lpylist.Select(Function(x) lpylist.First - x).Skip(1).ToList()
        Dim m As Integer = lpylist.Count - 1
        For j As Integer = 1 To m
            khoangcach_X.Add(lpylist(j - 1) - lpylist(j))
        Next

        For Each sp In stpls
            Dim cp = sp.SteelExtents.MiddleCenter()
            ' Shrinks the steel extents by 5% of the min-to-centre vector on each side.
            ' (0,0)-(200,100) becomes (5,2.5)-(195,97.5), so edges lying on grid lines don't spill
            ' into neighbouring cells.
            Dim vtmv = 0.05 * sp.SteelExtents.MinPoint.GetVectorTo(cp)
            Dim extm = New Extents3d(sp.SteelExtents.MinPoint + vtmv,
                                     sp.SteelExtents.MaxPoint + vtmv.RotateBy(Math.PI, Vector3d.ZAxis))
            EDs.Princ("e3d=" & extm.Width.ToString() & "/" & extm.Height.ToString() & " " & extm.ToString(), "")
            Dim spuz = sp
            ' Row and column indices are counts of grid lines passed, minus one. Max(0, …) keeps
            ' them at 0 when no line qualifies.
            Dim mCI = New MergeCellInfor With
                {
                .StartRow = Math.Max(0, lpylist.Where(Function(x) x > extm.MaxPoint.Y - 5 * round).Count - 1),
                .StartColumn = Math.Max(0, lpxlist.Where(Function(x) x < extm.MinPoint.X + 5 * round).Count - 1),
                .EndRow = Math.Max(0, lpylist.Where(Function(x) x > extm.MinPoint.Y + 5 * round).Count - 1),
                .EndColumn = Math.Max(0, lpxlist.Where(Function(x) x < extm.MaxPoint.X - 5 * round).Count - 1)
            }
            spuz.MergeCellInfor = mCI
        Next

        Dim cellList = New List(Of CellInfor)
        For Each Text As TextInfor In txtInfos
            Dim celUz As CellInfor
            Threading.Thread.Sleep(1)
            pm.MeterProgress()

            celUz = New CellInfor(Text, lpxlist, lpylist)
            ' Texts that land in the same cell are joined and ordered top to bottom, then left to
            ' right.
            If cellList.Any(Function(x) x.Rpos = celUz.Rpos AndAlso x.Cpos = celUz.Cpos) Then
                celUz = cellList.FirstOrDefault(Function(x) x.Rpos = celUz.Rpos AndAlso x.Cpos = celUz.Cpos)
                celUz.TextList.Add(Text)
                celUz.TextList = celUz.TextList.OrderBy(Function(x) -x.Center.Y).ThenBy(Function(x) x.Center.X).ToList()
            Else
                cellList.Add(celUz)
            End If
        Next
        Dim czlist = lpxlist.Skip(1).ToList()
        Dim vblist = lpylist.Skip(1).ToList()

        Dim lsObjIsined = New List(Of String)
        Dim sm1 As List(Of MergeCellInfor) = New List(Of MergeCellInfor)
        For videm As Integer = 0 To khoangcach_X.Count - 1
            Dim ytaidiem As Double = vblist(videm)
            Dim kcaoo As Double = khoangcach_X(videm)
            Dim nufnh = False
            For xtaidiem = 0 To chieudai.Count - 1
                ' Mid-height of row videm, at the x line between column xtaidiem and xtaidiem+1. A
                ' horizontal probe of length 4 × round crosses that boundary.
                Dim mpt As New Point3d(lpxlist(0) + chieudai(xtaidiem), vblist(videm) + 0.5 * khoangcach_X(videm), 0)
                Dim ln3d1 As Ln3d = New Ln3d(Coords.Move(mpt, -2 * round, 0, 0), Coords.Move(mpt, 2 * round, 0, 0))
                ' When no border crosses the probe, the boundary is absent. The run of merged
                ' columns then starts here, or it extends while consecutive boundaries stay
                ' absent.
                If Not linelists.Any(Function(x) x.CrossP(ln3d1, Intersect.OnBothOperands)) Then
                    If nufnh Then
                        Dim cbc = sm1.Last()
                        cbc.EndColumn += 1
                        Continue For
                    End If
                    Dim big = New MergeCellInfor With
                        {
                        .StartRow = videm,
                        .StartColumn = xtaidiem,
                        .EndRow = videm,
                        .EndColumn = xtaidiem + 1
                    }
                    sm1.Add(big)
                    nufnh = True
                Else
                    nufnh = False
                End If
            Next
        Next

        Dim sm0 As List(Of MergeCellInfor) = New List(Of MergeCellInfor)
        For xtaidiem As Integer = 0 To khoangcach_Y.Count - 1
            Dim xtaidiemn As Double = lpxlist(xtaidiem)
            Dim kcachh As Double = khoangcach_Y(xtaidiem)
            Dim workingo = False
            For videm = 0 To chieungang.Count - 1
                ' Mid-width of column xtaidiem, at the y line between row videm and videm+1.
                Dim mtp As New Point3d(xtaidiemn + 0.5 * kcachh, lpylist(0) - chieungang(videm), 0)
                Dim ln3d0 As Ln3d = New Ln3d(Coords.Move(mtp, 0, -2 * round, 0), Coords.Move(mtp, 0, 2 * round, 0))
                ' When the vertical probe meets no border, the rows merge. Consecutive missing
                ' boundaries extend EndRow.
                If Not linelists.Any(Function(x) x.CrossP(ln3d0, Intersect.OnBothOperands)) Then
                    If workingo Then
                        Dim cbc = sm0.Last()
                        cbc.EndRow += 1
                        Continue For
                    End If
                    Dim big = New MergeCellInfor With
                        {
                        .StartRow = videm,
                        .StartColumn = xtaidiem,
                        .EndRow = videm + 1,
                        .EndColumn = xtaidiem
                    }
                    sm0.Add(big)
                    workingo = True
                Else
                    workingo = False
                End If
            Next
        Next
        ' A horizontal merge that starts on the same cell as a vertical merge takes that merge's
        ' EndRow, so the two become one block. Only the start cell is compared.
        For i As Integer = 0 To sm1.Count - 1
            If sm0.Any(Function(x) x.StartRow = sm1(i).StartRow AndAlso x.StartColumn = sm1(i).StartColumn) Then
                sm1(i).EndRow = sm0.FirstOrDefault(Function(x) x.StartRow = sm1(i).StartRow AndAlso x.StartColumn = sm1(i).StartColumn).EndRow
            End If
        Next
        sw.Stop() ' Stop timer 
        WriteLine("Total time for Sorting: " & sw.Elapsed.TotalMilliseconds.ToString, "")

        Threading.Thread.Sleep(10)
        pm.Stop()
        sw.Restart() ' Start timer
        Exportings.Export(cellList, sm0, sm1, khoangcach_X, khoangcach_Y, stpls)
        sw.Stop() ' Stop timer
        WriteLine("Total time for Export: " & sw.Elapsed.TotalMilliseconds.ToString, "")

        ed.WriteMessage(vbLf & "Object(s) was exported to Excel" & vbLf)
    End Sub
End Class
End Namespace

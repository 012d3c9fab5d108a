' Draws reinforcement bar shapes into the active drawing's model space: a closed stirrup with
' hooks, a straight bar with end hooks, a row of bar-section markers, a circular tie and a
' U-shaped bar. Each routine works out the shape's points from the corner coordinates and the
' cover Lopbv in local terms, and adds (x0, y0) only when it creates the entity. It then fills a
' SteelInfor record with the shape code, lengths and count SLCK * SL, and stores that record and
' xdata under the xmb name on the entity before appending it. Every routine except AddTH9R picks
' the hook length M from the bar diameter with the same table: 6 → 50, 8 → 60, 10 → 80, anything
' else → 100. Each routine uses one transaction and commits it last, so an exception skips the
' commit and a failed call adds nothing.
Imports Autodesk.AutoCAD.ApplicationServices
Imports Application = Autodesk.AutoCAD.ApplicationServices.Core.Application
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.Runtime

Imports vallavan.sxBasic
Imports vallavan.Tao_Thep

Partial Module mdl_thep_thay_doi_chieu_dai
    ''' <summary>
    ''' Draws a stirrup inside the rectangle with corners (x1, y1) and (x3, y3), inset by Lopbv and
    ''' with corners rounded to radius h_bt. It is an open 12-vertex polyline that starts at an
    ''' inward hook tip, goes round all four sides, repeats the first corner and ends at a second
    ''' hook tip. With x3 &gt; x1 and y3 &gt; y1 the path runs clockwise, which matches the negative
    ''' corner bulges, so the corners bow outward.
    ''' </summary>
    Sub AddTH14(ByVal x0 As Double, ByVal y0 As Double, ByVal x1 As Double, ByVal y1 As Double, ByVal x3 As Double, ByVal y3 As Double, ByVal Lopbv As Double, TENCK As String, SLCK As Double, SH As String, DK As Double, SL As Double, Optional xmb As String = "MIVELIA.MBD.TCT.MB")
        Try
            ' Writing to the database from outside a command context needs the document locked.
            ' The lock wraps the whole transaction, so it is held until after Commit.
            Using Curs.Document.LockDocument()
                Dim acDoc As Document = Application.DocumentManager.MdiActiveDocument
                Dim acCurDb As Database = acDoc.Database
                Using acTrans As Transaction = acCurDb.TransactionManager.StartTransaction
                    Dim acBlkTbl As BlockTable
                    acBlkTbl = acTrans.GetObject(acCurDb.BlockTableId, OpenMode.ForRead)
                    Dim acBlkTblRec As BlockTableRecord
                    acBlkTblRec = acTrans.GetObject(acBlkTbl(BlockTableRecord.ModelSpace), OpenMode.ForWrite)

                    ' The hook length is chosen by exact match on DK. Any other diameter, such as
                    ' 12 or a fractional value, gets 100.
                    Dim mc As Double
                    If DK = 6 Then
                        mc = 50
                    ElseIf DK = 8 Then
                        mc = 60
                    ElseIf DK = 10 Then
                        mc = 80
                    Else
                        mc = 100
                    End If

                    ' h_bt is the bend size: each corner point is set back 20 from the inset
                    ' rectangle's corner along both adjacent sides, and each hook tip is offset 20
                    ' in both x and y.
                    Dim h_bt As Double = 20
                    Dim x_dau0, y_dau0 As Double
                    Dim x_bt0, x_bt1, x_bt2, x_bt3 As Double
                    Dim y_bt0, y_bt1, y_bt2, y_bt3 As Double
                    Dim x_vatlieu0, x_vatlieu1, x_vatlieu2, x_vatlieu3 As Double
                    Dim y_vatlieu0, y_vatlieu1, y_vatlieu2, y_vatlieu3 As Double
                    ' The bt points lie near the x3 side and the vatlieu points near the x1 side,
                    ' and each pair straddles one inset corner. With x3 = 400, y3 = 600 and Lopbv
                    ' = 25, bt0 = (355, 575) and bt1 = (375, 555).
                    x_bt0 = x3 - Lopbv - h_bt
                    y_bt0 = y3 - Lopbv
                    x_bt1 = x3 - Lopbv
                    y_bt1 = y3 - Lopbv - h_bt
                    x_bt2 = x_bt1
                    y_bt2 = y1 + Lopbv + h_bt
                    x_bt3 = x_bt0
                    y_bt3 = y1 + Lopbv
                    x_vatlieu0 = x1 + Lopbv + h_bt
                    y_vatlieu0 = y1 + Lopbv
                    x_vatlieu1 = x1 + Lopbv
                    y_vatlieu1 = y1 + Lopbv + h_bt
                    x_vatlieu2 = x_vatlieu1
                    y_vatlieu2 = y3 - Lopbv - h_bt
                    x_vatlieu3 = x_vatlieu0
                    y_vatlieu3 = y3 - Lopbv
                    ' The hook tips sit 20 diagonally down and to the left of bt0 and bt1, so with
                    ' x3 > x1 and y3 > y1 both hook ends point into the stirrup.
                    x_dau0 = x_bt0 - h_bt
                    y_dau0 = y_bt0 - h_bt
                    Dim x_dau1 As Double = x_bt1 - h_bt
                    Dim y_dau1 As Double = y_bt1 - h_bt
                    Dim objFill As New Polyline()
                    objFill.SetDatabaseDefaults()
                    ' Vertices 9 and 10 repeat vertices 1 and 2, so the top-right corner is drawn
                    ' twice and the stirrup overlaps itself before its closing hook.
                    objFill.AddVertexAt(0, New Point2d(x_dau0 + x0, y_dau0 + y0), 0, 0, 0)
                    objFill.AddVertexAt(1, New Point2d(x_bt0 + x0, y_bt0 + y0), 0, 0, 0)
                    objFill.AddVertexAt(2, New Point2d(x_bt1 + x0, y_bt1 + y0), 0, 0, 0)
                    objFill.AddVertexAt(3, New Point2d(x_bt2 + x0, y_bt2 + y0), 0, 0, 0)
                    objFill.AddVertexAt(4, New Point2d(x_bt3 + x0, y_bt3 + y0), 0, 0, 0)
                    objFill.AddVertexAt(5, New Point2d(x_vatlieu0 + x0, y_vatlieu0 + y0), 0, 0, 0)
                    objFill.AddVertexAt(6, New Point2d(x_vatlieu1 + x0, y_vatlieu1 + y0), 0, 0, 0)
                    objFill.AddVertexAt(7, New Point2d(x_vatlieu2 + x0, y_vatlieu2 + y0), 0, 0, 0)
                    objFill.AddVertexAt(8, New Point2d(x_vatlieu3 + x0, y_vatlieu3 + y0), 0, 0, 0)
                    objFill.AddVertexAt(9, New Point2d(x_bt0 + x0, y_bt0 + y0), 0, 0, 0)
                    objFill.AddVertexAt(10, New Point2d(x_bt1 + x0, y_bt1 + y0), 0, 0, 0)
                    objFill.AddVertexAt(11, New Point2d(x_dau1 + x0, y_dau1 + y0), 0, 0, 0)
                    ' (h/3.4142)/(h/1.4142) reduces to √2 − 1 ≈ 0.4142 whatever h_bt is. That is
                    ' the bulge of a quarter circle (tan 22.5°), and the minus sign makes the arc
                    ' clockwise. Only the segments starting at vertices 1, 3, 5, 7 and 9 are
                    ' corners; the rest stay straight.
                    objFill.SetBulgeAt(3, -(h_bt / 3.4142) / (h_bt / 1.4142))
                    objFill.SetBulgeAt(5, -(h_bt / 3.4142) / (h_bt / 1.4142))
                    objFill.SetBulgeAt(7, -(h_bt / 3.4142) / (h_bt / 1.4142))
                    objFill.SetBulgeAt(9, -(h_bt / 3.4142) / (h_bt / 1.4142))
                    objFill.SetBulgeAt(1, -(h_bt / 3.4142) / (h_bt / 1.4142))
                    Dim kk As Integer
                    kk = 0
                    ' Widths are reset on all 12 vertices. The loop bound must match the number of
                    ' vertices added above, or the width setters get an index out of range.
                    While kk < 12
                        objFill.SetStartWidthAt(kk, 0)
                        objFill.SetEndWidthAt(kk, 0)
                        kk = kk + 1
                    End While
                    objFill.Layer = LA_TD()
                    ' Closed stays False because the path already returns to its first corner and
                    ' ends in a hook.
                    objFill.Closed = False
                    Dim c, r As Double
                    ' c is DaiAB of the side from (x1, y1) to (x1, y3), and r is DaiAB of the side
                    ' to (x3, y1), each rounded to whole units. Lopbv is not taken off either
                    ' value.
                    c = DaiAB(x1, y1, x1, y3)
                    c = Math.Round(c, 0)
                    r = DaiAB(x1, y1, x3, y1)
                    r = Math.Round(r, 0)

                    ' DAI is (c + r + mc) * 2. For example, c = 600, r = 400 and DK = 8 (mc = 60)
                    ' give 2120. SLA is the total count: 4 members with SL = 12 each store 48.
                    Dim sInfor As New SteelInfor With {
                         .Block = "TH.14",
                         .L1 = CStr(c),
                         .L2 = CStr(r),
                         .M = CStr(mc),
                         .DAI = CStr((c + r + mc) * 2),
                         .CauKien = TENCK,
                         .SLA = CStr(SLCK * SL),
                         .sh = SH,
                         .dk = CStr(DK),
                         .Sl1 = CStr(SL)
                    }
                    ' The record and xdata are attached while the polyline is still outside the
                    ' database. Each step depends on its own IsNN check, so an xmb that fails the
                    ' check leaves the entity without xdata.
                    If sInfor.IsNN Then sInfor.SaveTo(objFill)
                    If xmb.IsNN Then Xdatas.AddXdata(objFill, xmb, "")
                    ' AppendEntity must be followed by AddNewlyCreatedDBObject so the transaction
                    ' owns the new entity and commits it or discards it along with everything
                    ' else.
                    acBlkTblRec.AppendEntity(objFill)
                    acTrans.AddNewlyCreatedDBObject(objFill, True)
                    acTrans.Commit()
                End Using
            End Using
        Catch ex As Exception
            ' A failure is only written to the editor. The transaction is disposed without a
            ' commit, so nothing is drawn.
            EDs.WriteLine("Addpolyline Đai: " & ex.Message, "")
        End Try
    End Sub
    ''' <summary>
    ''' Draws a straight bar of length L with a hook at each end as a 6-vertex polyline. HuongMoc
    ''' sets the layout: "T" and "B" run the bar along x from x1, while "L" and "R" run it along y
    ''' from y1. Each hook is an arc between two points 20 apart that bows out past the bar end and
    ''' finishes in a straight tail, 20 long, pointing back inward.
    ''' </summary>
    Sub AddTH3(ByVal x0 As Double, ByVal y0 As Double, ByVal x1 As Double, ByVal y1 As Double, ByVal L As Double, ByVal Lopbv As Double, HuongMoc As String, TENCK As String, SLCK As Double, SH As String, DK As Double, SL As Double, Optional xmb As String = "MIVELIA.MBD.TCT.MB")
        Dim acDoc As Document
        Dim acCurDb As Database
        Dim acBlkTbl As BlockTable
        Dim acBlkTblRec As BlockTableRecord

        Try
            Using Curs.Document.LockDocument()
                acDoc = Application.DocumentManager.MdiActiveDocument
                acCurDb = acDoc.Database

                Using acTrans As Transaction = acCurDb.TransactionManager.StartTransaction
                    acBlkTbl = acTrans.GetObject(acCurDb.BlockTableId, OpenMode.ForRead)
                    acBlkTblRec = acTrans.GetObject(acBlkTbl(BlockTableRecord.ModelSpace), OpenMode.ForWrite)

                    Dim h_rai As Double = 20
                    Dim x_bt0, x_bt1, x_bt2, x_bt3, x_bt4, x_bt5 As Double
                    Dim y_bt0, y_bt1, y_bt2, y_bt3, y_bt4, y_bt5 As Double
                    Dim x_vatlieu_ngang, x_vatlieu_doc As Double

                    ' HuongMoc is compared case-sensitively. Any other string leaves every
                    ' coordinate and the bulge sign at 0, so all vertices land on (x0, y0) and the
                    ' bar has zero length, yet the record is still stored.
                    If HuongMoc = "T" Then
                        ' For "T" the bar runs at y1 + Lopbv and the hooks rise to y1 + Lopbv +
                        ' 20; "B" swaps these two heights. The bar's ends are set in by Lopbv + 10
                        ' from x1 and from x1 + L - 1. For example, L = 3000 and Lopbv = 25 put
                        ' the ends at x1 + 35 and x1 + 2964.
                        x_bt0 = x1 + Lopbv + 1.5 * h_rai
                        y_bt0 = y1 + Lopbv + h_rai
                        x_bt1 = x1 + Lopbv + h_rai / 2
                        y_bt1 = y_bt0
                        x_bt2 = x_bt1
                        y_bt2 = y1 + Lopbv
                        x_bt3 = x1 + L - 1 - Lopbv - h_rai / 2
                        y_bt3 = y_bt2
                        x_bt4 = x_bt3
                        y_bt4 = y_bt1
                        x_bt5 = x1 + L - 1 - Lopbv - 1.5 * h_rai
                        y_bt5 = y_bt4
                        ' The shared value is the bulge sign: +1 (counterclockwise) for "T" and
                        ' "L", and -1 for "B" and "R". In each case this makes the hook arc bow
                        ' outward, away from the bar.
                        x_vatlieu_doc = 1
                        x_vatlieu_ngang = x_vatlieu_doc
                    ElseIf HuongMoc = "B" Then
                        x_bt0 = x1 + Lopbv + 1.5 * h_rai
                        y_bt0 = y1 + Lopbv
                        x_bt1 = x1 + Lopbv + h_rai / 2
                        y_bt1 = y_bt0
                        x_bt2 = x_bt1
                        y_bt2 = y1 + Lopbv + h_rai
                        x_bt3 = x1 + L - 1 - Lopbv - h_rai / 2
                        y_bt3 = y_bt2
                        x_bt4 = x_bt3
                        y_bt4 = y_bt1
                        x_bt5 = x1 + L - 1 - Lopbv - 1.5 * h_rai
                        y_bt5 = y_bt4
                        x_vatlieu_doc = -1
                        x_vatlieu_ngang = x_vatlieu_doc
                    ElseIf HuongMoc = "L" Then
                        ' For "L" the bar runs at x1 + Lopbv + 20 with the hooks on x1 + Lopbv;
                        ' "R" swaps these.
                        x_bt0 = x1 + Lopbv
                        y_bt0 = y1 + Lopbv + 1.5 * h_rai
                        x_bt1 = x_bt0
                        y_bt1 = y1 + Lopbv + h_rai / 2
                        x_bt2 = x1 + Lopbv + h_rai
                        y_bt2 = y_bt1
                        x_bt3 = x_bt2
                        y_bt3 = y1 + L - 1 - Lopbv - h_rai / 2
                        x_bt4 = x_bt0
                        y_bt4 = y_bt3
                        x_bt5 = x_bt4
                        y_bt5 = y1 + L - 1 - Lopbv - 1.5 * h_rai
                        x_vatlieu_doc = 1
                        x_vatlieu_ngang = x_vatlieu_doc
                    ElseIf HuongMoc = "R" Then
                        x_bt0 = x1 + Lopbv + h_rai
                        y_bt0 = y1 + Lopbv + 1.5 * h_rai
                        x_bt1 = x_bt0
                        y_bt1 = y1 + Lopbv + h_rai / 2
                        x_bt2 = x1 + Lopbv
                        y_bt2 = y_bt1
                        x_bt3 = x_bt2
                        y_bt3 = y1 + L - 1 - Lopbv - h_rai / 2
                        x_bt4 = x_bt0
                        y_bt4 = y_bt3
                        x_bt5 = x_bt4
                        y_bt5 = y1 + L - 1 - Lopbv - 1.5 * h_rai
                        x_vatlieu_doc = -1
                        x_vatlieu_ngang = x_vatlieu_doc
                    End If
                    Dim objFill As New Polyline()
                    objFill.SetDatabaseDefaults()
                    objFill.AddVertexAt(0, New Point2d(x_bt0 + x0, y_bt0 + y0), 0, 0, 0)
                    objFill.AddVertexAt(1, New Point2d(x_bt1 + x0, y_bt1 + y0), 0, 0, 0)
                    objFill.AddVertexAt(2, New Point2d(x_bt2 + x0, y_bt2 + y0), 0, 0, 0)
                    objFill.AddVertexAt(3, New Point2d(x_bt3 + x0, y_bt3 + y0), 0, 0, 0)
                    objFill.AddVertexAt(4, New Point2d(x_bt4 + x0, y_bt4 + y0), 0, 0, 0)
                    objFill.AddVertexAt(5, New Point2d(x_bt5 + x0, y_bt5 + y0), 0, 0, 0)
                    ' The bulge is ±2.5 × (√2 − 1) ≈ ±1.0355, a little over 1. Each hook is
                    ' therefore an arc of about 184°, slightly more than a half circle, drawn on
                    ' the 20-long segments from vertices 1 and 3.
                    objFill.SetBulgeAt(1, x_vatlieu_ngang * (h_rai * 2.5 / 3.4142) / (h_rai / 1.4142))
                    objFill.SetBulgeAt(3, x_vatlieu_ngang * (h_rai * 2.5 / 3.4142) / (h_rai / 1.4142))
                    Dim kk As Integer
                    kk = 0
                    ' There are six vertices, so the loop runs six width resets.
                    While kk < 6
                        objFill.SetStartWidthAt(kk, 0)
                        objFill.SetEndWidthAt(kk, 0)
                        kk = kk + 1
                    End While
                    objFill.Layer = LA_TD()
                    objFill.Closed = False

                    Dim mc As Double
                    If DK = 6 Then
                        mc = 50
                    ElseIf DK = 8 Then
                        mc = 60
                    ElseIf DK = 10 Then
                        mc = 80
                    Else
                        mc = 100
                    End If
                    ' The stored length is L - 2 * Lopbv, for example 3000 - 50 = 2950. It leaves
                    ' out the hooks and the 1 taken off the drawn bar's far end.
                    Dim Lrai As Double = L - 2 * Lopbv

                    ' Only L2, M and the counts are set for this shape. L1 and DAI keep whatever
                    ' SteelInfor starts with.
                    Dim sInfor As New SteelInfor With {
                        .Block = "TH.3",
                        .L2 = CStr(Lrai),
                        .M = CStr(mc),
                        .CauKien = TENCK,
                        .SLA = CStr(SLCK * SL),
                        .sh = SH,
                        .dk = CStr(DK),
                        .Sl1 = CStr(SL)
                    }


                    If sInfor.IsNN Then sInfor.SaveTo(objFill)
                    If xmb.IsNN Then Xdatas.AddXdata(objFill, xmb, "")

                    acBlkTblRec.AppendEntity(objFill)
                    acTrans.AddNewlyCreatedDBObject(objFill, True)
                    acTrans.Commit()
                End Using
            End Using
        Catch ex As Exception
            EDs.WriteLine("Addpolyline Đai: " & ex.Message, "")
        End Try
    End Sub
    ''' <summary>
    ''' Places a row of "BLOCK.TC" references along x from (x0 + x1, y0 + y1), spaced evenly over
    ''' L_rai with a gap no larger than A_rai. Every reference gets the same TH.3 record and its own
    ''' xdata. If the block definition is not found, nothing is placed, but the empty transaction is
    ''' still committed.
    ''' </summary>
    Sub Add_TH3_MC_Ar(ByVal x0 As Double, ByVal y0 As Double, ByVal x1 As Double, ByVal y1 As Double,
                      ByVal L As Double, ByVal L_rai As Double, ByVal A_rai As Double, TENCK As String, SLCK As Double, SH As String, DK As Double, SLFA As Double)
        ' The xdata name is fixed here to the ".MC" variant, not the ".MB" default the other
        ' routines take.
        Dim xmb As String = "MIVELIA.MBD.TCT.MC"
        Try
            Dim acDoc As Document = Application.DocumentManager.MdiActiveDocument
            Dim acCurDb As Database = acDoc.Database
            Using acTrans As Transaction = acCurDb.TransactionManager.StartTransaction
                Dim acBlkTbl As BlockTable
                acBlkTbl = acTrans.GetObject(acCurDb.BlockTableId, OpenMode.ForRead)
                Dim acBlkTblRec As BlockTableRecord
                acBlkTblRec = acTrans.GetObject(acBlkTbl(BlockTableRecord.ModelSpace), OpenMode.ForWrite)
                Dim BlockId As ObjectId
                ' The block is looked up in the working database, while the references are
                ' appended to the active document's model space.
                BlockId = Tbls.Search(HostApplicationServices.WorkingDatabase, "BLOCK.TC", Tbls.TBType.Block)
                If Not BlockId = ObjectId.Null Then
                    Dim n As Integer
                    ' n is the number of gaps. L_rai = 1000 and A_rai = 150 give Ceiling(6.67) = 7
                    ' and a spacing of about 142.86, so the loop from 0 to 7 places 8 markers
                    ' covering the whole 1000. A_rai = 0 gives a non-finite quotient that cannot
                    ' convert to Integer, so the call ends in the message box.
                    n = Math.Ceiling(L_rai / A_rai)
                    ' n = 0 (for example L_rai = 0) leaves the spacing at 0 and places a single
                    ' marker. A negative n runs no iterations.
                    Dim hRai As Double = If(n = 0, 0, L_rai / n)
                    Dim x_Endpoint As Double
                    For i = 0 To n
                        x_Endpoint = x0 + x1 + i * hRai
                        Dim acBlkRef_point0 As New BlockReference(New Point3d(x_Endpoint, y0 + y1, 0), BlockId)
                        acBlkTblRec.AppendEntity(acBlkRef_point0)
                        acTrans.AddNewlyCreatedDBObject(acBlkRef_point0, True)
                        ' The hook length and the record do not depend on i, so every marker
                        ' carries the same data. dai is L + 2 * mc: L = 500 with DK = 10 gives
                        ' 660.
                        Dim mc As Double
                        If DK = 6 Then
                            mc = 50
                        ElseIf DK = 8 Then
                            mc = 60
                        ElseIf DK = 10 Then
                            mc = 80
                        Else
                            mc = 100
                        End If
                        Dim sInfor As New SteelInfor With {
                        .Block = "TH.3",
                        .L2 = CStr(L),
                        .dai = CStr(L + 2 * mc),
                        .M = CStr(mc),
                        .CauKien = TENCK,
                        .SLA = CStr(SLCK * SLFA),
                        .sh = SH,
                        .dk = CStr(DK),
                        .Sl1 = CStr(SLFA)
                    }
                        If sInfor.IsNN Then sInfor.SaveTo(acBlkRef_point0)
                        If xmb.IsNN Then Xdatas.AddXdata(acBlkRef_point0, xmb, "")
                    Next
                End If
                acTrans.Commit()
            End Using
        Catch ex As Exception
            ' Failures are reported in a message box. The uncommitted transaction discards any
            ' markers already added.
            MsgBox("Lỗi vẽ thép tròn", MsgBoxStyle.Exclamation, "Err Pline")
        End Try
    End Sub
    ''' <summary>
    ''' Draws a circular tie of diameter D centred at (x0 + x1, y0 + y1) and records D, unrounded,
    ''' with the hook length under shape TH.16. Any failure shows a message box and the circle is
    ''' not added.
    ''' </summary>
    Sub AddTH16(ByVal x0 As Double, ByVal y0 As Double, ByVal x1 As Double, ByVal y1 As Double, ByVal D As Double, ByVal Lopbv As Double, TENCK As String, SLCK As Double, SH As String, DK As Double, SL As Double, Optional xmb As String = "MIVELIA.MBD.TCT.MB")
        Try
            Dim acDoc As Document = Application.DocumentManager.MdiActiveDocument
            Dim acCurDb As Database = acDoc.Database
            Using acTrans As Transaction = acCurDb.TransactionManager.StartTransaction
                Dim acBlkTbl As BlockTable
                acBlkTbl = acTrans.GetObject(acCurDb.BlockTableId, OpenMode.ForRead)
                Dim acBlkTblRec As BlockTableRecord
                acBlkTblRec = acTrans.GetObject(acBlkTbl(BlockTableRecord.ModelSpace), OpenMode.ForWrite)
                Dim myCircle As New Circle()
                myCircle.SetDatabaseDefaults()
                myCircle.Center = New Point3d(x1 + x0, y1 + y0, 0)
                myCircle.Radius = D / 2
                myCircle.Layer = LA_TD()

                Dim mc As Double
                If DK = 6 Then
                    mc = 50
                ElseIf DK = 8 Then
                    mc = 60
                ElseIf DK = 10 Then
                    mc = 80
                Else
                    mc = 100
                End If

                Dim sInfor As New SteelInfor With {
                    .Block = "TH.16",
                    .D = CStr(D),
                    .M = CStr(mc),
                    .CauKien = TENCK,
                    .SLA = CStr(SLCK * SL),
                    .sh = SH,
                    .dk = CStr(DK),
                    .Sl1 = CStr(SL)
                }
                If sInfor.IsNN Then sInfor.SaveTo(myCircle)
                If xmb.IsNN Then Xdatas.AddXdata(myCircle, xmb, "")
                acBlkTblRec.AppendEntity(myCircle)
                acTrans.AddNewlyCreatedDBObject(myCircle, True)
                acTrans.Commit()
            End Using
        Catch ex As Exception
            MsgBox("Chưa vẽ được thép", MsgBoxStyle.Exclamation + vbOKOnly, "Err Pline")
        End Try
    End Sub

    ''' <summary>
    ''' Draws a U-shaped bar inside the rectangle spanned by (x1, y1) and (x2, y2), inset by Lopbv,
    ''' as an 8-vertex polyline. The path runs: diagonal hook, leg, rounded corner, base, rounded
    ''' corner, leg, diagonal hook. Cases 1 and 2 run the legs along y, with the open end at y1 and
    ''' the base at y2. Cases 3 and 4 run them along x, with the open end at x1 and the base at x2.
    ''' </summary>
    Sub AddTH9R(ByVal x0 As Double, ByVal y0 As Double, ByVal x1 As Double, ByVal y1 As Double, ByVal x2 As Double, ByVal y2 As Double, ByVal Lopbv As Double, ByVal HuongMoc As Double, TENCK As String, SLCK As Double, SH As String, DK As Double, SL As Double, Optional xmb As String = "MIVELIA.MBD.TCT.MB")
        Dim acDoc As Document
        Dim acCurDb As Database
        Dim acBlkTbl As BlockTable
        Dim acBlkTblRec As BlockTableRecord

        Try
            Using Curs.Document.LockDocument()
                acDoc = Application.DocumentManager.MdiActiveDocument
                acCurDb = acDoc.Database

                Using acTrans As Transaction = acCurDb.TransactionManager.StartTransaction
                    acBlkTbl = acTrans.GetObject(acCurDb.BlockTableId, OpenMode.ForRead)
                    acBlkTblRec = acTrans.GetObject(acBlkTbl(BlockTableRecord.ModelSpace), OpenMode.ForWrite)

                    Dim h_rai As Double = 20
                    Dim x_bt0, x_bt1, x_bt2, x_bt3, x_bt4, x_bt5, x_bt6, x_bt7 As Double
                    Dim y_bt0, y_bt1, y_bt2, y_bt3, y_bt4, y_bt5, y_bt6, y_bt7 As Double
                    Dim s1, s2, s3 As Double
                    Dim x_vatlieu_ngang As Double

                    ' HuongMoc is compared as a number, and any value other than 1 to 4 leaves
                    ' every point, length and bulge at 0. The corners bow outward only when the
                    ' corners are passed in the order each case expects: case 1 needs y1 > y2 and
                    ' x1 < x2; case 2 needs y2 > y1 and x1 > x2; case 3 needs x1 > x2 and y1 > y2;
                    ' case 4 needs x2 > x1 and y2 > y1.
                    If HuongMoc = 1 Then
                        x_bt0 = x1 + Lopbv + h_rai
                        y_bt0 = y1 - Lopbv - h_rai
                        x_bt1 = x1 + Lopbv
                        y_bt1 = y1 - Lopbv
                        x_bt2 = x_bt1
                        y_bt2 = y2 + Lopbv + h_rai
                        x_bt3 = x_bt0
                        y_bt3 = y2 + Lopbv
                        x_bt4 = x2 - Lopbv - h_rai
                        y_bt4 = y_bt3
                        x_bt5 = x2 - Lopbv
                        y_bt5 = y_bt2
                        x_bt6 = x_bt5
                        y_bt6 = y_bt1
                        x_bt7 = x_bt4
                        y_bt7 = y_bt0
                        ' The leg and base lengths are the rectangle's sides less twice the cover,
                        ' rounded. For example, y1 = 600, y2 = 0, x1 = 0, x2 = 400 and Lopbv = 25
                        ' give s1 = s3 = 550 and s2 = 350. Abs keeps them positive whichever
                        ' corner value is larger.
                        s1 = Math.Round(Math.Abs(y1 - y2) - 2 * Lopbv, 0)
                        s3 = Math.Round(Math.Abs(y1 - y2) - 2 * Lopbv, 0)
                        s2 = Math.Round(Math.Abs(x2 - x1) - 2 * Lopbv, 0)
                        ' A bulge of about 0.4142 is tan 22.5°, so each corner is a 90° arc of
                        ' radius 20. The sign follows the direction the path turns in each case.
                        x_vatlieu_ngang = 0.41421123542850447
                    ElseIf HuongMoc = 2 Then
                        x_bt0 = x2 + Lopbv + h_rai
                        y_bt0 = y1 + Lopbv + h_rai
                        x_bt1 = x2 + Lopbv
                        y_bt1 = y1 + Lopbv
                        x_bt2 = x_bt1
                        y_bt2 = y2 - Lopbv - h_rai
                        x_bt3 = x_bt0
                        y_bt3 = y2 - Lopbv
                        x_bt4 = x1 - Lopbv - h_rai
                        y_bt4 = y_bt3
                        x_bt5 = x1 - Lopbv
                        y_bt5 = y_bt2
                        x_bt6 = x_bt5
                        y_bt6 = y_bt1
                        x_bt7 = x_bt4
                        y_bt7 = y_bt0
                        s1 = Math.Round(Math.Abs(y2 - y1) - 2 * Lopbv, 0)
                        s3 = Math.Round(Math.Abs(y2 - y1) - 2 * Lopbv, 0)
                        s2 = Math.Round(Math.Abs(x2 - x1) - 2 * Lopbv, 0)
                        x_vatlieu_ngang = -0.41421123542850447
                    ElseIf HuongMoc = 3 Then
                        x_bt0 = x1 - Lopbv - h_rai
                        y_bt0 = y2 + Lopbv + h_rai
                        x_bt1 = x1 - Lopbv
                        y_bt1 = y2 + Lopbv
                        x_bt2 = x2 + Lopbv + h_rai
                        y_bt2 = y_bt1
                        x_bt3 = x2 + Lopbv
                        y_bt3 = y_bt0
                        x_bt4 = x_bt3
                        y_bt4 = y1 - Lopbv - h_rai
                        x_bt5 = x_bt2
                        y_bt5 = y1 - Lopbv
                        x_bt6 = x_bt1
                        y_bt6 = y_bt5
                        x_bt7 = x_bt0
                        y_bt7 = y_bt4
                        s1 = Math.Round(Math.Abs(x1 - x2) - 2 * Lopbv, 0)
                        s3 = Math.Round(Math.Abs(x1 - x2) - 2 * Lopbv, 0)
                        s2 = Math.Round(Math.Abs(y1 - y2) - 2 * Lopbv, 0)
                        x_vatlieu_ngang = -0.41421123542850447
                    ElseIf HuongMoc = 4 Then
                        x_bt0 = x1 + Lopbv + h_rai
                        y_bt0 = y1 + Lopbv + h_rai
                        x_bt1 = x1 + Lopbv
                        y_bt1 = y1 + Lopbv
                        x_bt2 = x2 - Lopbv - h_rai
                        y_bt2 = y_bt1
                        x_bt3 = x2 - Lopbv
                        y_bt3 = y_bt0
                        x_bt4 = x_bt3
                        y_bt4 = y2 - Lopbv - h_rai
                        x_bt5 = x_bt2
                        y_bt5 = y2 - Lopbv
                        x_bt6 = x_bt1
                        y_bt6 = y_bt5
                        x_bt7 = x_bt0
                        y_bt7 = y_bt4
                        s1 = Math.Round(Math.Abs(x1 - x2) - 2 * Lopbv, 0)
                        s3 = Math.Round(Math.Abs(x1 - x2) - 2 * Lopbv, 0)
                        s2 = Math.Round(Math.Abs(y1 - y2) - 2 * Lopbv, 0)
                        x_vatlieu_ngang = 0.41421123542850447
                    End If
                    Dim objFill As New Polyline()
                    objFill.SetDatabaseDefaults()
                    objFill.AddVertexAt(0, New Point2d(x0 + x_bt0, y0 + y_bt0), 0, 0, 0)
                    objFill.AddVertexAt(1, New Point2d(x0 + x_bt1, y0 + y_bt1), 0, 0, 0)
                    objFill.AddVertexAt(2, New Point2d(x0 + x_bt2, y0 + y_bt2), 0, 0, 0)
                    objFill.AddVertexAt(3, New Point2d(x0 + x_bt3, y0 + y_bt3), 0, 0, 0)
                    objFill.AddVertexAt(4, New Point2d(x0 + x_bt4, y0 + y_bt4), 0, 0, 0)
                    objFill.AddVertexAt(5, New Point2d(x0 + x_bt5, y0 + y_bt5), 0, 0, 0)
                    objFill.AddVertexAt(6, New Point2d(x0 + x_bt6, y0 + y_bt6), 0, 0, 0)
                    objFill.AddVertexAt(7, New Point2d(x0 + x_bt7, y0 + y_bt7), 0, 0, 0)
                    ' Only the segments from vertices 2 and 4 are arcs. The hook segments from
                    ' vertices 0 and 6 stay straight diagonals of 20 by 20.
                    objFill.SetBulgeAt(2, x_vatlieu_ngang)
                    objFill.SetBulgeAt(4, x_vatlieu_ngang)
                    ' Only vertex 7's widths are reset; the other vertices already have zero
                    ' widths from AddVertexAt.
                    objFill.SetStartWidthAt(7, 0)
                    objFill.SetEndWidthAt(7, 0)
                    ' This shape goes on the LA_TC layer and stores no hook length M.
                    objFill.Layer = LA_TC()
                    objFill.Closed = False
                    Dim sInfor As New SteelInfor With {
                        .Block = "TH.9",
                        .L1 = CStr(s1),
                        .L2 = CStr(s2),
                        .L3 = CStr(s3),
                        .CauKien = TENCK,
                        .SLA = CStr(SLCK * SL),
                        .sh = SH,
                        .dk = CStr(DK),
                        .Sl1 = CStr(SL)
                    }
                    If sInfor.IsNN Then sInfor.SaveTo(objFill)
                    If xmb.IsNN Then Xdatas.AddXdata(objFill, xmb, "")
                    acBlkTblRec.AppendEntity(objFill)
                    acTrans.AddNewlyCreatedDBObject(objFill, True)
                    acTrans.Commit()
                End Using
            End Using
        Catch ex As Exception
            ' Errors are written to the editor with a "U" label, and nothing is committed.
            EDs.WriteLine("Addpolyline U: " & ex.Message, "")
        End Try
    End Sub
End Module

' Draws reinforcing-bar symbols into the model space of the active AutoCAD drawing. It makes three
' kinds: a hooked six-vertex polyline, a six-vertex bent bar, and rows of "BLOCK.TC" block
' references spaced along a length. Each drawing routine follows the same steps: open its own
' transaction and model space for write, build the entity, attach a Tao_Thep.SteelInfor record
' through SaveTo when IsNN holds, add xdata under the xmb name, then commit. The routines share no
' state. Lay_Vi_Tri_Thep_tron repeats the spacing rule used by the Ceiling-based row routines. Any
' exception is caught and reported, so callers never see it.
Imports vallavan.sxBasic
Imports Autodesk.AutoCAD.DatabaseServices
Imports AC = Autodesk.AutoCAD.ApplicationServices.Application
Imports Acad = Autodesk.AutoCAD.ApplicationServices.Core.Application
Imports acdb = Autodesk.AutoCAD.DatabaseServices
Imports Math = System.Math
Imports DPs = Autodesk.AutoCAD.DatabaseServices.Polyline
Partial Module mdl_thep_thay_doi_chieu_dai
    ''' <summary>
    ''' Draws a hooked bar as one open polyline: a short lead-in, an arc, a straight run, a second
    ''' arc and a lead-out. HuongMoc ("T", "B", "R" or "L") picks the side and direction. Lopbv
    ''' pulls both ends in from the (x1,y1)-(x2,y2) span. The shape is built in local coordinates
    ''' and then shifted by (x0,y0). The bar length L and a hook value chosen from DK are stored on
    ''' the entity.
    ''' </summary>
    Public Sub AddTH3M(ByVal x0 As Double, y0 As Double, x1 As Double, y1 As Double, x2 As Double, y2 As Double, L As Double, Lopbv As Double, HuongMoc As String, TENCK As String, SLCK As Double, SH As String, DK As Double, SL As Double, Optional xmb As String = "MIVELIA.MBD.TCT.MB")
        Try
            ' The document lock covers the whole transaction. It is released only after Commit,
            ' when the outer Using ends.
            Using Curs.Document.LockDocument
                Dim doc As Autodesk.AutoCAD.ApplicationServices.Document = acad.DocumentManager.MdiActiveDocument
                Dim db As Autodesk.AutoCAD.DatabaseServices.Database = doc.Database
                Using tr As Autodesk.AutoCAD.DatabaseServices.Transaction = db.TransactionManager.StartTransaction()
                    ' Mở BlockTable để đọc
                    Dim blkTbl As acdb.BlockTable = tr.GetObject(db.BlockTableId, acdb.OpenMode.ForRead)
                    ' Model space is opened for write because the finished polyline is appended to
                    ' it at the end of the transaction.
                    Dim blkTblRec As acdb.BlockTableRecord = tr.GetObject(blkTbl(acdb.BlockTableRecord.ModelSpace), acdb.OpenMode.ForWrite)
                    ' d sets both the hook height (the vertical step is d, from +d/2 to -d/2) and
                    ' the length of the lead-in and lead-out legs beyond Lopbv.
                    Dim d As Double = 20
                    Dim xb1, yb1, xb2, yb2, xb3, yb3, xb4, yb4, xb5, yb5, xb6, yb6, Puls As Double
                    ' Worked example for "T" with x1=0, y1=0, x2=1000, Lopbv=30: the vertices are
                    ' (50,10), (30,10), (30,-10), (970,-10), (970,10), (950,10). Only y1 sets the
                    ' heights in this case.
                    If HuongMoc = "T" Then
                        xb1 = x1 + Lopbv + d
                        yb1 = y1 + d * 0.5
                        xb2 = x1 + Lopbv
                        yb2 = yb1
                        xb3 = xb2
                        yb3 = y1 - d * 0.5
                        xb4 = x2 - Lopbv
                        yb4 = yb3
                        xb5 = xb4
                        yb5 = yb1
                        xb6 = x2 - (Lopbv + d)
                        yb6 = yb1
                        Puls = 1
                    ElseIf HuongMoc = "B" Then
                        xb1 = x2 + Lopbv + d
                        yb1 = y1 - d * 0.5
                        xb2 = x2 + Lopbv
                        yb2 = yb1
                        xb3 = xb2
                        yb3 = y1 + d * 0.5
                        xb4 = x1 - Lopbv
                        yb4 = yb3
                        xb5 = xb4
                        yb5 = yb1
                        xb6 = x1 - (Lopbv + d)
                        yb6 = yb1
                        Puls = -1
                    ElseIf HuongMoc = "R" Then
                        xb1 = x1 + d * 0.5
                        yb1 = y1 + Lopbv + d
                        xb2 = xb1
                        yb2 = y1 + Lopbv
                        xb3 = x1 - d * 0.5
                        yb3 = yb2
                        xb4 = xb3
                        yb4 = y2 - Lopbv
                        xb5 = xb1
                        yb5 = yb4
                        xb6 = xb1
                        yb6 = y2 - (Lopbv + d)
                        Puls = -1
                    ElseIf HuongMoc = "L" Then
                        xb1 = x1 - d * 0.5
                        yb1 = y2 + Lopbv + d
                        xb2 = xb1
                        yb2 = y2 + Lopbv
                        xb3 = x1 + d * 0.5
                        yb3 = yb2
                        xb4 = xb3
                        yb4 = y1 - Lopbv
                        xb5 = xb1
                        yb5 = yb4
                        xb6 = xb1
                        yb6 = y1 - (Lopbv + d)
                        Puls = 1
                    End If
                    ' If HuongMoc matches none of the four codes, every coordinate and Puls keep
                    ' their Double default of 0. The result is six vertices stacked on (x0,y0)
                    ' with no arcs.
                    Dim oPolyline As New Autodesk.AutoCAD.DatabaseServices.Polyline()
                    oPolyline.SetDatabaseDefaults()
                    oPolyline.AddVertexAt(0, New Autodesk.AutoCAD.Geometry.Point2d(xb1 + x0, yb1 + y0), 0, 0, 0)
                    oPolyline.AddVertexAt(1, New Autodesk.AutoCAD.Geometry.Point2d(xb2 + x0, yb2 + y0), 0, 0, 0)
                    oPolyline.AddVertexAt(2, New Autodesk.AutoCAD.Geometry.Point2d(xb3 + x0, yb3 + y0), 0, 0, 0)
                    oPolyline.AddVertexAt(3, New Autodesk.AutoCAD.Geometry.Point2d(xb4 + x0, yb4 + y0), 0, 0, 0)
                    oPolyline.AddVertexAt(4, New Autodesk.AutoCAD.Geometry.Point2d(xb5 + x0, yb5 + y0), 0, 0, 0)
                    oPolyline.AddVertexAt(5, New Autodesk.AutoCAD.Geometry.Point2d(xb6 + x0, yb6 + y0), 0, 0, 0)
                    ' d cancels out, so both bulges equal Puls × 2.5 × 1.4142 / 3.4142, about
                    ' ±1.0355, whatever the value of d. Only segments 1 and 3, the two vertical
                    ' steps, are curved. A negative bulge turns the arc clockwise.
                    oPolyline.SetBulgeAt(1, Puls * (d * 2.5 / 3.4142) / (d / 1.4142))
                    oPolyline.SetBulgeAt(3, Puls * (d * 2.5 / 3.4142) / (d / 1.4142))
                    ' Clears the width at all six vertices so the bar draws as a thin line, even
                    ' if SetDatabaseDefaults or a layer would give it a width.
                    For k As Integer = 0 To 5
                        oPolyline.SetStartWidthAt(k, 0)
                        oPolyline.SetEndWidthAt(k, 0)
                    Next
                    oPolyline.Layer = LA_TD()
                    oPolyline.Closed = False
                    Dim L1 As Double
                    ' Maps the bar size DK to the stored M value: 6→50, 8→60, 10→80. Any other
                    ' size, including 12 or a non-integer, falls through to 100.
                    If DK = 6 Then
                        L1 = 50
                    ElseIf DK = 8 Then
                        L1 = 60
                    ElseIf DK = 10 Then
                        L1 = 80
                    Else
                        L1 = 100
                    End If
                    Dim L2 As Double
                    L2 = L
                    ' SLA is the member count times the bar count, for example SLCK=4 and SL=10
                    ' give 40. L2 holds the straight length L as passed in, not a length measured
                    ' from the drawn vertices.
                    Dim SessionSteel As New Tao_Thep.SteelInfor With {
                        .Block = "TH.3",
                        .L2 = L2,
                        .M = L1,
                        .CauKien = TENCK,
                        .SLA = SLCK * SL,
                        .SH = SH,
                        .DK = DK,
                        .SL1 = SL
                            }
                    ' The steel record and the xdata are attached while the polyline is still
                    ' outside the database. Only after that is it appended and registered with the
                    ' transaction.
                    If SessionSteel.IsNN Then SessionSteel.SaveTo(oPolyline)
                    If xmb.IsNN Then Call Xdatas.AddXdata(oPolyline, xmb, "")
                    ' Add the new object to the block table record and the transaction
                    blkTblRec.AppendEntity(oPolyline)
                    tr.AddNewlyCreatedDBObject(oPolyline, True)
                    ' Save the new object to the database

                    tr.Commit()

                End Using
            End Using
        Catch ex As Exception
            ' Any failure ends here before Commit. The transaction is then disposed uncommitted,
            ' so no partial polyline is left behind. The message goes to EDs.WriteLine rather than
            ' a dialog.
            Call EDs.WriteLine("Addpolyline Đai: " & ex.Message, "")
        End Try

    End Sub
    ''' <summary>
    ''' Inserts a single "BLOCK.TC" block reference at (x0,y0) and tags it as shape TH.9. The tag
    ''' holds the three leg lengths and their sum.
    ''' </summary>
    Public Sub AddTH9MC(ByVal x0 As Double, y0 As Double, L1 As Double, L2 As Double, L3 As Double, TENCK As String, SLCK As Double, SH As String, DK As Double, SL As Double, Optional xmb As String = "MIVELIA.MBD.TCT.MC")
        Try
            Dim doc As Autodesk.AutoCAD.ApplicationServices.Document = acad.DocumentManager.MdiActiveDocument
            Dim db As Autodesk.AutoCAD.DatabaseServices.Database = doc.Database
            Using tr As Autodesk.AutoCAD.DatabaseServices.Transaction = db.TransactionManager.StartTransaction()
                ' Mở BlockTable để đọc
                Dim blkTbl As acdb.BlockTable = tr.GetObject(db.BlockTableId, acdb.OpenMode.ForRead)
                Dim blkTblRec As acdb.BlockTableRecord = tr.GetObject(blkTbl(acdb.BlockTableRecord.ModelSpace), acdb.OpenMode.ForWrite)
                ' The block is looked up by name in the working database. When the search returns
                ' ObjectId.Null, nothing is inserted, but the empty transaction still commits
                ' without error.
                Dim blockId As ObjectId = Tbls.Search(HostApplicationServices.WorkingDatabase, "BLOCK.TC", Tbls.TBType.Block)
                If Not blockId = ObjectId.Null Then
                    Dim acBlkRef As New BlockReference(New Autodesk.AutoCAD.Geometry.Point3d(x0, y0, 0), blockId)
                    blkTblRec.AppendEntity(acBlkRef)
                    tr.AddNewlyCreatedDBObject(acBlkRef, True)
                    ' DAI is the plain sum of the legs; for example, L1=100, L2=2000, L3=100 give
                    ' 2100.
                    Dim SessionSteel As New Tao_Thep.SteelInfor With {
                    .Block = "TH.9",
                    .L1 = L1,
                    .L2 = L2,
                    .L3 = L3,
                    .DAI = L1 + L2 + L3,
                    .CauKien = TENCK,
                    .SLA = SLCK * SL,
                    .SH = SH,
                    .DK = DK,
                    .SL1 = SL
                    }
                    If SessionSteel.IsNN Then SessionSteel.SaveTo(acBlkRef)
                    If xmb.IsNN Then Call Xdatas.AddXdata(acBlkRef, xmb, "")
                End If
                ' Save the new object to the database

                tr.Commit()
            End Using
        Catch ex As Exception
            ' Every failure shows the same message box, and nothing from this call is kept because
            ' Commit is never reached.
            MsgBox("Lỗi vẽ thép tròn", vbExclamation, "Err Pline")
        End Try

    End Sub
    ''' <summary>
    ''' Places a row of "BLOCK.TC" markers along x, from x0 to x0+L_rai, with a spacing no larger
    ''' than A_rai. Every marker carries an identical TH.9 record.
    ''' </summary>
    Public Sub AddTH9MC_Ar(ByVal x0 As Double, y0 As Double, L1 As Double, L2 As Double, L3 As Double, L_rai As Double, A_rai As Double, TENCK As String, SLCK As Double, SH As String, DK As Double, SL As Double, Optional xmb As String = "MIVELIA.MBD.TCT.MC")
        Try
            Dim doc As Autodesk.AutoCAD.ApplicationServices.Document = acad.DocumentManager.MdiActiveDocument
            Dim db As Autodesk.AutoCAD.DatabaseServices.Database = doc.Database
            Using tr As Autodesk.AutoCAD.DatabaseServices.Transaction = db.TransactionManager.StartTransaction()
                ' Mở BlockTable để đọc
                Dim blkTbl As acdb.BlockTable = tr.GetObject(db.BlockTableId, acdb.OpenMode.ForRead)
                Dim blkTblRec As acdb.BlockTableRecord = tr.GetObject(blkTbl(acdb.BlockTableRecord.ModelSpace), acdb.OpenMode.ForWrite)
                Dim blockId As ObjectId = Tbls.Search(HostApplicationServices.WorkingDatabase, "BLOCK.TC", Tbls.TBType.Block)
                If Not blockId = ObjectId.Null Then
                    ' Ceiling makes the gap count round up, so the real spacing never exceeds
                    ' A_rai. For example, L_rai=1000 and A_rai=150 give 6.67→7 gaps and dL≈142.86.
                    ' When A_rai is 0 the quotient is not finite, the Integer conversion throws,
                    ' and the Catch shows its message.
                    Dim sLR As Integer = Math.Ceiling(L_rai / A_rai)
                    Dim dL As Double = If(sLR = 0, 0, L_rai / sLR)
                    ' The loop is inclusive, so it draws sLR+1 markers with both ends included (8
                    ' in the example above). When L_rai is 0, sLR and dL are both 0 and a single
                    ' marker sits at x0.
                    For i As Integer = 0 To sLR
                        Dim dx As Double = x0 + i * dL
                        Dim acBlkRef As New BlockReference(New Autodesk.AutoCAD.Geometry.Point3d(dx, y0, 0), blockId)
                        blkTblRec.AppendEntity(acBlkRef)
                        tr.AddNewlyCreatedDBObject(acBlkRef, True)
                        ' A fresh SteelInfor is built for each marker with the same values. Each
                        ' block reference therefore carries its own full copy of SLA and the
                        ' lengths.
                        Dim SessionSteel As New Tao_Thep.SteelInfor With {
                    .Block = "TH.9",
                    .L1 = L1,
                    .L2 = L2,
                    .L3 = L3,
                    .DAI = L1 + L2 + L3,
                    .CauKien = TENCK,
                    .SLA = SLCK * SL,
                    .SH = SH,
                    .DK = DK,
                    .SL1 = SL
                    }
                        If SessionSteel.IsNN Then SessionSteel.SaveTo(acBlkRef)
                        If xmb.IsNN Then Call Xdatas.AddXdata(acBlkRef, xmb, "")
                    Next
                End If
                ' Save the new object to the database

                tr.Commit()
            End Using
        Catch ex As Exception
            MsgBox("Lỗi vẽ thép tròn", vbExclamation, "Err Pline")
        End Try

    End Sub
    ''' <summary>
    ''' Draws the same Ceiling-spaced marker row, but the row starts at (x0+x1, y0+y1). MOC chooses
    ''' whether each marker is tagged as a hooked TH.9 bar or a straight TH.2 bar. The xdata name is
    ''' fixed rather than passed in.
    ''' </summary>
    Public Sub Add_TH9_TH2_MC_Ar(ByVal x0 As Double, y0 As Double, x1 As Double, y1 As Double, L As Double, M As Double, L_rai As Double, A_rai As Double, TENCK As String, SLCK As Double, SH As String, DK As Double, SLFA As Double, MOC As Boolean)
        Dim xmb As String = "MIVELIA.MBD.TCT.MC"
        Try
            Dim doc As Autodesk.AutoCAD.ApplicationServices.Document = acad.DocumentManager.MdiActiveDocument
            Dim db As Autodesk.AutoCAD.DatabaseServices.Database = doc.Database
            Using tr As Autodesk.AutoCAD.DatabaseServices.Transaction = db.TransactionManager.StartTransaction()
                ' Mở BlockTable để đọc
                Dim blkTbl As acdb.BlockTable = tr.GetObject(db.BlockTableId, acdb.OpenMode.ForRead)
                Dim blkTblRec As acdb.BlockTableRecord = tr.GetObject(blkTbl(acdb.BlockTableRecord.ModelSpace), acdb.OpenMode.ForWrite)
                Dim blockId As ObjectId = Tbls.Search(HostApplicationServices.WorkingDatabase, "BLOCK.TC", Tbls.TBType.Block)
                If Not blockId = ObjectId.Null Then
                    Dim sLR As Integer = Math.Ceiling(L_rai / A_rai)
                    Dim dL As Double = If(sLR = 0, 0, L_rai / sLR)
                    For i As Integer = 0 To sLR
                        ' (x1,y1) acts as an offset from the base point (x0,y0). The markers then
                        ' step along x by dL, exactly as in AddTH9MC_Ar.
                        Dim dx As Double = x0 + x1 + (i) * dL
                        Dim acBlkRef As New BlockReference(New Autodesk.AutoCAD.Geometry.Point3d(dx, y0 + y1, 0), blockId)
                        blkTblRec.AppendEntity(acBlkRef)
                        tr.AddNewlyCreatedDBObject(acBlkRef, True)
                        ' With hooks, both end legs are M and the total is L+2M; for example,
                        ' L=3000 and M=100 store DAI=3200.
                        If MOC = True Then
                            Dim SessionSteel As New Tao_Thep.SteelInfor With {
                            .Block = "TH.9",
                            .L1 = M,
                            .L2 = L,
                            .L3 = M,
                            .DAI = L + 2 * M,
                            .CauKien = TENCK,
                            .SLA = SLCK * SLFA,
                            .SH = SH,
                            .DK = DK,
                            .SL1 = SLFA
                            }

                            If SessionSteel.IsNN Then SessionSteel.SaveTo(acBlkRef)
                        Else
                            ' Without hooks, only L2 and DAI are set, both to L, so no L1 or L3 is
                            ' stored.
                            Dim SessionSteel As New Tao_Thep.SteelInfor With {
                            .Block = "TH.2",
                            .L2 = L,
                            .DAI = L,
                            .CauKien = TENCK,
                            .SLA = SLCK * SLFA,
                            .SH = SH,
                            .DK = DK,
                            .SL1 = SLFA
                            }
                            If SessionSteel.IsNN Then SessionSteel.SaveTo(acBlkRef)
                        End If

                        If xmb.IsNN Then Call Xdatas.AddXdata(acBlkRef, xmb, "")

                    Next
                End If
                ' Save the new object to the database

                tr.Commit()
            End Using
        Catch ex As Exception
            MsgBox("Lỗi vẽ thép tròn", vbExclamation, "Err Pline")
        End Try


    End Sub

    ''' <summary>
    ''' Returns the marker spacing dL using the same Ceiling rule as AddTH9MC_Ar and
    ''' Add_TH9_TH2_MC_Ar. For example, L_rai=900 and A_rai=200 give 4.5→5 gaps and 180; an L_rai of
    ''' 0 returns 0.
    ''' </summary>
    Public Function Lay_Vi_Tri_Thep_tron(ByVal x0 As Double, y0 As Double, x1 As Double, y1 As Double, L_rai As Double, A_rai As Double)
        Dim sLR As Integer = Math.Ceiling(L_rai / A_rai)
        Return If(sLR = 0, 0, L_rai / sLR)
    End Function

    ''' <summary>
    ''' Draws a row of straight TH.2 markers from x0 to x0+L_rai, using the Floor-based count
    ''' described below, and tags each one with the length L.
    ''' </summary>
    Public Sub AddTH2MC_Ar1(ByVal x0 As Double, y0 As Double, L As Double, L_rai As Double, A_rai As Double, TENCK As String, SLCK As Double, SH As String, DK As Double, SL As Double, Optional xmb As String = "MIVELIA.MBD.TCT.MC")
        Try
            Dim doc As Autodesk.AutoCAD.ApplicationServices.Document = acad.DocumentManager.MdiActiveDocument
            Dim db As Autodesk.AutoCAD.DatabaseServices.Database = doc.Database
            Using tr As Autodesk.AutoCAD.DatabaseServices.Transaction = db.TransactionManager.StartTransaction()
                ' Mở BlockTable để đọc
                Dim blkTbl As acdb.BlockTable = tr.GetObject(db.BlockTableId, acdb.OpenMode.ForRead)
                Dim blkTblRec As acdb.BlockTableRecord = tr.GetObject(blkTbl(acdb.BlockTableRecord.ModelSpace), acdb.OpenMode.ForWrite)
                Dim blockId As ObjectId = Tbls.Search(HostApplicationServices.WorkingDatabase, "BLOCK.TC", Tbls.TBType.Block)
                If Not blockId = ObjectId.Null Then
                    ' This variant uses Floor, so the spacing is at least A_rai and exactly sLR
                    ' markers are drawn, ends included. Example: L_rai 1000 and A_rai 150 give sLR
                    ' 7 and dL about 166.67, one marker fewer than the Ceiling routines. When
                    ' L_rai < A_rai, sLR is 1 and the single marker sits at x0.
                    Dim sLR As Integer = CInt(Math.Floor(L_rai / A_rai) + 1)
                    ' When L_rai is an exact multiple of A_rai, the Floor and Ceiling rules agree.
                    ' For example, 900 and 150 give 7 markers 150 apart with either rule.
                    Dim dL As Double = If(sLR > 1, L_rai / (sLR - 1), 0)
                    ' The loop is 0 To sLR-1, unlike the 0 To sLR of the Ceiling routines, because
                    ' sLR here already counts markers rather than gaps.
                    For i As Integer = 0 To sLR - 1
                        Dim dx As Double = x0 + i * dL
                        Dim acBlkRef As New BlockReference(New Autodesk.AutoCAD.Geometry.Point3d(dx, y0, 0), blockId)
                        blkTblRec.AppendEntity(acBlkRef)
                        tr.AddNewlyCreatedDBObject(acBlkRef, True)
                        Dim SessionSteel As New Tao_Thep.SteelInfor With {
                            .Block = "TH.2",
                            .L2 = L,
                            .DAI = L,
                            .CauKien = TENCK,
                            .SLA = SLCK * SL,
                            .SH = SH,
                            .DK = DK,
                            .SL1 = SL
                            }
                        If SessionSteel.IsNN Then SessionSteel.SaveTo(acBlkRef)
                        If xmb.IsNN Then Call Xdatas.AddXdata(acBlkRef, xmb, "")
                    Next
                End If
                ' Save the new object to the database

                tr.Commit()
            End Using
        Catch ex As Exception
            MsgBox("Lỗi vẽ thép tròn", vbExclamation, "Err Pline")
        End Try

    End Sub
    ''' <summary>
    ''' Draws a six-vertex bar that runs from (x1,y1) to (x2,y2) to (x3,y3), with a 25-unit return
    ''' at each end and one arc near the second point. All points are shifted by (x0,y0). The two
    ''' rounded leg lengths are stored as a TH.6 record.
    ''' </summary>
    Public Sub AddTH6CC(ByVal x0 As Double, y0 As Double, x1 As Double, y1 As Double, x2 As Double, y2 As Double, x3 As Double, y3 As Double, LoR As String, TENCK As String, SLCK As Double, SH As String, DK As Double, SL As Double, Optional xmb As String = "MIVELIA.MBD.TCT.MB")
        Dim xx1 As Double
        Dim xx2 As Double
        Dim xx3 As Double
        Dim xx4 As Double
        Dim Puls As Double
        ' The offsets and the bulge sign depend only on whether x1 > x2: both LoR branches assign
        ' the same values. When x1 > x2, xx1 becomes -25 and the bulge turns negative, so the
        ' start hook and the arc face the other way.
        If LoR = "L" Then
            If x1 > x2 Then
                xx1 = -25
                xx2 = 25
                xx3 = -25
                xx4 = -25
                Puls = -0.41421123542850447
            Else
                xx1 = 25
                xx2 = 25
                xx3 = -25
                xx4 = -25
                Puls = 0.41421123542850447
            End If
        Else
            If x1 > x2 Then
                xx1 = -25
                xx2 = 25
                xx3 = -25
                xx4 = -25
                Puls = -0.41421123542850447
            Else
                xx1 = 25
                xx2 = 25
                xx3 = -25
                xx4 = -25
                Puls = 0.41421123542850447
            End If
        End If
        Try
            Dim doc As Autodesk.AutoCAD.ApplicationServices.Document = acad.DocumentManager.MdiActiveDocument
            Dim db As Autodesk.AutoCAD.DatabaseServices.Database = doc.Database
            Using tr As Autodesk.AutoCAD.DatabaseServices.Transaction = db.TransactionManager.StartTransaction()
                ' Mở BlockTable để đọc
                Dim blkTbl As acdb.BlockTable = tr.GetObject(db.BlockTableId, acdb.OpenMode.ForRead)
                Dim blkTblRec As acdb.BlockTableRecord = tr.GetObject(blkTbl(acdb.BlockTableRecord.ModelSpace), acdb.OpenMode.ForWrite)
                Dim oPolyline As New Autodesk.AutoCAD.DatabaseServices.Polyline()
                oPolyline.SetDatabaseDefaults()
                ' Worked example with x0=y0=0, (x1,y1)=(0,0), (x2,y2)=(1000,0) and x1<x2: the
                ' first four vertices are (25,25), (0,0), (975,0) and (1000,25). The last two are
                ' (x3,y3) and (x3-25,y3-25).
                oPolyline.AddVertexAt(0, New Autodesk.AutoCAD.Geometry.Point2d(x1 + xx1 + x0, y1 + xx2 + y0), 0, 0, 0)
                oPolyline.AddVertexAt(1, New Autodesk.AutoCAD.Geometry.Point2d(x1 + x0, y1 + y0), 0, 0, 0)
                oPolyline.AddVertexAt(2, New Autodesk.AutoCAD.Geometry.Point2d(x2 - xx1 + x0, y2 + y0), 0, 0, 0)
                oPolyline.AddVertexAt(3, New Autodesk.AutoCAD.Geometry.Point2d(x2 + x0, y2 + 25 + y0), 0, 0, 0)
                oPolyline.AddVertexAt(4, New Autodesk.AutoCAD.Geometry.Point2d(x3 + x0, y3 + y0), 0, 0, 0)
                oPolyline.AddVertexAt(5, New Autodesk.AutoCAD.Geometry.Point2d(x3 + xx3 + x0, y3 + xx4 + y0), 0, 0, 0)
                ' Only segment 2, from (x2-xx1,y2) to (x2,y2+25), is curved, which rounds the
                ' corner at the second point. Puls only flips the direction of the arc.
                oPolyline.SetBulgeAt(2, Puls)
                oPolyline.SetStartWidthAt(5, 0)
                oPolyline.SetEndWidthAt(5, 0)
                oPolyline.Layer = LA_TC()

                oPolyline.Closed = False
                Dim L1, L2 As Double
                ' DaiAB gives each leg length, and Math.Round to 0 digits rounds halves to even by
                ' default; for example, 1000.5 is stored as 1000 and 1001.5 as 1002.
                L1 = Math.Round(DaiAB(x1, y1, x2, y2), 0)
                L2 = Math.Round(DaiAB(x2, y2, x3, y3), 0)

                Dim SessionSteel As New Tao_Thep.SteelInfor With {
                    .Block = "TH.6",
                    .L1 = L1,
                    .L2 = L2,
                    .CauKien = TENCK,
                    .SLA = SLCK * SL,
                    .SH = SH,
                    .DK = DK,
                    .SL1 = SL
                    }
                ' As in AddTH3M, the record and the xdata are attached before the polyline is
                ' appended to model space.
                If SessionSteel.IsNN Then SessionSteel.SaveTo(oPolyline)
                If xmb.IsNN Then Call Xdatas.AddXdata(oPolyline, xmb, "")
                ' Add the new object to the block table record and the transaction
                blkTblRec.AppendEntity(oPolyline)
                tr.AddNewlyCreatedDBObject(oPolyline, True)
                ' Save the new object to the database

                tr.Commit()
            End Using
        Catch ex As Exception
            ' Any failure, including one from DaiAB or SaveTo, lands here before Commit, so no
            ' polyline is kept.
            MsgBox("Chưa vẽ được thép", vbExclamation, "Err Pline")
        End Try

    End Sub
End Module

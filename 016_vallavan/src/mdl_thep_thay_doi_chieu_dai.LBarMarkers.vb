' Places reinforcing-bar markers into the model space of the active AutoCAD drawing and tags each
' marker with bar data. Most routines insert a block reference found by name. They fill a
' SteelInfor with the shape code, lengths, member name, quantities, mark and diameter, write it
' onto the reference through SaveTo, and add an extended-data marker. One routine draws the bent
' bar as a polyline with a quarter-circle corner instead, and another lays a grid of references
' and keeps only its border. Each routine works inside one transaction that commits only at the
' end; a thrown error is caught and reported, and the disposed uncommitted transaction adds
' nothing.
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.Runtime
Imports Wms = Autodesk.AutoCAD.ApplicationServices.Application
Imports Dbs = Autodesk.AutoCAD.DatabaseServices
Imports Brs = Autodesk.AutoCAD.EditorInput
Imports Mts = Autodesk.AutoCAD.Geometry
Imports Rts = Autodesk.AutoCAD.Runtime
Imports vallavan.sxBasic
Imports vallavan.Tao_Thep

Partial Module mdl_thep_thay_doi_chieu_dai
    ''' <summary>
    ''' Inserts BLOCK.TC unscaled at (x0, y0) and records a TH.6 bar on it with total count SLCK *
    ''' SL. For example, 4 members with SL = 6 bars each gives SLA = 24. If BLOCK.TC is not defined,
    ''' the transaction still commits, nothing is added and no message is shown.
    ''' </summary>
    Public Sub AddTH6MB(ByVal x0 As Double, ByVal y0 As Double, ByVal L1 As Double, ByVal L2 As Double,
                        ByVal TENCK As String, ByVal SLCK As Double, ByVal SH As String, ByVal DK As Double,
                        ByVal SL As Double, Optional xmb As String = "MIVELIA.MBD.TCT.MC")
        Try
            ' Unlike AddTH6, this routine takes no document lock, so it relies on the caller's
            ' context allowing writes to the active document.
            Dim doc = Core.Application.DocumentManager.MdiActiveDocument
            Dim db = doc.Database
            Using trans As Transaction = db.TransactionManager.StartTransaction
                Dim bt = CType(trans.GetObject(db.BlockTableId, OpenMode.ForRead), BlockTable)
                Dim ms = CType(trans.GetObject(bt(BlockTableRecord.ModelSpace), OpenMode.ForWrite), BlockTableRecord)

                ' The check below treats ObjectId.Null as a missing block definition.
                Dim id = Tbls.Search(HostApplicationServices.WorkingDatabase, "BLOCK.TC", Tbls.TBType.Block)
                If id <> ObjectId.Null Then

                    Dim pnt0 = New Point3d(x0, y0, 0)
                    ' The reference is appended and registered with the transaction before any bar
                    ' data is attached, so it is already in the database when SaveTo runs.
                    Dim bloc0 = New BlockReference(pnt0, id) : ms.AppendEntity(bloc0)
                    trans.AddNewlyCreatedDBObject(bloc0, True)

                    Dim th6 As New SteelInfor
                    th6.Block = "TH.6"
                    th6.L1 = L1
                    th6.L2 = L2
                    ' DAI is the developed length as the sum of both legs, e.g. L1 = 150 and L2 =
                    ' 2000 give 2150.
                    th6.DAI = L1 + L2
                    th6.CauKien = TENCK
                    th6.SLA = SLCK * SL
                    th6.SH = SH
                    th6.DK = DK
                    th6.SL1 = SL
                    ' SaveTo runs only when th6.IsNN is true; otherwise the block is placed with
                    ' no bar data.
                    If th6.IsNN Then
                        th6.SaveTo(bloc0)
                    End If

                    ' The xmb marker is written with an empty value, and only when IsNN accepts
                    ' xmb.
                    If xmb.IsNN Then bloc0.AddXdata(xmb, "")
                End If

                trans.Commit()
            End Using
        Catch ex As Exception
            ' By this point the Using block has disposed the uncommitted transaction, so a partly
            ' built reference is not kept; ex itself is not shown.
            MsgBox("Lỗi vẽ thép tròn", vbExclamation, "Err Pline")
        End Try
    End Sub
    ''' <summary>
    ''' Draws a TH.6 bar as an open six-vertex polyline shifted by (x0, y0): a short end tick, the
    ''' hook leg of length MOC, a radius-20 quarter-circle corner, the main run between the two
    ''' points and a closing tick. ToB picks which end and direction the hook takes.
    ''' </summary>
    Public Sub AddTH6(ByVal x0 As Double, ByVal y0 As Double,
                        ByVal x1 As Double, ByVal y1 As Double,
                        ByVal x2 As Double, ByVal y2 As Double,
                        ByVal MOC As Double, ByVal ToB As String,
                        ByVal TENCK As String, ByVal SLCK As Double, ByVal SH As String, ByVal DK As Double, ByVal SL As Double,
                        Optional xmb As String = "MIVELIA.MBD.TCT.MB")
        Try
            ' The document lock is held for the whole transaction because model space is modified.
            Using lock = Curs.Document.LockDocument

                Dim doc = Core.Application.DocumentManager.MdiActiveDocument
                Dim db = doc.Database
                Using trans As Transaction = db.TransactionManager.StartTransaction
                    Dim bt = CType(trans.GetObject(db.BlockTableId, OpenMode.ForRead), BlockTable)
                    Dim ms = CType(trans.GetObject(bt(BlockTableRecord.ModelSpace), OpenMode.ForWrite), BlockTableRecord)
                    ' l1 is both the corner radius and the leg length of each end tick, in drawing
                    ' units.
                    Dim l1 = 20.0
                    Dim x01, y01, x02, y02, x03, y03, x04, y04, x05, y05 As Double
                    Dim xx02, yy02 As Double
                    Dim BLG As Double
                    ' Worked TL case with x1 = 0, y1 = 0, x2 = 1000 and MOC = 200: vertices run
                    ' (20,180), (0,200), (0,20), arc to (20,0), then (1000,0) and back to
                    ' (980,20); the hook rises at x1 and the run extends right to x2.
                    If ToB = "TL" Then
                        x01 = x1 + l1 : y01 = y1 + MOC - l1
                        x02 = x1 : y02 = y1 + MOC
                        x03 = x02 : y03 = y1 + l1
                        x04 = x01 : y04 = y1
                        x05 = x2 : y05 = y04
                        xx02 = x05 - l1 : yy02 = y03
                        ' A bulge of about tan(22.5°) makes a 90-degree arc. The positive sign
                        ' turns it counterclockwise, going from (x1, y1+20) down and right to
                        ' (x1+20, y1) around the centre (x1+20, y1+20).
                        BLG = +0.4142112354285
                    ElseIf ToB = "TR" Then
                        ' Mirrors TL left to right: the hook sits at x2, the run goes back toward
                        ' x1, and the opposite bulge sign keeps the arc bending toward the run.
                        x01 = x2 - l1 : y01 = y2 + MOC - l1
                        x02 = x2 : y02 = y2 + MOC
                        x03 = x02 : y03 = y2 + l1
                        x04 = x01 : y04 = y2
                        x05 = x1 : y05 = y04
                        xx02 = x05 + l1 : yy02 = y03
                        BLG = -0.4142112354285
                    ElseIf ToB = "BL" Then
                        ' Flips TL downward: the hook hangs below y1, so the arc direction
                        ' reverses.
                        x01 = x1 + l1 : y01 = y1 - MOC + l1
                        x02 = x1 : y02 = y1 - MOC
                        x03 = x02 : y03 = y1 - l1
                        x04 = x01 : y04 = y1
                        x05 = x2 : y05 = y04
                        xx02 = x05 - l1 : yy02 = y03
                        BLG = -0.4142112354285
                    ElseIf ToB = "BR" Then
                        ' Flips TR downward, hook below y2 at x2, with the bulge sign reversed
                        ' again.
                        x01 = x2 - l1 : y01 = y2 - MOC + l1
                        x02 = x2 : y02 = y2 - MOC
                        x03 = x02 : y03 = y2 - l1
                        x04 = x01 : y04 = y2
                        x05 = x1 : y05 = y04
                        xx02 = x05 + l1 : yy02 = y03
                        BLG = +0.4142112354285

                    ElseIf ToB = "RT" Then
                        ' In RT the hook runs right along y1 and the vertical run ends at -y2,
                        ' with its closing tick 20 above that.
                        x01 = x1 + MOC - l1 : y01 = y1 - l1
                        x02 = x1 + MOC : y02 = y1
                        x03 = x1 + l1 : y03 = y02
                        x04 = x1 : y04 = y01
                        x05 = x04 : y05 = -y2
                        xx02 = x03 : yy02 = -y2 + l1
                        BLG = +0.4142112354285
                    ElseIf ToB = "R" Then
                        ' The hook runs right from x1 to x1 + MOC along y1, and the vertical run
                        ' goes from y1 + 20 up to y2.
                        x01 = x1 + MOC - l1 : y01 = y1 + l1
                        x02 = x1 + MOC : y02 = y1
                        x03 = x1 + l1 : y03 = y02
                        x04 = x1 : y04 = y01
                        x05 = x04 : y05 = y2
                        xx02 = x03 : yy02 = y2 - l1
                        BLG = -0.4142112354285

                    ElseIf ToB = "L" Then
                        ' Mirror of R, with the hook extending left to x1 - MOC.
                        x01 = x1 - MOC + l1 : y01 = y1 + l1
                        x02 = x1 - MOC : y02 = y1
                        x03 = x1 - l1 : y03 = y02
                        x04 = x1 : y04 = y01
                        x05 = x04 : y05 = y2
                        xx02 = x03 : yy02 = y2 - l1
                        BLG = +0.4142112354285
                    End If

                    ' Any ToB other than the seven codes leaves every offset and BLG at zero, so
                    ' all six vertices fall on (x0, y0).
                    Dim pl = New Dbs.Polyline

                    pl.SetDatabaseDefaults()
                    ' Vertex order matters: SetBulgeAt(2) below shapes the segment from vertex 2
                    ' to vertex 3, which is the corner.
                    pl.AddVertexAt(0, New Point2d(x0 + x01, y0 + y01), 0, 0, 0)
                    pl.AddVertexAt(1, New Point2d(x0 + x02, y0 + y02), 0, 0, 0)
                    pl.AddVertexAt(2, New Point2d(x0 + x03, y0 + y03), 0, 0, 0)
                    pl.AddVertexAt(3, New Point2d(x0 + x04, y0 + y04), 0, 0, 0)
                    pl.AddVertexAt(4, New Point2d(x0 + x05, y0 + y05), 0, 0, 0)
                    pl.AddVertexAt(5, New Point2d(x0 + xx02, y0 + yy02), 0, 0, 0)
                    pl.SetBulgeAt(2, BLG)

                    ' Vertex 5 is the last vertex of an open polyline, so its widths affect no
                    ' drawn segment.
                    pl.SetStartWidthAt(5, 0)
                    pl.SetEndWidthAt(5, 0)
                    pl.Layer = LA_TC()
                    pl.Closed = False
                    '=========================================
                    Dim LB = Math.Round(DaiAB(x1, y1, x2, y2), 0)
                    ' L1 stores MOC and L2 stores the DaiAB of the two points rounded to a whole
                    ' number (e.g. 999.6 becomes 1000); DAI is not assigned in this routine.
                    Dim th6 As New SteelInfor
                    th6.Block = "TH.6"
                    th6.L1 = MOC
                    th6.L2 = LB
                    th6.CauKien = TENCK
                    th6.SLA = SLCK * SL
                    th6.SH = SH
                    th6.DK = DK
                    th6.SL1 = SL
                    If th6.IsNN Then
                        ' Bar data and the xmb marker are written before the polyline is appended
                        ' to model space.
                        th6.SaveTo(pl)
                    End If

                    If xmb.IsNN Then pl.AddXdata(xmb, "")
                    ms.AppendEntity(pl)
                    trans.AddNewlyCreatedDBObject(pl, True)
                    trans.Commit()
                End Using

            End Using

        Catch ex As Exception
            ' Errors are written through EDs.WriteLine instead of a message box; the transaction
            ' has already been disposed uncommitted.
            EDs.WriteLine("Addpolyline thép L: " & ex.Message, "")
        End Try
    End Sub
    ''' <summary>
    ''' Same as AddTH6MB, except the block is found by blockName, inserted with a uniform scale, and
    ''' also tagged with a sxCAD.SLXY entry carrying SL_Group.
    ''' </summary>
    Public Sub AddTH6MB_SC(ByVal x0 As Double, ByVal y0 As Double, ByVal L1 As Double, ByVal L2 As Double,
                        ByVal TENCK As String, ByVal SLCK As Double, ByVal SH As String, ByVal DK As Double,
                       ByVal SL As Double, ByVal SL_Group As Double, ByVal scale As Double,
                       ByVal blockName As String, Optional xmb As String = "MIVELIA.MBD.TCT.MC")
        Try
            Dim doc = Core.Application.DocumentManager.MdiActiveDocument
            Dim db = doc.Database
            Using trans As Transaction = db.TransactionManager.StartTransaction
                Dim bt = CType(trans.GetObject(db.BlockTableId, OpenMode.ForRead), BlockTable)
                Dim ms = CType(trans.GetObject(bt(BlockTableRecord.ModelSpace), OpenMode.ForWrite), BlockTableRecord)

                Dim id = Tbls.Search(HostApplicationServices.WorkingDatabase, blockName, Tbls.TBType.Block)
                If id <> ObjectId.Null Then

                    Dim pnt0 = New Point3d(x0, y0, 0)
                    ' Scale3d(scale) sets one factor for X, Y and Z, e.g. scale = 0.5 halves the
                    ' block in every direction.
                    Dim blockRef As New BlockReference(pnt0, id) With {
                        .ScaleFactors = New Mts.Scale3d(scale)
                    }
                    ms.AppendEntity(blockRef)
                    trans.AddNewlyCreatedDBObject(blockRef, True)

                    Dim th6 As New SteelInfor
                    th6.Block = "TH.6"
                    th6.L1 = L1
                    th6.L2 = L2
                    th6.DAI = L1 + L2
                    th6.CauKien = TENCK
                    th6.SLA = SLCK * SL
                    th6.SH = SH
                    th6.DK = DK
                    th6.SL1 = SL
                    If th6.IsNN Then
                        th6.SaveTo(blockRef)
                    End If
                    ' The sxCAD.SLXY entry is written with 0 first and SL_Group second, the
                    ' reverse of the order AddTH6MB_ARRAY_SC uses, which puts its count first.
                    If xmb.IsNN Then blockRef.AddXdata(xmb, "")

                    'gan SLXY
                    blockRef.AddXdata("sxCAD.SLXY", 0, SL_Group)
                End If

                trans.Commit()
            End Using
        Catch ex As Exception
            MsgBox("Lỗi vẽ thép tròn", vbExclamation, "Err Pline")
        End Try
    End Sub
    ''' <summary>
    ''' Inserts a scaled block and records a TH.3 bar whose end leg M is counted twice: DAI = 2 * M
    ''' + L2, e.g. M = 100 and L2 = 1500 give 1700.
    ''' </summary>
    Public Sub AddTH3MB_SC(ByVal x0 As Double, ByVal y0 As Double, ByVal M As Double, ByVal L2 As Double,
                        ByVal TENCK As String, ByVal SLCK As Double, ByVal SH As String, ByVal DK As Double,
                       ByVal SL As Double, ByVal SL_Group As Double, ByVal scale As Double,
                       ByVal blockName As String, Optional xmb As String = "MIVELIA.MBD.TCT.MC")
        Try
            Dim doc = Core.Application.DocumentManager.MdiActiveDocument
            Dim db = doc.Database
            Using trans As Transaction = db.TransactionManager.StartTransaction
                Dim bt = CType(trans.GetObject(db.BlockTableId, OpenMode.ForRead), BlockTable)
                Dim ms = CType(trans.GetObject(bt(BlockTableRecord.ModelSpace), OpenMode.ForWrite), BlockTableRecord)

                Dim id = Tbls.Search(HostApplicationServices.WorkingDatabase, blockName, Tbls.TBType.Block)
                If id <> ObjectId.Null Then

                    Dim pnt0 = New Point3d(x0, y0, 0)
                    Dim blockRef As New BlockReference(pnt0, id) With {
                        .ScaleFactors = New Mts.Scale3d(scale)
                    }
                    ms.AppendEntity(blockRef)
                    trans.AddNewlyCreatedDBObject(blockRef, True)

                    Dim TH3 As New SteelInfor
                    TH3.Block = "TH.3"
                    TH3.M = M
                    TH3.L2 = L2
                    TH3.DAI = 2 * M + L2
                    TH3.CauKien = TENCK
                    TH3.SLA = SLCK * SL
                    TH3.SH = SH
                    TH3.DK = DK
                    TH3.SL1 = SL
                    If TH3.IsNN Then
                        TH3.SaveTo(blockRef)
                    End If
                    If xmb.IsNN Then blockRef.AddXdata(xmb, "")

                    'gan SLXY
                    blockRef.AddXdata("sxCAD.SLXY", 0, SL_Group)
                End If

                trans.Commit()
            End Using
        Catch ex As Exception
            MsgBox("Lỗi vẽ thép tròn", vbExclamation, "Err Pline")
        End Try
    End Sub
    ''' <summary>
    ''' Lays an SLX by SLY grid of scaled references from (x0, y0), tags each as a TH.6 bar, then
    ''' erases every interior one so only the border ring is kept. With SoLe = 1, neighbours
    ''' alternate between two block definitions and two bar lengths in a checkerboard.
    ''' </summary>
    Public Sub AddTH6MB_ARRAY_SC(ByVal x0 As Double, ByVal y0 As Double, ByVal L1 As Double, ByVal L2 As Double, ByVal Lx As Double, ByVal Ly As Double,
                        ByVal TENCK As String, ByVal SLCK As Double, ByVal SLX As Integer, ByVal SLY As Integer, ByVal SH As String, ByVal DK As Double,
                       ByVal SL As Double, ByVal scale As Double, SoLe As Double, Optional xmb As String = "MIVELIA.MBD.TCT.MC")
        Try
            Dim doc = Core.Application.DocumentManager.MdiActiveDocument
            Dim db = doc.Database
            Using trans As Transaction = db.TransactionManager.StartTransaction
                Dim bt = CType(trans.GetObject(db.BlockTableId, OpenMode.ForRead), BlockTable)
                Dim ms = CType(trans.GetObject(bt(BlockTableRecord.ModelSpace), OpenMode.ForWrite), BlockTableRecord)

                ' Xác định block cần sử dụng dựa trên SoLe
                Dim blockName As String = If(SoLe = 1, "BLOCK.TC_1", "BLOCK.TC")
                ' id is always BLOCK.TC; id1 is BLOCK.TC_1 only when SoLe = 1, otherwise both
                ' point to the same definition.
                Dim id = Tbls.Search(HostApplicationServices.WorkingDatabase, "BLOCK.TC", Tbls.TBType.Block)
                Dim id1 = Tbls.Search(HostApplicationServices.WorkingDatabase, blockName, Tbls.TBType.Block)

                ' Return inside the Using disposes the transaction uncommitted, so nothing is
                ' drawn.
                If id = ObjectId.Null Or id1 = ObjectId.Null Then
                    MsgBox("Không tìm thấy block BLOCK.TC hoặc BLOCK.TC1!", vbExclamation, "Lỗi")
                    Return
                End If
                ' Tính khoảng cách giữa các sợi theo X và Y
                Dim spacingX As Double = If(SLX > 1, Lx / (SLX - 1), 0.0)
                ' The spacing puts the first and last bars at the ends of the span, e.g. Lx = 1000
                ' with SLX = 5 gives 250. A count of 1 gives spacing 0, a single row or column at
                ' the origin.
                Dim spacingY As Double = If(SLY > 1, Ly / (SLY - 1), 0.0)
                ' Danh sách các Object ID được tạo
                Dim createdObjectIds As New List(Of ObjectId)
                ' Tạo thép theo lưới mảng
                For i As Integer = 0 To SLX - 1
                    ' With SLX or SLY below 1 the loops do not run and an empty transaction
                    ' commits.
                    For j As Integer = 0 To SLY - 1
                        ' Xác định block và giá trị L2 dựa trên mẫu SoLe và chỉ số mảng
                        Dim selectedBlock As ObjectId
                        Dim newL2 As Double
                        Dim newSH As String
                        Dim SLXY As Double

                        If SoLe = 1 Then
                            ' SLXY is the number of border positions, (SLX + SLY) * 2 - 4, e.g.
                            ' SLX = 5 and SLY = 4 give 14; for SoLe = 1 it is halved, giving 7.
                            SLXY = ((SLX + SLY) * 2 - 4) / 2
                            ' Chọn block và giá trị L2 xen kẽ
                            If (i + j) Mod 2 = 0 Then
                                ' Even i + j keeps the base block, length and mark. Odd i + j
                                ' switches to id1, lengthens L2 by Neo_thep_MD() * DK and appends
                                ' "a" to the mark, so adjacent positions along a row or column
                                ' always differ.
                                selectedBlock = id ' Block mặc định
                                newL2 = L2
                                newSH = SH
                            Else
                                selectedBlock = id1 ' Block thay thế
                                newL2 = L2 + Neo_thep_MD() * DK
                                newSH = SH + "a"
                            End If
                        Else
                            newL2 = L2
                            newSH = SH
                            selectedBlock = id ' Chỉ sử dụng block mặc định
                            ' Without SoLe every position uses BLOCK.TC and counts toward the full
                            ' ring.
                            SLXY = (SLX + SLY) * 2 - 4
                        End If

                        ' Position (i, j) lands at x0 + i * spacingX, y0 + j * spacingY.
                        Dim pnt0 = New Point3d(x0 + i * spacingX, y0 + j * spacingY, 0)
                        Dim blockRef As New BlockReference(pnt0, selectedBlock) With {
                    .ScaleFactors = New Scale3d(scale)
                }
                        ms.AppendEntity(blockRef)
                        trans.AddNewlyCreatedDBObject(blockRef, True)

                        ' DAI follows the adjusted length, so odd positions under SoLe = 1 get L1
                        ' + L2 + Neo_thep_MD() * DK.
                        Dim th6 As New SteelInfor With {
                    .Block = "TH.6",
                    .L1 = L1,
                    .L2 = newL2,
                    .DAI = L1 + newL2,
                    .CauKien = TENCK,
                    .SLA = SLCK * SL,
                    .SH = newSH,
                    .DK = DK,
                    .SL1 = SL
                }
                        If th6.IsNN Then th6.SaveTo(blockRef)

                        ' Here sxCAD.SLXY carries the count first and 0 second, and is written on
                        ' every reference, interior ones included.
                        If xmb.IsNN Then blockRef.AddXdata(xmb, "")
                        ' Gắn SLXY cho mọi block
                        blockRef.AddXdata("sxCAD.SLXY", SLXY, 0)
                        ' Thêm object ID vào danh sách nếu không phải là thép viền
                        If i > 0 AndAlso i < SLX - 1 AndAlso j > 0 AndAlso j < SLY - 1 Then
                            ' Only strictly interior indices are collected; with SLX or SLY of 2
                            ' or less nothing is interior and the whole grid stays.
                            createdObjectIds.Add(blockRef.ObjectId)
                        End If
                    Next
                Next
                ' Xóa các thép bên trong, chỉ giữ thép viền
                For Each obj As ObjectId In createdObjectIds
                    ' Erasing in the same transaction keeps the interior references out of the
                    ' committed drawing, while border positions keep the checkerboard pattern
                    ' computed from the full grid.
                    Dim dbObj As DBObject = trans.GetObject(obj, OpenMode.ForWrite)

                    dbObj.Erase()

                Next


                trans.Commit()
            End Using
        Catch ex As Exception
            ' Unlike the other block routines, this message includes the exception text.
            MsgBox("Lỗi khi vẽ thép tròn: " & ex.Message, vbExclamation, "Lỗi")
        End Try
    End Sub
End Module

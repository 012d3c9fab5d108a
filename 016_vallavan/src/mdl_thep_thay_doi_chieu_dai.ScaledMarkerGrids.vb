' Places reinforcement marker blocks in model space and tags each one with steel data through
' SteelInfor.SaveTo and with extended data under "sxCAD.SLXY". The single-placement routines
' insert one caller-named block at (x0, y0). The grid routines insert SLX by SLY references and
' alternate between "BLOCK.TC" and a second block in a checkerboard. They tag every cell, then
' erase the interior cells so only the outer ring is left. Every routine does all of its work in
' one transaction and commits it at the end. Blocks are looked up in
' HostApplicationServices.WorkingDatabase but appended to the active document's model space.
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Partial Module mdl_thep_thay_doi_chieu_dai

    '## Thép thay đổi chiều dài, 1 vách 1 mặt ✅
    Public Sub AddTH3MB_ARRAY_SC(x0 As Double, y0 As Double, M As Double, L As Double,
                                  Lx As Double, Ly As Double, TENCK As String,
                                  SLCK As Double, SLX As Integer, SLY As Integer,
                                  SH As String, DK As Double, SL As Double,
                                  scale As Double, SoLe As Double, Optional xmb As String = "MIVELIA.MBD.TCT.MC")
        ' Any exception shows its message and leaves the Using block without Commit, so the
        ' transaction is disposed uncommitted and none of the inserted blocks are kept.
        Try
            Dim doc As Document = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
            Dim db As Database = doc.Database
            Using tr As Transaction = db.TransactionManager.StartTransaction()
                Dim bt As BlockTable = tr.GetObject(db.BlockTableId, OpenMode.ForRead)
                Dim btr As BlockTableRecord = tr.GetObject(bt(BlockTableRecord.ModelSpace), OpenMode.ForWrite)

                ' When SoLe is not 1 both lookups below resolve the same "BLOCK.TC" definition, so
                ' the checkerboard shows one block everywhere; only SoLe = 1 gives the odd cells a
                ' different block.
                Dim blkname As String = If(SoLe = 1, "BLOCK.TC_1", "BLOCK.TC")

                Dim blkID1 As ObjectId = Tbls.Search(HostApplicationServices.WorkingDatabase, "BLOCK.TC", Tbls.TBType.Block)
                Dim blkID2 As ObjectId = Tbls.Search(HostApplicationServices.WorkingDatabase, blkname, Tbls.TBType.Block)

                ' Exit Sub here disposes the transaction without committing, but nothing has been
                ' appended yet, so the drawing is unchanged.
                If blkID1 = ObjectId.Null Or blkID2 = ObjectId.Null Then
                    MsgBox("Không tìm thấy block BLOCK.TC hoặc BLOCK.TC1!", MsgBoxStyle.Exclamation, "Lỗi")
                    Exit Sub
                End If

                ' From 2 bars up, the first and last land on both ends of Lx and Ly; a single bar
                ' sits at x0 or y0. For example, Lx = 3000 with SLX = 4 gives dx = 1000.
                Dim dx As Double = If(SLX > 1, Lx / (SLX - 1), 0.0)
                Dim dy As Double = If(SLY > 1, Ly / (SLY - 1), 0.0)

                ' With SLX or SLY of 0 or less the loops never run, and an empty transaction is
                ' committed.
                Dim removalList As New List(Of ObjectId)

                For i As Integer = 0 To SLX - 1
                    For j As Integer = 0 To SLY - 1
                        Dim insertPt As New Point3d(x0 + i * dx, y0 + j * dy, 0)
                        ' Cells whose index sum is even get blkID1, for example (0,0) and (1,1),
                        ' while (1,0) and (0,1) get blkID2.
                        Dim selectedBlock As ObjectId = If((i + j) Mod 2 = 0, blkID1, blkID2)

                        Dim br As New BlockReference(insertPt, selectedBlock)
                        ' One factor scales X, Y and Z alike, so the marker size follows the
                        ' caller's drawing scale.
                        br.ScaleFactors = New Scale3d(scale) ' Scale theo tỉ lệ cho trước
                        btr.AppendEntity(br)
                        tr.AddNewlyCreatedDBObject(br, True)

                        'Xử lý xdata
                        Dim L2x As Double
                        Dim SHx As String
                        Dim SLXY As Double

                        ' With SoLe = 1 the odd cells are lengthened and their mark gets "a", and
                        ' the ring count is halved so that each variant records its own share.
                        If SoLe = 1 Then
                            ' (SLX + SLY) * 2 - 4 counts the cells on the outer ring once both
                            ' sizes are at least 2: SLX = 4 and SLY = 3 give 10, which is 12 cells
                            ' minus 2 interior ones, and SoLe = 1 halves this to 5.
                            SLXY = (SLX + SLY) * 2 - 4
                            SLXY = SLXY / 2
                            If (i + j) Mod 2 = 0 Then
                                L2x = L
                                SHx = SH
                            Else
                                ' The odd-cell bar grows by Neo_thep_MD() times the diameter DK,
                                ' so its total length DAI below grows by the same amount.
                                L2x = L + Neo_thep_MD() * DK
                                SHx = SH & "a"
                            End If
                        Else
                            L2x = L
                            SHx = SH
                            SLXY = (SLX + SLY) * 2 - 4
                        End If
                        ' DAI adds two M segments to the middle length, so L2x = 1000 and M = 150
                        ' give 1300. SLA multiplies the member count by the bars per member, so
                        ' SLCK = 2 and SL = 5 give 10.
                        Dim infor As New Tao_Thep.SteelInfor With {.Block = "TH.3", .L2 = L2x, .M = M, .DAI = L2x + 2 * M, .CauKien = TENCK, .SLA = SLCK * SL, .SH = SHx, .DK = DK, .SL1 = SL}
                        If sxBasic.VbLanguageExts.IsNN(infor) Then infor.SaveTo(br)
                        If sxBasic.VbLanguageExts.IsNN(xmb) Then Xdatas.AddXdata(br, xmb, "")
                        ' Grid cells store the ring count first and 0 second, the reverse of the
                        ' single placements, which store 0 and SL_Group.
                        Xdatas.AddXdata(br, "sxCAD.SLXY", SLXY, 0)

                        ' Only cells with neither index on an edge are queued. With SLX = 4 and
                        ' SLY = 3 that is (1,1) and (2,1), and with SLX or SLY below 3 no cell
                        ' qualifies.
                        If i > 0 AndAlso i < SLX - 1 AndAlso j > 0 AndAlso j < SLY - 1 Then
                            removalList.Add(br.ObjectId)
                        End If
                    Next
                Next

                ' Xóa block không cần thiết
                For Each id As ObjectId In removalList
                    ' Interior references are erased in a second pass after the loops, inside the
                    ' same transaction, so after Commit they stay in the database only as erased
                    ' objects.
                    Dim obj As DBObject = tr.GetObject(id, OpenMode.ForWrite)
                    obj.Erase()
                Next

                ' Commit is reached only when every insert, tag and erase succeeded, so the grid
                ' is written whole or not at all.
                tr.Commit()
            End Using

        Catch ex As Exception
            MsgBox("Lỗi khi vẽ thép tròn: " & ex.Message, MsgBoxStyle.Exclamation, "Lỗi")
        End Try
    End Sub
    ''' <summary>
    ''' Inserts one straight bar marker using the block the caller names, with length L and the
    ''' group count SL_Group.
    ''' </summary>
    Public Sub AddTH2MB_SC(x0 As Double, y0 As Double, L As Double, TENCK As String,
                           SLCK As Double, SH As String, DK As Double, SL As Double,
                           SL_Group As Double, scale As Double, blockName As String, Optional xmb As String = "MIVELIA.MBD.TCT.MC")
        Try
            Dim doc As Document = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
            Dim db As Database = doc.Database
            Using tr As Transaction = db.TransactionManager.StartTransaction()
                Dim bt As BlockTable = tr.GetObject(db.BlockTableId, OpenMode.ForRead)
                Dim btr As BlockTableRecord = tr.GetObject(bt(BlockTableRecord.ModelSpace), OpenMode.ForWrite)
                Dim blkID = Tbls.Search(HostApplicationServices.WorkingDatabase, blockName, Tbls.TBType.Block)
                ' A block name that is not found inserts nothing and gives no message, and the
                ' empty transaction is still committed.
                If blkID <> ObjectId.Null Then
                    Dim br As New BlockReference(New Point3d(x0, y0, 0), blkID)
                    br.ScaleFactors = New Scale3d(scale) ' Scale theo tỉ lệ cho trước
                    btr.AppendEntity(br)
                    tr.AddNewlyCreatedDBObject(br, True)
                    ' This straight bar records L as both its middle length and its total length
                    ' DAI, with no end segments.
                    Dim infor As New Tao_Thep.SteelInfor With {.Block = "TH.2", .L2 = L, .DAI = L, .CauKien = TENCK, .SLA = SLCK * SL, .SH = SH, .DK = DK, .SL1 = SL}
                    If sxBasic.VbLanguageExts.IsNN(infor) Then infor.SaveTo(br)
                    If sxBasic.VbLanguageExts.IsNN(xmb) Then Xdatas.AddXdata(br, xmb, "")
                    ' The first xdata value is 0 here, and the group count goes in the second
                    ' slot.
                    Xdatas.AddXdata(br, "sxCAD.SLXY", 0, SL_Group)
                End If
                tr.Commit()
            End Using
        Catch ex As Exception
            ' Unlike the grid routines, this message leaves out the exception text.
            MsgBox("Lỗi vẽ thép tròn", MsgBoxStyle.Exclamation, Title:="Err Pline")
        End Try
    End Sub
    ''' <summary>
    ''' This grid works like the three-segment grid above, but its bars have no M legs, so DAI
    ''' equals the possibly lengthened L2x.
    ''' </summary>
    Public Sub AddTH2MB_ARRAY_SC(x0 As Double, y0 As Double, L As Double, Lx As Double, Ly As Double, TENCK As String, SLCK As Double, SLX As Integer, SLY As Integer, SH As String, DK As Double, SL As Double, scale As Double, SoLe As Double, Optional xmb As String = "MIVELIA.MBD.TCT.MC")
        Try
            Dim doc As Document = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
            Dim db As Database = doc.Database
            Using tr As Transaction = db.TransactionManager.StartTransaction()
                Dim bt As BlockTable = tr.GetObject(db.BlockTableId, OpenMode.ForRead)
                Dim btr As BlockTableRecord = tr.GetObject(bt(BlockTableRecord.ModelSpace), OpenMode.ForWrite)

                Dim blkname As String = If(SoLe = 1, "BLOCK.TC_1", "BLOCK.TC")

                Dim blkID1 As ObjectId = Tbls.Search(HostApplicationServices.WorkingDatabase, "BLOCK.TC", Tbls.TBType.Block)
                Dim blkID2 As ObjectId = Tbls.Search(HostApplicationServices.WorkingDatabase, blkname, Tbls.TBType.Block)

                If blkID1 = ObjectId.Null Or blkID2 = ObjectId.Null Then
                    MsgBox("Không tìm thấy block BLOCK.TC hoặc BLOCK.TC1!", MsgBoxStyle.Exclamation, "Lỗi")
                    Exit Sub
                End If
                Dim dx As Double = If(SLX > 1, Lx / (SLX - 1), 0.0)
                Dim dy As Double = If(SLY > 1, Ly / (SLY - 1), 0.0)
                Dim removalList As New List(Of ObjectId)

                For i As Integer = 0 To SLX - 1
                    For j As Integer = 0 To SLY - 1
                        Dim insertPt As New Point3d(x0 + i * dx, y0 + j * dy, 0)
                        Dim selectedBlock As ObjectId = If((i + j) Mod 2 = 0, blkID1, blkID2)

                        Dim br As New BlockReference(insertPt, selectedBlock)
                        br.ScaleFactors = New Scale3d(scale) ' Scale theo tỉ lệ cho trước
                        btr.AppendEntity(br)
                        tr.AddNewlyCreatedDBObject(br, True)

                        'Xử lý xdata
                        Dim L2x As Double
                        Dim SHx As String
                        Dim SLXY As Double

                        If SoLe = 1 Then
                            SLXY = (SLX + SLY) * 2 - 4
                            SLXY = SLXY / 2
                            If (i + j) Mod 2 = 0 Then
                                L2x = L
                                SHx = SH
                            Else
                                ' The lengthened odd cells record the longer length in both L2 and
                                ' DAI, because this bar has no other segments.
                                L2x = L + Neo_thep_MD() * DK
                                SHx = SH & "a"
                            End If
                        Else
                            L2x = L
                            SHx = SH
                            SLXY = (SLX + SLY) * 2 - 4
                        End If
                        ' SoLe changes L2 and DAI together, while SLA still comes from SLCK * SL
                        ' for every cell.
                        Dim infor As New Tao_Thep.SteelInfor With {.Block = "TH.2", .L2 = L2x, .DAI = L2x, .CauKien = TENCK, .SLA = SLCK * SL, .SH = SHx, .DK = DK, .SL1 = SL}
                        If sxBasic.VbLanguageExts.IsNN(infor) Then infor.SaveTo(br)
                        If sxBasic.VbLanguageExts.IsNN(xmb) Then Xdatas.AddXdata(br, xmb, "")
                        Xdatas.AddXdata(br, "sxCAD.SLXY", SLXY, 0)

                        ' The ring test is the same here: cells with index 0 or SLX - 1 in x, or 0
                        ' or SLY - 1 in y, are kept.
                        If i > 0 AndAlso i < SLX - 1 AndAlso j > 0 AndAlso j < SLY - 1 Then
                            removalList.Add(br.ObjectId)
                        End If
                    Next
                Next

                ' Xóa block không cần thiết
                For Each id As ObjectId In removalList
                    Dim obj As DBObject = tr.GetObject(id, OpenMode.ForWrite)
                    obj.Erase()
                Next
                tr.Commit()
            End Using

        Catch ex As Exception
            MsgBox("Lỗi khi vẽ thép tròn: " & ex.Message, MsgBoxStyle.Exclamation, "Lỗi")
        End Try
    End Sub
    ''' <summary>
    ''' Inserts one three-segment bar marker using the block the caller names, with the total length
    ''' taken as the sum of the three segments.
    ''' </summary>
    Public Sub AddTH9MC_SC(x0 As Double, y0 As Double, L1 As Double, L2 As Double, L3 As Double, TENCK As String, SLCK As Double,
                          SH As String, DK As Double, SL As Double, SL_Group As Double, scale As Double, blockName As String, Optional xmb As String = "MIVELIA.MBD.TCT.MC")
        Try
            Dim doc As Document = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
            Dim db As Database = doc.Database
            Using tr As Transaction = db.TransactionManager.StartTransaction()
                Dim bt As BlockTable = tr.GetObject(db.BlockTableId, OpenMode.ForRead)
                Dim btr As BlockTableRecord = tr.GetObject(bt(BlockTableRecord.ModelSpace), OpenMode.ForWrite)
                Dim blkID = Tbls.Search(HostApplicationServices.WorkingDatabase, blockName, Tbls.TBType.Block)
                ' A missing block is skipped without a message, as in the single straight-bar
                ' routine.
                If blkID <> ObjectId.Null Then
                    Dim br As New BlockReference(New Point3d(x0, y0, 0), blkID)
                    br.ScaleFactors = New Scale3d(scale) ' Scale theo tỉ lệ cho trước
                    btr.AppendEntity(br)
                    tr.AddNewlyCreatedDBObject(br, True)
                    ' L1 = 200, L2 = 1000 and L3 = 200 give DAI = 1400.
                    Dim infor As New Tao_Thep.SteelInfor With {.Block = "TH.9", .L1 = L1, .L2 = L2, .L3 = L3, .DAI = L1 + L2 + L3, .CauKien = TENCK, .SLA = SLCK * SL, .SH = SH, .DK = DK, .SL1 = SL}
                    If sxBasic.VbLanguageExts.IsNN(infor) Then infor.SaveTo(br)
                    If sxBasic.VbLanguageExts.IsNN(xmb) Then Xdatas.AddXdata(br, xmb, "")
                    ' The first xdata value is 0 here, and the group count goes in the second
                    ' slot.
                    Xdatas.AddXdata(br, "sxCAD.SLXY", 0, SL_Group)
                End If
                tr.Commit()
            End Using
        Catch ex As Exception
            MsgBox("Lỗi vẽ thép tròn", MsgBoxStyle.Exclamation, Title:="Err Pline")
        End Try
    End Sub
    ''' <summary>
    ''' This grid works like the other two, but only the middle segment L2 is lengthened on odd
    ''' cells when SoLe = 1, and L1 and L3 stay as given.
    ''' </summary>
    Public Sub AddTH9MB_ARRAY_SC(x0 As Double, y0 As Double, L1 As Double, L2 As Double, L3 As Double, Lx As Double, Ly As Double, TENCK As String, SLCK As Double, SLX As Integer, SLY As Integer, SH As String, DK As Double, SL As Double, scale As Double, SoLe As Double, Optional xmb As String = "MIVELIA.MBD.TCT.MC")
        Try
            Dim doc As Document = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
            Dim db As Database = doc.Database
            Using tr As Transaction = db.TransactionManager.StartTransaction()
                Dim bt As BlockTable = tr.GetObject(db.BlockTableId, OpenMode.ForRead)
                Dim btr As BlockTableRecord = tr.GetObject(bt(BlockTableRecord.ModelSpace), OpenMode.ForWrite)

                Dim blkname As String = If(SoLe = 1, "BLOCK.TC_1", "BLOCK.TC")

                Dim blkID1 As ObjectId = Tbls.Search(HostApplicationServices.WorkingDatabase, "BLOCK.TC", Tbls.TBType.Block)
                Dim blkID2 As ObjectId = Tbls.Search(HostApplicationServices.WorkingDatabase, blkname, Tbls.TBType.Block)

                If blkID1 = ObjectId.Null Or blkID2 = ObjectId.Null Then
                    MsgBox("Không tìm thấy block BLOCK.TC hoặc BLOCK.TC1!", MsgBoxStyle.Exclamation, "Lỗi")
                    Exit Sub
                End If
                Dim dx As Double = If(SLX > 1, Lx / (SLX - 1), 0.0)
                Dim dy As Double = If(SLY > 1, Ly / (SLY - 1), 0.0)
                Dim removalList As New List(Of ObjectId)

                For i As Integer = 0 To SLX - 1
                    For j As Integer = 0 To SLY - 1
                        Dim insertPt As New Point3d(x0 + i * dx, y0 + j * dy, 0)
                        Dim selectedBlock As ObjectId = If((i + j) Mod 2 = 0, blkID1, blkID2)

                        Dim br As New BlockReference(insertPt, selectedBlock)
                        br.ScaleFactors = New Scale3d(scale) ' Scale theo tỉ lệ cho trước
                        btr.AppendEntity(br)
                        tr.AddNewlyCreatedDBObject(br, True)

                        'Xử lý xdata
                        Dim L2x As Double
                        Dim SHx As String
                        Dim SLXY As Double

                        If SoLe = 1 Then
                            SLXY = (SLX + SLY) * 2 - 4
                            SLXY = SLXY / 2
                            If (i + j) Mod 2 = 0 Then
                                L2x = L2
                                SHx = SH
                            Else
                                ' Only the middle segment takes the added Neo_thep_MD() * DK, so
                                ' the end segments L1 and L3 keep their values in every cell.
                                L2x = L2 + Neo_thep_MD() * DK
                                SHx = SH & "a"
                            End If
                        Else
                            L2x = L2
                            SHx = SH
                            SLXY = (SLX + SLY) * 2 - 4
                        End If
                        ' DAI is rebuilt from the adjusted middle, so L1 = 200, L2x = 1000 and L3
                        ' = 200 give 1400, and an odd cell adds the extra middle length on top.
                        Dim infor As New Tao_Thep.SteelInfor With {.Block = "TH.9", .L1 = L1, .L2 = L2x, .L3 = L3, .DAI = L1 + L2x + L3, .CauKien = TENCK, .SLA = SLCK * SL, .SH = SHx, .DK = DK, .SL1 = SL}
                        If sxBasic.VbLanguageExts.IsNN(infor) Then infor.SaveTo(br)
                        If sxBasic.VbLanguageExts.IsNN(xmb) Then Xdatas.AddXdata(br, xmb, "")
                        Xdatas.AddXdata(br, "sxCAD.SLXY", SLXY, 0)

                        ' Interior cells are still tagged before they are queued, and they are
                        ' erased with the other queued cells after the loops.
                        If i > 0 AndAlso i < SLX - 1 AndAlso j > 0 AndAlso j < SLY - 1 Then
                            removalList.Add(br.ObjectId)
                        End If
                    Next
                Next

                ' Xóa block không cần thiết
                For Each id As ObjectId In removalList
                    Dim obj As DBObject = tr.GetObject(id, OpenMode.ForWrite)
                    obj.Erase()
                Next

                ' Commit runs only after the erase pass, so the interior cells never remain as
                ' live references in the drawing.
                tr.Commit()
            End Using

        Catch ex As Exception
            MsgBox("Lỗi khi vẽ thép tròn: " & ex.Message, MsgBoxStyle.Exclamation, "Lỗi")
        End Try
    End Sub

End Module

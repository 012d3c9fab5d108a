' Draws polylines and block references into model space of the active drawing and attaches a
' Tao_Thep.SteelInfor record to each new entity. AddTH2 and AddTH22 build a four-vertex open
' polyline whose two end segments point in directions chosen by ToB. The MC routines insert
' references to the BLOCK.TC block definition (BLOCK.TC_1 in one case), either once or as an
' evenly spaced row along X or Y. Every routine opens and commits its own transaction, also writes
' XData named by xmb when it passes IsNN, and catches any exception with a message box, so a
' failure leaves the drawing unchanged.
Imports System.Windows.Forms
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.ApplicationServices
Imports acadApp = Autodesk.AutoCAD.ApplicationServices.Application

Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Colors
Imports vallavan.sxBasic

Partial Module mdl_thep_thay_doi_chieu_dai


    ''' <summary>
    ''' Points (x1, y1) and (x2, y2) are relative to the base (x0, y0), which is added to every
    ''' vertex. The polyline runs from the start hook to the first point, then to the second point,
    ''' then to the end hook, and lands on the layer returned by LA_TC.
    ''' </summary>
    Public Sub AddTH2(x0 As Double, y0 As Double, x1 As Double, y1 As Double, x2 As Double, y2 As Double, ToB As String, TENCK As String, SLCK As Double, SH As String, DK As Double, SL As Double, Optional xmb As String = "MIVELIA.MBD.TCT.MB")

        Dim RaTr As Double
        Dim RaPh As Double
        Dim Xa As Double
        Dim Xh As Double
        ' Picks the hook offsets: RaTr/RaPh shift the start hook from the first point, and Xa/Xh
        ' shift the end hook from the second point. For any ToB other than B, T, L or R, all four
        ' stay 0, so the hook vertices fall on top of their neighbours and the polyline has
        ' zero-length end segments.
        Select Case ToB
            Case "B"
                RaTr = 25
                RaPh = 25
                Xa = -25
                Xh = 25
            Case "T"
                RaTr = 25
                RaPh = -25
                Xa = -25
                Xh = -25
            Case "L"
                RaTr = 25
                RaPh = 25
                Xa = 25
                Xh = -25
            Case "R"
                RaTr = -25
                RaPh = 25
                Xa = -25
                Xh = -25
        End Select
        Try
            Dim doc As Document = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
            Dim db As Database = doc.Database
            Using tr As Transaction = db.TransactionManager.StartTransaction()
                Dim acBlkTbl As BlockTable
                acBlkTbl = tr.GetObject(db.BlockTableId, OpenMode.ForRead)
                Dim acBlkTblRec As BlockTableRecord
                acBlkTblRec = tr.GetObject(acBlkTbl(BlockTableRecord.ModelSpace), OpenMode.ForWrite)
                Dim acPoly As Polyline = New Polyline()
                acPoly.SetDatabaseDefaults()
                ' Example with ToB = "B", base (0, 0), first point (100, 0) and second point (600,
                ' 0): the vertices are (125, 25), (100, 0), (600, 0) and (575, 25), so both hooks
                ' rise by 25 and lean inward.
                acPoly.AddVertexAt(0, New Point2d(x1 + RaTr + x0, y1 + RaPh + y0), 0, 0, 0)
                acPoly.AddVertexAt(1, New Point2d(x1 + x0, y1 + y0), 0, 0, 0)
                acPoly.AddVertexAt(2, New Point2d(x2 + x0, y2 + y0), 0, 0, 0)
                acPoly.AddVertexAt(3, New Point2d(x2 + Xa + x0, y2 + Xh + y0), 0, 0, 0)
                acPoly.SetStartWidthAt(3, 0)
                acPoly.SetEndWidthAt(3, 0)
                acPoly.Layer = LA_TC()
                acPoly.Closed = False
                Dim chieudai As Double
                ' The recorded length uses only the two main points without the base offset, so
                ' the hooks never add to it. Math.Round with no mode rounds halves to even: 1234.5
                ' becomes 1234 and 1235.5 becomes 1236.
                chieudai = DaiAB(x1, y1, x2, y2)
                chieudai = Math.Round(chieudai, 0)
                ' SLA is the member count times the bar count. For example, SLCK = 4 and SL = 3
                ' give SLA = 12, while SL1 keeps 3.
                Dim acSteelInfor As New Tao_Thep.SteelInfor With {.Block = "TH.2", .L2 = chieudai, .CauKien = TENCK, .SLA = SLCK * SL, .SH = SH, .DK = DK, .SL1 = SL}
                If acSteelInfor.IsNN Then acSteelInfor.SaveTo(acPoly)
                If xmb.IsNN Then Xdatas.AddXdata(acPoly, xmb, "")
                ' The entity must be appended to model space before AddNewlyCreatedDBObject
                ' registers it with the transaction; otherwise the new polyline would not be saved
                ' on commit.
                acBlkTblRec.AppendEntity(acPoly)
                tr.AddNewlyCreatedDBObject(acPoly, True)
                tr.Commit()
            End Using
        Catch ex As System.Exception

            ' Reached when anything before Commit throws. The Using block then disposes the
            ' uncommitted transaction, which discards the polyline.
            MsgBox("Chưa vẽ được thép", MsgBoxStyle.Exclamation, "Err Pline")
        End Try

    End Sub
    ''' <summary>
    ''' Draws the same geometry and data as AddTH2, and also hands the new polyline's ObjectId back
    ''' through idThep so the caller can reach the entity afterwards.
    ''' </summary>
    Public Sub AddTH22(x0 As Double, y0 As Double, x1 As Double, y1 As Double, x2 As Double, y2 As Double, ToB As String, TENCK As String, SLCK As Double, SH As String, DK As Double, SL As Double, ByRef idThep As ObjectId, Optional xmb As String = "MIVELIA.MBD.TCT.MB")
        Dim RaTr As Double
        Dim RaPh As Double
        Dim Xa As Double
        Dim Xh As Double
        Select Case ToB
            Case "B"
                RaTr = 25
                RaPh = 25
                Xa = -25
                Xh = 25
            Case "T"
                RaTr = 25
                RaPh = -25
                Xa = -25
                Xh = -25
            Case "L"
                RaTr = 25
                RaPh = 25
                Xa = 25
                Xh = -25
            Case "R"
                RaTr = -25
                RaPh = 25
                Xa = -25
                Xh = -25
        End Select
        Try
            Dim doc As Document = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
            Dim db As Database = doc.Database
            Using tr As Transaction = db.TransactionManager.StartTransaction()
                Dim acBlkTbl As BlockTable
                acBlkTbl = tr.GetObject(db.BlockTableId, OpenMode.ForRead)
                Dim acBlkTblRec As BlockTableRecord
                acBlkTblRec = tr.GetObject(acBlkTbl(BlockTableRecord.ModelSpace), OpenMode.ForWrite)
                Dim acPoly As Polyline = New Polyline()
                acPoly.SetDatabaseDefaults()
                acPoly.AddVertexAt(0, New Point2d(x1 + RaTr + x0, y1 + RaPh + y0), 0, 0, 0)
                acPoly.AddVertexAt(1, New Point2d(x1 + x0, y1 + y0), 0, 0, 0)
                acPoly.AddVertexAt(2, New Point2d(x2 + x0, y2 + y0), 0, 0, 0)
                acPoly.AddVertexAt(3, New Point2d(x2 + Xa + x0, y2 + Xh + y0), 0, 0, 0)
                acPoly.SetStartWidthAt(3, 0)
                acPoly.SetEndWidthAt(3, 0)
                acPoly.Layer = LA_TC()
                acPoly.Closed = False
                Dim chieudai As Double
                chieudai = DaiAB(x1, y1, x2, y2)
                chieudai = Math.Round(chieudai, 0)
                Dim acSteelInfor As New Tao_Thep.SteelInfor With {.Block = "TH.2", .L2 = chieudai, .CauKien = TENCK, .SLA = SLCK * SL, .SH = SH, .DK = DK, .SL1 = SL}
                If acSteelInfor.IsNN Then acSteelInfor.SaveTo(acPoly)
                If xmb.IsNN Then Xdatas.AddXdata(acPoly, xmb, "")
                acBlkTblRec.AppendEntity(acPoly)
                tr.AddNewlyCreatedDBObject(acPoly, True)
                tr.Commit()
                ' The id is assigned only after a successful commit. If an exception is caught,
                ' idThep keeps whatever value the caller passed in.
                idThep = acPoly.ObjectId
            End Using
        Catch ex As System.Exception

            MsgBox("Chưa vẽ được thép", MsgBoxStyle.Exclamation, "Err Pline")
        End Try

    End Sub
    ''' <summary>
    ''' Inserts one BLOCK.TC reference at (x0, y0) with no rotation or scale. L is stored as both L2
    ''' and DAI.
    ''' </summary>
    Sub AddTH2MC(x0 As Double, y0 As Double, L As Double,
                 TENCK As String, SLCK As Double, SH As String, DK As Double,
                 SL As Double, Optional xmb As String = "MIVELIA.MBD.TCT.MC")
        Try
            Dim doc As Document = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
            Dim db As Database = doc.Database
            Using tr As Transaction = db.TransactionManager.StartTransaction()
                Dim acBlkTbl As BlockTable
                acBlkTbl = tr.GetObject(db.BlockTableId, OpenMode.ForRead)
                Dim acBlkTblRec As BlockTableRecord
                acBlkTblRec = tr.GetObject(acBlkTbl(BlockTableRecord.ModelSpace), OpenMode.ForWrite)

                Dim idBlock As ObjectId
                ' The block is looked up by name in HostApplicationServices.WorkingDatabase, while
                ' model space comes from the active document's database.
                idBlock = Tbls.Search(HostApplicationServices.WorkingDatabase, "BLOCK.TC", Tbls.TBType.Block)

                ' When the block definition is missing, nothing is inserted, the empty transaction
                ' still commits, and no message is shown.
                If idBlock <> ObjectId.Null Then
                    Dim acBlockRef As BlockReference
                    acBlockRef = New BlockReference(New Point3d(x0, y0, 0), idBlock)
                    acBlkTblRec.AppendEntity(acBlockRef)
                    tr.AddNewlyCreatedDBObject(acBlockRef, True)

                    Dim acSteelInfor As New Tao_Thep.SteelInfor With {.Block = "TH.2", .L2 = L, .DAI = L, .CauKien = TENCK, .SLA = SLCK * SL, .SH = SH, .DK = DK, .SL1 = SL}
                    If acSteelInfor.IsNN Then acSteelInfor.SaveTo(acBlockRef)
                    If xmb.IsNN Then Xdatas.AddXdata(acBlockRef, xmb, "")
                End If

                tr.Commit()
            End Using
        Catch ex As System.Exception
            MsgBox("Lỗi vẽ thép tròn", MsgBoxStyle.Exclamation, "Err Pline")
        End Try
    End Sub
    ''' <summary>
    ''' Places a row of BLOCK.TC references along X, starting at x0 and spanning L_rai, with spacing
    ''' no larger than A_rai. Every reference carries identical TH.2 data.
    ''' </summary>
    Sub AddTH2MC_Ar(x0 As Double, y0 As Double, L As Double, L_rai As Double, A_rai As Double,
                    TENCK As String, SLCK As Double, SH As String, DK As Double,
                    SL As Double, Optional xmb As String = "MIVELIA.MBD.TCT.MC")
        Try
            Dim doc As Document = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
            Dim db As Database = doc.Database
            Using tr As Transaction = db.TransactionManager.StartTransaction()
                Dim acBlkTbl As BlockTable
                acBlkTbl = tr.GetObject(db.BlockTableId, OpenMode.ForRead)
                Dim acBlkTblRec As BlockTableRecord
                acBlkTblRec = tr.GetObject(acBlkTbl(BlockTableRecord.ModelSpace), OpenMode.ForWrite)

                Dim idBlock As ObjectId
                idBlock = Tbls.Search(HostApplicationServices.WorkingDatabase, "BLOCK.TC", Tbls.TBType.Block)

                If idBlock <> ObjectId.Null Then
                    Dim so_L_rai As Integer
                    ' Math.Ceiling yields a Double that is narrowed to Integer. For example, L_rai
                    ' = 1000 and A_rai = 300 give 3.33, which rounds up to 4, so the spacing Kc is
                    ' 250. When A_rai is 0 and L_rai is positive, the quotient is infinite, the
                    ' conversion to Integer throws, and the catch shows its message with nothing
                    ' drawn.
                    so_L_rai = Math.Ceiling(L_rai / A_rai)
                    Dim Kc As Double
                    ' When the count rounds to zero, the spacing is zero, so a single symbol is
                    ' placed at x0.
                    Kc = If(so_L_rai = 0, 0, L_rai / so_L_rai)
                    ' The loop bound is inclusive, so so_L_rai + 1 references are placed.
                    ' Continuing the example, five references land at x0, x0+250, x0+500, x0+750
                    ' and x0+1000, so both ends of L_rai get one.
                    For i = 0 To so_L_rai
                        Dim x01 As Double
                        x01 = x0 + i * Kc
                        Dim acBlockRef As BlockReference
                        acBlockRef = New BlockReference(New Point3d(x01, y0, 0), idBlock)
                        acBlkTblRec.AppendEntity(acBlockRef)
                        tr.AddNewlyCreatedDBObject(acBlockRef, True)

                        ' A fresh SteelInfor is built for each reference. SLA = SLCK * SL is
                        ' therefore repeated on every copy in the row, not divided among them.
                        Dim acSteelInfor As New Tao_Thep.SteelInfor With {.Block = "TH.2", .L2 = L, .DAI = L, .CauKien = TENCK, .SLA = SLCK * SL, .SH = SH, .DK = DK, .SL1 = SL}
                        If acSteelInfor.IsNN Then acSteelInfor.SaveTo(acBlockRef)
                        If xmb.IsNN Then Xdatas.AddXdata(acBlockRef, xmb, "")
                    Next


                End If

                tr.Commit()
            End Using
        Catch ex As System.Exception
            MsgBox("Lỗi vẽ thép tròn", MsgBoxStyle.Exclamation, "Err Pline")
        End Try
    End Sub

    ''' <summary>
    ''' Works like AddTH2MC_Ar but tags each reference as TH.3 and stores M alongside L.
    ''' </summary>
    Sub AddTH3MC_Ar(x0 As Double, y0 As Double, L As Double, L_rai As Double, A_rai As Double, M As Double,
                    TENCK As String, SLCK As Double, SH As String, DK As Double,
                    SL As Double, Optional xmb As String = "MIVELIA.MBD.TCT.MC")
        Try
            Dim doc As Document = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
            Dim db As Database = doc.Database
            Using tr As Transaction = db.TransactionManager.StartTransaction()
                Dim acBlkTbl As BlockTable
                acBlkTbl = tr.GetObject(db.BlockTableId, OpenMode.ForRead)
                Dim acBlkTblRec As BlockTableRecord
                acBlkTblRec = tr.GetObject(acBlkTbl(BlockTableRecord.ModelSpace), OpenMode.ForWrite)

                Dim idBlock As ObjectId
                idBlock = Tbls.Search(HostApplicationServices.WorkingDatabase, "BLOCK.TC", Tbls.TBType.Block)

                If idBlock <> ObjectId.Null Then
                    Dim so_L_rai As Integer
                    so_L_rai = Math.Ceiling(L_rai / A_rai)
                    Dim Kc As Double
                    Kc = If(so_L_rai = 0, 0, L_rai / so_L_rai)
                    For i = 0 To so_L_rai
                        Dim x01 As Double
                        x01 = x0 + i * Kc
                        Dim acBlockRef As BlockReference
                        acBlockRef = New BlockReference(New Point3d(x01, y0, 0), idBlock)
                        acBlkTblRec.AppendEntity(acBlockRef)
                        tr.AddNewlyCreatedDBObject(acBlockRef, True)

                        ' DAI counts M at both ends. For example, L = 2000 and M = 150 give DAI =
                        ' 2300.
                        Dim acSteelInfor As New Tao_Thep.SteelInfor With {.Block = "TH.3", .L2 = L, .M = M, .DAI = L + 2 * M, .CauKien = TENCK, .SLA = SLCK * SL, .SH = SH, .DK = DK, .SL1 = SL}
                        If acSteelInfor.IsNN Then acSteelInfor.SaveTo(acBlockRef)
                        If xmb.IsNN Then Xdatas.AddXdata(acBlockRef, xmb, "")
                    Next


                End If

                tr.Commit()
            End Using
        Catch ex As System.Exception
            MsgBox("Lỗi vẽ thép tròn", MsgBoxStyle.Exclamation, "Err Pline")
        End Try
    End Sub

    ''' <summary>
    ''' Works like AddTH2MC_Ar but tags each reference as TH.9, with M used for both L1 and L3
    ''' around L2 = L.
    ''' </summary>
    Sub AddTH9MC_Ar_be(x0 As Double, y0 As Double, L As Double, L_rai As Double, A_rai As Double, M As Double,
                       TENCK As String, SLCK As Double, SH As String, DK As Double,
                       SL As Double, Optional xmb As String = "MIVELIA.MBD.TCT.MC")
        Try
            Dim doc As Document = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
            Dim db As Database = doc.Database
            Using tr As Transaction = db.TransactionManager.StartTransaction()
                Dim acBlkTbl As BlockTable
                acBlkTbl = tr.GetObject(db.BlockTableId, OpenMode.ForRead)
                Dim acBlkTblRec As BlockTableRecord
                acBlkTblRec = tr.GetObject(acBlkTbl(BlockTableRecord.ModelSpace), OpenMode.ForWrite)

                Dim idBlock As ObjectId
                idBlock = Tbls.Search(HostApplicationServices.WorkingDatabase, "BLOCK.TC", Tbls.TBType.Block)

                If idBlock <> ObjectId.Null Then
                    Dim so_L_rai As Integer
                    so_L_rai = Math.Ceiling(L_rai / A_rai)
                    Dim Kc As Double
                    Kc = If(so_L_rai = 0, 0, L_rai / so_L_rai)
                    For i = 0 To so_L_rai
                        Dim x01 As Double
                        x01 = x0 + i * Kc
                        Dim acBlockRef As BlockReference
                        acBlockRef = New BlockReference(New Point3d(x01, y0, 0), idBlock)
                        acBlkTblRec.AppendEntity(acBlockRef)
                        tr.AddNewlyCreatedDBObject(acBlockRef, True)

                        ' DAI is not set here, unlike the TH.2, TH.3 and TH.6 routines, so the
                        ' record keeps whatever default SteelInfor gives it.
                        Dim acSteelInfor As New Tao_Thep.SteelInfor With {.Block = "TH.9", .L1 = M, .L2 = L, .L3 = M, .CauKien = TENCK, .SLA = SLCK * SL, .SH = SH, .DK = DK, .SL1 = SL}
                        If acSteelInfor.IsNN Then acSteelInfor.SaveTo(acBlockRef)
                        If xmb.IsNN Then Xdatas.AddXdata(acBlockRef, xmb, "")
                    Next


                End If

                tr.Commit()
            End Using
        Catch ex As System.Exception
            MsgBox("Lỗi vẽ thép tròn", MsgBoxStyle.Exclamation, "Err Pline")
        End Try
    End Sub

    ''' <summary>
    ''' Works like AddTH2MC_Ar but steps the row along Y from y0, keeping x0 fixed.
    ''' </summary>
    Sub AddTH2MC_Ar_Y(x0 As Double, y0 As Double, L As Double, L_rai As Double, A_rai As Double,
                      TENCK As String, SLCK As Double, SH As String, DK As Double,
                      SL As Double, Optional xmb As String = "MIVELIA.MBD.TCT.MC")
        Try
            Dim doc As Document = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
            Dim db As Database = doc.Database
            Using tr As Transaction = db.TransactionManager.StartTransaction()
                Dim acBlkTbl As BlockTable
                acBlkTbl = tr.GetObject(db.BlockTableId, OpenMode.ForRead)
                Dim acBlkTblRec As BlockTableRecord
                acBlkTblRec = tr.GetObject(acBlkTbl(BlockTableRecord.ModelSpace), OpenMode.ForWrite)

                Dim idBlock As ObjectId
                idBlock = Tbls.Search(HostApplicationServices.WorkingDatabase, "BLOCK.TC", Tbls.TBType.Block)

                If idBlock <> ObjectId.Null Then
                    Dim so_L_rai As Integer
                    so_L_rai = Math.Ceiling(L_rai / A_rai)
                    Dim Kc As Double
                    Kc = If(so_L_rai = 0, 0, L_rai / so_L_rai)
                    For i = 0 To so_L_rai
                        Dim y01 As Double
                        ' Uses the same spacing rule as the X version. L_rai = 900 with A_rai =
                        ' 200 gives a count of 5 and a step of 180, which places six references
                        ' from y0 to y0+900.
                        y01 = y0 + i * Kc
                        Dim acBlockRef As BlockReference
                        acBlockRef = New BlockReference(New Point3d(x0, y01, 0), idBlock)
                        acBlkTblRec.AppendEntity(acBlockRef)
                        tr.AddNewlyCreatedDBObject(acBlockRef, True)

                        Dim acSteelInfor As New Tao_Thep.SteelInfor With {.Block = "TH.2", .L2 = L, .DAI = L, .CauKien = TENCK, .SLA = SLCK * SL, .SH = SH, .DK = DK, .SL1 = SL}
                        If acSteelInfor.IsNN Then acSteelInfor.SaveTo(acBlockRef)
                        If xmb.IsNN Then Xdatas.AddXdata(acBlockRef, xmb, "")
                    Next


                End If

                tr.Commit()
            End Using
        Catch ex As System.Exception
            MsgBox("Lỗi vẽ thép tròn", MsgBoxStyle.Exclamation, "Err Pline")
        End Try
    End Sub
    ''' <summary>
    ''' Inserts one reference tagged TH.6 with two lengths. Loaiblock chooses which block definition
    ''' is used.
    ''' </summary>
    Sub AddTH6MC(x0 As Double, y0 As Double, L1 As Double, L2 As Double,
                 TENCK As String, SLCK As Double, SH As String, DK As Double,
                 SL As Double, Loaiblock As Double, Optional xmb As String = "MIVELIA.MBD.TCT.MC")
        Try
            Dim doc As Document = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
            Dim db As Database = doc.Database
            Using tr As Transaction = db.TransactionManager.StartTransaction()
                Dim acBlkTbl As BlockTable
                acBlkTbl = tr.GetObject(db.BlockTableId, OpenMode.ForRead)
                Dim acBlkTblRec As BlockTableRecord
                acBlkTblRec = tr.GetObject(acBlkTbl(BlockTableRecord.ModelSpace), OpenMode.ForWrite)

                Dim idBlock As ObjectId
                ' Only a Loaiblock equal to exactly 1 selects BLOCK.TC_1; any other value, such as
                ' 0 or 2, falls back to BLOCK.TC.
                idBlock = Tbls.Search(HostApplicationServices.WorkingDatabase, If(Loaiblock = 1, "BLOCK.TC_1", "BLOCK.TC"), Tbls.TBType.Block)

                If idBlock <> ObjectId.Null Then
                    Dim acBlockRef As BlockReference
                    acBlockRef = New BlockReference(New Point3d(x0, y0, 0), idBlock)
                    acBlkTblRec.AppendEntity(acBlockRef)
                    tr.AddNewlyCreatedDBObject(acBlockRef, True)

                    ' DAI is the sum of the two lengths. For example, L1 = 300 and L2 = 1500 give
                    ' DAI = 1800.
                    Dim acSteelInfor As New Tao_Thep.SteelInfor With {.Block = "TH.6", .L1 = L1, .L2 = L2, .DAI = L1 + L2, .CauKien = TENCK, .SLA = SLCK * SL, .SH = SH, .DK = DK, .SL1 = SL}
                    If acSteelInfor.IsNN Then acSteelInfor.SaveTo(acBlockRef)
                    If xmb.IsNN Then Xdatas.AddXdata(acBlockRef, xmb, "")
                End If
                tr.Commit()
            End Using
        Catch ex As System.Exception
            ' The message differs from the other MC routines, so the user can tell a TH.6 failure
            ' apart from the rest.
            MsgBox("Lỗi vẽ thép tròn số 6", MsgBoxStyle.Exclamation, "Err Pline")
        End Try
    End Sub

End Module

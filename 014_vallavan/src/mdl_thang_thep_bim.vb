' Draws bar shapes as lightweight polylines in model space of the active drawing and attaches a
' Tao_Thep.SteelInfor record to each one. All seven Subs follow the same path: take the active
' document's database, open one transaction, open model space for write, build a polyline from
' integer vertex coordinates shifted by (x0, y0), append it, fill the SteelInfor fields from the
' arguments, call SaveTo on the new polyline, and commit. The Subs share no fields and do not call
' each other, so they can be called in any order. The open shapes differ only in vertex count and
' in which segment lengths are summed into the stored length. Dai_bim instead builds a closed
' outline with arc corners and a constant width.
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.Colors
Imports System.Runtime.InteropServices
Imports Autodesk.AutoCAD.GraphicsInterface
Imports System.Windows
Imports System.Windows.Input
Imports MySql.Data.MySqlClient
Module mdl_thang_thep_bim
    '*****************▼day thep 6 canh hinh vuong******************
    Sub AddPL6_4_bim(ByVal x1 As Integer, ByVal y1 As Integer, ByVal x2 As Integer, ByVal y2 As Integer, ByVal x3 As Integer, ByVal y3 As Integer, ByVal x4 As Integer, ByVal y4 As Integer, ByVal x5 As Integer, ByVal y5 As Integer, ByVal x6 As Integer, ByVal y6 As Integer, ByVal lays As String, ByVal x0 As Integer, ByVal y0 As Integer, ByVal TEN_CK As String, ByVal LOAI_BIM As String, ByVal SO_HIEU As String, ByVal DUONG_KINH As Integer, ByVal SOLUONG_CK As Integer, ByVal SOLUONG As Integer, ByVal L1 As Integer, ByVal L2 As Integer, ByVal L3 As Integer)
        ' Draws an open six-vertex bar shape and attaches its data. Any exception, including one
        ' from a missing active document, is passed on to the caller. The transaction is then
        ' disposed without Commit, so neither the polyline nor its data is kept.
            Dim doc As Document = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
            Dim db As Database = doc.Database
            ' All database changes below belong to this one transaction, so the polyline and its
            ' attached data are kept or dropped together.
            Using trans As Transaction = db.TransactionManager.StartTransaction()
                Dim acBlkTbl As BlockTable
                Dim acBlkTblRec As BlockTableRecord
                ' The block table is only read here to find model space. Model space must be
                ' opened for write because AppendEntity changes it.
                acBlkTbl = DirectCast(trans.GetObject(db.BlockTableId, OpenMode.ForRead), BlockTable)
                acBlkTblRec = DirectCast(trans.GetObject(acBlkTbl(BlockTableRecord.ModelSpace), OpenMode.ForWrite), BlockTableRecord)
                Dim lantruoc As New Polyline()
                lantruoc.SetDatabaseDefaults()
                ' Each vertex is the shape point plus the offset (x0, y0), so x1 = 0 and x0 = 1500
                ' give X = 1500. With default overflow checking, an Integer sum beyond the Integer
                ' range raises OverflowException before any entity is added. Bulge and both widths
                ' are zero, so every segment is a straight line of zero width.
                lantruoc.AddVertexAt(0, New Point2d(x1 + x0, y1 + y0), 0, 0, 0)
                lantruoc.AddVertexAt(1, New Point2d(x2 + x0, y2 + y0), 0, 0, 0)
                lantruoc.AddVertexAt(2, New Point2d(x3 + x0, y3 + y0), 0, 0, 0)
                lantruoc.AddVertexAt(3, New Point2d(x4 + x0, y4 + y0), 0, 0, 0)
                lantruoc.AddVertexAt(4, New Point2d(x5 + x0, y5 + y0), 0, 0, 0)
                lantruoc.AddVertexAt(5, New Point2d(x6 + x0, y6 + y0), 0, 0, 0)
                ' Vertex 5 is the last vertex. On an open polyline it starts no drawn segment, and
                ' these calls keep its widths at the zero values AddVertexAt already gave it.
                lantruoc.SetStartWidthAt(5, 0)
                lantruoc.SetEndWidthAt(5, 0)
                ' lays is used as given and is not created here, so it must name a layer that
                ' already exists in the drawing.
                lantruoc.Layer = lays
                ' Left open, the shape runs from vertex 0 to vertex 5 with no segment back to the
                ' start.
                lantruoc.Closed() = False
                ' AppendEntity puts the polyline into model space and gives it an ObjectId.
                ' AddNewlyCreatedDBObject must come next so the transaction tracks the new object
                ' and commits or discards it with the rest.
                acBlkTblRec.AppendEntity(lantruoc)
                trans.AddNewlyCreatedDBObject(lantruoc, True)
                Dim info As New Tao_Thep.SteelInfor
                With info
                    Dim BIM_TYPE As String = LOAI_BIM
                    ' Block keeps LOAI_BIM unchanged, while Key replaces every dot with an
                    ' underscore, so "2.1" gives Block "2.1" and Key "2_1". If LOAI_BIM is
                    ' Nothing, Replace throws NullReferenceException.
                    .Block = BIM_TYPE
                    .Key = BIM_TYPE.Replace(".", "_")
                    .CauKien = TEN_CK
                    .SL1 = CStr(SOLUONG)
                    ' SLA is SOLUONG times SOLUONG_CK, so 4 and 3 give "12", and a zero in either
                    ' gives "0". The product is computed as an Integer before CStr.
                    .SLA = CStr(SOLUONG * SOLUONG_CK)
                    .SH = SO_HIEU
                    ' DK is stored as text and then read back below as a number for the length
                    ' correction. A diameter of 16 becomes "16" here and 16D in the call.
                    .DK = CStr(DUONG_KINH)
                    .L1 = CStr(L1)
                    .L2 = CStr(L2)
                    .L3 = CStr(L3)
                    ' The raw length is the Integer sum of the three segment lengths, so 300 +
                    ' 2000 + 300 gives "2600".
                    .DAI = CStr(L1 + L2 + L3)
                    ' Hieu_Chinh_Chieu_Daitk receives the summed text and the diameter as a
                    ' Decimal. Its result overwrites DAI, so the uncorrected sum is not stored.
                    .DAI = Tao_Thep.SteelInfor.Hieu_Chinh_Chieu_Daitk(.DAI, CDec(Tao_Thep.Maths.ToDouble(.DK, 0)))
                    ' SaveTo runs while the polyline is already in model space and open in this
                    ' transaction. Its data is therefore committed or discarded together with the
                    ' entity.
                    .SaveTo(lantruoc)
                End With
                ' Commit makes the polyline and its data permanent. Without it, disposing the
                ' transaction at End Using would roll both back.
                trans.Commit()
            End Using

    End Sub
    '*****************▼day thep 5 canh hinh vuong******************
    Sub AddPL5_2_bim(ByVal x1 As Integer, ByVal y1 As Integer, ByVal x2 As Integer, ByVal y2 As Integer, ByVal x3 As Integer, ByVal y3 As Integer, ByVal x4 As Integer, ByVal y4 As Integer, ByVal x5 As Integer, ByVal y5 As Integer, ByVal lays As String, ByVal x0 As Integer, ByVal y0 As Integer, ByVal TEN_CK As String, ByVal LOAI_BIM As String, ByVal SO_HIEU As String, ByVal DUONG_KINH As Integer, ByVal SOLUONG_CK As Integer, ByVal SOLUONG As Integer, ByVal L1 As Integer, ByVal L2 As Integer)
        ' Same steps as AddPL6_4_bim with five vertices. Failures reach the caller the same way.
            Dim doc As Document = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
            Dim db As Database = doc.Database
            Using trans As Transaction = db.TransactionManager.StartTransaction()
                Dim acBlkTbl As BlockTable
                Dim acBlkTblRec As BlockTableRecord
                acBlkTbl = DirectCast(trans.GetObject(db.BlockTableId, OpenMode.ForRead), BlockTable)
                acBlkTblRec = DirectCast(trans.GetObject(acBlkTbl(BlockTableRecord.ModelSpace), OpenMode.ForWrite), BlockTableRecord)
                Dim lantruoc As New Polyline()
                lantruoc.SetDatabaseDefaults()
                ' The offset scheme is the same as in AddPL6_4_bim: shape point plus (x0, y0), as
                ' an Integer sum.
                lantruoc.AddVertexAt(0, New Point2d(x1 + x0, y1 + y0), 0, 0, 0)
                lantruoc.AddVertexAt(1, New Point2d(x2 + x0, y2 + y0), 0, 0, 0)
                lantruoc.AddVertexAt(2, New Point2d(x3 + x0, y3 + y0), 0, 0, 0)
                lantruoc.AddVertexAt(3, New Point2d(x4 + x0, y4 + y0), 0, 0, 0)
                lantruoc.AddVertexAt(4, New Point2d(x5 + x0, y5 + y0), 0, 0, 0)
                ' Index 4 is the last of the five vertices, so these calls touch the final vertex.
                lantruoc.SetStartWidthAt(4, 0)
                lantruoc.SetEndWidthAt(4, 0)
                lantruoc.Layer = lays
                lantruoc.Closed() = False
                acBlkTblRec.AppendEntity(lantruoc)
                trans.AddNewlyCreatedDBObject(lantruoc, True)
                Dim info As New Tao_Thep.SteelInfor
                With info
                    Dim BIM_TYPE As String = LOAI_BIM
                    .Block = BIM_TYPE
                    .Key = BIM_TYPE.Replace(".", "_")
                    .CauKien = TEN_CK
                    .SL1 = CStr(SOLUONG)
                    .SLA = CStr(SOLUONG * SOLUONG_CK)
                    .SH = SO_HIEU
                    .DK = CStr(DUONG_KINH)
                    .L1 = CStr(L1)
                    .L2 = CStr(L2)
                    ' Only two lengths are summed here, so L1 = 500 and L2 = 1200 give "1700"
                    ' before the correction. L3 and L4 are not assigned in this Sub.
                    .DAI = CStr(L1 + L2)
                    .DAI = Tao_Thep.SteelInfor.Hieu_Chinh_Chieu_Daitk(.DAI, CDec(Tao_Thep.Maths.ToDouble(.DK, 0)))
                    .SaveTo(lantruoc)
                End With
                ' Nothing drawn above is kept unless this Commit is reached.
                trans.Commit()
            End Using
    End Sub
    '*****************▼day thep 7 canh hinh vuong******************
    Sub AddPL7_4_bim(ByVal x1 As Integer, ByVal y1 As Integer, ByVal x2 As Integer, ByVal y2 As Integer, ByVal x3 As Integer, ByVal y3 As Integer, ByVal x4 As Integer, ByVal y4 As Integer, ByVal x5 As Integer, ByVal y5 As Integer, ByVal x6 As Integer, ByVal y6 As Integer, ByVal x7 As Integer, ByVal y7 As Integer, ByVal lays As String, ByVal x0 As Integer, ByVal y0 As Integer, ByVal TEN_CK As String, ByVal LOAI_BIM As String, ByVal SO_HIEU As String, ByVal DUONG_KINH As Integer, ByVal SOLUONG_CK As Integer, ByVal SOLUONG As Integer, ByVal L1 As Integer, ByVal L2 As Integer, ByVal L3 As Integer, ByVal L4 As Integer)
        ' Same steps as AddPL6_4_bim with seven vertices and four segment lengths. Failures
        ' reach the caller the same way.
            Dim doc As Document = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
            Dim db As Database = doc.Database
            Using trans As Transaction = db.TransactionManager.StartTransaction()
                Dim acBlkTbl As BlockTable
                Dim acBlkTblRec As BlockTableRecord
                acBlkTbl = DirectCast(trans.GetObject(db.BlockTableId, OpenMode.ForRead), BlockTable)
                acBlkTblRec = DirectCast(trans.GetObject(acBlkTbl(BlockTableRecord.ModelSpace), OpenMode.ForWrite), BlockTableRecord)
                Dim lantruoc As New Polyline()
                lantruoc.SetDatabaseDefaults()
                ' All seven vertices use the same (x0, y0) shift, so the shape moves as a whole
                ' without changing its form.
                lantruoc.AddVertexAt(0, New Point2d(x1 + x0, y1 + y0), 0, 0, 0)
                lantruoc.AddVertexAt(1, New Point2d(x2 + x0, y2 + y0), 0, 0, 0)
                lantruoc.AddVertexAt(2, New Point2d(x3 + x0, y3 + y0), 0, 0, 0)
                lantruoc.AddVertexAt(3, New Point2d(x4 + x0, y4 + y0), 0, 0, 0)
                lantruoc.AddVertexAt(4, New Point2d(x5 + x0, y5 + y0), 0, 0, 0)
                lantruoc.AddVertexAt(5, New Point2d(x6 + x0, y6 + y0), 0, 0, 0)
                lantruoc.AddVertexAt(6, New Point2d(x7 + x0, y7 + y0), 0, 0, 0)
                ' Index 6 is the last of the seven vertices.
                lantruoc.SetStartWidthAt(6, 0)
                lantruoc.SetEndWidthAt(6, 0)
                lantruoc.Layer = lays
                lantruoc.Closed() = False
                acBlkTblRec.AppendEntity(lantruoc)
                trans.AddNewlyCreatedDBObject(lantruoc, True)
                Dim info As New Tao_Thep.SteelInfor
                With info
                    Dim BIM_TYPE As String = LOAI_BIM
                    .Block = BIM_TYPE
                    .Key = BIM_TYPE.Replace(".", "_")
                    .CauKien = TEN_CK
                    .SL1 = CStr(SOLUONG)
                    .SLA = CStr(SOLUONG * SOLUONG_CK)
                    .SH = SO_HIEU
                    .DK = CStr(DUONG_KINH)
                    .L1 = CStr(L1)
                    .L2 = CStr(L2)
                    .L3 = CStr(L3)
                    .L4 = CStr(L4)
                    ' Four lengths are summed, so 150 + 900 + 900 + 150 gives "2100" before the
                    ' correction.
                    .DAI = CStr(L1 + L2 + L3 + L4)
                    .DAI = Tao_Thep.SteelInfor.Hieu_Chinh_Chieu_Daitk(.DAI, CDec(Tao_Thep.Maths.ToDouble(.DK, 0)))
                    .SaveTo(lantruoc)
                End With
                trans.Commit()
            End Using
    End Sub
    '*****************▼day thep 4 canh hinh vuong******************
    Sub AddPL4_bim(ByVal x1 As Integer, ByVal y1 As Integer, ByVal x2 As Integer, ByVal y2 As Integer, ByVal x3 As Integer, ByVal y3 As Integer, ByVal x4 As Integer, ByVal y4 As Integer, ByVal lays As String, ByVal x0 As Integer, ByVal y0 As Integer, ByVal TEN_CK As String, ByVal LOAI_BIM As String, ByVal SO_HIEU As String, ByVal DUONG_KINH As Integer, ByVal SOLUONG_CK As Integer, ByVal SOLUONG As Integer, ByVal L1 As Integer, ByVal L2 As Integer, ByVal L3 As Integer)
        ' Same steps as AddPL6_4_bim with four vertices and three segment lengths. Failures
        ' reach the caller the same way.
            Dim doc As Document = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
            Dim db As Database = doc.Database
            Using trans As Transaction = db.TransactionManager.StartTransaction()
                Dim acBlkTbl As BlockTable
                Dim acBlkTblRec As BlockTableRecord
                acBlkTbl = DirectCast(trans.GetObject(db.BlockTableId, OpenMode.ForRead), BlockTable)
                acBlkTblRec = DirectCast(trans.GetObject(acBlkTbl(BlockTableRecord.ModelSpace), OpenMode.ForWrite), BlockTableRecord)
                Dim lantruoc As New Polyline()
                lantruoc.SetDatabaseDefaults()
                ' The four vertices give three drawn segments from (x1, y1) through (x4, y4), all
                ' shifted by (x0, y0).
                lantruoc.AddVertexAt(0, New Point2d(x1 + x0, y1 + y0), 0, 0, 0)
                lantruoc.AddVertexAt(1, New Point2d(x2 + x0, y2 + y0), 0, 0, 0)
                lantruoc.AddVertexAt(2, New Point2d(x3 + x0, y3 + y0), 0, 0, 0)
                lantruoc.AddVertexAt(3, New Point2d(x4 + x0, y4 + y0), 0, 0, 0)
                ' Index 3 is the last of the four vertices.
                lantruoc.SetStartWidthAt(3, 0)
                lantruoc.SetEndWidthAt(3, 0)
                lantruoc.Layer = lays
                lantruoc.Closed() = False
                acBlkTblRec.AppendEntity(lantruoc)
                trans.AddNewlyCreatedDBObject(lantruoc, True)
                Dim info As New Tao_Thep.SteelInfor
                With info
                    Dim BIM_TYPE As String = LOAI_BIM
                    .Block = BIM_TYPE
                    .Key = BIM_TYPE.Replace(".", "_")
                    .CauKien = TEN_CK
                    .SL1 = CStr(SOLUONG)
                    .SLA = CStr(SOLUONG * SOLUONG_CK)
                    .SH = SO_HIEU
                    .DK = CStr(DUONG_KINH)
                    .L1 = CStr(L1)
                    .L2 = CStr(L2)
                    .L3 = CStr(L3)
                    ' Here the three summed lengths match the three drawn segments, so 250 + 1800
                    ' + 250 gives "2300".
                    .DAI = CStr(L1 + L2 + L3)
                    .DAI = Tao_Thep.SteelInfor.Hieu_Chinh_Chieu_Daitk(.DAI, CDec(Tao_Thep.Maths.ToDouble(.DK, 0)))
                    .SaveTo(lantruoc)
                End With
                trans.Commit()
            End Using
    End Sub
    '*****************▼day thep 2 canh hinh vuong******************
    Sub AddPL2_bim(ByVal x1 As Integer, ByVal y1 As Integer, ByVal x2 As Integer, ByVal y2 As Integer, ByVal lays As String, ByVal x0 As Integer, ByVal y0 As Integer, ByVal TEN_CK As String, ByVal LOAI_BIM As String, ByVal SO_HIEU As String, ByVal DUONG_KINH As Integer, ByVal SOLUONG_CK As Integer, ByVal SOLUONG As Integer, ByVal L2 As Integer)
        ' Draws a straight two-vertex bar. Only L2 is stored, and it alone is the raw length.
        ' Failures reach the caller the same way as in the other bar shapes.
            Dim doc As Document = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
            Dim db As Database = doc.Database
            Using trans As Transaction = db.TransactionManager.StartTransaction()
                Dim acBlkTbl As BlockTable
                Dim acBlkTblRec As BlockTableRecord
                acBlkTbl = DirectCast(trans.GetObject(db.BlockTableId, OpenMode.ForRead), BlockTable)
                acBlkTblRec = DirectCast(trans.GetObject(acBlkTbl(BlockTableRecord.ModelSpace), OpenMode.ForWrite), BlockTableRecord)
                Dim lantruoc As New Polyline()
                lantruoc.SetDatabaseDefaults()
                lantruoc.AddVertexAt(0, New Point2d(x1 + x0, y1 + y0), 0, 0, 0)
                ' A single straight segment runs from (x1, y1) to (x2, y2), both shifted by (x0,
                ' y0).
                lantruoc.AddVertexAt(1, New Point2d(x2 + x0, y2 + y0), 0, 0, 0)
                ' Index 1 is the last vertex, and no segment follows it on this open polyline.
                lantruoc.SetStartWidthAt(1, 0)
                lantruoc.SetEndWidthAt(1, 0)
                lantruoc.Layer = lays
                lantruoc.Closed() = False
                acBlkTblRec.AppendEntity(lantruoc)
                trans.AddNewlyCreatedDBObject(lantruoc, True)
                Dim info As New Tao_Thep.SteelInfor
                With info
                    Dim BIM_TYPE As String = LOAI_BIM
                    .Block = BIM_TYPE
                    .Key = BIM_TYPE.Replace(".", "_")
                    .CauKien = TEN_CK
                    .SL1 = CStr(SOLUONG)
                    .SLA = CStr(SOLUONG * SOLUONG_CK)
                    .SH = SO_HIEU
                    .DK = CStr(DUONG_KINH)
                    .L2 = CStr(L2)
                    ' DAI starts as the same text as L2, so L2 = 6000 gives "6000", and the
                    ' correction below then replaces it. L1 and L3 are not assigned in this Sub.
                    .DAI = .L2
                    .DAI = Tao_Thep.SteelInfor.Hieu_Chinh_Chieu_Daitk(.DAI, CDec(Tao_Thep.Maths.ToDouble(.DK, 0)))
                    .SaveTo(lantruoc)
                End With
                trans.Commit()
            End Using
    End Sub

    '*****************▼day thep 2 canh hinh vuong******************
    Sub AddPL2_4_bim(ByVal x1 As Integer, ByVal y1 As Integer, ByVal x2 As Integer, ByVal y2 As Integer, ByVal x3 As Integer, ByVal y3 As Integer, ByVal x4 As Integer, ByVal y4 As Integer, ByVal lays As String, ByVal x0 As Integer, ByVal y0 As Integer, ByVal TEN_CK As String, ByVal LOAI_BIM As String, ByVal SO_HIEU As String, ByVal DUONG_KINH As Integer, ByVal SOLUONG_CK As Integer, ByVal SOLUONG As Integer, ByVal L2 As Integer)
        ' Four vertices are drawn, but only L2 is stored and used as the raw length. Failures
        ' reach the caller the same way as in the other bar shapes.
            Dim doc As Document = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
            Dim db As Database = doc.Database
            Using trans As Transaction = db.TransactionManager.StartTransaction()
                Dim acBlkTbl As BlockTable
                Dim acBlkTblRec As BlockTableRecord
                acBlkTbl = DirectCast(trans.GetObject(db.BlockTableId, OpenMode.ForRead), BlockTable)
                acBlkTblRec = DirectCast(trans.GetObject(acBlkTbl(BlockTableRecord.ModelSpace), OpenMode.ForWrite), BlockTableRecord)
                Dim lantruoc As New Polyline()
                lantruoc.SetDatabaseDefaults()
                lantruoc.AddVertexAt(0, New Point2d(x1 + x0, y1 + y0), 0, 0, 0)
                lantruoc.AddVertexAt(1, New Point2d(x2 + x0, y2 + y0), 0, 0, 0)
                lantruoc.AddVertexAt(2, New Point2d(x3 + x0, y3 + y0), 0, 0, 0)
                ' The four vertices give three drawn segments, but L2 is the only length passed in
                ' or stored.
                lantruoc.AddVertexAt(3, New Point2d(x4 + x0, y4 + y0), 0, 0, 0)
                lantruoc.SetStartWidthAt(3, 0)
                lantruoc.SetEndWidthAt(3, 0)
                lantruoc.Layer = lays
                lantruoc.Closed() = False
                acBlkTblRec.AppendEntity(lantruoc)
                trans.AddNewlyCreatedDBObject(lantruoc, True)
                Dim info As New Tao_Thep.SteelInfor
                With info
                    Dim BIM_TYPE As String = LOAI_BIM
                    .Block = BIM_TYPE
                    .Key = BIM_TYPE.Replace(".", "_")
                    .CauKien = TEN_CK
                    .SL1 = CStr(SOLUONG)
                    .SLA = CStr(SOLUONG * SOLUONG_CK)
                    .SH = SO_HIEU
                    .DK = CStr(DUONG_KINH)
                    .L2 = CStr(L2)
                    ' CStr(L2) produces the same text as .L2, so the raw length equals L2, as in
                    ' AddPL2_bim.
                    .DAI = CStr(L2)
                    .DAI = Tao_Thep.SteelInfor.Hieu_Chinh_Chieu_Daitk(.DAI, CDec(Tao_Thep.Maths.ToDouble(.DK, 0)))
                    .SaveTo(lantruoc)
                End With
                trans.Commit()
            End Using
    End Sub
    '*****************▼day dai bim******************
    Sub Dai_bim(ByVal x1 As Integer, ByVal y1 As Integer, ByVal x3 As Integer, ByVal y3 As Integer, ByVal lays As String, ByVal daypoly As Integer, ByVal Lopbv As Double, ByVal x0 As Integer, ByVal y0 As Integer, ByVal TEN_CK As String, ByVal LOAI_BIM As String, ByVal SO_HIEU As String, ByVal DUONG_KINH As Integer, ByVal SOLUONG_CK As Integer, ByVal SOLUONG As Integer, ByVal L1 As Integer, ByVal L2 As Integer, ByVal M As Integer)
        ' Draws a closed stirrup with rounded corners offset by (x0, y0). As in the bar shapes,
        ' any exception reaches the caller. The transaction is then disposed without Commit and
        ' nothing is added.
        Dim doc As Document = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
        Dim db As Database = doc.Database
        Using trans As Transaction = db.TransactionManager.StartTransaction()
            Dim acBlkTbl As BlockTable
            Dim acBlkTblRec As BlockTableRecord
            acBlkTbl = DirectCast(trans.GetObject(db.BlockTableId, OpenMode.ForRead), BlockTable)
            acBlkTblRec = DirectCast(trans.GetObject(acBlkTbl(BlockTableRecord.ModelSpace), OpenMode.ForWrite), BlockTableRecord)
            Dim lantruoc As New Polyline()
            lantruoc.SetDatabaseDefaults()
            ' Let c stand for Lopbv. The outline is the rectangle from (x1, y1) to (x3, y3) inset
            ' by c, with each corner cut back by a further c. Vertices run up the left side,
            ' across the top, down the right side and across the bottom, so the path is clockwise.
            ' Because Lopbv is Double, these coordinates are Double sums. Example: x1 = 0, y1 = 0,
            ' x3 = 300, y3 = 500, c = 25 and a zero offset put vertex 0 at (25, 50) and vertex 1
            ' at (25, 450).
            lantruoc.AddVertexAt(0, New Point2d(x1 + Lopbv + x0, y1 + 2 * Lopbv + y0), 0, 0, 0)
            lantruoc.AddVertexAt(1, New Point2d(x1 + Lopbv + x0, y3 - 2 * Lopbv + y0), 0, 0, 0)
            ' Continuing the example, vertices 2 to 7 are (50, 475), (250, 475), (275, 450), (275,
            ' 50), (250, 25) and (50, 25). Each corner segment spans c in X and c in Y, which is a
            ' chord of about 35.36.
            lantruoc.AddVertexAt(2, New Point2d(x1 + 2 * Lopbv + x0, y3 - Lopbv + y0), 0, 0, 0)
            lantruoc.AddVertexAt(3, New Point2d(x3 - 2 * Lopbv + x0, y3 - Lopbv + y0), 0, 0, 0)
            lantruoc.AddVertexAt(4, New Point2d(x3 - Lopbv + x0, y3 - 2 * Lopbv + y0), 0, 0, 0)
            lantruoc.AddVertexAt(5, New Point2d(x3 - Lopbv + x0, y1 + 2 * Lopbv + y0), 0, 0, 0)
            lantruoc.AddVertexAt(6, New Point2d(x3 - 2 * Lopbv + x0, y1 + Lopbv + y0), 0, 0, 0)
            lantruoc.AddVertexAt(7, New Point2d(x1 + 2 * Lopbv + x0, y1 + Lopbv + y0), 0, 0, 0)
            ' Bulges are set on the corner segments 1→2, 3→4, 5→6 and 7→0. Lopbv cancels out, so
            ' each bulge is -(1.4142 / 3.4142), about -0.4142, which is -tan(22.5°), the bulge of
            ' a 90-degree arc. The minus sign turns the arc clockwise, matching the vertex order.
            ' The radius is chord / 1.4142 = c, which is 25 in the example, and the centre is the
            ' inner corner point, such as (50, 450). With Lopbv = 0 the expression is 0/0, which
            ' gives NaN in Double arithmetic.
            lantruoc.SetBulgeAt(1, -(Lopbv / 3.4142) / (Lopbv / 1.4142))
            lantruoc.SetBulgeAt(3, -(Lopbv / 3.4142) / (Lopbv / 1.4142))
            lantruoc.SetBulgeAt(5, -(Lopbv / 3.4142) / (Lopbv / 1.4142))
            ' Segment 7→0 is drawn only because the polyline is closed below, so this bulge shapes
            ' the bottom-left corner.
            lantruoc.SetBulgeAt(7, -(Lopbv / 3.4142) / (Lopbv / 1.4142))
            ' Every vertex gets daypoly as both start and end width, so the whole outline, arcs
            ' included, is drawn at one constant width. For example, daypoly = 8 gives a band 8
            ' units wide.
            For i As Integer = 0 To 7
                lantruoc.SetStartWidthAt(i, daypoly)
                lantruoc.SetEndWidthAt(i, daypoly)
            Next
            lantruoc.Layer = lays
            ' Closing the polyline adds the arc from vertex 7 back to vertex 0. Without it the
            ' outline would stop open at the bottom-left corner.
            lantruoc.Closed() = True
            acBlkTblRec.AppendEntity(lantruoc)
            trans.AddNewlyCreatedDBObject(lantruoc, True)
            Dim info As New Tao_Thep.SteelInfor
            With info
                Dim BIM_TYPE As String = LOAI_BIM
                .Block = BIM_TYPE
                .Key = BIM_TYPE.Replace(".", "_")
                .CauKien = TEN_CK
                .SL1 = CStr(SOLUONG)
                .SLA = CStr(SOLUONG * SOLUONG_CK)
                .SH = SO_HIEU
                .DK = CStr(DUONG_KINH)
                .L1 = CStr(L1)
                .L2 = CStr(L2)
                .M = CStr(M)
                ' The stored raw length counts each of L1, L2 and M twice. With L1 = 250, L2 = 450
                ' and M = 75 it is 500 + 900 + 150 = "1550". The Integer expression is evaluated
                ' before CStr, and the value is then corrected below.
                .DAI = CStr(2 * L1 + 2 * L2 + 2 * M)
                .DAI = Tao_Thep.SteelInfor.Hieu_Chinh_Chieu_Daitk(.DAI, CDec(Tao_Thep.Maths.ToDouble(.DK, 0)))
                .SaveTo(lantruoc)
            End With
            ' As in the bar shapes, the outline and its data become permanent only at this Commit.
            trans.Commit()
        End Using
    End Sub
End Module

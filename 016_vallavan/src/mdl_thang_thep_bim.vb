' Draws reinforcing-bar shapes as lightweight polylines in the model space of the active drawing,
' and stores bar data on each one. Each public method follows the same path: it shifts the
' caller's local vertices by (x0, y0) and builds the polyline on the given layer. It then adds the
' polyline to model space inside its own transaction and fills a Tao_Thep.SteelInfor with the
' member name, bar type, mark, diameter, counts and segment lengths. The summed length is adjusted
' through Hieu_Chinh_Chieu_Daitk, the record is saved onto the entity, and the transaction is
' committed. The recorded length DAI is built only from the L arguments and never measured from
' the vertices, so callers must keep the drawing and the lengths consistent. Dai_bim differs: it
' draws a closed, rounded, wide stirrup, saves the record only when IsNN holds, adds xdata, and
' appends the entity last.
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.Runtime
Imports vallavan.sxBasic

Module mdl_thang_thep_bim
    ''' <summary>
    ''' Draws a six-vertex open bar whose length is L1 + L2 + L3. Any failure before Commit is
    ''' passed on to the caller. The Using block then disposes the uncommitted transaction, which
    ''' aborts it, so nothing is drawn.
    ''' </summary>
    Public Sub AddPL6_4_bim(ByVal x1 As Double, ByVal y1 As Double, ByVal x2 As Double, ByVal y2 As Double, ByVal x3 As Double, ByVal y3 As Double, ByVal x4 As Double, ByVal y4 As Double, ByVal x5 As Double, ByVal y5 As Double, ByVal x6 As Double, ByVal y6 As Double, ByVal lays As String, ByVal x0 As Double, ByVal y0 As Double, TEN_CK As String, LOAI_BIM As String, SO_HIEU As String, DUONG_KINH As Double, SOLUONG_CK As Double, SOLUONG As Double, L1 As Double, L2 As Double, L3 As Double)
        'L1 là đoạn thẳng đứng thứ nhất
        'L2 là đoạn nghiêng
        'L3 là đoạn thẳng đứng thứ 2
            Dim doc_0 As Document = Core.Application.DocumentManager.MdiActiveDocument
            ' If no drawing is open, MdiActiveDocument is Nothing and this line throws before any
            ' transaction exists, so nothing needs undoing.
            Dim db_0 As Database = doc_0.Database
            ' Change Poly from Closed to Open:
            'First start a transaction:
            Using trans_0 As Transaction = db_0.TransactionManager.StartTransaction()
                Dim blkTblBf_0 As BlockTable
                Dim blkTblRecBf_0 As BlockTableRecord
                blkTblBf_0 = trans_0.GetObject(db_0.BlockTableId, OpenMode.ForRead)
                ' GetObject returns a DBObject, and the assignment to the typed variables is an
                ' implicit narrowing conversion. Model space is opened ForWrite because
                ' AppendEntity needs write access, while the block table is only read for the
                ' lookup.
                blkTblRecBf_0 = trans_0.GetObject(blkTblBf_0(BlockTableRecord.ModelSpace), OpenMode.ForWrite)
                Dim pline_0 As Polyline = New Polyline()
                ' Takes color, linetype and similar properties from the current database defaults;
                ' the Layer assignment below then overrides the layer.
                pline_0.SetDatabaseDefaults()
                ' Every vertex is the local point plus the base (x0, y0): local (0, 0) with base
                ' (1000, 500) lands at (1000, 500). Zero bulge and zero widths give straight,
                ' zero-width segments.
                pline_0.AddVertexAt(0, New Point2d(x1 + x0, y1 + y0), 0, 0, 0)
                pline_0.AddVertexAt(1, New Point2d(x2 + x0, y2 + y0), 0, 0, 0)
                pline_0.AddVertexAt(2, New Point2d(x3 + x0, y3 + y0), 0, 0, 0)
                pline_0.AddVertexAt(3, New Point2d(x4 + x0, y4 + y0), 0, 0, 0)
                pline_0.AddVertexAt(4, New Point2d(x5 + x0, y5 + y0), 0, 0, 0)
                pline_0.AddVertexAt(5, New Point2d(x6 + x0, y6 + y0), 0, 0, 0)

                pline_0.SetStartWidthAt(5, 0)
                pline_0.SetEndWidthAt(5, 0)
                pline_0.Layer = lays
                ' Open, so the last vertex is not joined back to the first and the bar keeps two
                ' free ends.
                pline_0.Closed = False
                blkTblRecBf_0.AppendEntity(pline_0)
                ' Once registered with the transaction, the entity is committed with it. If any
                ' later step throws, disposing the Using block aborts the transaction and the
                ' appended polyline disappears with it.
                trans_0.AddNewlyCreatedDBObject(pline_0, True)

                '--------------------------------------------------------------
                Dim info As New Tao_Thep.SteelInfor
                info.Block = LOAI_BIM
                ' Key is the bar type with dots replaced, so "B.1" becomes "B_1". A Nothing
                ' LOAI_BIM throws here, after the polyline is appended, and the abort removes it.
                info.Key = LOAI_BIM.Replace(".", "_")
                info.CauKien = TEN_CK
                info.SL1 = SOLUONG
                ' SL1 keeps the count per member, while SLA is the total: 4 bars in each of 3
                ' members gives 12.
                info.SLA = SOLUONG * SOLUONG_CK
                info.SH = SO_HIEU
                info.DK = DUONG_KINH
                info.L1 = L1
                info.L2 = L2
                info.L3 = L3

                ' The raw length is the sum of the given segment lengths, not the polyline's
                ' measured length. For example, 300 + 450 + 300 = 1050 before adjustment.
                info.DAI = L1 + L2 + L3

                info.DAI = Tao_Thep.SteelInfor.Hieu_Chinh_Chieu_Daitk(info.DAI, ToDouble(info.DK, 0))
                ' Runs after the polyline is in the database and before Commit, so the stored data
                ' is committed with the entity or discarded with it.
                info.SaveTo(pline_0)
                '--------------------------------------------------------------

                trans_0.Commit()
            End Using
    End Sub
    ''' <summary>
    ''' Draws a five-vertex open bar whose length counts only L1 and L2. Failures are passed on as
    ''' in AddPL6_4_bim.
    ''' </summary>
    Public Sub AddPL5_2_bim(ByVal x1 As Double, ByVal y1 As Double, ByVal x2 As Double, ByVal y2 As Double, ByVal x3 As Double, ByVal y3 As Double, ByVal x4 As Double, ByVal y4 As Double, ByVal x5 As Double, ByVal y5 As Double, ByVal lays As String, ByVal x0 As Double, ByVal y0 As Double, TEN_CK As String, LOAI_BIM As String, SO_HIEU As String, DUONG_KINH As Double, SOLUONG_CK As Double, SOLUONG As Double, L1 As Double, L2 As Double)
        'L1 là đoạn thẳng đứng thứ nhất
        'L2 là đoạn nghiêng
            Dim doc_0 As Document = Core.Application.DocumentManager.MdiActiveDocument
            Dim db_0 As Database = doc_0.Database
            ' Change Poly from Closed to Open:
            'First start a transaction:
            Using trans_0 As Transaction = db_0.TransactionManager.StartTransaction()
                Dim blkTblBf_0 As BlockTable
                Dim blkTblRecBf_0 As BlockTableRecord
                blkTblBf_0 = trans_0.GetObject(db_0.BlockTableId, OpenMode.ForRead)
                blkTblRecBf_0 = trans_0.GetObject(blkTblBf_0(BlockTableRecord.ModelSpace), OpenMode.ForWrite)
                Dim pline_0 As Polyline = New Polyline()
                pline_0.SetDatabaseDefaults()
                pline_0.AddVertexAt(0, New Point2d(x1 + x0, y1 + y0), 0, 0, 0)
                pline_0.AddVertexAt(1, New Point2d(x2 + x0, y2 + y0), 0, 0, 0)
                pline_0.AddVertexAt(2, New Point2d(x3 + x0, y3 + y0), 0, 0, 0)
                pline_0.AddVertexAt(3, New Point2d(x4 + x0, y4 + y0), 0, 0, 0)
                ' Five vertices make four segments, but DAI below counts only L1 and L2; the
                ' vertex count and the lengths are not tied together.
                pline_0.AddVertexAt(4, New Point2d(x5 + x0, y5 + y0), 0, 0, 0)

                pline_0.SetStartWidthAt(4, 0)
                pline_0.SetEndWidthAt(4, 0)
                pline_0.Layer = lays
                pline_0.Closed = False
                blkTblRecBf_0.AppendEntity(pline_0)
                trans_0.AddNewlyCreatedDBObject(pline_0, True)

                '--------------------------------------------------------------
                Dim info As New Tao_Thep.SteelInfor
                info.Block = LOAI_BIM
                info.Key = LOAI_BIM.Replace(".", "_")
                info.CauKien = TEN_CK
                info.SL1 = SOLUONG
                info.SLA = SOLUONG * SOLUONG_CK
                info.SH = SO_HIEU
                info.DK = DUONG_KINH
                info.L1 = L1
                ' L3 and L4 are not set in this method, so only the two given lengths reach the
                ' record.
                info.L2 = L2

                ' Example: 300 + 450 = 750 before adjustment.
                info.DAI = L1 + L2

                info.DAI = Tao_Thep.SteelInfor.Hieu_Chinh_Chieu_Daitk(info.DAI, ToDouble(info.DK, 0))
                info.SaveTo(pline_0)
                '--------------------------------------------------------------

                trans_0.Commit()
            End Using
    End Sub
    ''' <summary>
    ''' Draws a seven-vertex open bar whose DAI is L1 + L2 + L3 + L4 before adjustment. Failures are
    ''' passed on as in AddPL6_4_bim.
    ''' </summary>
    Public Sub AddPL7_4_bim(ByVal x1 As Double, ByVal y1 As Double, ByVal x2 As Double, ByVal y2 As Double, ByVal x3 As Double, ByVal y3 As Double, ByVal x4 As Double, ByVal y4 As Double, ByVal x5 As Double, ByVal y5 As Double, ByVal x6 As Double, ByVal y6 As Double, ByVal x7 As Double, ByVal y7 As Double, ByVal lays As String, ByVal x0 As Double, ByVal y0 As Double, TEN_CK As String, LOAI_BIM As String, SO_HIEU As String, DUONG_KINH As Double, SOLUONG_CK As Double, SOLUONG As Double, L1 As Double, L2 As Double, L3 As Double, L4 As Double)
        'L1 là đoạn thẳng đứng thứ nhất
        'L2 là đoạn nghiêng

        'L3 là đoạn thẳng đứng thứ 2
        'L4 là doạn mũ
            Dim doc_0 As Document = Core.Application.DocumentManager.MdiActiveDocument
            Dim db_0 As Database = doc_0.Database
            ' Change Poly from Closed to Open:
            'First start a transaction:
            Using trans_0 As Transaction = db_0.TransactionManager.StartTransaction()
                Dim blkTblBf_0 As BlockTable
                Dim blkTblRecBf_0 As BlockTableRecord
                blkTblBf_0 = trans_0.GetObject(db_0.BlockTableId, OpenMode.ForRead)
                blkTblRecBf_0 = trans_0.GetObject(blkTblBf_0(BlockTableRecord.ModelSpace), OpenMode.ForWrite)
                Dim pline_0 As Polyline = New Polyline()
                pline_0.SetDatabaseDefaults()
                pline_0.AddVertexAt(0, New Point2d(x1 + x0, y1 + y0), 0, 0, 0)
                pline_0.AddVertexAt(1, New Point2d(x2 + x0, y2 + y0), 0, 0, 0)
                pline_0.AddVertexAt(2, New Point2d(x3 + x0, y3 + y0), 0, 0, 0)
                pline_0.AddVertexAt(3, New Point2d(x4 + x0, y4 + y0), 0, 0, 0)
                pline_0.AddVertexAt(4, New Point2d(x5 + x0, y5 + y0), 0, 0, 0)
                pline_0.AddVertexAt(5, New Point2d(x6 + x0, y6 + y0), 0, 0, 0)
                ' Seven vertices make six segments; as elsewhere, the drawn shape does not feed
                ' DAI.
                pline_0.AddVertexAt(6, New Point2d(x7 + x0, y7 + y0), 0, 0, 0)

                pline_0.SetStartWidthAt(6, 0)
                pline_0.SetEndWidthAt(6, 0)
                pline_0.Layer = lays
                pline_0.Closed = False
                blkTblRecBf_0.AppendEntity(pline_0)
                trans_0.AddNewlyCreatedDBObject(pline_0, True)
                '--------------------------------------------------------------
                Dim info As New Tao_Thep.SteelInfor
                info.Block = LOAI_BIM
                info.Key = LOAI_BIM.Replace(".", "_")
                info.CauKien = TEN_CK
                info.SL1 = SOLUONG
                info.SLA = SOLUONG * SOLUONG_CK
                info.SH = SO_HIEU
                info.DK = DUONG_KINH
                info.L1 = L1
                info.L2 = L2
                info.L3 = L3
                ' L4 gets its own field, so the four parts stay separately readable after the
                ' total is formed.
                info.L4 = L4

                ' Example: 300 + 450 + 300 + 150 = 1200 before adjustment.
                info.DAI = L1 + L2 + L3 + L4

                info.DAI = Tao_Thep.SteelInfor.Hieu_Chinh_Chieu_Daitk(info.DAI, ToDouble(info.DK, 0))
                info.SaveTo(pline_0)
                '--------------------------------------------------------------

                trans_0.Commit()
            End Using
    End Sub
    ''' <summary>
    ''' Draws a four-vertex open bar of three segments and records L1, L2 and L3. It follows the
    ''' same transaction and data path as AddPL6_4_bim and passes failures to the caller the same
    ''' way.
    ''' </summary>
    Public Sub AddPL4_bim(ByVal x1 As Double, ByVal y1 As Double, ByVal x2 As Double, ByVal y2 As Double, ByVal x3 As Double, ByVal y3 As Double, ByVal x4 As Double, ByVal y4 As Double, ByVal lays As String, ByVal x0 As Double, ByVal y0 As Double, TEN_CK As String, LOAI_BIM As String, SO_HIEU As String, DUONG_KINH As Double, SOLUONG_CK As Double, SOLUONG As Double, L1 As Double, L2 As Double, L3 As Double)
        'L1 là đoạn thẳng đứng thứ nhất
        'L2 là đoạn nghiêng
        'L3 là đoạn thẳng đứng thứ 2
            Dim doc_0 As Document = Core.Application.DocumentManager.MdiActiveDocument
            Dim db_0 As Database = doc_0.Database
            ' Change Poly from Closed to Open:
            'First start a transaction:
            Using trans_0 As Transaction = db_0.TransactionManager.StartTransaction()
                Dim blkTblBf_0 As BlockTable
                Dim blkTblRecBf_0 As BlockTableRecord
                blkTblBf_0 = trans_0.GetObject(db_0.BlockTableId, OpenMode.ForRead)
                blkTblRecBf_0 = trans_0.GetObject(blkTblBf_0(BlockTableRecord.ModelSpace), OpenMode.ForWrite)
                Dim pline_0 As Polyline = New Polyline()
                pline_0.SetDatabaseDefaults()
                pline_0.AddVertexAt(0, New Point2d(x1 + x0, y1 + y0), 0, 0, 0)
                pline_0.AddVertexAt(1, New Point2d(x2 + x0, y2 + y0), 0, 0, 0)
                pline_0.AddVertexAt(2, New Point2d(x3 + x0, y3 + y0), 0, 0, 0)
                pline_0.AddVertexAt(3, New Point2d(x4 + x0, y4 + y0), 0, 0, 0)

                pline_0.SetStartWidthAt(3, 0)
                pline_0.SetEndWidthAt(3, 0)
                pline_0.Layer = lays
                pline_0.Closed = False
                blkTblRecBf_0.AppendEntity(pline_0)
                trans_0.AddNewlyCreatedDBObject(pline_0, True)

                '--------------------------------------------------------------
                Dim info As New Tao_Thep.SteelInfor
                info.Block = LOAI_BIM
                info.Key = LOAI_BIM.Replace(".", "_")
                info.CauKien = TEN_CK
                info.SL1 = SOLUONG
                info.SLA = SOLUONG * SOLUONG_CK
                info.SH = SO_HIEU
                info.DK = DUONG_KINH
                info.L1 = L1
                info.L2 = L2
                info.L3 = L3

                ' Example: 300 + 450 + 300 = 1050 before adjustment; three segments and three
                ' lengths line up here only by the caller's choice.
                info.DAI = L1 + L2 + L3

                info.DAI = Tao_Thep.SteelInfor.Hieu_Chinh_Chieu_Daitk(info.DAI, ToDouble(info.DK, 0))
                info.SaveTo(pline_0)
                '--------------------------------------------------------------

                trans_0.Commit()
            End Using
    End Sub
    ''' <summary>
    ''' Draws one straight segment and records only L2. L1 and L3 are not assigned, and any failure
    ''' aborts the transaction through the Using block.
    ''' </summary>
    Public Sub AddPL2_bim(ByVal x1 As Double, ByVal y1 As Double, ByVal x2 As Double, ByVal y2 As Double, ByVal lays As String, ByVal x0 As Double, ByVal y0 As Double, TEN_CK As String, LOAI_BIM As String, SO_HIEU As String, DUONG_KINH As Double, SOLUONG_CK As Double, SOLUONG As Double, L2 As Double)
        'L2 là đoạn nghiêng

            Dim doc_0 As Document = Core.Application.DocumentManager.MdiActiveDocument
            Dim db_0 As Database = doc_0.Database

            Using trans_0 As Transaction = db_0.TransactionManager.StartTransaction()
                Dim blkTblBf_0 As BlockTable
                Dim blkTblRecBf_0 As BlockTableRecord
                blkTblBf_0 = trans_0.GetObject(db_0.BlockTableId, OpenMode.ForRead)
                blkTblRecBf_0 = trans_0.GetObject(blkTblBf_0(BlockTableRecord.ModelSpace), OpenMode.ForWrite)
                Dim pline_0 As Polyline = New Polyline()
                pline_0.SetDatabaseDefaults()
                pline_0.AddVertexAt(0, New Point2d(x1 + x0, y1 + y0), 0, 0, 0)
                pline_0.AddVertexAt(1, New Point2d(x2 + x0, y2 + y0), 0, 0, 0)
                pline_0.SetStartWidthAt(1, 0)
                pline_0.SetEndWidthAt(1, 0)
                pline_0.Layer = lays
                pline_0.Closed = False
                blkTblRecBf_0.AppendEntity(pline_0)
                trans_0.AddNewlyCreatedDBObject(pline_0, True)

                '--------------------------------------------------------------
                Dim info As New Tao_Thep.SteelInfor
                info.Block = LOAI_BIM
                info.Key = LOAI_BIM.Replace(".", "_")
                info.CauKien = TEN_CK
                info.SL1 = SOLUONG
                info.SLA = SOLUONG * SOLUONG_CK
                info.SH = SO_HIEU
                info.DK = DUONG_KINH

                info.L2 = L2

                ' DAI comes from L2, not from the chord. A segment from (0, 0) to (300, 400) is
                ' 500 long, but DAI still starts from whatever L2 was passed.
                info.DAI = info.L2

                info.DAI = Tao_Thep.SteelInfor.Hieu_Chinh_Chieu_Daitk(info.DAI, ToDouble(info.DK, 0))

                info.SaveTo(pline_0)
                '--------------------------------------------------------------


                trans_0.Commit()
            End Using
    End Sub
    ''' <summary>
    ''' Draws four vertices, three segments, yet records only L2. The other drawn segments add
    ''' nothing to DAI unless the caller has already folded them into L2.
    ''' </summary>
    Public Sub AddPL2_4_bim(ByVal x1 As Double, ByVal y1 As Double, ByVal x2 As Double, ByVal y2 As Double, ByVal x3 As Double, ByVal y3 As Double, ByVal x4 As Double, ByVal y4 As Double, ByVal lays As String, ByVal x0 As Double, ByVal y0 As Double, TEN_CK As String, LOAI_BIM As String, SO_HIEU As String, DUONG_KINH As Double, SOLUONG_CK As Double, SOLUONG As Double, L2 As Double)
        'L2 là đoạn nghiêng

            Dim doc_0 As Document = Core.Application.DocumentManager.MdiActiveDocument
            Dim db_0 As Database = doc_0.Database

            Using trans_0 As Transaction = db_0.TransactionManager.StartTransaction()
                Dim blkTblBf_0 As BlockTable
                Dim blkTblRecBf_0 As BlockTableRecord
                blkTblBf_0 = trans_0.GetObject(db_0.BlockTableId, OpenMode.ForRead)
                blkTblRecBf_0 = trans_0.GetObject(blkTblBf_0(BlockTableRecord.ModelSpace), OpenMode.ForWrite)
                Dim pline_0 As Polyline = New Polyline()
                pline_0.SetDatabaseDefaults()
                pline_0.AddVertexAt(0, New Point2d(x1 + x0, y1 + y0), 0, 0, 0)
                pline_0.AddVertexAt(1, New Point2d(x2 + x0, y2 + y0), 0, 0, 0)
                pline_0.AddVertexAt(2, New Point2d(x3 + x0, y3 + y0), 0, 0, 0)
                pline_0.AddVertexAt(3, New Point2d(x4 + x0, y4 + y0), 0, 0, 0)
                pline_0.SetStartWidthAt(3, 0)
                pline_0.SetEndWidthAt(3, 0)
                pline_0.Layer = lays
                pline_0.Closed = False
                blkTblRecBf_0.AppendEntity(pline_0)
                trans_0.AddNewlyCreatedDBObject(pline_0, True)

                '--------------------------------------------------------------
                Dim info As New Tao_Thep.SteelInfor
                info.Block = LOAI_BIM
                info.Key = LOAI_BIM.Replace(".", "_")
                info.CauKien = TEN_CK
                info.SL1 = SOLUONG
                info.SLA = SOLUONG * SOLUONG_CK
                info.SH = SO_HIEU
                info.DK = DUONG_KINH

                info.L2 = L2

                ' The same as info.L2 here, because L2 was just stored there.
                info.DAI = L2

                info.DAI = Tao_Thep.SteelInfor.Hieu_Chinh_Chieu_Daitk(info.DAI, ToDouble(info.DK, 0))

                info.SaveTo(pline_0)
                '--------------------------------------------------------------


                trans_0.Commit()
            End Using
    End Sub
    ''' <summary>
    ''' Draws a closed stirrup inside the rectangle (x1, y1)-(x3, y3), with straight legs inset by
    ''' Lopbv and corners rounded. It has no Try, so a failure reaches the
    ''' caller. The uncommitted transaction is still aborted when the Using block disposes it.
    ''' </summary>
    Public Sub Dai_bim(ByVal x1 As Double, ByVal y1 As Double, ByVal x3 As Double, ByVal y3 As Double, ByVal lays As String, ByVal daypoly As Double, ByVal Lopbv As Double, ByVal x0 As Double, ByVal y0 As Double, TEN_CK As String, LOAI_BIM As String, SO_HIEU As String, DUONG_KINH As Double, SOLUONG_CK As Double, SOLUONG As Double, L1 As Double, L2 As Double, M As Double)
        ' Same null behaviour as the other methods: with no open drawing this throws before the
        ' transaction.
        Dim doc_0 As Document = Core.Application.DocumentManager.MdiActiveDocument
        Dim db_0 As Database = doc_0.Database

        Using trans_0 As Transaction = db_0.TransactionManager.StartTransaction()
            Dim blkTblBf_0 As BlockTable
            Dim blkTblRecBf_0 As BlockTableRecord
            blkTblBf_0 = trans_0.GetObject(db_0.BlockTableId, OpenMode.ForRead)
            blkTblRecBf_0 = trans_0.GetObject(blkTblBf_0(BlockTableRecord.ModelSpace), OpenMode.ForWrite)
            Dim pline_0 As Polyline = New Polyline()
            pline_0.SetDatabaseDefaults()
            ' Example with rectangle (0, 0)-(300, 500), Lopbv = 25 and zero base: the vertices are
            ' (25,50), (25,450), (50,475), (250,475), (275,450), (275,50), (250,25) and (50,25).
            ' The path runs up the left leg, along the top, down the right leg and back along the
            ' bottom, which is clockwise.
            pline_0.AddVertexAt(0, New Point2d(x1 + Lopbv + x0, y1 + 2 * Lopbv + y0), 0, 0, 0)
            pline_0.AddVertexAt(1, New Point2d(x1 + Lopbv + x0, y3 - 2 * Lopbv + y0), 0, 0, 0)
            pline_0.AddVertexAt(2, New Point2d(x1 + 2 * Lopbv + x0, y3 - Lopbv + y0), 0, 0, 0)
            pline_0.AddVertexAt(3, New Point2d(x3 - 2 * Lopbv + x0, y3 - Lopbv + y0), 0, 0, 0)
            pline_0.AddVertexAt(4, New Point2d(x3 - Lopbv + x0, y3 - 2 * Lopbv + y0), 0, 0, 0)
            pline_0.AddVertexAt(5, New Point2d(x3 - Lopbv + x0, y1 + 2 * Lopbv + y0), 0, 0, 0)
            pline_0.AddVertexAt(6, New Point2d(x3 - 2 * Lopbv + x0, y1 + Lopbv + y0), 0, 0, 0)
            pline_0.AddVertexAt(7, New Point2d(x1 + 2 * Lopbv + x0, y1 + Lopbv + y0), 0, 0, 0)
            ' Lopbv cancels out, leaving -1.4142/3.4142, about -0.4142, the tangent of 22.5
            ' degrees, so each corner becomes a 90-degree arc. The minus sign makes it clockwise
            ' to match the path: the corner from (25,450) to (50,475) is a quarter circle of
            ' radius Lopbv centred at (50,450). With Lopbv = 0 the expression is 0/0, which gives
            ' NaN.
            pline_0.SetBulgeAt(1, -(Lopbv / 3.4142) / (Lopbv / 1.4142))
            pline_0.SetBulgeAt(3, -(Lopbv / 3.4142) / (Lopbv / 1.4142))
            pline_0.SetBulgeAt(5, -(Lopbv / 3.4142) / (Lopbv / 1.4142))
            ' Index 7 is the segment from the last vertex back to vertex 0. It exists only because
            ' Closed is set to True below, and it rounds the bottom-left corner.
            pline_0.SetBulgeAt(7, -(Lopbv / 3.4142) / (Lopbv / 1.4142))
            Dim i_0 As Double
            ' The counter is a Double converted with CInt. 0 To 7 covers all eight segments, the
            ' closing one included, so the whole stirrup is drawn at width daypoly.
            For i_0 = 0 To 7
                pline_0.SetStartWidthAt(CInt(i_0), daypoly)
                pline_0.SetEndWidthAt(CInt(i_0), daypoly)
            Next
            pline_0.Layer = lays
            ' Closed, so the last vertex joins back to vertex 0 and the closing arc set at index 7
            ' is drawn.
            pline_0.Closed = True
            '--------------------------------------------------------------
            Dim info As New Tao_Thep.SteelInfor
            info.Block = LOAI_BIM
            info.Key = LOAI_BIM.Replace(".", "_")
            info.CauKien = TEN_CK
            info.SL1 = SOLUONG
            info.SLA = SOLUONG * SOLUONG_CK
            info.SH = SO_HIEU
            info.DK = DUONG_KINH
            info.L1 = L1
            info.L2 = L2
            info.M = M
            ' Each of L1, L2 and M counts twice. For example, L1 = 250, L2 = 450 and M = 100 give
            ' 500 + 900 + 200 = 1600 before adjustment.
            info.DAI = 2 * L1 + 2 * L2 + 2 * M
            info.DAI = Tao_Thep.SteelInfor.Hieu_Chinh_Chieu_Daitk(info.DAI, ToDouble(info.DK, 0))
            ' The record is saved only when IsNN is true; otherwise the stirrup keeps no
            ' SteelInfor data, but the xdata below is still added. At this point the polyline is
            ' not yet in the database.
            If info.IsNN Then info.SaveTo(pline_0)

            ' Adds xdata under this application name with the value 0 on every call, whatever IsNN
            ' returned.
            Xdatas.AddXdata(pline_0, "MIVELIA.MBD.TCT.MD", 0)


            '--------------------------------------------------------------

            blkTblRecBf_0.AppendEntity(pline_0)
            ' Unlike the other methods, the entity is appended and registered only after its data
            ' and xdata are attached. A failure in either of those steps therefore leaves nothing
            ' in model space.
            trans_0.AddNewlyCreatedDBObject(pline_0, True)

            trans_0.Commit()
        End Using
    End Sub

End Module

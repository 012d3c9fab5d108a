' Draws reinforcing-bar polylines in the active drawing's model space and tags each one with steel
' data. Each of the three routines opens a transaction and builds a polyline from integer
' coordinates shifted by an origin (X0, Y0). It then sets width and layer and adds the entity to
' model space. Next it fills a Tao_Thep.SteelInfor record with a fixed block key, count, mark,
' diameter, leg lengths and total length. The total length is re-computed by
' Hieu_Chinh_Chieu_Daitk from itself and the diameter. SaveTo runs after the entity joins the
' transaction and before Commit, so everything lands in one transaction.
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.EditorInput


Module mdl_gan_thep_polyline
  ''' <summary>
  ''' Draws an open six-vertex bar with one arc segment and stores it under key TH.6.
  ''' </summary>
  Sub Ve_Thep_Doc_Co_Cot1_XDATA_THEP(ByVal x1 As Integer, ByVal y1 As Integer, ByVal x2 As Integer, ByVal y2 As Integer, ByVal x3 As Integer, ByVal y3 As Integer, ByVal x4 As Integer, ByVal y4 As Integer, ByVal x5 As Integer, ByVal y5 As Integer, ByVal x6 As Integer, ByVal y6 As Integer, ByVal lays As String, ByVal daypoly As Integer, ByVal cong As Double, ByVal X0 As Integer, ByVal Y0 As Integer, ByVal SO_HIEU As Integer, ByVal DUONG_KINH As Integer, ByVal SO_LUONG As Integer)

    '============================THÉP ĐẦU CỘT==========================
    Dim acCurDb As Autodesk.AutoCAD.DatabaseServices.Database
    ' Needs an open active document; with no Try here, any failure propagates to the caller.
    acCurDb = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Database

    ' If an exception skips Commit, disposing the transaction aborts it and the polyline is not
    ' added.
    Using acTrans As Transaction = acCurDb.TransactionManager.StartTransaction()

      '-----Open the Block table for read
      Dim acBlkTbl As BlockTable
      acBlkTbl = acTrans.GetObject(acCurDb.BlockTableId, OpenMode.ForRead)

      '-----Open the Block table record Model space for write
      Dim acBlkTblRec As BlockTableRecord
      acBlkTblRec = acTrans.GetObject(acBlkTbl(BlockTableRecord.ModelSpace),
                                      OpenMode.ForWrite)

      '----------Draw a polyline object
      Dim acPoly As New Polyline()

      'Add a vertexes to the polyline
      acPoly.SetDatabaseDefaults()
      ' Each vertex is shifted by the origin, e.g. x1=100 with X0=5000 gives X=5100.
      acPoly.AddVertexAt(0, New Point2d(x1 + X0, y1 + Y0), 0, 0, 0)
      acPoly.AddVertexAt(1, New Point2d(x2 + X0, y2 + Y0), 0, 0, 0)
      acPoly.AddVertexAt(2, New Point2d(x3 + X0, y3 + Y0), 0, 0, 0)
      acPoly.AddVertexAt(3, New Point2d(x4 + X0, y4 + Y0), 0, 0, 0)
      acPoly.AddVertexAt(4, New Point2d(x5 + X0, y5 + Y0), 0, 0, 0)
      acPoly.AddVertexAt(5, New Point2d(x6 + X0, y6 + Y0), 0, 0, 0)
      ' Bulge applies to the segment from vertex 2 to vertex 3. It is tan of a quarter of the arc
      ' angle: 0 is straight, 1 is a semicircle, and the sign picks the side.
      acPoly.SetBulgeAt(2, cong)

      'Set start-end width of the polyline
      For i As Integer = 0 To 5
        ' The bound 5 matches the six vertices; changing the vertex count needs this bound changed
        ' too.
        acPoly.SetStartWidthAt(i, daypoly)
        acPoly.SetEndWidthAt(i, daypoly)
      Next
      acPoly.Layer = lays

      'Add the new object to the block table record and the transaction
      acBlkTblRec.AppendEntity(acPoly)
      acTrans.AddNewlyCreatedDBObject(acPoly, True)

      Dim Si As New Tao_Thep.SteelInfor

      ' Block keeps the dotted form TH.6, while Key becomes TH_6.
      Dim key As String = "TH.6"
      Si.Block = key
      Si.Key = key.Replace(".", "_")
      Si.CauKien = "MÓNG ĐƠN"

      Si.SLA = SO_LUONG
      Si.SL1 = SO_LUONG
      Si.SH = SO_HIEU
      Si.DK = DUONG_KINH
      ' Legs are straight differences and the arc is not added. For example, x2=1500, x3=100,
      ' y5=900, y3=100 gives L1=1400, L2=800 and DAI=2200 before adjustment.
      Si.L1 = (x2 - x3)
      Si.L2 = (y5 - y3)
      Si.DAI = (x2 - x3 + (y5 - y3))
      '--------------------Điều chỉnh lại chiều dài thép------------------
      Si.DAI = Tao_Thep.SteelInfor.Hieu_Chinh_Chieu_Daitk(CStr(Tao_Thep.Maths.ToDouble(Si.DAI, 0)), CDec(Tao_Thep.Maths.ToDouble(Si.DK, 0))).ToString
      ' Writes the record onto the polyline that was just added to the transaction.
      Si.SaveTo(acPoly)
      acTrans.Commit()

    End Using
  End Sub

  ''' <summary>
  ''' Draws a four-vertex bar, closed or open, with one width for all segments, and stores it under
  ''' key TH.2. Any exception is caught, so the transaction is disposed uncommitted and only a
  ''' message is shown.
  ''' </summary>
  Sub AddPL4_Xdata_thep(ByVal x1 As Integer, ByVal y1 As Integer, ByVal x2 As Integer, ByVal y2 As Integer, ByVal x3 As Integer, ByVal y3 As Integer, ByVal x4 As Integer, ByVal y4 As Integer, ByVal lays As String, ByVal daypoly As Integer, ByVal KhepKin As Boolean, ByVal x0 As Integer, ByVal y0 As Integer, ByVal SO_HIEU As Integer, ByVal DUONG_KINH As Integer, ByVal SO_LUONG As Integer)
    Try

      Dim acCurDb As Autodesk.AutoCAD.DatabaseServices.Database
      acCurDb = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Database

      Using acTrans As Transaction = acCurDb.TransactionManager.StartTransaction()
        '-----Open the Block table for read
        Dim acBlkTbl As BlockTable
        acBlkTbl = acTrans.GetObject(acCurDb.BlockTableId, OpenMode.ForRead)

        '-----Open the Block table record Model space for write
        Dim acBlkTblRec As BlockTableRecord
        acBlkTblRec = acTrans.GetObject(acBlkTbl(BlockTableRecord.ModelSpace), OpenMode.ForWrite)

        '----------Draw a polyline object
        Dim acPoly As New Polyline()

        'Add a vertexes to the polyline
        acPoly.SetDatabaseDefaults()
        acPoly.AddVertexAt(0, New Point2d((x1) + x0, (y1 + y0)), 0, 0, 0)
        acPoly.AddVertexAt(1, New Point2d((x2) + x0, (y2 + y0)), 0, 0, 0)
        acPoly.AddVertexAt(2, New Point2d((x3) + x0, (y3 + y0)), 0, 0, 0)
        acPoly.AddVertexAt(3, New Point2d((x4) + x0, (y4 + y0)), 0, 0, 0)

        'Set start-end width of the polyline
        acPoly.ConstantWidth = daypoly
        acPoly.Layer = lays
        ' When True, a segment from vertex 3 back to vertex 0 is added.
        acPoly.Closed = KhepKin
        'Add the new object to the block table record and the transaction
        acBlkTblRec.AppendEntity(acPoly)
        acTrans.AddNewlyCreatedDBObject(acPoly, True)

        '--------------viết dữ liệu xuống LT.----------------
        Dim Si As New Tao_Thep.SteelInfor

        Dim key As String = "TH.2"
        Si.Block = key
        Si.Key = key.Replace(".", "_")
        Si.CauKien = "MÓNG ĐƠN"

        Si.SLA = SO_LUONG
        Si.SL1 = SO_LUONG
        Si.SH = SO_HIEU
        Si.DK = DUONG_KINH
        ' Only L2 and DAI are set, both from x3-x2, e.g. x2=100, x3=2500 gives 2400. If x3 is less
        ' than x2, the value is negative.
        Si.L2 = (x3 - x2)
        Si.DAI = (x3 - x2)
        '--------------------Điều chỉnh lại chiều dài thép------------------
        Si.DAI = Tao_Thep.SteelInfor.Hieu_Chinh_Chieu_Daitk(CStr(Tao_Thep.Maths.ToDouble(Si.DAI, 0)), CDec(Tao_Thep.Maths.ToDouble(Si.DK, 0))).ToString
        Si.SaveTo(acPoly)
        acTrans.Commit()
      End Using

    Catch ex As Exception
      ' The caller gets no indication of failure beyond this message box.
      MsgBox("Err Pline", MsgBoxStyle.Exclamation, "Thông báo!")
    End Try
  End Sub
  '''''''''''''''''''''Thep_Giang_Them_Phan_Data_Thep_HCN''''''''''''''''
  Sub VeDaiHCN_Xdata_thep(ByVal x1 As Integer, ByVal y1 As Integer, ByVal x3 As Integer, ByVal y3 As Integer, ByVal lays As String, ByVal daypoly As Integer, ByVal Lopbv As Double, ByVal x0 As Integer, ByVal y0 As Integer, ByVal SO_HIEU As Integer, ByVal DUONG_KINH As Integer, ByVal SO_LUONG As Integer)
    ' Draws a closed stirrup inset by cover Lopbv inside the rectangle (x1,y1)-(x3,y3), with
    ' rounded corners, and stores it under key TH.14.
    Dim acCurDb As Autodesk.AutoCAD.DatabaseServices.Database
    acCurDb = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Database
    Using acTrans As Transaction = acCurDb.TransactionManager.StartTransaction()
      Dim acBlkTbl As BlockTable
      acBlkTbl = acTrans.GetObject(acCurDb.BlockTableId, OpenMode.ForRead)
      Dim acBlkTblRec As BlockTableRecord
      acBlkTblRec = acTrans.GetObject(acBlkTbl(BlockTableRecord.ModelSpace), OpenMode.ForWrite)
      '=========Vẽ đường polyline Thép móng ô thẳng========

      Dim acPoly As New Polyline()

      'Add a vertexes to the polyline
      acPoly.SetDatabaseDefaults()
      ' Vertices run up the left side, across the top, down the right and back along the bottom,
      ' which is clockwise. With x1=0, y1=0, x3=1000, y3=600, Lopbv=50, they are
      ' (50,100),(50,500),(100,550),(900,550),(950,500),(950,100),(900,50),(100,50).
      acPoly.AddVertexAt(0, New Point2d((x1 + Lopbv + x0), (y1 + 2 * Lopbv + y0)), 0, 0, 0)
      acPoly.AddVertexAt(1, New Point2d((x1 + Lopbv + x0), (y3 - 2 * Lopbv + y0)), 0, 0, 0)
      acPoly.AddVertexAt(2, New Point2d((x1 + 2 * Lopbv + x0), (y3 - Lopbv + y0)), 0, 0, 0)
      acPoly.AddVertexAt(3, New Point2d((x3 - 2 * Lopbv + x0), (y3 - Lopbv + y0)), 0, 0, 0)
      acPoly.AddVertexAt(4, New Point2d((x3 - Lopbv + x0), (y3 - 2 * Lopbv + y0)), 0, 0, 0)
      acPoly.AddVertexAt(5, New Point2d((x3 - Lopbv + x0), (y1 + 2 * Lopbv + y0)), 0, 0, 0)
      acPoly.AddVertexAt(6, New Point2d((x3 - 2 * Lopbv + x0), (y1 + Lopbv + y0)), 0, 0, 0)
      acPoly.AddVertexAt(7, New Point2d((x1 + 2 * Lopbv + x0), (y1 + Lopbv + y0)), 0, 0, 0)
      ' Lopbv cancels, so for any nonzero cover the bulge is about -0.4142, which is tan(22.5°).
      ' That makes a 90° arc, and the negative sign bends it clockwise, matching the path so each
      ' corner bows outward.
      acPoly.SetBulgeAt(1, -(Lopbv / 3.4142) / (Lopbv / 1.4142))
      acPoly.SetBulgeAt(3, -(Lopbv / 3.4142) / (Lopbv / 1.4142))
      acPoly.SetBulgeAt(5, -(Lopbv / 3.4142) / (Lopbv / 1.4142))
      acPoly.SetBulgeAt(7, -(Lopbv / 3.4142) / (Lopbv / 1.4142))

      ' Eight vertices, indices 0 to 7.
      For i As Integer = 0 To 7
        acPoly.SetStartWidthAt(i, daypoly)
        acPoly.SetEndWidthAt(i, daypoly)
      Next
      acPoly.Layer = lays
      ' Closing creates segment 7 from vertex 7 back to vertex 0, which the bulge at index 7
      ' needs.
      acPoly.Closed = True
      'Add the new object to the block table record and the transaction
      acBlkTblRec.AppendEntity(acPoly)
      acTrans.AddNewlyCreatedDBObject(acPoly, True)

      Dim Si As New Tao_Thep.SteelInfor

      Dim key As String = "TH.14"
      Si.Block = key
      Si.Key = key.Replace(".", "_")
      Si.CauKien = "MÓNG ĐƠN"

      Si.SLA = SO_LUONG
      Si.SL1 = SO_LUONG
      Si.SH = SO_HIEU
      Si.DK = DUONG_KINH
      ' Inner lengths, e.g. 1000 by 600 with cover 50 gives L1=900 and L2=500.
      Si.L1 = (x3 - x1) - (2 * Lopbv)
      Si.L2 = (y3 - y1) - (2 * Lopbv)
      Si.M = 60
      ' Perimeter of the inner sides plus 120, twice M. In the example, (900+500)*2+120=2920
      ' before adjustment; arithmetic is Double because Lopbv is Double.
      Si.DAI = ((x3 - x1 - (2 * Lopbv)) + (y3 - y1 - (2 * Lopbv))) * 2 + 120
      '--------------------Điều chỉnh lại chiều dài thép------------------
      Si.DAI = Tao_Thep.SteelInfor.Hieu_Chinh_Chieu_Daitk(CStr(Tao_Thep.Maths.ToDouble(Si.DAI, 0)), CDec(Tao_Thep.Maths.ToDouble(Si.DK, 0))).ToString
      Si.SaveTo(acPoly)
      '-----------------------------------------------------
      acTrans.Commit()
    End Using
  End Sub
End Module

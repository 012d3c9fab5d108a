' Draws a wide two-point polyline in model space and repeats it in rows, and works out cut length,
' piece count and the KL and KL_M figures for bar shapes before handing them to Add_TK_Ex. Every
' Add_TK_* routine follows the same path: multiply the per-unit count by the unit count, sum the
' shape's segments, lengthen that sum through Hieu_Chinh_Chieu_Dai, derive KL and KL_M, then call
' Add_TK_Ex with a shape code. With Option Strict Off, untyped parameters are Object and their
' conversions to Integer, Double or Decimal happen at run time.
Option Strict Off
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry

Partial Module mdl_ve
    ''' <summary>
    ''' Builds one polyline of width daypoly on layer lays, then adds SLY-1 shifted copies spaced
    ''' KCY apart, all in one transaction, so nothing reaches the drawing unless Commit is reached.
    ''' </summary>
    Sub Ve_Line_Ar(ByVal x1 As Integer, ByVal y1 As Integer, ByVal x2 As Integer, ByVal y2 As Integer, ByVal lays As String, ByVal daypoly As Integer, ByVal cong As Double, ByVal SLY As Integer, ByVal KCY As Integer)
        Dim doc As Autodesk.AutoCAD.ApplicationServices.Document = Core.Application.DocumentManager.MdiActiveDocument
        Dim db As Database = doc.Database
        Using tr As Transaction = db.TransactionManager.StartTransaction()
            Dim blkTbl As BlockTable
            Dim blkTblRec As BlockTableRecord
            blkTbl = tr.GetObject(db.BlockTableId, OpenMode.ForRead)
            blkTblRec = tr.GetObject(blkTbl.Item(BlockTableRecord.ModelSpace), OpenMode.ForWrite)
            Dim pline As New Polyline
            pline.SetDatabaseDefaults()
            pline.AddVertexAt(0, New Point2d(x1, y1), 0, 0, 0)
            pline.AddVertexAt(1, New Point2d(x2, y2), 0, 0, 0)
            ' Setting both start and end width at each vertex gives the segment a uniform width of
            ' daypoly.
            For K = 0 To 1
                pline.SetStartWidthAt(K, daypoly)
                pline.SetEndWidthAt(K, daypoly)
            Next

            pline.Layer = lays
            blkTblRec.AppendEntity(pline)
            tr.AddNewlyCreatedDBObject(pline, True)
            Dim Stt As Integer
            Dim xit As Integer
            Dim yit As Integer
            Dim kc As Double
            Dim kcc As Double
            Dim Xoay As Double
            xit = SLY ' Xác định số lượng hàng
            ' With zero columns the loop below runs from 1 to -1 and adds nothing, so allEntities
            ' holds only the original line.
            yit = 0 ' Xác định số lượng cột
            kc = KCY 'Khoảng cách giữa các hàng
            kcc = 0
            Xoay = 0
            Dim pnt As Extents3d

            ' Copies are offset from the current UCS X axis: Xoay becomes that axis's angle in the
            ' XY plane, and the row direction adds 90 degrees to it.
            Dim cc3d As CoordinateSystem3d = doc.Editor.CurrentUserCoordinateSystem.CoordinateSystem3d
            Dim ucsX As Vector2d = New Vector2d(cc3d.Xaxis.X, cc3d.Xaxis.Y)

            Xoay = Xoay + ucsX.Angle

            ' pnt is never filled, so pXY is the default extents corner; it serves only as the
            ' base of the offset vector from pXY to Pb, so each shift depends on the angle and
            ' distance given to PolarPoints.
            Dim pXY As New Point2d(pnt.MinPoint.X, pnt.MaxPoint.Y)
            Dim allEntities As New DBObjectCollection
            allEntities.Add(pline)
            For Stt = 1 To (yit - 1)

                Dim bgang As Entity = DirectCast(pline.Clone, Entity)
                allEntities.Add(bgang)
                Dim Pb As Point2d = CType(PolarPoints(pXY, Xoay, (kcc * Stt)), Point2d)
                Dim vXY As Vector2d = pXY.GetVectorTo(Pb)
                Dim vXYM As Vector3d = New Vector3d(vXY.X, vXY.Y, 0)
                bgang.TransformBy(Matrix3d.Displacement(vXYM))

                blkTblRec.AppendEntity(bgang)
                tr.AddNewlyCreatedDBObject(bgang, True)
            Next
            Dim Goc90 As Double = System.Math.PI / 2

            Dim ptbg2 As New DBObjectCollection
            For Each bg As DBObject In allEntities
                ptbg2.Add(bg)
            Next
            ' Each entity in allEntities gets xit-1 clones; with SLY 3 and KCY 500 the clones use
            ' distances 500 and 1000, giving three lines in all.
            For Each bg As Entity In allEntities
                For i As Integer = 1 To xit - 1
                    Dim bg2 As Entity = DirectCast(bg.Clone, Entity)
                    ptbg2.Add(bg2)
                    Dim Pb As Point2d = CType(PolarPoints(pXY, Xoay + Goc90, (kc * i)), Point2d)
                    Dim vXY As Vector2d = pXY.GetVectorTo(Pb)
                    Dim vXYM As Vector3d = New Vector3d(vXY.X, vXY.Y, 0)
                    bg2.TransformBy(Matrix3d.Displacement(vXYM))
                    blkTblRec.AppendEntity(bg2)
                    tr.AddNewlyCreatedDBObject(bg2, True)
                Next
            Next
            tr.Commit()
        End Using
    End Sub
    Sub Add_TK_Type3_cot(ByVal X, ByVal Y, ByVal SH, ByVal L2, ByVal M, ByVal DK, ByVal SL1, ByVal CK_Num)
        ' SL is the total piece count, SL1 per unit times CK_Num units, e.g. 4 × 5 = 20.
        Dim SL As Integer = SL1 * CK_Num
        Dim TLi, F_TB, F_MP, F_MD, F_MT, M_TB, M_MP, M_MD, M_MT As Integer
        ' Cut length is L2 plus two ends of length M, then lengthened by Hieu_Chinh_Chieu_Dai when
        ' it exceeds 11700 and DK is at least 10.
        Dim CD_TK As Integer = L2 + 2 * M
        CD_TK = Hieu_Chinh_Chieu_Dai(CD_TK, DK)
        ' "/" is floating division, so KL keeps fractions: CD_TK 2400 and SL 20 give 48.
        Dim KL As Double = (CD_TK * SL) / 1000
        ' With DK 12 and KL 48 this gives 144 × 0.006165376 × 48 ≈ 42.615.
        Dim KL_M As Double = DK ^ 2 * 0.006165376 * KL
        ' TLi, F_TB, M_TB and the other unassigned locals go to Add_TK_Ex as zero; the shape code
        ' here is 3.
        Add_TK_Ex(X, Y, 3, SH, TLi, L2, F_TB, F_MP, F_MD, F_MT, M_TB, M, M_MP, M_MD, M_MT, DK, CD_TK, SL1, SL, KL, KL_M)
    End Sub
    ''' <summary>
    ''' Same computation as Add_TK_Type3_cot, but passes shape code 2.
    ''' </summary>
    Sub Add_TK_Type3_MCD(ByVal X, ByVal Y, ByVal SH, ByVal L2, ByVal M, ByVal DK, ByVal SL1, ByVal CK_Num)
        Dim SL As Integer = SL1 * CK_Num
        Dim TLi, F_TB, F_MP, F_MD, F_MT, M_TB, M_MP, M_MD, M_MT As Integer
        Dim CD_TK As Integer = L2 + 2 * M
        CD_TK = Hieu_Chinh_Chieu_Dai(CD_TK, DK)
        Dim KL As Double = (CD_TK * SL) / 1000
        Dim KL_M As Double = DK ^ 2 * 0.006165376 * KL
        Add_TK_Ex(X, Y, 2, SH, TLi, L2, F_TB, F_MP, F_MD, F_MT, M_TB, M, M_MP, M_MD, M_MT, DK, CD_TK, SL1, SL, KL, KL_M)
    End Sub
    ''' <summary>
    ''' Straight bar: cut length is L2 alone, and TLi and M both reach Add_TK_Ex as zero under shape
    ''' code 1.
    ''' </summary>
    Sub Add_TK_Type1_Ex_MD(ByVal X, ByVal Y, ByVal SH, ByVal L2, ByVal DK, ByVal SL1, ByVal CK_Num)
        Dim SL As Integer = SL1 * CK_Num
        Dim TLi, F_TB, F_MP, F_MD, F_MT, M, M_TB, M_MP, M_MD, M_MT As Integer
        Dim CD_TK As Integer = L2
        CD_TK = Hieu_Chinh_Chieu_Dai(CD_TK, DK)
        Dim KL As Decimal = (CD_TK * SL) / 1000
        Dim KL_M As Decimal = DK ^ 2 * 0.006165376 * KL
        Add_TK_Ex(X, Y, 1, SH, TLi, L2, F_TB, F_MP, F_MD, F_MT, M, M_TB, M_MP, M_MD, M_MT, DK, CD_TK, SL1, SL, KL, KL_M)
    End Sub
    ''' <summary>
    ''' Cut length is L1 + L2, and L1 fills the argument slot that other routines give TLi; shape
    ''' code 5.
    ''' </summary>
    Sub Add_TK_Type5_Ex_MD(ByVal X, ByVal Y, ByVal SH, ByVal L1, ByVal L2, ByVal DK, ByVal SL1, ByVal CK_Num)
        Dim SL As Integer = SL1 * CK_Num
        Dim F_TB, F_MP, F_MD, F_MT, M, M_TB, M_MP, M_MD, M_MT As Integer
        Dim CD_TK As Integer = L1 + L2
        CD_TK = Hieu_Chinh_Chieu_Dai(CD_TK, DK)
        Dim KL As Decimal = (CD_TK * SL) / 1000
        Dim KL_M As Decimal = DK ^ 2 * 0.006165376 * KL
        Add_TK_Ex(X, Y, 5, SH, L1, L2, F_TB, F_MP, F_MD, F_MT, M, M_TB, M_MP, M_MD, M_MT, DK, CD_TK, SL1, SL, KL, KL_M)
    End Sub
    ''' <summary>
    ''' L1, L2 and M each count twice, e.g. 300, 500 and 100 give 1800 before adjustment; shape code
    ''' 13.
    ''' </summary>
    Sub Add_TK_Type13_Ex_MD(ByVal X, ByVal Y, ByVal SH, ByVal L1, ByVal L2, ByVal M, ByVal DK, ByVal SL1, ByVal CK_Num)
        Dim SL As Integer = SL1 * CK_Num
        Dim F_TB, F_MP, F_MD, F_MT, M_TB, M_MP, M_MD, M_MT As Integer
        Dim CD_TK As Integer = 2 * L1 + 2 * L2 + 2 * M
        CD_TK = Hieu_Chinh_Chieu_Dai(CD_TK, DK)
        Dim KL As Decimal = (CD_TK * SL) / 1000
        Dim KL_M As Decimal = DK ^ 2 * 0.006165376 * KL
        Add_TK_Ex(X, Y, 13, SH, L1, L2, F_TB, F_MP, F_MD, F_MT, M_TB, M, M_MP, M_MD, M_MT, DK, CD_TK, SL1, SL, KL, KL_M)
    End Sub
    ''' <summary>
    ''' L3 fills the argument slot after L2, so every later argument sits one place further along
    ''' than in the two-length routines; shape code 8.
    ''' </summary>
    Sub Add_TK_Type8_Ex_MD(ByVal X, ByVal Y, ByVal SH, ByVal L1, ByVal L2, ByVal L3, ByVal DK, ByVal SL1, ByVal CK_Num)
        Dim SL As Integer = SL1 * CK_Num
        Dim F_TB, F_MP, F_MD, F_MT, M_TB, M_MP, M_MD, M_MT As Integer
        Dim CD_TK As Integer = L1 + L2 + L3
        CD_TK = Hieu_Chinh_Chieu_Dai(CD_TK, DK)
        Dim KL As Decimal = (CD_TK * SL) / 1000
        Dim KL_M As Decimal = DK ^ 2 * 0.006165376 * KL
        Add_TK_Ex(X, Y, 8, SH, L1, L2, L3, F_TB, F_MP, F_MD, F_MT, M_TB, M_MP, M_MD, M_MT, DK, CD_TK, SL1, SL, KL, KL_M)
    End Sub
    ''' <summary>
    ''' Same computation as Add_TK_Type8_Ex_MD, but passes shape code 38.
    ''' </summary>
    Sub Add_TK_Type_39(ByVal X, ByVal Y, ByVal SH, ByVal L1, ByVal L2, ByVal L3, ByVal DK, ByVal SL1, ByVal CK_Num)
        Dim SL As Integer = SL1 * CK_Num
        Dim F_TB, F_MP, F_MD, F_MT, M_TB, M_MP, M_MD, M_MT As Integer
        Dim CD_TK As Integer = L1 + L2 + L3
        CD_TK = Hieu_Chinh_Chieu_Dai(CD_TK, DK)
        Dim KL As Decimal = (CD_TK * SL) / 1000
        Dim KL_M As Decimal = DK ^ 2 * 0.006165376 * KL
        Add_TK_Ex(X, Y, 38, SH, L1, L2, L3, F_TB, F_MP, F_MD, F_MT, M_TB, M_MP, M_MD, M_MT, DK, CD_TK, SL1, SL, KL, KL_M)
    End Sub
    ''' <summary>
    ''' Matches Add_TK_Type3_MCD except that KL and KL_M are Decimal.
    ''' </summary>
    Sub Add_TK_Type3_Ex_MB(ByVal X, ByVal Y, ByVal SH, ByVal L2, ByVal M, ByVal DK, ByVal SL1, ByVal CK_Num)
        Dim SL As Integer = SL1 * CK_Num
        Dim TLi, F_TB, F_MP, F_MD, F_MT, M_TB, M_MP, M_MD, M_MT As Integer
        Dim CD_TK As Integer = L2 + 2 * M
        CD_TK = Hieu_Chinh_Chieu_Dai(CD_TK, DK)
        Dim KL As Decimal = (CD_TK * SL) / 1000
        Dim KL_M As Decimal = DK ^ 2 * 0.006165376 * KL
        Add_TK_Ex(X, Y, 2, SH, TLi, L2, F_TB, F_MP, F_MD, F_MT, M_TB, M, M_MP, M_MD, M_MT, DK, CD_TK, SL1, SL, KL, KL_M)
    End Sub
    ''' <summary>
    ''' Has no declared return type, so it returns Object holding a Decimal, and callers convert it
    ''' back to Integer.
    ''' </summary>
    Function Hieu_Chinh_Chieu_Dai(ByVal tL As Decimal, ByVal tD As Decimal)
        ' Or evaluates both sides; lengths up to 11700 or diameters under 10 come back unchanged.
        If tL <= 11700 Or tD < 10 Then
            Return tL
        Else
            ' Each joint adds L_Lep, the SYS_TK_Chieu_dai_noi_chong2 factor times the diameter.
            Dim L_Lep As Decimal = SYS_TK_Chieu_dai_noi_chong2 * tD
            ' Every piece after the first adds 11700 - L_Lep of net length; the -1 stops a length
            ' that exactly fills its pieces from gaining an extra joint. With L_Lep 800, tL 22600
            ' gives Int(21799/10900) = 1 and tL 25000 gives Int(24199/10900) = 2.
            Dim S_Lep As Decimal = Int((tL - L_Lep - 1) / (11700 - L_Lep))
            Dim L_Tang_Them As Decimal = L_Lep * S_Lep
            ' Continuing the example, 25000 becomes 25000 + 800 × 2 = 26600.
            Return tL + L_Tang_Them
        End If
    End Function
End Module

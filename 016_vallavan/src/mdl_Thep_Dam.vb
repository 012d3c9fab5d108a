Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry

''' <summary>
''' The bars of the beam elevation that molDraw draws. MD_T is the bend radius at a hooked bar
''' end (the older drawing used SYS_Bar_Ao1 there) and MD_N the corner radius of a drawn
''' stirrup (0.8 of the small text height before). THEP_THANG_DAM, THEP_1_MOC_DAM and
''' THEP_2_MOC_DAM draw one bar as a polyline on layer LA_TC, carry the caller's keyed XData
''' (molDraw_ORG.Get_Line_With_XData_And_Key) and the bar's schedule data as a
''' Tao_Thep.SteelInfor, as mdl_thep_thay_doi_chieu_dai's AddTH* bars do. Hook legs, arcs and
''' labels are drawn by the callers.
''' </summary>
Module mdl_Thep_Dam
    Public ReadOnly Property MD_T As Decimal
        Get
            Return SYS_Bar_Ao1
        End Get
    End Property
    Public ReadOnly Property MD_N As Decimal
        Get
            Return 0.8D * SYS_D_TextH_SM
        End Get
    End Property

    ''' <summary>A straight bar from (X1, Y1) to (X2, Y2), moved by (x0, y0). ToB is T or B.</summary>
    Public Sub THEP_THANG_DAM(x0 As Double, y0 As Double, X1 As Double, Y1 As Double, X2 As Double, Y2 As Double, ToB As String,
                              TENCK As String, SLCK As Double, SH As Object, DK As Double, SL As Double, xmb As String, xd As Object)
        Add_Thep_Dam(x0, y0, {New Point2d(X1, Y1), New Point2d(X2, Y2)}, "TH.2", Math.Abs(X2 - X1), LA_TC, TENCK, SLCK, SH, DK, SL, xmb, xd)
    End Sub

    ''' <summary>
    ''' A bar with one hook: HuongMoc TR/BR hooks the right end, TL/BL the left; L is the hook's
    ''' signed depth from Y1. The straight run stops MD_T short of the hooked end, where the
    ''' caller's arc begins.
    ''' </summary>
    Public Sub THEP_1_MOC_DAM(x0 As Double, y0 As Double, X1 As Double, Y1 As Double, X2 As Double, Y2 As Double, L As Double, HuongMoc As String,
                              TENCK As String, SLCK As Double, SH As Object, DK As Double, SL As Double, xmb As String, xd As Object)
        Dim pts As Point2d()
        If HuongMoc.EndsWith("R") Then
            pts = {New Point2d(X1, Y1), New Point2d(X2 - MD_T, Y2)}
        Else
            pts = {New Point2d(X1 + MD_T, Y1), New Point2d(X2, Y2)}
        End If
        Add_Thep_Dam(x0, y0, pts, "TH.3", Math.Abs(X2 - X1) + Math.Abs(L), LA_TC, TENCK, SLCK, SH, DK, SL, xmb, xd)
    End Sub

    ''' <summary>A bar hooked at both ends, L1 deep at the left and L2 at the right, on layer tLayer.</summary>
    Public Sub THEP_2_MOC_DAM(x0 As Double, y0 As Double, X1 As Double, Y1 As Double, X2 As Double, Y2 As Double, L1 As Double, L2 As Double, ToB As String, tLayer As String,
                              TENCK As String, SLCK As Double, SH As Object, DK As Double, SL As Double, xmb As String, xd As Object)
        Add_Thep_Dam(x0, y0, {New Point2d(X1 + MD_T, Y1), New Point2d(X2 - MD_T, Y2)}, "TH.6", Math.Abs(X2 - X1) + Math.Abs(L1) + Math.Abs(L2), tLayer, TENCK, SLCK, SH, DK, SL, xmb, xd)
    End Sub

    Private Sub Add_Thep_Dam(x0 As Double, y0 As Double, pts As Point2d(), block As String, chieudai As Double, tLayer As String,
                             TENCK As String, SLCK As Double, SH As Object, DK As Double, SL As Double, xmb As String, xd As Object)
        Dim db As Database = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Database
        Using tr As Transaction = db.TransactionManager.StartTransaction()
            Dim acBlkTbl As BlockTable = tr.GetObject(db.BlockTableId, OpenMode.ForRead)
            Dim acBlkTblRec As BlockTableRecord = tr.GetObject(acBlkTbl(BlockTableRecord.ModelSpace), OpenMode.ForWrite)
            Dim acPoly As New Polyline()
            acPoly.SetDatabaseDefaults()
            For i As Integer = 0 To pts.Length - 1
                acPoly.AddVertexAt(i, New Point2d(pts(i).X + x0, pts(i).Y + y0), 0, 0, 0)
            Next
            acPoly.Layer = tLayer
            Dim acSteelInfor As New Tao_Thep.SteelInfor With {.Block = block, .L2 = Math.Round(chieudai, 0), .CauKien = TENCK, .SLA = SLCK * SL, .SH = SH, .DK = DK, .SL1 = SL}
            acSteelInfor.SaveTo(acPoly)
            If TypeOf xd Is ResultBuffer Then acPoly.XData = xd
            If xmb <> "" Then Xdatas.AddXdata(acPoly, xmb, "")
            acBlkTblRec.AppendEntity(acPoly)
            tr.AddNewlyCreatedDBObject(acPoly, True)
            tr.Commit()
        End Using
    End Sub
End Module

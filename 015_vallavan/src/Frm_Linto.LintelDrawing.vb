' Collects lintel dimensions and bar data from the form and stores them in shared sys_LanhTo
' fields, then queues a drawing command that draws the lintel as two polylines carrying extended
' data. The form and the command share data only through sys_LanhTo: the handler fills the fields
' and SendStringToExecute runs the command later, which reads them back. VE_GHI_Xdata asks for two
' points and passes everything to Draw_LanhTo_LT2. That method extends the segment at both ends by
' the embed length and, inside one outer transaction, adds a wide coloured polyline holding one
' xdata app per value and a second polyline holding a computed weight.
Imports System
Imports System.Runtime.InteropServices

Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Colors
Imports Autodesk.AutoCAD.DatabaseServices

Partial Public Class Frm_Linto
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Saves the form settings, copies every input into sys_LanhTo and queues VELANHTO_VALLAVAN,
    ''' which reads these fields back once the handler has returned.
    ''' </summary>
    Private Sub btnVe_Click(sender As Object, e As EventArgs) Handles btnVe.Click
        Call SaveFormSertting(Me, "MELRONIA")
        Dim acDoc As Document = EDs.DOC()
        Using acDoc.LockDocument()
            Me.Hide()
            ' Val reads only the leading number, so a blank or non-numeric box gives 0 and "12abc"
            ' gives 12; later divisions by A2, A3 or A4 need these to be non-zero.
            sys_LanhTo.NgamTuong_LT = Val(txtNgamTuong.Text)
            sys_LanhTo.B1_LT = Val(txtB1.Text)
            sys_LanhTo.B2_LT = Val(txtB2.Text)
            sys_LanhTo.H1_LT = Val(txtH1.Text)
            sys_LanhTo.H2_LT = Val(txtH2.Text)
            sys_LanhTo.CDo_LT = Val(txtCDO.Text)
            sys_LanhTo.SL1_LT = Val(txtSL1.Text)
            sys_LanhTo.Fi1_LT = Val(txtFi1.Text)
            sys_LanhTo.Fi2_LT = Val(txtFi2.Text)
            sys_LanhTo.A2_LT = Val(txtA2.Text)
            sys_LanhTo.Fi3_LT = Val(txtFi3.Text)
            sys_LanhTo.A3_LT = Val(txtA3.Text)
            sys_LanhTo.Fi4_LT = Val(txtFi4.Text)
            sys_LanhTo.A4_LT = Val(txtA4.Text)
            Dim luachon_LT As Integer
            ' The three radio buttons map to lintel types 1, 2 and 3, and no selection gives 0.
            ' Type 3 is the only value that adds the stirrup parts to the weight and the only one
            ' that gets yellow.
            If Ra_melronia.Checked = True Then
                luachon_LT = 1
            ElseIf Ra_melronia_dung.Checked = True Then
                luachon_LT = 2
            ElseIf Ra_o_vang.Checked = True Then
                luachon_LT = 3
            Else
                luachon_LT = 0
            End If
            sys_LanhTo.Loai_LT = luachon_LT
            Dim ktraUse As Integer = If(cob_tuong_xay.Checked = True, 1, 0) 'Phần kiểm tra chọn sử dụng hay không
            sys_LanhTo.Tuong_Xay_Chen = ktraUse
            Dim acDocx As Document = Application.DocumentManager.MdiActiveDocument
            ' The trailing space acts as Enter. The command is only queued, so it runs after this
            ' handler finishes and after the form is closed.
            acDocx.SendStringToExecute("VELANHTO_VALLAVAN ", True, False, False)
            Dim ed As Editor = Application.DocumentManager.MdiActiveDocument.Editor
            ed.WriteMessage(vbLf & "vallaVan chúc bạn làm việc hiệu quả *_*")
            Me.Close()

        End Using
    End Sub
    ''' <summary>
    ''' Starts the statistics command THONGKELANHTO_SXCAD instead of drawing; only the
    ''' Tuong_Xay_Chen flag is refreshed from the form here.
    ''' </summary>
    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        ' The flag is stored before the check below, so it is updated even when the check fails
        ' and nothing runs.
        Dim ktraUse As Integer = If(cob_tuong_xay.Checked = True, 1, 0) 'Phần kiểm tra chọn sử dụng hay không
        sys_LanhTo.Tuong_Xay_Chen = ktraUse

        Dim acDoc As Document = EDs.DOC()
        Using acDoc.LockDocument()
            Dim pActive_main1 As New Active_main
            Dim Kiemtra_ban_quyen_ki_thuat As Boolean = pActive_main1.Kiem_Tra_Ban_Quyen99()
            ' On a failed check the Active_main form is shown modally and the form stays open; the
            ' command is never queued.
            If Kiemtra_ban_quyen_ki_thuat = False Then
                Application.ShowModalDialog(pActive_main1)
                Exit Sub
            End If
            Me.Hide()
            Dim acDocx As Document = Application.DocumentManager.MdiActiveDocument
            acDocx.SendStringToExecute("THONGKELANHTO_SXCAD ", True, False, False)
        End Using

    End Sub
    ''' <summary>
    ''' Copies the shared fields into locals, asks for two points, and draws unless a pick was
    ''' cancelled.
    ''' </summary>
    <CommandMethod("VELANHTO_VALLAVAN")> Public Sub VE_GHI_Xdata()
        Dim NgamTuong_LT As Double = sys_LanhTo.NgamTuong_LT
        Dim B1_LT As Double = sys_LanhTo.B1_LT
        Dim B2_LT As Double = sys_LanhTo.B2_LT
        Dim H1_LT As Double = sys_LanhTo.H1_LT
        Dim H2_LT As Double = sys_LanhTo.H2_LT
        Dim CDo_LT As Double = sys_LanhTo.CDo_LT
        Dim SL1_LT As Double = sys_LanhTo.SL1_LT
        Dim Fi1_LT As Double = sys_LanhTo.Fi1_LT
        Dim Fi2_LT As Double = sys_LanhTo.Fi2_LT
        Dim A2_LT As Double = sys_LanhTo.A2_LT
        Dim Fi3_LT As Double = sys_LanhTo.Fi3_LT
        Dim A3_LT As Double = sys_LanhTo.A3_LT
        Dim Fi4_LT As Double = sys_LanhTo.Fi4_LT
        Dim A4_LT As Double = sys_LanhTo.A4_LT
        Dim Loai_LT As Double = sys_LanhTo.Loai_LT

        Khoi_Tao_sxcad()

        Dim PTDAU = New Point3d
        Dim PTCUOI = New Point3d
        PTDAU = mdl_ve.Get_Point_LT("Chọn điểm thứ nhất")
        ' SYS_GET_OUT is read after each pick; once it is set, nothing is drawn and no transaction
        ' is started.
        If SYS_GET_OUT = True Then Exit Sub ' Nếu ấn ESC hoặc kiểu sai thì dừng cả Lt
        ' The second pick is made relative to the first point, so the user can see the lintel's
        ' direction while picking.
        PTCUOI = mdl_ve.Get_Point_LT_with_RLine(PTDAU, vbLf & "Chọn điểm thứ hai")
        If SYS_GET_OUT = True Then Exit Sub

        Draw_LanhTo_LT2(PTDAU, PTCUOI, NgamTuong_LT, B1_LT, B2_LT, H1_LT, H2_LT, CDo_LT, SL1_LT, Fi1_LT, Fi2_LT, A2_LT, Fi3_LT, A3_LT, Fi4_LT, A4_LT, Loai_LT)
    End Sub
    Public Sub Draw_LanhTo_LT2(ByVal P1 As Point3d, ByVal P2 As Point3d, ByVal NgamTuong As Double, ByVal b1 As Double, ByVal b2 As Double, ByVal h1 As Double, ByVal h2 As Double, ByVal CDo As Double, ByVal Sl1 As Double, ByVal Fi11 As Double, ByVal Fi2 As Double, ByVal A2 As Double, ByVal Fi3 As Double, ByVal A3 As Double, ByVal Fi4 As Double, ByVal A4 As Double, ByVal Loai_LT As Double)
        ' Ltuong is the picked span between the two points and does not include the embed length.
        Dim Ltuong As Double = CType(mdl_ve.Return_Khoang_Cach_LT(P1.X, P1.Y, P2.X, P2.Y), Double)
        ' With a 1000 span and NgamTuong 200, the drawn length is 1000 + 2 × 200 = 1400, and it is
        ' stored as Llt on the first polyline.
        Dim DinhMai_LT As Double = Ltuong + 2 * NgamTuong

        ' The second polyline gets the bare span, and its weight formulas add the embed back
        ' themselves.
        Dim pDc As Double = Ltuong 'Phần sau mới tính toán ở đây theo đoạn dầm

        Dim x1 As Double = P1.X
        Dim y1 As Double = P1.Y
        Dim x2 As Double = P2.X
        Dim y2 As Double = P2.Y
        ' Atan2 keeps the correct direction in every quadrant, so both ends are pushed outward
        ' along the picked line.
        Dim angle As Double = Math.Atan2(y2 - y1, x2 - x1)

        Dim hx As Double = NgamTuong
        'Kéo dựng dài ra thêm và truyền biến đó vào vẽ
        Dim dx = hx * Math.Cos(angle)
        Dim dy = hx * Math.Sin(angle)
        ' For P1 (0,0), P2 (1000,0) and NgamTuong 200, dx is 200 and dy is 0, which moves the
        ' vertices to (-200,0) and (1200,0).
        x1 -= dx
        y1 -= dy
        x2 += dx
        y2 += dy

        Dim PtArray = New ArrayList
        PtArray.Add(New Point2d(x1, y1))
        PtArray.Add(New Point2d(x2, y2))

        ' Both polylines are kept together: a failure in the second drops the first as well.
        Using outerTrans As Transaction = HostApplicationServices.WorkingDatabase.TransactionManager.StartTransaction()
            ' The inner transactions of both helpers are nested in outerTrans, so nothing reaches
            ' the drawing until the commit below. An exception in either helper leaves outerTrans
            ' uncommitted, and both polylines are discarded.
            Add_PLine_LT_with_XData_LT(PtArray, LA_KHAC(), DinhMai_LT, NgamTuong, b1, b2, h1, h2, CDo, Sl1, Fi11, Fi2, A2, Fi3, A3, Fi4, A4, Loai_LT)

            Add_PL_Xdata_LTOV(PtArray, pDc, NgamTuong, b1, b2, h1, h2, CDo, Sl1, Fi11, Fi2, A2, Fi3, A3, Fi4, A4, Loai_LT)
            outerTrans.Commit()
        End Using
    End Sub
    ''' <summary>
    ''' Builds the second polyline from the same two vertices and stores a summary of the values
    ''' plus the computed weight under MELRONIA_VALLAVAN.
    ''' </summary>
    Public Sub Add_PL_Xdata_LTOV(ByVal pArray As ArrayList, ByVal Ltuong As Double, ByVal NgamTuong As Double, ByVal b1 As Double, ByVal b2 As Double, ByVal h1 As Double, ByVal h2 As Double, ByVal CDo As Double, ByVal Sl1 As Double, ByVal Fi11 As Double, ByVal Fi2 As Double, ByVal A2 As Double, ByVal Fi3 As Double, ByVal A3 As Double, ByVal Fi4 As Double, ByVal A4 As Double, ByVal Loai_LT As Double)
        'Ve lob  giong cac doan Dcop* co dinh y y nhu vay
        Dim plOBJ As New Polyline
        If plOBJ Is Nothing Then Exit Sub

        Dim db As Database = HostApplicationServices.WorkingDatabase
        Dim acBlkTblRec As BlockTableRecord
        Dim Tle_LTOV As Double
        Dim Tleghep_LTOV As Decimal

        Using acTrans As Transaction = db.TransactionManager.StartTransaction()
            ' This polyline goes into the current space, while the other one always goes into
            ' model space; in a paper-space layout the two end up in different spaces.
            acBlkTblRec = TryCast(acTrans.GetObject(db.CurrentSpaceId, OpenMode.ForWrite), BlockTableRecord)

            For i As Integer = 0 To pArray.Count - 1
                Dim pt As Point2d = CType(pArray.Item(i), Point2d)
                plOBJ.AddVertexAt(i, pt, 0, 0, 0)
            Next

            plOBJ.Layer = LA_KHAC()
            plOBJ.ColorIndex = 252 'ColorIndex = 1, Red; 2, Yellow; 3, Green; 4, Cyan; 5, Blue; 6, Magenta, 7, White; 8, Gray
            Dim Tsua_nhan_LT As Decimal = 1
            ' Every part below uses one pattern: total length × bar count × this factor ×
            ' diameter², rounded to 3 decimals, and the parts are summed.
            Dim Tval_ChuanQOV As Decimal = 0.00000616537558266997D
            ' Type 3 adds four parts; every other type adds only the first two.
            If Loai_LT = 3 Then 'LTOV
                '1: Phần tính về lõi cấu kiện nằm ngang nhân 2 đầu dầm 1 phần trên & dưới (là Lượng này)
                Dim Ltuong_QOV As Decimal = Ltuong + 2 * NgamTuong - 50
                Dim d1L01_QOV As Decimal = Fi11
                Dim JARAY1_QOV As Decimal = Ltuong_QOV
                Dim A1L01_QOV As Decimal = Sl1 'Đây là số thanh lõi
                Dim SLthanh_QOV As Decimal = A1L01_QOV * Tsua_nhan_LT
                Dim SLmet_QOV As Decimal = JARAY1_QOV * SLthanh_QOV
                ' With Sl1 = 4 and that 1350, the core bars total 5400 length units before the
                ' factor and Fi1² are applied.
                Dim TleTinh_Ghep As Decimal = Math.Round((SLmet_QOV * Tval_ChuanQOV * (d1L01_QOV ^ 2)), 3)
                'Tính xong thép mũ logic cứ vậy ghép dưới này
                '2: Thép mũ 4 phần ở gối và giữa nhịp (Phần2+3)
                If Sl1 = 4 Or Sl1 = 6 Or Sl1 = 8 Then
                    Dim hc_QOV As Decimal = h1 - 50
                    Dim bc_QOV As Decimal = b1 - 50
                    Dim dY As Decimal = 60
                    Dim dinhmai_QOV As Decimal = Fi2
                    ' Loop length is the perimeter of the section inset by 50 plus 120. With h1
                    ' 200 and b1 220 this gives (150 + 170) × 2 + 120 = 760.
                    Dim Cvi_QOV As Decimal = (((hc_QOV + bc_QOV) * 2) + 120)
                    ' Count is span ÷ spacing rounded plus one, so 1350 ÷ 150 = 9 gives 10.
                    ' Math.Round rounds halves to even, so 2.5 gives 2. A zero A2 gives an
                    ' infinite quotient that cannot be converted to Decimal.
                    Dim NumVien As Decimal = Math.Round(Ltuong_QOV / A2, 0) + 1
                    Dim SLmet2_QOV As Decimal = NumVien * Tsua_nhan_LT
                    Dim SLmet3_QOV As Decimal = Cvi_QOV * SLmet2_QOV
                    Tleghep_LTOV = Math.Round((SLmet3_QOV * Tval_ChuanQOV * (dinhmai_QOV ^ 2)), 3)
                ElseIf Sl1 = 2 Or Sl1 = 3 Then
                    Dim bc_QOV As Decimal = b1 - 50
                    Dim dY As Decimal = 60
                    Dim dinhmai_QOV As Decimal = Fi2
                    ' Only the width is used here: with b1 220 the length is 170 + 2 × 60 = 290.
                    Dim Cvi_QOV As Decimal = bc_QOV + 2 * dY 'Với b 
                    Dim NumVien As Decimal = Math.Round(Ltuong_QOV / A2, 0) + 1
                    Dim SLmet2_QOV As Decimal = NumVien * Tsua_nhan_LT
                    Dim SLmet3_QOV As Decimal = Cvi_QOV * SLmet2_QOV
                    Tleghep_LTOV = Math.Round((SLmet3_QOV * Tval_ChuanQOV * (dinhmai_QOV ^ 2)), 3)
                End If
                '3: Phần thép đai ở giữa nhịp(Phần4)
                Dim Chieu_rong_QOV As Decimal = (b1 + b2) - 50
                Dim Chieu_cao_QOV As Decimal = h2 - 25
                Dim Fi_vongQOV As Decimal = Fi3
                Dim ChuVi_QOV As Decimal = Chieu_rong_QOV + Chieu_cao_QOV
                ' The count for this part uses the bare span less 50, not the extended length used
                ' by the other parts. With 1000 and A3 150, round(6.33) + 1 = 7.
                Dim Sl_Vong_dai_QOV As Decimal = Math.Round((Ltuong - 50) / A3, 0) + 1
                Dim Sl_met_dai_QOV As Decimal = Sl_Vong_dai_QOV * Tsua_nhan_LT
                Dim SLmet2_DaiQOV As Decimal = ChuVi_QOV * Sl_met_dai_QOV
                Dim Tle_Dai_QOV As Decimal = Math.Round(SLmet2_DaiQOV * Tval_ChuanQOV * (Fi_vongQOV ^ 2), 3)
                '4: Phần thép đai ở đầu dầm (Phần5)
                Dim L_dai_gio As Decimal = Ltuong + 2 * NgamTuong - 50
                Dim Fi_dai_gio As Decimal = Fi4
                Dim SL_dai_doc_dau_dam As Decimal = L_dai_gio
                ' The count here comes from b2 ÷ A4, and each bar runs the full extended length
                ' less 50.
                Dim SL_Vong_dai_dau_dam As Decimal = Math.Round(b2 / A4, 0) + 1
                Dim SL_met_Vong_gio_dau_dam As Decimal = SL_Vong_dai_dau_dam * Tsua_nhan_LT
                Dim SlGio2_met_dau_dam As Decimal = SL_dai_doc_dau_dam * SL_met_Vong_gio_dau_dam
                Dim Tle_Dai_gio_dau_dam As Decimal = Math.Round(SlGio2_met_dau_dam * Tval_ChuanQOV * (Fi_dai_gio ^ 2), 3)
                'LTOV
                Tle_LTOV = TleTinh_Ghep + Tleghep_LTOV + Tle_Dai_QOV + Tle_Dai_gio_dau_dam
            Else 'Trường hợp là Lanh tô không dùng lõi thép chỉ có thép ghép, mũ và đai và thanh ngang và sẽ tính ở đây, lưu ý vì chữ và số giống nhau và dạng lanh tô chỉ là 2 kiểu là cố lõi thép hoặc không có lõi vậy: 1) Phần Thép mũ giữa nhịp và gối, 2) thép đai ở giữa và đầu dầm và 3) thép ngang,
                '1: Phần tính về lõi cấu kiện nằm ngang nhân 2 đầu dầm 1 phần trên & dưới (là Lượng này)
                Dim Ltuong_QOV As Decimal = Ltuong + 2 * NgamTuong - 50
                Dim d1L01_QOV As Decimal = Fi11
                Dim JARAY1_QOV As Decimal = Ltuong_QOV
                Dim A1L01_QOV As Decimal = Sl1 'Đây là số thanh lõi
                Dim SLthanh_QOV As Decimal = A1L01_QOV * Tsua_nhan_LT
                Dim SLmet_QOV As Decimal = JARAY1_QOV * SLthanh_QOV
                Dim TleTinh_Ghep As Decimal = Math.Round((SLmet_QOV * Tval_ChuanQOV * (d1L01_QOV ^ 2)), 3)
                'Tính xong thép mũ logic cứ vậy ghép dưới này
                '2: Thép mũ 4 phần ở gối và giữa nhịp (Phần2+3)
                If Sl1 = 4 Or Sl1 = 6 Or Sl1 = 8 Then
                    Dim hc_QOV As Decimal = h1 - 50
                    Dim bc_QOV As Decimal = b1 - 50
                    Dim dY As Decimal = 60
                    Dim dinhmai_QOV As Decimal = Fi2
                    Dim Cvi_QOV As Decimal = (((hc_QOV + bc_QOV) * 2) + 120)
                    Dim NumVien As Decimal = Math.Round(Ltuong_QOV / A2, 0) + 1
                    Dim SLmet2_QOV As Decimal = NumVien * Tsua_nhan_LT
                    Dim SLmet3_QOV As Decimal = Cvi_QOV * SLmet2_QOV
                    Tleghep_LTOV = Math.Round((SLmet3_QOV * Tval_ChuanQOV * (dinhmai_QOV ^ 2)), 3)
                ElseIf Sl1 = 2 Or Sl1 = 3 Then
                    Dim bc_QOV As Decimal = b1 - 50
                    Dim dY As Decimal = 60
                    Dim dinhmai_QOV As Decimal = Fi2
                    Dim Cvi_QOV As Decimal = bc_QOV + 2 * dY 'Với b 
                    Dim NumVien As Decimal = Math.Round(Ltuong_QOV / A2, 0) + 1
                    Dim SLmet2_QOV As Decimal = NumVien * Tsua_nhan_LT
                    Dim SLmet3_QOV As Decimal = Cvi_QOV * SLmet2_QOV
                    Tleghep_LTOV = Math.Round((SLmet3_QOV * Tval_ChuanQOV * (dinhmai_QOV ^ 2)), 3)
                End If

                ' For types 0, 1 and 2, the weight holds only the core bars and the part selected
                ' by Sl1.
                Tle_LTOV = TleTinh_Ghep + Tleghep_LTOV
            End If
            ' Appending inside acTrans makes it part of the outer transaction, so it stays only if
            ' outerTrans commits.
            acBlkTblRec.AppendEntity(plOBJ)
            acTrans.AddNewlyCreatedDBObject(plOBJ, True)
            ' Readers of MELRONIA_VALLAVAN take the values by position, and the weight is at index 6.
            ' Keep this order when adding values.
            Xdatas.AddXdata(plOBJ, "MELRONIA_VALLAVAN", New Object() {Ltuong, NgamTuong, b1, b2, h1, h2, Tle_LTOV, Loai_LT})
            acTrans.Commit()
        End Using
    End Sub
    ''' <summary>
    ''' Draws the main polyline and attaches each input value as xdata under its own registered app
    ''' name. The Double arguments are converted to Decimal by the call.
    ''' </summary>
    Public Sub Add_PLine_LT_with_XData_LT(ByVal pArray As ArrayList, ByVal tLayer As String, ByVal Llt As Decimal, ByVal NgamTuong As Decimal, ByVal B1 As Decimal, ByVal B2 As Decimal, ByVal H1 As Decimal, ByVal H2 As Decimal, ByVal CDo As Decimal, ByVal SL1 As Decimal, ByVal Fi1 As Decimal, ByVal Fi2 As Decimal, ByVal A2 As Decimal, ByVal Fi3 As Decimal, ByVal A3 As Decimal, ByVal Fi4 As Decimal, ByVal A4 As Decimal, ByVal Loai_LT As Decimal)
        Dim acDoc As Document = Application.DocumentManager.MdiActiveDocument
        Dim db As Database = acDoc.Database
        ' An empty point list returns before anything is locked or opened.
        If pArray.Count = 0 Then Exit Sub

        ' The handlers already hold a lock, and this second lock nests inside it.
        Using acDoc.LockDocument()
            Using acTrans As Transaction = db.TransactionManager.StartTransaction()

                Dim acBlkTbl As BlockTable = acTrans.GetObject(db.BlockTableId, OpenMode.ForRead)
                Dim acBlkTblRec As BlockTableRecord

                acBlkTblRec = acTrans.GetObject(acBlkTbl(BlockTableRecord.ModelSpace), OpenMode.ForWrite)

                Dim acPoly As Polyline
                acPoly = New Polyline

                ' Layer and colour set after this call override the database defaults.
                acPoly.SetDatabaseDefaults()

                For i As Integer = 0 To pArray.Count - 1
                    Dim pt As Point2d = DirectCast(pArray.Item(i), Point2d)
                    acPoly.AddVertexAt(i, pt, 0, 0, 0)
                Next

                acPoly.Layer = tLayer
                ' Colours by type: 1 is magenta, 2 is blue, 3 is yellow, and any other value is
                ' ByBlock (0).
                Select Case Loai_LT
                    Case 1
                        acPoly.ColorIndex = 6 'ColorIndex = 1, Red; 2, Yellow; 3, Green; 4, Cyan; 5, Blue; 6, Magenta, 7, White; 8, Gray
                    Case 2
                        acPoly.ColorIndex = 5
                    Case 3
                        acPoly.ColorIndex = 2
                    Case Else
                        acPoly.ColorIndex = 0
                End Select
                ' The 50 width makes the lintel show as a thick band, whatever its section size.
                acPoly.ConstantWidth = 50


                ' Values and labels pair by index, so both arrays must stay the same length and in
                ' the same order; an extra value without a label throws IndexOutOfRange.
                Dim pValues As Decimal() = New Decimal() {Llt, NgamTuong, B1, B2, H1, H2, CDo, SL1, Fi1, Fi2, A2, Fi3, A3, Fi4, A4, Loai_LT}
                Dim pLabels As String() = New String() {XData_LT01, XData_LT02, "MELRONIA_1", "MELRONIA_2", "MELRONIA_3", "MELRONIA_4", "MELRONIA_5", "MELRONIA_6", "MELRONIA_7", "MELRONIA_8", "MELRONIA_9", "MELRONIA_10", "MELRONIA_11", "MELRONIA_12", "MELRONIA_13", "MELRONIA_14"}
                For i As Integer = 0 To pValues.Length - 1
                    ' The app name has to be in the RegApp table before XData that uses it is
                    ' assigned, or AutoCAD rejects the assignment.
                    AddRegAppTableRecordLT(pLabels(i))
                    Dim rb = New ResultBuffer(New TypedValue(CInt(DxfCode.ExtendedDataRegAppName), pLabels(i)), New TypedValue(CInt(DxfCode.ExtendedDataReal), CDbl(pValues(i))))
                    ' Assigning XData replaces only the data for the apps named in the buffer.
                    ' Each pass therefore adds one app with a single real, and the earlier apps
                    ' keep their values.
                    acPoly.XData = rb
                Next
                ' The entity is appended only after all xdata is attached, in the same transaction
                ' that commits into the outer one.
                acBlkTblRec.AppendEntity(acPoly)
                acTrans.AddNewlyCreatedDBObject(acPoly, True) 'Thêm polyline mới vào dtb
                acTrans.Commit()
            End Using
        End Using

    End Sub
End Class

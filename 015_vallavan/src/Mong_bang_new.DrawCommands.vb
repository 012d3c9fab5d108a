' Code-behind for a Windows Forms dialog that edits strip footings (MongBang) and their column
' stubs (CoCot), then passes the result to AutoCAD for drawing. The VMB_VALLAVAN command opens the
' form modally. Load restores the controls and the shared lists SYS_LIST_MB and SYS_LIST_CC, and
' FormClosing saves the controls again. Get-data rebuilds both lists from grouped footings, while
' Add, Edit and Delete change rows of Liv_MB and keep the CoCot entries named "<component>_CC<n>"
' in step with them. Each row change ends by redrawing the preview in PicMB. The draw buttons run
' only after Kiem_Tra_Ban_Quyen99 returns True.
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Runtime
Imports System.Data.OleDb
Imports System.Math
Imports Microsoft.VisualBasic.Logging
Imports Newtonsoft.Json
Imports ExcelDataReader
Imports vallavan.TrucHelper
Imports Autodesk.AutoCAD.ApplicationServices.Core
Imports System.Windows.Forms.VisualStyles.VisualStyleElement.ProgressBar
Imports System.Security.Cryptography
Imports vallavan.CIRCLE
Imports Autodesk.AutoCAD.Geometry
Imports System.Net.Http.Headers
Imports vallavan.mdl_MatBangLuoi
Imports vallavan.Mat_Bang_Dam
Imports vallavan.TinhToan_thepcot
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Colors
Imports System.ComponentModel
Imports System.Linq
Imports Autodesk.AutoCAD.Windows
Imports System.Windows
Imports vallavan.mdl_new_open_save
Imports vallavan.mdl_MongBangNew
Imports System.Windows.Documents
Imports AcadApp = Autodesk.AutoCAD.ApplicationServices.Application

Partial Public Class Mong_bang_new
    Inherits System.Windows.Forms.Form

    Friend WithEvents Label49 As System.Windows.Forms.Label
    Friend WithEvents bTKL_cad As System.Windows.Forms.Button

    ''' <summary>
    ''' Registers an AutoCAD command. Each run builds a fresh form and shows it modally, so the
    ''' command does not return until the dialog closes.
    ''' </summary>
    <CommandMethod("VMB_VALLAVAN")>
    Public Sub Ve_Mong_Bang1()
        Dim forms As New Mong_bang_new

        AcadApp.ShowModalDialog(forms)
    End Sub

    Private Sub Mong_bang_new_Load(sender As Object, e As System.EventArgs) Handles MyBase.Load

        ' Both shared lists must exist before RestoreFormMB and the display routines read them.
        If SYS_LIST_MB Is Nothing Then SYS_LIST_MB = New List(Of TrucHelper.MongBangNew)()
        If SYS_LIST_CC Is Nothing Then SYS_LIST_CC = New List(Of CoCot)()
        RestoreFormMB(Me)
        ' A non-empty pending list NewSYS_LIST_MB replaces the active list, and is then reset to
        ' an empty list so it is used only once. Either way the list box is refilled from
        ' SYS_LIST_MB.
        If mdl_MongBangNew.NewSYS_LIST_MB IsNot Nothing AndAlso mdl_MongBangNew.NewSYS_LIST_MB.Count > 0 Then
            mdl_MongBangNew.SYS_LIST_MB = mdl_MongBangNew.NewSYS_LIST_MB
            HienThiDanhSach_MB(lb_MB)
            mdl_MongBangNew.NewSYS_LIST_MB = New List(Of TrucHelper.MongBangNew)()
        Else
            HienThiDanhSach_MB(lb_MB)
        End If


        ' The same one-time hand-over, for the column list shown in lib_cc.
        If mdl_MongBangNew.NewSYS_LIST_CC IsNot Nothing AndAlso mdl_MongBangNew.NewSYS_LIST_CC.Count > 0 Then
            mdl_MongBangNew.SYS_LIST_CC = mdl_MongBangNew.NewSYS_LIST_CC
            Dim Mong_moi As TrucHelper.MongBangNew = Nothing
            HienThiDanhSach_CC(lib_cc)
            mdl_MongBangNew.NewSYS_LIST_CC = New List(Of CoCot)()
        Else
            Dim Mong_moi As TrucHelper.MongBangNew = Nothing
            HienThiDanhSach_CC(lib_cc)
        End If
        Me.AutoScaleMode = Windows.Forms.AutoScaleMode.Dpi

        Checkbox_ok()
        ' The preview is drawn once here from the rows and margins just restored; every later row
        ' edit redraws it the same way.
        Dim ve_form_mong As New Ve_form_MongBang
        ve_form_mong.Ve_Form_MongBang(PicMB, Liv_MB, txt_Trai, txt_Phai, cob_dam_mep.Checked)
        Khoi_Tao_sxcad()
    End Sub

    Private Sub Main_mong_bang_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        ' The saved control state is what RestoreFormMB reads on the next Load.
        SaveFormMB(Me)
    End Sub

    Private Sub btn_Get_dataMB_Click(sender As Object, e As EventArgs) Handles btn_Get_dataMB.Click

        ' Get-data discards all footings, columns and list rows before rebuilding. Rows are
        ' removed from the last index down so the remaining indices stay valid.
        SYS_LIST_MB.Clear()
        SYS_LIST_CC.Clear()
        For i As Integer = Liv_MB.Items.Count - 1 To 0 Step -1
            Liv_MB.Items.RemoveAt(i)
        Next
        Dim listsBM = TongHopMongs.TongHopMong(False)
        ' With no groups returned, the lists and rows stay empty.
        If listsBM.Any Then

            ' Each checkbox becomes 1 or 0 as a Double because Them_MB takes these options as
            ' numbers.
            Dim Nhom5, Nhom6, Nhom7_8, DaiKep, TietKiem3, TietKiem4, TietKiem5, TietKiem6, Loai_DamLatNguoc, Moc_thep_de, Kieu_bo_tri_dai, NoiSoLeCC, DamBangMep As Double
            Nhom5 = If(COB_5.Checked, 1, 0 * 1)
            Nhom6 = If(COB_6.Checked, 1, 0 * 1)
            Nhom7_8 = If(COB_7_8.Checked, 1, 0 * 1)
            DaiKep = If(cob_dai_Kep.Checked, 1, 0 * 1)
            TietKiem3 = If(cb_TietKiem3.Checked, 1, 0 * 1)
            TietKiem4 = If(cb_TietKiem4.Checked, 1, 0 * 1)
            TietKiem5 = If(cb_TietKiem5.Checked, 1, 0 * 1)
            TietKiem6 = If(cb_TietKiem6.Checked, 1, 0 * 1)
            Loai_DamLatNguoc = If(cb_Thep_Lat_Nguoc.Checked, 1, 0 * 1)
            Moc_thep_de = If(cb_Moc_thep_de.Checked, 1, 0 * 1)
            Kieu_bo_tri_dai = If(cb_Kieu_bo_tri_dai.Checked, 1, 0 * 1)
            NoiSoLeCC = If(cb_NoiSoLeCC.Checked, 1, 0)
            DamBangMep = If(cob_dam_mep.Checked, 1, 0)

            ' Segments of every group are flattened into BMS2, so the name lookups below search
            ' across all groups, not just the current one.
            Dim BMS2 = New List(Of MongBang)()
            For Each ListBang In listsBM
                For Each BanhRang In ListBang.BMS
                    BMS2.Add(BanhRang)
                Next
            Next

            For Each ListBang In listsBM
                Dim listviewinfoM As New List(Of DanhSachInfo)()
                ' toado is the running station along the group. The first row sits at 0, and each
                ' segment row adds its rounded length.
                Dim toado As Integer
                toado = 0
                If ListBang.BMS.Count = 0 Then

                Else
                    Dim Mongd = ListBang.BMS.FirstOrDefault
                    ' The match is by the whole name, so the first segment with this name is
                    ' taken.
                    Dim Mong_Sau = BMS2.FirstOrDefault(Function(x) x.Name = Mongd.Name)
                    ' Row 1 (STT 1, L 0) stands for the start of the group. Its widths come from
                    ' the text boxes unless a segment matches by name. In that case B is used,
                    ' with offset 0 when GetBT is 0, or B - Dx otherwise (B 1.4 and Dx 0.7 give
                    ' 0.7).
                    Dim infor = New DanhSachInfo()
                    infor.STT = 1
                    infor.L = 0
                    infor.ToaDo = toado
                    infor.RongCCotX = txt_RongXcc.Text
                    infor.MepTraiDenTimX = txt_MepTraiDenTim.Text
                    infor.RongCCotY = txt_RongYcc.Text
                    infor.CaoCCot = txt_CaoHcc.Text
                    If Mong_Sau IsNot Nothing Then
                        If ListBang.GetBT = 0 Then
                            infor.RongCCotX = Mong_Sau.B
                            infor.MepTraiDenTimX = 0
                            infor.RongCCotY = Mong_Sau.B
                        Else
                            infor.RongCCotX = Mong_Sau.B
                            infor.MepTraiDenTimX = Mong_Sau.B - Mong_Sau.Dx
                            infor.RongCCotY = Mong_Sau.B
                        End If
                    End If
                    listviewinfoM.Add(infor)

                    For Each Mong In ListBang.BMS
                        Dim Mong_True = BMS2.FirstOrDefault(Function(x) x.Name = Mong.Name)
                        ' Segment rows are numbered from 2 because row 1 is the start row. L is
                        ' rounded to one decimal and ToaDo is the station after this segment:
                        ' lengths 3.24 and 2.5 give stations 3.2 and 5.7.
                        infor = New DanhSachInfo() With {.STT = ListBang.BMS.IndexOf(Mong) + 2, .L = Round(Mong.Line.Length, 1), .ToaDo = toado + Round(Mong.Line.Length, 1), .RongCCotX = txt_RongXcc.Text, .MepTraiDenTimX = txt_MepTraiDenTim.Text, .RongCCotY = txt_RongYcc.Text, .CaoCCot = txt_CaoHcc.Text}
                        toado += infor.L
                        ' When a segment with this name exists, its B overrides the text-box
                        ' widths and the offset becomes B - Dx.
                        If Mong_True IsNot Nothing Then
                            If Mong_True IsNot Nothing Then
                                infor.RongCCotX = Mong_True.B
                                infor.MepTraiDenTimX = Mong_True.B - Mong_True.Dx
                                infor.RongCCotY = Mong_True.B
                            End If
                        End If


                        listviewinfoM.Add(infor)
                        ' When GetBP is 0, the final segment row is overwritten with the
                        ' first segment's widths and an offset equal to B. Other rows are kept.
                        If ListBang.BMS.IndexOf(Mong) = ListBang.BMS.Count - 1 Then
                            If Mong_Sau IsNot Nothing Then
                                If ListBang.GetBP = 0 Then
                                    ' The last row is read out, changed and written back. This
                                    ' keeps the change even if DanhSachInfo is a structure and the
                                    ' indexer returns a copy.
                                    Dim tam = listviewinfoM(listviewinfoM.Count - 1)
                                    tam.RongCCotX = Mong_Sau.B
                                    tam.MepTraiDenTimX = Mong_Sau.B
                                    tam.RongCCotY = Mong_Sau.B
                                    listviewinfoM(listviewinfoM.Count - 1) = tam
                                End If
                            End If

                        End If
                    Next


                    ' DX_G encodes the side offset. It is 3 when DWx equals W, otherwise 1 for
                    ' positive, 2 for zero and 0 for negative. Equality is tested first, so W =
                    ' DWx = 0 gives 3. For example, W 1.4 with DWx 0.7 gives 1.
                    Dim DX_G As Double
                    If ListBang.DWx = ListBang.W Then
                        DX_G = 3
                    Else
                        If ListBang.DWx > 0 Then
                            DX_G = 1
                        ElseIf ListBang.DWx = 0 Then
                            DX_G = 2
                        Else
                            DX_G = 0
                        End If
                    End If

                    ' LoaiMCD depends on which sides have a positive width. Both sides give 1,
                    ' only GetBT gives 2 and only GetBP gives 3. Any other combination, including
                    ' both zero, gives 4.
                    Dim LoaiMCD As Double
                    If ListBang.GetBT > 0 AndAlso ListBang.GetBP > 0 Then
                        LoaiMCD = 1
                    ElseIf ListBang.GetBT = 0 AndAlso ListBang.GetBP > 0 Then
                        LoaiMCD = 3
                    ElseIf ListBang.GetBT > 0 AndAlso ListBang.GetBP = 0 Then
                        LoaiMCD = 2
                    Else
                        LoaiMCD = 4
                    End If
                    ' Group dimensions are multiplied by 1000 before storing (a W of 1.4 is passed
                    ' as 1400). Reinforcement and column values are passed as the raw text of
                    ' their controls.
                    Them_MB(lb_MB, lib_cc, ListBang.Name, ListBang.Count, ListBang.GetBT * 1000, ListBang.GetBP * 1000, LoaiMCD, DamBangMep, ListBang.W * 1000, ListBang.DWx * 1000, ListBang.H1 * 1000, ListBang.H2 * 1000, ListBang.Hd * 1000, ListBang.B * 1000, txtCDCC.Text, txtCDTN.Text, ListBang.Hdm * 1000, txt_RongXcc.Text, txt_MepTraiDenTim.Text, txt_RongYcc.Text, txt_CaoHcc.Text, Fi1.Text, A1.Text, Fi2.Text, A2.Text, SL3.Text, Fi3.Text, SL4.Text, Fi4.Text, SL5.Text, Fi5.Text, SL6.Text, Fi6.Text, SL7.Text, Fi7.Text, Fi8.Text, A8.Text, FiDai.Text, ADai.Text, Nhom5, Nhom6, Nhom7_8, DaiKep, TietKiem3, TietKiem4, TietKiem5, TietKiem6, DX_G, Loai_DamLatNguoc, BoSungGoi.Text, BoSungNhip.Text, Moc_thep_de, Kieu_bo_tri_dai, NoiSoLeCC, listviewinfoM)
                End If

            Next
        End If

    End Sub

    Private Sub btnVe_Click(sender As Object, e As EventArgs) Handles btnVe.Click
        ' The document lock is held while MBNew is filled. Using releases it on every path,
        ' including the early Return.
        Using EDs.DOC().LockDocument()
            Me.Hide()
            MBNew.TenCK = txtTenCauKien.Text 'TextBox
            MBNew.SL = ToDouble(txtSoLuong.Text, 1)
            MBNew.MepTrai = ToDouble(txt_Trai.Text, 700)
            MBNew.MepPhai = ToDouble(txt_Phai.Text, 700)
            Dim LoaiMCD, LoaiMCN As Double
            ' The first checked radio button in this order decides the value. If none is checked,
            ' the result is 0.
            LoaiMCD = If(Thong_thuong.Checked, 1, If(Lech_PHAI1.Checked, 2, If(Lech_TRAI1.Checked, 3, If(Lech_2_ben.Checked, 4, 0))))
            MBNew.LoaiMCD = LoaiMCD
            Dim DamBangMep As Double
            DamBangMep = If(cob_dam_mep.Checked, 1, 0)
            MBNew.DamBangMep = DamBangMep
            ' The current Liv_MB rows become MBNew's segment list, so they must be up to date
            ' before drawing.
            MBNew.DanhSachListView = ChuyenListViewThanhDanhSach(Liv_MB)
            MBNew.B = ToDouble(txtB.Text, 1400)
            MBNew.B1 = ToDouble(txt_B1.Text, 700)
            MBNew.H1 = ToDouble(txtH1.Text, 250)
            MBNew.H2 = ToDouble(txtH2.Text, 250)
            MBNew.HD = ToDouble(txtHD.Text, 700)
            MBNew.BD = ToDouble(txtBD.Text, 440)
            MBNew.CDCC = ToDouble(txtCDCC.Text, -50)
            MBNew.CDTN = ToDouble(txtCDTN.Text, -600)
            MBNew.CDM = ToDouble(txtCDM.Text, -1950)
            MBNew.HCC = ToDouble(txt_CaoHcc.Text, 1200)
            MBNew.Fi1 = ToDouble(Fi1.Text, 12)
            MBNew.A1 = ToDouble(A1.Text, 150)
            MBNew.Fi2 = ToDouble(Fi2.Text, 10)
            MBNew.A2 = ToDouble(A2.Text, 150)
            MBNew.SL3 = ToDouble(SL3.Text, 4)
            MBNew.Fi3 = ToDouble(Fi3.Text, 22)
            MBNew.SL4 = ToDouble(SL4.Text, 4)
            MBNew.Fi4 = ToDouble(Fi4.Text, 22)
            MBNew.SL5 = ToDouble(SL5.Text, 2)
            MBNew.Fi5 = ToDouble(Fi5.Text, 20)
            MBNew.SL6 = ToDouble(SL6.Text, 2)
            MBNew.Fi6 = ToDouble(Fi6.Text, 20)
            MBNew.SL7 = ToDouble(SL7.Text, 2)
            MBNew.Fi7 = ToDouble(Fi7.Text, 16)
            MBNew.Fi8 = ToDouble(Fi8.Text, 8)
            MBNew.A8 = ToDouble(A8.Text, 400)
            MBNew.FiDai = ToDouble(FiDai.Text, 8)
            MBNew.ADai = ToDouble(ADai.Text, 150)

            Dim Nhom5, Nhom6, Nhom7_8, DaiKep, TietKiem3, TietKiem4, TietKiem5, TietKiem6, Loai_DamLatNguoc, Moc_thep_de, Kieu_bo_tri_dai, NoiSoLeCC As Double
            Nhom5 = If(COB_5.Checked, 1, 0 * 1)
            MBNew.Nhom5 = Nhom5
            Nhom6 = If(COB_6.Checked, 1, 0 * 1)
            MBNew.Nhom6 = Nhom6
            Nhom7_8 = If(COB_7_8.Checked, 1, 0 * 1)
            MBNew.Nhom78 = Nhom7_8
            DaiKep = If(cob_dai_Kep.Checked, 1, 0 * 1)
            MBNew.DaiKep = DaiKep
            TietKiem3 = If(cb_TietKiem3.Checked, 1, 0 * 1)
            MBNew.TietKiem3 = TietKiem3
            TietKiem4 = If(cb_TietKiem4.Checked, 1, 0 * 1)
            MBNew.TietKiem4 = TietKiem4
            TietKiem5 = If(cb_TietKiem5.Checked, 1, 0 * 1)
            MBNew.TietKiem5 = TietKiem5
            TietKiem6 = If(cb_TietKiem6.Checked, 1, 0 * 1)
            MBNew.TietKiem6 = TietKiem6
            ' Cross-section type uses the same first-checked rule, with 0 when no option is
            ' selected.
            LoaiMCN = If(mc_thuong.Checked, 1, If(mc_lech_trai.Checked, 2, If(mc_lech_phai.Checked, 3, 0)))
            MBNew.LoaiMCN = LoaiMCN
            Loai_DamLatNguoc = If(cb_Thep_Lat_Nguoc.Checked, 1, 0 * 1)
            MBNew.Loai_DamLatNguoc = Loai_DamLatNguoc
            MBNew.BoSungGoi = ToDouble(BoSungGoi.Text, 3)
            MBNew.BoSungNhip = ToDouble(BoSungNhip.Text, 6)
            Moc_thep_de = If(cb_Moc_thep_de.Checked, 1, 0 * 1)
            MBNew.Moc_thep_de = Moc_thep_de
            Kieu_bo_tri_dai = If(cb_Kieu_bo_tri_dai.Checked, 1, 0 * 1)
            MBNew.Kieu_bo_tri_dai = Kieu_bo_tri_dai
            NoiSoLeCC = If(cb_NoiSoLeCC.Checked, 1, 0)
            MBNew.NoiSoLeCC = NoiSoLeCC

            ' When Kiem_Tra_Ban_Quyen99 returns False, Active_main is shown modally and the
            ' handler returns. MBNew is already filled but no drawing command is queued.
            Dim kt As New Active_main
            If kt.Kiem_Tra_Ban_Quyen99() = False Then

                AcadApp.ShowModalDialog(kt)
                Return
            Else
                Dim doc As Autodesk.AutoCAD.ApplicationServices.Document = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
                ' SendStringToExecute queues the command, and the trailing space submits it. It
                ' runs only after this handler returns and the modal form closes, so every MBNew
                ' field must be set before this point.
                doc.SendStringToExecute("VEMONGBANG_VALLAVAN ", True, False, False)
                Dim ed As Editor = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Editor
                ed.WriteMessage(ControlChars.Lf & "vallaVan chúc bạn làm việc hiệu quả *_*")


                ' Closing ends the modal dialog, which lets the queued command start.
                Me.Close()

            End If
        End Using
    End Sub

    ''' <summary>
    ''' Draws every footing through Ve_Nhieu_MongBang. The same check runs first; if it returns
    ''' False, the form stays visible and nothing is drawn.
    ''' </summary>
    Private Sub btn_ve_toan_bo_mong_Click(sender As Object, e As EventArgs) Handles btn_ve_toan_bo_mong.Click
        Dim active_ As New Active_main
        If active_.Kiem_Tra_Ban_Quyen99() = False Then

            AcadApp.ShowModalDialog(active_)

        Else
            Me.Hide()
            ' The form is hidden but not closed, and the document is locked only for the duration
            ' of the drawing call.
            Using Curs.Document.LockDocument()
                Dim Mong_moi As New Ve_Mong_bang_CAD
                Mong_moi.Ve_Nhieu_MongBang()

            End Using
        End If

    End Sub

    ''' <summary>
    ''' After THEM_TRUC_LV adds a row, the new column is named from the row count, so it matches the
    ''' last row's 1-based position: component "M1" with 3 rows gives "M1_CC3". An existing name is
    ''' not added twice.
    ''' </summary>
    Private Sub btnThem_Click(sender As Object, e As EventArgs) Handles btnThem.Click
        Dim tenCot As String
        frm_MongBangS.THEM_TRUC_LV(Liv_MB, txt_RongXcc, txt_MepTraiDenTim, txt_RongYcc, txt_CaoHcc, txt_L_phu, lib_cc)
        Dim sttlv = Liv_MB.Items.Count
        tenCot = txtTenCauKien.Text & "_CC" & sttlv.ToString()

        If Not SYS_LIST_CC.Any(Function(x) x.Ten_CC = tenCot) Then
            Them_CC(lib_cc, lb_MB, tenCot, 1, Val(txt_RongXcc.Text), Val(txt_RongYcc.Text), Val(txt_CaoHcc.Text), 4, 22, 0, 0, 6, 200)
        End If

        ' ToList gives the component its own list of the current columns. Later additions or
        ' removals in SYS_LIST_CC do not reach it until it is reassigned, although the CoCot
        ' objects are shared.
        Dim sys As TrucHelper.MongBangNew = SYS_LIST_MB.FirstOrDefault(Function(x) x.TenCK = txtTenCauKien.Text)
        If sys IsNot Nothing Then
            sys.DanhSachCoCot = SYS_LIST_CC.ToList()
        End If
        Dim ve_form_mong As New Ve_form_MongBang
        ve_form_mong.Ve_Form_MongBang(PicMB, Liv_MB, txt_Trai, txt_Phai, cob_dam_mep.Checked)
    End Sub

    ''' <summary>
    ''' The focused row's index plus one rebuilds the column name that Add assigned to that row.
    ''' </summary>
    Private Sub btnSua_Click(sender As Object, e As EventArgs) Handles btnSua.Click
        frm_MongBangS.EditLV(Liv_MB, txt_RongXcc, txt_MepTraiDenTim, txt_RongYcc, txt_CaoHcc, txt_L_phu, txt_TrucMB, txtTenCauKien.Text)


        If Liv_MB.FocusedItem IsNot Nothing Then
            Dim idx = Liv_MB.FocusedItem.Index
            Dim tenCot As String = txtTenCauKien.Text & "_CC" & (idx + 1).ToString()

            ' Tìm đối tượng CoCot trong SYS_LIST_CC dựa trên tên cột
            Dim cot As CoCot = SYS_LIST_CC.FirstOrDefault(Function(x) x.Ten_CC = tenCot)
            If cot IsNot Nothing Then
                ' Width, depth and height are read from sub-items 3, 5 and 6 of the edited row.
                ' Val turns non-numeric text into 0.
                cot.Xcc = Val(Liv_MB.Items(idx).SubItems(3).Text)
                cot.Ycc = Val(Liv_MB.Items(idx).SubItems(5).Text)
                cot.Hcc = Val(Liv_MB.Items(idx).SubItems(6).Text)

                Dim sys As TrucHelper.MongBangNew = SYS_LIST_MB.FirstOrDefault(Function(x) x.TenCK = txtTenCauKien.Text)
                If sys IsNot Nothing Then
                    sys.DanhSachCoCot = SYS_LIST_CC.ToList()
                End If
                HienThiDanhSach_CC(lib_cc)
            End If


        End If
        ' Khởi tạo và sử dụng Ve_form_MongBang
        Dim ve_mong_bang2 As New Ve_form_MongBang
        ve_mong_bang2.Ve_Form_MongBang(PicMB, Liv_MB, txt_Trai, txt_Phai, cob_dam_mep.Checked)
    End Sub

    ''' <summary>
    ''' The 1-based position is captured before DeleteLV runs, because the selection is gone
    ''' afterwards.
    ''' </summary>
    Private Sub btnXoa_Click(sender As Object, e As EventArgs) Handles btnXoa.Click

        Dim selectedIndex As Integer = -1

        ' Lưu chỉ số dòng được chọn trước khi xóa
        If Liv_MB.SelectedItems.Count > 0 Then
            selectedIndex = Liv_MB.SelectedIndices(0) + 1
        End If

        ' Thực hiện xóa trên ListView
        frm_MongBangS.DeleteLV(Liv_MB, txtTenCauKien.Text)
        ' With nothing selected, only the preview is redrawn and the column list is left
        ' unchanged.
        If selectedIndex > 0 Then


            Dim tenCK As String = txtTenCauKien.Text
            Dim tenCot As String = tenCK & "_CC" & selectedIndex.ToString()

            ' Tìm và xóa đối tượng CoCot khỏi SYS_LIST_CC
            Dim cot As CoCot = SYS_LIST_CC.FirstOrDefault(Function(x) x.Ten_CC = tenCot)

            If cot IsNot Nothing Then
                SYS_LIST_CC.Remove(cot)
            End If


            Dim i As Integer = 1
            ' Remaining columns of this component are renumbered 1..n. Sorting by name length
            ' first keeps "_CC10" after "_CC9", which a plain string sort would not. For example,
            ' deleting CC2 from CC1..CC3 renames CC3 to CC2, so names stay aligned with row
            ' positions.
            For Each cot In SYS_LIST_CC.Where(Function(c) c.Ten_MB = tenCK).OrderBy(Function(c) Len(c.Ten_CC)).ThenBy(Function(c) c.Ten_CC).ToList()
                cot.Ten_CC = tenCK & "_CC" & i.ToString()
                i += 1
            Next
            ' The component receives a fresh copy of the renumbered list, as Add and Edit do.
            Dim sys As TrucHelper.MongBangNew = SYS_LIST_MB.FirstOrDefault(Function(x) x.TenCK = tenCK)
            If sys IsNot Nothing Then
                sys.DanhSachCoCot = SYS_LIST_CC.ToList()
            End If

            ' Cập nhật ListView cột nếu cần thiết
            HienThiDanhSach_CC(lib_cc)

        End If
        ' Cập nhật hình vẽ mặt bằng
        Dim ve_mong_bang As New Ve_form_MongBang
        ve_mong_bang.Ve_Form_MongBang(PicMB, Liv_MB, txt_Trai, txt_Phai, cob_dam_mep.Checked)
    End Sub

End Class

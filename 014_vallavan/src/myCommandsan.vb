' Defines AutoCAD commands for slab reinforcement work: showing a palette, numbering bars and
' building a bar schedule, aligning bar marks, editing one bar, drawing slab sections, and placing
' a total-length label for distribution bars. Each command loads settings into the shared module
' state of mdlVeSan and prompts the user. It then passes the points or selection sets to module
' routines that do the drawing. The prompt helpers are followed by a check of SYS_GET_OUT_SAN;
' when it is set, the command jumps to the DONG_LENH label, which only prints the closing message.
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.ApplicationServices.Core
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Colors
Imports Autodesk.AutoCAD.Windows
Imports sxcad.mdlVeSan

Public Class myCommandsan
    ''' <summary>
    ''' Created on the first VTS11 call and kept for the session, so later calls only make the
    ''' existing palette visible instead of adding another.
    ''' </summary>
    Friend Shared ps As PaletteSet = Nothing

    <CommandMethod("VTS11")> _
    Public Sub VTS_Ve_Thep_San()
        ' Work log and configuration are loaded before the palette is shown, so the palette can
        ' read current values from the module state.
        Work_Log_Load()
        CONFIG_Load()
        If ps Is Nothing Then
            ps = New PaletteSet("CSD")
            ps.Add("CSD", myPalette)
        End If
        ps.Visible = True
        Dim ed As Editor
        ed = Application.DocumentManager.MdiActiveDocument.Editor
        ed.WriteMessage(Chr(10) & "Thanks for using altarix.example")
    End Sub
    <CommandMethod("TKS1_SXCAD")> _
    Public Sub VTS_Danh_So_Thep_San()

        Dim ed As Editor
        'khhoi tao cac tham so ban dau
        SYS_GET_OUT_SAN = False
        ' This exit tests SYS_GET_OUT_LT, not SYS_GET_OUT_SAN, and returns directly, so no closing
        ' message is printed.
        Khoi_Tao_Moi_Truong_Do_Hoa_LT()
        'yeu cau chon cac doi tuong
        If SYS_GET_OUT_LT Then Exit Sub
        ed = Application.DocumentManager.MdiActiveDocument.Editor
        Dim P1 As Point3d, P2 As Point3d
        ' Fills P1 and P2 by reference with the window corners; SelectWindow then takes every
        ' object inside it, with no type or layer filter.
        Get_Window_SAN(P1, P2)
        If SYS_GET_OUT_SAN Then GoTo DONG_LENH
        Dim pr As PromptSelectionResult = ed.SelectWindow(P1, P2)

        Dim ss As SelectionSet = pr.Value

        ' A cancelled window selection yields a Nothing value, so the Nothing test must come
        ' before Count.
        If ss Is Nothing OrElse ss.Count = 0 Then
            ' No object selected
            Application.ShowAlertDialog("Không có đối tượng nào được chọn!")
            GoTo DONG_LENH
        End If
        ' A VB upper bound of ss.Count gives ss.Count + 1 slots (5 selected objects give indices 0
        ' to 5), sized before Return_Bar_List fills the list.
        ReDim Data_Bar_List(ss.Count)
        '1. lay thong so thanh thep
        Return_Bar_List(ss)

        '2. Lay thong so vi tri der bang thong ke
        Return_Thong_Ke_List()

        Dim Diem_Dat_TK As Point3d

        Diem_Dat_TK = Get_Point_SAN(Chr(10) & "Chọn điểm đặt bảng thống kê thép")
        If SYS_GET_OUT_SAN Then GoTo DONG_LENH


        '3 .Ve bang thong ke thep san
        Draw_Thong_Ke_SAN(Diem_Dat_TK)

        '4. danh so all
        Danh_So_Thep_Ex(ss)

DONG_LENH:
        ed.WriteMessage(Chr(10) & "Thanks for using altarix.example")
    End Sub
    <CommandMethod("CLT_SXCAD")> _
   Public Sub VTS_Can_Le_So_THep()

        Dim ed As Editor
        ed = Application.DocumentManager.MdiActiveDocument.Editor
        ' ===== Yens cau chon thanh thep va scotj
        Dim tvs(7) As TypedValue
        ' The two OR groups are combined with an implicit AND: a TEXT on LA.TEXT.MC passes, but a
        ' LINE on LA.TEXT or a CIRCLE on another layer does not.
        tvs.SetValue(New TypedValue(DxfCode.Operator, "<OR"), 0)
        tvs.SetValue(New TypedValue(DxfCode.Start, "CIRCLE"), 1)
        tvs.SetValue(New TypedValue(DxfCode.Start, "TEXT"), 2)
        tvs.SetValue(New TypedValue(DxfCode.Operator, "OR>"), 3)

        tvs.SetValue(New TypedValue(DxfCode.Operator, "<OR"), 4)

        tvs.SetValue(New TypedValue(DxfCode.LayerName, "LA.TEXT"), 5)
        tvs.SetValue(New TypedValue(DxfCode.LayerName, "LA.TEXT.MC"), 6)
        tvs.SetValue(New TypedValue(DxfCode.Operator, "OR>"), 7)

        Dim acFilter As New SelectionFilter(tvs)

        Dim pr As PromptSelectionResult = ed.GetSelection(acFilter)

        ' A cancelled or empty selection goes straight to the closing message.
        If pr.Status <> PromptStatus.OK Then
            GoTo DONG_LENH
        End If
        Dim ss As SelectionSet = pr.Value

        Dim Diem_Goc As Point3d

        Diem_Goc = Get_Point_SAN("Chọn điểm gióng: ")
        If SYS_GET_OUT_SAN Then GoTo DONG_LENH

        ' The selected circles and texts are aligned relative to the picked point Diem_Goc.
        Can_Le_So_Thep_Ex(ss, Diem_Goc)

DONG_LENH:
        ed.WriteMessage(Chr(10) & "Thanks for using altarix.example")
    End Sub
    <CommandMethod("STS_SXCAD")>
    Public Sub VTS_Hieu_Chinh_Thep_San()

        CONFIG_Load()
        Dim aId_THep_SAN As Object
        Dim SYS_sanbar_Fi As Integer
        Dim SYS_sanbar_A As Integer
        Dim Sys_sanbar_soluongthanh As Integer
        Dim Sys_sanbar_mark As Integer

        Dim Sys_sanbar_can_le_dau As Double

        Dim Sys_sanbar_can_le_cuoi As Double

        Dim Sys_sanbar_can_le_kim_chi_dau As Double


        Dim Gop_Diem_Dau As Point2d
        Dim Gop_Diem_Cuoi As Point2d

        Dim ed As Editor
        ed = Application.DocumentManager.MdiActiveDocument.Editor
        ' ===== Yens cau chon thanh thep va scotj
        Dim tvs(4) As TypedValue
        ' Accepts only LWPOLYLINE entities on layer LA.TC; both OR entries name the same layer.
        tvs.SetValue(New TypedValue(DxfCode.Start, "LWPOLYLINE"), 0)

        tvs.SetValue(New TypedValue(DxfCode.Operator, "<OR"), 1)

        tvs.SetValue(New TypedValue(DxfCode.LayerName, "LA.TC"), 2)

        tvs.SetValue(New TypedValue(DxfCode.LayerName, "LA.TC"), 3)
        tvs.SetValue(New TypedValue(DxfCode.Operator, "OR>"), 4)

        Dim acFilter As New SelectionFilter(tvs)

        Dim pr As PromptSelectionResult = ed.GetSelection(acFilter)

        If pr.Status <> PromptStatus.OK Then
            GoTo DONG_LENH
        End If
        Dim ss As SelectionSet = pr.Value

        ' Only the first selected object is edited; any other selected polylines are ignored. A
        ' status of OK guarantees at least one item.
        aId_THep_SAN = ss.Item(0)

        ' Chi dua vao cac thong so cua thanh thep
        Return_Thong_Tin_Thanh_Thep(aId_THep_SAN, SYS_sanbar_Fi, SYS_sanbar_A, Sys_sanbar_soluongthanh, Sys_sanbar_mark, Sys_sanbar_can_le_dau, Sys_sanbar_can_le_cuoi, Sys_sanbar_can_le_kim_chi_dau, Gop_Diem_Dau, Gop_Diem_Cuoi)
        Get_Draw_Scale_SAN()
        ' The bar's 2D end points, returned by reference above, are lifted to Z = 0 for
        ' Hieu_Chinh_Thanh_Thep.
        Dim Diem_Goc_THep As New Point3d(Gop_Diem_Dau.X, Gop_Diem_Dau.Y, 0)
        Dim Diem_Cuoi_THep As New Point3d(Gop_Diem_Cuoi.X, Gop_Diem_Cuoi.Y, 0)
        ' The spacing and quantity results are preset with the bar's current values, so a value
        ' the form does not overwrite keeps the current setting when read back below. The diameter
        ' result SYS_DIALOG_RESULT_INTEGER_1 has no preset.
        SYS_DIALOG_RESULT_INTEGER_2 = SYS_sanbar_A
        SYS_DIALOG_RESULT_INTEGER_3 = Sys_sanbar_soluongthanh
        With New frmBarModify()
            Dim i As Integer
            ' Walks the combo items by index (i - 1) and selects the one equal to the current
            ' diameter. If none matches, the default selection stays; if several match, the last
            ' one wins.
            For i = 1 To .cboBar_Fi.Items.Count
                If .cboBar_Fi.Items(i - 1) = SYS_sanbar_Fi Then .cboBar_Fi.SelectedIndex = i - 1
            Next
            .txtBar_A.Text = SYS_sanbar_A
            .txtQuantity.Text = Sys_sanbar_soluongthanh
            ' The draw scale field is filled only when a scale is set; zero leaves the form's
            ' default.
            If SYS_Draw_Scale_SAN_SAN <> 0 Then .txtDrawScale.Text = SYS_Draw_Scale_SAN_SAN
            .ShowDialog()
            ' Cancel leaves the bar unchanged.
            If .DialogResult = System.Windows.Forms.DialogResult.Cancel Then GoTo DONG_LENH
        End With
        SYS_sanbar_Fi = SYS_DIALOG_RESULT_INTEGER_1
        SYS_sanbar_A = SYS_DIALOG_RESULT_INTEGER_2
        Sys_sanbar_soluongthanh = SYS_DIALOG_RESULT_INTEGER_3

        Hieu_Chinh_Thanh_Thep(aId_THep_SAN, SYS_sanbar_Fi, SYS_sanbar_A, Sys_sanbar_soluongthanh, Sys_sanbar_mark, Sys_sanbar_can_le_dau, Sys_sanbar_can_le_cuoi, Sys_sanbar_can_le_kim_chi_dau, Diem_Goc_THep, Diem_Cuoi_THep)

DONG_LENH:
        ed.WriteMessage(Chr(10) & "Thanks for using altarix.example")
    End Sub
    <CommandMethod("CDS_SXCAD")> _
    Public Sub RCS_Config()

        CONFIG_Load()
        ' The form is filled from the configuration just loaded; this command does not read any
        ' values back after the dialog closes.
        Dim frm As New frmConfig
        With frm
            .txtTextHeight.Text = SYS_Text_Height
            .txtASymbol.Text = SYS_A_Symbol
            .txtChieuDaiNoi.Text = SYS_SLAB_Chieu_dai_noi_chong
            .txtAo.Text = SYS_SLAB_Ao
            .txtKhoang_Cach_Thep_Cau_Tao.Text = SYS_Config_SAN.E_Khoang_cach_thep_cau_tao
            .ShowDialog()

        End With

    End Sub
    <CommandMethod("MCS_SXCAD")> _
   Public Sub Ve_Mat_Cat_San()
        SYS_SECTION_DIR = 2
        Config_Load_Layer_list()
        CONFIG_Load()
        ' A fresh section project is created first, so the dialog has a valid project even when
        ' csd5.arx is missing or fails to open.
        Project_Section_New()
        Dim bstatus As Boolean
        If System.IO.File.Exists(Return_App_Path_SAN() & "csd5.arx") Then
            Project_Open_Ex_SAN(Return_App_Path_SAN() & "csd5.arx", bstatus)
            If bstatus = False Then
                Project_Section_New()
            Else
                ' SYS_Load_File_Status_SAN stays True only while the lists and fields are refilled
                ' from the loaded project, and is cleared before the model is drawn.
                SYS_Load_File_Status_SAN = True
                frmDrawSection1.Relist_Axis()
                frmDrawSection1.Relist_Border()
                frmDrawSection1.Relist_Span()
                frmDrawSection1.Relist_Bar_Bottom()
                frmDrawSection1.Relist_Bar_Top()
                ' The loaded work log chooses the direction: X sets SYS_SECTION_DIR to 1, anything
                ' else to 2, matching the default set at the start.
                If SYS_Section_Work_Log.A_PhuongX Then
                    frmDrawSection1.radDIR_X.Checked = True
                    SYS_SECTION_DIR = 1
                Else
                    frmDrawSection1.radDIR_Y.Checked = True
                    SYS_SECTION_DIR = 2
                End If
                frmDrawSection1.txtGEO_Chieu_Day_San_Mac_Dinh.Text = SYS_Section_Work_Log.B_Slab_Thick
                frmDrawSection1.txtGEO_Cao_Do_San.Text = SYS_Section_Work_Log.C_Cao_Do_San
                frmDrawSection1.tabMain.SelectedIndex = 0
                SYS_Load_File_Status_SAN = False
                SYS_FORM_SECTION_PAR_TAB = 1
                GRAPHIC_Draw_Model_SAN()

            End If
        End If
        ' The flag is reset before the modal dialog so a cancel from an earlier prompt does not
        ' carry over.
        SYS_GET_OUT_SAN = False
        With frmDrawSection1
            .ShowDialog()
        End With


    End Sub
    <CommandMethod("CT2_SXCAD")>
    Public Sub Ve_Thep_Gia_Thep_Mu2()
        Work_Log_Load()
        CONFIG_Load()

        SYS_GET_OUT_SAN = False
        Dim DIEM_THO_DAU As Point3d = Get_Point_SAN(Chr(10) & "Điểm đầu của thanh thép: ")
        If SYS_GET_OUT_SAN Then GoTo DONG_LENH

        Dim DIEM_THO_CK As Point3d = Get_Point_SAN(Chr(10) & "Điểm cuối của thanh thép: ")
        If SYS_GET_OUT_SAN Then GoTo DONG_LENH

        Dim DIEM_RAI_DAU As Point3d = Get_Point_SAN(Chr(10) & "Điểm đầu của khoảng rải: ")
        If SYS_GET_OUT_SAN Then GoTo DONG_LENH

        Dim DIEM_RAI_CK As Point3d = Get_Point_SAN(Chr(10) & "Điểm cuối của khoảng rải: ")
        If SYS_GET_OUT_SAN Then GoTo DONG_LENH


        ' Bounding box of all four picked points; its centre is where the label is placed.
        Dim GOC_TRAI As Decimal = Math.Min(DIEM_THO_DAU.X, Math.Min(DIEM_THO_CK.X, Math.Min(DIEM_RAI_DAU.X, DIEM_RAI_CK.X)))
        Dim GOC_PHAI As Decimal = Math.Max(DIEM_THO_DAU.X, Math.Max(DIEM_THO_CK.X, Math.Max(DIEM_RAI_DAU.X, DIEM_RAI_CK.X)))
        Dim GOC_DUOI As Decimal = Math.Min(DIEM_THO_DAU.Y, Math.Min(DIEM_THO_CK.Y, Math.Min(DIEM_RAI_DAU.Y, DIEM_RAI_CK.Y)))
        Dim GOC_TREN As Decimal = Math.Max(DIEM_THO_DAU.Y, Math.Max(DIEM_THO_CK.Y, Math.Max(DIEM_RAI_DAU.Y, DIEM_RAI_CK.Y)))
        ' Bar length is the larger axis span between the bar end points, rounded by Round_50_SAN.
        ' The spread is taken the same way but is not rounded.
        Dim SYS_BAR_GIA_LENGTH As Decimal = Round_50_SAN(Math.Max(Math.Abs(DIEM_THO_DAU.X - DIEM_THO_CK.X), Math.Abs(DIEM_THO_DAU.Y - DIEM_THO_CK.Y)))
        Dim SYS_BAR_GIA_SPACING As Decimal = Math.Max(Math.Abs(DIEM_RAI_DAU.X - DIEM_RAI_CK.X), Math.Abs(DIEM_RAI_DAU.Y - DIEM_RAI_CK.Y))
        If SYS_BAR_GIA_LENGTH <= 0 Or SYS_BAR_GIA_SPACING <= 0 Then
            MsgBox("Các điểm chọn không thỏa mãn điều kiện: chiều dài thanh thép hoặc khoảng rải phải > 0", MsgBoxStyle.Information, "Thông báo !")
            GoTo DONG_LENH
        End If
        ' A missing spacing defaults to 200 and is written back into the shared configuration.
        If SYS_Config_SAN.E_Khoang_cach_thep_cau_tao = 0 Then SYS_Config_SAN.E_Khoang_cach_thep_cau_tao = 200
        ' Decimal Math.Round rounds halves to even: a spread of 1000 gives 5 bars, 1100 gives 5.5
        ' and rounds to 6, and 1300 gives 6.5 and rounds to 6.
        Dim SO_THANH As Decimal = Math.Round(SYS_BAR_GIA_SPACING / SYS_Config_SAN.E_Khoang_cach_thep_cau_tao)
        ' A spread shorter than half a spacing, such as 90 / 200 = 0.45, rounds to 0 and is raised
        ' to one bar.
        If SO_THANH = 0 Then SO_THANH = 1

        ' Total length is the bar count times the bar length; for example, 5 bars of 3000 give
        ' 15000.
        Dim SO_CAN_LE_THANH_THEP As Decimal = SO_THANH * SYS_BAR_GIA_LENGTH

        ' Text height is the configured height times the drawing scale, with 125 used when either
        ' factor is zero.
        Dim SYS_BAR_GIA_TEXTHEIGHT As Decimal = CDec(SYS_Config_SAN.A_TextHeight * SYS_Work_Log.A_Draw_Scale_SAN)
        If SYS_BAR_GIA_TEXTHEIGHT = 0 Then SYS_BAR_GIA_TEXTHEIGHT = 125
        ' The centre is computed as a/2 + b/2 for both X and Y.
        Add_Text_THEP_GIA_with_XData(GOC_TRAI / 2 + GOC_PHAI / 2, GOC_DUOI / 2 + GOC_TREN / 2, SYS_BAR_GIA_TEXTHEIGHT, SO_CAN_LE_THANH_THEP, 101)
DONG_LENH:
        ' The editor is fetched here because every exit path of this command reaches this label.
        Dim ed As Editor = Application.DocumentManager.MdiActiveDocument.Editor
        ed.WriteMessage(Chr(10) & "Thanks for using altarix.example")
    End Sub

End Class

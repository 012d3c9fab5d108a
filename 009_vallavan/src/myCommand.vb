' Registers AutoCAD commands for a beam-drawing add-in. One command starts a helper executable
' that sits beside the loaded assembly. Others draw beams, edit settings, split or mirror beams
' across axis lines, renumber sections, add break lines, and turn XData on selected lines into
' quantity formulas. The commands share state with the rest of the program through globals such as
' the SYS_* settings and the BB_* selection and axis data, so each command must fill those globals
' before it calls the molDraw_ORG, molFile and BB_ routines. SYS_GET_OUT acts as a shared cancel
' flag: the commands that test it clear it first and check it after each prompt or setup call.
Imports System.Reflection
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.ApplicationServices
Imports Microsoft.Office.Interop
Imports acApp = Autodesk.AutoCAD.ApplicationServices.Application 'alias
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.EditorInput

''' <summary>
''' Holds the command entry points. AutoCAD finds each one through its CommandMethod attribute, and
''' the user types the name given there, not the method name.
''' </summary>
Public Class myCommand
    ''' <summary>
    ''' Builds the path of cbd.exe in the folder that holds this add-in's assembly and starts it as
    ''' a separate process; the command returns without waiting for it.
    ''' </summary>
    <CommandMethod("CBD_SXCAD")> Public Sub Thiet_Ke_Dam()
        Dim _ppath As String = [Assembly].GetExecutingAssembly.Location
        Dim _fpath As String = System.IO.Path.GetDirectoryName(_ppath)
        ' GetDirectoryName normally returns a folder with no trailing separator, so one is
        ' appended before the file name. For example, D:\tools\plugin.dll gives D:\tools and then
        ' D:\tools\cbd.exe. A drive root such as D:\ already ends in a backslash, so it gets no
        ' second one.
        If Right(_fpath, 1) <> "\" Then
            _fpath = _fpath & "\"
        End If
        Dim _fname As String = _fpath & "cbd.exe"
        Process.Start(_fname)
    End Sub
    ''' <summary>
    ''' Main drawing command. It opens a project, prepares the drawing and settings, derives the
    ''' scale-dependent sizes from SYS_Draw_Scale, lets the user pick beams in frmMain1 and then
    ''' draws them.
    ''' </summary>
    <CommandMethod("VDAM_SXCAD")> Public Sub rcb_draw()
        Dim Project_Opened As Boolean
        ' The flag starts False and is read back after the call; if it is still False, the command
        ' ends before any drawing setup runs.
        Call molFile.Project_Open(Project_Opened)
        If Project_Opened = False Then
            GoTo GET_OUT
        End If
        Call molDraw_ORG.Khoi_Tao_Moi_Truong_Do_Hoa()
        ' Settings are loaded before the lines below compute from SYS_Draw_Scale. If this call
        ' moved later, those sizes would use whatever scale was already in memory.
        Call molFile.Load_Config_Info()

        ' Worked example with SYS_Draw_Scale = 50: factor 2, style "S.DIM50", sub-style
        ' "S.DIM5025", small/mid/big text 125/200/250, text foot 40, dimension feet 400 and 300,
        ' break length 300, Ao1 60 and Ao2 44. At scale 25 the factor is 1.
        SYS_Draw_Scale_factor = SYS_Draw_Scale / 25
        SYS_DIMSTYLE = "S.DIM" & SYS_Draw_Scale
        Call molDraw_ORG.Create_Dim_Style(SYS_Draw_Scale)
        ' At scale 25 no second style is created, and SYS_DIMSTYLE_SUB reuses the main name. At
        ' any other scale, "25" is appended to the name, and the name is assigned before the
        ' argument-less Create_Dim_Style_Sub is called.
        If SYS_Draw_Scale <> 25 Then
            SYS_DIMSTYLE_SUB = "S.DIM" & SYS_Draw_Scale & "25"
            Call molDraw_ORG.Create_Dim_Style_Sub()
        Else
            SYS_DIMSTYLE_SUB = SYS_DIMSTYLE
        End If


        SYS_D_TextH_SM = 2.5 * SYS_Draw_Scale
        SYS_D_TextH_BIG = 5 * SYS_Draw_Scale
        SYS_D_TextH_MID = 4 * SYS_Draw_Scale
        SYS_D_TextFoot = 0.8 * SYS_Draw_Scale
        SYS_D_DimFoot1 = 8 * SYS_Draw_Scale
        SYS_D_DimFoot2 = 6 * SYS_Draw_Scale


        SYS_DB_H1 = 4 * SYS_Draw_Scale
        SYS_DB_H2 = 6 * SYS_Draw_Scale
        SYS_DB_H3 = 6 * SYS_Draw_Scale
        SYS_DB_H4 = 4 * SYS_Draw_Scale
        SYS_DB_H5 = 4 * SYS_Draw_Scale
        SYS_DB_H6 = 6 * SYS_Draw_Scale


        SYS_Break_At_Lenght = 6 * SYS_Draw_Scale

        ' Unlike the plain multiples above, these two are also divided by 25. They equal 30 and 22
        ' at scale 25 and grow in step with SYS_Draw_Scale_factor.
        SYS_Bar_Ao1 = 30 * SYS_Draw_Scale / 25
        SYS_Bar_Ao2 = 22 * SYS_Draw_Scale / 25

        ' Relist_Plan_List fills the new form before it is shown. A Cancel result ends the
        ' command; any other result goes on to the beam check.
        Dim _frm_plan As New frmMain1
        Call molFunc.Relist_Plan_List(_frm_plan)
        If _frm_plan.ShowDialog() = System.Windows.Forms.DialogResult.Cancel Then
            GoTo GET_OUT
        End If
        ' ID_Array is read only after the dialog has closed. When it has no entries, the user gets
        ' a message and Draw_Beam is not called.
        If ID_Array.Count = 0 Then
            MsgBox("Chưa Chọn dầm", MsgBoxStyle.Information, "Thông báo!")
        Else
            Call molDraw.Draw_Beam()
        End If
' VB labels are case-insensitive, so this label is the target of the GoTo GET_OUT statements
' above. Each exit path of this command, cancels included, ends here with the closing message.
Get_out:
        Dim _ee As Editor = acApp.DocumentManager.MdiActiveDocument.Editor
        _ee.WriteMessage(vbLf & "sxCAD - Thanks for using!")
    End Sub

#Region "CONFIG"
    ''' <summary>
    ''' Loads the saved settings, copies them into the frmConfig_san controls and shows the form
    ''' modally. Nothing is read back here, so storing any edits is up to the form.
    ''' </summary>
    <CommandMethod("rcbconfig")> Public Sub rcb_config()
        Call molFile.Load_Config_Info()
        Dim _SysConfig As New frmConfig_san
        ' The flag is True only while the controls are being filled, and is reset just before
        ' ShowDialog. Code that reads it during the fill sees True; during user interaction it
        ' sees False.
        SYS_Load_File_Status = True
        With _SysConfig
            .txtLov_top.Text = SYS_Bar_Lov_Top
            .txtLov_Bottom.Text = SYS_Bar_Lov_Bottom
            .txtLoc_top.Text = SYS_Bar_Loc_Top
            .txtLoc_bottom.Text = SYS_Bar_Loc_Bottom
            .txtLod_top.Text = SYS_Bar_Lod_Top
            .txtLod_bottom.Text = SYS_Bar_Lod_Bottom
            .txtLo_Add.Text = SYS_Bar_Lo_Add

            ' Only a stored value of exactly 1 ticks the box; 0 or any other number leaves it
            ' clear.
            If SYS_CACH_TINH_NEO = 1 Then
                .chkCachTinhNeo.Checked = True
            Else
                .chkCachTinhNeo.Checked = False
            End If
            .txtTypical_Conke_Fi.Text = SYS_CONKE_Fi
            .txtTypical_Conke_A.Text = SYS_CONKE_A1

            .txtTypical_Bar_Top_Fi.Text = SYS_Bar_Typical_Top_Fi
            .txtTypical_Bar_Top_Len.Text = SYS_Bar_Typical_Top_Len

            .txtTypical_Bar_Mid_Fi.Text = SYS_Bar_Typical_Mid_Fi
            .txtTypical_Bar_Mid_A.Text = SYS_Bar_Typical_Mid_A
            .txtTypical_Bar_Mid_Len.Text = SYS_Bar_Typical_Mid_Len

            .txtTypical_Bar_Mid_Stirrup_Fi.Text = SYS_Bar_Typical_Mid_Stirrup_Fi
            .txtTypical_Bar_Mid_Stirrup_A.Text = SYS_Bar_Typical_Mid_Stirrup_A

            .txtTypical_STI_Sub_Fi.Text = SYS_STIRRUP_SUB_Fi
            .txtTypical_STI_Sub_A.Text = SYS_STIRRUP_SUB_A

            .txtTypical_Bar_Bottom_Div.Text = SYS_Bar_Div_Bottom
            .txtTypical_Bar_Div_Top_1.Text = SYS_Bar_Div_Top_1
            .txtTypical_Bar_Div_Top_2.Text = SYS_Bar_Div_Top_2
            .txtTypical_Bar_Div_Top_3.Text = SYS_Bar_Div_Top_3

            .txtTypical_HoopL.Text = SYS_Hoop_Lenght_Min

            .txtTK_Chieu_dai_noi_chong.Text = SYS_TK_Chieu_dai_noi_chong
            .chkTK_Tru_BT_San.Checked = SYS_TK_Tru_BT_San

            .txtMISC_Draw_Scale.Text = SYS_Draw_Scale
            .txtMISC_ASymbol.Text = SYS_MISC_ASymbol
            SYS_Load_File_Status = False
            .ShowDialog()
        End With
    End Sub
#End Region
#Region "CHIA TACH DAM"

    ''' <summary>
    ''' Splits beams at chosen axis lines. The user drags a window, its contents become BB_acSSet,
    ''' the axis lines inside are collected, and frmBreak_Beam lists the inner axes to choose from.
    ''' </summary>
    <CommandMethod("CHIADAM_SXCAD")> Public Sub Break_Beam()
        Dim ed As Editor = acApp.DocumentManager.MdiActiveDocument.Editor
        ' Cleared first because SYS_GET_OUT is shared; a True left over from an earlier cancelled
        ' command would otherwise end this one right after Get_Window.
        SYS_GET_OUT = False
        Dim pPtRes As PromptSelectionResult
        Dim P1 As Point3d, P2 As Point3d

        Call molDraw_ORG.Get_Window(P1, P2)
        If SYS_GET_OUT = True Then
            GoTo GET_OUT
        End If

        ' The corners from Get_Window drive a window selection made in code, so the user is not
        ' asked to pick again. Any status other than OK, including an empty or cancelled
        ' selection, ends the command.
        pPtRes = ed.SelectWindow(P1, P2)
        If pPtRes.Status <> PromptStatus.OK Then
            GoTo GET_OUT
        End If

        BB_acSSet = pPtRes.Value
        If BB_acSSet.Count = 0 Then
            acApp.ShowAlertDialog("Không có dầm nào được chọn!")
            GoTo GET_OUT
        End If

        ' BB_Get_Axis_Line_List works from the shared selection and sets BB_Axis_Line_Num and
        ' BB_Axis_Line_List. Zero axes and one or two axes show different messages, and both end
        ' the command.
        Call BB_Get_Axis_Line_List(BB_acSSet)
        If BB_Axis_Line_Num = 0 Then
            MsgBox("Không tìm thấy trục định vị!" & vbLf & "Kết thúc lệnh!", MsgBoxStyle.Critical, "Thông báo!")
            GoTo GET_OUT
        End If
        If BB_Axis_Line_Num < 3 Then
            MsgBox("Số trục định vị phải > 2!" & vbLf & "Kết thúc lệnh!", MsgBoxStyle.Critical, "Thông báo!")
            GoTo GET_OUT
        End If
        ' The first window corner is stored as the shared base point before the dialog opens.
        BB_BasePoint = P1
        Dim _frm_Break_Beam As New frmBreak_Beam

        _frm_Break_Beam.lstAxisList.Items.Clear()
        ' Only inner axes are listed. With 5 axes the list shows axes 2, 3 and 4, and the first
        ' and last are left out. List position k therefore stands for axis k + 2, and code that
        ' maps a choice back must allow for that offset. With exactly 3 axes, only axis 2 appears.
        For _ii = 2 To BB_Axis_Line_Num - 1
            _frm_Break_Beam.lstAxisList.Items.Add("Trục: " & _ii & "   (" & UCase(BB_Axis_Line_List(_ii).D_Label) & ")")
        Next
        ' Shown modally. No splitting is done in this method; once the dialog closes, it only
        ' prints the closing message.
        _frm_Break_Beam.ShowDialog()
GET_OUT:
        ed.WriteMessage(vbLf & "sxCAD - Thanks for using!")
    End Sub
#End Region
#Region "CHIA TACH DAM VA ĐỐI XỨNG"

    ''' <summary>
    ''' Copies the windowed objects and then splits and mirrors the copy. It runs the same selection
    ''' and axis checks as CHIADAM_SXCAD, copies the objects from a reference point on the first
    ''' axis to a point the user picks, and passes the copies to BB_Break_Mirror.
    ''' </summary>
    <CommandMethod("BreakBeamMirror_1")> Public Sub Break_Neam_Mirror()
        Dim ed As Editor = acApp.DocumentManager.MdiActiveDocument.Editor
        SYS_GET_OUT = False
        Dim pPtRes As PromptSelectionResult
        Dim P1 As Point3d, P2 As Point3d

        Call molDraw_ORG.Get_Window(P1, P2)
        If SYS_GET_OUT = True Then
            GoTo GET_OUT
        End If
        pPtRes = ed.SelectWindow(P1, P2)
        If pPtRes.Status <> PromptStatus.OK Then
            GoTo GET_OUT
        End If

        BB_acSSet = pPtRes.Value
        If BB_acSSet.Count = 0 Then
            acApp.ShowAlertDialog("Không có đối tượng nào được chọn!")
            GoTo GET_OUT
        End If

        Call BB_Get_Axis_Line_List(BB_acSSet)
        If BB_Axis_Line_Num = 0 Then
            MsgBox("Không tìm thấy đối tượng trục định vị!" & vbLf & "Chương trình sẽ dừng lại!", MsgBoxStyle.Critical, "Thông báo!")
            GoTo GET_OUT
        End If
        If BB_Axis_Line_Num < 3 Then
            MsgBox("Số trục định vị phải > 2!" & vbLf & "Chương trình sẽ dừng lại!", MsgBoxStyle.Critical, "Thông báo!")
            GoTo GET_OUT
        End If

        ' The list is indexed from 1 here. Axis 1's A_X and C_Ymax, at Z 0, form the reference
        ' point that is passed with the picked point to BB_Copy_Objects.
        Dim Pmr As New Point3d(BB_Axis_Line_List(1).A_X, BB_Axis_Line_List(1).C_Ymax, 0)
        ' The next line tests SYS_GET_OUT before the picked point is used, so a cancelled pick
        ' skips the copy.
        Dim Pic As Point3d = Get_Point("Chọn điểm chèn: ")
        If SYS_GET_OUT Then GoTo GET_OUT
        ' The empty list is handed to BB_Copy_Objects and then, in whatever state that call leaves
        ' it, to BB_Break_Mirror. BB_acSSet is not passed to the mirror step.
        Dim DAM_Copied As New ArrayList
        Call BB_Copy_Objects(BB_acSSet, DAM_Copied, Pmr, Pic)

        Call BB_Break_Mirror(DAM_Copied)
GET_OUT:
        ed.WriteMessage(vbLf & "sxCAD - Thanks for using!")
    End Sub
#End Region
#Region "ĐỔI TÊN MẶT CẮT"

    ''' <summary>
    ''' Renumbers section labels. The user windows the objects and enters a starting integer, and
    ''' BB_Change_Section_Name receives both. Unlike the split commands, this one keeps its
    ''' selection in a local variable instead of BB_acSSet.
    ''' </summary>
    <CommandMethod("doitenmatcat_1")> Public Sub Doi_Ten_Mat_Cat()
        Dim ed As Editor = acApp.DocumentManager.MdiActiveDocument.Editor
        Dim pPtRes As PromptSelectionResult
        Dim P1 As Point3d, P2 As Point3d
        Dim acSSet As SelectionSet

        SYS_GET_OUT = False
        Call molDraw_ORG.Get_Window(P1, P2)
        If SYS_GET_OUT = True Then
            GoTo GET_OUT
        End If

        Dim _Start_Text As Integer
        pPtRes = ed.SelectWindow(P1, P2)
        If pPtRes.Status = PromptStatus.OK Then
            acSSet = pPtRes.Value
            If acSSet.Count = 0 Then
                acApp.ShowAlertDialog("Không có đối tượng nào được chọn!")
                GoTo GET_OUT
            End If
        Else
            GoTo GET_OUT
        End If
        ' Followed by a SYS_GET_OUT test, so a cancelled entry skips the renaming.
        _Start_Text = Get_Integer("Nhập tên mặt cắt bắt đầu: ")
        If SYS_GET_OUT Then GoTo GET_OUT


        Call BB_Change_Section_Name(acSSet, _Start_Text)

GET_OUT:
        ed.WriteMessage(vbLf & "sxCAD - Thanks for using!")
    End Sub
#End Region

    ''' <summary>
    ''' Adds a horizontal break line. Only the X of each picked point and the Y of the first point
    ''' are passed, so the second point's Y is ignored. For example, picks (100, 50) and (400, 80)
    ''' give a line from X 100 to X 400 at Y 50. These break-line commands leave with Exit Sub and
    ''' print no closing message.
    ''' </summary>
    <CommandMethod("Break_Line_X_1")> Public Sub Break_Line_X()
        SYS_GET_OUT = False
        Dim BL_P1 As Point3d, BL_P2 As Point3d

        Call molDraw_ORG.Khoi_Tao_Moi_Truong_Do_Hoa()
        ' The flag is tested after the setup call as well as after each pick, so any of the three
        ' steps can end the command before a line is added.
        If SYS_GET_OUT Then Exit Sub

        BL_P1 = Get_Point("Điểm thứ 1: ")
        If SYS_GET_OUT Then Exit Sub

        BL_P2 = Get_Point("Điểm thứ 2: ")
        If SYS_GET_OUT Then Exit Sub

        Call molDraw_ORG.Add_BreakLineX(BL_P1.X, BL_P2.X, BL_P1.Y)
    End Sub
    ''' <summary>
    ''' Vertical counterpart. X and Y come from the first point and only Y from the second, so picks
    ''' (100, 50) and (130, 400) give a line at X 100 from Y 50 to Y 400.
    ''' </summary>
    <CommandMethod("Break_Line_Y_1")> Public Sub Break_Line_Y()
        SYS_GET_OUT = False
        Dim BL_P1 As Point3d, BL_P2 As Point3d

        Call molDraw_ORG.Khoi_Tao_Moi_Truong_Do_Hoa()
        If SYS_GET_OUT Then Exit Sub

        BL_P1 = Get_Point("Điểm thứ 1: ")
        If SYS_GET_OUT Then Exit Sub

        BL_P2 = Get_Point("Điểm thứ 2: ")
        If SYS_GET_OUT Then Exit Sub

        Call molDraw_ORG.Add_BreakLineY(BL_P1.X, BL_P1.Y, BL_P2.Y)
    End Sub
    <CommandMethod("Break_Line_Y2_1")> Public Sub Break_Line_Y2()
        SYS_GET_OUT = False
        Dim BL_P1 As Point3d, BL_P2 As Point3d

        Call molDraw_ORG.Khoi_Tao_Moi_Truong_Do_Hoa()
        If SYS_GET_OUT Then Exit Sub

        BL_P1 = Get_Point("Điểm thứ 1: ")
        If SYS_GET_OUT Then Exit Sub

        BL_P2 = Get_Point("Điểm thứ 2: ")
        If SYS_GET_OUT Then Exit Sub

        Call molDraw_ORG.Add_BreakLineY(BL_P1.X, BL_P1.Y, BL_P2.Y)
        Call molDraw_ORG.Add_BreakLineY(BL_P1.X + 50, BL_P1.Y, BL_P2.Y)
    End Sub

    ''' <summary>
    ''' Only shows frmGetBeamDIM modally; any work is done inside the form.
    ''' </summary>
    <CommandMethod("getbeamdim_1")> Public Sub Get_Beam_Dimention()
        Dim _frm = New frmGetBeamDIM
        _frm.ShowDialog()
    End Sub

    ''' <summary>
    ''' Declared Shared, unlike most commands above, so AutoCAD calls it without a myCommand
    ''' instance. ShowModalDialog shows the Excel_Dam form modally, owned by the AutoCAD main
    ''' window.
    ''' </summary>
    <CommandMethod("D2E_SXCAD")> Public Shared Sub E_DAM()
        Dim _excel_kt As New Excel_Dam
        acApp.ShowModalDialog(_excel_kt)
    End Sub
    ''' <summary>
    ''' Reads a '^'-separated string stored as XData under XData_DAM on the selected Lines and
    ''' divides its length fields by 1000. From them it builds formula text and results, which go
    ''' with a picked point to EX_DT_DAM. Each matching line overwrites the same variables, so only
    ''' the last one processed reaches the output call.
    ''' </summary>
    <CommandMethod("D2A_SXCAD")> Public Shared Sub EX_rcb1()
        KhoiTao("KL_DT_1")
        Dim pDay As String = ""
        Dim eq_pday As String = ""
        Dim pDai As Decimal
        Dim eq_pdai As String = ""
        Dim pso_value As String = ""
        Dim pso As Decimal
        Dim pHo As String = ""
        ' From here on, a runtime error skips the failing statement and execution carries on with
        ' the next one. A short record or a non-numeric field therefore does not stop the command.
        On Error Resume Next
        Dim mKhoi As Decimal
        ''////////kiem tra doi tuong duoc chon
        Dim ed As Editor = acApp.DocumentManager.MdiActiveDocument.Editor
        Dim pPtRes As PromptSelectionResult
        ' Any status other than Cancel continues to the count check; an empty selection returns
        ' without any output.
        pPtRes = ed.GetSelection
        If pPtRes.Status = PromptStatus.OK Then
        ElseIf pPtRes.Status = PromptStatus.Cancel Then
            Exit Sub
        End If

        Dim acSSet As SelectionSet = pPtRes.Value
        If acSSet.Count = 0 Then
            Exit Sub
        End If
        Dim acCurDb As Database
        acCurDb = acApp.DocumentManager.MdiActiveDocument.Database
        ' Objects are opened read-only in one transaction. Nothing is modified, so nothing is
        ' committed.
        Using acTrans As Transaction = acCurDb.TransactionManager.StartTransaction()
            For Each acSSObj As SelectedObject In acSSet
                'tra ve doi tuong duoc chon
                Dim acEntity As Entity = acTrans.GetObject(acSSObj.ObjectId, OpenMode.ForRead)
                ' Compares the exact runtime type name, so only entities whose class is Line are
                ' read; polylines and all other types are skipped.
                If acEntity.GetType().Name = "Line" Then
                    Dim acline As Line = acEntity
                    Dim _obj As DBObject = acTrans.GetObject(acline.ObjectId, OpenMode.ForRead)
                    ' Lines with no XData under this application name give Nothing and are
                    ' skipped.
                    Dim rb1 As ResultBuffer = _obj.GetXDataForApplication(XData_DAM)
                    If rb1 IsNot Nothing Then
                        Dim info1 As String = ""
                        ' With Result Buffer
                        For Each tv As TypedValue In rb1
                            ' Group code 1000 is the XData string entry. If a line carries
                            ' several, the last one is kept.
                            If tv.TypeCode = 1000 Then
                                info1 = tv.Value
                            End If

                        Next
                        ' Field layout: index 0 is d1, 1 is the count n, 2 is pday1, and from
                        ' index 3 come n pairs of dayi and daii. For n = 1, fields 3 and 4 are
                        ' read as pdai1 and pdai2 instead.
                        Dim gia_tri() As String = info1.Split("^")
                        Dim d1 As Decimal = CDbl(gia_tri(0))
                        Dim so_doan_pday As Decimal = CDbl(gia_tri(1))
                        Dim pday1 As Decimal = gia_tri(2) / 1000
                        Dim pdai1 As Decimal
                        Dim pdai2 As Decimal
                        ' n = 1 has its own formulas: pDai = pdai1*pday1*pdai2, eq_pdai =
                        ' pday1*pdai1, pso_value = 2*pdai2*pdai1. Example "1.5^1^220^300^5000":
                        ' pday1 0.22, pdai1 0.3 and pdai2 5 give pDai 0.33, eq_pdai result 0.066,
                        ' pso_value 3 and pso 3.066. mKhoi is d1 rounded to 3 places, 1.5.
                        If so_doan_pday = 1 Then


                            pdai1 = gia_tri(3) / 1000
                            pdai2 = gia_tri(4) / 1000
                            ' The label text is the same fixed string in every branch.
                            pDay = "DẦM D"
                            eq_pday = pdai1 & "*" & pday1 & "*" & pdai2 & " = " & Math.Round(pdai1 * pday1 * pdai2, 3)
                            pDai = Math.Round(pdai1 * pday1 * pdai2, 3)
                            eq_pdai = pday1 & "*" & pdai1 & " = " & Math.Round(pday1 * pdai1, 3)
                            pso_value = 2 & "*" & pdai2 & "*" & pdai1 & " = " & Math.Round(2 * pdai2 * pdai1, 3)
                            ' Each part is rounded to 3 decimals before the parts are added, so
                            ' pso can differ in the last place from rounding the exact sum.
                            ' Math.Round on Decimal rounds halves to even.
                            pso = Math.Round(2 * pdai2 * pdai1, 3) + Math.Round(pday1 * pdai1, 3)
                            pHo = Math.Round(d1, 3) & " = " & Math.Round(d1, 3)
                            mKhoi = Math.Round(d1, 3)
                        ElseIf so_doan_pday = 2 Then
                            Dim day1 As Decimal = gia_tri(3) / 1000
                            Dim dai1 As Decimal = gia_tri(4) / 1000
                            Dim day2 As Decimal = gia_tri(5) / 1000
                            Dim dai2 As Decimal = gia_tri(6) / 1000

                            pDay = "DẦM D"
                            eq_pday = "(" & day1 & "*" & dai1 & "+" & day2 & "*" & dai2 & ")*" & pday1 & " = " & Math.Round((day1 * dai1 + day2 * dai2) * pday1, 3)
                            pDai = Math.Round((day1 * dai1 + day2 * dai2) * pday1, 3)
                            eq_pdai = "(" & day1 & "+" & day2 & ")*" & pday1 & " = " & Math.Round((day1 + day2) * pday1, 3)
                            pso_value = 2 & "*(" & day1 & "*" & dai1 & "+" & day2 & "*" & dai2 & ") = " & Math.Round(2 * (day1 * dai1 + day2 * dai2), 3)
                            pso = Math.Round((day1 + day2) * pday1, 3) + Math.Round(2 * (day1 * dai1 + day2 * dai2), 3)
                            pHo = Math.Round(d1, 3) & " = " & Math.Round(d1, 3)
                            mKhoi = Math.Round(d1, 3)
                        ElseIf so_doan_pday = 3 Then
                            Dim day1 As Decimal = gia_tri(3) / 1000
                            Dim dai1 As Decimal = gia_tri(4) / 1000
                            Dim day2 As Decimal = gia_tri(5) / 1000
                            Dim dai2 As Decimal = gia_tri(6) / 1000
                            Dim day3 As Decimal = gia_tri(7) / 1000
                            Dim dai3 As Decimal = gia_tri(8) / 1000
                            pDay = "DẦM D"
                            eq_pday = "(" & day1 & "*" & dai1 & "+" & day2 & "*" & dai2 & "+" & day3 & "*" & dai3 & ")*" & pday1 & " = " & Math.Round((day1 * dai1 + day2 * dai2 + day3 * dai3) * pday1, 3)
                            pDai = Math.Round((day1 * dai1 + day2 * dai2 + day3 * dai3) * pday1, 3)
                            eq_pdai = "(" & day1 & "+" & day2 & "+" & day3 & ")*" & pday1 & " = " & Math.Round((day1 + day2 + day3) * pday1, 3)
                            pso_value = 2 & "*(" & day1 & "*" & dai1 & "+" & day2 & "*" & dai2 & "+" & day3 & "*" & dai3 & ") = " & Math.Round(2 * (day1 * dai1 + day2 * dai2 + day3 * dai3), 3)
                            pso = Math.Round(2 * (day1 * dai1 + day2 * dai2 + day3 * dai3), 3) + Math.Round((day1 + day2 + day3) * pday1, 3)
                            pHo = Math.Round(d1, 3) & " = " & Math.Round(d1, 3)
                            mKhoi = Math.Round(d1, 3)
                        ElseIf so_doan_pday = 4 Then
                            Dim day1 As Decimal = gia_tri(3) / 1000
                            Dim dai1 As Decimal = gia_tri(4) / 1000
                            Dim day2 As Decimal = gia_tri(5) / 1000
                            Dim dai2 As Decimal = gia_tri(6) / 1000
                            Dim day3 As Decimal = gia_tri(7) / 1000
                            Dim dai3 As Decimal = gia_tri(8) / 1000
                            Dim day4 As Decimal = gia_tri(9) / 1000
                            Dim dai4 As Decimal = gia_tri(10) / 1000
                            pDay = "DẦM D"
                            eq_pday = "(" & day1 & "*" & dai1 & "+" & day2 & "*" & dai2 & "+" & day3 & "*" & dai3 & "+" & day4 & "*" & dai4 & ")*" & pday1 & " = " & Math.Round((day1 * dai1 + day2 * dai2 + day3 * dai3 + day4 * dai4) * pday1, 3)
                            pDai = Math.Round((day1 * dai1 + day2 * dai2 + day3 * dai3 + day4 * dai4) * pday1, 3)
                            eq_pdai = "(" & day1 & "+" & day2 & "+" & day3 & "+" & day4 & ")*" & pday1 & " = " & Math.Round((day1 + day2 + day3 + day4) * pday1, 3)
                            pso_value = 2 & "*(" & day1 & "*" & dai1 & "+" & day2 & "*" & dai2 & "+" & day3 & "*" & dai3 & "+" & day4 & "*" & dai4 & ") = " & Math.Round(2 * (day1 * dai1 + day2 * dai2 + day3 * dai3 + day4 * dai4), 3)
                            pso = Math.Round(2 * (day1 * dai1 + day2 * dai2 + day3 * dai3 + day4 * dai4), 3) + Math.Round((day1 + day2 + day3 + day4) * pday1, 3)
                            pHo = Math.Round(d1, 3) & " = " & Math.Round(d1, 3)
                            mKhoi = Math.Round(d1, 3)
                        ElseIf so_doan_pday = 5 Then
                            Dim day1 As Decimal = gia_tri(3) / 1000
                            Dim dai1 As Decimal = gia_tri(4) / 1000
                            Dim day2 As Decimal = gia_tri(5) / 1000
                            Dim dai2 As Decimal = gia_tri(6) / 1000
                            Dim day3 As Decimal = gia_tri(7) / 1000
                            Dim dai3 As Decimal = gia_tri(8) / 1000
                            Dim day4 As Decimal = gia_tri(9) / 1000
                            Dim dai4 As Decimal = gia_tri(10) / 1000
                            Dim day5 As Decimal = gia_tri(11) / 1000
                            Dim dai5 As Decimal = gia_tri(12) / 1000
                            pDay = "DẦM D"
                            eq_pday = "(" & day1 & "*" & dai1 & "+" & day2 & "*" & dai2 & "+" & day3 & "*" & dai3 & "+" & day4 & "*" & dai4 & "+" & day5 & "*" & dai5 & ")*" & pday1 & " = " & Math.Round((day1 * dai1 + day2 * dai2 + day3 * dai3 + day4 * dai4 + day5 * dai5) * pday1, 3)
                            pDai = Math.Round((day1 * dai1 + day2 * dai2 + day3 * dai3 + day4 * dai4 + day5 * dai5) * pday1, 3)
                            eq_pdai = "(" & day1 & "+" & day2 & "+" & day3 & "+" & day4 & "+" & day5 & ")*" & pday1 & " = " & Math.Round((day1 + day2 + day3 + day4 + day5) * pday1, 3)
                            pso_value = 2 & "*(" & day1 & "*" & dai1 & "+" & day2 & "*" & dai2 & "+" & day3 & "*" & dai3 & "+" & day4 & "*" & dai4 & "+" & day5 & "*" & dai5 & ") = " & Math.Round(2 * (day1 * dai1 + day2 * dai2 + day3 * dai3 + day4 * dai4 + day5 * dai5), 3)
                            pso = Math.Round(2 * (day1 * dai1 + day2 * dai2 + day3 * dai3 + day4 * dai4 + day5 * dai5), 3) + Math.Round((day1 + day2 + day3 + day4 + day5) * pday1, 3)
                            pHo = Math.Round(d1, 3) & " = " & Math.Round(d1, 3)
                            mKhoi = Math.Round(d1, 3)
                        ElseIf so_doan_pday = 6 Then
                            Dim day1 As Decimal = gia_tri(3) / 1000
                            Dim dai1 As Decimal = gia_tri(4) / 1000
                            Dim day2 As Decimal = gia_tri(5) / 1000
                            Dim dai2 As Decimal = gia_tri(6) / 1000
                            Dim day3 As Decimal = gia_tri(7) / 1000
                            Dim dai3 As Decimal = gia_tri(8) / 1000
                            Dim day4 As Decimal = gia_tri(9) / 1000
                            Dim dai4 As Decimal = gia_tri(10) / 1000
                            Dim day5 As Decimal = gia_tri(11) / 1000
                            Dim dai5 As Decimal = gia_tri(12) / 1000
                            Dim day6 As Decimal = gia_tri(13) / 1000
                            Dim dai6 As Decimal = gia_tri(14) / 1000
                            pDay = "DẦM D"
                            eq_pday = "(" & day1 & "*" & dai1 & "+" & day2 & "*" & dai2 & "+" & day3 & "*" & dai3 & "+" & day4 & "*" & dai4 & "+" & day5 & "*" & dai5 & "+" & day6 & "*" & dai6 & ")*" & pday1 & " = " & Math.Round((day1 * dai1 + day2 * dai2 + day3 * dai3 + day4 * dai4 + day5 * dai5 + day6 * dai6) * pday1, 3)
                            pDai = Math.Round((day1 * dai1 + day2 * dai2 + day3 * dai3 + day4 * dai4 + day5 * dai5 + day6 * dai6) * pday1, 3)
                            eq_pdai = "(" & day1 & "+" & day2 & "+" & day3 & "+" & day4 & "+" & day5 & "+" & day6 & ")*" & pday1 & " = " & Math.Round((day1 + day2 + day3 + day4 + day5 + day6) * pday1, 3)
                            pso_value = 2 & "*(" & day1 & "*" & dai1 & "+" & day2 & "*" & dai2 & "+" & day3 & "*" & dai3 & "+" & day4 & "*" & dai4 & "+" & day5 & "*" & dai5 & "+" & day6 & "*" & dai6 & ") = " & Math.Round(2 * (day1 * dai1 + day2 * dai2 + day3 * dai3 + day4 * dai4 + day5 * dai5 + day6 * dai6), 3)
                            pso = Math.Round(2 * (day1 * dai1 + day2 * dai2 + day3 * dai3 + day4 * dai4 + day5 * dai5 + day6 * dai6), 3) + Math.Round((day1 + day2 + day3 + day4 + day5 + day6) * pday1, 3)
                            pHo = Math.Round(d1, 3) & " = " & Math.Round(d1, 3)
                            mKhoi = Math.Round(d1, 3)
                        ElseIf so_doan_pday = 7 Then
                            Dim day1 As Decimal = gia_tri(3) / 1000
                            Dim dai1 As Decimal = gia_tri(4) / 1000
                            Dim day2 As Decimal = gia_tri(5) / 1000
                            Dim dai2 As Decimal = gia_tri(6) / 1000
                            Dim day3 As Decimal = gia_tri(7) / 1000
                            Dim dai3 As Decimal = gia_tri(8) / 1000
                            Dim day4 As Decimal = gia_tri(9) / 1000
                            Dim dai4 As Decimal = gia_tri(10) / 1000
                            Dim day5 As Decimal = gia_tri(11) / 1000
                            Dim dai5 As Decimal = gia_tri(12) / 1000
                            Dim day6 As Decimal = gia_tri(13) / 1000
                            Dim dai6 As Decimal = gia_tri(14) / 1000
                            Dim day7 As Decimal = gia_tri(15) / 1000
                            Dim dai7 As Decimal = gia_tri(16) / 1000
                            pDay = "DẦM D"
                            eq_pday = "(" & day1 & "*" & dai1 & "+" & day2 & "*" & dai2 & "+" & day3 & "*" & dai3 & "+" & day4 & "*" & dai4 & "+" & day5 & "*" & dai5 & "+" & day6 & "*" & dai6 & "+" & day7 & "*" & dai7 & ")*" & pday1 & " = " & Math.Round((day1 * dai1 + day2 * dai2 + day3 * dai3 + day4 * dai4 + day5 * dai5 + day6 * dai6 + day7 * dai7) * pday1, 3)
                            pDai = Math.Round((day1 * dai1 + day2 * dai2 + day3 * dai3 + day4 * dai4 + day5 * dai5 + day6 * dai6 + day7 * dai7) * pday1, 3)
                            eq_pdai = "(" & day1 & "+" & day2 & "+" & day3 & "+" & day4 & "+" & day5 & "+" & day6 & "+" & day7 & ")*" & pday1 & " = " & Math.Round((day1 + day2 + day3 + day4 + day5 + day6 + day7) * pday1, 3)
                            pso_value = 2 & "*(" & day1 & "*" & dai1 & "+" & day2 & "*" & dai2 & "+" & day3 & "*" & dai3 & "+" & day4 & "*" & dai4 & "+" & day5 & "*" & dai5 & "+" & day6 & "*" & dai6 & "+" & day7 & "*" & dai7 & ") = " & Math.Round(2 * (day1 * dai1 + day2 * dai2 + day3 * dai3 + day4 * dai4 + day5 * dai5 + day6 * dai6 + day7 * dai7), 3)
                            pso = Math.Round(2 * (day1 * dai1 + day2 * dai2 + day3 * dai3 + day4 * dai4 + day5 * dai5 + day6 * dai6 + day7 * dai7), 3) + Math.Round((day1 + day2 + day3 + day4 + day5 + day6 + day7) * pday1, 3)
                            pHo = Math.Round(d1, 3) & " = " & Math.Round(d1, 3)
                            mKhoi = Math.Round(d1, 3)
                        ElseIf so_doan_pday = 8 Then
                            Dim day1 As Decimal = gia_tri(3) / 1000
                            Dim dai1 As Decimal = gia_tri(4) / 1000
                            Dim day2 As Decimal = gia_tri(5) / 1000
                            Dim dai2 As Decimal = gia_tri(6) / 1000
                            Dim day3 As Decimal = gia_tri(7) / 1000
                            Dim dai3 As Decimal = gia_tri(8) / 1000
                            Dim day4 As Decimal = gia_tri(9) / 1000
                            Dim dai4 As Decimal = gia_tri(10) / 1000
                            Dim day5 As Decimal = gia_tri(11) / 1000
                            Dim dai5 As Decimal = gia_tri(12) / 1000
                            Dim day6 As Decimal = gia_tri(13) / 1000
                            Dim dai6 As Decimal = gia_tri(14) / 1000
                            Dim day7 As Decimal = gia_tri(15) / 1000
                            Dim dai7 As Decimal = gia_tri(16) / 1000
                            Dim day8 As Decimal = gia_tri(17) / 1000
                            Dim dai8 As Decimal = gia_tri(18) / 1000
                            pDay = "DẦM D"
                            eq_pday = "(" & day1 & "*" & dai1 & "+" & day2 & "*" & dai2 & "+" & day3 & "*" & dai3 & "+" & day4 & "*" & dai4 & "+" & day5 & "*" & dai5 & "+" & day6 & "*" & dai6 & "+" & day7 & "*" & dai7 & "+" & day8 & "*" & dai8 & ")*" & pday1 & " = " & Math.Round((day1 * dai1 + day2 * dai2 + day3 * dai3 + day4 * dai4 + day5 * dai5 + day6 * dai6 + day7 * dai7 + day8 * dai8) * pday1, 3)
                            pDai = Math.Round((day1 * dai1 + day2 * dai2 + day3 * dai3 + day4 * dai4 + day5 * dai5 + day6 * dai6 + day7 * dai7 + day8 * dai8) * pday1, 3)
                            eq_pdai = "(" & day1 & "+" & day2 & "+" & day3 & "+" & day4 & "+" & day5 & "+" & day6 & "+" & day7 & "+" & day8 & ")*" & pday1 & " = " & Math.Round((day1 + day2 + day3 + day4 + day5 + day6 + day7 + day8) * pday1, 3)
                            pso_value = 2 & "*(" & day1 & "*" & dai1 & "+" & day2 & "*" & dai2 & "+" & day3 & "*" & dai3 & "+" & day4 & "*" & dai4 & "+" & day5 & "*" & dai5 & "+" & day6 & "*" & dai6 & "+" & day7 & "*" & dai7 & "+" & day8 & "*" & dai8 & ") = " & Math.Round(2 * (day1 * dai1 + day2 * dai2 + day3 * dai3 + day4 * dai4 + day5 * dai5 + day6 * dai6 + day7 * dai7 + day8 * dai8), 3)
                            pso = Math.Round(2 * (day1 * dai1 + day2 * dai2 + day3 * dai3 + day4 * dai4 + day5 * dai5 + day6 * dai6 + day7 * dai7 + day8 * dai8), 3) + Math.Round((day1 + day2 + day3 + day4 + day5 + day6 + day7 + day8) * pday1, 3)
                            pHo = Math.Round(d1, 3) & " = " & Math.Round(d1, 3)
                            mKhoi = Math.Round(d1, 3)
                        ElseIf so_doan_pday = 9 Then
                            Dim day1 As Decimal = gia_tri(3) / 1000
                            Dim dai1 As Decimal = gia_tri(4) / 1000
                            Dim day2 As Decimal = gia_tri(5) / 1000
                            Dim dai2 As Decimal = gia_tri(6) / 1000
                            Dim day3 As Decimal = gia_tri(7) / 1000
                            Dim dai3 As Decimal = gia_tri(8) / 1000
                            Dim day4 As Decimal = gia_tri(9) / 1000
                            Dim dai4 As Decimal = gia_tri(10) / 1000
                            Dim day5 As Decimal = gia_tri(11) / 1000
                            Dim dai5 As Decimal = gia_tri(12) / 1000
                            Dim day6 As Decimal = gia_tri(13) / 1000
                            Dim dai6 As Decimal = gia_tri(14) / 1000
                            Dim day7 As Decimal = gia_tri(15) / 1000
                            Dim dai7 As Decimal = gia_tri(16) / 1000
                            Dim day8 As Decimal = gia_tri(17) / 1000
                            Dim dai8 As Decimal = gia_tri(18) / 1000
                            Dim day9 As Decimal = gia_tri(19) / 1000
                            Dim dai9 As Decimal = gia_tri(20) / 1000
                            pDay = "DẦM D"
                            eq_pday = "(" & day1 & "*" & dai1 & "+" & day2 & "*" & dai2 & "+" & day3 & "*" & dai3 & "+" & day4 & "*" & dai4 & "+" & day5 & "*" & dai5 & "+" & day6 & "*" & dai6 & "+" & day7 & "*" & dai7 & "+" & day8 & "*" & dai8 & "+" & day9 & "*" & dai9 & ")*" & pday1 & " = " & Math.Round((day1 * dai1 + day2 * dai2 + day3 * dai3 + day4 * dai4 + day5 * dai5 + day6 * dai6 + day7 * dai7 + day8 * dai8 + day9 * dai9) * pday1, 3)
                            pDai = Math.Round((day1 * dai1 + day2 * dai2 + day3 * dai3 + day4 * dai4 + day5 * dai5 + day6 * dai6 + day7 * dai7 + day8 * dai8 + day9 * dai9) * pday1, 3)
                            eq_pdai = "(" & day1 & "+" & day2 & "+" & day3 & "+" & day4 & "+" & day5 & "+" & day6 & "+" & day7 & "+" & day8 & "+" & day9 & ")*" & pday1 & " = " & Math.Round((day1 + day2 + day3 + day4 + day5 + day6 + day7 + day8 + day9) * pday1, 3)
                            pso_value = 2 & "*(" & day1 & "*" & dai1 & "+" & day2 & "*" & dai2 & "+" & day3 & "*" & dai3 & "+" & day4 & "*" & dai4 & "+" & day5 & "*" & dai5 & "+" & day6 & "*" & dai6 & "+" & day7 & "*" & dai7 & "+" & day8 & "*" & dai8 & "+" & day9 & "*" & dai9 & ") = " & Math.Round(2 * (day1 * dai1 + day2 * dai2 + day3 * dai3 + day4 * dai4 + day5 * dai5 + day6 * dai6 + day7 * dai7 + day8 * dai8 + day9 * dai9), 3)
                            pso = Math.Round(2 * (day1 * dai1 + day2 * dai2 + day3 * dai3 + day4 * dai4 + day5 * dai5 + day6 * dai6 + day7 * dai7 + day8 * dai8 + day9 * dai9), 3) + Math.Round((day1 + day2 + day3 + day4 + day5 + day6 + day7 + day8 + day9) * pday1, 3)
                            pHo = Math.Round(d1, 3) & " = " & Math.Round(d1, 3)
                            mKhoi = Math.Round(d1, 3)
                        ElseIf so_doan_pday = 10 Then
                            Dim day1 As Decimal = gia_tri(3) / 1000
                            Dim dai1 As Decimal = gia_tri(4) / 1000
                            Dim day2 As Decimal = gia_tri(5) / 1000
                            Dim dai2 As Decimal = gia_tri(6) / 1000
                            Dim day3 As Decimal = gia_tri(7) / 1000
                            Dim dai3 As Decimal = gia_tri(8) / 1000
                            Dim day4 As Decimal = gia_tri(9) / 1000
                            Dim dai4 As Decimal = gia_tri(10) / 1000
                            Dim day5 As Decimal = gia_tri(11) / 1000
                            Dim dai5 As Decimal = gia_tri(12) / 1000
                            Dim day6 As Decimal = gia_tri(13) / 1000
                            Dim dai6 As Decimal = gia_tri(14) / 1000
                            Dim day7 As Decimal = gia_tri(15) / 1000
                            Dim dai7 As Decimal = gia_tri(16) / 1000
                            Dim day8 As Decimal = gia_tri(17) / 1000
                            Dim dai8 As Decimal = gia_tri(18) / 1000
                            Dim day9 As Decimal = gia_tri(19) / 1000
                            Dim dai9 As Decimal = gia_tri(20) / 1000
                            Dim day10 As Decimal = gia_tri(21) / 1000
                            Dim dai10 As Decimal = gia_tri(22) / 1000
                            pDay = "DẦM D"
                            eq_pday = "(" & day1 & "*" & dai1 & "+" & day2 & "*" & dai2 & "+" & day3 & "*" & dai3 & "+" & day4 & "*" & dai4 & "+" & day5 & "*" & dai5 & "+" & day6 & "*" & dai6 & "+" & day7 & "*" & dai7 & "+" & day8 & "*" & dai8 & "+" & day9 & "*" & dai9 & "+" & day10 & "*" & dai10 & ")*" & pday1 & " = " & Math.Round((day1 * dai1 + day2 * dai2 + day3 * dai3 + day4 * dai4 + day5 * dai5 + day6 * dai6 + day7 * dai7 + day8 * dai8 + day9 * dai9 + day10 * dai10) * pday1, 3)
                            pDai = Math.Round((day1 * dai1 + day2 * dai2 + day3 * dai3 + day4 * dai4 + day5 * dai5 + day6 * dai6 + day7 * dai7 + day8 * dai8 + day9 * dai9 + day10 * dai10) * pday1, 3)
                            eq_pdai = "(" & day1 & "+" & day2 & "+" & day3 & "+" & day4 & "+" & day5 & "+" & day6 & "+" & day7 & "+" & day8 & "+" & day9 & "+" & day10 & ")*" & pday1 & " = " & Math.Round((day1 + day2 + day3 + day4 + day5 + day6 + day7 + day8 + day9 + day10) * pday1, 3)
                            pso_value = 2 & "*(" & day1 & "*" & dai1 & "+" & day2 & "*" & dai2 & "+" & day3 & "*" & dai3 & "+" & day4 & "*" & dai4 & "+" & day5 & "*" & dai5 & "+" & day6 & "*" & dai6 & "+" & day7 & "*" & dai7 & "+" & day8 & "*" & dai8 & "+" & day9 & "*" & dai9 & "+" & day10 & "*" & dai10 & ") = " & Math.Round(2 * (day1 * dai1 + day2 * dai2 + day3 * dai3 + day4 * dai4 + day5 * dai5 + day6 * dai6 + day7 * dai7 + day8 * dai8 + day9 * dai9 + day10 * dai10), 3)
                            pso = Math.Round(2 * (day1 * dai1 + day2 * dai2 + day3 * dai3 + day4 * dai4 + day5 * dai5 + day6 * dai6 + day7 * dai7 + day8 * dai8 + day9 * dai9 + day10 * dai10), 3) + Math.Round((day1 + day2 + day3 + day4 + day5 + day6 + day7 + day8 + day9 + day10) * pday1, 3)
                            pHo = Math.Round(d1, 3) & " = " & Math.Round(d1, 3)
                            mKhoi = Math.Round(d1, 3)
                        End If
                    End If
                End If
            Next
        End Using


        'mkhoi nay tinh thep den 3 so le
        ChonDiemChen(Point3d.Origin, pt, "Chọn điểm đặt")

        ' pt comes from the ChonDiemChen pick above, and EX_DT_DAM receives its X and Y plus the
        ' constant 1. If no selected Line had readable XData, the remaining arguments are the
        ' initial empty strings and zeros.
        EX_DT_DAM(pt.X, pt.Y, 1, pDay, eq_pday, pDai, eq_pdai, pso_value, pso, pHo, mKhoi)

    End Sub

End Class

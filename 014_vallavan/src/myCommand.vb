' Registers the AutoCAD commands of the beam drawing add-in and sends each one to helper modules
' such as molFile, molDraw_ORG, molDraw, molBreakBeam and mdl_steel. The commands share no fields
' in this class. Instead they pass data through module-level state: draw scale, dimension style
' names and text sizes in molSYS_VAR, and the selection set and axis list in molBreakBeam. Most
' commands first clear molSYS_VAR.SYS_GET_OUT, call a prompt helper, and check that flag again
' before going on, so a cancelled prompt ends the command quietly. The quantity export command
' reads beam sizes stored as XData on Line entities, builds formula strings and totals, and passes
' them to EX_DT_DAM at a point the user picks.
Imports System.IO
Imports System.Math
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.DatabaseServices

''' <summary>
''' Entry points only; each command reads and writes shared module variables, so values left by one
''' command (scale-derived sizes, BB_acSSet, the axis list) are still visible to the next one unless
''' it overwrites them.
''' </summary>
Public Class myCommand

#Region "THIET KE BE TONG CUA TRAN"
    ''' <summary>
    ''' Starts the external cbd.exe that sits in the same folder as this add-in's assembly; it does
    ''' not wait for that program or read anything back from it.
    ''' </summary>
    <CommandMethod("CBD_SXCAD")> _
Public Sub Thiet_Ke_Dam()
        ' Location is the path of the loaded add-in assembly, not of the AutoCAD executable, so
        ' cbd.exe must be deployed next to the add-in DLL.
        Dim path_program As String = System.Reflection.Assembly.GetExecutingAssembly().Location
        Dim dir_program As String = System.IO.Path.GetDirectoryName(path_program)
        ' GetDirectoryName returns the folder without a trailing backslash except at a drive root,
        ' so one is appended only when it is missing, which avoids a doubled separator before the
        ' file name.
        If Right(dir_program, 1) <> "\" Then dir_program = dir_program & "\"
        Dim path_cbd As String = dir_program & "cbd.exe"
        ' Process.Start returns as soon as the process is launched; if cbd.exe is not in that
        ' folder the call throws, and nothing in this method catches it.
        System.Diagnostics.Process.Start(path_cbd)
    End Sub

    'Ve bo tri dam be tong cua tran 
    <CommandMethod("VDAM_SXCAD")> _
    Public Sub rcb_draw()
 
        ' The flag starts False and the whole drawing setup below runs only if it is True after
        ' Project_Open returns; otherwise the command goes straight to the closing message.
        Dim Prj_Opened As Boolean
        molFile.Project_Open(Prj_Opened)
        If Prj_Opened Then
            ' Graphics setup and config loading come before any size is computed, because every
            ' value below is derived from molSYS_VAR.SYS_Draw_Scale as it stands after
            ' Load_Config_Info.
            molDraw_ORG.Khoi_Tao_Moi_Truong_Do_Hoa()
            molFile.Load_Config_Info()

            ' The factor is measured against a base scale of 25: scale 25 gives 1, scale 50 gives
            ' 2, scale 100 gives 4.
            molSYS_VAR.SYS_Draw_Scale_factor = molSYS_VAR.SYS_Draw_Scale / 25
            ' The dimension style name carries the scale, for example scale 100 gives "S.DIM100",
            ' and Create_Dim_Style is handed the same scale.
            molSYS_VAR.SYS_DIMSTYLE = "S.DIM" & molSYS_VAR.SYS_Draw_Scale
            molDraw_ORG.Create_Dim_Style(molSYS_VAR.SYS_Draw_Scale)
            ' A second style is made only when the scale differs from 25, named with "25"
            ' appended, for example "S.DIM10025" at scale 100. SYS_DIMSTYLE_SUB must be set before
            ' Create_Dim_Style_Sub, which takes no argument. At scale 25 both names point to the
            ' same style.
            If molSYS_VAR.SYS_Draw_Scale <> 25 Then
                molSYS_VAR.SYS_DIMSTYLE_SUB = "S.DIM" & molSYS_VAR.SYS_Draw_Scale & "25"
                molDraw_ORG.Create_Dim_Style_Sub()
            Else : molSYS_VAR.SYS_DIMSTYLE_SUB = molSYS_VAR.SYS_DIMSTYLE
            End If


            ' Text sizes are paper heights times the scale; at scale 100 the small, big and mid
            ' heights are 250, 500 and 400, the text foot is 80, and the two dimension feet are
            ' 800 and 600.
            molSYS_VAR.SYS_D_TextH_SM = 2.5 * molSYS_VAR.SYS_Draw_Scale
            molSYS_VAR.SYS_D_TextH_BIG = 5 * molSYS_VAR.SYS_Draw_Scale
            molSYS_VAR.SYS_D_TextH_MID = 4 * molSYS_VAR.SYS_Draw_Scale
            molSYS_VAR.SYS_D_TextFoot = 0.8 * molSYS_VAR.SYS_Draw_Scale
            molSYS_VAR.SYS_D_DimFoot1 = 8 * molSYS_VAR.SYS_Draw_Scale
            molSYS_VAR.SYS_D_DimFoot2 = 6 * molSYS_VAR.SYS_Draw_Scale

            ' Six spacing heights in the same paper-times-scale form, using multipliers 4, 6, 6,
            ' 4, 4, 6; at scale 50 they become 200, 300, 300, 200, 200, 300.
            molSYS_VAR.SYS_DB_H1 = 4 * molSYS_VAR.SYS_Draw_Scale
            molSYS_VAR.SYS_DB_H2 = 6 * molSYS_VAR.SYS_Draw_Scale
            molSYS_VAR.SYS_DB_H3 = 6 * molSYS_VAR.SYS_Draw_Scale
            molSYS_VAR.SYS_DB_H4 = 4 * molSYS_VAR.SYS_Draw_Scale
            molSYS_VAR.SYS_DB_H5 = 4 * molSYS_VAR.SYS_Draw_Scale
            molSYS_VAR.SYS_DB_H6 = 6 * molSYS_VAR.SYS_Draw_Scale

            ' The break length scales like the text above, but the two bar values are relative to
            ' scale 25: at scale 100 SYS_Bar_Ao1 is 30*100/25 = 120 and SYS_Bar_Ao2 is 88.
            molSYS_VAR.SYS_Break_At_Lenght = 6 * molSYS_VAR.SYS_Draw_Scale
            molSYS_VAR.SYS_Bar_Ao1 = 30 * molSYS_VAR.SYS_Draw_Scale / 25
            molSYS_VAR.SYS_Bar_Ao2 = 22 * molSYS_VAR.SYS_Draw_Scale / 25

            ' The plan list is filled into the form before it is shown; the user's beam choice
            ' comes back through molSYS_VAR.ID_Array, not through a return value.
            Dim MM_frmMain1 As New frmMain1
            molFunc.Relist_Plan_List(MM_frmMain1)


            ' Any dialog result other than Cancel continues, and closing the window with its close
            ' box also yields Cancel.
            If MM_frmMain1.ShowDialog <> Windows.Forms.DialogResult.Cancel Then
                ' With an empty ID_Array only an information box is shown; Draw_Beam takes no
                ' arguments and works from the shared state filled by the form.
                If molSYS_VAR.ID_Array.Count = 0 Then
                    MsgBox("Chưa Chọn dầm", MsgBoxStyle.Information + MsgBoxStyle.OkOnly, "Thông báo!")
                Else
                    'Ham ve Dam be tong cua tran 
                    molDraw.Draw_Beam()
                End If
            End If
        End If

        ' The thank-you line goes to the active document's command line on every path, including
        ' when no project was opened.
        Dim ed As Editor = Core.Application.DocumentManager.MdiActiveDocument.Editor
        ed.WriteMessage(vbLf & "sxCAD - Thanks for using!")

    End Sub


    ''' <summary>
    ''' Shows the settings form with the current configuration; the fields are filled from
    ''' molSYS_VAR after Load_Config_Info so they show stored values rather than whatever an earlier
    ''' command left in memory.
    ''' </summary>
    <CommandMethod("SDAM_SXCAD")> _
      Public Sub rcb_config()
        molFile.Load_Config_Info()
        Dim frmXX As New frmConfig_san
        ' SYS_Load_File_Status is True only while the controls are filled by code below and is set
        ' back to False just before the form is shown, so code that checks it can tell these
        ' assignments apart from user edits.
        molSYS_VAR.SYS_Load_File_Status = True
        With frmXX
            ' Numeric settings are assigned straight to Text properties, which relies on VB's
            ' implicit conversion to string.
            .txtLov_top.Text = molSYS_VAR.SYS_Bar_Lov_Top
            .txtLov_Bottom.Text = molSYS_VAR.SYS_Bar_Lov_Bottom
            .txtLoc_top.Text = molSYS_VAR.SYS_Bar_Loc_Top
            .txtLoc_bottom.Text = molSYS_VAR.SYS_Bar_Loc_Bottom
            .txtLod_top.Text = molSYS_VAR.SYS_Bar_Lod_Top
            .txtLod_bottom.Text = molSYS_VAR.SYS_Bar_Lod_Bottom
            .txtLo_Add.Text = molSYS_VAR.SYS_Bar_Lo_Add
            ' Only the value 1 checks the box; 0 or any other number leaves it unchecked.
            If molSYS_VAR.SYS_CACH_TINH_NEO = 1 Then
                .chkCachTinhNeo.Checked = True
            Else : .chkCachTinhNeo.Checked = False
            End If
            .txtTypical_Conke_Fi.Text = molSYS_VAR.SYS_CONKE_Fi

            .txtTypical_Conke_A.Text = molSYS_VAR.SYS_CONKE_A1

            .txtTypical_Bar_Top_Fi.Text = molSYS_VAR.SYS_Bar_Typical_Top_Fi
            .txtTypical_Bar_Top_Len.Text = molSYS_VAR.SYS_Bar_Typical_Top_Len

            .txtTypical_Bar_Mid_Fi.Text = molSYS_VAR.SYS_Bar_Typical_Mid_Fi
            .txtTypical_Bar_Mid_A.Text = molSYS_VAR.SYS_Bar_Typical_Mid_A
            .txtTypical_Bar_Mid_Len.Text = molSYS_VAR.SYS_Bar_Typical_Mid_Len
            .txtTypical_Bar_Mid_Stirrup_Fi.Text = molSYS_VAR.SYS_Bar_Typical_Mid_Stirrup_Fi
            .txtTypical_Bar_Mid_Stirrup_A.Text = molSYS_VAR.SYS_Bar_Typical_Mid_Stirrup_A
            .txtTypical_STI_Sub_Fi.Text = molSYS_VAR.SYS_STIRRUP_SUB_Fi
            .txtTypical_STI_Sub_A.Text = molSYS_VAR.SYS_STIRRUP_SUB_A

            .txtTypical_Bar_Bottom_Div.Text = molSYS_VAR.SYS_Bar_Div_Bottom

            .txtTypical_Bar_Div_Top_1.Text = molSYS_VAR.SYS_Bar_Div_Top_1
            .txtTypical_Bar_Div_Top_2.Text = molSYS_VAR.SYS_Bar_Div_Top_2
            .txtTypical_Bar_Div_Top_3.Text = molSYS_VAR.SYS_Bar_Div_Top_3
            .txtTypical_HoopL.Text = molSYS_VAR.SYS_Hoop_Lenght_Min
            .txtTK_Chieu_dai_noi_chong.Text = molSYS_VAR.SYS_TK_Chieu_dai_noi_chong
            ' Checked takes SYS_TK_Tru_BT_San directly, so that setting must be a Boolean or
            ' convertible to one.
            .chkTK_Tru_BT_San.Checked = molSYS_VAR.SYS_TK_Tru_BT_San

            ' This is the same SYS_Draw_Scale that VDAM_SXCAD multiplies into every text height
            ' and spacing.
            .txtMISC_Draw_Scale.Text = molSYS_VAR.SYS_Draw_Scale
            .txtMISC_ASymbol.Text = molSYS_VAR.SYS_MISC_ASymbol

            molSYS_VAR.SYS_Load_File_Status = False

            ' The dialog's return value is not read, and nothing after it in this method copies
            ' the fields back into molSYS_VAR.
            .ShowDialog()
        End With

    End Sub
#End Region
#Region "BREAK AND MIRROR BEAM BY LINE"
    ''' <summary>
    ''' Splits beams at axis lines: the user drags a window, the axis lines inside it are collected,
    ''' and frmBreak_Beam lets the user choose among the inner axes.
    ''' </summary>
    <CommandMethod("CHIADAM_SXCAD")> _
Public Sub Break_Beam()
        Dim ed As Editor = Core.Application.DocumentManager.MdiActiveDocument.Editor
        Dim Obj_Select_All As PromptSelectionResult

        ' The flag is cleared first because it is shared and may still be True from an earlier
        ' cancelled prompt, which would otherwise end this command at once.
        molSYS_VAR.SYS_GET_OUT = False

        Dim Point1, Point2 As Point3d
        ' Get_Window fills both corners; the selection runs only if it leaves SYS_GET_OUT False.
        molDraw_ORG.Get_Window(Point1, Point2)
        If Not molSYS_VAR.SYS_GET_OUT Then
            ' SelectWindow picks only objects lying fully inside the rectangle between the two
            ' corners.
            Obj_Select_All = ed.SelectWindow(Point1, Point2)
            If Obj_Select_All.Status = PromptStatus.OK Then
                ' The set is kept in molBreakBeam.BB_acSSet rather than a local, because
                ' BB_Get_Axis_Line_List and the break form work from that shared field.
                molBreakBeam.BB_acSSet = Obj_Select_All.Value
                If molBreakBeam.BB_acSSet.Count = 0 Then
                    Core.Application.ShowAlertDialog("Không có dầm nào được chọn!")
                Else
                    ' Fills BB_Axis_Line_List and BB_Axis_Line_Num from the set; the count is read
                    ' right after this call to choose the branch.
                    molBreakBeam.BB_Get_Axis_Line_List(molBreakBeam.BB_acSSet)
                    ' Zero axes and one or two axes get separate messages; at least three are
                    ' needed, since the list offered below leaves out the first and the last axis.
                    If molBreakBeam.BB_Axis_Line_Num = 0 Then
                        MsgBox("Không tìm thấy trục định vị!" & vbLf & "Kết thúc lệnh!", vbCritical + vbOKOnly, "Thông báo!")
                    ElseIf molBreakBeam.BB_Axis_Line_Num < 3 Then
                        MsgBox("Số trục định vị phải > 2!" & vbLf & "Kết thúc lệnh!", vbCritical + vbOKOnly, "Thông báo!")
                    Else
                        ' The first window corner is stored as the base point for the break form.
                        molBreakBeam.BB_BasePoint = Point1
                        Dim frm_Break_Beam As New frmBreak_Beam
                        With frm_Break_Beam
                            .lstAxisList.Items.Clear()
                            ' Only axes 2 through Num-1 are listed, for example with 5 axes the
                            ' list shows 2, 3 and 4; each entry shows the axis number and its
                            ' upper-cased label from D_Label.
                            For X As Integer = 2 To molBreakBeam.BB_Axis_Line_Num - 1
                                .lstAxisList.Items.Add("Trục: " & X & "   (" & UCase(molBreakBeam.BB_Axis_Line_List(X).D_Label) & ")")
                            Next
                            ' The break itself happens inside the form, which reads BB_acSSet,
                            ' BB_BasePoint and the axis list from molBreakBeam.
                            .ShowDialog()
                        End With
                    End If
                End If
            End If
        End If
        ' Printed on every path, including a cancelled window or an empty selection.
        ed.WriteMessage(vbLf & "sxCAD - Thanks for using!")
    End Sub
#Region "Break Beam as Array"
''' <summary>
''' Copies the windowed objects to a point the user picks and runs BB_Break_Mirror on the copies;
''' the selection and axis checks are the same as in CHIADAM_SXCAD.
''' </summary>
<CommandMethod("BreakBeamMirror_1")> _
Public Sub Break_Neam_Mirror()
        Dim ed As Editor = Core.Application.DocumentManager.MdiActiveDocument.Editor
        Dim Obj_Select_All As PromptSelectionResult

        molSYS_VAR.SYS_GET_OUT = False

        Dim Point1, Point2 As Point3d
        molDraw_ORG.Get_Window(Point1, Point2)
        ' A cancelled window leaves SYS_GET_OUT True and the method skips straight to the closing
        ' message.
        If Not molSYS_VAR.SYS_GET_OUT Then
            Obj_Select_All = ed.SelectWindow(Point1, Point2)
            If Obj_Select_All.Status = PromptStatus.OK Then
                molBreakBeam.BB_acSSet = Obj_Select_All.Value
                If molBreakBeam.BB_acSSet.Count = 0 Then
                    Core.Application.ShowAlertDialog("Không có đối tượng nào được chọn!")
                Else
                    ' At least three axis lines are required here as well before anything is
                    ' copied.
                    molBreakBeam.BB_Get_Axis_Line_List(molBreakBeam.BB_acSSet)
                    If molBreakBeam.BB_Axis_Line_Num = 0 Then
                        MsgBox("Không tìm thấy đối tượng trục định vị!" & vbLf & "Chương trình sẽ dừng lại!", vbCritical + vbOKOnly, "Thông báo!")
                    ElseIf molBreakBeam.BB_Axis_Line_Num < 3 Then
                        MsgBox("Số trục định vị phải > 2!" & vbLf & "Chương trình sẽ dừng lại!", vbCritical + vbOKOnly, "Thông báo!")
                    Else
                        ' The copy's reference point is axis 1's A_X and C_Ymax with Z set to 0;
                        ' CDbl converts those fields to Double.
                        Dim Line_Org As Point3d = New Point3d(CDbl(molBreakBeam.BB_Axis_Line_List(1).A_X), CDbl(molBreakBeam.BB_Axis_Line_List(1).C_Ymax), 0)
                        ' Cancelling this prompt leaves by Exit Sub, so on that path the thank-you
                        ' message is not written.
                        Dim Line_Dest As Point3d = molDraw_ORG.Get_Point("Chọn điểm chèn: ")
                        If molSYS_VAR.SYS_GET_OUT Then Exit Sub
                        Dim Copyed_ObjectIDs As New ArrayList
                        ' Copyed_ObjectIDs starts empty and is filled by BB_Copy_Objects with the
                        ' IDs of the copies, moved so that Line_Org lands on Line_Dest.
                        molBreakBeam.BB_Copy_Objects(molBreakBeam.BB_acSSet, Copyed_ObjectIDs, Line_Org, Line_Dest)

                        ' BB_Break_Mirror gets only the list of copied IDs, not BB_acSSet, so it
                        ' works on the new objects.
                        molBreakBeam.BB_Break_Mirror(Copyed_ObjectIDs)
                    End If
                End If
            End If
        End If

        ed.WriteMessage(vbLf & "sxCAD - Thanks for using!")

    End Sub
#End Region
    ''' <summary>
    ''' Renumbers section marks inside a window, starting from a number the user types.
    ''' </summary>
    <CommandMethod("doitenmatcat_1")> _
    Public Sub Doi_Ten_Mat_Cat()
        ' acSSet starts as Nothing and is set only on an OK selection; the flag below keeps it
        ' from being used on any other path.
        Dim acSSet As SelectionSet = Nothing
        Dim ed As Editor = Core.Application.DocumentManager.MdiActiveDocument.Editor
        Dim Obj_Select_All As PromptSelectionResult

        molSYS_VAR.SYS_GET_OUT = False

        Dim Point1, Point2 As Point3d
        molDraw_ORG.Get_Window(Point1, Point2)
        If Not molSYS_VAR.SYS_GET_OUT Then
            ' The window is selected only when Get_Window was not cancelled.
            Obj_Select_All = ed.SelectWindow(Point1, Point2)
            Dim vKhong_Co_Doi_Tuong As Boolean = False
            If Obj_Select_All.Status = PromptStatus.OK Then
                acSSet = Obj_Select_All.Value
                If acSSet.Count = 0 Then
                    Core.Application.ShowAlertDialog("Không có đối tượng nào được chọn!")
                    vKhong_Co_Doi_Tuong = True
                End If
            Else
                vKhong_Co_Doi_Tuong = True
            End If
            ' A selection that is not OK, or an OK selection with zero objects, sets the flag.
            ' Otherwise the start number is asked for.
            If Not vKhong_Co_Doi_Tuong Then
                ' Get_Integer also reports cancellation through SYS_GET_OUT, checked before any
                ' object is changed.
                Dim vStart_S As Integer = molDraw_ORG.Get_Integer("Nhập tên mặt cắt bắt đầu: ")
                If Not molSYS_VAR.SYS_GET_OUT Then
                    ' The selection set and the start number go to BB_Change_Section_Name, which
                    ' handles the renumbering order.
                    molBreakBeam.BB_Change_Section_Name(acSSet, vStart_S)
                End If
            End If
        End If

        ed.WriteMessage(vbLf & "sxCAD - Thanks for using!")
    End Sub
#End Region

#Region "ve duong gay khuc"
    ''' <summary>
    ''' Draws a horizontal break line between two picked points.
    ''' </summary>
    <CommandMethod("Break_Line_X_1")> _
    Public Sub Break_Line_X()
        molSYS_VAR.SYS_GET_OUT = False
        molDraw_ORG.Khoi_Tao_Moi_Truong_Do_Hoa()
        ' The flag is checked after the graphics setup as well as after each point prompt, so
        ' cancelling at any step ends the command without drawing.
        If molSYS_VAR.SYS_GET_OUT Then Exit Sub
        Dim Point_A As Point3d = molDraw_ORG.Get_Point("Điểm thứ 1: ")
        If molSYS_VAR.SYS_GET_OUT Then Exit Sub
        Dim Point_B As Point3d = molDraw_ORG.Get_Point("Điểm thứ 2: ")
        If molSYS_VAR.SYS_GET_OUT Then Exit Sub
        ' Only the X of both points and the Y of the first point are used, so the line is
        ' horizontal at Point_A.Y; for example picks (100,50) and (400,90) give a line from X 100
        ' to X 400 at Y 50.
        molDraw_ORG.Add_BreakLineX(Point_A.X, Point_B.X, Point_A.Y)
    End Sub

    ''' <summary>
    ''' Vertical counterpart of Break_Line_X, drawn at the first point's X.
    ''' </summary>
    <CommandMethod("Break_Line_Y_1")> _
Public Sub Break_Line_Y()
        molSYS_VAR.SYS_GET_OUT = False
        molDraw_ORG.Khoi_Tao_Moi_Truong_Do_Hoa()
        If molSYS_VAR.SYS_GET_OUT Then Exit Sub
        Dim Point_A As Point3d = molDraw_ORG.Get_Point("Điểm thứ 1: ")
        If molSYS_VAR.SYS_GET_OUT Then Exit Sub
        Dim Point_B As Point3d = molDraw_ORG.Get_Point("Điểm thứ 2: ")
        If molSYS_VAR.SYS_GET_OUT Then Exit Sub
        ' Point_B.X is ignored; the line runs from Point_A.Y to Point_B.Y at X = Point_A.X.
        molDraw_ORG.Add_BreakLineY(Point_A.X, Point_A.Y, Point_B.Y)
    End Sub
    ''' <summary>
    ''' Draws two parallel vertical break lines over the same Y range.
    ''' </summary>
    <CommandMethod("Break_Line_Y2_1")> _
Public Sub Break_Line_Y2()
        molSYS_VAR.SYS_GET_OUT = False
        molDraw_ORG.Khoi_Tao_Moi_Truong_Do_Hoa()
        If molSYS_VAR.SYS_GET_OUT Then Exit Sub
        Dim Point_A As Point3d = molDraw_ORG.Get_Point("Điểm thứ 1: ")
        If molSYS_VAR.SYS_GET_OUT Then Exit Sub
        Dim Point_B As Point3d = molDraw_ORG.Get_Point("Điểm thứ 2: ")
        If molSYS_VAR.SYS_GET_OUT Then Exit Sub
        molDraw_ORG.Add_BreakLineY(Point_A.X, Point_A.Y, Point_B.Y)
        ' The second line is a fixed 50 drawing units to the right, whatever the draw scale: with
        ' Point_A.X at 1000 the lines sit at X 1000 and 1050.
        molDraw_ORG.Add_BreakLineY(Point_A.X + 50, Point_A.Y, Point_B.Y)
    End Sub

#End Region
#Region "lay thong tin kich thuoc dam"
    ''' <summary>
    ''' Opens the beam dimension form modally; all work happens inside the form.
    ''' </summary>
    <CommandMethod("getbeamdim_1")> _
Public Sub Get_Beam_Dimention()
        Dim frm As New frmGetBeamDIM
        frm.ShowDialog()
    End Sub
#End Region

#Region " XUAT BANG TINH & TIEN LUONG "

    ''' <summary>
    ''' Application resolves to AutoCAD's ApplicationServices.Application, so ShowModalDialog shows
    ''' the Excel_Dam form modally over the AutoCAD window.
    ''' </summary>
    <CommandMethod("D2E_SXCAD")> _
Public Shared Sub E_DAM()
        Dim xx As New Excel_Dam()
        Application.ShowModalDialog(xx)
    End Sub
    ''' <summary>
    ''' Builds quantity text for beams drawn as Lines that carry beam XData, then writes it at a
    ''' picked point with EX_DT_DAM.
    ''' </summary>
    <CommandMethod("D2A_SXCAD")> _
Public Shared Sub EX_rcb1()
        ' KhoiTao is called with "KL_DT_1" before anything is selected, so it runs even if the
        ' user then cancels.
        mdl_steel.KhoiTao("KL_DT_1")

        ' These results are declared outside the loop and overwritten by every qualifying line, so
        ' only the values from the last qualifying line in selection order reach EX_DT_DAM.
        Dim vTiet_Dien_Dam As String = ""
        Dim vDT_Beton_Dam As String = ""
        Dim vThe_Tich_Ben_Tong As Decimal

        Dim vDTich_Veach_cot As String = ""
        Dim vThe_tich_vach_cot As String = ""
        Dim vTrong_luong_thep As Decimal

        Dim vTen_ky_hieu As String = ""

        ' From here on a runtime error, such as CDec failing on a non-numeric field or an index
        ' past the end of Sdata, does not stop the command; execution goes on with the next
        ' statement and the target variable keeps its earlier value.
        On Error Resume Next

        Dim vChieu_dai_dam As Decimal

        Dim ed As Editor = Core.Application.DocumentManager.MdiActiveDocument.Editor
        Dim Obj_Select_All As PromptSelectionResult
        ' GetSelection prompts the user with no filter, so any entity types can come back.
        Obj_Select_All = ed.GetSelection()

        ' OK does nothing in its branch, Cancel leaves at once, and any other status falls through
        ' to the next statements.
        If (Obj_Select_All.Status = PromptStatus.OK) Then


        ElseIf (Obj_Select_All.Status = PromptStatus.Cancel) Then
            Exit Sub
        End If

        Dim colSSet As SelectionSet = Obj_Select_All.Value
        ' An empty set ends the command before the transaction and before the insertion point
        ' prompt.
        If colSSet.Count = 0 Then Exit Sub

        Dim acCurDb As Database = Core.Application.DocumentManager.MdiActiveDocument.Database

        ' Objects are only opened for read and nothing is written, so the transaction is never
        ' committed and simply ends with the Using block.
        Using acTrans As Transaction = acCurDb.TransactionManager.StartTransaction()
            For Each acSSObj As SelectedObject In colSSet

                Dim acEnt As Entity = acTrans.GetObject(acSSObj.ObjectId, OpenMode.ForRead)
                ' TypeName must be exactly "Line", so only plain Line entities are read;
                ' polylines, arcs and all other types are skipped.
                If TypeName(acEnt) = "Line" Then
                    Dim myline1 As Line = acEnt
                    ' The same object is opened again as a DBObject to read its XData.
                    Dim acObj2 As DBObject = acTrans.GetObject(myline1.ObjectId, OpenMode.ForRead)
                    ' Gets only the XData registered under the application name in
                    ' molDraw.XData_DAM; lines without it are skipped.
                    Dim rbFilter As ResultBuffer = acObj2.GetXDataForApplication(molDraw.XData_DAM)
                    If rbFilter <> Nothing Then

                        Dim M_DATA As String = ""
                        Dim Sdata() As String
                        Dim Chieu_dai_dam As Decimal
                        Dim Ban_sao_Dam, Ban_rong_dam As Decimal
                        Dim tb As ResultBufferEnumerator
                        tb = rbFilter.GetEnumerator()
                        Do While tb.MoveNext
                            Dim tv As TypedValue
                            tv = tb.Current
                            ' Type code 1000 is the XData ASCII string; if a line carries several,
                            ' the last one read wins.
                            If tv.TypeCode = 1000 Then
                                M_DATA = tv.Value
                            End If
                        Loop

                        ' The string is split on "^": field 0 is the length, field 1 the number of
                        ' section pairs N (1 to 10), field 2 the width, and fields 3 to 2N+2 hold
                        ' the height and width of each pair.
                        Sdata = Split(M_DATA, "^")
                        ' The length is kept as stored, while every size from field 2 onward is
                        ' divided by 1000. An N outside 1 to 10 matches no branch below and leaves
                        ' all results unchanged.
                        Chieu_dai_dam = CDec(Sdata(0))
                        Ban_sao_Dam = CDec(Sdata(1))
                        Ban_rong_dam = CDec(Sdata(2)) / 1000
                        'Xuat he thong dam D1 -> D10
                        If Ban_sao_Dam = 1 Then
                            ' With N = 1 the second value of the pair is used as a third
                            ' dimension. For "5000^1^200^400^100" the width is 0.2, the height 0.4
                            ' and the third value 0.1, so the volume is 0.4*0.2*0.1 = 0.008.
                            Dim Chieu_cao_dam, Chieu_day_ban_dam As Decimal
                            Chieu_cao_dam = CDec(Sdata(3)) / 1000
                            Chieu_day_ban_dam = CDec(Sdata(4)) / 1000
                            'Tinh tiet dien dam
                            vTiet_Dien_Dam = "DẦM D"
                            'Tinh thu tu vat lieu
                            vDT_Beton_Dam = Chieu_cao_dam & "*" & Ban_rong_dam & "*" & Chieu_day_ban_dam & " = " & Round(Chieu_cao_dam * Ban_rong_dam * Chieu_day_ban_dam, 3)
                            vThe_Tich_Ben_Tong = Round(Chieu_cao_dam * Ban_rong_dam * Chieu_day_ban_dam, 3)
                            ' Same example: the area text shows 0.2*0.4 = 0.08, and the next line
                            ' shows 2*0.1*0.4 = 0.08.
                            vDTich_Veach_cot = Ban_rong_dam & "*" & Chieu_cao_dam & " = " & Round(Ban_rong_dam * Chieu_cao_dam, 3)
                            vThe_tich_vach_cot = "2*" & Chieu_day_ban_dam & "*" & Chieu_cao_dam & " = " & Round(2 * Chieu_day_ban_dam * Chieu_cao_dam, 3)
                            ' The steel figure adds the two rounded areas above: 0.08 + 0.08 =
                            ' 0.16 for the example.
                            vTrong_luong_thep = Round(2 * Chieu_day_ban_dam * Chieu_cao_dam, 3) + Round(Ban_rong_dam * Chieu_cao_dam, 3)
                            ' The label repeats the stored length on both sides of " = ", rounded
                            ' to 3 decimals, for example "5000 = 5000".
                            vTen_ky_hieu = Round(Chieu_dai_dam, 3) & " = " & Round(Chieu_dai_dam, 3)
                            vChieu_dai_dam = Round(Chieu_dai_dam, 3)
                        ElseIf Ban_sao_Dam = 2 Then
                            ' For N = 2 and above each pair is a height and a width read from
                            ' consecutive fields; pair k uses Sdata(2k+1) and Sdata(2k+2).
                            Dim Chieu_cao_dam1, Ban_rong_dam1, Chieu_cao_dam2, Ban_rong_dam2 As Decimal
                            Chieu_cao_dam1 = CDec(Sdata(3)) / 1000
                            Ban_rong_dam1 = CDec(Sdata(4)) / 1000
                            Chieu_cao_dam2 = CDec(Sdata(5)) / 1000
                            Ban_rong_dam2 = CDec(Sdata(6)) / 1000
                            'Tinh tiet dien dam
                            vTiet_Dien_Dam = "DẦM D"
                            'Tinh thu tu vat lieu
                            vDT_Beton_Dam = "(" & Chieu_cao_dam1 & "*" & Ban_rong_dam1 & "+" & Chieu_cao_dam2 & "*" & Ban_rong_dam2 & ")*" & Ban_rong_dam & " = " & Round((Chieu_cao_dam1 * Ban_rong_dam1 + Chieu_cao_dam2 * Ban_rong_dam2) * Ban_rong_dam, 3)
                            ' Volume is the sum of height times width over all pairs, times the
                            ' overall width. For "6000^2^300^500^200^400^150": (0.5*0.2 +
                            ' 0.4*0.15)*0.3 = 0.16*0.3 = 0.048.
                            vThe_Tich_Ben_Tong = Round((Chieu_cao_dam1 * Ban_rong_dam1 + Chieu_cao_dam2 * Ban_rong_dam2) * Ban_rong_dam, 3)
                            ' The area uses the sum of the heights times the overall width: (0.5 +
                            ' 0.4)*0.3 = 0.27 in the example.
                            vDTich_Veach_cot = "(" & Chieu_cao_dam1 & "+" & Chieu_cao_dam2 & ")*" & Ban_rong_dam & " = " & Round((Chieu_cao_dam1 + Chieu_cao_dam2) * Ban_rong_dam, 3)
                            vThe_tich_vach_cot = 2 & "*(" & Chieu_cao_dam1 & "*" & Ban_rong_dam1 & "+" & Chieu_cao_dam2 & "*" & Ban_rong_dam2 & ") = " & Round(2 * (Chieu_cao_dam1 * Ban_rong_dam1 + Chieu_cao_dam2 * Ban_rong_dam2), 3)
                            ' The steel value is twice the sum of the pair products plus the area
                            ' above, each rounded first: 2*0.16 = 0.32, then 0.32 + 0.27 = 0.59.
                            vTrong_luong_thep = Round(2 * (Chieu_cao_dam1 * Ban_rong_dam1 + Chieu_cao_dam2 * Ban_rong_dam2), 3) + Round((Chieu_cao_dam1 + Chieu_cao_dam2) * Ban_rong_dam, 3)
                            vTen_ky_hieu = Round(Chieu_dai_dam, 3) & " = " & Round(Chieu_dai_dam, 3)
                            vChieu_dai_dam = Round(Chieu_dai_dam, 3)
                        ElseIf Ban_sao_Dam = 3 Then
                            ' Three pairs read from Sdata(3) to Sdata(8); the formulas follow the
                            ' two-pair case with one more term each, so the XData string needs at
                            ' least 9 fields.
                            Dim Chieu_cao_dam1, Ban_rong_dam1, Chieu_cao_dam2, Ban_rong_dam2, Chieu_cao_dam3, Ban_rong_dam3 As Decimal
                            Chieu_cao_dam1 = CDec(Sdata(3)) / 1000
                            Ban_rong_dam1 = CDec(Sdata(4)) / 1000
                            Chieu_cao_dam2 = CDec(Sdata(5)) / 1000
                            Ban_rong_dam2 = CDec(Sdata(6)) / 1000
                            Chieu_cao_dam3 = CDec(Sdata(7)) / 1000
                            Ban_rong_dam3 = CDec(Sdata(8)) / 1000
                            'Tinh tiet dien dam
                            vTiet_Dien_Dam = "DẦM D"
                            'Tinh thu tu vat lieu
                            vDT_Beton_Dam = "(" & Chieu_cao_dam1 & "*" & Ban_rong_dam1 & "+" & Chieu_cao_dam2 & "*" & Ban_rong_dam2 & "+" & Chieu_cao_dam3 & "*" & Ban_rong_dam3 & ")*" & Ban_rong_dam & " = " & Round((Chieu_cao_dam1 * Ban_rong_dam1 + Chieu_cao_dam2 * Ban_rong_dam2 + Chieu_cao_dam3 * Ban_rong_dam3) * Ban_rong_dam, 3)
                            vThe_Tich_Ben_Tong = Round((Chieu_cao_dam1 * Ban_rong_dam1 + Chieu_cao_dam2 * Ban_rong_dam2 + Chieu_cao_dam3 * Ban_rong_dam3) * Ban_rong_dam, 3)
                            vDTich_Veach_cot = "(" & Chieu_cao_dam1 & "+" & Chieu_cao_dam2 & "+" & Chieu_cao_dam3 & ")*" & Ban_rong_dam & " = " & Round((Chieu_cao_dam1 + Chieu_cao_dam2 + Chieu_cao_dam3) * Ban_rong_dam, 3)
                            vThe_tich_vach_cot = 2 & "*(" & Chieu_cao_dam1 & "*" & Ban_rong_dam1 & "+" & Chieu_cao_dam2 & "*" & Ban_rong_dam2 & "+" & Chieu_cao_dam3 & "*" & Ban_rong_dam3 & ") = " & Round(2 * (Chieu_cao_dam1 * Ban_rong_dam1 + Chieu_cao_dam2 * Ban_rong_dam2 + Chieu_cao_dam3 * Ban_rong_dam3), 3)
                            vTrong_luong_thep = Round(2 * (Chieu_cao_dam1 * Ban_rong_dam1 + Chieu_cao_dam2 * Ban_rong_dam2 + Chieu_cao_dam3 * Ban_rong_dam3), 3) + Round((Chieu_cao_dam1 + Chieu_cao_dam2 + Chieu_cao_dam3) * Ban_rong_dam, 3)
                            vTen_ky_hieu = Round(Chieu_dai_dam, 3) & " = " & Round(Chieu_dai_dam, 3)
                            vChieu_dai_dam = Round(Chieu_dai_dam, 3)
                        ElseIf Ban_sao_Dam = 4 Then
                            ' Four pairs, Sdata(3) to Sdata(10); a shorter string makes the
                            ' missing assignments fail, and On Error Resume Next skips them.
                            Dim Chieu_cao_dam1, Ban_rong_dam1, Chieu_cao_dam2, Ban_rong_dam2, Chieu_cao_dam3, Ban_rong_dam3, Chieu_cao_dam4, Ban_rong_dam4 As Decimal
                            Chieu_cao_dam1 = CDec(Sdata(3)) / 1000
                            Ban_rong_dam1 = CDec(Sdata(4)) / 1000
                            Chieu_cao_dam2 = CDec(Sdata(5)) / 1000
                            Ban_rong_dam2 = CDec(Sdata(6)) / 1000
                            Chieu_cao_dam3 = CDec(Sdata(7)) / 1000
                            Ban_rong_dam3 = CDec(Sdata(8)) / 1000
                            Chieu_cao_dam4 = CDec(Sdata(9)) / 1000
                            Ban_rong_dam4 = CDec(Sdata(10)) / 1000
                            'Tinh tiet dien dam
                            vTiet_Dien_Dam = "DẦM D"
                            'Tinh thu tu vat lieu
                            vDT_Beton_Dam = "(" & Chieu_cao_dam1 & "*" & Ban_rong_dam1 & "+" & Chieu_cao_dam2 & "*" & Ban_rong_dam2 & "+" & Chieu_cao_dam3 & "*" & Ban_rong_dam3 & "+" & Chieu_cao_dam4 & "*" & Ban_rong_dam4 & ")*" & Ban_rong_dam & " = " & Round((Chieu_cao_dam1 * Ban_rong_dam1 + Chieu_cao_dam2 * Ban_rong_dam2 + Chieu_cao_dam3 * Ban_rong_dam3 + Chieu_cao_dam4 * Ban_rong_dam4) * Ban_rong_dam, 3)
                            vThe_Tich_Ben_Tong = Round((Chieu_cao_dam1 * Ban_rong_dam1 + Chieu_cao_dam2 * Ban_rong_dam2 + Chieu_cao_dam3 * Ban_rong_dam3 + Chieu_cao_dam4 * Ban_rong_dam4) * Ban_rong_dam, 3)
                            vDTich_Veach_cot = "(" & Chieu_cao_dam1 & "+" & Chieu_cao_dam2 & "+" & Chieu_cao_dam3 & "+" & Chieu_cao_dam4 & ")*" & Ban_rong_dam & " = " & Round((Chieu_cao_dam1 + Chieu_cao_dam2 + Chieu_cao_dam3 + Chieu_cao_dam4) * Ban_rong_dam, 3)
                            vThe_tich_vach_cot = 2 & "*(" & Chieu_cao_dam1 & "*" & Ban_rong_dam1 & "+" & Chieu_cao_dam2 & "*" & Ban_rong_dam2 & "+" & Chieu_cao_dam3 & "*" & Ban_rong_dam3 & "+" & Chieu_cao_dam4 & "*" & Ban_rong_dam4 & ") = " & Round(2 * (Chieu_cao_dam1 * Ban_rong_dam1 + Chieu_cao_dam2 * Ban_rong_dam2 + Chieu_cao_dam3 * Ban_rong_dam3 + Chieu_cao_dam4 * Ban_rong_dam4), 3)
                            vTrong_luong_thep = Round(2 * (Chieu_cao_dam1 * Ban_rong_dam1 + Chieu_cao_dam2 * Ban_rong_dam2 + Chieu_cao_dam3 * Ban_rong_dam3 + Chieu_cao_dam4 * Ban_rong_dam4), 3) + Round((Chieu_cao_dam1 + Chieu_cao_dam2 + Chieu_cao_dam3 + Chieu_cao_dam4) * Ban_rong_dam, 3)
                            vTen_ky_hieu = Round(Chieu_dai_dam, 3) & " = " & Round(Chieu_dai_dam, 3)
                            vChieu_dai_dam = Round(Chieu_dai_dam, 3)
                        ElseIf Ban_sao_Dam = 5 Then
                            ' Five pairs, Sdata(3) to Sdata(12); text and totals are built exactly
                            ' as in the smaller cases.
                            Dim Chieu_cao_dam1, Ban_rong_dam1, Chieu_cao_dam2, Ban_rong_dam2, Chieu_cao_dam3, Ban_rong_dam3, Chieu_cao_dam4, Ban_rong_dam4, Chieu_cao_dam5, Ban_rong_dam5 As Decimal
                            Chieu_cao_dam1 = CDec(Sdata(3)) / 1000
                            Ban_rong_dam1 = CDec(Sdata(4)) / 1000
                            Chieu_cao_dam2 = CDec(Sdata(5)) / 1000
                            Ban_rong_dam2 = CDec(Sdata(6)) / 1000
                            Chieu_cao_dam3 = CDec(Sdata(7)) / 1000
                            Ban_rong_dam3 = CDec(Sdata(8)) / 1000
                            Chieu_cao_dam4 = CDec(Sdata(9)) / 1000
                            Ban_rong_dam4 = CDec(Sdata(10)) / 1000
                            Chieu_cao_dam5 = CDec(Sdata(11)) / 1000
                            Ban_rong_dam5 = CDec(Sdata(12)) / 1000
                            'Tinh tiet dien dam
                            vTiet_Dien_Dam = "DẦM D"
                            'Tinh thu tu vat lieu
                            vDT_Beton_Dam = "(" & Chieu_cao_dam1 & "*" & Ban_rong_dam1 & "+" & Chieu_cao_dam2 & "*" & Ban_rong_dam2 & "+" & Chieu_cao_dam3 & "*" & Ban_rong_dam3 & "+" & Chieu_cao_dam4 & "*" & Ban_rong_dam4 & "+" & Chieu_cao_dam5 & "*" & Ban_rong_dam5 & ")*" & Ban_rong_dam & " = " & Round((Chieu_cao_dam1 * Ban_rong_dam1 + Chieu_cao_dam2 * Ban_rong_dam2 + Chieu_cao_dam3 * Ban_rong_dam3 + Chieu_cao_dam4 * Ban_rong_dam4 + Chieu_cao_dam5 * Ban_rong_dam5) * Ban_rong_dam, 3)
                            vThe_Tich_Ben_Tong = Round((Chieu_cao_dam1 * Ban_rong_dam1 + Chieu_cao_dam2 * Ban_rong_dam2 + Chieu_cao_dam3 * Ban_rong_dam3 + Chieu_cao_dam4 * Ban_rong_dam4 + Chieu_cao_dam5 * Ban_rong_dam5) * Ban_rong_dam, 3)
                            vDTich_Veach_cot = "(" & Chieu_cao_dam1 & "+" & Chieu_cao_dam2 & "+" & Chieu_cao_dam3 & "+" & Chieu_cao_dam4 & "+" & Chieu_cao_dam5 & ")*" & Ban_rong_dam & " = " & Round((Chieu_cao_dam1 + Chieu_cao_dam2 + Chieu_cao_dam3 + Chieu_cao_dam4 + Chieu_cao_dam5) * Ban_rong_dam, 3)
                            vThe_tich_vach_cot = 2 & "*(" & Chieu_cao_dam1 & "*" & Ban_rong_dam1 & "+" & Chieu_cao_dam2 & "*" & Ban_rong_dam2 & "+" & Chieu_cao_dam3 & "*" & Ban_rong_dam3 & "+" & Chieu_cao_dam4 & "*" & Ban_rong_dam4 & "+" & Chieu_cao_dam5 & "*" & Ban_rong_dam5 & ") = " & Round(2 * (Chieu_cao_dam1 * Ban_rong_dam1 + Chieu_cao_dam2 * Ban_rong_dam2 + Chieu_cao_dam3 * Ban_rong_dam3 + Chieu_cao_dam4 * Ban_rong_dam4 + Chieu_cao_dam5 * Ban_rong_dam5), 3)
                            vTrong_luong_thep = Round(2 * (Chieu_cao_dam1 * Ban_rong_dam1 + Chieu_cao_dam2 * Ban_rong_dam2 + Chieu_cao_dam3 * Ban_rong_dam3 + Chieu_cao_dam4 * Ban_rong_dam4 + Chieu_cao_dam5 * Ban_rong_dam5), 3) + Round((Chieu_cao_dam1 + Chieu_cao_dam2 + Chieu_cao_dam3 + Chieu_cao_dam4 + Chieu_cao_dam5) * Ban_rong_dam, 3)
                            vTen_ky_hieu = Round(Chieu_dai_dam, 3) & " = " & Round(Chieu_dai_dam, 3)
                            vChieu_dai_dam = Round(Chieu_dai_dam, 3)
                        ElseIf Ban_sao_Dam = 6 Then
                            ' Six pairs, Sdata(3) to Sdata(14).
                            Dim Chieu_cao_dam1, Ban_rong_dam1, Chieu_cao_dam2, Ban_rong_dam2, Chieu_cao_dam3, Ban_rong_dam3, Chieu_cao_dam4, Ban_rong_dam4, Chieu_cao_dam5, Ban_rong_dam5, Chieu_cao_dam6, Ban_rong_dam6 As Decimal
                            Chieu_cao_dam1 = CDec(Sdata(3)) / 1000
                            Ban_rong_dam1 = CDec(Sdata(4)) / 1000
                            Chieu_cao_dam2 = CDec(Sdata(5)) / 1000
                            Ban_rong_dam2 = CDec(Sdata(6)) / 1000
                            Chieu_cao_dam3 = CDec(Sdata(7)) / 1000
                            Ban_rong_dam3 = CDec(Sdata(8)) / 1000
                            Chieu_cao_dam4 = CDec(Sdata(9)) / 1000
                            Ban_rong_dam4 = CDec(Sdata(10)) / 1000
                            Chieu_cao_dam5 = CDec(Sdata(11)) / 1000
                            Ban_rong_dam5 = CDec(Sdata(12)) / 1000
                            Chieu_cao_dam6 = CDec(Sdata(13)) / 1000
                            Ban_rong_dam6 = CDec(Sdata(14)) / 1000
                            'Tinh tiet dien dam
                            vTiet_Dien_Dam = "DẦM D"
                            'Tinh thu tu vat lieu
                            vDT_Beton_Dam = "(" & Chieu_cao_dam1 & "*" & Ban_rong_dam1 & "+" & Chieu_cao_dam2 & "*" & Ban_rong_dam2 & "+" & Chieu_cao_dam3 & "*" & Ban_rong_dam3 & "+" & Chieu_cao_dam4 & "*" & Ban_rong_dam4 & "+" & Chieu_cao_dam5 & "*" & Ban_rong_dam5 & "+" & Chieu_cao_dam6 & "*" & Ban_rong_dam6 & ")*" & Ban_rong_dam & " = " & Round((Chieu_cao_dam1 * Ban_rong_dam1 + Chieu_cao_dam2 * Ban_rong_dam2 + Chieu_cao_dam3 * Ban_rong_dam3 + Chieu_cao_dam4 * Ban_rong_dam4 + Chieu_cao_dam5 * Ban_rong_dam5 + Chieu_cao_dam6 * Ban_rong_dam6) * Ban_rong_dam, 3)
                            vThe_Tich_Ben_Tong = Round((Chieu_cao_dam1 * Ban_rong_dam1 + Chieu_cao_dam2 * Ban_rong_dam2 + Chieu_cao_dam3 * Ban_rong_dam3 + Chieu_cao_dam4 * Ban_rong_dam4 + Chieu_cao_dam5 * Ban_rong_dam5 + Chieu_cao_dam6 * Ban_rong_dam6) * Ban_rong_dam, 3)
                            vDTich_Veach_cot = "(" & Chieu_cao_dam1 & "+" & Chieu_cao_dam2 & "+" & Chieu_cao_dam3 & "+" & Chieu_cao_dam4 & "+" & Chieu_cao_dam5 & "+" & Chieu_cao_dam6 & ")*" & Ban_rong_dam & " = " & Round((Chieu_cao_dam1 + Chieu_cao_dam2 + Chieu_cao_dam3 + Chieu_cao_dam4 + Chieu_cao_dam5 + Chieu_cao_dam6) * Ban_rong_dam, 3)
                            vThe_tich_vach_cot = 2 & "*(" & Chieu_cao_dam1 & "*" & Ban_rong_dam1 & "+" & Chieu_cao_dam2 & "*" & Ban_rong_dam2 & "+" & Chieu_cao_dam3 & "*" & Ban_rong_dam3 & "+" & Chieu_cao_dam4 & "*" & Ban_rong_dam4 & "+" & Chieu_cao_dam5 & "*" & Ban_rong_dam5 & "+" & Chieu_cao_dam6 & "*" & Ban_rong_dam6 & ") = " & Round(2 * (Chieu_cao_dam1 * Ban_rong_dam1 + Chieu_cao_dam2 * Ban_rong_dam2 + Chieu_cao_dam3 * Ban_rong_dam3 + Chieu_cao_dam4 * Ban_rong_dam4 + Chieu_cao_dam5 * Ban_rong_dam5 + Chieu_cao_dam6 * Ban_rong_dam6), 3)
                            vTrong_luong_thep = Round(2 * (Chieu_cao_dam1 * Ban_rong_dam1 + Chieu_cao_dam2 * Ban_rong_dam2 + Chieu_cao_dam3 * Ban_rong_dam3 + Chieu_cao_dam4 * Ban_rong_dam4 + Chieu_cao_dam5 * Ban_rong_dam5 + Chieu_cao_dam6 * Ban_rong_dam6), 3) + Round((Chieu_cao_dam1 + Chieu_cao_dam2 + Chieu_cao_dam3 + Chieu_cao_dam4 + Chieu_cao_dam5 + Chieu_cao_dam6) * Ban_rong_dam, 3)
                            vTen_ky_hieu = Round(Chieu_dai_dam, 3) & " = " & Round(Chieu_dai_dam, 3)
                            vChieu_dai_dam = Round(Chieu_dai_dam, 3)
                        ElseIf Ban_sao_Dam = 7 Then
                            ' Seven pairs, Sdata(3) to Sdata(16).
                            Dim Chieu_cao_dam1, Ban_rong_dam1, Chieu_cao_dam2, Ban_rong_dam2, Chieu_cao_dam3, Ban_rong_dam3, Chieu_cao_dam4, Ban_rong_dam4, Chieu_cao_dam5, Ban_rong_dam5, Chieu_cao_dam6, Ban_rong_dam6, Chieu_cao_dam7, Ban_rong_dam7 As Decimal
                            Chieu_cao_dam1 = CDec(Sdata(3)) / 1000
                            Ban_rong_dam1 = CDec(Sdata(4)) / 1000
                            Chieu_cao_dam2 = CDec(Sdata(5)) / 1000
                            Ban_rong_dam2 = CDec(Sdata(6)) / 1000
                            Chieu_cao_dam3 = CDec(Sdata(7)) / 1000
                            Ban_rong_dam3 = CDec(Sdata(8)) / 1000
                            Chieu_cao_dam4 = CDec(Sdata(9)) / 1000
                            Ban_rong_dam4 = CDec(Sdata(10)) / 1000
                            Chieu_cao_dam5 = CDec(Sdata(11)) / 1000
                            Ban_rong_dam5 = CDec(Sdata(12)) / 1000
                            Chieu_cao_dam6 = CDec(Sdata(13)) / 1000
                            Ban_rong_dam6 = CDec(Sdata(14)) / 1000
                            Chieu_cao_dam7 = CDec(Sdata(15)) / 1000
                            Ban_rong_dam7 = CDec(Sdata(16)) / 1000

                            'Tinh tiet dien dam
                            vTiet_Dien_Dam = "DẦM D"
                            'Tinh thu tu vat lieu
                            vDT_Beton_Dam = "(" & Chieu_cao_dam1 & "*" & Ban_rong_dam1 & "+" & Chieu_cao_dam2 & "*" & Ban_rong_dam2 & "+" & Chieu_cao_dam3 & "*" & Ban_rong_dam3 & "+" & Chieu_cao_dam4 & "*" & Ban_rong_dam4 & "+" & Chieu_cao_dam5 & "*" & Ban_rong_dam5 & "+" & Chieu_cao_dam6 & "*" & Ban_rong_dam6 & "+" & Chieu_cao_dam7 & "*" & Ban_rong_dam7 & ")*" & Ban_rong_dam & " = " & Round((Chieu_cao_dam1 * Ban_rong_dam1 + Chieu_cao_dam2 * Ban_rong_dam2 + Chieu_cao_dam3 * Ban_rong_dam3 + Chieu_cao_dam4 * Ban_rong_dam4 + Chieu_cao_dam5 * Ban_rong_dam5 + Chieu_cao_dam6 * Ban_rong_dam6 + Chieu_cao_dam7 * Ban_rong_dam7) * Ban_rong_dam, 3)
                            vThe_Tich_Ben_Tong = Round((Chieu_cao_dam1 * Ban_rong_dam1 + Chieu_cao_dam2 * Ban_rong_dam2 + Chieu_cao_dam3 * Ban_rong_dam3 + Chieu_cao_dam4 * Ban_rong_dam4 + Chieu_cao_dam5 * Ban_rong_dam5 + Chieu_cao_dam6 * Ban_rong_dam6 + Chieu_cao_dam7 * Ban_rong_dam7) * Ban_rong_dam, 3)
                            vDTich_Veach_cot = "(" & Chieu_cao_dam1 & "+" & Chieu_cao_dam2 & "+" & Chieu_cao_dam3 & "+" & Chieu_cao_dam4 & "+" & Chieu_cao_dam5 & "+" & Chieu_cao_dam6 & "+" & Chieu_cao_dam7 & ")*" & Ban_rong_dam & " = " & Round((Chieu_cao_dam1 + Chieu_cao_dam2 + Chieu_cao_dam3 + Chieu_cao_dam4 + Chieu_cao_dam5 + Chieu_cao_dam6 + Chieu_cao_dam7) * Ban_rong_dam, 3)
                            vThe_tich_vach_cot = 2 & "*(" & Chieu_cao_dam1 & "*" & Ban_rong_dam1 & "+" & Chieu_cao_dam2 & "*" & Ban_rong_dam2 & "+" & Chieu_cao_dam3 & "*" & Ban_rong_dam3 & "+" & Chieu_cao_dam4 & "*" & Ban_rong_dam4 & "+" & Chieu_cao_dam5 & "*" & Ban_rong_dam5 & "+" & Chieu_cao_dam6 & "*" & Ban_rong_dam6 & "+" & Chieu_cao_dam7 & "*" & Ban_rong_dam7 & ") = " & Round(2 * (Chieu_cao_dam1 * Ban_rong_dam1 + Chieu_cao_dam2 * Ban_rong_dam2 + Chieu_cao_dam3 * Ban_rong_dam3 + Chieu_cao_dam4 * Ban_rong_dam4 + Chieu_cao_dam5 * Ban_rong_dam5 + Chieu_cao_dam6 * Ban_rong_dam6 + Chieu_cao_dam7 * Ban_rong_dam7), 3)
                            vTrong_luong_thep = Round(2 * (Chieu_cao_dam1 * Ban_rong_dam1 + Chieu_cao_dam2 * Ban_rong_dam2 + Chieu_cao_dam3 * Ban_rong_dam3 + Chieu_cao_dam4 * Ban_rong_dam4 + Chieu_cao_dam5 * Ban_rong_dam5 + Chieu_cao_dam6 * Ban_rong_dam6 + Chieu_cao_dam7 * Ban_rong_dam7), 3) + Round((Chieu_cao_dam1 + Chieu_cao_dam2 + Chieu_cao_dam3 + Chieu_cao_dam4 + Chieu_cao_dam5 + Chieu_cao_dam6 + Chieu_cao_dam7) * Ban_rong_dam, 3)
                            vTen_ky_hieu = Round(Chieu_dai_dam, 3) & " = " & Round(Chieu_dai_dam, 3)
                            vChieu_dai_dam = Round(Chieu_dai_dam, 3)
                        ElseIf Ban_sao_Dam = 8 Then
                            ' Eight pairs, Sdata(3) to Sdata(18).
                            Dim Chieu_cao_dam1, Ban_rong_dam1, Chieu_cao_dam2, Ban_rong_dam2, Chieu_cao_dam3, Ban_rong_dam3, Chieu_cao_dam4, Ban_rong_dam4, Chieu_cao_dam5, Ban_rong_dam5, Chieu_cao_dam6, Ban_rong_dam6, Chieu_cao_dam7, Ban_rong_dam7, Chieu_cao_dam8, Ban_rong_dam8 As Decimal
                            Chieu_cao_dam1 = CDec(Sdata(3)) / 1000
                            Ban_rong_dam1 = CDec(Sdata(4)) / 1000
                            Chieu_cao_dam2 = CDec(Sdata(5)) / 1000
                            Ban_rong_dam2 = CDec(Sdata(6)) / 1000
                            Chieu_cao_dam3 = CDec(Sdata(7)) / 1000
                            Ban_rong_dam3 = CDec(Sdata(8)) / 1000
                            Chieu_cao_dam4 = CDec(Sdata(9)) / 1000
                            Ban_rong_dam4 = CDec(Sdata(10)) / 1000
                            Chieu_cao_dam5 = CDec(Sdata(11)) / 1000
                            Ban_rong_dam5 = CDec(Sdata(12)) / 1000
                            Chieu_cao_dam6 = CDec(Sdata(13)) / 1000
                            Ban_rong_dam6 = CDec(Sdata(14)) / 1000
                            Chieu_cao_dam7 = CDec(Sdata(15)) / 1000
                            Ban_rong_dam7 = CDec(Sdata(16)) / 1000
                            Chieu_cao_dam8 = CDec(Sdata(17)) / 1000
                            Ban_rong_dam8 = CDec(Sdata(18)) / 1000

                            'Tinh tiet dien dam
                            vTiet_Dien_Dam = "DẦM D"
                            'Tinh thu tu vat lieu
                            vDT_Beton_Dam = "(" & Chieu_cao_dam1 & "*" & Ban_rong_dam1 & "+" & Chieu_cao_dam2 & "*" & Ban_rong_dam2 & "+" & Chieu_cao_dam3 & "*" & Ban_rong_dam3 & "+" & Chieu_cao_dam4 & "*" & Ban_rong_dam4 & "+" & Chieu_cao_dam5 & "*" & Ban_rong_dam5 & "+" & Chieu_cao_dam6 & "*" & Ban_rong_dam6 & "+" & Chieu_cao_dam7 & "*" & Ban_rong_dam7 & "+" & Chieu_cao_dam8 & "*" & Ban_rong_dam8 & ")*" & Ban_rong_dam & " = " & Round((Chieu_cao_dam1 * Ban_rong_dam1 + Chieu_cao_dam2 * Ban_rong_dam2 + Chieu_cao_dam3 * Ban_rong_dam3 + Chieu_cao_dam4 * Ban_rong_dam4 + Chieu_cao_dam5 * Ban_rong_dam5 + Chieu_cao_dam6 * Ban_rong_dam6 + Chieu_cao_dam7 * Ban_rong_dam7 + Chieu_cao_dam8 * Ban_rong_dam8) * Ban_rong_dam, 3)
                            vThe_Tich_Ben_Tong = Round((Chieu_cao_dam1 * Ban_rong_dam1 + Chieu_cao_dam2 * Ban_rong_dam2 + Chieu_cao_dam3 * Ban_rong_dam3 + Chieu_cao_dam4 * Ban_rong_dam4 + Chieu_cao_dam5 * Ban_rong_dam5 + Chieu_cao_dam6 * Ban_rong_dam6 + Chieu_cao_dam7 * Ban_rong_dam7 + Chieu_cao_dam8 * Ban_rong_dam8) * Ban_rong_dam, 3)
                            vDTich_Veach_cot = "(" & Chieu_cao_dam1 & "+" & Chieu_cao_dam2 & "+" & Chieu_cao_dam3 & "+" & Chieu_cao_dam4 & "+" & Chieu_cao_dam5 & "+" & Chieu_cao_dam6 & "+" & Chieu_cao_dam7 & "+" & Chieu_cao_dam8 & ")*" & Ban_rong_dam & " = " & Round((Chieu_cao_dam1 + Chieu_cao_dam2 + Chieu_cao_dam3 + Chieu_cao_dam4 + Chieu_cao_dam5 + Chieu_cao_dam6 + Chieu_cao_dam7 + Chieu_cao_dam8) * Ban_rong_dam, 3)
                            vThe_tich_vach_cot = 2 & "*(" & Chieu_cao_dam1 & "*" & Ban_rong_dam1 & "+" & Chieu_cao_dam2 & "*" & Ban_rong_dam2 & "+" & Chieu_cao_dam3 & "*" & Ban_rong_dam3 & "+" & Chieu_cao_dam4 & "*" & Ban_rong_dam4 & "+" & Chieu_cao_dam5 & "*" & Ban_rong_dam5 & "+" & Chieu_cao_dam6 & "*" & Ban_rong_dam6 & "+" & Chieu_cao_dam7 & "*" & Ban_rong_dam7 & "+" & Chieu_cao_dam8 & "*" & Ban_rong_dam8 & ") = " & Round(2 * (Chieu_cao_dam1 * Ban_rong_dam1 + Chieu_cao_dam2 * Ban_rong_dam2 + Chieu_cao_dam3 * Ban_rong_dam3 + Chieu_cao_dam4 * Ban_rong_dam4 + Chieu_cao_dam5 * Ban_rong_dam5 + Chieu_cao_dam6 * Ban_rong_dam6 + Chieu_cao_dam7 * Ban_rong_dam7 + Chieu_cao_dam8 * Ban_rong_dam8), 3)
                            vTrong_luong_thep = Round(2 * (Chieu_cao_dam1 * Ban_rong_dam1 + Chieu_cao_dam2 * Ban_rong_dam2 + Chieu_cao_dam3 * Ban_rong_dam3 + Chieu_cao_dam4 * Ban_rong_dam4 + Chieu_cao_dam5 * Ban_rong_dam5 + Chieu_cao_dam6 * Ban_rong_dam6 + Chieu_cao_dam7 * Ban_rong_dam7 + Chieu_cao_dam8 * Ban_rong_dam8), 3) + Round((Chieu_cao_dam1 + Chieu_cao_dam2 + Chieu_cao_dam3 + Chieu_cao_dam4 + Chieu_cao_dam5 + Chieu_cao_dam6 + Chieu_cao_dam7 + Chieu_cao_dam8) * Ban_rong_dam, 3)
                            vTen_ky_hieu = Round(Chieu_dai_dam, 3) & " = " & Round(Chieu_dai_dam, 3)
                            vChieu_dai_dam = Round(Chieu_dai_dam, 3)
                        ElseIf Ban_sao_Dam = 9 Then
                            ' Nine pairs, Sdata(3) to Sdata(20).
                            Dim Chieu_cao_dam1, Ban_rong_dam1, Chieu_cao_dam2, Ban_rong_dam2, Chieu_cao_dam3, Ban_rong_dam3, Chieu_cao_dam4, Ban_rong_dam4, Chieu_cao_dam5, Ban_rong_dam5, Chieu_cao_dam6, Ban_rong_dam6, Chieu_cao_dam7, Ban_rong_dam7, Chieu_cao_dam8, Ban_rong_dam8, Chieu_cao_dam9, Ban_rong_dam9 As Decimal
                            Chieu_cao_dam1 = CDec(Sdata(3)) / 1000
                            Ban_rong_dam1 = CDec(Sdata(4)) / 1000
                            Chieu_cao_dam2 = CDec(Sdata(5)) / 1000
                            Ban_rong_dam2 = CDec(Sdata(6)) / 1000
                            Chieu_cao_dam3 = CDec(Sdata(7)) / 1000
                            Ban_rong_dam3 = CDec(Sdata(8)) / 1000
                            Chieu_cao_dam4 = CDec(Sdata(9)) / 1000
                            Ban_rong_dam4 = CDec(Sdata(10)) / 1000
                            Chieu_cao_dam5 = CDec(Sdata(11)) / 1000
                            Ban_rong_dam5 = CDec(Sdata(12)) / 1000
                            Chieu_cao_dam6 = CDec(Sdata(13)) / 1000
                            Ban_rong_dam6 = CDec(Sdata(14)) / 1000
                            Chieu_cao_dam7 = CDec(Sdata(15)) / 1000
                            Ban_rong_dam7 = CDec(Sdata(16)) / 1000
                            Chieu_cao_dam8 = CDec(Sdata(17)) / 1000
                            Ban_rong_dam8 = CDec(Sdata(18)) / 1000
                            Chieu_cao_dam9 = CDec(Sdata(19)) / 1000
                            Ban_rong_dam9 = CDec(Sdata(20)) / 1000

                            'Tinh tiet dien dam
                            vTiet_Dien_Dam = "DẦM D"
                            'Tinh thu tu vat lieu
                            vDT_Beton_Dam = "(" & Chieu_cao_dam1 & "*" & Ban_rong_dam1 & "+" & Chieu_cao_dam2 & "*" & Ban_rong_dam2 & "+" & Chieu_cao_dam3 & "*" & Ban_rong_dam3 & "+" & Chieu_cao_dam4 & "*" & Ban_rong_dam4 & "+" & Chieu_cao_dam5 & "*" & Ban_rong_dam5 & "+" & Chieu_cao_dam6 & "*" & Ban_rong_dam6 & "+" & Chieu_cao_dam7 & "*" & Ban_rong_dam7 & "+" & Chieu_cao_dam8 & "*" & Ban_rong_dam8 & "+" & Chieu_cao_dam9 & "*" & Ban_rong_dam9 & ")*" & Ban_rong_dam & " = " & Round((Chieu_cao_dam1 * Ban_rong_dam1 + Chieu_cao_dam2 * Ban_rong_dam2 + Chieu_cao_dam3 * Ban_rong_dam3 + Chieu_cao_dam4 * Ban_rong_dam4 + Chieu_cao_dam5 * Ban_rong_dam5 + Chieu_cao_dam6 * Ban_rong_dam6 + Chieu_cao_dam7 * Ban_rong_dam7 + Chieu_cao_dam8 * Ban_rong_dam8 + Chieu_cao_dam9 * Ban_rong_dam9) * Ban_rong_dam, 3)
                            vThe_Tich_Ben_Tong = Round((Chieu_cao_dam1 * Ban_rong_dam1 + Chieu_cao_dam2 * Ban_rong_dam2 + Chieu_cao_dam3 * Ban_rong_dam3 + Chieu_cao_dam4 * Ban_rong_dam4 + Chieu_cao_dam5 * Ban_rong_dam5 + Chieu_cao_dam6 * Ban_rong_dam6 + Chieu_cao_dam7 * Ban_rong_dam7 + Chieu_cao_dam8 * Ban_rong_dam8 + Chieu_cao_dam9 * Ban_rong_dam9) * Ban_rong_dam, 3)
                            vDTich_Veach_cot = "(" & Chieu_cao_dam1 & "+" & Chieu_cao_dam2 & "+" & Chieu_cao_dam3 & "+" & Chieu_cao_dam4 & "+" & Chieu_cao_dam5 & "+" & Chieu_cao_dam6 & "+" & Chieu_cao_dam7 & "+" & Chieu_cao_dam8 & "+" & Chieu_cao_dam9 & ")*" & Ban_rong_dam & " = " & Round((Chieu_cao_dam1 + Chieu_cao_dam2 + Chieu_cao_dam3 + Chieu_cao_dam4 + Chieu_cao_dam5 + Chieu_cao_dam6 + Chieu_cao_dam7 + Chieu_cao_dam8 + Chieu_cao_dam9) * Ban_rong_dam, 3)
                            vThe_tich_vach_cot = 2 & "*(" & Chieu_cao_dam1 & "*" & Ban_rong_dam1 & "+" & Chieu_cao_dam2 & "*" & Ban_rong_dam2 & "+" & Chieu_cao_dam3 & "*" & Ban_rong_dam3 & "+" & Chieu_cao_dam4 & "*" & Ban_rong_dam4 & "+" & Chieu_cao_dam5 & "*" & Ban_rong_dam5 & "+" & Chieu_cao_dam6 & "*" & Ban_rong_dam6 & "+" & Chieu_cao_dam7 & "*" & Ban_rong_dam7 & "+" & Chieu_cao_dam8 & "*" & Ban_rong_dam8 & "+" & Chieu_cao_dam9 & "*" & Ban_rong_dam9 & ") = " & Round(2 * (Chieu_cao_dam1 * Ban_rong_dam1 + Chieu_cao_dam2 * Ban_rong_dam2 + Chieu_cao_dam3 * Ban_rong_dam3 + Chieu_cao_dam4 * Ban_rong_dam4 + Chieu_cao_dam5 * Ban_rong_dam5 + Chieu_cao_dam6 * Ban_rong_dam6 + Chieu_cao_dam7 * Ban_rong_dam7 + Chieu_cao_dam8 * Ban_rong_dam8 + Chieu_cao_dam9 * Ban_rong_dam9), 3)
                            vTrong_luong_thep = Round(2 * (Chieu_cao_dam1 * Ban_rong_dam1 + Chieu_cao_dam2 * Ban_rong_dam2 + Chieu_cao_dam3 * Ban_rong_dam3 + Chieu_cao_dam4 * Ban_rong_dam4 + Chieu_cao_dam5 * Ban_rong_dam5 + Chieu_cao_dam6 * Ban_rong_dam6 + Chieu_cao_dam7 * Ban_rong_dam7 + Chieu_cao_dam8 * Ban_rong_dam8 + Chieu_cao_dam9 * Ban_rong_dam9), 3) + Round((Chieu_cao_dam1 + Chieu_cao_dam2 + Chieu_cao_dam3 + Chieu_cao_dam4 + Chieu_cao_dam5 + Chieu_cao_dam6 + Chieu_cao_dam7 + Chieu_cao_dam8 + Chieu_cao_dam9) * Ban_rong_dam, 3)
                            vTen_ky_hieu = Round(Chieu_dai_dam, 3) & " = " & Round(Chieu_dai_dam, 3)
                            vChieu_dai_dam = Round(Chieu_dai_dam, 3)
                        ElseIf Ban_sao_Dam = 10 Then
                            ' Ten pairs, the largest count handled, read from Sdata(3) to
                            ' Sdata(22), so the string needs 23 fields.
                            Dim Chieu_cao_dam1, Ban_rong_dam1, Chieu_cao_dam2, Ban_rong_dam2, Chieu_cao_dam3, Ban_rong_dam3, Chieu_cao_dam4, Ban_rong_dam4, Chieu_cao_dam5, Ban_rong_dam5, Chieu_cao_dam6, Ban_rong_dam6, Chieu_cao_dam7, Ban_rong_dam7, Chieu_cao_dam8, Ban_rong_dam8, Chieu_cao_dam9, Ban_rong_dam9, Chieu_cao_dam10, Ban_rong_dam10 As Decimal
                            Chieu_cao_dam1 = CDec(Sdata(3)) / 1000
                            Ban_rong_dam1 = CDec(Sdata(4)) / 1000
                            Chieu_cao_dam2 = CDec(Sdata(5)) / 1000
                            Ban_rong_dam2 = CDec(Sdata(6)) / 1000
                            Chieu_cao_dam3 = CDec(Sdata(7)) / 1000
                            Ban_rong_dam3 = CDec(Sdata(8)) / 1000
                            Chieu_cao_dam4 = CDec(Sdata(9)) / 1000
                            Ban_rong_dam4 = CDec(Sdata(10)) / 1000
                            Chieu_cao_dam5 = CDec(Sdata(11)) / 1000
                            Ban_rong_dam5 = CDec(Sdata(12)) / 1000
                            Chieu_cao_dam6 = CDec(Sdata(13)) / 1000
                            Ban_rong_dam6 = CDec(Sdata(14)) / 1000
                            Chieu_cao_dam7 = CDec(Sdata(15)) / 1000
                            Ban_rong_dam7 = CDec(Sdata(16)) / 1000
                            Chieu_cao_dam8 = CDec(Sdata(17)) / 1000
                            Ban_rong_dam8 = CDec(Sdata(18)) / 1000
                            Chieu_cao_dam9 = CDec(Sdata(19)) / 1000
                            Ban_rong_dam9 = CDec(Sdata(20)) / 1000
                            Chieu_cao_dam10 = CDec(Sdata(21)) / 1000
                            Ban_rong_dam10 = CDec(Sdata(22)) / 1000

                            'Tinh tiet dien dam
                            vTiet_Dien_Dam = "DẦM D"
                            'Tinh thu tu vat lieu
                            vDT_Beton_Dam = "(" & Chieu_cao_dam1 & "*" & Ban_rong_dam1 & "+" & Chieu_cao_dam2 & "*" & Ban_rong_dam2 & "+" & Chieu_cao_dam3 & "*" & Ban_rong_dam3 & "+" & Chieu_cao_dam4 & "*" & Ban_rong_dam4 & "+" & Chieu_cao_dam5 & "*" & Ban_rong_dam5 & "+" & Chieu_cao_dam6 & "*" & Ban_rong_dam6 & "+" & Chieu_cao_dam7 & "*" & Ban_rong_dam7 & "+" & Chieu_cao_dam8 & "*" & Ban_rong_dam8 & "+" & Chieu_cao_dam9 & "*" & Ban_rong_dam9 & "+" & Chieu_cao_dam10 & "*" & Ban_rong_dam10 & ")*" & Ban_rong_dam & " = " & Round((Chieu_cao_dam1 * Ban_rong_dam1 + Chieu_cao_dam2 * Ban_rong_dam2 + Chieu_cao_dam3 * Ban_rong_dam3 + Chieu_cao_dam4 * Ban_rong_dam4 + Chieu_cao_dam5 * Ban_rong_dam5 + Chieu_cao_dam6 * Ban_rong_dam6 + Chieu_cao_dam7 * Ban_rong_dam7 + Chieu_cao_dam8 * Ban_rong_dam8 + Chieu_cao_dam9 * Ban_rong_dam9 + Chieu_cao_dam10 * Ban_rong_dam10) * Ban_rong_dam, 3)
                            ' As in every branch, the number stored is rounded again from the raw
                            ' sum rather than parsed back from the text built on the line before.
                            vThe_Tich_Ben_Tong = Round((Chieu_cao_dam1 * Ban_rong_dam1 + Chieu_cao_dam2 * Ban_rong_dam2 + Chieu_cao_dam3 * Ban_rong_dam3 + Chieu_cao_dam4 * Ban_rong_dam4 + Chieu_cao_dam5 * Ban_rong_dam5 + Chieu_cao_dam6 * Ban_rong_dam6 + Chieu_cao_dam7 * Ban_rong_dam7 + Chieu_cao_dam8 * Ban_rong_dam8 + Chieu_cao_dam9 * Ban_rong_dam9 + Chieu_cao_dam10 * Ban_rong_dam10) * Ban_rong_dam, 3)
                            vDTich_Veach_cot = "(" & Chieu_cao_dam1 & "+" & Chieu_cao_dam2 & "+" & Chieu_cao_dam3 & "+" & Chieu_cao_dam4 & "+" & Chieu_cao_dam5 & "+" & Chieu_cao_dam6 & "+" & Chieu_cao_dam7 & "+" & Chieu_cao_dam8 & "+" & Chieu_cao_dam9 & "+" & Chieu_cao_dam10 & ")*" & Ban_rong_dam & " = " & Round((Chieu_cao_dam1 + Chieu_cao_dam2 + Chieu_cao_dam3 + Chieu_cao_dam4 + Chieu_cao_dam5 + Chieu_cao_dam6 + Chieu_cao_dam7 + Chieu_cao_dam8 + Chieu_cao_dam9 + Chieu_cao_dam10) * Ban_rong_dam, 3)
                            vThe_tich_vach_cot = 2 & "*(" & Chieu_cao_dam1 & "*" & Ban_rong_dam1 & "+" & Chieu_cao_dam2 & "*" & Ban_rong_dam2 & "+" & Chieu_cao_dam3 & "*" & Ban_rong_dam3 & "+" & Chieu_cao_dam4 & "*" & Ban_rong_dam4 & "+" & Chieu_cao_dam5 & "*" & Ban_rong_dam5 & "+" & Chieu_cao_dam6 & "*" & Ban_rong_dam6 & "+" & Chieu_cao_dam7 & "*" & Ban_rong_dam7 & "+" & Chieu_cao_dam8 & "*" & Ban_rong_dam8 & "+" & Chieu_cao_dam9 & "*" & Ban_rong_dam9 & "+" & Chieu_cao_dam10 & "*" & Ban_rong_dam10 & ") = " & Round(2 * (Chieu_cao_dam1 * Ban_rong_dam1 + Chieu_cao_dam2 * Ban_rong_dam2 + Chieu_cao_dam3 * Ban_rong_dam3 + Chieu_cao_dam4 * Ban_rong_dam4 + Chieu_cao_dam5 * Ban_rong_dam5 + Chieu_cao_dam6 * Ban_rong_dam6 + Chieu_cao_dam7 * Ban_rong_dam7 + Chieu_cao_dam8 * Ban_rong_dam8 + Chieu_cao_dam9 * Ban_rong_dam9 + Chieu_cao_dam10 * Ban_rong_dam10), 3)
                            vTrong_luong_thep = Round(2 * (Chieu_cao_dam1 * Ban_rong_dam1 + Chieu_cao_dam2 * Ban_rong_dam2 + Chieu_cao_dam3 * Ban_rong_dam3 + Chieu_cao_dam4 * Ban_rong_dam4 + Chieu_cao_dam5 * Ban_rong_dam5 + Chieu_cao_dam6 * Ban_rong_dam6 + Chieu_cao_dam7 * Ban_rong_dam7 + Chieu_cao_dam8 * Ban_rong_dam8 + Chieu_cao_dam9 * Ban_rong_dam9 + Chieu_cao_dam10 * Ban_rong_dam10), 3) + Round((Chieu_cao_dam1 + Chieu_cao_dam2 + Chieu_cao_dam3 + Chieu_cao_dam4 + Chieu_cao_dam5 + Chieu_cao_dam6 + Chieu_cao_dam7 + Chieu_cao_dam8 + Chieu_cao_dam9 + Chieu_cao_dam10) * Ban_rong_dam, 3)
                            vTen_ky_hieu = Round(Chieu_dai_dam, 3) & " = " & Round(Chieu_dai_dam, 3)
                            vChieu_dai_dam = Round(Chieu_dai_dam, 3)
                        End If
                    End If
                End If


            Next


        End Using
        

        ' The insertion point is asked for after the transaction has closed; ChonDiemChen is given
        ' Point3d.Origin and mdl_mongdon.pt, and the next call reads its coordinates from pt.
        Call ChonDiemChen(Point3d.Origin, mdl_mongdon.pt, "Chọn điểm đặt")
        ' Runs even when no selected line carried beam XData; in that case the strings are still
        ' empty and the numbers zero.
        Call EX_DT_DAM(pt.X, pt.Y, 1, vTiet_Dien_Dam, vDT_Beton_Dam, vThe_Tich_Ben_Tong, vDTich_Veach_cot, vThe_tich_vach_cot, vTrong_luong_thep, vTen_ky_hieu, vChieu_dai_dam)
    End Sub

#End Region

End Class

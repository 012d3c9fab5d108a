' Registers the AutoCAD commands of the beam add-in and sends each one to helper routines that
' share module-level globals. One command launches cbd.exe from the add-in folder. The
' beam-drawing command derives sizes from SYS_Draw_Scale and then calls Draw_Beam. The config
' command copies globals into a form. The window-selection commands work on axis lines or section
' names. Commands that prompt reset SYS_GET_OUT to False first, check it after each helper call,
' and stop when it is True.
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.ApplicationServices.Core

Imports System.IO
Imports System.Reflection

Imports vallavan.molDraw_ORG

Public Class myCommand
    ''' <summary>
    ''' Starts cbd.exe from the folder that holds the loaded add-in assembly, so it is found no
    ''' matter what AutoCAD's current directory is.
    ''' </summary>
    <CommandMethod("CBD_VALLAVAN")> Public Sub Thiet_Ke_Dam()
        ' --- 1. Lấy đường dẫn thư mục hiện tại của Add-in ---
        Dim dllPath As String = Assembly.GetExecutingAssembly().Location
        ' GetDirectoryName normally returns the folder without a trailing backslash. The check
        ' below adds one, because otherwise "cbd.exe" would be joined directly onto the folder
        ' name.
        Dim addinDir As String = Path.GetDirectoryName(dllPath)

        ' --- 2. Đảm bảo có dấu "\" cuối thư mục ---
        If Right(addinDir, 1) <> "\" Then addinDir &= "\"

        ' --- 3. Tạo đường dẫn đầy đủ tới cbd.exe ---
        Dim exePath As String = addinDir & "cbd.exe"

        ' --- 4. Kiểm tra file tồn tại trước khi chạy ---
        If Not File.Exists(exePath) Then
            ' If the executable is missing, the command reports the full path it tried and returns
            ' without starting anything.
            Application.ShowAlertDialog("Không tìm thấy file: " & exePath)
            Exit Sub
        End If

        ' --- 5. Chạy cbd.exe ở thư mục hiện tại ---
        Try
            ' With UseShellExecute False the file runs directly as a program rather than through a
            ' shell association. The working directory is the add-in folder, so relative paths
            ' used by cbd.exe resolve there.
            Dim psi As New ProcessStartInfo With {
                .FileName = exePath,           ' Đường dẫn đầy đủ tới cbd.exe
                .WorkingDirectory = Path.GetDirectoryName(exePath),  ' Làm thư mục làm việc = thư mục add-in
                .UseShellExecute = False       ' Không mở cửa sổ shell riêng biệt
            }

            ' Process.Start returns right away. The command does not wait for cbd.exe to exit, so
            ' AutoCAD stays usable while it runs.
            Process.Start(psi)                 ' Thực hiện chạy

        Catch ex As System.Exception
            ' Any failure to start is shown as an alert instead of escaping the command handler.
            Application.ShowAlertDialog("Lỗi khi mở cbd.exe: " & ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Prepares the drawing, derives scale-dependent sizes from the loaded config, shows the
    ''' beam-selection form and draws only if beams were chosen.
    ''' </summary>
    <CommandMethod("VDAM_VALLAVAN")> Public Sub rcb_draw()
        Dim E_Flag As Boolean
        ' Project_Open sets E_Flag by reference, and the setup below runs only when it is True.
        ' The closing message at the end prints either way.
        Call Project_Open(E_Flag)

        If E_Flag = True Then

            Call Khoi_Tao_sxcad()

            'Load Config khi bắt đầu
            Call Load_Config_Info()

            'Tính Scale factor
            SYS_Draw_Scale_factor = SYS_Draw_Scale / 25

            'Dim Style
            SYS_DIMSTYLE = "SDIM" & CStr(SYS_Draw_Scale)
            ' The dimension style name is built from the scale, so scale 50 gives "SDIM50".
            Call Khoi_Tao_Dim_Style(SYS_Draw_Scale)

            'Khởi tạo SubStyle
            If SYS_Draw_Scale <> 25 Then
                ' A separate sub style is made only when the scale is not 25, for example
                ' "SDIM5025" at scale 50. At 25 the sub style is simply the main style, so no
                ' second style is created.
                SYS_DIMSTYLE_SUB = "SDIM" & CStr(SYS_Draw_Scale) & "25"

                Call Create_Dim_Style_Sub()
            Else
                SYS_DIMSTYLE_SUB = SYS_DIMSTYLE
            End If


            'truyen bien vao Draw_Beam
            SYS_D_TextH_SM = 2.5 * SYS_Draw_Scale
            ' Text and dimension sizes are fixed multiples of the scale. At scale 50, small text
            ' is 125, big is 250, mid is 200 and the text foot is 40.
            SYS_D_TextH_BIG = 5 * SYS_Draw_Scale
            SYS_D_TextH_MID = 4 * SYS_Draw_Scale
            SYS_D_TextFoot = 0.8 * SYS_Draw_Scale
            SYS_D_DimFoot1 = 8 * SYS_Draw_Scale
            SYS_D_DimFoot2 = 6 * SYS_Draw_Scale
            ' The DB_H heights also follow the scale: at 50, H1, H4 and H5 are 200, and H2, H3 and
            ' H6 are 300.
            SYS_DB_H1 = 4 * SYS_Draw_Scale
            SYS_DB_H2 = 6 * SYS_Draw_Scale
            SYS_DB_H3 = 6 * SYS_Draw_Scale
            SYS_DB_H4 = 4 * SYS_Draw_Scale
            SYS_DB_H5 = 4 * SYS_Draw_Scale
            SYS_DB_H6 = 6 * SYS_Draw_Scale


            ' The break length is six times the scale, so 300 at scale 50.
            SYS_Break_At_Lenght = 6 * SYS_Draw_Scale

            ' SYS_Bar_Ao is rescaled from a base scale of 25. With Ao = 25 and scale 50, both Ao1
            ' and Ao2 become 50. At scale 25 they equal Ao.
            SYS_Bar_Ao1 = SYS_Bar_Ao * SYS_Draw_Scale / 25
            SYS_Bar_Ao2 = SYS_Bar_Ao * SYS_Draw_Scale / 25

            Dim TmpFrm As New frmMain1
            ' The plan list is filled into the form before it is shown.
            Call Relist_Plan_List(TmpFrm)

            ' Any dialog result other than Cancel moves on to the selection check.
            If TmpFrm.ShowDialog <> System.Windows.Forms.DialogResult.Cancel Then

                ' ID_Array is checked only after the dialog closes. If it is empty, the user is
                ' told no beam was chosen and nothing is drawn.
                If ID_Array.Count = 0 Then
                    MsgBox("Chưa Chọn dầm", vbInformation, "Thông báo!")
                Else

                    'Load Config khi bắt đầu
                    Call Load_Config_Info()

                    'Tính Scale factor
                    SYS_Draw_Scale_factor = SYS_Draw_Scale / 25

                    'Dim Style
                    SYS_DIMSTYLE = "SDIM" & CStr(SYS_Draw_Scale)
                    ' Config is reloaded and every derived value is recomputed after the dialog.
                    ' Draw_Beam therefore uses config as it stands when the dialog closes, not as
                    ' it was when the command started.
                    Call Khoi_Tao_Dim_Style(SYS_Draw_Scale)

                    'Khởi tạo SubStyle
                    If SYS_Draw_Scale <> 25 Then
                        SYS_DIMSTYLE_SUB = "SDIM" & CStr(SYS_Draw_Scale) & "25"

                        Call Create_Dim_Style_Sub()
                    Else
                        SYS_DIMSTYLE_SUB = SYS_DIMSTYLE
                    End If

                    'truyen bien vao Draw_Beam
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

                    SYS_Bar_Ao1 = SYS_Bar_Ao * SYS_Draw_Scale / 25
                    SYS_Bar_Ao2 = SYS_Bar_Ao * SYS_Draw_Scale / 25

                    ' Draw_Beam takes its sizes and style names from the globals set just above.
                    Call Draw_Beam()
                End If
            End If
        End If

        ' The closing message is written to the command line whether or not anything was drawn.
        Dim ed As Editor = Application.DocumentManager.MdiActiveDocument.Editor
        ed.WriteMessage(vbLf & "vallaVan - Thanks for using!")
    End Sub
    ''' <summary>
    ''' Loads config into the globals, then copies them into the config form's fields before showing
    ''' it modally.
    ''' </summary>
    <CommandMethod("SDAM_VALLAVAN")> Public Sub rcb_config()
        Call Load_Config_Info()

        Dim E_Frm As New frmConfig_san
        ' SYS_Load_File_Status is True only while the fields are being filled by code. It is set
        ' back to False before the dialog appears.
        SYS_Load_File_Status = True

        With E_Frm
            .txtLov_top.Text = SYS_Bar_Lov_Top
            .txtLov_Bottom.Text = SYS_Bar_Lov_Bottom
            .txtLoc_top.Text = SYS_Bar_Loc_Top
            .txtLoc_bottom.Text = SYS_Bar_Loc_Bottom
            .txtLod_top.Text = SYS_Bar_Lod_Top
            .txtLod_bottom.Text = SYS_Bar_Lod_Bottom
            .txtLo_Add.Text = SYS_Bar_Lo_Add

            ' Only a value of 1 checks the box; any other value leaves it unchecked.
            If SYS_CACH_TINH_NEO = 1 Then
                .chkCachTinhNeo.Checked = True
            Else
                .chkCachTinhNeo.Checked = False
            End If


            .txtTypical_Conke_Fi.Text = SYS_CONKE_Fi
            .txtTypical_Conke_A.Text = SYS_CONKE_A1
            .cConKe.Checked = SYS_CONKE_ENABLE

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

            ' This scale is the value the draw command later multiplies into its text and
            ' dimension sizes.
            .txtMISC_Draw_Scale.Text = SYS_Draw_Scale

            .txtMISC_ASymbol.Text = SYS_MISC_ASymbol
            .txtMISC_Ao.Text = SYS_Bar_Ao

        End With

        SYS_Load_File_Status = False

        ' The dialog is modal, so the reference is released only after the user closes it.
        E_Frm.ShowDialog()

        E_Frm = Nothing

    End Sub
    ''' <summary>
    ''' Selects objects in a window, finds their axis lines and lists the inner axes in a form used
    ''' to break the beam.
    ''' </summary>
    <CommandMethod("CHIADAM_VALLAVAN")> Public Sub Break_Beam()
        Dim ed As Editor = Application.DocumentManager.MdiActiveDocument.Editor
        Dim PSR1 As PromptSelectionResult

        SYS_GET_OUT = False
        Dim P1 As Point3d, P2 As Point3d

        ' Get_Window returns both corners by reference. SYS_GET_OUT being True means the user
        ' left, and nothing else runs.
        Call Get_Window(P1, P2)

        If SYS_GET_OUT = False Then

            ' Window selection picks only entities lying completely inside the two corners.
            PSR1 = ed.SelectWindow(P1, P2)

            If PSR1.Status = PromptStatus.OK Then

                ' The selection is kept in the module-level BB_acSSet rather than a local
                ' variable.
                BB_acSSet = PSR1.Value

                '1. Kiểm tra nếu chọn 0 đối tượng
                If BB_acSSet.Count = 0 Then
                    Application.ShowAlertDialog("Không có dầm nào được chọn!")
                Else

                    '2. Thực hiện
                    '2.1. Tìm trục định vị
                    Call BB_Get_Axis_Line_List(BB_acSSet)

                    ' At least three axis lines are needed. Zero and one-or-two get different
                    ' messages, and both end the command.
                    If BB_Axis_Line_Num = 0 Then
                        MsgBox("Không tìm thấy trục định vị!" & vbLf & "Kết thúc lệnh!", vbCritical, "Thông báo!")
                    ElseIf BB_Axis_Line_Num < 3 Then
                        MsgBox("Số trục định vị phải > 2!" & vbLf & "Kết thúc lệnh!", vbCritical, "Thông báo!")
                    Else

                        ' The first window corner becomes the shared base point.
                        BB_BasePoint = P1

                        Dim TmpFrm As New frmBreak_Beam
                        Call TmpFrm.lstAxisList.Items.Clear()
                        Dim i As Integer
                        ' Only axes 2 through Num−1 are listed, so the first and last are left
                        ' out. With 5 axes the list shows axes 2, 3 and 4 with uppercase labels.
                        For i = 2 To BB_Axis_Line_Num - 1
                            Call TmpFrm.lstAxisList.Items.Add("Trục: " & CStr(i) & "   (" & UCase(BB_Axis_Line_List(i).D_Label) & ")")
                        Next

                        TmpFrm.ShowDialog()
                    End If
                End If
            End If
        End If

        ed.WriteMessage(vbLf & "vallaVan - Thanks for using!")
    End Sub
    ''' <summary>
    ''' Uses the same selection and axis checks as Break_Beam, then copies the objects to a picked
    ''' point and runs the mirror break on the copies.
    ''' </summary>
    <CommandMethod("BreakBeamMirror_1")> Public Sub Break_Neam_Mirror()
        Dim ed As Editor = Application.DocumentManager.MdiActiveDocument.Editor
        Dim PSR1 As PromptSelectionResult

        SYS_GET_OUT = False
        Dim P1 As Point3d, P2 As Point3d

        Call Get_Window(P1, P2)

        If SYS_GET_OUT = False Then

            PSR1 = ed.SelectWindow(P1, P2)

            If PSR1.Status = PromptStatus.OK Then

                BB_acSSet = PSR1.Value

                '1. Kiểm tra nếu chọn 0 đối tượng
                If BB_acSSet.Count = 0 Then
                    Application.ShowAlertDialog("Không có đối tượng nào được chọn!")
                Else

                    '2. Thực hiện
                    '2.1. Tìm trục định vị
                    Call BB_Get_Axis_Line_List(BB_acSSet)

                    If BB_Axis_Line_Num = 0 Then
                        MsgBox("Không tìm thấy đối tượng trục định vị!" & vbLf & "Chương trình sẽ dừng lại!", vbCritical, "Thông báo!")
                    ElseIf BB_Axis_Line_Num < 3 Then
                        MsgBox("Số trục định vị phải > 2!" & vbLf & "Chương trình sẽ dừng lại!", vbCritical, "Thông báo!")
                    Else

                        '2.3. Khai báo 2 điểm chép đối tượng
                        Dim PT1 As Point3d, PT2 As Point3d
                        ' The copy base is axis 1's A_X at its C_Ymax. The picked point gives
                        ' where that base lands.
                        PT1 = New Point3d(BB_Axis_Line_List(1).A_X, BB_Axis_Line_List(1).C_Ymax, 0)
                        PT2 = Get_Point("Chọn điểm chèn: ")
                        ' Leaving at the insertion prompt returns at once, without the closing
                        ' message.
                        If SYS_GET_OUT Then Exit Sub

                        '2.4. Chép đổi tượng sang bên phải
                        Dim BM_acSSet As New ArrayList
                        ' The copied entities are collected into BM_acSSet, and only that list is
                        ' passed to the mirror step.
                        BB_Copy_Objects_AndExplode_Steel(BB_acSSet, BM_acSSet, PT1, PT2)

                        '2.5. Lấy mẫu bên trái và chép ngược lại
                        Call BB_Break_Mirror(BM_acSSet)
                    End If
                End If
            End If
        End If

        ed.WriteMessage(vbLf & "vallaVan - Thanks for using!")
    End Sub
    ''' <summary>
    ''' Renumbers section names in a window selection, starting from a number the user enters.
    ''' </summary>
    <CommandMethod("doitenmatcat_1")> Public Sub Doi_Ten_Mat_Cat()
        Dim ed As Editor = Application.DocumentManager.MdiActiveDocument.Editor
        Dim PSR1 As PromptSelectionResult

        SYS_GET_OUT = False
        Dim P1 As Point3d, P2 As Point3d

        Call Get_Window(P1, P2)

        If SYS_GET_OUT = False Then

            PSR1 = ed.SelectWindow(P1, P2)
            Dim acSSet As SelectionSet = Nothing

            ' acSSet stays Nothing unless selection succeeded, so a failed selection and an empty
            ' one both lead to the same alert.
            If PSR1.Status = PromptStatus.OK Then acSSet = PSR1.Value

            If acSSet Is Nothing OrElse acSSet.Count = 0 Then
                Application.ShowAlertDialog("Không có đối tượng nào được chọn!")
            Else

                Dim Begin_Section_Number As Integer

                ' Leaving this prompt sets SYS_GET_OUT, and then no renaming happens.
                Begin_Section_Number = Get_Integer("Nhập tên mặt cắt bắt đầu: ")

                If SYS_GET_OUT = False Then
                    Call BB_Change_Section_Name(acSSet, Begin_Section_Number)
                End If
            End If
        End If

        ed.WriteMessage(vbLf & "vallaVan - Thanks for using!")
    End Sub
    ''' <summary>
    ''' Draws a horizontal break line. It uses the X of both picks and the Y of the first; the
    ''' second pick's Y is ignored.
    ''' </summary>
    <CommandMethod("Break_Line_X_1")> Public Sub Break_Line_X()
        Dim E_P1 As Point3d, E_P2 As Point3d
        SYS_GET_OUT = False

        Call Khoi_Tao_sxcad()
        If SYS_GET_OUT = True Then Exit Sub

        E_P1 = Get_Point("Điểm thứ 1: ")

        If SYS_GET_OUT = True Then Exit Sub

        E_P2 = Get_Point("Điểm thứ 2: ")

        If SYS_GET_OUT = True Then Exit Sub

        Call Add_BreakLineX(E_P1.X, E_P2.X, E_P1.Y)
    End Sub
    ''' <summary>
    ''' Draws a vertical break line. It uses the first pick's X and both picks' Y values; the second
    ''' pick's X is ignored.
    ''' </summary>
    <CommandMethod("Break_Line_Y_1")> Public Sub Break_Line_Y()
        Dim E_P1 As Point3d, E_P2 As Point3d
        SYS_GET_OUT = False

        Call Khoi_Tao_sxcad()
        If SYS_GET_OUT = True Then Exit Sub

        E_P1 = Get_Point("Điểm thứ 1: ")

        If SYS_GET_OUT = True Then Exit Sub

        E_P2 = Get_Point("Điểm thứ 2: ")

        If SYS_GET_OUT = True Then Exit Sub

        Call Add_BreakLineY(E_P1.X, E_P1.Y, E_P2.Y)
    End Sub
    <CommandMethod("Break_Line_Y2_1")> Public Sub Break_Line_Y2()
        Dim E_P1 As Point3d, E_P2 As Point3d
        SYS_GET_OUT = False

        Call Khoi_Tao_sxcad()
        If SYS_GET_OUT = True Then Exit Sub

        E_P1 = Get_Point("Điểm thứ 1: ")

        If SYS_GET_OUT = True Then Exit Sub

        E_P2 = Get_Point("Điểm thứ 2: ")

        If SYS_GET_OUT = True Then Exit Sub

        Call Add_BreakLineY(E_P1.X, E_P1.Y, E_P2.Y)
        ' A second vertical break line is drawn 50 units to the right of the first, over the same
        ' Y span. The offset is fixed and does not depend on the drawing scale.
        Call Add_BreakLineY(E_P1.X + 50, E_P1.Y, E_P2.Y)
    End Sub
    ''' <summary>
    ''' Opens the beam-dimension form modally; all the work happens inside the form.
    ''' </summary>
    <CommandMethod("getbeamdim_1")> Public Sub Get_Beam_Dimention()
        Dim TmpFrm As New frmGetBeamDIM

        TmpFrm.ShowDialog()
    End Sub
    ''' <summary>
    ''' Shows the Excel beam dialog through AutoCAD's own modal host instead of the form's
    ''' ShowDialog.
    ''' </summary>
    <CommandMethod("D2E_VALLAVAN")> Public Shared Sub E_DAM()
        Dim TMPF As New Excel_Dam()
        Autodesk.AutoCAD.ApplicationServices.Application.ShowModalDialog(TMPF)

    End Sub
End Class

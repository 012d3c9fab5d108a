' Lets the user pick which beams to process, either every beam of every plan, all beams of one
' plan, or beams picked in a list, and also opens the beam settings form. Each pick handler first
' calls Khoi_Tao_vallavan and, in two of them, a licence check. It then rebuilds the shared
' ID_Array with ID_info(plan, beam) entries and sets DialogResult to OK, so the caller can read
' ID_Array after this form returns. Plans and beams are numbered from 1, while list indexes start
' at 0, so every handler adds 1. The settings button and the SETTINGDAM_VALLAVAN command fill
' frmConfig_san from shared SYS_ values in the same way.
Imports Microsoft.VisualBasic.CompilerServices
Public Class frmMain1

    ''' <summary>
    ''' The drag state is set by MouseDown: the cursor and form positions at the press are the fixed
    ''' origin that MouseMove measures from.
    ''' </summary>
    Dim drag As Boolean = False
    Dim dragCursor As Point
    Dim dragForm As Point
    ''' <summary>
    ''' One size slot is shared by all four picture boxes; it works because each MouseLeave restores
    ''' the size before the next MouseEnter overwrites it.
    ''' </summary>
    Private initialSize As Size
    Private Sub butCancel_Click(sender As Object, e As EventArgs) Handles butCancel.Click
        ' Returns Cancel to the caller, so it can tell that ID_Array was not rebuilt by this form.
        Me.DialogResult = DialogResult.Cancel
        Me.Close()
    End Sub

    Private Sub lstPlan_SelectedIndexChanged(sender As Object, e As EventArgs) Handles lstPlan.SelectedIndexChanged
        ' SelectedIndex is -1 when nothing is selected, which gives 0 and exits; index 0 maps to
        ' plan 1.
        Dim i_plan As Integer = lstPlan.SelectedIndex + 1
        If i_plan < 1 Then Exit Sub
        ' Refills the beam list for the chosen plan, so lstBeam indexes line up with that plan's
        ' beam numbers.
        Relist_Beam_List(Me, i_plan)
    End Sub

    Private Sub butPlan_All_Click(sender As Object, e As EventArgs) Handles butPlan_All.Click
        Khoi_Tao_vallavan()
        Dim frm As New Active_main
        ' When the check returns False, the Active_main form is shown as an AutoCAD modal dialog
        ' and the handler stops, so ID_Array keeps whatever it held before.
        If frm.Kiem_Tra_Ban_Quyen99() = False Then
            Autodesk.AutoCAD.ApplicationServices.Application.ShowModalDialog(frm)
            Exit Sub
        End If
        ' A new list replaces the old one, so the result never mixes a previous selection with
        ' this one.
        ID_Array = New ArrayList
        ' Collects beams plan by plan in order: with 2 plans holding 3 and 2 beams, it adds
        ' (1,1),(1,2),(1,3),(2,1),(2,2). If Plan_Num is 0, the list is left empty.
        For i As Integer = 1 To Plan_Num
            For i1 As Integer = 1 To Plan_List(i).D_Beam_Num
                Dim temp_id_beam As New ID_info(i, i1)
                ID_Array.Add(temp_id_beam)
            Next
        Next
        ' When this form is shown modally, setting DialogResult closes it and hands OK back to the
        ' caller without an explicit Close.
        Me.DialogResult = DialogResult.OK
    End Sub

    Private Sub butBeam_Selected_Click(sender As Object, e As EventArgs) Handles butBeam_Selected.Click
        Khoi_Tao_vallavan()
        Dim frm As New Active_main
        If frm.Kiem_Tra_Ban_Quyen99() = False Then
            Autodesk.AutoCAD.ApplicationServices.Application.ShowModalDialog(frm)
            Exit Sub
        End If
        ' With no beams highlighted, a message is shown and ID_Array is left untouched.
        If lstBeam.SelectedIndices.Count = 0 Then
            MsgBox("Chưa chọn Dầm!", MsgBoxStyle.Information, "Thông báo!")
            Exit Sub
        End If
        Dim i_plan As Integer = lstPlan.SelectedIndex + 1
        ID_Array = New ArrayList
        ' SelectedIndices holds 0-based rows in ascending order. Selecting rows 0 and 2 of plan 1
        ' adds ID_info(1,1) and ID_info(1,3).
        For i As Integer = 1 To lstBeam.SelectedIndices.Count
            Dim temp_id_beam As New ID_info(i_plan, lstBeam.SelectedIndices(i - 1) + 1)
            ID_Array.Add(temp_id_beam)
        Next
        Me.DialogResult = DialogResult.OK
    End Sub

    Private Sub btnSetting_Click(sender As Object, e As EventArgs) Handles btnSetting.Click

        ' Reloads the config before the form is filled, so the form shows the current shared
        ' values.
        Call Load_Config_Info()
        ' A missing value falls back to "YES". Only the exact text "NO" turns the bottom-dimension
        ' option off, and any other text or Nothing turns it on.
        Dim check_str As Object = My.Computer.Registry.GetValue(REGEDIT_MD, "dim_add_bottom", "YES")
        If check_str Is Nothing OrElse check_str.ToString <> "NO" Then SYS_Dim_Add_Bottom = True Else SYS_Dim_Add_Bottom = False
        'Gan gia tri
        Dim frm As New frmConfig_san
        ' Held True while the controls are filled, so any code that reads this flag during the
        ' fill sees a load in progress.
        SYS_Load_File_Status = True
        With frm
            .txtLov_top.Text = SYS_Bar_Lov_Top
            .txtLov_Bottom.Text = SYS_Bar_Lov_Bottom
            .txtLoc_top.Text = SYS_Bar_Loc_Top
            .txtLoc_bottom.Text = SYS_Bar_Loc_Bottom
            .txtLod_top.Text = SYS_Bar_Lod_Top
            .txtLod_bottom.Text = SYS_Bar_Lod_Bottom
            .txtLo_Add.Text = SYS_Bar_Lo_Add
            ' Only the value 1 checks the box; any other number leaves it unchecked.
            If SYS_CACH_TINH_NEO = 1 Then .chkCachTinhNeo.Checked = True Else .chkCachTinhNeo.Checked = False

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


            .txtMISC_Draw_Scale.Text = SYS_Draw_Scale
            .txtMISC_ASymbol.Text = SYS_MISC_ASymbol
            .cob_dim_add_bottom.Checked = SYS_Dim_Add_Bottom
            ' Cleared before ShowDialog, so edits the user makes in the dialog are no longer
            ' treated as part of the load.
            SYS_Load_File_Status = False
            ' Opens the form modally; this handler does not read its result.
            .ShowDialog()
        End With


    End Sub

    Private Sub Panel1_MouseUp(sender As Object, e As MouseEventArgs)
        drag = False
    End Sub

    Private Sub Panel1_MouseMove(sender As Object, e As MouseEventArgs)
        Dim screensize_width As Integer = Windows.Forms.SystemInformation.VirtualScreen.Width
        Dim screenzise_height As Integer = Windows.Forms.SystemInformation.VirtualScreen.Height
        If drag = True Then
            ' Offset of the cursor since MouseDown. For example, pressing at (100,100) and moving
            ' to (130,90) gives (30,-10).
            Dim current As Point = Point.Subtract(Cursor.Position, New Size(dragCursor))
            ' The offset is added to the form position saved at the press. A form at (10,5) moves
            ' to (40,-5), and the next check clamps Y to 0.
            Dim bound As Point = Point.Add(dragForm, New Size(current))
            If bound.X < 0 Then bound.X = 0
            If bound.Y < 0 Then bound.Y = 0
            ' Keeps the whole form inside the virtual screen by pulling the left or top edge back
            ' so the right or bottom edge meets the screen edge.
            If bound.X + Me.Width > screensize_width Then bound.X = screensize_width - Me.Width
            If bound.Y + Me.Height > screenzise_height Then bound.Y = screenzise_height - Me.Height
            Me.Location = bound
        End If
    End Sub

    Private Sub Panel1_MouseDown(sender As Object, e As MouseEventArgs)
        drag = True
        ' Records the screen cursor position and the form position together, so later moves are
        ' relative to this press.
        dragCursor = Cursor.Position
        dragForm = Me.Location
    End Sub

    Private Sub btnThuNho_Click(sender As Object, e As EventArgs)
        Me.WindowState = FormWindowState.Minimized
    End Sub

    Private Sub btnDong_Click(sender As Object, e As EventArgs)
        Me.Close()
    End Sub

    Private Sub LinkLabel111_LinkClicked(sender As Object, e As LinkLabelLinkClickedEventArgs) Handles LinkLabel111.LinkClicked
        LinkLabel111.LinkVisited = True
        System.Diagnostics.Process.Start("https://www.youtube.com/playlist?list=PLAYLIST_ID_PLACEHOLDER")
    End Sub

    '_____________________________________________________
    'Command Lệnh dầm
    <Autodesk.AutoCAD.Runtime.CommandMethod("SETTINGDAM_VALLAVAN")>
    Public Sub Setting_Dam()
        ' Does the same config load and form fill as btnSetting_Click, but is run as the AutoCAD
        ' command SETTINGDAM_VALLAVAN.
        Call Load_Config_Info()

        Dim check_str As Object = My.Computer.Registry.GetValue(REGEDIT_MD, "dim_add_bottom", "YES")
        If check_str Is Nothing OrElse check_str.ToString <> "NO" Then SYS_Dim_Add_Bottom = True Else SYS_Dim_Add_Bottom = False
        'Gan gia tri
        Dim frm As New frmConfig_san
        SYS_Load_File_Status = True
        With frm
            .txtLov_top.Text = SYS_Bar_Lov_Top
            .txtLov_Bottom.Text = SYS_Bar_Lov_Bottom
            .txtLoc_top.Text = SYS_Bar_Loc_Top
            .txtLoc_bottom.Text = SYS_Bar_Loc_Bottom
            .txtLod_top.Text = SYS_Bar_Lod_Top
            .txtLod_bottom.Text = SYS_Bar_Lod_Bottom
            .txtLo_Add.Text = SYS_Bar_Lo_Add
            If SYS_CACH_TINH_NEO = 1 Then .chkCachTinhNeo.Checked = True Else .chkCachTinhNeo.Checked = False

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


            .txtMISC_Draw_Scale.Text = SYS_Draw_Scale
            .txtMISC_ASymbol.Text = SYS_MISC_ASymbol
            .cob_dim_add_bottom.Checked = SYS_Dim_Add_Bottom
            SYS_Load_File_Status = False
            .ShowDialog()
        End With

    End Sub

    Private Sub pic_vallaVan_Click(sender As Object, e As EventArgs) Handles pic_vallaVan.Click
        ' Each picture opens its own shared link through OpenShell.
        OpenShell(link_WB)
    End Sub

    Private Sub Pic_facebook_Click(sender As Object, e As EventArgs) Handles Pic_facebook.Click
        OpenShell(link_FB)
    End Sub

    Private Sub pic_zalo_Click(sender As Object, e As EventArgs) Handles pic_zalo.Click
        OpenShell(link_ZL)
    End Sub

    Private Sub pic_youtube_Click(sender As Object, e As EventArgs) Handles pic_youtube.Click
        OpenShell(link_YTB)
    End Sub

    Private Sub pic_vallaVan_MouseEnter(sender As Object, e As EventArgs) Handles pic_vallaVan.MouseEnter
        ' Saves the size first, then grows each side by a tenth, rounded by CInt. A 40×30 picture
        ' becomes 44×33.
        initialSize = pic_vallaVan.Size
        pic_vallaVan.Size += New Size(CInt(pic_vallaVan.Width * 0.1), CInt(pic_vallaVan.Height * 0.1)) ' Increase size by 10%
    End Sub

    Private Sub pic_vallaVan_MouseLeave(sender As Object, e As EventArgs) Handles pic_vallaVan.MouseLeave
        ' Puts back the size saved on MouseEnter.
        pic_vallaVan.Size = initialSize ' Restore original size
    End Sub


    Private Sub pic_zalo_MouseEnter(sender As Object, e As EventArgs) Handles pic_zalo.MouseEnter
        initialSize = pic_zalo.Size
        pic_zalo.Size += New Size(CInt(pic_zalo.Width * 0.1), CInt(pic_zalo.Height * 0.1)) ' Increase size by 10%
    End Sub

    Private Sub pic_zalo_MouseLeave(sender As Object, e As EventArgs) Handles pic_zalo.MouseLeave
        pic_zalo.Size = initialSize ' Restore original size
    End Sub

    Private Sub pic_youtube_MouseEnter(sender As Object, e As EventArgs) Handles pic_youtube.MouseEnter
        initialSize = pic_youtube.Size
        pic_youtube.Size += New Size(CInt(pic_youtube.Width * 0.1), CInt(pic_youtube.Height * 0.1)) ' Increase size by 10%
    End Sub

    Private Sub pic_youtube_MouseLeave(sender As Object, e As EventArgs) Handles pic_youtube.MouseLeave
        pic_youtube.Size = initialSize ' Restore original size
    End Sub

    Private Sub Pic_facebook_MouseEnter(sender As Object, e As EventArgs) Handles Pic_facebook.MouseEnter
        initialSize = Pic_facebook.Size
        Pic_facebook.Size += New Size(CInt(Pic_facebook.Width * 0.1), CInt(Pic_facebook.Height * 0.1)) ' Increase size by 10%
    End Sub

    Private Sub butPlan_Selected_Click_1(sender As Object, e As EventArgs) Handles butPlan_Selected.Click
        Khoi_Tao_vallavan()

        ' Uses SelectedIndex directly, so no plan selected (-1) shows a message and leaves
        ' ID_Array unchanged.
        If lstPlan.SelectedIndex < 0 Then
            MsgBox("Chưa chọn tầng!", MsgBoxStyle.Information, "Thông báo!")
            Exit Sub
        End If

        Dim i_plan As Integer = lstPlan.SelectedIndex + 1
        ID_Array = New ArrayList
        ' Adds every beam of the chosen plan: a plan with 4 beams gives ID_info(p,1) through
        ' ID_info(p,4).
        For i As Integer = 1 To Plan_List(i_plan).D_Beam_Num
            Dim temp_id_beam As New ID_info(i_plan, i)
            ID_Array.Add(temp_id_beam)
        Next
        Me.DialogResult = DialogResult.OK
        ' Unlike the other pick handlers, this one also calls Close explicitly after setting OK.
        Me.Close()
    End Sub

    Private Sub Pic_facebook_MouseLeave(sender As Object, e As EventArgs) Handles Pic_facebook.MouseLeave
        Pic_facebook.Size = initialSize ' Restore original size
    End Sub

End Class

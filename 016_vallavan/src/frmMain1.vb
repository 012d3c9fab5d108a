''' <summary>
''' Lets the user pick which floor plans and beams to process and hands the choice back through the
''' shared ID_Array, with DialogResult.OK, or DialogResult.Cancel when they back out. Plans and
''' beams are numbered from 1, so each list index gets 1 added before it becomes an ID_info pair of
''' plan and beam. Each OK path calls Khoi_Tao_sxcad first and rebuilds ID_Array from scratch.
''' Settings flow from Load_Config_Info and the registry into frmConfig_san, through a button or an
''' AutoCAD command. The remaining handlers drag the window within the screen, enlarge icons on
''' hover and open links.
''' </summary>
Public Class frmMain1

    ' Draggable window
    Private drag As Boolean = False

    ''' <summary>
    ''' Screen position of the cursor at MouseDown; each MouseMove measures how far the cursor has
    ''' travelled from this point.
    ''' </summary>
    Private dragCursor As Point

    ''' <summary>
    ''' Form location at MouseDown; the drag offset is added to this, not to the current location,
    ''' so small errors do not build up over many moves.
    ''' </summary>
    Private dragForm As Point

    ''' <summary>
    ''' One field shared by all four hover icons, holding the size an icon had before MouseEnter
    ''' grew it. This works only while each MouseLeave comes before the next icon is entered.
    ''' </summary>
    Private initialSize As Size

    Private Sub butCancel_Click(sender As Object, e As EventArgs) Handles butCancel.Click
        ' Cancel tells the caller to stop without processing anything. ID_Array is not touched
        ' here.
        Me.DialogResult = Windows.Forms.DialogResult.Cancel 'Ngắt tất cả, không tiếp tục chạy
        Me.Close()
    End Sub

    Private Sub lstPlan_SelectedIndexChanged(sender As Object, e As EventArgs) Handles lstPlan.SelectedIndexChanged
        ' SelectedIndex is -1 when nothing is selected, which gives 0 here and is rejected on the
        ' next line.
        Dim i_plan As Integer = lstPlan.SelectedIndex + 1
        If i_plan < 1 Then Exit Sub
        ' Refills the beam list for the chosen 1-based plan. The beam buttons treat row k of
        ' lstBeam as beam k+1 of this plan.
        Call Relist_Beam_List(Me, i_plan)
    End Sub


    Private Sub butPlan_All_Click(sender As Object, e As EventArgs) Handles butPlan_All.Click

        Call Khoi_Tao_sxcad()

        Dim Objform As New Active_main
        ' When this check returns False, the Active_main form is shown modally instead and this
        ' form stays open without a result.
        Dim Status_trial As Boolean = Objform.Kiem_Tra_Ban_Quyen99

        If Not Status_trial Then
            Autodesk.AutoCAD.ApplicationServices.Application.ShowModalDialog(Objform)
            Exit Sub
        End If

        ' A fresh list, so nothing from an earlier selection is kept.
        ID_Array = New ArrayList
        Dim temp As ID_info

        ' Adds every beam of every plan, plan by plan. With two plans holding 3 and 1 beams, the
        ' order is (1,1), (1,2), (1,3), (2,1). A plan with zero beams adds nothing.
        For i_Plan = 1 To Plan_Num  'Theo từng tầng
            For i_beam = 1 To Plan_List(i_Plan).D_Beam_Num 'Theo từng dầm
                temp = New ID_info(i_Plan, i_beam)
                ID_Array.Add(temp)
            Next
        Next

        ' Setting DialogResult on a form shown modally closes it, so no Close call is needed here.
        Me.DialogResult = Windows.Forms.DialogResult.OK 'Ok

    End Sub

    Private Sub butBeam_Selected_Click(sender As Object, e As EventArgs) Handles butBeam_Selected.Click

        Call Khoi_Tao_sxcad()

        Dim Objform As New Active_main
        Dim Status_trial As Boolean = Objform.Kiem_Tra_Ban_Quyen99

        If Not Status_trial Then
            Autodesk.AutoCAD.ApplicationServices.Application.ShowModalDialog(Objform)
            Exit Sub
        End If

        ' This check comes after the Active_main check, so a failed check shows that form even
        ' when no beam is selected.
        If lstBeam.SelectedIndices.Count = 0 Then Call MsgBox("Chưa chọn Dầm!", MsgBoxStyle.Information, "Thông báo!") : Exit Sub

        Dim i_plan As Integer = lstPlan.SelectedIndex + 1

        ID_Array = New ArrayList
        Dim temp As ID_info
        ' SelectedIndices are 0-based and listed in ascending order. Selecting rows 0 and 2 of
        ' plan 3 gives (3,1) and (3,3).
        For i_beam = 1 To lstBeam.SelectedIndices.Count
            temp = New ID_info(i_plan, lstBeam.SelectedIndices(i_beam - 1) + 1)
            ID_Array.Add(temp)
        Next
        Me.DialogResult = Windows.Forms.DialogResult.OK 'Ok
    End Sub

    Private Sub btnSetting_Click(sender As Object, e As EventArgs) Handles btnSetting.Click

        Call Load_Config_Info()

        ' GetValue returns the "YES" default when the value is missing and Nothing when the key is
        ' missing. The next line turns only an exact "NO" into False, so both missing cases give
        ' True.
        Dim str As Object = My.Computer.Registry.GetValue(REGEDIT_MD, "dim_add_bottom", "YES")
        SYS_Dim_Add_Bottom = If(str IsNot Nothing AndAlso str.ToString() = "NO", False, True)

        Dim Objform As New vallavan.frmConfig_san

        'Băt đầu Form Config
        SYS_Load_File_Status = True
        ' SYS_Load_File_Status stays True while the controls are filled from the SYS_ values and
        ' is set back to False just before the dialog opens.
        With Objform
            .txtLov_top.Text = SYS_Bar_Lov_Top
            .txtLov_Bottom.Text = SYS_Bar_Lov_Bottom
            .txtLoc_top.Text = SYS_Bar_Loc_Top
            .txtLoc_bottom.Text = SYS_Bar_Loc_Bottom
            .txtLod_top.Text = SYS_Bar_Lod_Top
            .txtLod_bottom.Text = SYS_Bar_Lod_Bottom
            .txtLo_Add.Text = SYS_Bar_Lo_Add
            ' The check box is ticked only when SYS_CACH_TINH_NEO is exactly 1. Any other value
            ' clears it.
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
            .txtMISC_Draw_Scale.Text = SYS_Draw_Scale
            .txtMISC_ASymbol.Text = SYS_MISC_ASymbol
            .cob_dim_add_bottom.Checked = SYS_Dim_Add_Bottom

            SYS_Load_File_Status = False
            ' Modal, so this handler returns only after the config dialog closes.
            .ShowDialog()
        End With

    End Sub

    Private Sub Panel1_MouseUp(sender As Object, e As MouseEventArgs)
        drag = False
    End Sub

    Private Sub Panel1_MouseMove(sender As Object, e As MouseEventArgs)
        ' Calculate the screen size across a multi-monitor environment
        Dim W As Integer = SystemInformation.VirtualScreen.Width
        Dim H As Integer = SystemInformation.VirtualScreen.Height

        If drag Then
            ' Offset of the cursor since MouseDown. With the cursor at (100,100) on MouseDown and
            ' the form at (50,50), moving to (130,90) gives d = (30,-10) and a new spot of
            ' (80,40).
            Dim d As Point = Point.Subtract(Cursor.Position, New Size(dragCursor))
            Dim newDragSpot = Point.Add(dragForm, New Size(d))

            ' Don't let it go off the left end of the scope
            If newDragSpot.X < 0 Then
                newDragSpot.X = 0
            End If

            ' Don't let it go off the top edge
            If newDragSpot.Y < 0 Then
                newDragSpot.Y = 0
            End If

            ' Don't let it go off the right end of the screene
            If newDragSpot.X + MyBase.Width > W Then
                newDragSpot.X = W - MyBase.Width
            End If

            ' Don't let it go off the bottom end of the screen
            If newDragSpot.Y + MyBase.Height > H Then
                newDragSpot.Y = H - MyBase.Height
            End If

            ' Apply these values for the new position
            MyBase.Location = newDragSpot
        End If
    End Sub

    Private Sub Panel1_MouseDown(sender As Object, e As MouseEventArgs)
        drag = True
        dragCursor = Cursor.Position
        dragForm = MyBase.Location
    End Sub

    Private Sub btnThuNho_Click(sender As Object, e As EventArgs)
        MyBase.WindowState = FormWindowState.Minimized
    End Sub

    Private Sub btnDong_Click(sender As Object, e As EventArgs)
        MyBase.Close()
    End Sub

    Private Sub LinkLabel111_LinkClicked(sender As Object, e As LinkLabelLinkClickedEventArgs) Handles LinkLabel111.LinkClicked

        LinkLabel111.LinkVisited = True
        ' UseShellExecute = True lets the operating system open the address with its default
        ' handler rather than treating it as an executable.
        System.Diagnostics.Process.Start(New System.Diagnostics.ProcessStartInfo("https://www.youtube.com/playlist?list=PL_EXAMPLE_PLAYLIST") With {.UseShellExecute = True})


    End Sub

    ''' <summary>
    ''' Registers the AutoCAD command SETTINGDAM_VALLAVAN, so the same settings dialog as
    ''' btnSetting_Click can be opened from the command line without this form. It loads and fills
    ''' the dialog the same way.
    ''' </summary>
    <Autodesk.AutoCAD.Runtime.CommandMethod("SETTINGDAM_VALLAVAN")>
    Public Sub Setting_Dam()

        Call Load_Config_Info()

        Dim str As Object = My.Computer.Registry.GetValue(REGEDIT_MD, "dim_add_bottom", "YES")
        ' As in btnSetting_Click, only a stored "NO" disables the bottom dimension. A missing
        ' value or key leaves it enabled.
        SYS_Dim_Add_Bottom = If(str IsNot Nothing AndAlso str.ToString() = "NO", False, True)

        Dim Objform As New frmConfig_san

        'Băt đầu Form Config
        SYS_Load_File_Status = True
        With Objform
            .txtLov_top.Text = SYS_Bar_Lov_Top
            .txtLov_Bottom.Text = SYS_Bar_Lov_Bottom
            .txtLoc_top.Text = SYS_Bar_Loc_Top
            .txtLoc_bottom.Text = SYS_Bar_Loc_Bottom
            .txtLod_top.Text = SYS_Bar_Lod_Top
            .txtLod_bottom.Text = SYS_Bar_Lod_Bottom
            .txtLo_Add.Text = SYS_Bar_Lo_Add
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
            .txtMISC_Draw_Scale.Text = SYS_Draw_Scale
            .txtMISC_ASymbol.Text = SYS_MISC_ASymbol
            .cob_dim_add_bottom.Checked = SYS_Dim_Add_Bottom

            SYS_Load_File_Status = False
            .ShowDialog()
        End With

    End Sub

    Private Sub pic_vallaVan_Click(sender As Object, e As EventArgs) Handles pic_vallaVan.Click
        ' OpenShell is given link_WB. The other three icons do the same with link_FB, link_ZL and
        ' link_YTB.
        Call OpenShell(link_WB)
    End Sub

    Private Sub Pic_facebook_Click(sender As Object, e As EventArgs) Handles Pic_facebook.Click
        Call OpenShell(link_FB)
    End Sub

    Private Sub pic_zalo_Click(sender As Object, e As EventArgs) Handles pic_zalo.Click
        Call OpenShell(link_ZL)
    End Sub

    Private Sub pic_youtube_Click(sender As Object, e As EventArgs) Handles pic_youtube.Click
        Call OpenShell(link_YTB)
    End Sub

    Private Sub pic_vallaVan_MouseEnter(sender As Object, e As EventArgs) Handles pic_vallaVan.MouseEnter
        initialSize = pic_vallaVan.Size
        ' Grows the icon by 10% on each side. Width * 0.1 is a Double that is converted to
        ' Integer, so a 40x40 icon becomes 44x44 and a 25x25 icon grows by 2 (2.5 rounds to even).
        pic_vallaVan.Size += New Size(pic_vallaVan.Width * 0.1, pic_vallaVan.Height * 0.1)
    End Sub

    Private Sub pic_vallaVan_MouseLeave(sender As Object, e As EventArgs) Handles pic_vallaVan.MouseLeave
        pic_vallaVan.Size = initialSize
    End Sub

    Private Sub pic_zalo_MouseEnter(sender As Object, e As EventArgs) Handles pic_zalo.MouseEnter
        initialSize = pic_zalo.Size
        pic_zalo.Size += New Size(pic_zalo.Width * 0.1, pic_zalo.Height * 0.1)
    End Sub

    Private Sub pic_zalo_MouseLeave(sender As Object, e As EventArgs) Handles pic_zalo.MouseLeave
        pic_zalo.Size = initialSize
    End Sub

    Private Sub pic_youtube_MouseEnter(sender As Object, e As EventArgs) Handles pic_youtube.MouseEnter
        initialSize = pic_youtube.Size
        pic_youtube.Size += New Size(pic_youtube.Width * 0.1, pic_youtube.Height * 0.1)
    End Sub

    Private Sub pic_youtube_MouseLeave(sender As Object, e As EventArgs) Handles pic_youtube.MouseLeave
        pic_youtube.Size = initialSize
    End Sub

    Private Sub Pic_facebook_MouseEnter(sender As Object, e As EventArgs) Handles Pic_facebook.MouseEnter
        initialSize = Pic_facebook.Size
        Pic_facebook.Size += New Size(Pic_facebook.Width * 0.1, Pic_facebook.Height * 0.1)
    End Sub

    Private Sub butPlan_Selected_Click_1(sender As Object, e As EventArgs) Handles butPlan_Selected.Click
        Call Khoi_Tao_sxcad()
        ' Unlike the other two OK buttons, this path runs no Active_main check.
        If lstPlan.SelectedIndex < 0 Then Call MsgBox("Chưa chọn tầng!", MsgBoxStyle.Information, "Thông báo!") : Exit Sub

        Dim i_plan As Integer = lstPlan.SelectedIndex + 1

        ID_Array = New ArrayList
        Dim temp As ID_info
        ' Adds every beam of the chosen plan in order. A plan with zero beams leaves ID_Array
        ' empty but still returns OK.
        For i_beam = 1 To Plan_List(i_plan).D_Beam_Num
            temp = New ID_info(i_plan, i_beam)
            ID_Array.Add(temp)
        Next
        Me.DialogResult = Windows.Forms.DialogResult.OK 'Ok
        ' Close after setting DialogResult keeps that result. The explicit call matters only if
        ' the form is not shown modally.
        Me.Close()
    End Sub

    Private Sub Pic_facebook_MouseLeave(sender As Object, e As EventArgs) Handles Pic_facebook.MouseLeave
        ' Restores the size stored by the matching MouseEnter, through the shared initialSize
        ' field.
        Pic_facebook.Size = initialSize
    End Sub
End Class

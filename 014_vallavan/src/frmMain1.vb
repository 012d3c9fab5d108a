' Drives a dialog where the user picks which beams of which plans to process, turning the choice
' into plan/beam index pairs in the shared ID_Array and closing with DialogResult OK, or Cancel
' when abandoned. The plan list feeds the beam list through Relist_Beam_List. Each of the three
' pick buttons rebuilds ID_Array from scratch, so only the last pick survives. Two of them first
' run the Active_main check and, when it fails, show an Active_main dialog instead of closing. The
' form also opens frmConfig_san preloaded with the SYS_ settings, from a button or the
' SETTINGDAM_VALLAVAN command, and has drag, minimise, hover-enlarge and picture-link behaviour.
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.ApplicationServices.Core.Application
Imports Autodesk.AutoCAD.DatabaseServices
Imports vallavan.molSYS_TYPE
Imports vallavan.molSYS_VAR
Imports vallavan.mdl_GENERAL
Imports Autodesk.AutoCAD.EditorInput
Imports vallavan.molSETTING_TYPE
Imports vallavan.molSETTING_VAR
Imports vallavan.molFile_VAR
Imports vallavan.molFile
Imports vallavan.molFile_TYPE
Imports System.Math
Imports Autodesk.AutoCAD.Geometry
Imports vallavan.molDATATABLE_VAR
Imports vallavan.mdl_SETUP

Public Class frmMain1

    ''' <summary>
    ''' Closing with Cancel tells the caller that this dialog did not rebuild ID_Array.
    ''' </summary>
    Private Sub butCancel_Click(sender As Object, e As EventArgs) Handles butCancel.Click
        Me.DialogResult = Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

    Private Sub lstPlan_SelectedIndexChanged(sender As Object, e As EventArgs) Handles lstPlan.SelectedIndexChanged
        Dim i_Plan As Integer

        'Cap nhat lai danh sach dam
        i_Plan = CInt(lstPlan.SelectedIndex) + 1
        ' SelectedIndex is -1 when nothing is selected, which gives i_Plan 0 and is rejected here;
        ' otherwise list row 0 maps to plan 1, because plans are numbered from 1.
        If i_Plan < 1 Then
            Exit Sub
        End If

        ' Relist_Beam_List refills the beam list for this plan, so rows later picked in lstBeam
        ' refer to this plan's beams.
        Call Relist_Beam_List(Me, i_Plan)
    End Sub

    ''' <summary>
    ''' Collects every beam of every plan. Example: with Plan_Num 2, plan 1 holding 3 beams and plan
    ''' 2 holding 2, ID_Array ends as (1,1),(1,2),(1,3),(2,1),(2,2), five entries in plan-then-beam
    ''' order.
    ''' </summary>
    Private Sub butPlan_All_Click(sender As Object, e As EventArgs) Handles butPlan_All.Click
        Dim i As Integer, j As Integer
        Dim flag As Boolean
        Dim as_click As Active_main = New Active_main
        flag = as_click.Kiem_Tra_Ban_Quyen99()
        ' ID_Array is built and the dialog closed only when the Active_main check returns True;
        ' otherwise the form stays open behind a modal Active_main dialog.
        If flag = True Then


            Dim ID_Temp As ID_info

            'Khoi dong bien luu cac ID da chon
            ID_Array = New ArrayList

            Dim ed As Editor

            'Tinh tong ID
            For i = 1 To Plan_Num
                ' A plan whose D_Beam_Num is 0 adds nothing, because the inner loop runs no times.
                For j = 1 To Plan_List(i).D_Beam_Num
                    'Them phan tu vao ID_Array
                    ID_Temp = New ID_info(i, j)
                    ID_Array.Add(ID_Temp)
                Next
            Next

            'Dong dialog va release queyform
            Me.DialogResult = Windows.Forms.DialogResult.OK
            ' DialogResult is set to OK before Close, so the caller sees OK. The thank-you message
            ' and SetLayerColor_SETUP run while the form is still open.
            ed = DocumentManager.MdiActiveDocument.Editor
            ed.WriteMessage(vbLf & "Cảm ơn bạn đã sử dụng vallaVan!")
            SetLayerColor_SETUP()
            Me.Close()
        Else
            Dim abc As Active_main = New Active_main
            ' ShowModalDialog blocks until the Active_main dialog closes; this form's DialogResult
            ' is left unset and the form stays open.
            Autodesk.AutoCAD.ApplicationServices.Application.ShowModalDialog(abc)

        End If

    End Sub

    ''' <summary>
    ''' Takes all beams of the one selected plan, without the Active_main check that the other two
    ''' pick buttons run.
    ''' </summary>
    Private Sub butPlan_Selected_Click(sender As Object, e As EventArgs) Handles butPlan_Selected.Click
        Dim i_Plan As Integer
        Dim j As Integer
        Dim ID_Temp As ID_info

        ' Without this guard, SelectedIndex -1 would make i_Plan 0, which is not a plan number
        ' here because plans start at 1.
        If lstPlan.SelectedIndex < 0 Then
            MsgBox("Chưa chọn Mặt bằng!", vbInformation, "Thông báo!")
            Exit Sub
        End If

        'Luu lai so Mat bang
        i_Plan = CInt(lstPlan.SelectedIndex) + 1
        'Khoi dong bien chua ID
        ID_Array = New ArrayList

        ' Beam numbers run from 1 to D_Beam_Num, so for plan p with 4 beams the array holds (p,1)
        ' through (p,4).
        For j = 1 To Plan_List(i_Plan).D_Beam_Num

            'Them phan tu vao ID_Array
            ID_Temp = New ID_info(i_Plan, j)
            ID_Array.Add(ID_Temp)

        Next

        'Dong dialog va release queyform
        Me.DialogResult = Windows.Forms.DialogResult.OK
        Me.Close()
        Exit Sub

    End Sub

    ''' <summary>
    ''' Adds only the beams highlighted in lstBeam, paired with the plan currently selected in
    ''' lstPlan.
    ''' </summary>
    Private Sub butBeam_Selected_Click(sender As Object, e As EventArgs) Handles butBeam_Selected.Click
        Dim i_Plan As Integer, i_Beam As Integer
        Dim j As Integer
        Dim ID_Temp As ID_info
        Dim access As Active_main = New Active_main()
        Dim flag As Boolean = access.Kiem_Tra_Ban_Quyen99()
        If flag = True Then
            'Kiem tra chon Dam hay chua
            If lstBeam.SelectedIndices.Count = 0 Then
                MsgBox("Chưa chọn Dầm!", vbInformation, "Thông báo!")
                Exit Sub
            End If

            'Luu lai so Mat bang
            i_Plan = CInt(lstPlan.SelectedIndex) + 1
            'Khoi dong bien chua ID
            ID_Array = New ArrayList

            'Lap cac dam duoc chon
            For j = 1 To lstBeam.SelectedIndices.Count
                'Luu lai phan tu duoc chon
                i_Beam = lstBeam.SelectedIndices(j - 1) + 1

                'Them phan tu vao ID_Array
                ID_Temp = New ID_info(i_Plan, i_Beam)
                ' The beam number is the zero-based SelectedIndices entry plus 1. For example,
                ' highlighting rows 0 and 2 of plan 3 adds (3,1) and (3,3).
                ID_Array.Add(ID_Temp)

            Next

            'Dong dialog va release queyform
            Me.DialogResult = Windows.Forms.DialogResult.OK
            ' Uses the same closing order as the all-plans button: OK first, then the message and
            ' layer colours, then Close.
            Dim ed As Editor = DocumentManager.MdiActiveDocument.Editor
            ed.WriteMessage(vbLf & "Cảm ơn bạn đã sử dụng vallaVan!")
            SetLayerColor_SETUP()
            Me.Close()
            Exit Sub

        Else

            Dim aa As Active_main = New Active_main
            Autodesk.AutoCAD.ApplicationServices.Application.ShowModalDialog(aa)
            Exit Sub

        End If
    End Sub

    ''' <summary>
    ''' Load_Config_Info runs first so that the SYS_ values copied into the form are current.
    ''' Setting_Dam repeats the same steps.
    ''' </summary>
    Private Sub btnSetting_Click(sender As Object, e As EventArgs) Handles btnSetting.Click
        Call Load_Config_Info()

        Dim frm As New frmConfig_san
        ' SYS_Load_File_Status is True only while the controls are being filled and is reset
        ' before ShowDialog.
        SYS_Load_File_Status = True

        With frm
            .txtLov_top.Text = SYS_Bar_Lov_Top
            .txtLov_Bottom.Text = SYS_Bar_Lov_Bottom

            .txtLoc_top.Text = SYS_Bar_Loc_Top
            .txtLoc_bottom.Text = SYS_Bar_Loc_Bottom

            .txtLod_top.Text = SYS_Bar_Lod_Top
            .txtLod_bottom.Text = SYS_Bar_Lod_Bottom

            .txtLo_Add.Text = SYS_Bar_Lo_Add
            ' SYS_CACH_TINH_NEO is held as a number. Only the value 1 checks the box; any other
            ' value clears it.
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
            ' ShowDialog blocks until frmConfig_san closes, and its result is not read here.
            .ShowDialog()
        End With
    End Sub

#Region "Tu tuyen"

    ''' <summary>
    ''' drag is True between mouse down and mouse up. dragCursor and dragForm hold the cursor and
    ''' form positions at the press, so each move is measured from that point.
    ''' </summary>
    Private drag As Boolean = False
    Private dragCursor As Point
    Private dragForm As Point

    Private Sub Panel1_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)

        drag = False

    End Sub

    Private Sub Panel1_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
        Dim SCREEN_X As Integer
        Dim SCREEN_Y As Integer
        Dim aa As Point
        Dim bb As Point
        'Tu tuyen
        SCREEN_X = SystemInformation.VirtualScreen.Width
        SCREEN_Y = SystemInformation.VirtualScreen.Height

        If drag Then
            ' The new position is the form's start position plus how far the cursor has moved
            ' since the press, then clamped to the virtual screen. Example: with a virtual width
            ' of 1920, a form width of 800, a start X of 900 and the cursor moved 600 right, X is
            ' 1500, which is clamped to 1120.
            aa = Point.Subtract(Cursor.Position, New Size(dragCursor))
            bb = Point.Add(dragForm, New Size(aa))
            If bb.X < 0 Then
                bb.X = 0
            End If
            If bb.Y < 0 Then
                bb.Y = 0
            End If
            If bb.X + Width > SCREEN_X Then
                bb.X = SCREEN_X - Width
            End If
            If bb.Y + Height > SCREEN_Y Then
                bb.Y = SCREEN_Y - Height
            End If
            Me.Location = bb
        End If
    End Sub

    Private Sub Panel1_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
        ' Capturing both positions on press lets MouseMove work from fixed origins instead of
        ' accumulating per-move deltas.
        drag = True
        ' Tu tuyen
        dragCursor = Cursor.Position
        dragForm = Me.Location
    End Sub

    Private Sub btnThuNho_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        WindowState = FormWindowState.Minimized
    End Sub

    Private Sub btnDong_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Me.Close()
    End Sub
#End Region

    Private Sub LinkLabel111_LinkClicked(sender As Object, e As LinkLabelLinkClickedEventArgs) Handles LinkLabel111.LinkClicked
        LinkLabel111.LinkVisited = True
        System.Diagnostics.Process.Start("https://www.youtube.com/playlist?list=PLACEHOLDER_PLAYLIST_ID")
    End Sub

    ''' <summary>
    ''' Registered as an AutoCAD command, this repeats btnSetting_Click's steps so that the settings
    ''' dialog can be opened without going through this form's button.
    ''' </summary>
    <CommandMethod("SETTINGDAM_VALLAVAN")>
    Public Sub Setting_Dam()
        Call Load_Config_Info()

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

    Private Sub pic_vallaVan_Click(sender As Object, e As EventArgs) Handles pic_vallaVan.Click

        ' link_WB, link_FB, link_ZL and link_YTB come from the imported modules and are passed
        ' unchanged to Process.Start.
        Process.Start(link_WB)
    End Sub

    Private Sub Pic_facebook_Click(sender As Object, e As EventArgs) Handles Pic_facebook.Click
        Process.Start(link_FB)
    End Sub

    Private Sub pic_zalo_Click(sender As Object, e As EventArgs) Handles pic_zalo.Click
        Process.Start(link_ZL)

    End Sub

    Private Sub pic_youtube_Click(sender As Object, e As EventArgs) Handles pic_youtube.Click
        Process.Start(link_YTB)

    End Sub

    ''' <summary>
    ''' One initialSize field serves all four pictures. This works because each MouseEnter stores
    ''' the size of the picture being entered before that picture's MouseLeave restores it.
    ''' </summary>
    Private initialSize As Size
    Private Sub pic_vallaVan_MouseEnter(sender As Object, e As EventArgs) Handles pic_vallaVan.MouseEnter
        initialSize = pic_vallaVan.Size

        ' The picture grows by 10% in each direction, rounded by CInt; a 100 by 50 picture becomes
        ' 110 by 55.
        pic_vallaVan.Size += New Size(CInt(pic_vallaVan.Width * 0.1), CInt(pic_vallaVan.Height * 0.1))
    End Sub

    Private Sub pic_vallaVan_MouseLeave(sender As Object, e As EventArgs) Handles pic_vallaVan.MouseLeave
        ' The saved size is restored rather than shrinking by 10%, because taking 10% off 110
        ' gives 99, not 100.
        pic_vallaVan.Size = initialSize
    End Sub

    ''' <summary>
    ''' Uses the same enlarge-on-enter, restore-on-leave pattern as pic_vallaVan, sharing
    ''' initialSize.
    ''' </summary>
    Private Sub pic_zalo_MouseEnter(sender As Object, e As EventArgs) Handles pic_zalo.MouseEnter
        initialSize = pic_zalo.Size

        pic_zalo.Size += New Size(CInt(pic_zalo.Width * 0.1), CInt(pic_zalo.Height * 0.1))
    End Sub

    Private Sub pic_zalo_MouseLeave(sender As Object, e As EventArgs) Handles pic_zalo.MouseLeave
        pic_zalo.Size = initialSize
    End Sub

    Private Sub pic_youtube_MouseEnter(sender As Object, e As EventArgs) Handles pic_youtube.MouseEnter
        initialSize = pic_youtube.Size

        pic_youtube.Size += New Size(CInt(pic_youtube.Width * 0.1), CInt(pic_youtube.Height * 0.1))
    End Sub

    Private Sub pic_youtube_MouseLeave(sender As Object, e As EventArgs) Handles pic_youtube.MouseLeave
        pic_youtube.Size = initialSize
    End Sub

    Private Sub Pic_facebook_MouseEnter(sender As Object, e As EventArgs) Handles Pic_facebook.MouseEnter
        initialSize = Pic_facebook.Size

        Pic_facebook.Size += New Size(CInt(Pic_facebook.Width * 0.1), CInt(Pic_facebook.Height * 0.1))
    End Sub

    Private Sub Pic_facebook_MouseLeave(sender As Object, e As EventArgs) Handles Pic_facebook.MouseLeave
        Pic_facebook.Size = initialSize
    End Sub
End Class

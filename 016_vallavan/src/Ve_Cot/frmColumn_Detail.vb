' Drives a column-detail dialog that edits longitudinal bars and stirrups for the current story
' group, using slot 0 of the column arrays as a working copy. Each combo or number handler writes
' its value into slot 0, reruns stirrup design or the manual placement where needed, refreshes the
' steel labels and redraws the section. While SYS_Load_File_Status is True, handlers only adjust
' dependent controls and skip every write, so filling the controls from data does not echo back
' into it. Button5 commits slot 0 to the selected column, optionally copies it up through matching
' story groups, redraws the model and closes.
Namespace Ve_Cot
Public Class frmColumn_Detail
    ''' <summary>
    ''' Drag state for moving the window by Panel1: the flag plus the cursor and form positions
    ''' captured on MouseDown.
    ''' </summary>
    Private drag As Boolean = False
    Private dragCursor As Point
    Private dragForm As Point
    ''' <summary>
    ''' One size shared by all four hover images; it works because only one image can be under the
    ''' mouse at a time.
    ''' </summary>
    Private initialSize As Size
    ''' <summary>
    ''' Fills the bar count, total area and ratio labels from slot 0 of the current story group. The
    ''' ratio reparses the already rounded area text and divides by both section sides, times 10000:
    ''' area 20.11 with sides 400 and 400 gives 20.11/160000*10000 = 1.2569, shown as "1.26 %". The
    ''' division is done in Double, so a zero side does not throw.
    ''' </summary>
    Private Sub Hien_Thi_Thong_Tin_Cot_Thep()
        With molSYS_VAR.Data_Column_Properties_List(0, molSYS_VAR.SYS_Current_GStory_ID)
            lblBar_Num.Text = molFunc.Return_Tong_Hop_So_Luong_Thep_Doc(0, molSYS_VAR.SYS_Current_GStory_ID)
            lblBar_As.Text = CStr(Math.Round(molFunc.Return_Tong_Hop_Dien_Tich_Thep_Doc(0, molSYS_VAR.SYS_Current_GStory_ID), 2))
            lblBar_Muy.Text = CStr(Math.Round(CDbl(lblBar_As.Text) / CDbl(.B_Section.A_Cx) / CDbl(.B_Section.B_Cy) * CDbl(10000), 2)) & " %"
        End With
    End Sub
    ''' <summary>
    ''' The combo is enabled or disabled before the load guard, so the control state stays right
    ''' while a file is being loaded.
    ''' </summary>
    Private Sub chkBar_Add_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles chkBar_Add.CheckedChanged
        If chkBar_Add.Checked = True Then
            cboFi_Bar_Add.Enabled = True
        Else
            cboFi_Bar_Add.Enabled = False
        End If
        If molSYS_VAR.SYS_Load_File_Status = True Then Exit Sub

        If chkBar_Add.Checked = True Then
            ' Checking stores the currently shown extra diameter and turns its use on; unchecking
            ' only turns the flag off and leaves the stored diameter as it was.
            molSYS_VAR.Data_Column_Properties_List(0, molSYS_VAR.SYS_Current_GStory_ID).C_Bar.C_Fi_Sub = CInt(cboFi_Bar_Add.SelectedItem)
            molSYS_VAR.Data_Column_Properties_List(0, molSYS_VAR.SYS_Current_GStory_ID).C_Bar.D_Fi_Use_Sub = True
        Else
            molSYS_VAR.Data_Column_Properties_List(0, molSYS_VAR.SYS_Current_GStory_ID).C_Bar.D_Fi_Use_Sub = False
        End If

        Hien_Thi_Thong_Tin_Cot_Thep()
        molDraw_Main.Draw_Detail_Section(0, molSYS_VAR.SYS_Current_GStory_ID)
    End Sub

    ''' <summary>
    ''' Refills the extra-bar list with only the entries before the selected main diameter. With
    ''' index 3 selected it gets items 0 to 2 and preselects item 2. At index 0 the list is empty
    ''' and the checkbox is forced off and disabled.
    ''' </summary>
    Private Sub cboFi_Bar_Main_SelectedIndexChanged(sender As System.Object, e As System.EventArgs) Handles cboFi_Bar_Main.SelectedIndexChanged
        cboFi_Bar_Add.Items.Clear()
        For i As Integer = 0 To cboFi_Bar_Main.SelectedIndex - 1
            cboFi_Bar_Add.Items.Add(cboFi_Bar_Main.Items(i))
        Next
        If cboFi_Bar_Main.SelectedIndex = 0 Then
            ' Unchecking here raises chkBar_Add_CheckedChanged, which itself writes the flag and
            ' redraws unless a file is loading.
            chkBar_Add.Checked = False
            chkBar_Add.Enabled = False
        Else
            chkBar_Add.Enabled = True
            molFunc.FORM_Set_Combo_Select_Item(cboFi_Bar_Add, CStr(cboFi_Bar_Main.Items(cboFi_Bar_Main.SelectedIndex - 1)))
        End If

        If molSYS_VAR.SYS_Load_File_Status = True Then Exit Sub
        molSYS_VAR.Data_Column_Properties_List(0, molSYS_VAR.SYS_Current_GStory_ID).C_Bar.B_Fi_Main = CInt(cboFi_Bar_Main.SelectedItem)
        ' Also stored as the program-wide design default, besides the slot 0 value.
        molSYS_VAR.SYS_DESIGN_Bar_Fi_Main = CInt(cboFi_Bar_Main.SelectedItem)
        ' When no extra bars are in use the flag is cleared again, because the checkbox may
        ' already have been unchecked and its handler would not fire.
        If chkBar_Add.Checked = False Then
            molSYS_VAR.Data_Column_Properties_List(0, molSYS_VAR.SYS_Current_GStory_ID).C_Bar.D_Fi_Use_Sub = False
        End If

        ' Only the labels are refreshed here; no section redraw follows in this handler.
        Hien_Thi_Thong_Tin_Cot_Thep()
    End Sub

    Private Sub frmColumn_Detail_Load(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load
        Me.AutoScaleMode = AutoScaleMode.Dpi
        ' The apply-to-upper option starts checked each time the form loads.
        chkGEI_Apply_To_Upper.Checked = True
    End Sub

    ''' <summary>
    ''' Changing the bar count along X reruns automatic stirrup design for slot 0, because stirrup
    ''' positions depend on the bar count, and then refreshes labels and drawing.
    ''' </summary>
    Private Sub cboNCx_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cboNCx.SelectedIndexChanged
        If molSYS_VAR.SYS_Load_File_Status = True Then Exit Sub
        molSYS_VAR.Data_Column_Properties_List(0, molSYS_VAR.SYS_Current_GStory_ID).C_Bar.E_nCx = CInt(cboNCx.SelectedItem)
        With molSYS_VAR.Data_Column_List(molSYS_VAR.SYS_Current_Column_ID)
            molDesign.Column_AutoDesign_Stirrup(0, molSYS_VAR.SYS_Current_GStory_ID)
        End With
        Hien_Thi_Thong_Tin_Cot_Thep()
        molDraw_Main.Draw_Detail_Section(0, molSYS_VAR.SYS_Current_GStory_ID)
    End Sub

    ''' <summary>
    ''' Same sequence as the X handler, for the bar count along Y.
    ''' </summary>
    Private Sub cboNCy_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cboNCy.SelectedIndexChanged
        If molSYS_VAR.SYS_Load_File_Status = True Then Exit Sub
        molSYS_VAR.Data_Column_Properties_List(0, molSYS_VAR.SYS_Current_GStory_ID).C_Bar.F_nCy = CInt(cboNCy.SelectedItem)
        molDesign.Column_AutoDesign_Stirrup(0, molSYS_VAR.SYS_Current_GStory_ID)
        Hien_Thi_Thong_Tin_Cot_Thep()
        molDraw_Main.Draw_Detail_Section(0, molSYS_VAR.SYS_Current_GStory_ID)
    End Sub

    Private Sub cboFi_Bar_Add_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cboFi_Bar_Add.SelectedIndexChanged
        If molSYS_VAR.SYS_Load_File_Status = True Then Exit Sub
        ' The diameter is stored only while extra bars are switched on; otherwise the list change
        ' is ignored.
        If chkBar_Add.Checked Then
            molSYS_VAR.Data_Column_Properties_List(0, molSYS_VAR.SYS_Current_GStory_ID).C_Bar.C_Fi_Sub = CInt(cboFi_Bar_Add.SelectedItem)
            Hien_Thi_Thong_Tin_Cot_Thep()
        End If
    End Sub

    ''' <summary>
    ''' Stirrup diameter goes to slot 0 and to the program-wide design default; the section is not
    ''' redrawn here.
    ''' </summary>
    Private Sub cboFi_STI_Main_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cboFi_STI_Main.SelectedIndexChanged
        If molSYS_VAR.SYS_Load_File_Status = True Then Exit Sub
        molSYS_VAR.Data_Column_Properties_List(0, molSYS_VAR.SYS_Current_GStory_ID).D_Stirrup.A_Fi_Main = CInt(cboFi_STI_Main.SelectedItem)
        molSYS_VAR.SYS_DESIGN_Stirrup_Fi_Main = CInt(cboFi_STI_Main.SelectedItem)
    End Sub

    Private Sub cboFi_STI_Add_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cboFi_STI_Add.SelectedIndexChanged
        If molSYS_VAR.SYS_Load_File_Status = True Then Exit Sub
        molSYS_VAR.Data_Column_Properties_List(0, molSYS_VAR.SYS_Current_GStory_ID).D_Stirrup.E_Sub_Fi = CInt(cboFi_STI_Add.SelectedItem)
        molSYS_VAR.SYS_DESIGN_Stirrup_Fi_Sub = CInt(cboFi_STI_Add.SelectedItem)
    End Sub

    ''' <summary>
    ''' A value of 0 hands X sub-stirrups back to automatic design, and any other value places that
    ''' many by hand against the current X bar count. Labels are not refreshed, only the section is
    ''' redrawn.
    ''' </summary>
    Private Sub numSubNx_ValueChanged(sender As Object, e As EventArgs) Handles numSubNx.ValueChanged
        If molSYS_VAR.SYS_Load_File_Status = True Then Exit Sub
        Dim subNx As Integer = Convert.ToInt32(numSubNx.Value)
        Dim numBarX As Integer = molSYS_VAR.Data_Column_Properties_List(0, molSYS_VAR.SYS_Current_GStory_ID).C_Bar.E_nCx

        If subNx = 0 Then
            ' Tự động
            molDesign.Column_AutoDesign_Stirrup(0, molSYS_VAR.SYS_Current_GStory_ID)
        Else
            ' Nhập tay
            SetManualStirrupX(0, molSYS_VAR.SYS_Current_GStory_ID, subNx, numBarX)
        End If

        molDraw_Main.Draw_Detail_Section(0, molSYS_VAR.SYS_Current_GStory_ID)
    End Sub

    Private Sub numSubNy_ValueChanged(sender As Object, e As EventArgs) Handles numSubNy.ValueChanged
        If molSYS_VAR.SYS_Load_File_Status = True Then Exit Sub
        Dim subNy As Integer = Convert.ToInt32(numSubNy.Value)
        Dim numBarY As Integer = molSYS_VAR.Data_Column_Properties_List(0, molSYS_VAR.SYS_Current_GStory_ID).C_Bar.F_nCy

        If subNy = 0 Then
            ' Tự động
            molDesign.Column_AutoDesign_Stirrup(0, molSYS_VAR.SYS_Current_GStory_ID)
        Else
            ' Nhập tay
            SetManualStirrupY(0, molSYS_VAR.SYS_Current_GStory_ID, subNy, numBarY)
        End If

        molDraw_Main.Draw_Detail_Section(0, molSYS_VAR.SYS_Current_GStory_ID)
    End Sub
    ''' <summary>
    ''' Stores the sub-stirrup count and fills entries 1 to subNx of the X stirrup list, each
    ''' anchored on a bar index between 2 and nCx-1, leaving out the two end bars. Positions are
    ''' spread evenly and rounded with CInt, which rounds halves to even. nCx = 6 and subNx = 3 give
    ''' 2, 4 (from 3.5) and 5, and subNx = 1 gives (2+5)\2 = 3. Entries above subNx are left as they
    ''' were.
    ''' </summary>
    Private Sub SetManualStirrupX(colId As Integer, gStoryId As Integer, subNx As Integer, nCx As Integer)
        molSYS_VAR.Data_Column_Properties_List(colId, gStoryId).D_Stirrup.G_Sub_Nx = subNx

        Dim sttLeft As Integer = 2
        Dim sttRight As Integer = nCx - 1

        For i As Integer = 1 To subNx
            Dim stt As Integer
            If subNx = 1 Then
                stt = (sttLeft + sttRight) \ 2
            Else
                stt = CInt(sttLeft + (sttRight - sttLeft) * (i - 1) / (subNx - 1))
            End If
            ' Clamp stt within [sttLeft, sttRight]
            stt = Math.Max(sttLeft, Math.Min(sttRight, stt))
            ' Set stirrup
            molSYS_VAR.Data_Column_Stirrup_X_List(colId, gStoryId, i).B_Type = 2
            molSYS_VAR.Data_Column_Stirrup_X_List(colId, gStoryId, i).C_Bar_ID_1 = stt
            molSYS_VAR.Data_Column_Stirrup_X_List(colId, gStoryId, i).A_Label = i
        Next
    End Sub
    ''' <summary>
    ''' Mirror of SetManualStirrupX for the Y direction, anchoring on bars 2 to nCy-1 with the same
    ''' even spread, rounding and clamp.
    ''' </summary>
    Private Sub SetManualStirrupY(colId As Integer, gStoryId As Integer, subNy As Integer, nCy As Integer)
        molSYS_VAR.Data_Column_Properties_List(colId, gStoryId).D_Stirrup.H_Sub_Ny = subNy

        Dim sttDown As Integer = 2
        Dim sttUp As Integer = nCy - 1

        For i As Integer = 1 To subNy
            Dim stt As Integer
            If subNy = 1 Then
                ' Chỉ có 1 thanh → đặt ở giữa
                stt = (sttDown + sttUp) \ 2
            Else
                stt = CInt(sttDown + (sttUp - sttDown) * (i - 1) / (subNy - 1))
            End If
            ' Clamp stt within [sttDown, sttUp]
            stt = Math.Max(sttDown, Math.Min(sttUp, stt))
            ' Set stirrup
            molSYS_VAR.Data_Column_Stirrup_Y_List(colId, gStoryId, i).B_Type = 2
            molSYS_VAR.Data_Column_Stirrup_Y_List(colId, gStoryId, i).C_Bar_ID_1 = stt
            molSYS_VAR.Data_Column_Stirrup_Y_List(colId, gStoryId, i).A_Label = i
        Next
    End Sub

    ''' <summary>
    ''' Copies the slot 0 working copy into the selected column. Stirrup list entries are copied
    ''' only up to the sub counts in slot 0, so higher entries of the target keep their old values.
    ''' </summary>
    Private Sub Button5_Click(sender As Object, e As EventArgs) Handles Button5.Click
        molSYS_VAR.Data_Column_Properties_List(molSYS_VAR.SYS_Current_Column_ID, molSYS_VAR.SYS_Current_GStory_ID) = molSYS_VAR.Data_Column_Properties_List(0, molSYS_VAR.SYS_Current_GStory_ID)
        For j As Integer = 1 To molSYS_VAR.Data_Column_Properties_List(0, molSYS_VAR.SYS_Current_GStory_ID).D_Stirrup.G_Sub_Nx
            molSYS_VAR.Data_Column_Stirrup_X_List(molSYS_VAR.SYS_Current_Column_ID, molSYS_VAR.SYS_Current_GStory_ID, j) = molSYS_VAR.Data_Column_Stirrup_X_List(0, molSYS_VAR.SYS_Current_GStory_ID, j)
        Next
        For j As Integer = 1 To molSYS_VAR.Data_Column_Properties_List(0, molSYS_VAR.SYS_Current_GStory_ID).D_Stirrup.H_Sub_Ny
            molSYS_VAR.Data_Column_Stirrup_Y_List(molSYS_VAR.SYS_Current_Column_ID, molSYS_VAR.SYS_Current_GStory_ID, j) = molSYS_VAR.Data_Column_Stirrup_Y_List(0, molSYS_VAR.SYS_Current_GStory_ID, j)
        Next

        If chkGEI_Apply_To_Upper.Checked = True Then
            ' Walks upward through story groups and stops at the first one whose section size
            ' differs from the current group, so reinforcement only spreads through a run of
            ' identical sections.
            For Sl_Id As Integer = molSYS_VAR.SYS_Current_GStory_ID + 1 To molSYS_VAR.Data_Story_Group_Num
                If molSYS_VAR.Data_Column_Properties_List(molSYS_VAR.SYS_Current_Column_ID, Sl_Id).B_Section.A_Cx <> molSYS_VAR.Data_Column_Properties_List(molSYS_VAR.SYS_Current_Column_ID, molSYS_VAR.SYS_Current_GStory_ID).B_Section.A_Cx Then Exit For
                If molSYS_VAR.Data_Column_Properties_List(molSYS_VAR.SYS_Current_Column_ID, Sl_Id).B_Section.B_Cy <> molSYS_VAR.Data_Column_Properties_List(molSYS_VAR.SYS_Current_Column_ID, molSYS_VAR.SYS_Current_GStory_ID).B_Section.B_Cy Then Exit For
                ' The source is the current column's own group, which the previous step has just
                ' filled from slot 0.
                molSYS_VAR.Data_Column_Properties_List(molSYS_VAR.SYS_Current_Column_ID, Sl_Id).C_Bar = molSYS_VAR.Data_Column_Properties_List(molSYS_VAR.SYS_Current_Column_ID, molSYS_VAR.SYS_Current_GStory_ID).C_Bar
                molSYS_VAR.Data_Column_Properties_List(molSYS_VAR.SYS_Current_Column_ID, Sl_Id).D_Stirrup = molSYS_VAR.Data_Column_Properties_List(molSYS_VAR.SYS_Current_Column_ID, molSYS_VAR.SYS_Current_GStory_ID).D_Stirrup

                For j As Integer = 1 To molSYS_VAR.Data_Column_Properties_List(0, molSYS_VAR.SYS_Current_GStory_ID).D_Stirrup.G_Sub_Nx
                    molSYS_VAR.Data_Column_Stirrup_X_List(molSYS_VAR.SYS_Current_Column_ID, Sl_Id, j) = molSYS_VAR.Data_Column_Stirrup_X_List(0, molSYS_VAR.SYS_Current_GStory_ID, j)
                Next
                For j As Integer = 1 To molSYS_VAR.Data_Column_Properties_List(0, molSYS_VAR.SYS_Current_GStory_ID).D_Stirrup.H_Sub_Ny
                    molSYS_VAR.Data_Column_Stirrup_Y_List(molSYS_VAR.SYS_Current_Column_ID, Sl_Id, j) = molSYS_VAR.Data_Column_Stirrup_Y_List(0, molSYS_VAR.SYS_Current_GStory_ID, j)
                Next
            Next
        End If

        ' The whole model is redrawn so the committed change shows before the dialog closes.
        Call molDraw_Main.Draw_General_Model()
        ' --- Đóng form sau khi hoàn tất ---
        Me.Close()
    End Sub
    ''' <summary>
    ''' Closes without committing, so edits stay only in slot 0 and never reach the selected column.
    ''' </summary>
    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        Me.Close()
    End Sub
    Private Sub btnThuNho_Click(sender As Object, e As EventArgs)
        Me.WindowState = FormWindowState.Minimized
    End Sub
    Private Sub Panel1_MouseUp(sender As Object, e As MouseEventArgs) Handles Panel1.MouseUp
        drag = False
    End Sub
    ''' <summary>
    ''' Moves the form by the cursor's offset since MouseDown and keeps it inside the virtual screen
    ''' size. Starting at cursor (500,300) with the form at (100,100), a cursor at (550,280) moves
    ''' the form to (150,80).
    ''' </summary>
    Private Sub Panel1_MouseMove(sender As Object, e As MouseEventArgs) Handles Panel1.MouseMove
        Dim maxScreenWidth As Integer = Windows.Forms.SystemInformation.VirtualScreen.Width
        Dim maxScreenHeight As Integer = Windows.Forms.SystemInformation.VirtualScreen.Height
        If drag Then
            Dim currentScreenPos As Point = Point.Subtract(Cursor.Position, New Size(dragCursor))
            Dim newLocation As Point = Point.Add(dragForm, New Size(currentScreenPos))
            If newLocation.X < 0 Then newLocation.X = 0
            If newLocation.Y < 0 Then newLocation.Y = 0
            If newLocation.X + Me.Width > maxScreenWidth Then newLocation.X = maxScreenWidth - Me.Width
            If newLocation.Y + Me.Height > maxScreenHeight Then newLocation.Y = maxScreenHeight - Me.Height
            Me.Location = newLocation
        End If
    End Sub
    ''' <summary>
    ''' Captures both start points, so each move is computed from the grab position and not from the
    ''' previous move.
    ''' </summary>
    Private Sub Panel1_MouseDown(sender As Object, e As MouseEventArgs) Handles Panel1.MouseDown
        drag = True
        dragCursor = Cursor.Position
        dragForm = Me.Location
    End Sub
    Private Sub btnDong_Click(sender As Object, e As EventArgs)
        Me.Close()
    End Sub

    ''' <summary>
    ''' Each image click passes a value held in Module_vallavan to OpenShell.
    ''' </summary>
    Private Sub pic_vallaVan_Click(sender As System.Object, e As System.EventArgs) Handles pic_vallaVan.Click
        mdl_vallavan_chung.OpenShell(Module_vallavan.link_WB)
    End Sub

    Private Sub Pic_facebook_Click(sender As System.Object, e As System.EventArgs) Handles Pic_facebook.Click
        mdl_vallavan_chung.OpenShell(Module_vallavan.link_FB)
    End Sub

    Private Sub pic_zalo_Click(sender As System.Object, e As System.EventArgs) Handles pic_zalo.Click
        mdl_vallavan_chung.OpenShell(Module_vallavan.link_ZL)
    End Sub

    Private Sub pic_youtube_Click(sender As System.Object, e As System.EventArgs) Handles pic_youtube.Click
        mdl_vallavan_chung.OpenShell(Module_vallavan.link_YTB)
    End Sub
    ''' <summary>
    ''' Saves the current size, then grows the image by 10 percent on each side: 40x40 becomes
    ''' 44x44, and MouseLeave restores the saved size.
    ''' </summary>
    Private Sub pic_vallaVan_MouseEnter(sender As Object, e As EventArgs) Handles pic_vallaVan.MouseEnter
        initialSize = pic_vallaVan.Size
        pic_vallaVan.Size += New Size(CInt(pic_vallaVan.Width * 0.1), CInt(pic_vallaVan.Height * 0.1))
    End Sub
    Private Sub pic_vallaVan_MouseLeave(sender As Object, e As EventArgs) Handles pic_vallaVan.MouseLeave
        pic_vallaVan.Size = initialSize
    End Sub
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

    Private lastMousePosition As Point
    ''' <summary>
    ''' With the left button held the cross is drawn at once on the surface; otherwise only the
    ''' cursor and the saved position are updated, and the Paint handler draws later.
    ''' </summary>
    Private Sub Picture_2_MouseMove(sender As Object, e As MouseEventArgs) Handles picDetail.MouseMove
        If e.Button = MouseButtons.Left Then
            DrawCrosshair(e.Location) ' Vẽ ngay vào vị trí chuột giữ
        Else
            UpdateCrosshairPosition(e.Location) ' Vẽ tại vị trí hiện tại
        End If
    End Sub
    ''' <summary>
    ''' Draws a 40-pixel cross straight onto the picture with CreateGraphics after clearing it to
    ''' white. Nothing of it is kept, so the next Paint covers it.
    ''' </summary>
    Private Sub DrawCrosshair(location As Point)
        Using g As Graphics = picDetail.CreateGraphics()
            g.Clear(Color.White)
            g.DrawLine(Pens.Black, location.X - 20, location.Y, location.X + 20, location.Y)
            g.DrawLine(Pens.Black, location.X, location.Y - 20, location.X, location.Y + 20)
        End Using
    End Sub
    Private Sub UpdateCrosshairPosition(location As Point)
        If picDetail.ClientRectangle.Contains(location) Then
            picDetail.Cursor = Cursors.Cross
            ' Invalidate only queues a repaint, so the paint runs after lastMousePosition below
            ' has been set and reads the new value.
            picDetail.Invalidate()
            lastMousePosition = location
        Else
            picDetail.Cursor = Cursors.Default
        End If
    End Sub

    Private Sub Picture_2_Paint(sender As Object, e As PaintEventArgs) Handles picDetail.Paint
        ' Point.Empty, which is (0,0), marks that no position has been recorded yet, so a pointer
        ' exactly at (0,0) draws nothing.
        If lastMousePosition <> Point.Empty Then
            e.Graphics.DrawLine(Pens.White, lastMousePosition.X - 2000, lastMousePosition.Y, lastMousePosition.X + 2000, lastMousePosition.Y)
            e.Graphics.DrawLine(Pens.White, lastMousePosition.X, lastMousePosition.Y - 2000, lastMousePosition.X, lastMousePosition.Y + 2000)
        End If
    End Sub
End Class
End Namespace

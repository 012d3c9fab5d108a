Namespace Ve_Cot
Public Class frmColumn_Detail
    ''' <summary>
    ''' Refreshes the bar summary, steel area and ratio from the working copy in row 0. The ratio
    ''' divides the area shown in the label, already rounded to 2 places, by Cx*Cy and scales by
    ''' 10000. For example 12.57 / 300 / 400 * 10000 gives 1.05 %.
    ''' </summary>
    Private Sub Hien_Thi_Thong_Tin_Cot_Thep()


        Dim Temp_Data_Column_Properties_Info As DATA_COLUMN_PROPERTIES_INFO

        'Lấy thông tin cột thép
        Temp_Data_Column_Properties_Info = Data_Column_Properties_List(0, SYS_Current_GStory_ID)

        'Hiển thị tổng hợp thép

        lblBar_Num.Text = Return_Tong_Hop_So_Luong_Thep_Doc(0, SYS_Current_GStory_ID)

        'Diện Tích
        lblBar_As.Text = Math.Round(Return_Tong_Hop_Dien_Tich_Thep_Doc(0, SYS_Current_GStory_ID), 2)


        'Hàm lượng cốt thép (%)

        lblBar_Muy.Text = Math.Round(lblBar_As.Text / Temp_Data_Column_Properties_Info.B_Section.A_Cx / Temp_Data_Column_Properties_Info.B_Section.B_Cy * 10000, 2) & " %"

    End Sub


    Private Sub chkBar_Add_CheckedChanged(sender As Object, e As EventArgs) Handles chkBar_Add.CheckedChanged
        If chkBar_Add.Checked = True Then
            cboFi_Bar_Add.Enabled = True
        Else
            cboFi_Bar_Add.Enabled = False
        End If

        'Chỉ thay đổi khi cập nhật dữ liệu
        If SYS_Load_File_Status = True Then Exit Sub

        ' The combo enabling above runs even while a file is loading; only the data writes below
        ' are skipped.
        If chkBar_Add.Checked = True Then
            ' Records the diameter chosen while the box was unticked, since the combo handler only
            ' writes when ticked.
            Data_Column_Properties_List(0, SYS_Current_GStory_ID).C_Bar.C_Fi_Sub = cboFi_Bar_Add.SelectedItem
            Data_Column_Properties_List(0, SYS_Current_GStory_ID).C_Bar.D_Fi_Use_Sub = True
        Else
            Data_Column_Properties_List(0, SYS_Current_GStory_ID).C_Bar.D_Fi_Use_Sub = False
        End If

        'Hiển thị lại lại dữ liệu thép
        Hien_Thi_Thong_Tin_Cot_Thep()

        'Vẽ lại thép cột
        Draw_Detail_Section(0, SYS_Current_GStory_ID)


    End Sub

    Private Sub cboFi_Bar_Main_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cboFi_Bar_Main.SelectedIndexChanged

        Dim Index_Start As Integer

        'Vẽ lại việc chọn thép bổ sung (Thép bổ sung luôn nhỏ hơn thép chính)
        cboFi_Bar_Add.Items.Clear()
        ' Rebuilds the extra-bar list from the main diameters below the selected index, so every
        ' extra bar is strictly smaller than the main bar. For example, main 16 (index 3) offers
        ' 10, 12 and 14.
        For Index_Start = 0 To cboFi_Bar_Main.SelectedIndex - 1
            cboFi_Bar_Add.Items.Add(cboFi_Bar_Main.Items.Item(Index_Start))
        Next

        ' Index 0 (10) leaves the extra list empty, so extra bars are switched off and locked.
        ' Unticking here raises chkBar_Add_CheckedChanged.
        If cboFi_Bar_Main.SelectedIndex = 0 Then
            chkBar_Add.Checked = False
            chkBar_Add.Enabled = False
        Else
            chkBar_Add.Enabled = True
            ' Preselects the next smaller diameter, which raises
            ' cboFi_Bar_Add_SelectedIndexChanged and stores it when extra bars are ticked.
            FORM_Set_Combo_Select_Item(cboFi_Bar_Add, cboFi_Bar_Main.Items.Item(cboFi_Bar_Main.SelectedIndex - 1))
        End If

        'Chỉ thay đổi khi cập nhật dữ liệu
        If SYS_Load_File_Status = True Then Exit Sub

        ' Written only after the extra list is rebuilt, so row 0 is never left with an extra
        ' diameter that has no matching entry.
        Data_Column_Properties_List(0, SYS_Current_GStory_ID).C_Bar.B_Fi_Main = cboFi_Bar_Main.SelectedItem
        SYS_DESIGN_Bar_Fi_Main = cboFi_Bar_Main.SelectedItem

        'Neu khong dung thep bo sung thi tat thep bo sung
        If chkBar_Add.Checked = False Then
            Data_Column_Properties_List(0, SYS_Current_GStory_ID).C_Bar.D_Fi_Use_Sub = False
        End If

        'Hiển thị lại lại dữ liệu thép
        Hien_Thi_Thong_Tin_Cot_Thep()

    End Sub

    Private Sub frmColumn_Detail_Load(sender As Object, e As EventArgs) Handles MyBase.Load

        chkGEI_Apply_To_Upper.Checked = True

    End Sub

    Private Sub cboNCx_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cboNCx.SelectedIndexChanged
        'Chỉ thay đổi khi cập nhật dữ liệu
        If SYS_Load_File_Status = True Then Exit Sub

        ' Row 0 holds the bar count before stirrups are recomputed from it.
        Data_Column_Properties_List(0, SYS_Current_GStory_ID).C_Bar.E_nCx = cboNCx.SelectedItem
        Dim Temp_Data_Column_List As DATA_COLUMN_INFO
        Temp_Data_Column_List = Data_Column_List(SYS_Current_Column_ID)

        ' Stirrups must be redesigned before display and redraw, because both read the stirrup
        ' data that depends on the bar counts.
        Column_AutoDesign_Stirrup(0, SYS_Current_GStory_ID)

        'Hiển thị lại dữ liệu thép
        Hien_Thi_Thong_Tin_Cot_Thep()

        'Vẽ lại thép cột
        Draw_Detail_Section(0, SYS_Current_GStory_ID)

    End Sub

    Private Sub cboNCy_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cboNCy.SelectedIndexChanged
        'Chỉ thay đổi khi cập nhật dữ liệu
        If SYS_Load_File_Status = True Then Exit Sub

        Data_Column_Properties_List(0, SYS_Current_GStory_ID).C_Bar.F_nCy = cboNCy.SelectedItem

        'Tính toán lại dữ liệu Đai
        Column_AutoDesign_Stirrup(0, SYS_Current_GStory_ID)

        'Hiển thị lại dữ liệu thép
        Hien_Thi_Thong_Tin_Cot_Thep()

        'Vẽ lại thép cột
        Draw_Detail_Section(0, SYS_Current_GStory_ID)
    End Sub

    ''' <summary>
    ''' With extra bars unticked, the choice stays only in the combo until the box is ticked.
    ''' </summary>
    Private Sub cboFi_Bar_Add_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cboFi_Bar_Add.SelectedIndexChanged
        'Chỉ thay đổi khi cập nhật dữ liệu
        If SYS_Load_File_Status = True Then Exit Sub

        'Chỉ thay đổi khi có sử dụng thép bổ sung 
        If chkBar_Add.Checked = True Then
            Data_Column_Properties_List(0, SYS_Current_GStory_ID).C_Bar.C_Fi_Sub = cboFi_Bar_Add.SelectedItem
            'Hiển thị lại dữ liệu thép
            Hien_Thi_Thong_Tin_Cot_Thep()

        End If
    End Sub

    Private Sub cboFi_STI_Main_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cboFi_STI_Main.SelectedIndexChanged

        'Chỉ thay đổi khi cập nhật dữ liệu
        If SYS_Load_File_Status = True Then Exit Sub

        ' Also stored as the global default stirrup diameter; the preview is not redrawn here.
        Data_Column_Properties_List(0, SYS_Current_GStory_ID).D_Stirrup.A_Fi_Main = cboFi_STI_Main.SelectedItem

        SYS_DESIGN_Stirrup_Fi_Main = cboFi_STI_Main.SelectedItem

    End Sub

    Private Sub cboFi_STI_Add_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cboFi_STI_Add.SelectedIndexChanged

        'Chỉ thay đổi khi cập nhật dữ liệu
        If SYS_Load_File_Status = True Then Exit Sub

        'Tiết diện thépLấy giá trị

        Data_Column_Properties_List(0, SYS_Current_GStory_ID).D_Stirrup.E_Sub_Fi = cboFi_STI_Add.SelectedItem

        SYS_DESIGN_Stirrup_Fi_Sub = cboFi_STI_Add.SelectedItem


    End Sub

    ''' <summary>
    ''' Commits the working copy in row 0 to the current column, then copies stirrup entries 1 to
    ''' G_Sub_Nx and 1 to H_Sub_Ny.
    ''' </summary>
    Private Sub Button5_Click(sender As Object, e As EventArgs) Handles Button5.Click
        Dim i As Integer
        Dim Index_Story As Integer

        'Lưu giữ liệu
        Data_Column_Properties_List(SYS_Current_Column_ID, SYS_Current_GStory_ID) = Data_Column_Properties_List(0, SYS_Current_GStory_ID)

        'THép đai phương X
        For i = 1 To Data_Column_Properties_List(0, SYS_Current_GStory_ID).D_Stirrup.G_Sub_Nx
            Data_Column_Stirrup_X_List(SYS_Current_Column_ID, SYS_Current_GStory_ID, i) = Data_Column_Stirrup_X_List(0, SYS_Current_GStory_ID, i)
        Next

        For i = 1 To Data_Column_Properties_List(0, SYS_Current_GStory_ID).D_Stirrup.H_Sub_Ny
            Data_Column_Stirrup_Y_List(SYS_Current_Column_ID, SYS_Current_GStory_ID, i) = Data_Column_Stirrup_Y_List(0, SYS_Current_GStory_ID, i)
        Next

        'Gán các thông số thép cột cho các tầng trên cùng tiết diện
        'Nếu có tích vào đồng bộ với các tầng trên
        If chkGEI_Apply_To_Upper.Checked = True Then
            'Nếu thép bố trí tại tầng cơ bản thì sẽ gán cho toàn bộ tầng
            'Nếu bắt đầu từ tầng giữa thì sẽ gán cho tầng cao hơn
            For Index_Story = SYS_Current_GStory_ID + 1 To Data_Story_Group_Num
                ' Stops at the first upper storey whose section differs. Storeys above it are left
                ' alone even if their section matches again.
                If Data_Column_Properties_List(SYS_Current_Column_ID, Index_Story).B_Section.A_Cx <> Data_Column_Properties_List(SYS_Current_Column_ID, SYS_Current_GStory_ID).B_Section.A_Cx Then Exit For
                If Data_Column_Properties_List(SYS_Current_Column_ID, Index_Story).B_Section.B_Cy <> Data_Column_Properties_List(SYS_Current_Column_ID, SYS_Current_GStory_ID).B_Section.B_Cy Then Exit For

                ' Bars and stirrups are copied, but B_Section is not, so each storey keeps its own
                ' section.
                Data_Column_Properties_List(SYS_Current_Column_ID, Index_Story).C_Bar = Data_Column_Properties_List(SYS_Current_Column_ID, SYS_Current_GStory_ID).C_Bar

                'Nếu đã có thì chỉ gán thép (Ko gán tiết diện -> để khai báo riêng
                Data_Column_Properties_List(SYS_Current_Column_ID, Index_Story).D_Stirrup = Data_Column_Properties_List(SYS_Current_Column_ID, SYS_Current_GStory_ID).D_Stirrup

                'THép đai phương X
                For i = 1 To Data_Column_Properties_List(0, SYS_Current_GStory_ID).D_Stirrup.G_Sub_Nx
                    ' The stirrup counts and lists come from row 0, the same source the current
                    ' storey was just given.
                    Data_Column_Stirrup_X_List(SYS_Current_Column_ID, Index_Story, i) = Data_Column_Stirrup_X_List(0, SYS_Current_GStory_ID, i)
                Next

                For i = 1 To Data_Column_Properties_List(0, SYS_Current_GStory_ID).D_Stirrup.H_Sub_Ny
                    Data_Column_Stirrup_Y_List(SYS_Current_Column_ID, Index_Story, i) = Data_Column_Stirrup_Y_List(0, SYS_Current_GStory_ID, i)
                Next
            Next
        End If

        'Vẽ lại mô hình Cột
        Draw_General_Model()

        'Đóng giao diện

        Me.Close()

    End Sub

    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        'Đóng giao diện
        Me.Close()
    End Sub

    Private Sub btnThuNho_Click(sender As Object, e As EventArgs)
        Me.WindowState = FormWindowState.Minimized ' this will minimize the window
    End Sub
    Private drag As Boolean = False
    Private dragCursor As Point
    Private dragForm As Point
    Private Sub Panel1_MouseUp(sender As Object, e As MouseEventArgs) Handles Panel1.MouseUp
        drag = False
    End Sub

    Private Sub Panel1_MouseMove(sender As Object, e As MouseEventArgs) Handles Panel1.MouseMove
        Dim dif As Point
        Dim ScreenWidth, ScreenHeight As Integer
        ScreenWidth = SystemInformation.VirtualScreen.Width
        ScreenHeight = SystemInformation.VirtualScreen.Height
        If drag Then
            ' The cursor offset since MouseDown is added to the form position recorded then.
            dif = Point.Subtract(Cursor.Position, New Size(dragCursor))
            Dim dify As Point
            dify = Point.Add(dragForm, New Size(dif))
            ' Clamps the form to the range 0 to virtual screen size minus form size on both axes.
            If dify.X < 0 Then dify.X = 0
            If dify.Y < 0 Then dify.Y = 0
            If dify.X + Me.Width > ScreenWidth Then dify.X = ScreenWidth - Me.Width
            If dify.Y + Me.Height > ScreenHeight Then dify.Y = ScreenHeight - Me.Height
            Location = dify
        End If

    End Sub

    Private Sub Panel1_MouseDown(sender As Object, e As MouseEventArgs) Handles Panel1.MouseDown
        drag = True
        dragCursor = Cursor.Position
        dragForm = Location
    End Sub

    Private Sub btnDong_Click(sender As Object, e As EventArgs)
        Me.Close()
    End Sub

    Private Sub pic_vallaVan_Click(sender As Object, e As EventArgs) Handles pic_vallaVan.Click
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
    ''' One field is shared by all four icons, so each MouseEnter overwrites the size the matching
    ''' MouseLeave restores.
    ''' </summary>
    Private initialSize As Size
    Private Sub pic_vallaVan_MouseEnter(sender As Object, e As EventArgs) Handles pic_vallaVan.MouseEnter
        initialSize = Pic_facebook.Size ' Store the initial size of the Picturebox
        ' Grows by 10 % of the current size, converted to whole pixels. For example, 45x49 becomes
        ' 49x54, since 4.5 rounds to 4 and 4.9 to 5.
        pic_vallaVan.Size += New Size(pic_vallaVan.Width * 0.1, pic_vallaVan.Height * 0.1) ' Increase the Picturebox size by 10% when mouse enters
    End Sub

    Private Sub pic_vallaVan_MouseLeave(sender As Object, e As EventArgs) Handles pic_vallaVan.MouseLeave
        pic_vallaVan.Size = initialSize ' Reset the Picturebox size to its initial size when mouse leaves
    End Sub

    Private Sub pic_zalo_MouseEnter(sender As Object, e As EventArgs) Handles pic_zalo.MouseEnter
        initialSize = pic_zalo.Size ' Store the initial size of the Picturebox
        pic_zalo.Size += New Size(pic_zalo.Width * 0.1, pic_zalo.Height * 0.1) ' Increase the Picturebox size by 10% when mouse enters
    End Sub

    Private Sub pic_zalo_MouseLeave(sender As Object, e As EventArgs) Handles pic_zalo.MouseLeave
        pic_zalo.Size = initialSize ' Reset the Picturebox size to its initial size when mouse leaves
    End Sub

    Private Sub pic_youtube_MouseEnter(sender As Object, e As EventArgs) Handles pic_youtube.MouseEnter
        initialSize = pic_youtube.Size ' Store the initial size of the Picturebox
        pic_youtube.Size += New Size(pic_youtube.Width * 0.1, pic_youtube.Height * 0.1) ' Increase the Picturebox size by 10% when mouse enters
    End Sub

    Private Sub pic_youtube_MouseLeave(sender As Object, e As EventArgs) Handles pic_youtube.MouseLeave
        pic_youtube.Size = initialSize ' Reset the Picturebox size to its initial size when mouse leaves
    End Sub

    Private Sub Pic_facebook_MouseEnter(sender As Object, e As EventArgs) Handles Pic_facebook.MouseEnter
        initialSize = Pic_facebook.Size ' Store the initial size of the Picturebox
        Pic_facebook.Size += New Size(Pic_facebook.Width * 0.1, Pic_facebook.Height * 0.1) ' Increase the Picturebox size by 10% when mouse enters
    End Sub

    Private Sub Pic_facebook_MouseLeave(sender As Object, e As EventArgs) Handles Pic_facebook.MouseLeave
        Pic_facebook.Size = initialSize ' Reset the Picturebox size to its initial size when mouse leaves
    End Sub


    ' Field that stores the last mouse position
    Private lastMousePosition As Point

    ' Draws a crosshair at the specified location
    Private Sub DrawCrosshair(ByVal location As Point)
        ' Drawing on CreateGraphics is not kept and disappears at the next repaint of the box.
        Using g As Graphics = picDetail.CreateGraphics()
            g.Clear(Color.White) ' Clear the picture box
            g.DrawLine(Pens.Black, location.X - 20, location.Y, location.X + 20, location.Y) ' Draw horizontal line
            g.DrawLine(Pens.Black, location.X, location.Y - 20, location.X, location.Y + 20) ' Draw vertical line
        End Using
    End Sub

    ' Updates the mouse cursor based on the mouse position
    Private Sub UpdateCrosshairPosition(ByVal location As Point)
        ' The crosshair position is stored only while the point lies inside the box, and Paint
        ' draws it afterwards.
        If picDetail.ClientRectangle.Contains(location) Then
            picDetail.Cursor = Cursors.Cross ' Set crosshair cursor if the mouse is over the picture box
            picDetail.Invalidate() ' Invalidate the picture box to trigger the Paint event
            lastMousePosition = location ' Store the last mouse position
        Else
            picDetail.Cursor = Cursors.Default ' Reset the cursor to default if the mouse is outside the picture box
        End If
    End Sub

    ' Event handler for mouse move event
    Private Sub Picture_2_MouseMove(sender As Object, e As MouseEventArgs) Handles picDetail.MouseMove
        ' With the left button held, the box is cleared to white and a short 20 px cross is drawn
        ' at once. Otherwise the long cross is drawn on Paint.
        If e.Button = MouseButtons.Left Then
            DrawCrosshair(e.Location) ' Draw the crosshair if the left mouse button is pressed
        Else
            UpdateCrosshairPosition(e.Location) ' Update the cursor position otherwise
        End If
    End Sub

    ' Event handler for paint event
    Private Sub Picture_2_Paint(sender As Object, e As PaintEventArgs) Handles picDetail.Paint
        ' Point.Empty stands for "no position yet", so a cursor at exactly (0,0) draws no
        ' crosshair.
        If lastMousePosition <> Point.Empty Then
            ' Draw the crosshair using the last mouse position stored
            e.Graphics.DrawLine(Pens.White, lastMousePosition.X - 2000, lastMousePosition.Y, lastMousePosition.X + 2000, lastMousePosition.Y) ' Draw horizontal line
            ' The 2000 px arms reach past every edge of the 268x310 box from any point inside it.
            e.Graphics.DrawLine(Pens.White, lastMousePosition.X, lastMousePosition.Y - 2000, lastMousePosition.X, lastMousePosition.Y + 2000) ' Draw vertical line
        End If
    End Sub


End Class
End Namespace

' Holds the part of the pile-cap form that gathers geometry, pile and rebar inputs and redraws a
' preview. Get_Data copies every control value into row 0 of Data_Pilecap_Table and
' Data_Rebar_Table, rebuilds Data_Pile_Table from the pile grid, and then calls
' GRAPHIC_Draw_Model. Almost every checkbox, radio button and text box handler calls Get_Data. The
' shared flag SYS_Load_File_Status2 blocks those calls while it is True. The two select buttons
' hide the form, take points from the drawing and write the measured lengths back into the text
' boxes. Writing those text boxes raises their change handlers, which then refresh the model.
Partial Public Class frmMainPFD
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Saves the form's settings under the key "MC". Only AutoCAD runtime exceptions are caught and
    ''' printed; any other exception from the save propagates.
    ''' </summary>
    Private Sub frmMainPFD_FormClosing(sender As Object, e As EventArgs)
        Try
            Call SaveFormSertting(Me, "MC")
        Catch ex As Autodesk.AutoCAD.Runtime.Exception
            Debug.Print(ex.ToString())
        End Try

        ' If the column list is still empty when the form closes, Default_Data is called.
        If (lstCOL_col.Items.Count = 0) Then
            Call Default_Data()
        End If
    End Sub

    ''' <summary>
    ''' Khoi_Tao_vallavan runs before the settings are restored, so on load the restored values win
    ''' over its values.
    ''' </summary>
    Private Sub frmMainPFD_Load(sender As Object, e As EventArgs)
        Me.AutoScaleMode = AutoScaleMode.Dpi
        Call Khoi_Tao_vallavan()
        ' This runs after Khoi_Tao_vallavan, so any control that both calls set ends up with the
        ' restored value.
        Call RestoreFormSetting(Me)
        ' KeyPreview makes the form receive key events before the focused control does.
        Me.KeyPreview = True
    End Sub

    ''' <summary>
    ''' Dragging with the left button draws a crosshair directly. Any other move only updates the
    ''' cursor and the stored position that Paint uses.
    ''' </summary>
    Private Sub Picture_2_MouseMove(sender As Object, e As MouseEventArgs) Handles picModel.MouseMove
        If e.Button = MouseButtons.Left Then
            DrawCrosshair(e.Location)
        Else
            UpdateCrosshairPosition(e.Location)
        End If
    End Sub

    Private Sub DrawCrosshair(location As Point)
        ' This draws outside Paint, so nothing keeps the crosshair: the next repaint of picModel
        ' erases it. Each arm is 20 pixels on either side of the point, so the cross is 40 pixels
        ' wide.
        Using g As Graphics = picModel.CreateGraphics()
            g.Clear(Color.White) ' Xóa hình ảnh cũ trước khi vẽ mới
            g.DrawLine(Pens.Black, location.X - 20, location.Y, location.X + 20, location.Y)
            g.DrawLine(Pens.Black, location.X, location.Y - 20, location.X, location.Y + 20)
        End Using
    End Sub

    Private Sub UpdateCrosshairPosition(location As Point)
        ' e.Location is in picModel client coordinates, so testing it against ClientRectangle
        ' tells whether the pointer is inside the box.
        If picModel.ClientRectangle.Contains(location) Then
            picModel.Cursor = Cursors.Cross
            ' Invalidate only queues a repaint, so Paint runs after the assignment below and sees
            ' the new position.
            picModel.Invalidate() ' Yêu cầu vẽ lại PictureBox
            lastMousePosition = location ' Lưu lại vị trí chuột
        Else
            picModel.Cursor = Cursors.Default ' Đổi lại về con trỏ mặc định nếu ngoài PictureBox
        End If
    End Sub

    Private Sub Picture_2_Paint(sender As Object, e As PaintEventArgs) Handles picModel.Paint
        ' Vẽ crosshair liên tục nếu cần (tùy chọn)
        If lastMousePosition <> Point.Empty Then
            e.Graphics.DrawLine(Pens.White, lastMousePosition.X - 2000, lastMousePosition.Y, lastMousePosition.X + 2000, lastMousePosition.Y)
            e.Graphics.DrawLine(Pens.White, lastMousePosition.X, lastMousePosition.Y - 2000, lastMousePosition.X, lastMousePosition.Y + 2000)
        End If
    End Sub

    ''' <summary>
    ''' Both guards test only Data_Pilecap_Table; row 0 of Data_Rebar_Table is assumed to exist. A
    ''' CDbl failure part way through leaves the rows partly updated and skips the redraw. Most
    ''' callers swallow that exception.
    ''' </summary>
    Sub Get_Data()
        If Data_Pilecap_Table Is Nothing Then Exit Sub
        If Data_Pilecap_Table.Rows.Count = 0 Then Exit Sub
        'Load số cạnh
        If radGEO_Shape_4_canh.Checked = True Then
            Data_Pilecap_Table.Rows(0)("so_canh") = 1
        Else
            If radGEO_Shape_5_canh.Checked = True Then
                Data_Pilecap_Table.Rows(0)("so_canh") = 2
                If radGEO_Shape_Type_1.Checked = True Then Data_Pilecap_Table.Rows(0)("phuong_ve") = 1
                If radGEO_Shape_Type_2.Checked = True Then Data_Pilecap_Table.Rows(0)("phuong_ve") = 2
                If radGEO_Shape_Type_3.Checked = True Then Data_Pilecap_Table.Rows(0)("phuong_ve") = 4
                If radGEO_Shape_Type_4.Checked = True Then Data_Pilecap_Table.Rows(0)("phuong_ve") = 3

            Else
                Data_Pilecap_Table.Rows(0)("so_canh") = 3
                If radGEO_Shape_Type_1.Checked = True Then Data_Pilecap_Table.Rows(0)("phuong_ve") = 1
                If radGEO_Shape_Type_2.Checked = True Then Data_Pilecap_Table.Rows(0)("phuong_ve") = 4
                If radGEO_Shape_Type_3.Checked = True Then Data_Pilecap_Table.Rows(0)("phuong_ve") = 2
                If radGEO_Shape_Type_4.Checked = True Then Data_Pilecap_Table.Rows(0)("phuong_ve") = 3

            End If
        End If

        ' CDbl parses with the current culture, and empty or non-numeric text throws.
        Data_Pilecap_Table.Rows(0)("h") = CDbl(txtGEO_H.Text)
        Data_Pilecap_Table.Rows(0)("lx") = CDbl(txtGEO_Lx.Text)
        Data_Pilecap_Table.Rows(0)("ly") = CDbl(txtGEO_Ly.Text)
        Data_Pilecap_Table.Rows(0)("lx1") = CDbl(txtGEO_Lx1.Text)
        Data_Pilecap_Table.Rows(0)("ly1") = CDbl(txtGEO_Ly1.Text)
        Data_Pilecap_Table.Rows(0)("h_cocot") = CDbl(txtH_Co_cot.Text)
        Data_Pilecap_Table.Rows(0)("slck_dai_mong") = CDbl(So_Luong_Dai.Text)
        Data_Pilecap_Table.Rows(0)("tCaoDoNen") = CDbl(tCaoDoNen.Text)
        Data_Pilecap_Table.Rows(0)("tCaoDoTN") = CDbl(tCaoDoTN.Text)
        'Cau hinh dam
        'Dam bien trai
        Data_Pilecap_Table.Rows(0)("beam_bl") = CDbl(txtGEO_Beam_BL.Text)
        ' The left and right beam x values are read from the text boxes named YL and YR.
        Data_Pilecap_Table.Rows(0)("beam_xl") = CDbl(txtGEO_Beam_YL.Text)
        Data_Pilecap_Table.Rows(0)("beam_hl") = CDbl(txtGEO_Beam_HL.Text)
        'Dam phia tren
        Data_Pilecap_Table.Rows(0)("beam_bu") = CDbl(txtGEO_Beam_BU.Text)
        Data_Pilecap_Table.Rows(0)("beam_xu") = CDbl(txtGEO_Beam_XU.Text)
        Data_Pilecap_Table.Rows(0)("beam_hu") = CDbl(txtGEO_Beam_HU.Text)
        'Dam phia phai
        Data_Pilecap_Table.Rows(0)("beam_br") = CDbl(txtGEO_Beam_BR.Text)
        Data_Pilecap_Table.Rows(0)("beam_xr") = CDbl(txtGEO_Beam_YR.Text)
        Data_Pilecap_Table.Rows(0)("beam_hr") = CDbl(txtGEO_Beam_HR.Text)
        'Dam phia duoi
        Data_Pilecap_Table.Rows(0)("beam_bd") = CDbl(txtGEO_Beam_BD.Text)
        Data_Pilecap_Table.Rows(0)("beam_xd") = CDbl(txtGEO_Beam_XD.Text)
        Data_Pilecap_Table.Rows(0)("beam_hd") = CDbl(txtGEO_Beam_HD.Text)
        'Check Beam
        Data_Pilecap_Table.Rows(0)("is_have_beam_down") = chkGEO_Beam_Down.Checked
        Data_Pilecap_Table.Rows(0)("is_have_beam_left") = chkGEO_Beam_Left.Checked
        Data_Pilecap_Table.Rows(0)("is_have_beam_right") = chkGEO_Beam_Right.Checked
        Data_Pilecap_Table.Rows(0)("is_have_beam_up") = chkGEO_Beam_Up.Checked


        'PILE
        Data_Pilecap_Table.Rows(0)("pile_shape") = Return_Shape_ID_by_Text(cboPILE_Section_Type.SelectedItem)
        Data_Pilecap_Table.Rows(0)("pile_size") = CDbl(txtPILE_Section_Size.Text)
        ' The pile table is cleared and refilled on every call. Grid columns 1 and 2 become x and
        ' y, column 0 is not read, and cell values are copied without conversion. A grid with zero
        ' rows leaves the table empty.
        Data_Pile_Table.Clear()
        Dim iP_Count As Integer = dataPILE_Pile.RowCount
        Dim dR As DataRow
        For i = 1 To iP_Count
            dR = Data_Pile_Table.NewRow
            dR("x") = dataPILE_Pile.Item(1, i - 1).Value
            dR("y") = dataPILE_Pile.Item(2, i - 1).Value
            Data_Pile_Table.Rows.Add(dR)
        Next
        'Rebar
        Data_Rebar_Table.Rows(0)("fxb") = cboBAR_Fxb.SelectedItem
        Data_Rebar_Table.Rows(0)("axb") = CDbl(txtBAR_Axb.Text)
        Data_Rebar_Table.Rows(0)("fyb") = cboBAR_Fyb.SelectedItem
        Data_Rebar_Table.Rows(0)("ayb") = CDbl(txtBAR_Ayb.Text)


        Data_Rebar_Table.Rows(0)("fxt") = cboBAR_Fxt.SelectedItem
        Data_Rebar_Table.Rows(0)("axt") = CDbl(txtBAR_Axt.Text)
        Data_Rebar_Table.Rows(0)("fyt") = cboBAR_Fyt.SelectedItem
        Data_Rebar_Table.Rows(0)("ayt") = CDbl(txtBAR_Ayt.Text)

        Data_Rebar_Table.Rows(0)("fm") = cboBAR_Fm.SelectedItem
        Data_Rebar_Table.Rows(0)("am") = CDbl(txtBAR_Am.Text)

        Data_Rebar_Table.Rows(0)("ft") = cboBAR_Ft.SelectedItem
        Data_Rebar_Table.Rows(0)("at") = CDbl(txtBAR_At.Text)

        'Khai norlazo chieu dai bẻ móc thép lớp dưới
        Data_Rebar_Table.Rows(0)("bend_lenght") = CDbl(txtBar_Chieu_Dai_Be_Moc_Thep_Lop_Duoi.Text)

        'Khai norlazo chiều dày bê tông lót
        Data_Rebar_Table.Rows(0)("basement_floor_thick") = CDbl(txtBAR_Basement_Floor_Thick.Text)
        Data_Rebar_Table.Rows(0)("is_have_top_bar") = chkBAR_isHaveTop.Checked
        Data_Rebar_Table.Rows(0)("is_have_mid_bar") = chkBAR_isHaveMid.Checked
        Data_Rebar_Table.Rows(0)("is_have_typical_bar") = chkBAR_isHaveTypical.Checked
        Data_Rebar_Table.Rows(0)("is_have_basement_floor") = chkBAR_isHaveBasementsFloor.Checked

        'parameter
        Data_Pilecap_Table.Rows(0)("label") = txtGEI_Label.Text
        Data_Pilecap_Table.Rows(0)("el") = CDbl(txtGEI_EL.Text)
        ' phuong_chinh is 1 when the X radio is checked and 2 in every other case.
        If radGEI_Phuong_Chinh_X.Checked Then
            Data_Pilecap_Table.Rows(0)("phuong_chinh") = 1
        Else
            Data_Pilecap_Table.Rows(0)("phuong_chinh") = 2
        End If
        Data_Pilecap_Table.Rows(0)("is_x_section") = radGEI_isXSection.Checked
        Data_Pilecap_Table.Rows(0)("is_lap_at_bottom") = radGEI_is_lap_at_bottom.Checked
        'CHIEU DAI LAP
        Data_Pilecap_Table.Rows(0)("lap_lenght") = CDbl(txtGEI_Lap_Lenght.Text)
        ' The model redraw follows ht, so it runs only when every earlier conversion succeeded.
        Data_Pilecap_Table.Rows(0)("ht") = CDbl(txtGEI_ht.Text)

        'Draw Model
        GRAPHIC_Draw_Model()
    End Sub

#Region "Control"
    ''' <summary>
    ''' CheckedChanged also fires on uncheck, and none of these shape handlers test Checked. The
    ''' sibling being unchecked raises its event first and the newly checked one raises its event
    ''' last, so the last handler sets visibility.
    ''' </summary>
    Private Sub radGEO_Shape_4_canh_CheckedChanged(sender As Object, e As EventArgs) Handles radGEO_Shape_4_canh.CheckedChanged
        Try
            grpGEO_Shape_Type.Visible = False
            grpGEO_Lx1_Ly1.Visible = False
            ' The visibility changes come before the guard, so they apply even while a file is
            ' loading.
            If SYS_Load_File_Status2 = True Then Exit Sub
            Call Get_Data()
        Catch ex As Exception

        End Try
    End Sub

    Private Sub radGEO_Shape_5_canh_CheckedChanged(sender As Object, e As EventArgs) Handles radGEO_Shape_5_canh.CheckedChanged
        Try
            grpGEO_Shape_Type.Visible = True
            picGEO_Shape_Type_1.Image = My.Resources.canh_5_top_left
            picGEO_Shape_Type_2.Image = My.Resources.canh_5_top_right
            picGEO_Shape_Type_3.Image = My.Resources.canh_5_bottom_right
            picGEO_Shape_Type_4.Image = My.Resources.canh_5_bottom_left
            grpGEO_Lx1_Ly1.Visible = True
            If SYS_Load_File_Status2 = True Then Exit Sub
            ' The flag is raised so that checking Type_1 does not run its own Get_Data. Then it is
            ' lowered and a single Get_Data follows. During loading this step is skipped, so the
            ' loaded type is kept.
            SYS_Load_File_Status2 = True

            radGEO_Shape_Type_1.Checked = True
            SYS_Load_File_Status2 = False
            Call Get_Data()
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Same sequence as the five-sided handler, only with the six-sided images.
    ''' </summary>
    Private Sub radGEO_Shape_6_canh_CheckedChanged(sender As Object, e As EventArgs) Handles radGEO_Shape_6_canh.CheckedChanged
        Try
            grpGEO_Shape_Type.Visible = True
            picGEO_Shape_Type_1.Image = My.Resources.canh_6_up
            picGEO_Shape_Type_2.Image = My.Resources.canh_6_right
            picGEO_Shape_Type_3.Image = My.Resources.canh_6_down
            picGEO_Shape_Type_4.Image = My.Resources.canh_6_left
            grpGEO_Lx1_Ly1.Visible = True
            If SYS_Load_File_Status2 = True Then Exit Sub
            SYS_Load_File_Status2 = True

            radGEO_Shape_Type_1.Checked = True
            SYS_Load_File_Status2 = False
            Call Get_Data()
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' When switching type, the radio that loses its check and the one that gains it both raise
    ''' this kind of event, so Get_Data runs twice with the same control values.
    ''' </summary>
    Private Sub radGEO_Shape_Type_1_CheckedChanged(sender As Object, e As EventArgs) Handles radGEO_Shape_Type_1.CheckedChanged
        If SYS_Load_File_Status2 = True Then Exit Sub
        Call Get_Data()
    End Sub

    ''' <summary>
    ''' Checking the radio raises its CheckedChanged, which already calls Get_Data, and then the
    ''' explicit call runs again. If the radio was already checked, only the explicit call runs.
    ''' </summary>
    Private Sub picGEO_Shape_Type_1_Click(sender As Object, e As EventArgs) Handles picGEO_Shape_Type_1.Click
        If SYS_Load_File_Status2 = True Then Exit Sub
        radGEO_Shape_Type_1.Checked = True
        Call Get_Data()
    End Sub

    Private Sub radGEO_Shape_Type_2_CheckedChanged(sender As Object, e As EventArgs) Handles radGEO_Shape_Type_2.CheckedChanged
        If SYS_Load_File_Status2 = True Then Exit Sub
        Call Get_Data()
    End Sub

    Private Sub picGEO_Shape_Type_2_Click(sender As Object, e As EventArgs) Handles picGEO_Shape_Type_2.Click
        If SYS_Load_File_Status2 = True Then Exit Sub
        radGEO_Shape_Type_2.Checked = True
        Call Get_Data()
    End Sub

    Private Sub radGEO_Shape_Type_3_CheckedChanged(sender As Object, e As EventArgs) Handles radGEO_Shape_Type_3.CheckedChanged
        If SYS_Load_File_Status2 = True Then Exit Sub
        Call Get_Data()
    End Sub

    Private Sub picGEO_Shape_Type_3_Click(sender As Object, e As EventArgs) Handles picGEO_Shape_Type_3.Click
        If SYS_Load_File_Status2 = True Then Exit Sub
        radGEO_Shape_Type_3.Checked = True
        Call Get_Data()
    End Sub

    Private Sub radGEO_Shape_Type_4_CheckedChanged(sender As Object, e As EventArgs) Handles radGEO_Shape_Type_4.CheckedChanged
        If SYS_Load_File_Status2 = True Then Exit Sub
        Call Get_Data()
    End Sub

    Private Sub picGEO_Shape_Type_4_Click(sender As Object, e As EventArgs) Handles picGEO_Shape_Type_4.Click
        If SYS_Load_File_Status2 = True Then Exit Sub
        radGEO_Shape_Type_4.Checked = True
        Call Get_Data()
    End Sub

    ''' <summary>
    ''' CInt rounds half to even. So "0.4" and "0.5" give 0 and skip the update, while "0.6" gives 1
    ''' and runs it. Empty or partly typed text throws and is swallowed, so the model waits for a
    ''' valid number.
    ''' </summary>
    Private Sub txtGEO_H_TextChanged(sender As Object, e As EventArgs) Handles txtGEO_H.TextChanged
        Try
            If SYS_Load_File_Status2 = True Then Exit Sub
            Dim iValue As Integer = CInt(CDbl(txtGEO_H.Text))
            If iValue > 0 Then
                Call Get_Data()
            End If

        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Same rule as H: the value must round to at least 1 before Get_Data runs.
    ''' </summary>
    Private Sub txtGEO_Lx_TextChanged(sender As Object, e As EventArgs) Handles txtGEO_Lx.TextChanged
        Try
            If SYS_Load_File_Status2 = True Then Exit Sub
            Dim iValue As Integer = CInt(CDbl(txtGEO_Lx.Text))
            If iValue > 0 Then
                Call Get_Data()
            End If

        Catch ex As Exception

        End Try
    End Sub

    Private Sub txtGEO_Ly_TextChanged(sender As Object, e As EventArgs) Handles txtGEO_Ly.TextChanged
        Try
            If SYS_Load_File_Status2 = True Then Exit Sub
            Dim iValue As Integer = CInt(CDbl(txtGEO_Ly.Text))
            If iValue > 0 Then
                Call Get_Data()
            End If

        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Lx1 and Ly1 are shown only for five- and six-sided shapes, but Get_Data parses them for
    ''' every shape, so they must stay numeric.
    ''' </summary>
    Private Sub txtGEO_Lx1_TextChanged(sender As Object, e As EventArgs) Handles txtGEO_Lx1.TextChanged
        Try
            If SYS_Load_File_Status2 = True Then Exit Sub
            Dim iValue As Integer = CInt(CDbl(txtGEO_Lx1.Text))
            If iValue > 0 Then
                Call Get_Data()
            End If

        Catch ex As Exception

        End Try
    End Sub

    Private Sub txtGEO_Ly1_TextChanged(sender As Object, e As EventArgs) Handles txtGEO_Ly1.TextChanged
        Try
            If SYS_Load_File_Status2 = True Then Exit Sub
            Dim iValue As Integer = CInt(CDbl(txtGEO_Ly1.Text))
            If iValue > 0 Then
                Call Get_Data()
            End If

        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' The form is hidden so the user can pick in the drawing. If SYS_GET_OUT2 is True after any
    ''' pick, the remaining picks and the assignments are skipped. Me.Show runs on every path.
    ''' </summary>
    Private Sub butGEO_Select_Lx_Ly_Click(sender As Object, e As EventArgs) Handles butGEO_Select_Lx_Ly.Click
        Me.Hide()
        SYS_GET_OUT2 = False
        'Nhap diem thu nhat
        Dim pnt1 As Autodesk.AutoCAD.Geometry.Point3d = Get_Point2("" & vbLf & "Chọn cạnh bên trái của đài cọc: ")
        If SYS_GET_OUT2 = False Then
            'Nhap diem thu hai
            Dim pnt2 As Autodesk.AutoCAD.Geometry.Point3d = Get_Point2("" & vbLf & "Chọn cạnh bên phải của đài cọc ")
            If SYS_GET_OUT2 = False Then
                'Nhap diem thu ba
                Dim pnt3 As Autodesk.AutoCAD.Geometry.Point3d = Get_Point2("" & vbLf & "Chọn cạnh phía dưới của đài cọc: ")
                If SYS_GET_OUT2 = False Then
                    'Nhap diem thu tu
                    Dim pnt4 As Autodesk.AutoCAD.Geometry.Point3d = Get_Point2("" & vbLf & "Chọn cạnh phía trên của đài cọc: ")
                    If SYS_GET_OUT2 = False Then
                        ' Lx comes from the X distance between the first two picks, and Ly from
                        ' the Y distance between the last two. For example, X of 1250.4 and 50
                        ' gives 1200. Setting Text raises the change handlers, which call
                        ' Get_Data.
                        txtGEO_Lx.Text = Math.Round(Math.Abs(pnt1.X - pnt2.X))
                        txtGEO_Ly.Text = Math.Round(Math.Abs(pnt3.Y - pnt4.Y))
                    End If
                End If
            End If
        End If
        Me.Show()
    End Sub

    ''' <summary>
    ''' Both lengths come from the same two points. For example, (0,0) and (300,450) give Lx1 300
    ''' and Ly1 450.
    ''' </summary>
    Private Sub butGEO_Select_Lx1_Ly1_Click(sender As Object, e As EventArgs) Handles butGEO_Select_Lx1_Ly1.Click
        Me.Hide()
        SYS_GET_OUT2 = False
        'Nhap diem thu nhat
        Dim pnt1 As Autodesk.AutoCAD.Geometry.Point3d = Get_Point2("" & vbLf & "Chọn điểm thứ nhất: ")
        If SYS_GET_OUT2 = False Then
            'Nhap diem thu hai
            Dim pnt2 As Autodesk.AutoCAD.Geometry.Point3d = Get_Point2("" & vbLf & "Chọn điểm thứ hai: ")
            If SYS_GET_OUT2 = False Then
                txtGEO_Lx1.Text = Math.Round(Math.Abs(pnt1.X - pnt2.X))
                txtGEO_Ly1.Text = Math.Round(Math.Abs(pnt1.Y - pnt2.Y))
            End If
        End If
        Me.Show()
    End Sub

    'Dam tren

    Private Sub chkGEO_Beam_Up_CheckedChanged(sender As Object, e As EventArgs) Handles chkGEO_Beam_Up.CheckedChanged
        ' Unlike the shape handlers, the guard comes before the visibility change, so during
        ' loading grpGEO_Beam_Up visibility is not updated here.
        Try
            If SYS_Load_File_Status2 = True Then Exit Sub
            grpGEO_Beam_Up.Visible = chkGEO_Beam_Up.Checked
            Call Get_Data()
        Catch ex As Exception

        End Try
    End Sub

    Private Sub txtGEO_Beam_BU_TextChanged(sender As Object, e As EventArgs) Handles txtGEO_Beam_BU.TextChanged
        Try
            If SYS_Load_File_Status2 = True Then Exit Sub
            ' The text is converted implicitly to Double, with no integer rounding, so "0.3"
            ' passes the test. Non-numeric text throws and is swallowed.
            Dim iValue As Double = txtGEO_Beam_BU.Text
            If iValue > 0 Then
                Call Get_Data()
            End If

        Catch ex As Exception

        End Try
    End Sub
#End Region
End Class

' Copies the pile-cap form's geometry, pile, rebar and general inputs into shared data tables and
' redraws the model, and wires the form's controls so that edits refresh it. Get_Data writes row 0
' of Data_Pilecap_Table and Data_Rebar_Table, rebuilds Data_Pile_Table from the pile grid, then
' calls GRAPHIC_Draw_Model. The event handlers call Get_Data after an edit unless
' SYS_Load_File_Status2 is True; the shape handlers raise that flag themselves while they select a
' shape type. The two picking buttons hide the form, read points from the AutoCAD drawing through
' Get_Point2, and write measured lengths into text boxes, whose TextChanged handlers then refresh
' the model.
Imports Autodesk.AutoCAD.Geometry

Partial Public Class frmMainPFD
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Reads every input control and writes it into the data tables by column name, then redraws. A
    ''' value that CDbl cannot parse, such as empty text, raises an exception at that field. Fields
    ''' after it keep their previous values and the redraw is skipped; most callers swallow that
    ''' exception.
    ''' </summary>
    Public Sub Get_Data()
        ' With no table, or a table with no rows, nothing is written and nothing is drawn.
        If IsNothing(Data_Pilecap_Table) Then Exit Sub
        If Data_Pilecap_Table.Rows.Count = 0 Then Exit Sub
        ' so_canh encodes the outline: 4 edges gives 1, 5 edges gives 2, and any other state gives
        ' 3, including when neither of the first two radios is checked. For 4 edges phuong_ve is
        ' not written, so it keeps whatever value it already had.
        If radGEO_Shape_4_canh.Checked Then
            Data_Pilecap_Table.Rows(0).Item("so_canh") = 1
        ElseIf radGEO_Shape_5_canh.Checked Then
            Data_Pilecap_Table.Rows(0).Item("so_canh") = 2
            ' The code depends on the pictures that the 5-edge handler loads. Type 1 (top-left)
            ' gives 1, type 2 (top-right) gives 2, type 3 (bottom-right) gives 4 and type 4
            ' (bottom-left) gives 3.
            If radGEO_Shape_Type_1.Checked Then Data_Pilecap_Table.Rows(0).Item("phuong_ve") = 1
            If radGEO_Shape_Type_2.Checked Then Data_Pilecap_Table.Rows(0).Item("phuong_ve") = 2
            If radGEO_Shape_Type_3.Checked Then Data_Pilecap_Table.Rows(0).Item("phuong_ve") = 4
            If radGEO_Shape_Type_4.Checked Then Data_Pilecap_Table.Rows(0).Item("phuong_ve") = 3
        Else
            Data_Pilecap_Table.Rows(0).Item("so_canh") = 3
            ' The 6-edge pictures map differently from the 5-edge ones. Up gives 1, right (type 2)
            ' gives 4, down (type 3) gives 2 and left gives 3, so the same radio can store a
            ' different code depending on the outline.
            If radGEO_Shape_Type_1.Checked Then Data_Pilecap_Table.Rows(0).Item("phuong_ve") = 1
            If radGEO_Shape_Type_2.Checked Then Data_Pilecap_Table.Rows(0).Item("phuong_ve") = 4
            If radGEO_Shape_Type_3.Checked Then Data_Pilecap_Table.Rows(0).Item("phuong_ve") = 2
            If radGEO_Shape_Type_4.Checked Then Data_Pilecap_Table.Rows(0).Item("phuong_ve") = 3
        End If
        ' CDbl parses with the current culture, so the decimal separator must match the system
        ' settings.
        Data_Pilecap_Table.Rows(0).Item("h") = CDbl(txtGEO_H.Text)
        Data_Pilecap_Table.Rows(0).Item("lx") = CDbl(txtGEO_Lx.Text)
        Data_Pilecap_Table.Rows(0).Item("ly") = CDbl(txtGEO_Ly.Text)
        Data_Pilecap_Table.Rows(0).Item("lx1") = CDbl(txtGEO_Lx1.Text)
        Data_Pilecap_Table.Rows(0).Item("ly1") = CDbl(txtGEO_Ly1.Text)
        Data_Pilecap_Table.Rows(0).Item("h_cocot") = CDbl(txtH_Co_cot.Text)
        Data_Pilecap_Table.Rows(0).Item("slck_dai_mong") = CDbl(So_Luong_Dai.Text)
        Data_Pilecap_Table.Rows(0).Item("tCaoDoNen") = CDbl(tCaoDoNen.Text)
        Data_Pilecap_Table.Rows(0).Item("tCaoDoTN") = CDbl(tCaoDoTN.Text)
        Data_Pilecap_Table.Rows(0).Item("beam_bl") = CDbl(txtGEO_Beam_BL.Text)
        Data_Pilecap_Table.Rows(0).Item("beam_xl") = CDbl(txtGEO_Beam_YL.Text)
        Data_Pilecap_Table.Rows(0).Item("beam_hl") = CDbl(txtGEO_Beam_HL.Text)
        Data_Pilecap_Table.Rows(0).Item("beam_bu") = CDbl(txtGEO_Beam_BU.Text)
        Data_Pilecap_Table.Rows(0).Item("beam_xu") = CDbl(txtGEO_Beam_XU.Text)
        Data_Pilecap_Table.Rows(0).Item("beam_hu") = CDbl(txtGEO_Beam_HU.Text)
        Data_Pilecap_Table.Rows(0).Item("beam_br") = CDbl(txtGEO_Beam_BR.Text)
        Data_Pilecap_Table.Rows(0).Item("beam_xr") = CDbl(txtGEO_Beam_YR.Text)
        Data_Pilecap_Table.Rows(0).Item("beam_hr") = CDbl(txtGEO_Beam_HR.Text)
        Data_Pilecap_Table.Rows(0).Item("beam_bd") = CDbl(txtGEO_Beam_BD.Text)
        Data_Pilecap_Table.Rows(0).Item("beam_xd") = CDbl(txtGEO_Beam_XD.Text)
        Data_Pilecap_Table.Rows(0).Item("beam_hd") = CDbl(txtGEO_Beam_HD.Text)
        ' The beam checkboxes are stored as Booleans, so each side's beam flag always reflects the
        ' checkbox, even while its group box is hidden.
        Data_Pilecap_Table.Rows(0).Item("is_have_beam_down") = chkGEO_Beam_Down.Checked
        Data_Pilecap_Table.Rows(0).Item("is_have_beam_left") = chkGEO_Beam_Left.Checked
        Data_Pilecap_Table.Rows(0).Item("is_have_beam_right") = chkGEO_Beam_Right.Checked
        Data_Pilecap_Table.Rows(0).Item("is_have_beam_up") = chkGEO_Beam_Up.Checked
        ' The combo's selected text is turned into a shape id by Return_Shape_ID_by_Text before it
        ' is stored.
        Data_Pilecap_Table.Rows(0).Item("pile_shape") = Return_Shape_ID_by_Text(CStr(cboPILE_Section_Type.SelectedItem))
        Data_Pilecap_Table.Rows(0).Item("pile_size") = CDbl(txtPILE_Section_Size.Text)
        'pile
        Data_Pile_Table.Clear()
        ' The pile table is cleared just before this loop and refilled from the grid. Grid column
        ' 1 gives x and column 2 gives y, and i - 1 converts the 1-based counter to the grid's
        ' 0-based row index. The cell values are copied without conversion.
        For i = 1 To dataPILE_Pile.RowCount
            Dim W_R As DataRow = Data_Pile_Table.NewRow
            W_R("x") = dataPILE_Pile.Item(1, i - 1).Value
            W_R("y") = dataPILE_Pile.Item(2, i - 1).Value
            Data_Pile_Table.Rows.Add(W_R)
        Next

        'bar
        Data_Rebar_Table.Rows(0).Item("fxb") = cboBAR_Fxb.SelectedItem
        ' Unlike the pile-cap table, the rebar table is not checked for rows here; Rows(0) assumes
        ' a row already exists. The bar combo selections are stored as the selected objects, not
        ' parsed.
        Data_Rebar_Table.Rows(0).Item("axb") = CDbl(txtBAR_Axb.Text)
        Data_Rebar_Table.Rows(0).Item("fyb") = cboBAR_Fyb.SelectedItem
        Data_Rebar_Table.Rows(0).Item("ayb") = CDbl(txtBAR_Ayb.Text)
        Data_Rebar_Table.Rows(0).Item("fxt") = cboBAR_Fxt.SelectedItem
        Data_Rebar_Table.Rows(0).Item("axt") = CDbl(txtBAR_Axt.Text)
        Data_Rebar_Table.Rows(0).Item("fyt") = cboBAR_Fyt.SelectedItem
        Data_Rebar_Table.Rows(0).Item("ayt") = CDbl(txtBAR_Ayt.Text)
        Data_Rebar_Table.Rows(0).Item("fm") = cboBAR_Fm.SelectedItem
        Data_Rebar_Table.Rows(0).Item("am") = CDbl(txtBAR_Am.Text)
        Data_Rebar_Table.Rows(0).Item("ft") = cboBAR_Ft.SelectedItem
        Data_Rebar_Table.Rows(0).Item("at") = CDbl(txtBAR_At.Text)
        Data_Rebar_Table.Rows(0).Item("bend_lenght") = CDbl(txtBar_Chieu_Dai_Be_Moc_Thep_Lop_Duoi.Text)
        Data_Rebar_Table.Rows(0).Item("basement_floor_thick") = CDbl(txtBAR_Basement_Floor_Thick.Text)
        Data_Rebar_Table.Rows(0).Item("is_have_top_bar") = chkBAR_isHaveTop.Checked
        Data_Rebar_Table.Rows(0).Item("is_have_mid_bar") = chkBAR_isHaveMid.Checked
        Data_Rebar_Table.Rows(0).Item("is_have_typical_bar") = chkBAR_isHaveTypical.Checked
        Data_Rebar_Table.Rows(0).Item("is_have_basement_floor") = chkBAR_isHaveBasementsFloor.Checked

        Data_Pilecap_Table.Rows(0).Item("label") = txtGEI_Label.Text
        Data_Pilecap_Table.Rows(0).Item("el") = CDbl(txtGEI_EL.Text)
        ' phuong_chinh is 1 when the X radio is checked and 2 for every other state.
        If radGEI_Phuong_Chinh_X.Checked Then
            Data_Pilecap_Table.Rows(0).Item("phuong_chinh") = 1
        Else
            Data_Pilecap_Table.Rows(0).Item("phuong_chinh") = 2
        End If
        Data_Pilecap_Table.Rows(0).Item("is_x_section") = radGEI_isXSection.Checked
        Data_Pilecap_Table.Rows(0).Item("is_lap_at_bottom") = radGEI_is_lap_at_bottom.Checked
        Data_Pilecap_Table.Rows(0).Item("lap_lenght") = CDbl(txtGEI_Lap_Lenght.Text)
        Data_Pilecap_Table.Rows(0).Item("ht") = CDbl(txtGEI_ht.Text)
        ' The redraw comes last, after all three tables have been written in this call.
        GRAPHIC_Draw_Model()
    End Sub

    ''' <summary>
    ''' A 4-edge outline uses neither the shape-type choice nor Lx1/Ly1, so both groups are hidden.
    ''' This happens before the flag check, so the layout follows the radio even during a suppressed
    ''' update. CheckedChanged also fires when the radio is unchecked, so this handler runs on that
    ''' transition too.
    ''' </summary>
    Private Sub radGEO_Shape_4_canh_CheckedChanged(sender As Object, e As EventArgs) Handles radGEO_Shape_4_canh.CheckedChanged
        Try
            grpGEO_Shape_Type.Visible = False
            grpGEO_Lx1_Ly1.Visible = False
            If SYS_Load_File_Status2 Then Exit Sub
            Get_Data()
        Catch ex As Exception
        End Try

    End Sub
    ''' <summary>
    ''' Loads the 5-edge pictures into the four type slots and shows the type and Lx1/Ly1 groups. It
    ''' then resets the type to 1. The flag is raised around that assignment so that the type
    ''' radios' own handlers exit early, and Get_Data runs once after the flag is lowered.
    ''' </summary>
    Private Sub radGEO_Shape_5_canh_CheckedChanged(sender As Object, e As EventArgs) Handles radGEO_Shape_5_canh.CheckedChanged
        Try
            grpGEO_Shape_Type.Visible = True
            picGEO_Shape_Type_1.Image = My.Resources.canh_5_top_left
            picGEO_Shape_Type_2.Image = My.Resources.canh_5_top_right
            picGEO_Shape_Type_3.Image = My.Resources.canh_5_bottom_right
            picGEO_Shape_Type_4.Image = My.Resources.canh_5_bottom_left
            grpGEO_Lx1_Ly1.Visible = True
            ' When the flag is already set, only the pictures and visibility change; the selected
            ' type is left as it is.
            If SYS_Load_File_Status2 Then Exit Sub
            SYS_Load_File_Status2 = True
            radGEO_Shape_Type_1.Checked = True
            SYS_Load_File_Status2 = False
            Get_Data()
        Catch ex As Exception
        End Try

    End Sub

    ''' <summary>
    ''' Same sequence as the 5-edge handler, but with the up, right, down and left pictures.
    ''' Get_Data maps these to codes 1, 4, 2 and 3.
    ''' </summary>
    Private Sub radGEO_Shape_6_canh_CheckedChanged(sender As Object, e As EventArgs) Handles radGEO_Shape_6_canh.CheckedChanged
        Try
            grpGEO_Shape_Type.Visible = True
            picGEO_Shape_Type_1.Image = My.Resources.canh_6_up
            picGEO_Shape_Type_2.Image = My.Resources.canh_6_right
            picGEO_Shape_Type_3.Image = My.Resources.canh_6_down
            picGEO_Shape_Type_4.Image = My.Resources.canh_6_left
            grpGEO_Lx1_Ly1.Visible = True
            If SYS_Load_File_Status2 Then Exit Sub
            SYS_Load_File_Status2 = True
            radGEO_Shape_Type_1.Checked = True
            SYS_Load_File_Status2 = False
            Get_Data()
        Catch ex As Exception
        End Try

    End Sub

    ''' <summary>
    ''' Each type radio refreshes on any checked change. Switching from one type to another fires
    ''' both the old radio's uncheck and the new radio's check, so Get_Data can run twice per
    ''' switch.
    ''' </summary>
    Private Sub radGEO_Shape_Type_1_CheckedChanged(sender As Object, e As EventArgs) Handles radGEO_Shape_Type_1.CheckedChanged

        Try
            If SYS_Load_File_Status2 Then Exit Sub
            Get_Data()
        Catch ex As Exception
        End Try

    End Sub

    ''' <summary>
    ''' Clicking a picture selects its radio. If that radio was not yet checked, its handler already
    ''' refreshes and the call below refreshes again. If it was already checked, no CheckedChanged
    ''' fires, and the call below is the only refresh. There is no Try here, so a parse error from
    ''' Get_Data escapes this click handler.
    ''' </summary>
    Private Sub picGEO_Shape_Type_1_Click(sender As Object, e As EventArgs) Handles picGEO_Shape_Type_1.Click
        If SYS_Load_File_Status2 Then Exit Sub
        radGEO_Shape_Type_1.Checked = True

        Get_Data()
    End Sub
    Private Sub radGEO_Shape_Type_2_CheckedChanged(sender As Object, e As EventArgs) Handles radGEO_Shape_Type_2.CheckedChanged
        Try
            If SYS_Load_File_Status2 Then Exit Sub
            Get_Data()
        Catch ex As Exception
        End Try
    End Sub

    Private Sub picGEO_Shape_Type_2_Click(sender As Object, e As EventArgs) Handles picGEO_Shape_Type_2.Click
        If SYS_Load_File_Status2 Then Exit Sub
        radGEO_Shape_Type_2.Checked = True
        Get_Data()
    End Sub

    Private Sub radGEO_Shape_Type_3_CheckedChanged(sender As Object, e As EventArgs) Handles radGEO_Shape_Type_3.CheckedChanged
        Try
            If SYS_Load_File_Status2 Then Exit Sub
            Get_Data()
        Catch ex As Exception
        End Try

    End Sub

    Private Sub picGEO_Shape_Type_3_Click(sender As Object, e As EventArgs) Handles picGEO_Shape_Type_3.Click
        If SYS_Load_File_Status2 Then Exit Sub
        radGEO_Shape_Type_3.Checked = True
        Get_Data()
    End Sub

    Private Sub radGEO_Shape_Type_4_CheckedChanged(sender As Object, e As EventArgs) Handles radGEO_Shape_Type_4.CheckedChanged
        Try
            If SYS_Load_File_Status2 Then Exit Sub
            Get_Data()
        Catch ex As Exception
        End Try
    End Sub

    Private Sub picGEO_Shape_Type_4_Click(sender As Object, e As EventArgs) Handles picGEO_Shape_Type_4.Click
        If SYS_Load_File_Status2 Then Exit Sub
        radGEO_Shape_Type_4.Checked = True
        Get_Data()
    End Sub

    Private Sub txtGEO_H_TextChanged(sender As Object, e As EventArgs) Handles txtGEO_H.TextChanged
        Try
            If SYS_Load_File_Status2 Then Exit Sub
            ' CInt rounds the parsed value to even, so "0.4" and "0.5" both give 0 and skip the
            ' refresh, while "0.6" gives 1 and refreshes. Empty or non-numeric text throws, and
            ' the exception is swallowed, leaving the drawing unchanged.
            Dim h_ As Integer = CInt(CDbl(txtGEO_H.Text))
            If h_ > 0 Then Get_Data()
        Catch ex As Exception
        End Try

    End Sub

    Private Sub txtGEO_Lx_TextChanged(sender As Object, e As EventArgs) Handles txtGEO_Lx.TextChanged
        Try
            If SYS_Load_File_Status2 Then Exit Sub
            ' Same positive-after-rounding test as the height box, applied to the length.
            Dim l_ As Integer = CInt(CDbl(txtGEO_Lx.Text))
            If l_ > 0 Then Get_Data()
        Catch ex As Exception
        End Try

    End Sub

    Private Sub txtGEO_Ly_TextChanged(sender As Object, e As EventArgs) Handles txtGEO_Ly.TextChanged
        Try
            If SYS_Load_File_Status2 Then Exit Sub
            Dim l_ As Integer = CInt(CDbl(txtGEO_Ly.Text))
            If l_ > 0 Then Get_Data()
        Catch ex As Exception
        End Try

    End Sub

    Private Sub txtGEO_Lx1_TextChanged(sender As Object, e As EventArgs) Handles txtGEO_Lx1.TextChanged
        Try
            If SYS_Load_File_Status2 Then Exit Sub
            Dim l_ As Integer = CInt(CDbl(txtGEO_Lx1.Text))
            If l_ > 0 Then Get_Data()
        Catch ex As Exception
        End Try

    End Sub

    Private Sub txtGEO_Ly1_TextChanged(sender As Object, e As EventArgs) Handles txtGEO_Ly1.TextChanged
        Try
            If SYS_Load_File_Status2 Then Exit Sub
            Dim l_ As Integer = CInt(CDbl(txtGEO_Ly1.Text))
            If l_ > 0 Then Get_Data()
        Catch ex As Exception
        End Try

    End Sub

    ''' <summary>
    ''' The form is hidden so that the user can pick in the drawing, and it is shown again on every
    ''' path through the label below. SYS_GET_OUT2 is cleared first and tested after each pick. Once
    ''' it is True, the remaining picks are skipped and neither text box is changed.
    ''' </summary>
    Private Sub butGEO_Select_Lx_Ly_Click(sender As Object, e As EventArgs) Handles butGEO_Select_Lx_Ly.Click
        Me.Hide()
        SYS_GET_OUT2 = False

        Dim p1_ As Point3d = Get_Point2("" & vbLf & "Chọn cạnh bên trái của đài cọc: ")
        If SYS_GET_OUT2 Then GoTo out_
        Dim p2_ As Point3d = Get_Point2("" & vbLf & "Chọn cạnh bên phải của đài cọc ")
        If SYS_GET_OUT2 Then GoTo out_
        Dim p3_ As Point3d = Get_Point2("" & vbLf & "Chọn cạnh phía dưới của đài cọc: ")
        If SYS_GET_OUT2 Then GoTo out_
        Dim p4_ As Point3d = Get_Point2("" & vbLf & "Chọn cạnh phía trên của đài cọc: ")
        If SYS_GET_OUT2 Then GoTo out_
        ' Lx is the horizontal distance between the left and right picks, and Ly is the vertical
        ' distance between the bottom and top picks. For example, X values of 1000.4 and 3500 give
        ' 2499.6, which rounds to 2500. Each assignment fires that box's TextChanged handler, so
        ' the model is redrawn after Lx changes and again after Ly changes.
        txtGEO_Lx.Text = CStr(Math.Round(Math.Abs(p1_.X - p2_.X)))
        txtGEO_Ly.Text = CStr(Math.Round(Math.Abs(p3_.Y - p4_.Y)))
out_:
        Me.Show()
    End Sub

    Private Sub butGEO_Select_Lx1_Ly1_Click(sender As Object, e As EventArgs) Handles butGEO_Select_Lx1_Ly1.Click
        Me.Hide()
        SYS_GET_OUT2 = False
        ' Both Lx1 and Ly1 come from this single pair of points, taken as the two corners of one
        ' rectangle.
        Dim p1_ As Point3d = Get_Point2("" & vbLf & "Chọn điểm thứ nhất: ")
        If SYS_GET_OUT2 Then GoTo out_
        Dim p2_ As Point3d = Get_Point2("" & vbLf & "Chọn điểm thứ hai: ")
        If SYS_GET_OUT2 Then GoTo out_
        ' Picks at (0, 0) and (300, -200) give Lx1 = 300 and Ly1 = 200, because the absolute value
        ' removes the sign of each difference.
        txtGEO_Lx1.Text = CStr(Math.Round(Math.Abs(p1_.X - p2_.X)))
        txtGEO_Ly1.Text = CStr(Math.Round(Math.Abs(p1_.Y - p2_.Y)))
out_:
        Me.Show()
    End Sub

    ''' <summary>
    ''' Here the group's visibility is updated only when the flag is clear. The shape handlers, by
    ''' contrast, set visibility before checking the flag.
    ''' </summary>
    Private Sub chkGEO_Beam_Up_CheckedChanged(sender As Object, e As EventArgs) Handles chkGEO_Beam_Up.CheckedChanged
        Try
            If SYS_Load_File_Status2 Then Exit Sub
            grpGEO_Beam_Up.Visible = chkGEO_Beam_Up.Checked
            Get_Data()
        Catch ex As Exception

        End Try
    End Sub

    Private Sub txtGEO_Beam_BU_TextChanged(sender As Object, e As EventArgs) Handles txtGEO_Beam_BU.TextChanged
        Try
            If SYS_Load_File_Status2 Then Exit Sub
            ' A beam width must be strictly positive to trigger a refresh; zero or negative values
            ' leave the last drawing in place.
            Dim b_ As Double = CDbl(txtGEO_Beam_BU.Text)
            If b_ > 0 Then Get_Data()
        Catch ex As Exception
        End Try
    End Sub

    Private Sub txtGEO_Beam_XU_TextChanged(sender As Object, e As EventArgs) Handles txtGEO_Beam_XU.TextChanged
        Try
            If SYS_Load_File_Status2 Then Exit Sub
            ' An offset may be negative, so any nonzero value refreshes. Typing exactly 0 does not
            ' refresh, and the drawing keeps the previous offset until some other input changes.
            Dim xu_ As Double = CDbl(txtGEO_Beam_XU.Text)
            If xu_ <> 0 Then Get_Data()
        Catch ex As Exception
        End Try
    End Sub

    Private Sub chkGEO_Beam_Down_CheckedChanged(sender As Object, e As EventArgs) Handles chkGEO_Beam_Down.CheckedChanged
        Try
            If SYS_Load_File_Status2 Then Exit Sub
            grpGEO_Beam_Down.Visible = chkGEO_Beam_Down.Checked
            Get_Data()
        Catch ex As Exception

        End Try
    End Sub

    Private Sub txtGEO_Beam_BD_TextChanged(sender As Object, e As EventArgs) Handles txtGEO_Beam_BD.TextChanged
        Try
            If SYS_Load_File_Status2 Then Exit Sub
            Dim b_ As Double = CDbl(txtGEO_Beam_BD.Text)
            If b_ > 0 Then Get_Data()
        Catch ex As Exception
        End Try
    End Sub

    Private Sub txtGEO_Beam_XD_TextChanged(sender As Object, e As EventArgs) Handles txtGEO_Beam_XD.TextChanged
        Try
            If SYS_Load_File_Status2 Then Exit Sub
            Dim xu_ As Double = CDbl(txtGEO_Beam_XD.Text)
            If xu_ <> 0 Then Get_Data()
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' The left and right beam handlers also check for a missing table before calling Get_Data.
    ''' </summary>
    Private Sub chkGEO_Beam_Left_CheckedChanged(sender As Object, e As EventArgs) Handles chkGEO_Beam_Left.CheckedChanged
        Try
            If SYS_Load_File_Status2 Then Exit Sub
            grpGEO_Beam_Left.Visible = chkGEO_Beam_Left.Checked
            If IsNothing(Data_Pilecap_Table) Then Exit Sub
            Get_Data()
        Catch ex As Exception

        End Try
    End Sub

    Private Sub txtGEO_Beam_BL_TextChanged(sender As Object, e As EventArgs) Handles txtGEO_Beam_BL.TextChanged
        Try
            If SYS_Load_File_Status2 Then Exit Sub
            Dim b_ As Double = CDbl(txtGEO_Beam_BL.Text)
            If b_ > 0 Then Get_Data()
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Same nonzero rule as the other offset boxes, applied to the left beam's offset box.
    ''' </summary>
    Private Sub txtGEO_Beam_YL_TextChanged(sender As Object, e As EventArgs) Handles txtGEO_Beam_YL.TextChanged
        Try
            If SYS_Load_File_Status2 Then Exit Sub
            Dim yr_ As Double = CDbl(txtGEO_Beam_YL.Text)
            If yr_ <> 0 Then Get_Data()
        Catch ex As Exception
        End Try
    End Sub

    Private Sub chkGEO_Beam_Right_CheckedChanged(sender As Object, e As EventArgs) Handles chkGEO_Beam_Right.CheckedChanged
        Try
            If SYS_Load_File_Status2 Then Exit Sub
            grpGEO_Beam_Right.Visible = chkGEO_Beam_Right.Checked
            If IsNothing(Data_Pilecap_Table) Then Exit Sub
            Get_Data()
        Catch ex As Exception

        End Try
    End Sub

    Private Sub txtGEO_Beam_BR_TextChanged(sender As Object, e As EventArgs) Handles txtGEO_Beam_BR.TextChanged
        Try
            If SYS_Load_File_Status2 Then Exit Sub
            Dim b_ As Double = CDbl(txtGEO_Beam_BR.Text)
            If b_ > 0 Then Get_Data()
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Same nonzero rule as the other offset boxes, applied to the right beam's offset box.
    ''' </summary>
    Private Sub txtGEO_Beam_YR_TextChanged(sender As Object, e As EventArgs) Handles txtGEO_Beam_YR.TextChanged
        Try
            If SYS_Load_File_Status2 Then Exit Sub
            Dim xr_ As Double = CDbl(txtGEO_Beam_YR.Text)
            If xr_ <> 0 Then Get_Data()
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Beam heights use the nonzero test, like the offsets, rather than the positive test used for
    ''' widths. A negative height therefore still triggers a redraw.
    ''' </summary>
    Private Sub txtGEO_Beam_HU_TextChanged(sender As Object, e As EventArgs) Handles txtGEO_Beam_HU.TextChanged
        Try
            If SYS_Load_File_Status2 Then Exit Sub
            Dim hu_ As Double = CDbl(txtGEO_Beam_HU.Text)
            If hu_ <> 0 Then Get_Data()
        Catch ex As Exception
        End Try
    End Sub

    Private Sub txtGEO_Beam_HD_TextChanged(sender As Object, e As EventArgs) Handles txtGEO_Beam_HD.TextChanged
        Try
            If SYS_Load_File_Status2 Then Exit Sub
            Dim hu_ As Double = CDbl(txtGEO_Beam_HD.Text)
            If hu_ <> 0 Then Get_Data()
        Catch ex As Exception
        End Try
    End Sub

    Private Sub txtGEO_Beam_HL_TextChanged(sender As Object, e As EventArgs) Handles txtGEO_Beam_HL.TextChanged
        Try
            If SYS_Load_File_Status2 Then Exit Sub
            Dim hu_ As Double = CDbl(txtGEO_Beam_HL.Text)
            If hu_ <> 0 Then Get_Data()
        Catch ex As Exception
        End Try
    End Sub


End Class

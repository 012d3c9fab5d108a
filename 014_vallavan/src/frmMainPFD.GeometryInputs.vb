' Copies the pile-cap geometry, pile coordinates, rebar choices and general settings from this
' form's controls into the first row of shared data tables, then redraws the model. Nearly every
' control event funnels into Get_Data, which re-reads every control, not just the one that
' changed. The shared flag SYS_Load_File_Status2 mutes these handlers while set, and the shape
' handlers raise it briefly themselves so they can change a radio button without an extra refresh.
' Two buttons hide the form so the user can pick points in the AutoCAD editor, and they write the
' measured lengths back into the text boxes. If a conversion fails inside Get_Data, it stops
' partway: fields written before the failure stay updated, and the redraw is skipped.
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry

Imports MySql.Data.MySqlClient

Imports Autodesk.AutoCAD.EditorInput

Partial Public Class frmMainPFD
    Inherits System.Windows.Forms.Form

#Region "Get Data"

    ''' <summary>
    ''' Rebuilds the stored model from the whole form. Only row 0 of Data_Pilecap_Table and
    ''' Data_Rebar_Table is written, and the routine does nothing if the pile-cap table is missing
    ''' or has no rows.
    ''' </summary>
    Public Sub Get_Data()
        If Data_Pilecap_Table Is Nothing OrElse Data_Pilecap_Table.Rows.Count = 0 Then Exit Sub

        ' so_canh is 1 for the 4-sided option, 2 for the 5-sided option and 3 otherwise. For the
        ' 4-sided case phuong_ve is not written, so it keeps whatever value it had before.
        If radGEO_Shape_4_canh.Checked = True Then
            Data_Pilecap_Table.Rows(0).Item("so_canh") = 1
        ElseIf radGEO_Shape_5_canh.Checked = True Then
            Data_Pilecap_Table.Rows(0).Item("so_canh") = 2
            ' For the 5-sided shape, the direction radios 1, 2, 3 and 4 map to phuong_ve 1, 2, 4
            ' and 3. Ticking type 3, for example, stores 4.
            If radGEO_Shape_Type_1.Checked = True Then
                Data_Pilecap_Table.Rows(0).Item("phuong_ve") = 1
            End If
            If radGEO_Shape_Type_2.Checked = True Then
                Data_Pilecap_Table.Rows(0).Item("phuong_ve") = 2
            End If
            If radGEO_Shape_Type_3.Checked = True Then
                Data_Pilecap_Table.Rows(0).Item("phuong_ve") = 4
            End If
            If radGEO_Shape_Type_4.Checked = True Then
                Data_Pilecap_Table.Rows(0).Item("phuong_ve") = 3
            End If
        Else
            Data_Pilecap_Table.Rows(0).Item("so_canh") = 3
            ' For the remaining shape, the direction radios 1, 2, 3 and 4 map to phuong_ve 1, 4, 2
            ' and 3. This differs from the 5-sided mapping, so type 2 here stores 4, not 2.
            If radGEO_Shape_Type_1.Checked = True Then
                Data_Pilecap_Table.Rows(0).Item("phuong_ve") = 1
            End If
            If radGEO_Shape_Type_2.Checked = True Then
                Data_Pilecap_Table.Rows(0).Item("phuong_ve") = 4
            End If
            If radGEO_Shape_Type_3.Checked = True Then
                Data_Pilecap_Table.Rows(0).Item("phuong_ve") = 2
            End If
            If radGEO_Shape_Type_4.Checked = True Then
                Data_Pilecap_Table.Rows(0).Item("phuong_ve") = 3
            End If
        End If

        ' CDbl throws on empty or non-numeric text and parses using the current culture. A throw
        ' here or further down aborts the rest of the routine, including GRAPHIC_Draw_Model.
        Data_Pilecap_Table.Rows(0).Item("h") = CDbl(txtGEO_H.Text)
        Data_Pilecap_Table.Rows(0).Item("lx") = CDbl(txtGEO_Lx.Text)
        Data_Pilecap_Table.Rows(0).Item("ly") = CDbl(txtGEO_Ly.Text)
        Data_Pilecap_Table.Rows(0).Item("lx1") = CDbl(txtGEO_Lx1.Text)
        Data_Pilecap_Table.Rows(0).Item("ly1") = CDbl(txtGEO_Ly1.Text)
        Data_Pilecap_Table.Rows(0).Item("beam_bl") = CDbl(txtGEO_Beam_BL.Text)
        ' The left offset column beam_xl is filled from the box named YL, and beam_xr further down
        ' from YR.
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

        Data_Pilecap_Table.Rows(0).Item("is_have_beam_down") = chkGEO_Beam_Down.Checked
        Data_Pilecap_Table.Rows(0).Item("is_have_beam_left") = chkGEO_Beam_Left.Checked
        Data_Pilecap_Table.Rows(0).Item("is_have_beam_right") = chkGEO_Beam_Right.Checked
        Data_Pilecap_Table.Rows(0).Item("is_have_beam_up") = chkGEO_Beam_Up.Checked

        ' pile_shape stores the id that Return_Shape_ID_by_Text returns for the selected section
        ' text, not the text itself.
        Data_Pilecap_Table.Rows(0).Item("pile_shape") = Return_Shape_ID_by_Text(CStr(cboPILE_Section_Type.SelectedItem))
        Data_Pilecap_Table.Rows(0).Item("pile_size") = CDbl(txtPILE_Section_Size.Text)


        ' The pile list is rebuilt from scratch on every call. Grid columns 1 and 2 become x and
        ' y, column 0 is not copied, and grid row i-1 becomes the i-th pile row.
        Data_Pile_Table.Clear()
        For i As Integer = 1 To dataPILE_Pile.RowCount
            Dim newRows As DataRow = Data_Pile_Table.NewRow()
            newRows.Item("x") = dataPILE_Pile.Item(1, i - 1).Value
            newRows.Item("y") = dataPILE_Pile.Item(2, i - 1).Value

            Data_Pile_Table.Rows.Add(newRows)
        Next i


        ' Bar diameters are stored as the selected combo item object as it stands, while the
        ' matching spacing or area boxes are converted with CDbl.
        Data_Rebar_Table.Rows(0).Item("fxb") = cboBAR_Fxb.SelectedItem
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
        ' phuong_chinh is 1 when the X option is checked and 2 for any other state.
        If radGEI_Phuong_Chinh_X.Checked = True Then
            Data_Pilecap_Table.Rows(0).Item("phuong_chinh") = 1
        Else
            Data_Pilecap_Table.Rows(0).Item("phuong_chinh") = 2
        End If
        Data_Pilecap_Table.Rows(0).Item("is_x_section") = radGEI_isXSection.Checked

        Data_Pilecap_Table.Rows(0).Item("is_lap_at_bottom") = radGEI_is_lap_at_bottom.Checked
        Data_Pilecap_Table.Rows(0).Item("lap_lenght") = CDbl(txtGEI_Lap_Lenght.Text)

        Data_Pilecap_Table.Rows(0).Item("ht") = CDbl(txtGEI_ht.Text)


        ' The redraw runs last, so it only sees a model in which every field above has been
        ' written successfully.
        GRAPHIC_Draw_Model()
    End Sub

#End Region

#Region "GEO Rectangle"

    ''' <summary>
    ''' The rectangular shape uses neither the direction choice nor Lx1/Ly1, so both groups are
    ''' hidden. Visibility is updated even while the loading flag is set, so a loaded file still
    ''' shows the right groups.
    ''' </summary>
    Private Sub radGEO_Shape_4_canh_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles radGEO_Shape_4_canh.CheckedChanged
        Try
            grpGEO_Shape_Type.Visible = False
            grpGEO_Lx1_Ly1.Visible = False

            If SYS_Load_File_Status2 = True Then Exit Sub
            Get_Data()
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Swaps the four direction pictures to the 5-sided variants and shows the Lx1/Ly1 inputs. When
    ''' the user picks this shape, the direction resets to type 1.
    ''' </summary>
    Private Sub radGEO_Shape_5_canh_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles radGEO_Shape_5_canh.CheckedChanged
        Try
            grpGEO_Shape_Type.Visible = True
            picGEO_Shape_Type_1.Image = My.Resources.canh_5_top_left
            picGEO_Shape_Type_2.Image = My.Resources.canh_5_top_right
            picGEO_Shape_Type_3.Image = My.Resources.canh_5_bottom_right
            picGEO_Shape_Type_4.Image = My.Resources.canh_5_bottom_left

            grpGEO_Lx1_Ly1.Visible = True


            ' While loading, the routine exits before the reset, so the saved direction is kept.
            If SYS_Load_File_Status2 = True Then Exit Sub
            ' Raising the flag around the Checked change makes radGEO_Shape_Type_1_CheckedChanged
            ' exit early, leaving a single Get_Data call below.
            SYS_Load_File_Status2 = True
            radGEO_Shape_Type_1.Checked = True
            SYS_Load_File_Status2 = False
            Get_Data()
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Same sequence as the 5-sided handler, but with the 6-sided pictures, whose direction order
    ''' is up, right, down, left.
    ''' </summary>
    Private Sub radGEO_Shape_6_canh_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles radGEO_Shape_6_canh.CheckedChanged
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

            Get_Data()
        Catch ex As Exception

        End Try
    End Sub

#End Region

#Region "GEO Direction"

    ''' <summary>
    ''' Each direction radio refreshes the model when it changes. Get_Data reads all four radios, so
    ''' the handler for the radio being cleared also triggers a refresh.
    ''' </summary>
    Private Sub radGEO_Shape_Type_1_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles radGEO_Shape_Type_1.CheckedChanged
        Try
            If SYS_Load_File_Status2 = True Then Exit Sub

            Get_Data()
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Clicking a picture selects its radio. The explicit Get_Data covers the case where the radio
    ''' was already checked and no CheckedChanged fires; otherwise Get_Data runs both from the
    ''' radio's handler and here.
    ''' </summary>
    Private Sub picGEO_Shape_Type_1_Click(sender As System.Object, e As System.EventArgs) Handles picGEO_Shape_Type_1.Click
        If SYS_Load_File_Status2 = True Then Exit Sub
        radGEO_Shape_Type_1.Checked = True
        Get_Data()
    End Sub
    ''' <summary>
    ''' This handler has no Try, unlike type 1, so a conversion error raised in Get_Data propagates
    ''' out of the event.
    ''' </summary>
    Private Sub radGEO_Shape_Type_2_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles radGEO_Shape_Type_2.CheckedChanged
        If SYS_Load_File_Status2 = True Then Exit Sub
        Get_Data()
    End Sub
    Private Sub picGEO_Shape_Type_2_Click(sender As System.Object, e As System.EventArgs) Handles picGEO_Shape_Type_2.Click
        If SYS_Load_File_Status2 = True Then Exit Sub
        radGEO_Shape_Type_2.Checked = True
        Get_Data()
    End Sub
    Private Sub radGEO_Shape_Type_3_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles radGEO_Shape_Type_3.CheckedChanged
        If SYS_Load_File_Status2 = True Then Exit Sub
        Get_Data()
    End Sub
    Private Sub picGEO_Shape_Type_3_Click(sender As System.Object, e As System.EventArgs) Handles picGEO_Shape_Type_3.Click
        If SYS_Load_File_Status2 = True Then Exit Sub
        radGEO_Shape_Type_3.Checked = True
        Get_Data()
    End Sub
    Private Sub radGEO_Shape_Type_4_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles radGEO_Shape_Type_4.CheckedChanged
        If SYS_Load_File_Status2 = True Then Exit Sub
        Get_Data()
    End Sub
    Private Sub picGEO_Shape_Type_4_Click(sender As System.Object, e As System.EventArgs) Handles picGEO_Shape_Type_4.Click
        If SYS_Load_File_Status2 = True Then Exit Sub
        radGEO_Shape_Type_4.Checked = True
        Get_Data()
    End Sub

#End Region

#Region "GEO Rectangle Parameter"

    ''' <summary>
    ''' The value is rounded to an integer before the check. Because CInt rounds half to even, "0.5"
    ''' becomes 0 and is ignored, while "1.5" becomes 2 and passes. Empty or partly typed text
    ''' throws, and the exception is swallowed, so no refresh happens until the text parses.
    ''' </summary>
    Private Sub txtGEO_H_TextChanged(sender As System.Object, e As System.EventArgs) Handles txtGEO_H.TextChanged
        Try
            If SYS_Load_File_Status2 = True Then Exit Sub
            Dim test As Integer = CInt(CDbl(txtGEO_H.Text))
            If test <= 0 Then Exit Sub
            Get_Data()
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Same integer-rounded positivity check as for H, applied to the overall X length.
    ''' </summary>
    Private Sub txtGEO_Lx_TextChanged(sender As System.Object, e As System.EventArgs) Handles txtGEO_Lx.TextChanged
        Try
            If SYS_Load_File_Status2 = True Then Exit Sub
            Dim test As Integer = CInt(CDbl(txtGEO_Lx.Text))
            If test <= 0 Then Exit Sub
            Get_Data()
        Catch ex As Exception

        End Try
    End Sub
    Private Sub txtGEO_Ly_TextChanged(sender As System.Object, e As System.EventArgs) Handles txtGEO_Ly.TextChanged
        Try
            If SYS_Load_File_Status2 = True Then Exit Sub
            Dim test As Integer = CInt(CDbl(txtGEO_Ly.Text))
            If test <= 0 Then Exit Sub
            Get_Data()
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Lx1 and Ly1 are checked the same way even while hidden for the rectangular shape; a refresh
    ''' then still reads them through Get_Data.
    ''' </summary>
    Private Sub txtGEO_Lx1_TextChanged(sender As System.Object, e As System.EventArgs) Handles txtGEO_Lx1.TextChanged
        Try
            If SYS_Load_File_Status2 = True Then Exit Sub
            Dim test As Integer = CInt(CDbl(txtGEO_Lx1.Text))
            If test <= 0 Then Exit Sub
            Get_Data()
        Catch ex As Exception

        End Try
    End Sub
    Private Sub txtGEO_Ly1_TextChanged(sender As System.Object, e As System.EventArgs) Handles txtGEO_Ly1.TextChanged
        Try
            If SYS_Load_File_Status2 = True Then Exit Sub
            Dim test As Integer = CInt(CDbl(txtGEO_Ly1.Text))
            If test <= 0 Then Exit Sub
            Get_Data()
        Catch ex As Exception

        End Try
    End Sub

#End Region

#Region "GEO Get Lx, Ly"

    ''' <summary>
    ''' The form is hidden so the editor can take input. SYS_GET_OUT2 is cleared first and checked
    ''' after each pick. When it is set, the form is shown again and no text box is changed.
    ''' </summary>
    Private Sub butGEO_Select_Lx_Ly_Click(sender As System.Object, e As System.EventArgs) Handles butGEO_Select_Lx_Ly.Click
        Me.Hide()

        SYS_GET_OUT2 = False
        Dim Point_Left As Autodesk.AutoCAD.Geometry.Point3d = Get_Point2(vbLf & "Chọn cạnh bên trái của đài cọc: ")
        If SYS_GET_OUT2 = True Then Me.Show() : Exit Sub

        Dim Point_Right As Autodesk.AutoCAD.Geometry.Point3d = Get_Point2(vbLf & "Chọn cạnh bên phải của đài cọc ")
        If SYS_GET_OUT2 = True Then Me.Show() : Exit Sub

        Dim Point_Bottom As Autodesk.AutoCAD.Geometry.Point3d = Get_Point2(vbLf & "Chọn cạnh phía dưới của đài cọc: ")
        If SYS_GET_OUT2 = True Then Me.Show() : Exit Sub

        Dim Point_Top As Autodesk.AutoCAD.Geometry.Point3d = Get_Point2(vbLf & "Chọn cạnh phía trên của đài cọc: ")
        If SYS_GET_OUT2 = True Then Me.Show() : Exit Sub

        ' Only the X of the left and right picks and the Y of the bottom and top picks are used,
        ' so each pick only has to lie on the right edge line. For example, left X 1200.4 and
        ' right X 3700 give 2499.6, which rounds to 2500. Each assignment fires its TextChanged
        ' handler, so Get_Data runs once per changed box.
        txtGEO_Lx.Text = CStr(Math.Round(Math.Abs(Point_Left.X - Point_Right.X)))
        txtGEO_Ly.Text = CStr(Math.Round(Math.Abs(Point_Bottom.Y - Point_Top.Y)))

        Me.Show()
    End Sub
    Private Sub butGEO_Select_Lx1_Ly1_Click(sender As System.Object, e As System.EventArgs) Handles butGEO_Select_Lx1_Ly1.Click
        Me.Hide()

        SYS_GET_OUT2 = False
        Dim Point_One As Autodesk.AutoCAD.Geometry.Point3d = Get_Point2(vbLf & "Chọn điểm thứ nhất: ")
        If SYS_GET_OUT2 = True Then Me.Show() : Exit Sub

        Dim Point_Two As Autodesk.AutoCAD.Geometry.Point3d = Get_Point2(vbLf & "Chọn điểm thứ hai: ")
        If SYS_GET_OUT2 = True Then Me.Show() : Exit Sub


        ' Both the X and Y sizes come from the same two points, so picking (0,0) and then
        ' (600,400) gives Lx1 600 and Ly1 400 whatever the pick order.
        txtGEO_Lx1.Text = CStr(Math.Round(Math.Abs(Point_One.X - Point_Two.X)))
        txtGEO_Ly1.Text = CStr(Math.Round(Math.Abs(Point_One.Y - Point_Two.Y)))

        Me.Show()
    End Sub

#End Region

#Region "Beam Up"

    ''' <summary>
    ''' Unlike the shape handlers, the group visibility is skipped while the loading flag is set.
    ''' Get_Data stores the checkbox state as is_have_beam_up.
    ''' </summary>
    Private Sub chkGEO_Beam_Up_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles chkGEO_Beam_Up.CheckedChanged
        Try
            If SYS_Load_File_Status2 = True Then Exit Sub
            grpGEO_Beam_Up.Visible = chkGEO_Beam_Up.Checked
            Get_Data()
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' A beam width must be strictly positive to trigger a refresh.
    ''' </summary>
    Private Sub txtGEO_Beam_BU_TextChanged(sender As System.Object, e As System.EventArgs) Handles txtGEO_Beam_BU.TextChanged
        Try
            If SYS_Load_File_Status2 = True Then Exit Sub
            If CDbl(txtGEO_Beam_BU.Text) <= 0 Then Exit Sub
            Get_Data()
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' An offset only rejects exactly zero, so negative offsets are accepted and refresh the model.
    ''' </summary>
    Private Sub txtGEO_Beam_XU_TextChanged(sender As System.Object, e As System.EventArgs) Handles txtGEO_Beam_XU.TextChanged
        Try
            If SYS_Load_File_Status2 = True Then Exit Sub
            If CDbl(txtGEO_Beam_XU.Text) = 0 Then Exit Sub
            Get_Data()
        Catch ex As Exception

        End Try
    End Sub

#End Region

#Region "Beam Down"

    Private Sub chkGEO_Beam_Down_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles chkGEO_Beam_Down.CheckedChanged
        Try
            If SYS_Load_File_Status2 = True Then Exit Sub
            grpGEO_Beam_Down.Visible = chkGEO_Beam_Down.Checked
            Get_Data()
        Catch ex As Exception

        End Try
    End Sub
    Private Sub txtGEO_Beam_BD_TextChanged(sender As System.Object, e As System.EventArgs) Handles txtGEO_Beam_BD.TextChanged
        Try
            If SYS_Load_File_Status2 = True Then Exit Sub
            If CDbl(txtGEO_Beam_BD.Text) <= 0 Then Exit Sub
            Get_Data()
        Catch ex As Exception

        End Try
    End Sub
    Private Sub txtGEO_Beam_XD_TextChanged(sender As System.Object, e As System.EventArgs) Handles txtGEO_Beam_XD.TextChanged
        Try
            If SYS_Load_File_Status2 = True Then Exit Sub
            If CDbl(txtGEO_Beam_XD.Text) = 0 Then Exit Sub
            Get_Data()
        Catch ex As Exception

        End Try
    End Sub

#End Region

#Region "Beam Left"

    Private Sub chkGEO_Beam_Left_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles chkGEO_Beam_Left.CheckedChanged
        Try
            If SYS_Load_File_Status2 = True Then Exit Sub
            grpGEO_Beam_Left.Visible = chkGEO_Beam_Left.Checked
            ' Here the table is checked for Nothing before calling Get_Data, which itself also
            ' exits on a missing or empty table.
            If Data_Pilecap_Table IsNot Nothing Then
                Get_Data()
            End If
        Catch ex As Exception

        End Try
    End Sub
    Private Sub txtGEO_Beam_BL_TextChanged(sender As System.Object, e As System.EventArgs) Handles txtGEO_Beam_BL.TextChanged
        Try
            If SYS_Load_File_Status2 = True Then Exit Sub
            If CDbl(txtGEO_Beam_BL.Text) <= 0 Then Exit Sub
            Get_Data()
        Catch ex As Exception

        End Try
    End Sub
    Private Sub txtGEO_Beam_YL_TextChanged(sender As System.Object, e As System.EventArgs) Handles txtGEO_Beam_YL.TextChanged
        Try
            If SYS_Load_File_Status2 = True Then Exit Sub
            If CDbl(txtGEO_Beam_YL.Text) = 0 Then Exit Sub
            Get_Data()
        Catch ex As Exception

        End Try
    End Sub

#End Region

#Region "Beam Right"
    Private Sub chkGEO_Beam_Right_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles chkGEO_Beam_Right.CheckedChanged
        Try
            If SYS_Load_File_Status2 = True Then Exit Sub
            grpGEO_Beam_Right.Visible = chkGEO_Beam_Right.Checked
            If Data_Pilecap_Table IsNot Nothing Then
                Get_Data()
            End If
        Catch ex As Exception

        End Try
    End Sub
    Private Sub txtGEO_Beam_BR_TextChanged(sender As System.Object, e As System.EventArgs) Handles txtGEO_Beam_BR.TextChanged
        Try
            If SYS_Load_File_Status2 = True Then Exit Sub
            If CDbl(txtGEO_Beam_BR.Text) <= 0 Then Exit Sub
            Get_Data()
        Catch ex As Exception

        End Try
    End Sub
    Private Sub txtGEO_Beam_YR_TextChanged(sender As System.Object, e As System.EventArgs) Handles txtGEO_Beam_YR.TextChanged
        Try
            If SYS_Load_File_Status2 = True Then Exit Sub
            If CDbl(txtGEO_Beam_YR.Text) = 0 Then Exit Sub
            Get_Data()
        Catch ex As Exception

        End Try
    End Sub
#End Region

#Region "Beam Height"
    ''' <summary>
    ''' Beam heights, like offsets, only reject exactly zero, so negative values still pass through
    ''' to Get_Data.
    ''' </summary>
    Private Sub txtGEO_Beam_HU_TextChanged(sender As System.Object, e As System.EventArgs) Handles txtGEO_Beam_HU.TextChanged
        Try
            If SYS_Load_File_Status2 = True Then Exit Sub
            If CDbl(txtGEO_Beam_HU.Text) = 0 Then Exit Sub
            Get_Data()
        Catch ex As Exception

        End Try
    End Sub
    Private Sub txtGEO_Beam_HD_TextChanged(sender As System.Object, e As System.EventArgs) Handles txtGEO_Beam_HD.TextChanged
        Try
            If SYS_Load_File_Status2 = True Then Exit Sub
            If CDbl(txtGEO_Beam_HD.Text) = 0 Then Exit Sub
            Get_Data()
        Catch ex As Exception

        End Try
    End Sub
    Private Sub txtGEO_Beam_HL_TextChanged(sender As System.Object, e As System.EventArgs) Handles txtGEO_Beam_HL.TextChanged
        Try
            If SYS_Load_File_Status2 = True Then Exit Sub
            If CDbl(txtGEO_Beam_HL.Text) = 0 Then Exit Sub
            Get_Data()
        Catch ex As Exception

        End Try
    End Sub
    Private Sub txtGEO_Beam_HR_TextChanged(sender As System.Object, e As System.EventArgs) Handles txtGEO_Beam_HR.TextChanged
        Try
            If SYS_Load_File_Status2 = True Then Exit Sub
            If CDbl(txtGEO_Beam_HR.Text) = 0 Then Exit Sub
            Get_Data()

        Catch ex As Exception

        End Try
    End Sub
#End Region

End Class

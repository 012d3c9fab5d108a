' Event handlers for a pile cap design form in AutoCAD. They gather the cap, tie-beam, column,
' pile and rebar inputs and keep the model recalculated as those inputs change. The four beam-pick
' handlers hide the form and take three clicked points in the drawing. From them they work out a
' beam width and a centreline offset, written into the form's text boxes. Almost every other input
' handler calls Get_Data, skipping the call while SYS_Load_File_Status2 is True. lstCOL_col raises
' that flag while it fills the fields from a stored column row, so the whole batch leads to one
' redraw. The Panel1 handlers share drag, dragCursor and dragForm so the form can be moved by
' dragging.
Imports Autodesk.AutoCAD.Geometry

Partial Public Class frmMainPFD
    Inherits System.Windows.Forms.Form

    'Declare

    'BEAM
    Private Sub butGEO_Select_Beam_Up_Click(sender As Object, e As EventArgs) Handles butGEO_Select_Beam_Up.Click
        ' Hides the form so the user can click in the drawing. The xClearDoNothing label shows it
        ' again on every path out: normal completion, a cancelled pick (the GoTo), or an exception
        ' swallowed by the empty Catch.
        Me.Hide()
        Try

        'Input geo pile only
        SYS_GET_OUT2 = False
        ' SYS_GET_OUT2 is cleared before the first pick and checked after each one. Once it is
        ' True, the remaining picks and all field updates are skipped.
        Dim Pt1 As Point3d = Get_Point2(vbLf & "Click cạnh trái của đài cọc: ")
        If SYS_GET_OUT2 = True Then GoTo xClearDoNothing

        'Input beam up left
        Dim Pt2 As Point3d = Get_Point2(vbLf & "Click cạnh trái của giằng: ")
        If SYS_GET_OUT2 = True Then GoTo xClearDoNothing

        Dim Pt3 As Point3d = Get_Point2(vbLf & "Click cạnh phải của giằng: ")
        If SYS_GET_OUT2 = True Then GoTo xClearDoNothing

        ' Width is the rounded X distance between the two beam edges. Math.Round here uses the
        ' default round-half-to-even mode.
        Dim w As Decimal = Math.Round(Math.Abs(Pt2.X - Pt3.X))
        ' The cap length comes from the Lx text box. If that text is not numeric, CDbl throws and
        ' no field is changed.
        Dim l As Decimal = CDbl(txtGEO_Lx.Text)
        ' Gives the beam centreline offset from the cap centre, because Pt1 is the cap's left edge
        ' and l/2 is half the cap length. Example: Pt1.X=1000, Pt2.X=1300, Pt3.X=1600 and Lx=2000
        ' give a midpoint 450 from the edge, so gx = -1000 + 450 = -550, with w = 300.
        Dim gx As Decimal = -l / 2 + Math.Round((Pt3.X + Pt2.X) / 2 - Pt1.X)

        txtGEO_Beam_BU.Text = CStr(w)
        txtGEO_Beam_XU.Text = CStr(gx)

        ' The upper beam's values are also copied into the lower beam fields. The Down button
        ' overwrites only the lower pair.
        txtGEO_Beam_BD.Text = CStr(w)
        txtGEO_Beam_XD.Text = CStr(gx)
        Catch ex As Exception
        End Try

xClearDoNothing:
        Me.Show()

    End Sub

    Private Sub butGEO_Select_Beam_Down_Click(sender As Object, e As EventArgs) Handles butGEO_Select_Beam_Down.Click
        Me.Hide()
        Try

        'Input geo pile only
        SYS_GET_OUT2 = False
        Dim Pt1 As Point3d = Get_Point2(vbLf & "Click cạnh trái của đài cọc: ")
        If SYS_GET_OUT2 = True Then GoTo xClearDoNothing

        'Input beam Down left
        Dim Pt2 As Point3d = Get_Point2(vbLf & "Click cạnh trái của giằng: ")
        If SYS_GET_OUT2 = True Then GoTo xClearDoNothing

        Dim Pt3 As Point3d = Get_Point2(vbLf & "Click cạnh phải của giằng: ")
        If SYS_GET_OUT2 = True Then GoTo xClearDoNothing

        ' Same computation as the upper beam, but only the lower beam fields are written.
        Dim w As Decimal = Math.Round(Math.Abs(Pt2.X - Pt3.X))
        Dim l As Decimal = CDbl(txtGEO_Lx.Text)
        Dim gx As Decimal = -l / 2 + Math.Round((Pt3.X + Pt2.X) / 2 - Pt1.X)

        txtGEO_Beam_BD.Text = CStr(w)
        txtGEO_Beam_XD.Text = CStr(gx)
        Catch ex As Exception
        End Try

xClearDoNothing:
        Me.Show()

    End Sub

    Private Sub butGEO_Select_Beam_Left_Click(sender As Object, e As EventArgs) Handles butGEO_Select_Beam_Left.Click
        Me.Hide()
        Try

        'Input geo pile only
        SYS_GET_OUT2 = False
        Dim Pt1 As Point3d = Get_Point2(vbLf & "Click cạnh dưới của đài cọc: ")
        If SYS_GET_OUT2 = True Then GoTo xClearDoNothing

        'Input beam Left Left
        Dim Pt2 As Point3d = Get_Point2(vbLf & "Click cạnh dưới của giằng: ")
        If SYS_GET_OUT2 = True Then GoTo xClearDoNothing

        Dim Pt3 As Point3d = Get_Point2(vbLf & "Click cạnh trên của giằng: ")
        If SYS_GET_OUT2 = True Then GoTo xClearDoNothing

        ' Uses Y coordinates and the Ly length, because this beam runs in the other direction. Pt1
        ' is the cap's bottom edge, and the offset is measured from the cap centre along Y.
        Dim w As Decimal = Math.Round(Math.Abs(Pt2.Y - Pt3.Y))
        Dim l As Decimal = CDbl(txtGEO_Ly.Text)
        Dim gx As Decimal = -l / 2 + Math.Round((Pt3.Y + Pt2.Y) / 2 - Pt1.Y)

        txtGEO_Beam_BL.Text = CStr(w)
        txtGEO_Beam_YL.Text = CStr(gx)

        ' The left beam's values are mirrored into the right beam fields. The Right button
        ' overwrites only the right pair.
        txtGEO_Beam_BR.Text = CStr(w)
        txtGEO_Beam_YR.Text = CStr(gx)
        Catch ex As Exception
        End Try

xClearDoNothing:
        Me.Show()

    End Sub

    Private Sub butGEO_Select_Beam_Right_Click(sender As Object, e As EventArgs) Handles butGEO_Select_Beam_Right.Click
        Me.Hide()
        Try

        'Input geo pile only
        SYS_GET_OUT2 = False
        Dim Pt1 As Point3d = Get_Point2(vbLf & "Click cạnh dưới của đài cọc: ")
        If SYS_GET_OUT2 = True Then GoTo xClearDoNothing

        'Input beam Right Right
        Dim Pt2 As Point3d = Get_Point2(vbLf & "Click cạnh dưới của giằng: ")
        If SYS_GET_OUT2 = True Then GoTo xClearDoNothing

        Dim Pt3 As Point3d = Get_Point2(vbLf & "Click cạnh trên của giằng: ")
        If SYS_GET_OUT2 = True Then GoTo xClearDoNothing

        ' Same Y-based computation as the left beam, writing only the right beam fields.
        Dim w As Decimal = Math.Round(Math.Abs(Pt2.Y - Pt3.Y))
        Dim l As Decimal = CDbl(txtGEO_Ly.Text)
        Dim gx As Decimal = -l / 2 + Math.Round((Pt3.Y + Pt2.Y) / 2 - Pt1.Y)

        txtGEO_Beam_BR.Text = CStr(w)
        txtGEO_Beam_YR.Text = CStr(gx)
        Catch ex As Exception
        End Try

xClearDoNothing:
        Me.Show()

    End Sub

    '+++++++++++++++++++++++++++
    'TAB PILE
    Private Sub cboPILE_Section_Type_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cboPILE_Section_Type.SelectedIndexChanged

        ' The size label switches between side length and diameter before the load-flag check, so
        ' it stays correct even while a file is loading.
        If cboPILE_Section_Type.SelectedItem = "Cọc vuông" Then
            Label20.Text = "- Kích thước (mm):"
        Else
            Label20.Text = "- Đường kính (mm):"
        End If

        Try
            If SYS_Load_File_Status2 = True Then Exit Sub
            Get_Data()
        Catch ex As Exception
        End Try

    End Sub
    Private Sub txtPILE_Section_Size_TextChanged(sender As Object, e As EventArgs) Handles txtPILE_Section_Size.TextChanged
        Try
            If SYS_Load_File_Status2 = True Then Exit Sub

            ' Empty, non-numeric, zero or negative size text skips Get_Data. Non-numeric text
            ' throws inside CDbl, and the empty Catch swallows it.
            If CDbl(txtPILE_Section_Size.Text) > 0 Then
                Get_Data()
            End If
        Catch ex As Exception
        End Try
    End Sub

    Private Sub dataPILE_Pile_CellContentClick(sender As Object, e As DataGridViewCellEventArgs) Handles dataPILE_Pile.CellContentClick

    End Sub

    Private Sub dataPILE_Pile_CellEndEdit(sender As Object, e As DataGridViewCellEventArgs) Handles dataPILE_Pile.CellEndEdit
        Try
            If SYS_Load_File_Status2 = True Then Exit Sub
            Get_Data()
        Catch ex As Exception
        End Try
    End Sub
    Private Sub butPile_Clear_Click(sender As Object, e As EventArgs) Handles butPile_Clear.Click
        ' Clearing the pile grid always recalculates, with no load-flag check.
        dataPILE_Pile.Rows.Clear()
        Get_Data()
    End Sub

    'TAB COL
    Private Sub chkCOL_isNotSingle_CheckedChanged(sender As Object, e As EventArgs) Handles chkCOL_isNotSingle.CheckedChanged
        ' No load-flag check, so the second rebar group's visibility follows the checkbox during
        ' loads too.
        grpCOL_Fi2.Visible = chkCOL_isNotSingle.Checked
    End Sub

    Private Sub txtCOL_Cx_TextChanged(sender As Object, e As EventArgs) Handles txtCOL_Cx.TextChanged
        Try
            If SYS_Load_File_Status2 = True Then Exit Sub

            ' Get_Data runs only for a positive numeric width. Bad text is swallowed by the Catch.
            If CDbl(txtCOL_Cx.Text) > 0 Then Get_Data()
        Catch ex As Exception
        End Try
    End Sub

    Private Sub txtCOL_Cy_TextChanged(sender As Object, e As EventArgs) Handles txtCOL_Cy.TextChanged
        Try
            If SYS_Load_File_Status2 = True Then Exit Sub

            If CDbl(txtCOL_Cy.Text) > 0 Then Get_Data()
        Catch ex As Exception
        End Try
    End Sub

    Private Sub txtCOL_X_TextChanged(sender As Object, e As EventArgs) Handles txtCOL_X.TextChanged
        Try
            If SYS_Load_File_Status2 = True Then Exit Sub

            ' Position values may be zero or negative, so there is no sign check, only the
            ' load-flag check.
            Get_Data()
        Catch ex As Exception
        End Try
    End Sub

    Private Sub txtCOL_Y_TextChanged(sender As Object, e As EventArgs) Handles txtCOL_Y.TextChanged
        Try
            If SYS_Load_File_Status2 = True Then Exit Sub

            Get_Data()
        Catch ex As Exception
        End Try
    End Sub


    'Click column
    Private Sub lstCOL_col_SelectedIndexChanged(sender As Object, e As EventArgs) Handles lstCOL_col.SelectedIndexChanged
        ' SelectedIndex is -1 when nothing is selected. The index is used directly as a row
        ' number, so list entries must line up with Data_Column_Table rows.
        Dim index As Integer = lstCOL_col.SelectedIndex
        If index < 0 Then Exit Sub

        ' Raises the load flag so the TextChanged and SelectedIndexChanged handlers fired by the
        ' assignments below return early. Otherwise Get_Data would run once per field, on a mix of
        ' old and new values.
        SYS_Load_File_Status2 = True

        Dim ROW As DataRow = Data_Column_Table.Rows(index)

        txtCOL_Cx.Text = ROW.Item("cx")
        txtCOL_Cy.Text = ROW.Item("cy")
        txtCOL_X.Text = ROW.Item("x")
        txtCOL_Y.Text = ROW.Item("y")

        Form_Select_Combo_by_Item(cboCOL_NCx, CStr(ROW.Item("ncx")))
        Form_Select_Combo_by_Item(cboCOL_NCy, CStr(ROW.Item("ncy")))

        ' The row stores is_single, but the checkbox means "not single", hence the negation. This
        ' also fires the visibility handler for the second rebar group.
        chkCOL_isNotSingle.Checked = Not ROW.Item("is_single")
        Form_Select_Combo_by_Item(cboCOL_Fi1, CStr(ROW.Item("f1")))
        Form_Select_Combo_by_Item(cboCOL_Fi2, CStr(ROW.Item("f2")))
        Form_Select_Combo_by_Item(cboCOL_Fi3, CStr(ROW.Item("f3")))
        txtCOL_A3.Text = CStr(ROW.Item("a3"))

        ' Lowers the flag only after every field is filled. The model is then drawn once, from the
        ' complete set.
        SYS_Load_File_Status2 = False

        'Call draw model
        GRAPHIC_Draw_Model()

    End Sub

    Private Sub chkBAR_isHaveTop_CheckedChanged(sender As Object, e As EventArgs) Handles chkBAR_isHaveTop.CheckedChanged
        grpBAR_Top.Visible = chkBAR_isHaveTop.Checked
        ' Outside a load, toggling top bars also sets the middle-bar checkbox to the same state.
        ' That fires the middle-bar handler, which calls Get_Data again.
        If SYS_Load_File_Status2 = False Then chkBAR_isHaveMid.Checked = chkBAR_isHaveTop.Checked
        If SYS_Load_File_Status2 = False Then Get_Data()
    End Sub

    Private Sub chkBAR_isHaveMid_CheckedChanged(sender As Object, e As EventArgs) Handles chkBAR_isHaveMid.CheckedChanged
        grpBAR_Mid.Visible = chkBAR_isHaveMid.Checked
        If SYS_Load_File_Status2 = False Then Get_Data()
    End Sub

    Private Sub chkBAR_isHaveTypical_CheckedChanged(sender As Object, e As EventArgs) Handles chkBAR_isHaveTypical.CheckedChanged
        grpBAR_Typical.Visible = chkBAR_isHaveTypical.Checked
        If SYS_Load_File_Status2 = False Then Get_Data()
    End Sub

    Private Sub cboBAR_Fxb_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cboBAR_Fxb.SelectedIndexChanged
        ' Every rebar diameter combo follows the same rule: no recalculation while loading.
        If SYS_Load_File_Status2 Then Exit Sub
        Get_Data()
    End Sub

    Private Sub cboBAR_Fyb_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cboBAR_Fyb.SelectedIndexChanged
        If SYS_Load_File_Status2 Then Exit Sub
        Get_Data()
    End Sub

    Private Sub cboBAR_Fxt_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cboBAR_Fxt.SelectedIndexChanged
        If SYS_Load_File_Status2 Then Exit Sub
        Get_Data()
    End Sub

    Private Sub cboBAR_Fyt_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cboBAR_Fyt.SelectedIndexChanged
        If SYS_Load_File_Status2 Then Exit Sub
        Get_Data()
    End Sub

    Private Sub cboBAR_Fm_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cboBAR_Fm.SelectedIndexChanged
        If SYS_Load_File_Status2 Then Exit Sub
        Get_Data()
    End Sub

    Private Sub cboBAR_Ft_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cboBAR_Ft.SelectedIndexChanged
        If SYS_Load_File_Status2 Then Exit Sub
        Get_Data()
    End Sub

    Private Sub txtBAR_Axb_TextChanged(sender As Object, e As EventArgs) Handles txtBAR_Axb.TextChanged
        Try
            If SYS_Load_File_Status2 Then Exit Sub

            ' Spacing must parse as a positive number before Get_Data runs. The same check is
            ' repeated for each spacing box below.
            If CDbl(txtBAR_Axb.Text) > 0 Then Get_Data()
        Catch ex As Exception
        End Try
    End Sub

    Private Sub txtBAR_Ayb_TextChanged(sender As Object, e As EventArgs) Handles txtBAR_Ayb.TextChanged
        Try
            If SYS_Load_File_Status2 Then Exit Sub

            If CDbl(txtBAR_Ayb.Text) > 0 Then Get_Data()
        Catch ex As Exception
        End Try
    End Sub

    Private Sub txtBAR_Axt_TextChanged(sender As Object, e As EventArgs) Handles txtBAR_Axt.TextChanged
        Try
            If SYS_Load_File_Status2 Then Exit Sub

            If CDbl(txtBAR_Axt.Text) > 0 Then Get_Data()
        Catch ex As Exception
        End Try
    End Sub

    Private Sub txtBAR_Ayt_TextChanged(sender As Object, e As EventArgs) Handles txtBAR_Ayt.TextChanged
        Try
            If SYS_Load_File_Status2 Then Exit Sub

            If CDbl(txtBAR_Ayt.Text) > 0 Then Get_Data()
        Catch ex As Exception
        End Try
    End Sub

    Private Sub txtBAR_Am_TextChanged(sender As Object, e As EventArgs) Handles txtBAR_Am.TextChanged
        Try
            If SYS_Load_File_Status2 Then Exit Sub

            If CDbl(txtBAR_Am.Text) > 0 Then Get_Data()
        Catch ex As Exception
        End Try
    End Sub

    Private Sub txtBAR_At_TextChanged(sender As Object, e As EventArgs) Handles txtBAR_At.TextChanged
        Try
            If SYS_Load_File_Status2 Then Exit Sub

            If CDbl(txtBAR_At.Text) > 0 Then Get_Data()
        Catch ex As Exception
        End Try
    End Sub


    Private Sub txtGEI_Label_TextChanged(sender As Object, e As EventArgs) Handles txtGEI_Label.TextChanged
        Try
            If SYS_Load_File_Status2 Then Exit Sub
            ' An empty label is ignored. Any non-empty text triggers recalculation.
            If txtGEI_Label.Text <> "" Then Get_Data()
        Catch ex As Exception
        End Try
    End Sub

    Private Sub txtGEI_EL_TextChanged(sender As Object, e As EventArgs) Handles txtGEI_EL.TextChanged
        Try
            If SYS_Load_File_Status2 Then Exit Sub

            ' Elevation can be any value, so only the load flag is checked.
            Get_Data()
        Catch ex As Exception
        End Try
    End Sub

    Private Sub radGEI_isXSection_CheckedChanged(sender As Object, e As EventArgs) Handles radGEI_isXSection.CheckedChanged
        Try
            If SYS_Load_File_Status2 Then Exit Sub
            Get_Data()
        Catch ex As Exception
        End Try
    End Sub

    Private Sub radGEI_isYSection_CheckedChanged(sender As Object, e As EventArgs) Handles radGEI_isYSection.CheckedChanged
        Try
            If SYS_Load_File_Status2 Then Exit Sub
            Get_Data()
        Catch ex As Exception
        End Try
    End Sub

    Private Sub radGEI_is_lap_at_bottom_CheckedChanged(sender As Object, e As EventArgs) Handles radGEI_is_lap_at_bottom.CheckedChanged
        Try
            ' The ht input is hidden when the lap is at the bottom and shown otherwise. Switching
            ' radios fires both handlers, so both test the bottom radio to reach the same result.
            If Me.radGEI_is_lap_at_bottom.Checked = True Then
                txtGEI_ht.Visible = False
            Else
                txtGEI_ht.Visible = True
            End If

            ' Visibility is updated before the load-flag check, so it stays in sync during loads.
            If SYS_Load_File_Status2 Then Exit Sub
            Get_Data()
        Catch ex As Exception
        End Try
    End Sub

    Private Sub radGEI_is_lap_at_mid_CheckedChanged(sender As Object, e As EventArgs) Handles radGEI_is_lap_at_mid.CheckedChanged
        Try
            ' Same bottom-radio test as the other lap handler, so it does not matter which of the
            ' two events fires last.
            If Me.radGEI_is_lap_at_bottom.Checked = True Then
                txtGEI_ht.Visible = False
            Else
                txtGEI_ht.Visible = True
            End If


            If SYS_Load_File_Status2 Then Exit Sub
            Get_Data()
        Catch ex As Exception
        End Try
    End Sub

    Private Sub txtGEI_Lap_Lenght_TextChanged(sender As Object, e As EventArgs) Handles txtGEI_Lap_Lenght.TextChanged
        Try
            If SYS_Load_File_Status2 Then Exit Sub
            ' Lap length must be a positive number before recalculating.
            If CDbl(txtGEI_Lap_Lenght.Text) > 0 Then Get_Data()
        Catch ex As Exception
        End Try
    End Sub

    Private Sub txtGEI_ht_TextChanged(sender As Object, e As EventArgs) Handles txtGEI_ht.TextChanged
        Try
            If SYS_Load_File_Status2 Then Exit Sub
            ' Only a positive ht value triggers recalculation, even while the field is hidden.
            If CDbl(txtGEI_ht.Text) > 0 Then Get_Data()
        Catch ex As Exception
        End Try
    End Sub


    Private Sub radGEI_Phuong_Chinh_X_CheckedChanged(sender As Object, e As EventArgs) Handles radGEI_Phuong_Chinh_X.CheckedChanged
        Try
            If SYS_Load_File_Status2 Then Exit Sub
            Get_Data()
        Catch ex As Exception
        End Try
    End Sub

    Private Sub radGEI_Phuong_Chinh_Y_CheckedChanged(sender As Object, e As EventArgs) Handles radGEI_Phuong_Chinh_Y.CheckedChanged
        Try
            If SYS_Load_File_Status2 Then Exit Sub
            Get_Data()
        Catch ex As Exception
        End Try
    End Sub

    Private Sub txtBar_Chieu_Dai_Be_Moc_Thep_Lop_Duoi_TextChanged(sender As Object, e As EventArgs) Handles txtBar_Chieu_Dai_Be_Moc_Thep_Lop_Duoi.TextChanged
        Try
            If SYS_Load_File_Status2 Then Exit Sub
            ' The bottom-layer hook length follows the same positive-number rule as the other
            ' numeric inputs.
            If CDbl(txtBar_Chieu_Dai_Be_Moc_Thep_Lop_Duoi.Text) > 0 Then Get_Data()
        Catch ex As Exception
        End Try
    End Sub
    Private Sub chkBAR_isHaveBasementsFloor_CheckedChanged(sender As Object, e As EventArgs) Handles chkBAR_isHaveBasementsFloor.CheckedChanged
        grpBAR_Basement_Floor.Visible = chkBAR_isHaveBasementsFloor.Checked
        ' Outside a load, the basement option drives the typical-bars checkbox, which fires that
        ' handler's own Get_Data.
        If SYS_Load_File_Status2 = False Then chkBAR_isHaveTypical.Checked = chkBAR_isHaveBasementsFloor.Checked
        ' Checking Top off below runs the Top handler, which copies Top's state onto Mid, so Mid
        ' is set after the Top block.

        If chkBAR_isHaveBasementsFloor.Checked = True Then
            ' Top bars are forced off and locked while the basement option is on. They are
            ' unlocked again when it is cleared, but not re-checked.
            chkBAR_isHaveTop.Checked = False
            chkBAR_isHaveTop.Enabled = False
        Else
            chkBAR_isHaveTop.Enabled = True
        End If
        If SYS_Load_File_Status2 = False Then chkBAR_isHaveMid.Checked = chkBAR_isHaveBasementsFloor.Checked

        ' A single basement toggle can therefore trigger Get_Data several times, through the
        ' cascaded checkbox handlers and then here.
        If SYS_Load_File_Status2 = False Then Get_Data()
    End Sub
    '+++++++++++++
    Private Sub Panel1_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
        ' Releasing the mouse ends the drag. MouseMove then stops moving the form.
        drag = False
    End Sub

    Private Sub Panel1_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
        Dim maxX As Integer
        Dim maxY As Integer
        maxX = SystemInformation.VirtualScreen.Width
        maxY = SystemInformation.VirtualScreen.Height

        If drag = True Then
            ' Cursor offset since MouseDown, added to the form's position at MouseDown. Example:
            ' dragCursor (500,300), cursor (450,320) and dragForm (100,100) give pos (50,120).
            Dim dif As Point = Point.Subtract(Cursor.Position, New Size(dragCursor))
            Dim pos As Point = Point.Add(dragForm, New Size(dif))

            ' Clamps the form inside a 0-to-VirtualScreen width and height box, so no edge leaves
            ' those bounds.
            If pos.X < 0 Then pos.X = 0
            If pos.Y < 0 Then pos.Y = 0
            If pos.X + Me.Width > maxX Then pos.X = maxX - Me.Width
            If pos.Y + Me.Height > maxY Then pos.Y = maxY - Me.Height
            Me.Location = pos
        End If
    End Sub
    Private Sub Panel1_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
        ' Records the cursor and the form position at press time. MouseMove measures all later
        ' movement from these.
        drag = True
        dragCursor = Cursor.Position
        dragForm = Me.Location
    End Sub
    '+++++++++++++


    Private Sub btnThuNho_Click(sender As System.Object, e As System.EventArgs)
        Me.WindowState = FormWindowState.Minimized
    End Sub
    Private Sub btnDong_Click(sender As System.Object, e As System.EventArgs)
        Me.Close()
    End Sub

    Private Sub btnSetting_Click(sender As Object, e As EventArgs) Handles btnSetting.Click

        ' Fills the section-type list each time before showing the dialog. Clearing first keeps
        ' repeated opens from adding duplicate entries. SelectedIndex 1 on the row and column
        ' combos needs at least two items already in each.
        Dim FRM As frmQuick_PFD = frmQuick_Setting1
        With FRM
            .cboPILE_Section_Type.Items.Clear()
            .cboPILE_Section_Type.Items.Add("Cọc vuông")
            .cboPILE_Section_Type.Items.Add("Cọc tròn")
            .cboPILE_Section_Type.SelectedIndex = 0
            .cboPile_Rows.SelectedIndex = 1
            .cboPile_Cols.SelectedIndex = 1


            ' ShowDialog is modal, so this handler returns only after the settings dialog closes.
            .ShowDialog()
        End With

    End Sub


    Private Sub Button8_Click(sender As Object, e As EventArgs) Handles Button8.Click
        Project_Open2()
    End Sub

    Private Sub Button9_Click(sender As Object, e As EventArgs) Handles Button9.Click
        Project_Save_As()
    End Sub

End Class

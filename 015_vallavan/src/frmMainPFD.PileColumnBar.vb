' Event handlers for the main pile-cap form, covering beam, pile, column, reinforcement and
' section inputs. Most handlers follow one pattern: when SYS_Load_File_Status2 is clear and the
' new value passes a check, they call Get_Data, so each edit re-runs it; while the flag is set
' they skip Get_Data and at most adjust labels or visibility. The pick buttons hide the form and
' read points through Get_Point2. After every pick they check SYS_GET_OUT2, and when it is set
' they show the form again without writing anything; otherwise they write rounded distances into
' the geometry boxes. The export button draws at a picked point through HelpPFD.Draw_Main, adds a
' steel table when the result holds any bars, and then closes the form.
Imports Autodesk.AutoCAD.Geometry
Imports vallavan.Mat_Bang_Dam
Partial Public Class frmMainPFD
    Inherits Form


    ''' <summary>
    ''' Runs Get_Data on each height edit outside loading. Text equal to 0 exits early. Text that is
    ''' not a number makes the comparison throw, and the empty Catch drops the error, so Get_Data
    ''' waits for a usable value.
    ''' </summary>
    Private Sub txtGEO_Beam_HR_TextChanged(sender As Object, e As EventArgs) Handles txtGEO_Beam_HR.TextChanged
        Try
            If SYS_Load_File_Status2 Then Return
            If txtGEO_Beam_HR.Text = 0 Then Exit Sub
            Get_Data()
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Picks the cap's left edge, then the beam's left and right edges, and writes the width and
    ''' offset into both the Up and Down boxes. The Down button writes only the Down boxes, so press
    ''' Up first and Down afterwards to give the lower beam different values.
    ''' </summary>
    Private Sub butGEO_Select_Beam_Up_Click(sender As Object, e As EventArgs) Handles butGEO_Select_Beam_Up.Click
        Dim P1, P2, P3 As Point3d
        Dim LX As Decimal
        Dim OFFSET_X As Decimal

        ' The form is hidden so the drawing can be clicked; every return path shows it again.
        Me.Hide()
        ' Cleared before the picks. After each pick, a set flag ends the command with the form
        ' shown and no box changed.
        SYS_GET_OUT2 = False
        P1 = Get_Point2("\nClick cạnh trái của đài cọc: ")
        If SYS_GET_OUT2 Then
            Me.Show()
            Exit Sub
        End If

        P2 = Get_Point2("\nClick cạnh trái của giằng: ")
        If SYS_GET_OUT2 Then
            Me.Show()
            Exit Sub
        End If

        P3 = Get_Point2("\nClick cạnh phải của giằng: ")
        If SYS_GET_OUT2 Then
            Me.Show()
            Exit Sub
        End If
        Try


        ' Width is the horizontal distance between the two beam edges, so they can be clicked in
        ' either order. Math.Round on a Double rounds halves to even, so 400.5 becomes 400.
        LX = Math.Round(System.Math.Abs(P2.X - P3.X))
        ' The offset is the beam centre measured from the cap centre. With Lx = 2000, cap left
        ' edge at X = 100 and beam edges at 800 and 1200: centre 1000 - 100 = 900, and 900 - 1000
        ' = -100, so negative means left of centre. When txtGEO_Lx holds no number, the Catch
        ' leaves the beam boxes as they were and the form is shown again.
        OFFSET_X = -CDec(CDbl(txtGEO_Lx.Text)) / 2 + Math.Round((P3.X + P2.X) / 2 - P1.X)

        txtGEO_Beam_BU.Text = LX
        txtGEO_Beam_XU.Text = OFFSET_X

        txtGEO_Beam_BD.Text = LX
        txtGEO_Beam_XD.Text = OFFSET_X


        Catch ex As Exception
        End Try
        Me.Show()
    End Sub

    ''' <summary>
    ''' Uses the same picks and formulas as the Up button, but only the Down boxes change.
    ''' </summary>
    Private Sub butGEO_Select_Beam_Down_Click(sender As Object, e As EventArgs) Handles butGEO_Select_Beam_Down.Click
        Dim P1, P2, P3 As Point3d
        Dim LX As Decimal
        Dim OFFSET_X As Decimal

        Me.Hide()
        SYS_GET_OUT2 = False
        P1 = Get_Point2("\nClick cạnh trái của đài cọc: ")
        If SYS_GET_OUT2 Then
            Me.Show()
            Exit Sub
        End If

        P2 = Get_Point2("\nClick cạnh trái của giằng: ")
        If SYS_GET_OUT2 Then
            Me.Show()
            Exit Sub
        End If

        P3 = Get_Point2("\nClick cạnh phải của giằng: ")
        If SYS_GET_OUT2 Then
            Me.Show()
            Exit Sub
        End If
        Try


        LX = Math.Round(Math.Abs(P2.X - P3.X))
        OFFSET_X = -CDec(CDbl(txtGEO_Lx.Text)) / 2 + Math.Round((P3.X + P2.X) / 2 - P1.X)


        txtGEO_Beam_BD.Text = LX
        txtGEO_Beam_XD.Text = OFFSET_X


        Catch ex As Exception
        End Try
        Me.Show()
    End Sub

    ''' <summary>
    ''' Vertical counterpart of the Up button: it picks the cap's bottom edge, then the beam's
    ''' bottom and top edges, and writes the result to both the Left and Right boxes.
    ''' </summary>
    Private Sub butGEO_Select_Beam_Left_Click(sender As Object, e As EventArgs) Handles butGEO_Select_Beam_Left.Click
        Dim P1, P2, P3 As Point3d
        Dim LY As Decimal
        Dim OFFSET_Y As Decimal

        Me.Hide()
        SYS_GET_OUT2 = False
        P1 = Get_Point2("\nClick cạnh dưới của đài cọc: ")
        If SYS_GET_OUT2 Then
            Me.Show()
            Exit Sub
        End If

        P2 = Get_Point2("\nClick cạnh dưới của giằng: ")
        If SYS_GET_OUT2 Then
            Me.Show()
            Exit Sub
        End If

        P3 = Get_Point2("\nClick cạnh trên của giằng: ")
        If SYS_GET_OUT2 Then
            Me.Show()
            Exit Sub
        End If
        Try

        LY = Math.Round(Math.Abs(P2.Y - P3.Y))
        ' For example, Ly = 1600, cap bottom at Y = 0 and beam edges at 700 and 1100 give a centre
        ' of 900, and -800 + 900 = 100, so the beam centre sits 100 above the cap centre. If
        ' txtGEO_Ly is not a number, all four boxes are left unchanged.
        OFFSET_Y = -CDec(CDbl(txtGEO_Ly.Text)) / 2 + Math.Round((P3.Y + P2.Y) / 2 - P1.Y)


        txtGEO_Beam_BL.Text = LY
        txtGEO_Beam_YL.Text = OFFSET_Y

        txtGEO_Beam_BR.Text = LY
        txtGEO_Beam_YR.Text = OFFSET_Y


        Catch ex As Exception
        End Try
        Me.Show()
    End Sub

    ''' <summary>
    ''' Writes only the Right boxes, so it can override the values the Left button copied there.
    ''' </summary>
    Private Sub butGEO_Select_Beam_Right_Click(sender As Object, e As EventArgs) Handles butGEO_Select_Beam_Right.Click
        Dim P1, P2, P3 As Point3d
        Dim LY As Decimal
        Dim OFFSET_Y As Decimal

        Me.Hide()
        SYS_GET_OUT2 = False
        P1 = Get_Point2("\nClick cạnh dưới của đài cọc: ")
        If SYS_GET_OUT2 Then
            Me.Show()
            Exit Sub
        End If

        P2 = Get_Point2("\nClick cạnh dưới của giằng: ")
        If SYS_GET_OUT2 Then
            Me.Show()
            Exit Sub
        End If

        P3 = Get_Point2("\nClick cạnh trên của giằng: ")
        If SYS_GET_OUT2 Then
            Me.Show()
            Exit Sub
        End If
        Try

        LY = Math.Round(Math.Abs(P2.Y - P3.Y))
        OFFSET_Y = -CDec(CDbl(txtGEO_Ly.Text)) / 2 + Math.Round((P3.Y + P2.Y) / 2 - P1.Y)


        txtGEO_Beam_BR.Text = LY
        txtGEO_Beam_YR.Text = OFFSET_Y


        Catch ex As Exception
        End Try
        Me.Show()
    End Sub

    Private Sub cboPILE_Section_Type_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cboPILE_Section_Type.SelectedIndexChanged
        ' The label switches between size and diameter before the loading check, so it follows the
        ' combo even while a file or row is being loaded.
        If cboPILE_Section_Type.SelectedItem = "Cọc vuông" Then
            Label20.Text = "- Kích thước (mm):"
        Else
            Label20.Text = "- Đường kính (mm):"
        End If
        Try
            If SYS_Load_File_Status2 Then Return
            Get_Data()
        Catch ex As Exception

        End Try
    End Sub
    Private Sub txtPILE_Section_Size_TextChanged(sender As Object, e As EventArgs) Handles txtPILE_Section_Size.TextChanged

        Try
            If SYS_Load_File_Status2 Then Return
            ' Zero, negative or non-numeric sizes skip Get_Data. CDbl throws on text such as a
            ' lone minus sign typed mid-entry, and the empty Catch drops the error.
            If CDbl(txtPILE_Section_Size.Text) > 0 Then Get_Data()
        Catch ex As Exception

        End Try
    End Sub

    Private Sub dataPILE_Pile_CellContentClick(sender As Object, e As DataGridViewCellEventArgs) Handles dataPILE_Pile.CellContentClick
    End Sub

    ''' <summary>
    ''' Fires after a cell edit is committed, so Get_Data reads the grid with the new value.
    ''' </summary>
    Private Sub dataPILE_Pile_CellEndEdit(sender As Object, e As DataGridViewCellEventArgs) Handles dataPILE_Pile.CellEndEdit
        Try
            If SYS_Load_File_Status2 Then Return
            Get_Data()
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Unlike the other handlers, this one ignores the loading flag and has no Catch, so any
    ''' exception from Get_Data is not handled here.
    ''' </summary>
    Private Sub butPile_Clear_Click(sender As Object, e As EventArgs) Handles butPile_Clear.Click
        dataPILE_Pile.Rows.Clear()
        Get_Data()
    End Sub


    ''' <summary>
    ''' Only shows or hides the second bar group; Get_Data is not called here.
    ''' </summary>
    Private Sub chkCOL_isNotSingle_CheckedChanged(sender As Object, e As EventArgs) Handles chkCOL_isNotSingle.CheckedChanged
        grpCOL_Fi2.Visible = chkCOL_isNotSingle.Checked
    End Sub


    ''' <summary>
    ''' Same guard as the pile size: only a positive number triggers Get_Data.
    ''' </summary>
    Private Sub txtCOL_Cx_TextChanged(sender As Object, e As EventArgs) Handles txtCOL_Cx.TextChanged

        Try
            If SYS_Load_File_Status2 Then Return
            If CDbl(txtCOL_Cx.Text) > 0 Then Get_Data()
        Catch ex As Exception

        End Try

    End Sub

    Private Sub txtCOL_Cy_TextChanged(sender As Object, e As EventArgs) Handles txtCOL_Cy.TextChanged
        Try
            If SYS_Load_File_Status2 Then Return
            If CDbl(txtCOL_Cy.Text) > 0 Then Get_Data()
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' There is no positive check here, so zero and negative positions reach Get_Data; any
    ''' exception it raises is swallowed.
    ''' </summary>
    Private Sub txtCOL_X_TextChanged(sender As Object, e As EventArgs) Handles txtCOL_X.TextChanged

        Try
            If SYS_Load_File_Status2 Then Return

            Get_Data()
        Catch ex As Exception

        End Try
    End Sub

    Private Sub txtCOL_Y_TextChanged(sender As Object, e As EventArgs) Handles txtCOL_Y.TextChanged

        Try
            If SYS_Load_File_Status2 Then Return

            Get_Data()
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Loads the selected column row into the inputs. The flag is set first so that the TextChanged
    ''' handlers fired by these assignments return early. Once it is cleared, GRAPHIC_Draw_Model
    ''' runs a single time rather than Get_Data running once per field.
    ''' </summary>
    Private Sub lstCOL_col_SelectedIndexChanged(sender As Object, e As EventArgs) Handles lstCOL_col.SelectedIndexChanged
        Dim ind As Integer

        ind = lstCOL_col.SelectedIndex
        ' SelectedIndex is -1 when nothing is selected, and Rows(-1) would fail.
        If ind < 0 Then Exit Sub

        SYS_Load_File_Status2 = True

        Dim r As DataRow

        ' Rows are read by list position, so the items in lstCOL_col must stay in the same order
        ' as the rows of Data_Column_Table.
        r = Data_Column_Table.Rows(ind)

        txtCOL_Cx.Text = r.Item("cx")
        txtCOL_Cy.Text = r.Item("cy")
        txtCOL_X.Text = r.Item("x")
        txtCOL_Y.Text = r.Item("y")

        Form_Select_Combo_by_Item(cboCOL_NCx, r.Item("ncx"))
        Form_Select_Combo_by_Item(cboCOL_NCy, r.Item("ncy"))

        ' The row stores whether the column is single and the box shows the opposite. Setting the
        ' box also runs its handler, which toggles the second bar group.
        chkCOL_isNotSingle.Checked = Not r.Item("is_single")

        Form_Select_Combo_by_Item(cboCOL_Fi1, r.Item("f1"))
        Form_Select_Combo_by_Item(cboCOL_Fi2, r.Item("f2"))
        Form_Select_Combo_by_Item(cboCOL_Fi3, r.Item("f3"))


        txtCOL_A3.Text = r.Item("a3")

        SYS_Load_File_Status2 = False


        GRAPHIC_Draw_Model()
    End Sub

    ''' <summary>
    ''' Outside loading, Mid copies Top's new state before Get_Data runs. During loading, each box
    ''' keeps its loaded value and Get_Data is not called.
    ''' </summary>
    Private Sub chkBAR_isHaveTop_CheckedChanged(sender As Object, e As EventArgs) Handles chkBAR_isHaveTop.CheckedChanged
        grpBAR_Top.Visible = chkBAR_isHaveTop.Checked
        If Not SYS_Load_File_Status2 Then chkBAR_isHaveMid.Checked = chkBAR_isHaveTop.Checked
        If Not SYS_Load_File_Status2 Then Get_Data()
    End Sub

    Private Sub chkBAR_isHaveMid_CheckedChanged(sender As Object, e As EventArgs) Handles chkBAR_isHaveMid.CheckedChanged
        grpBAR_Mid.Visible = chkBAR_isHaveMid.Checked
        If Not SYS_Load_File_Status2 Then Get_Data()
    End Sub


    Private Sub chkBAR_isHaveTypical_CheckedChanged(sender As Object, e As EventArgs) Handles chkBAR_isHaveTypical.CheckedChanged
        grpBAR_Typical.Visible = chkBAR_isHaveTypical.Checked
        If Not SYS_Load_File_Status2 Then Get_Data()
    End Sub


    ''' <summary>
    ''' The combo handlers have no Catch, so an exception from Get_Data is not swallowed here as it
    ''' is in the text handlers.
    ''' </summary>
    Private Sub cboBAR_Fxb_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cboBAR_Fxb.SelectedIndexChanged
        If SYS_Load_File_Status2 Then Return
        Get_Data()
    End Sub

    Private Sub cboBAR_Fyb_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cboBAR_Fyb.SelectedIndexChanged
        If SYS_Load_File_Status2 Then Return
        Get_Data()
    End Sub

    Private Sub cboBAR_Fxt_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cboBAR_Fxt.SelectedIndexChanged
        If SYS_Load_File_Status2 Then Return
        Get_Data()
    End Sub

    Private Sub cboBAR_Fyt_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cboBAR_Fyt.SelectedIndexChanged
        If SYS_Load_File_Status2 Then Return
        Get_Data()
    End Sub

    Private Sub cboBAR_Fm_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cboBAR_Fm.SelectedIndexChanged
        If SYS_Load_File_Status2 Then Return
        Get_Data()
    End Sub

    Private Sub cboBAR_Ft_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cboBAR_Ft.SelectedIndexChanged
        If SYS_Load_File_Status2 Then Return
        Get_Data()
    End Sub

    ''' <summary>
    ''' Only a positive number triggers Get_Data; zero, negative or unparsable text is ignored.
    ''' </summary>
    Private Sub txtBAR_Axb_TextChanged(sender As Object, e As EventArgs) Handles txtBAR_Axb.TextChanged
        Try
            If SYS_Load_File_Status2 Then Return
            If CDbl(txtBAR_Axb.Text) > 0 Then Get_Data()
        Catch ex As Exception

        End Try
    End Sub

    Private Sub txtBAR_Ayb_TextChanged(sender As Object, e As EventArgs) Handles txtBAR_Ayb.TextChanged
        Try
            If SYS_Load_File_Status2 Then Return
            If CDbl(txtBAR_Ayb.Text) > 0 Then Get_Data()
        Catch ex As Exception

        End Try
    End Sub

    Private Sub txtBAR_Axt_TextChanged(sender As Object, e As EventArgs) Handles txtBAR_Axt.TextChanged
        Try
            If SYS_Load_File_Status2 Then Return
            If CDbl(txtBAR_Axt.Text) > 0 Then Get_Data()
        Catch ex As Exception

        End Try
    End Sub

    Private Sub txtBAR_Ayt_TextChanged(sender As Object, e As EventArgs) Handles txtBAR_Ayt.TextChanged
        Try
            If SYS_Load_File_Status2 Then Return
            If CDbl(txtBAR_Ayt.Text) > 0 Then Get_Data()
        Catch ex As Exception

        End Try
    End Sub

    Private Sub txtBAR_Am_TextChanged(sender As Object, e As EventArgs) Handles txtBAR_Am.TextChanged
        Try
            If SYS_Load_File_Status2 Then Return
            If CDbl(txtBAR_Am.Text) > 0 Then Get_Data()
        Catch ex As Exception

        End Try
    End Sub

    Private Sub txtBAR_At_TextChanged(sender As Object, e As EventArgs) Handles txtBAR_At.TextChanged
        Try
            If SYS_Load_File_Status2 Then Return
            If CDbl(txtBAR_At.Text) > 0 Then Get_Data()
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' An empty label skips Get_Data; any other text, with or without digits, is passed on.
    ''' </summary>
    Private Sub txtGEI_Label_TextChanged(sender As Object, e As EventArgs) Handles txtGEI_Label.TextChanged
        Try
            If SYS_Load_File_Status2 Then Return
            If txtGEI_Label.Text = "" Then Exit Sub
            Get_Data()
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' The elevation has no sign or number check here, so zero and negative values reach Get_Data.
    ''' </summary>
    Private Sub txtGEI_EL_TextChanged(sender As Object, e As EventArgs) Handles txtGEI_EL.TextChanged
        Try
            If SYS_Load_File_Status2 Then Return

            Get_Data()
        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' CheckedChanged fires when this button is unchecked as well as when it is checked, so a
    ''' single switch between the X and Y options can call Get_Data from both handlers.
    ''' </summary>
    Private Sub radGEI_isXSection_CheckedChanged(sender As Object, e As EventArgs) Handles radGEI_isXSection.CheckedChanged
        Try
            If SYS_Load_File_Status2 Then Return
            Get_Data()
        Catch ex As Exception

        End Try
    End Sub

    Private Sub radGEI_isYSection_CheckedChanged(sender As Object, e As EventArgs) Handles radGEI_isYSection.CheckedChanged
        Try
            If SYS_Load_File_Status2 Then Return
            Get_Data()
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Both lap handlers test the bottom option, so whichever one fires, txtGEI_ht is hidden
    ''' exactly when the lap is at the bottom. Visibility is set before the loading check, so it is
    ''' also correct after a load.
    ''' </summary>
    Private Sub radGEI_is_lap_at_bottom_CheckedChanged(sender As Object, e As EventArgs) Handles radGEI_is_lap_at_bottom.CheckedChanged
        Try
            If radGEI_is_lap_at_bottom.Checked Then
                txtGEI_ht.Visible = False
            Else
                txtGEI_ht.Visible = True
            End If
            If SYS_Load_File_Status2 Then Return
            Get_Data()
        Catch ex As Exception

        End Try

    End Sub

    Private Sub radGEI_is_lap_at_mid_CheckedChanged(sender As Object, e As EventArgs) Handles radGEI_is_lap_at_mid.CheckedChanged
        Try
            If radGEI_is_lap_at_bottom.Checked Then
                txtGEI_ht.Visible = False
            Else
                txtGEI_ht.Visible = True
            End If
            If SYS_Load_File_Status2 Then Return
            Get_Data()
        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Only a positive lap length triggers Get_Data.
    ''' </summary>
    Private Sub txtGEI_Lap_Lenght_TextChanged(sender As Object, e As EventArgs) Handles txtGEI_Lap_Lenght.TextChanged
        Try
            If SYS_Load_File_Status2 Then Return
            If CDbl(txtGEI_Lap_Lenght.Text) > 0 Then Get_Data()
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Only a positive height triggers Get_Data; while the box is hidden, it keeps its last text.
    ''' </summary>
    Private Sub txtGEI_ht_TextChanged(sender As Object, e As EventArgs) Handles txtGEI_ht.TextChanged
        Try
            If SYS_Load_File_Status2 Then Return
            If CDbl(txtGEI_ht.Text) > 0 Then Get_Data()
        Catch ex As Exception

        End Try
    End Sub
    Private Sub radGEI_Phuong_Chinh_X_CheckedChanged(sender As Object, e As EventArgs) Handles radGEI_Phuong_Chinh_X.CheckedChanged
        Try
            If SYS_Load_File_Status2 Then Return
            Get_Data()
        Catch ex As Exception

        End Try
    End Sub
    Private Sub radGEI_Phuong_Chinh_Y_CheckedChanged(sender As Object, e As EventArgs) Handles radGEI_Phuong_Chinh_Y.CheckedChanged
        Try
            If SYS_Load_File_Status2 Then Return

            Get_Data()
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' There is no number check here; every change outside loading calls Get_Data, and any
    ''' exception is dropped.
    ''' </summary>
    Private Sub txtBar_Chieu_Dai_Be_Moc_Thep_Lop_Duoi_TextChanged(sender As Object, e As EventArgs) Handles txtBar_Chieu_Dai_Be_Moc_Thep_Lop_Duoi.TextChanged
        Try
            If SYS_Load_File_Status2 Then Return
            Get_Data()
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Clearing Top fires its own handler when Top was checked. Outside loading, that handler sets
    ''' Mid to the new Top state, which is unchecked. Mid is therefore set after it, so Mid follows
    ''' this box.
    ''' </summary>
    Private Sub chkBAR_isHaveBasementsFloor_CheckedChanged(sender As Object, e As EventArgs) Handles chkBAR_isHaveBasementsFloor.CheckedChanged
        grpBAR_Basement_Floor.Visible = chkBAR_isHaveBasementsFloor.Checked
        If Not SYS_Load_File_Status2 Then chkBAR_isHaveTypical.Checked = chkBAR_isHaveBasementsFloor.Checked
        ' Top is cleared and locked while this box is checked, even during loading, so Top and
        ' this box are never both checked after the handler runs.
        If chkBAR_isHaveBasementsFloor.Checked Then
            chkBAR_isHaveTop.Checked = False
            chkBAR_isHaveTop.Enabled = False
        Else
            chkBAR_isHaveTop.Enabled = True
        End If
        If Not SYS_Load_File_Status2 Then chkBAR_isHaveMid.Checked = chkBAR_isHaveBasementsFloor.Checked
        If Not SYS_Load_File_Status2 Then Get_Data()
    End Sub

    Private Sub Panel1_MouseUp(sender As Object, e As MouseEventArgs)
        drag = False
    End Sub
    ''' <summary>
    ''' Moves the form by how far the cursor has travelled since MouseDown. With the cursor pressed
    ''' at (500, 300) over a form at (100, 100) and now at (520, 310), the form goes to (120, 110).
    ''' Each edge is then clamped so the form stays within the virtual screen's width and height,
    ''' measured from 0.
    ''' </summary>
    Private Sub Panel1_MouseMove(sender As Object, e As MouseEventArgs)
        Dim screenWidth As Integer = SystemInformation.VirtualScreen.Width
        Dim screenHeight As Integer = SystemInformation.VirtualScreen.Height
        If drag Then
            Dim p As Point = Point.Subtract(Cursor.Position, New Size(dragCursor))
            Dim newLocation As Point = Point.Add(dragForm, New Size(p))

            If newLocation.X < 0 Then
                newLocation.X = 0
            End If
            If newLocation.Y < 0 Then
                newLocation.Y = 0
            End If
            If newLocation.X + Me.Width > screenWidth Then
                newLocation.X = screenWidth - Me.Width
            End If
            If newLocation.Y + Me.Height > screenHeight Then
                newLocation.Y = screenHeight - Me.Height
            End If

            Me.Location = newLocation
        End If
    End Sub
    ''' <summary>
    ''' Records where the drag started; MouseMove measures from these saved points rather than from
    ''' the previous move.
    ''' </summary>
    Private Sub Panel1_MouseDown(sender As Object, e As MouseEventArgs)
        drag = True
        dragCursor = Cursor.Position
        dragForm = Me.Location
    End Sub
    Private Sub btnThuNho_Click(sender As Object, e As EventArgs)
        Me.WindowState = FormWindowState.Minimized
    End Sub
    Private Sub btnDong_Click(sender As Object, e As EventArgs)
        Me.Close()
    End Sub

    Private Sub Button8_Click(sender As Object, e As EventArgs) Handles Button8.Click
        Project_Open2()

    End Sub

    Private Sub Button9_Click(sender As Object, e As EventArgs) Handles Button9.Click
        Project_Save_As()
    End Sub
    ''' <summary>
    ''' Exporting needs at least one column in the list and a True result from
    ''' canhbao.Kiem_Tra_Ban_Quyen99. When that returns False, the Active_main form is shown modally
    ''' through AutoCAD and nothing is drawn.
    ''' </summary>
    Private Sub btn_XuatMatCat_Click(sender As Object, e As EventArgs) Handles btn_XuatMatCat.Click
        If lstCOL_col.Items.Count = 0 Then
            NorlazoLoi("Chưa có thông tin cột, Xem lại Tab 'Thông tin cột'")
            Exit Sub
        End If
        Dim canhbao As New Active_main
        If canhbao.Kiem_Tra_Ban_Quyen99() = False Then
            Autodesk.AutoCAD.ApplicationServices.Application.ShowModalDialog(canhbao)
            Exit Sub
        End If

        Dim Ketqua As Mat_Bang_Dam.CauKienInfor
        Dim C_File_Temp As String
        Dim X, Y As Decimal
        Dim P_Insert As Point3d

        Me.Hide()
        P_Insert = Get_Point2("\nChọn điểm chèn: ")

        If SYS_GET_OUT2 Then
            Me.Show()
            Exit Sub
        End If
        ' TuyenTinh is set from the checkbox before Draw_Main runs.
        TuyenTinh = cThepDaiShop.Checked
        X = P_Insert.X
        Y = P_Insert.Y

        ' Draw_Main gets the picked X and Y. The table is drawn only when it returns a result that
        ' holds at least one steel entry, after the form's label and count are copied onto that
        ' result.
        Ketqua = HelpPFD.Draw_Main(X, Y)
        If Ketqua IsNot Nothing Then
            If Ketqua.Steels.Any() Then
                Ketqua.TenCK = txtGEI_Label.Text
                Ketqua.SoluongCK = So_Luong_Dai.Text

                Mat_Bang_Dam.TongHopBlockSteels.DrawTable(Ketqua.ConvertToList())
            End If
        End If

        C_File_Temp = File_Save_Temp()

        ' The form closes after the export instead of being shown again.
        Me.Close()

    End Sub


    Private Sub Button7_Click(sender As Object, e As EventArgs)
        View_AutoCAD()
    End Sub

    ''' <summary>
    ''' Two picks give the X and Y spans of the box between them. For example, points (100, 200) and
    ''' (2100, 1400) write 2000 and 1200. Because absolute differences are used, the corners can be
    ''' picked in any order.
    ''' </summary>
    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        Dim P1, P2 As Point3d

        Me.Hide()
        SYS_GET_OUT2 = False

        P1 = Get_Point2("\nChọn điểm thứ nhất: ")
        If SYS_GET_OUT2 Then
            Me.Show()
            Exit Sub
        End If

        P2 = Get_Point2("\nChọn điểm thứ hai: ")
        If SYS_GET_OUT2 Then
            Me.Show()
            Exit Sub
        End If

        txtGEO_Lx1.Text = Math.Round(Math.Abs(P1.X - P2.X))
        txtGEO_Ly1.Text = Math.Round(Math.Abs(P1.Y - P2.Y))

        Me.Show()
        Exit Sub
    End Sub

    ''' <summary>
    ''' Four picks: the first two set Lx from their X distance and the last two set Ly from their Y
    ''' distance; the other coordinate of each pick is not used.
    ''' </summary>
    Private Sub Button2_Click(sender As Object, e As EventArgs) Handles Button2.Click
        Dim P1, P2, P3, P4 As Point3d

        Me.Hide()

        SYS_GET_OUT2 = False

        P1 = Get_Point2("\nChọn cạnh bên trái của đài cọc: ")
        If SYS_GET_OUT2 Then
            Me.Show()
            Exit Sub
        End If

        P2 = Get_Point2("\nChọn cạnh bên phải của đài cọc ")
        If SYS_GET_OUT2 Then
            Me.Show()
            Exit Sub
        End If

        P3 = Get_Point2("\nChọn cạnh phía dưới của đài cọc: ")
        If SYS_GET_OUT2 Then
            Me.Show()
            Exit Sub
        End If

        P4 = Get_Point2("\nChọn cạnh phía trên của đài cọc: ")
        If SYS_GET_OUT2 Then
            Me.Show()
            Exit Sub
        End If

        txtGEO_Lx.Text = Math.Round(Math.Abs(P1.X - P2.X))
        txtGEO_Ly.Text = Math.Round(Math.Abs(P3.Y - P4.Y))
        Me.Show()
        Exit Sub
    End Sub

End Class

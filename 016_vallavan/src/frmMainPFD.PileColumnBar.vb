' Event handlers for the pile cap form's beam, pile, column, reinforcement and section inputs.
' Most of them call Get_Data to recompute after a change, but only when the shared flag
' SYS_Load_File_Status2 is False. Code that fills controls in bulk sets that flag so the handlers
' stay quiet. Numeric boxes are compared with 0 by implicit conversion inside an empty Try/Catch,
' so non-numeric text throws and skips the recompute without any message. The beam pick buttons
' hide the form, read three AutoCAD points and write the beam width and offset into the text
' boxes, and those writes set off the same recompute handlers.
Imports vallavan.frmMainPFD
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.ApplicationServices.Core.Application
Imports Autodesk.AutoCAD.Colors
Imports Autodesk.AutoCAD.Geometry

Partial Public Class frmMainPFD
    Inherits Form

    ''' <summary>
    ''' Offset boxes (XU, XD, YL, YR) and height boxes (HU, HD, HL, HR) skip only an exact zero, so
    ''' negative values still recompute. The text is converted to a number to compare with 0. Partly
    ''' typed text such as "-" throws, and the empty Catch ignores it until the value parses.
    ''' </summary>
    Private Sub txtGEO_Beam_XU_TextChanged(sender As Object, e As EventArgs) Handles txtGEO_Beam_XU.TextChanged
        Try
            If SYS_Load_File_Status2 Then Exit Sub
            If txtGEO_Beam_XU.Text = 0 Then Exit Sub
            Get_Data()
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Visibility of the group is updated before Get_Data so the panel follows the checkbox. During
    ''' a load only the recompute is suppressed.
    ''' </summary>
    Private Sub chkGEO_Beam_Down_CheckedChanged(sender As Object, e As EventArgs) Handles chkGEO_Beam_Down.CheckedChanged
        Try
            If SYS_Load_File_Status2 Then Exit Sub
            grpGEO_Beam_Down.Visible = chkGEO_Beam_Down.Checked
            Get_Data()
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Width boxes (BD, BL, BR) use "&lt;= 0", so a beam width must be strictly positive before the
    ''' model is recomputed.
    ''' </summary>
    Private Sub txtGEO_Beam_BD_TextChanged(sender As Object, e As EventArgs) Handles txtGEO_Beam_BD.TextChanged
        Try
            If SYS_Load_File_Status2 Then Exit Sub
            If txtGEO_Beam_BD.Text <= 0 Then Exit Sub
            Get_Data()
        Catch ex As Exception
        End Try
    End Sub

    Private Sub txtGEO_Beam_XD_TextChanged(sender As Object, e As EventArgs) Handles txtGEO_Beam_XD.TextChanged
        Try
            If SYS_Load_File_Status2 Then Exit Sub
            If txtGEO_Beam_XD.Text = 0 Then Exit Sub
            Get_Data()
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' The left and right beam checkboxes also wait for Data_Pilecap_Table to exist before
    ''' recomputing, so toggling them early only shows or hides the group.
    ''' </summary>
    Private Sub chkGEO_Beam_Left_CheckedChanged(sender As Object, e As EventArgs) Handles chkGEO_Beam_Left.CheckedChanged
        Try
            If SYS_Load_File_Status2 Then Exit Sub
            grpGEO_Beam_Left.Visible = chkGEO_Beam_Left.Checked
            If Data_Pilecap_Table Is Nothing Then Exit Sub
            Get_Data()
        Catch ex As Exception
        End Try
    End Sub

    Private Sub txtGEO_Beam_BL_TextChanged(sender As Object, e As EventArgs) Handles txtGEO_Beam_BL.TextChanged
        Try
            If SYS_Load_File_Status2 Then Exit Sub
            If txtGEO_Beam_BL.Text <= 0 Then Exit Sub
            Get_Data()
        Catch ex As Exception
        End Try
    End Sub

    Private Sub txtGEO_Beam_YL_TextChanged(sender As Object, e As EventArgs) Handles txtGEO_Beam_YL.TextChanged
        Try
            If SYS_Load_File_Status2 Then Exit Sub
            If txtGEO_Beam_YL.Text = 0 Then Exit Sub
            Get_Data()
        Catch ex As Exception
        End Try
    End Sub

    Private Sub chkGEO_Beam_Right_CheckedChanged(sender As Object, e As EventArgs) Handles chkGEO_Beam_Right.CheckedChanged
        Try
            If SYS_Load_File_Status2 Then Exit Sub
            grpGEO_Beam_Right.Visible = chkGEO_Beam_Right.Checked
            If Data_Pilecap_Table Is Nothing Then Exit Sub
            Get_Data()
        Catch ex As Exception
        End Try
    End Sub

    Private Sub txtGEO_Beam_BR_TextChanged(sender As Object, e As EventArgs) Handles txtGEO_Beam_BR.TextChanged
        Try
            If SYS_Load_File_Status2 Then Exit Sub
            If txtGEO_Beam_BR.Text <= 0 Then Exit Sub
            Get_Data()
        Catch ex As Exception
        End Try
    End Sub

    Private Sub txtGEO_Beam_YR_TextChanged(sender As Object, e As EventArgs) Handles txtGEO_Beam_YR.TextChanged
        Try
            If SYS_Load_File_Status2 Then Exit Sub
            If txtGEO_Beam_YR.Text = 0 Then Exit Sub
            Get_Data()
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Height fields follow the same rule as the offset fields: zero is skipped and any other
    ''' parsed number recomputes.
    ''' </summary>
    Private Sub txtGEO_Beam_HU_TextChanged(sender As Object, e As EventArgs) Handles txtGEO_Beam_HU.TextChanged
        Try
            If SYS_Load_File_Status2 Then Exit Sub
            If txtGEO_Beam_HU.Text = 0 Then Exit Sub
            Get_Data()
        Catch ex As Exception
        End Try
    End Sub

    Private Sub txtGEO_Beam_HD_TextChanged(sender As Object, e As EventArgs) Handles txtGEO_Beam_HD.TextChanged
        Try
            If SYS_Load_File_Status2 Then Exit Sub
            If txtGEO_Beam_HD.Text = 0 Then Exit Sub
            Get_Data()
        Catch ex As Exception
        End Try
    End Sub

    Private Sub txtGEO_Beam_HL_TextChanged(sender As Object, e As EventArgs) Handles txtGEO_Beam_HL.TextChanged
        Try
            If SYS_Load_File_Status2 Then Exit Sub
            If txtGEO_Beam_HL.Text = 0 Then Exit Sub
            Get_Data()
        Catch ex As Exception
        End Try
    End Sub

    Private Sub txtGEO_Beam_HR_TextChanged(sender As Object, e As EventArgs) Handles txtGEO_Beam_HR.TextChanged
        Try
            If SYS_Load_File_Status2 Then Exit Sub
            If txtGEO_Beam_HR.Text = 0 Then Exit Sub
            Get_Data()
        Catch ex As Exception
        End Try
    End Sub

    '================= TINH TOAN TU DONG ==================
    Private Sub butGEO_Select_Beam_Up_Click(sender As Object, e As EventArgs) Handles butGEO_Select_Beam_Up.Click
        ' The form is hidden so the user can pick points in the drawing. Every exit, whether
        ' cancel, finish or a swallowed exception, reaches label 100, which shows the form again.
        Me.Hide()
        Try
        ' The cancel flag is reset before prompting and tested after each pick, so a cancel on any
        ' of the three prompts skips the rest and writes nothing.
        SYS_GET_OUT2 = False
        Dim p1 As Point3d = Get_Point2("" + vbLf + "Click cạnh trái của đài cọc: ")
        If SYS_GET_OUT2 = True Then GoTo 100
        Dim p2 As Point3d = Get_Point2("" + vbLf + "Click cạnh trái của giằng: ")
        If SYS_GET_OUT2 = True Then GoTo 100
        Dim p3 As Point3d = Get_Point2("" + vbLf + "Click cạnh phải của giằng: ")
        If SYS_GET_OUT2 = True Then GoTo 100
        'BU,XU
        Dim bbb As Decimal = Math.Round(Math.Abs(p2.X - p3.X))
        Dim lx As Decimal = CDbl(txtGEO_Lx.Text)
        ' The offset is the beam centre measured from the pile cap centre. The cap centre is taken
        ' as the picked left cap edge plus Lx/2. Example: cap edge X=1000, beam edges 1500 and
        ' 1800, Lx=2000: midpoint 1650 minus 1000 is 650, and -1000+650 gives -350. A non-numeric
        ' Lx throws and is caught.
        Dim xxx As Decimal = -lx / 2 + Math.Round((p3.X + p2.X) / 2 - p1.X)
        txtGEO_Beam_BU.Text = bbb
        txtGEO_Beam_XU.Text = xxx

        ' The upper pick also copies width and offset to the lower beam fields. Each Text
        ' assignment raises that box's TextChanged handler, so Get_Data can run several times for
        ' one pick.
        txtGEO_Beam_BD.Text = bbb
        txtGEO_Beam_XD.Text = xxx
        Catch ex As Exception
        End Try
100:
        Me.Show()
    End Sub

    ''' <summary>
    ''' Same calculation as the upper pick, but it writes only the lower beam fields.
    ''' </summary>
    Private Sub butGEO_Select_Beam_Down_Click(sender As Object, e As EventArgs) Handles butGEO_Select_Beam_Down.Click
        Me.Hide()
        Try
        SYS_GET_OUT2 = False
        Dim p1 As Point3d = Get_Point2("" + vbLf + "Click cạnh trái của đài cọc: ")
        If SYS_GET_OUT2 = True Then GoTo 100
        Dim p2 As Point3d = Get_Point2("" + vbLf + "Click cạnh trái của giằng: ")
        If SYS_GET_OUT2 = True Then GoTo 100
        Dim p3 As Point3d = Get_Point2("" + vbLf + "Click cạnh phải của giằng: ")
        If SYS_GET_OUT2 = True Then GoTo 100
        'BD,XD
        Dim bbb As Decimal = Math.Round(Math.Abs(p2.X - p3.X))
        Dim lx As Decimal = CDbl(txtGEO_Lx.Text)
        Dim xxx As Decimal = -lx / 2 + Math.Round((p3.X + p2.X) / 2 - p1.X)
        txtGEO_Beam_BD.Text = bbb
        txtGEO_Beam_XD.Text = xxx
        Catch ex As Exception
        End Try
100:
        Me.Show()
    End Sub

    ''' <summary>
    ''' Vertical version of the pick: it uses Y coordinates, the bottom cap edge and Ly, and fills
    ''' both the left and right beam fields.
    ''' </summary>
    Private Sub butGEO_Select_Beam_Left_Click(sender As Object, e As EventArgs) Handles butGEO_Select_Beam_Left.Click
        Me.Hide()
        Try
        SYS_GET_OUT2 = False
        Dim p1 As Point3d = Get_Point2("" + vbLf + "Click cạnh dưới của đài cọc: ")
        If SYS_GET_OUT2 = True Then GoTo 100
        Dim p2 As Point3d = Get_Point2("" + vbLf + "Click cạnh dưới của giằng: ")
        If SYS_GET_OUT2 = True Then GoTo 100
        Dim p3 As Point3d = Get_Point2("" + vbLf + "Click cạnh trên của giằng: ")
        If SYS_GET_OUT2 = True Then GoTo 100

        'BL,YL
        Dim bbb As Decimal = Math.Round(Math.Abs(p2.Y - p3.Y))
        Dim ly As Decimal = CDbl(txtGEO_Ly.Text)
        ' Example: cap bottom Y=0, beam edges Y=800 and Y=1100, Ly=2400: midpoint 950 gives
        ' -1200+950 = -250, and the width is 300.
        Dim yyy As Decimal = -ly / 2 + Math.Round((p3.Y + p2.Y) / 2 - p1.Y)

        txtGEO_Beam_BL.Text = bbb
        txtGEO_Beam_YL.Text = yyy

        txtGEO_Beam_BR.Text = bbb
        txtGEO_Beam_YR.Text = yyy
        Catch ex As Exception
        End Try
100:
        Me.Show()
    End Sub

    ''' <summary>
    ''' Writes only the right beam fields, using the same Y-based calculation as the left pick.
    ''' </summary>
    Private Sub butGEO_Select_Beam_Right_Click(sender As Object, e As EventArgs) Handles butGEO_Select_Beam_Right.Click
        Me.Hide()
        Try
        SYS_GET_OUT2 = False
        Dim p1 As Point3d = Get_Point2("" + vbLf + "Click cạnh dưới của đài cọc: ")
        If SYS_GET_OUT2 = True Then GoTo 100
        Dim p2 As Point3d = Get_Point2("" + vbLf + "Click cạnh dưới của giằng: ")
        If SYS_GET_OUT2 = True Then GoTo 100
        Dim p3 As Point3d = Get_Point2("" + vbLf + "Click cạnh trên của giằng: ")
        If SYS_GET_OUT2 = True Then GoTo 100
        'BR,YR
        Dim bbb As Decimal = Math.Round(Math.Abs(p2.Y - p3.Y))
        Dim ly As Decimal = CDbl(txtGEO_Ly.Text)
        Dim yyy As Decimal = -ly / 2 + Math.Round((p3.Y + p2.Y) / 2 - p1.Y)
        txtGEO_Beam_BR.Text = bbb
        txtGEO_Beam_YR.Text = yyy
        Catch ex As Exception
        End Try
100:
        Me.Show()
    End Sub

    Private Sub cboPILE_Section_Type_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cboPILE_Section_Type.SelectedIndexChanged
        ' The label is set before the load check so it matches the section type even while a file
        ' is loading. "Cọc vuông" (square pile) shows a size caption, and any other item shows a
        ' diameter caption.
        If cboPILE_Section_Type.SelectedItem = "Cọc vuông" Then
            Label20.Text = "- Kích thước (mm):"
        Else
            Label20.Text = "- Đường kính (mm):"
        End If
        Try
            If SYS_Load_File_Status2 Then Exit Sub
            Get_Data()
        Catch ex As Exception
        End Try
    End Sub

    Private Sub txtPILE_Section_Size_TextChanged(sender As Object, e As EventArgs) Handles txtPILE_Section_Size.TextChanged
        Try
            If SYS_Load_File_Status2 Then Exit Sub
            ' Pile size must parse to a positive number before recomputing.
            If txtPILE_Section_Size.Text <= 0 Then Exit Sub
            Get_Data()
        Catch ex As Exception
        End Try
    End Sub

    Private Sub dataPILE_Pile_CellContentClick(sender As Object, e As DataGridViewCellEventArgs) Handles dataPILE_Pile.CellContentClick
    End Sub

    ''' <summary>
    ''' Recomputes once a grid cell edit is committed, so half-typed values in the pile table are
    ''' not read.
    ''' </summary>
    Private Sub dataPILE_Pile_CellEndEdit(sender As Object, e As DataGridViewCellEventArgs) Handles dataPILE_Pile.CellEndEdit
        Try
            If SYS_Load_File_Status2 Then Exit Sub
            Get_Data()
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Clears all pile rows and recomputes with no load check or Try. An exception from Get_Data
    ''' here is not swallowed.
    ''' </summary>
    Private Sub butPile_Clear_Click(sender As Object, e As EventArgs) Handles butPile_Clear.Click
        dataPILE_Pile.Rows.Clear()
        Get_Data()
    End Sub

    Private Sub chkCOL_isNotSingle_CheckedChanged(sender As Object, e As EventArgs) Handles chkCOL_isNotSingle.CheckedChanged
        ' Only toggles the second bar group. It does not recompute, and it still runs while the
        ' flag is set, so loaded column rows update this visibility.
        grpCOL_Fi2.Visible = chkCOL_isNotSingle.Checked
    End Sub

    Private Sub txtCOL_Cx_TextChanged(sender As Object, e As EventArgs) Handles txtCOL_Cx.TextChanged
        Try
            If SYS_Load_File_Status2 Then Exit Sub
            ' Column dimensions Cx and Cy must be positive. Column positions X and Y below have no
            ' numeric check, so zero and negative positions recompute.
            If txtCOL_Cx.Text <= 0 Then Exit Sub
            Get_Data()
        Catch ex As Exception
        End Try
    End Sub

    Private Sub txtCOL_Cy_TextChanged(sender As Object, e As EventArgs) Handles txtCOL_Cy.TextChanged
        Try
            If SYS_Load_File_Status2 Then Exit Sub
            If txtCOL_Cy.Text <= 0 Then Exit Sub
            Get_Data()
        Catch ex As Exception
        End Try
    End Sub

    Private Sub txtCOL_X_TextChanged(sender As Object, e As EventArgs) Handles txtCOL_X.TextChanged
        Try
            If SYS_Load_File_Status2 Then Exit Sub
            Get_Data()
        Catch ex As Exception
        End Try
    End Sub

    Private Sub txtCOL_Y_TextChanged(sender As Object, e As EventArgs) Handles txtCOL_Y.TextChanged
        Try
            If SYS_Load_File_Status2 Then Exit Sub
            Get_Data()
        Catch ex As Exception
        End Try
    End Sub

    Private Sub lstCOL_col_SelectedIndexChanged(sender As Object, e As EventArgs) Handles lstCOL_col.SelectedIndexChanged
        ' Rows of Data_Column_Table are read by the list's selected index, so the list items and
        ' table rows must stay in the same order.
        Dim idx As Integer = lstCOL_col.SelectedIndex
        ' A negative index means nothing is selected, for example after the list is cleared.
        ' Nothing is loaded then.
        If idx < 0 Then Exit Sub
        ' Setting the flag keeps each control's change handler from calling Get_Data while the row
        ' is copied into the form piece by piece.
        SYS_Load_File_Status2 = True

        Dim row As DataRow = Data_Column_Table.Rows(idx)
        txtCOL_Cx.Text = row.Item("cx")
        txtCOL_Cy.Text = row.Item("cy")
        txtCOL_X.Text = row.Item("x")
        txtCOL_Y.Text = row.Item("y")
        Form_Select_Combo_by_Item(cboCOL_NCx, row.Item("ncx"))
        Form_Select_Combo_by_Item(cboCOL_NCy, row.Item("ncy"))
        ' The stored value marks a single column, while the checkbox is its inverse. Its handler,
        ' which has no load check, updates grpCOL_Fi2 visibility.
        chkCOL_isNotSingle.Checked = Not row.Item("is_single")


        Form_Select_Combo_by_Item(cboCOL_Fi1, row.Item("f1"))
        Form_Select_Combo_by_Item(cboCOL_Fi2, row.Item("f2"))
        Form_Select_Combo_by_Item(cboCOL_Fi3, row.Item("f3"))
        txtCOL_A3.Text = row.Item("a3")
        ' The flag is cleared before redrawing so later user edits recompute normally. This loader
        ' redraws with GRAPHIC_Draw_Model instead of calling Get_Data.
        SYS_Load_File_Status2 = False

        GRAPHIC_Draw_Model()
    End Sub

    Private Sub chkBAR_isHaveTop_CheckedChanged(sender As Object, e As EventArgs) Handles chkBAR_isHaveTop.CheckedChanged
        grpBAR_Top.Visible = chkBAR_isHaveTop.Checked
        ' When not loading, checking or unchecking the top bars also sets the middle bars. That
        ' raises the middle handler, which recomputes, and then this handler recomputes again.
        If SYS_Load_File_Status2 = False Then
            chkBAR_isHaveMid.Checked = chkBAR_isHaveTop.Checked
        End If
        ' During a load the mirroring above is skipped, so the saved middle-bar state is kept as
        ' loaded.
        If SYS_Load_File_Status2 = True Then Exit Sub
        Get_Data()
    End Sub

    ''' <summary>
    ''' Shows or hides the middle bar group, then recomputes unless a load is in progress.
    ''' </summary>
    Private Sub chkBAR_isHaveMid_CheckedChanged(sender As Object, e As EventArgs) Handles chkBAR_isHaveMid.CheckedChanged
        grpBAR_Mid.Visible = chkBAR_isHaveMid.Checked
        If SYS_Load_File_Status2 = True Then Exit Sub
        Get_Data()
    End Sub

    Private Sub chkBAR_isHaveTypical_CheckedChanged(sender As Object, e As EventArgs) Handles chkBAR_isHaveTypical.CheckedChanged
        grpBAR_Typical.Visible = chkBAR_isHaveTypical.Checked
        If SYS_Load_File_Status2 = True Then Exit Sub
        Get_Data()
    End Sub

    Private Sub cboBAR_Fxb_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cboBAR_Fxb.SelectedIndexChanged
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
            ' Bar spacing and area boxes must parse to a positive number. Zero, negative or
            ' non-numeric text leaves the last computed model in place.
            If txtBAR_Axb.Text <= 0 Then Exit Sub
            Get_Data()
        Catch ex As Exception
        End Try
    End Sub

    Private Sub txtBAR_Ayb_TextChanged(sender As Object, e As EventArgs) Handles txtBAR_Ayb.TextChanged
        Try
            If SYS_Load_File_Status2 Then Exit Sub
            If txtBAR_Ayb.Text <= 0 Then Exit Sub
            Get_Data()
        Catch ex As Exception
        End Try
    End Sub

    Private Sub txtBAR_Axt_TextChanged(sender As Object, e As EventArgs) Handles txtBAR_Axt.TextChanged
        Try
            If SYS_Load_File_Status2 Then Exit Sub
            If txtBAR_Axt.Text <= 0 Then Exit Sub
            Get_Data()
        Catch ex As Exception
        End Try
    End Sub

    Private Sub txtBAR_Ayt_TextChanged(sender As Object, e As EventArgs) Handles txtBAR_Ayt.TextChanged
        Try
            If SYS_Load_File_Status2 Then Exit Sub
            If txtBAR_Ayt.Text <= 0 Then Exit Sub
            Get_Data()
        Catch ex As Exception
        End Try
    End Sub

    Private Sub txtBAR_Am_TextChanged(sender As Object, e As EventArgs) Handles txtBAR_Am.TextChanged
        Try
            If SYS_Load_File_Status2 Then Exit Sub
            If txtBAR_Am.Text <= 0 Then Exit Sub
            Get_Data()
        Catch ex As Exception
        End Try
    End Sub

    Private Sub txtBAR_At_TextChanged(sender As Object, e As EventArgs) Handles txtBAR_At.TextChanged
        Try
            If SYS_Load_File_Status2 Then Exit Sub
            If txtBAR_At.Text <= 0 Then Exit Sub
            Get_Data()
        Catch ex As Exception
        End Try
    End Sub

    Private Sub txtGEI_Label_TextChanged(sender As Object, e As EventArgs) Handles txtGEI_Label.TextChanged
        Try
            If SYS_Load_File_Status2 Then Exit Sub
            ' An empty label does not recompute, while any non-empty text does.
            If txtGEI_Label.Text = "" Then Exit Sub
            Get_Data()
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Elevation has no numeric check, so any text, including zero or negative values, goes
    ''' straight to Get_Data.
    ''' </summary>
    Private Sub txtGEI_EL_TextChanged(sender As Object, e As EventArgs) Handles txtGEI_EL.TextChanged
        Try
            If SYS_Load_File_Status2 Then Exit Sub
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
            ' The extra height box is hidden when the lap is at the bottom and shown for the other
            ' option.
            If radGEI_is_lap_at_bottom.Checked Then
                txtGEI_ht.Visible = False
            Else
                txtGEI_ht.Visible = True
            End If
            If SYS_Load_File_Status2 Then Exit Sub
            Get_Data()
        Catch ex As Exception
        End Try
    End Sub

    Private Sub radGEI_is_lap_at_mid_CheckedChanged(sender As Object, e As EventArgs) Handles radGEI_is_lap_at_mid.CheckedChanged
        Try
            ' This handler checks the bottom option rather than its own state, so both radio
            ' events settle on the same visibility.
            If radGEI_is_lap_at_bottom.Checked Then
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
            ' Lap length and height must parse to a positive number. A hidden height box still
            ' keeps its old text.
            If txtGEI_Lap_Lenght.Text <= 0 Then Exit Sub
            Get_Data()
        Catch ex As Exception
        End Try
    End Sub

    Private Sub txtGEI_ht_TextChanged(sender As Object, e As EventArgs) Handles txtGEI_ht.TextChanged
        Try
            If SYS_Load_File_Status2 Then Exit Sub
            If txtGEI_ht.Text <= 0 Then Exit Sub
            Get_Data()
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Recomputes when the main direction option changes, unless a load is in progress.
    ''' </summary>
    Private Sub radGEI_Phuong_Chinh_X_CheckedChanged(sender As Object, e As EventArgs) Handles radGEI_Phuong_Chinh_X.CheckedChanged
        Try
            If SYS_Load_File_Status2 Then Exit Sub
            Get_Data()
        Catch ex As Exception
        End Try
    End Sub
End Class

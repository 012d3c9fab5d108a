' Event handlers for the pile-cap design form: they read points picked in the active AutoCAD
' drawing into geometry boxes, a pile grid and a column table, and start the cap drawings. Most
' handlers end by calling Get_Data, and the change handlers skip that call while
' SYS_Load_File_Status2 is True. The picking handlers share one pattern: hide the form, clear
' SYS_GET_OUT2, call Get_Point2 for each point, jump to Exit_sub as soon as the flag is True, then
' show the form again. Beam, pile and column positions are stored as offsets from the cap centre:
' the picked coordinate, minus the picked left or bottom cap edge, minus half of txtGEO_Lx or
' txtGEO_Ly.
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.ApplicationServices.Core
Imports sxcad.Module_sxcad
Imports sxcad.sxColumnData
Imports sxcad.helppfdForm
Imports vallavan.Mat_Bang_Dam
Imports Autodesk.AutoCAD.ApplicationServices
Partial Public Class frmMainPFD
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Any exception from Get_Data is caught and discarded, so a half-typed or invalid entry does
    ''' not interrupt editing.
    ''' </summary>
    Private Sub radGEI_Phuong_Chinh_Y_CheckedChanged(sender As Object, e As System.EventArgs) Handles radGEI_Phuong_Chinh_Y.CheckedChanged
        Try
            If SYS_Load_File_Status2 = True Then Exit Sub
            Get_Data()
        Catch ex As Exception

        End Try
    End Sub

    Private Sub txtBar_Chieu_Dai_Be_Moc_Thep_Lop_Duoi_TextChanged(sender As Object, e As EventArgs) Handles txtBar_Chieu_Dai_Be_Moc_Thep_Lop_Duoi.TextChanged
        Try
            If SYS_Load_File_Status2 = True Then Exit Sub
            Get_Data()
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Toggles the basement group box and keeps the related storey checkboxes in step with the
    ''' basement option.
    ''' </summary>
    Private Sub chkBAR_isHaveBasementsFloor_CheckedChanged(sender As Object, e As EventArgs) Handles chkBAR_isHaveBasementsFloor.CheckedChanged
        Me.grpBAR_Basement_Floor.Visible = Me.chkBAR_isHaveBasementsFloor.Checked


        ' Outside loading, the typical and mid options follow the basement checkbox. While
        ' loading, the saved values are left as they are.
        If SYS_Load_File_Status2 = False Then Me.chkBAR_isHaveTypical.Checked = Me.chkBAR_isHaveBasementsFloor.Checked
        If SYS_Load_File_Status2 = False Then Me.chkBAR_isHaveMid.Checked = Me.chkBAR_isHaveBasementsFloor.Checked


        ' Basement and top are exclusive. Checking basement clears the top option and locks it,
        ' and unchecking basement unlocks it without re-checking it.
        If Me.chkBAR_isHaveBasementsFloor.Checked = True Then
            Me.chkBAR_isHaveTop.Checked = False
            Me.chkBAR_isHaveTop.Enabled = False
        Else
            Me.chkBAR_isHaveTop.Enabled = True
        End If

        ' The visibility and checkbox updates above run even during loading. Only the
        ' recomputation is skipped.
        If SYS_Load_File_Status2 = True Then Exit Sub
        Get_Data()
    End Sub
    ''' <summary>
    ''' Together with MouseMove and MouseDown, this lets the form be dragged by the panel. None of
    ''' the three has a Handles clause, so they run only if attached with AddHandler.
    ''' </summary>
    Private Sub Panel1_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
        drag = False
    End Sub
    ''' <summary>
    ''' Moves the form by the cursor's travel since MouseDown, kept inside the virtual screen.
    ''' </summary>
    Private Sub Panel1_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
        Dim wid As Integer = SystemInformation.VirtualScreen.Width
        Dim hgt As Integer = SystemInformation.VirtualScreen.Height
        If drag = True Then
            Dim newCursor As Point = System.Windows.Forms.Cursor.Position
            Dim newForm As Point = newCursor - dragCursor
            Dim windowLoc As Point = dragForm + newForm
            If windowLoc.X < 0 Then windowLoc.X = 0
            If windowLoc.Y < 0 Then windowLoc.Y = 0
            ' Example: screen width 1920, form width 800, candidate X 1300. Since 1300 + 800 >
            ' 1920, X becomes 1120, so the right edge stays on screen.
            If windowLoc.X + Me.Width > wid Then windowLoc.X = wid - Me.Width
            If windowLoc.Y + Me.Height > hgt Then windowLoc.Y = hgt - Me.Height
            Me.Location = windowLoc
        End If
    End Sub
    Private Sub Panel1_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
        drag = True
        dragCursor = System.Windows.Forms.Cursor.Position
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
    ''' Draws the cap section and, when reinforcement comes back, its steel schedule. It needs at
    ''' least one column in lstCOL_col and a passing Kiem_Tra_Ban_Quyen99 check. Otherwise the
    ''' Active_main dialog is shown modally through AutoCAD and nothing is drawn.
    ''' </summary>
    Private Sub btn_XuatMatCat_Click(sender As Object, e As EventArgs) Handles btn_XuatMatCat.Click
        If Me.lstCOL_col.Items.Count = 0 Then
            NorlazoLoi("Chưa có thông tin cột, Xem lại Tab 'Thông tin cột'")
            Exit Sub
        End If
        Dim x As New Active_main
        If x.Kiem_Tra_Ban_Quyen99 = False Then
            Autodesk.AutoCAD.ApplicationServices.Application.ShowModalDialog(x)
            Exit Sub
        End If
        ' The form is hidden so the user can pick in the drawing. It is shown again only if the
        ' pick is abandoned.
        Me.Hide()

        Dim DiemChen As Point3d = Get_Point2("" & vbLf & "Chọn điểm chèn: ")
        If SYS_GET_OUT2 = True Then
            Me.Show()
            Exit Sub
        End If
        TuyenTinh = cThepDaiShop.Checked

        ' Draw_Main is given the picked insertion point. It may return Nothing, so the result is
        ' checked before use.
        Dim kq As CauKienInfor = HelpPFD.Draw_Main(DiemChen.X, DiemChen.Y)

        ' The schedule is drawn only when the result carries steel items. It is tagged first with
        ' the label and the count text from So_Luong_Dai.
        If kq IsNot Nothing AndAlso kq.Steels.Any Then
            kq.TenCK = txtGEI_Label.Text
            kq.SoluongCK = So_Luong_Dai.Text
            TongHopBlockSteels.DrawTable(kq.ConvertToList)
        End If

        ' After the temporary save the form closes instead of reappearing.
        Dim file_temp As String = File_Save_Temp()
        Me.Close()

    End Sub
#Region "Phác thảo mặt bằng"
    Private Sub Button7_Click(sender As Object, e As EventArgs)
        View_AutoCAD()
    End Sub
    ''' <summary>
    ''' Fills txtGEO_Lx1 and txtGEO_Ly1 from two opposite corners picked in the drawing.
    ''' </summary>
    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        Me.Hide()
        SYS_GET_OUT2 = False
        Dim P1, P2 As Point3d
        P1 = Get_Point2("" & vbLf & "Chọn điểm thứ nhất: ")
        If SYS_GET_OUT2 = True Then
            GoTo Exit_sub
        End If

        P2 = Get_Point2("" & vbLf & "Chọn điểm thứ hai: ")
        If SYS_GET_OUT2 = True Then
            GoTo Exit_sub
        End If


        ' Example: P1 (100, 200) and P2 (1300, -400) give 1200 and 600. Math.Round uses banker's
        ' rounding, so 1234.5 becomes 1234.
        Me.txtGEO_Lx1.Text = System.Math.Round(System.Math.Abs(P1.X - P2.X))
        Me.txtGEO_Ly1.Text = System.Math.Round(System.Math.Abs(P1.Y - P2.Y))

Exit_sub:
        Me.Show()
    End Sub
    ''' <summary>
    ''' Four separate picks are used: only the X values of the first two count for the width, and
    ''' only the Y values of the last two count for the height.
    ''' </summary>
    Private Sub Button2_Click(sender As Object, e As EventArgs) Handles Button2.Click
        Me.Hide()
        SYS_GET_OUT2 = False
        Dim P1, P2, P3, P4 As Point3d
        P1 = Get_Point2("" & vbLf & "Chọn cạnh bên trái của đài cọc: ")
        If SYS_GET_OUT2 = True Then
            GoTo Exit_sub
        End If

        P2 = Get_Point2("" & vbLf & "Chọn cạnh bên phải của đài cọc ")
        If SYS_GET_OUT2 = True Then
            GoTo Exit_sub
        End If


        P3 = Get_Point2("" & vbLf & "Chọn cạnh phía dưới của đài cọc: ")
        If SYS_GET_OUT2 = True Then GoTo Exit_sub

        P4 = Get_Point2("" & vbLf & "Chọn cạnh phía trên của đài cọc: ")
        If SYS_GET_OUT2 = True Then GoTo Exit_sub


        Me.txtGEO_Lx.Text = System.Math.Round(System.Math.Abs(P1.X - P2.X))
        Me.txtGEO_Ly.Text = System.Math.Round(System.Math.Abs(P3.Y - P4.Y))

Exit_sub:
        Me.Show()
    End Sub
#End Region

    ''' <summary>
    ''' Gets the beam's width and centre offset across X, and writes the same values to both the
    ''' upper (U) and lower (D) beam boxes.
    ''' </summary>
    Private Sub Button4_Click(sender As Object, e As EventArgs) Handles Button4.Click
        Me.Hide()
        SYS_GET_OUT2 = False
        Dim P1, P2, P5, P6 As Point3d
        P1 = Get_Point2("" & vbLf & "Click cạnh trái của đài cọc: ")
        If SYS_GET_OUT2 = True Then
            GoTo Exit_sub
        End If
        P5 = Get_Point2("" & vbLf & "Click cạnh trái của giằng: ")
        If SYS_GET_OUT2 = True Then
            GoTo Exit_sub
        End If


        P6 = Get_Point2("" & vbLf & "Click cạnh phải của giằng: ")
        If SYS_GET_OUT2 = True Then
            GoTo Exit_sub
        End If

        ' Example: cap left edge P1.X = 1000, beam edges 1400 and 1700, Lx = 2000. Then L1 = 300,
        ' the midpoint offset is 1550 - 1000 = 550, and X1 = -1000 + 550 = -450, meaning the beam
        ' centre lies 450 left of the cap centre.
        Dim L1 As Decimal = System.Math.Round(System.Math.Abs(P5.X - P6.X))
        ' txtGEO_Lx must already hold a number. CDbl throws otherwise, and nothing here catches
        ' it.
        Dim L2 As Decimal = CDbl(Me.txtGEO_Lx.Text)
        Dim X1 As Decimal = L2 / (-2) + System.Math.Round((P6.X + P5.X) / 2 - P1.X)
        Me.txtGEO_Beam_BU.Text = L1
        Me.txtGEO_Beam_XU.Text = X1
        Me.txtGEO_Beam_BD.Text = L1
        Me.txtGEO_Beam_XD.Text = X1

Exit_sub:
        Me.Show()
    End Sub
    ''' <summary>
    ''' Same calculation as Button4_Click, but only the lower (D) beam boxes are updated.
    ''' </summary>
    Private Sub Button5_Click(sender As Object, e As EventArgs) Handles Button5.Click
        Me.Hide()
        SYS_GET_OUT2 = False
        Dim P1, P2, P5, P6 As Point3d
        P1 = Get_Point2("" & vbLf & "Click cạnh trái của đài cọc: ")
        If SYS_GET_OUT2 = True Then
            GoTo Exit_sub
        End If
        P5 = Get_Point2("" & vbLf & "Click cạnh trái của giằng: ")
        If SYS_GET_OUT2 = True Then
            GoTo Exit_sub
        End If


        P6 = Get_Point2("" & vbLf & "Click cạnh phải của giằng: ")
        If SYS_GET_OUT2 = True Then
            GoTo Exit_sub
        End If

        Dim L1 As Decimal = System.Math.Round(System.Math.Abs(P5.X - P6.X))
        Dim L2 As Decimal = CDbl(Me.txtGEO_Lx.Text)
        Dim X1 As Decimal = L2 / (-2) + System.Math.Round((P6.X + P5.X) / 2 - P1.X)

        Me.txtGEO_Beam_BD.Text = L1
        Me.txtGEO_Beam_XD.Text = X1

Exit_sub:
        Me.Show()
    End Sub

    ''' <summary>
    ''' The Y-direction counterpart of Button4_Click: the offset is measured from the cap's bottom
    ''' edge using txtGEO_Ly, and both the L and R beam boxes get the result.
    ''' </summary>
    Private Sub Button11_Click(sender As Object, e As EventArgs) Handles Button11.Click
        Me.Hide()
        SYS_GET_OUT2 = False
        Dim P1, P2, P5, P6 As Point3d
        P1 = Get_Point2("" & vbLf & "Click cạnh dưới của đài cọc: ")
        If SYS_GET_OUT2 = True Then
            GoTo Exit_sub
        End If
        P5 = Get_Point2("" & vbLf & "Click cạnh dưới của giằng: ")
        If SYS_GET_OUT2 = True Then
            GoTo Exit_sub
        End If

        P6 = Get_Point2("" & vbLf & "Click cạnh trên của giằng: ")
        If SYS_GET_OUT2 = True Then
            GoTo Exit_sub
        End If
        Dim L1 As Decimal = System.Math.Round(System.Math.Abs(P5.Y - P6.Y))
        Dim L2 As Decimal = CDbl(Me.txtGEO_Ly.Text)
        Dim Y1 As Decimal = L2 / (-2) + System.Math.Round((P6.Y + P5.Y) / 2 - P1.Y)
        Me.txtGEO_Beam_BL.Text = L1
        Me.txtGEO_Beam_YL.Text = Y1
        Me.txtGEO_Beam_BR.Text = L1
        Me.txtGEO_Beam_YR.Text = Y1

Exit_sub:
        Me.Show()
    End Sub
    ''' <summary>
    ''' Same as Button11_Click, but only the R beam boxes are written.
    ''' </summary>
    Private Sub Button12_Click(sender As Object, e As EventArgs) Handles Button12.Click
        Me.Hide()
        SYS_GET_OUT2 = False
        Dim P1, P2, P5, P6 As Point3d
        P1 = Get_Point2("" & vbLf & "Click cạnh dưới của đài cọc: ")
        If SYS_GET_OUT2 = True Then
            GoTo Exit_sub
        End If
        P5 = Get_Point2("" & vbLf & "Click cạnh dưới của giằng: ")
        If SYS_GET_OUT2 = True Then
            GoTo Exit_sub
        End If

        P6 = Get_Point2("" & vbLf & "Click cạnh trên của giằng: ")
        If SYS_GET_OUT2 = True Then
            GoTo Exit_sub
        End If

        Dim L1 As Decimal = System.Math.Round(System.Math.Abs(P5.Y - P6.Y))
        Dim L2 As Decimal = CDbl(Me.txtGEO_Ly.Text)
        Dim Y1 As Decimal = L2 / (-2) + System.Math.Round((P6.Y + P5.Y) / 2 - P1.Y)

        Me.txtGEO_Beam_BR.Text = L1
        Me.txtGEO_Beam_YR.Text = Y1

Exit_sub:
        Me.Show()
    End Sub
#Region "Vẽ vị trí cọc vào đài"
    ''' <summary>
    ''' Adds piles by picking their centres. Each centre becomes an offset from the cap centre, and
    ''' a row is appended to dataPILE_Pile unless an identical offset already exists.
    ''' </summary>
    Private Sub Button13_Click(sender As Object, e As EventArgs) Handles Button13.Click
        Me.Hide()
        SYS_GET_OUT2 = False

        Dim P1, P2 As Point3d
        P1 = Get_Point2("" & vbLf & "Chọn cạnh bên trái của đài cọc: ")
        If SYS_GET_OUT2 = True Then
            GoTo Exit_sub
        End If

        P2 = Get_Point2("" & vbLf & "Chọn cạnh bên dưới của đài cọc ")
        If SYS_GET_OUT2 = True Then
            GoTo Exit_sub
        End If

        Dim arrPoint As New ArrayList()

        ' An empty selection ends the command without touching the grid.
        arrPoint = Get_Point2_Array2("Chọn các điểm tim cọc: ")
        If arrPoint.Count = 0 Then
            GoTo Exit_sub
        End If
        ' The text boxes are converted implicitly to Integer, so they must hold numbers.
        Dim DaiX As Integer = Me.txtGEO_Lx.Text
        Dim DaiY As Integer = Me.txtGEO_Ly.Text

        For Each vitricoc As Point3d In arrPoint

            ' Example: DaiX = 2000, cap left edge 1000, pile at X = 1500 gives dx = -1000 + 500 =
            ' -500. Fractional results are rounded when stored in the Integer.
            Dim dx As Integer = (-DaiX) / 2 + vitricoc.X - P1.X
            Dim dY As Integer = (-DaiY) / 2 + vitricoc.Y - P2.Y

            Dim isExist As Boolean = False
            ' A pile is a duplicate when both its dx (column 1) and dY (column 2) equal an
            ' existing row. This stops repeated picks from doubling piles.
            For i = 1 To Me.dataPILE_Pile.RowCount
                If dx = Me.dataPILE_Pile.Item(1, i - 1).Value And _
                    dY = Me.dataPILE_Pile.Item(2, i - 1).Value Then
                    isExist = True
                    Exit For
                End If
            Next i
            If isExist = False Then
                ' The grid grows by one row. Column 0 takes the new row count as its number, and
                ' columns 1 and 2 take the offsets.
                Me.dataPILE_Pile.RowCount = dataPILE_Pile.RowCount + 1
                Me.dataPILE_Pile.Item(0, Me.dataPILE_Pile.RowCount - 1).Value = Me.dataPILE_Pile.RowCount
                Me.dataPILE_Pile.Item(1, Me.dataPILE_Pile.RowCount - 1).Value = dx
                Me.dataPILE_Pile.Item(2, Me.dataPILE_Pile.RowCount - 1).Value = dY
            End If

        Next
        Get_Data()
Exit_sub:
        Me.Show()
    End Sub
#End Region
    ''' <summary>
    ''' Removes the selected pile by copying each later row up one place and then dropping the last
    ''' row.
    ''' </summary>
    Private Sub Button15_Click(sender As Object, e As EventArgs) Handles Button15.Click
        If Me.dataPILE_Pile.SelectedRows.Count = 0 OrElse Me.dataPILE_Pile.SelectedRows(0).Index < 0 Then
            Exit Sub
        End If
        Dim VitriCoc As Integer
        VitriCoc = Me.dataPILE_Pile.SelectedRows(0).Index
        ' Column 0 moves with its row, so numbers are kept, not renumbered. Removing the second of
        ' four rows leaves the numbers 1, 3, 4.
        For i = VitriCoc To Me.dataPILE_Pile.RowCount - 2
            Me.dataPILE_Pile.Item(0, i).Value = Me.dataPILE_Pile.Item(0, i + 1).Value
            Me.dataPILE_Pile.Item(1, i).Value = Me.dataPILE_Pile.Item(1, i + 1).Value
            Me.dataPILE_Pile.Item(2, i).Value = Me.dataPILE_Pile.Item(2, i + 1).Value
        Next
        Me.dataPILE_Pile.RowCount = Me.dataPILE_Pile.RowCount - 1
        Get_Data()
    End Sub
    ''' <summary>
    ''' Appends a column record built from the column inputs. Shape is fixed at 1 and sh1 to sh3
    ''' start at 0. CDbl throws if a box or combo is empty or not numeric.
    ''' </summary>
    Private Sub Button3_Click(sender As Object, e As EventArgs) Handles Button3.Click
        Dim row As DataRow = Data_Column_Table.NewRow
        row("shape") = 1
        row("cx") = CDbl(Me.txtCOL_Cx.Text)
        row("cy") = CDbl(Me.txtCOL_Cy.Text)
        row("x") = CDbl(Me.txtCOL_X.Text)
        row("y") = CDbl(Me.txtCOL_Y.Text)

        row("ncx") = CDbl(Me.cboCOL_NCx.SelectedItem)
        row("ncy") = CDbl(Me.cboCOL_NCy.SelectedItem)
        row("is_single") = Not Me.chkCOL_isNotSingle.Checked
        row("f1") = CDbl(Me.cboCOL_Fi1.SelectedItem)
        row("sh1") = 0
        row("f2") = CDbl(Me.cboCOL_Fi2.SelectedItem)
        row("sh2") = 0
        row("f3") = CDbl(Me.cboCOL_Fi3.SelectedItem)
        row("a3") = CDbl(Me.txtCOL_A3.Text)
        row("sh3") = 0
        Data_Column_Table.Rows.Add(row)
        ' The list is rebuilt from the table so that list indexes keep matching table row indexes.
        ' The edit and delete buttons rely on this.
        Relist_Column_List()
        Get_Data()
    End Sub
    ''' <summary>
    ''' Overwrites the table row at the list's selected index with the current inputs. Shape and the
    ''' sh fields keep their values.
    ''' </summary>
    Private Sub Button14_Click(sender As Object, e As EventArgs) Handles Button14.Click
        Dim i As Integer = Me.lstCOL_col.SelectedIndex
        If i < 0 Then Exit Sub
        Dim row As DataRow = Data_Column_Table.Rows(i)
        row("cx") = CDbl(Me.txtCOL_Cx.Text)
        row("cy") = CDbl(Me.txtCOL_Cy.Text)
        row("x") = CDbl(Me.txtCOL_X.Text)
        row("y") = CDbl(Me.txtCOL_Y.Text)

        row("ncx") = CDbl(Me.cboCOL_NCx.SelectedItem)
        row("ncy") = CDbl(Me.cboCOL_NCy.SelectedItem)
        row("is_single") = Not Me.chkCOL_isNotSingle.Checked

        row("f1") = CDbl(Me.cboCOL_Fi1.SelectedItem)
        row("f2") = CDbl(Me.cboCOL_Fi2.SelectedItem)
        row("f3") = CDbl(Me.cboCOL_Fi3.SelectedItem)
        row("a3") = CDbl(Me.txtCOL_A3.Text)
        Relist_Column_List()
        Get_Data()
    End Sub
    ''' <summary>
    ''' DataRow.Delete removes a row added since the last AcceptChanges at once. Otherwise the row
    ''' stays in Rows, marked Deleted.
    ''' </summary>
    Private Sub Button16_Click(sender As Object, e As EventArgs) Handles Button16.Click
        Dim i As Integer = Me.lstCOL_col.SelectedIndex
        If i < 0 Then Exit Sub
        Dim row As DataRow = Data_Column_Table.Rows(i)
        row.Delete()
        Relist_Column_List()
        Get_Data()
    End Sub
#Region "Store position column"
    ''' <summary>
    ''' Picks the cap's left and bottom edges, then two opposite corners of the column, to fill the
    ''' column size and the column centre's offset from the cap centre.
    ''' </summary>
    Private Sub Button17_Click(sender As Object, e As EventArgs) Handles Button17.Click
        Me.Hide()
        SYS_GET_OUT2 = False

        Dim P1, P2, P5, P6 As Point3d
        P1 = Get_Point2("" & vbLf & "Chọn cạnh bên trái của đài cọc: ")
        If SYS_GET_OUT2 = True Then
            GoTo Exit_sub
        End If

        P2 = Get_Point2("" & vbLf & "Chọn cạnh bên dưới của đài cọc ")
        If SYS_GET_OUT2 = True Then
            GoTo Exit_sub
        End If

        P5 = Get_Point2("" & vbLf & "Chọn cạnh bên trái và phía dưới của Cột: ")
        If SYS_GET_OUT2 = True Then
            GoTo Exit_sub
        End If
        P6 = Get_Point2("" & vbLf & "Chọn cạnh bên phải và phía trên của Cột: ")
        If SYS_GET_OUT2 = True Then
            GoTo Exit_sub
        End If
        Dim DaiX As Integer = CInt(Me.txtGEO_Lx.Text)
        Dim DaiY As Integer = CInt(Me.txtGEO_Ly.Text)

        Me.txtCOL_Cx.Text = System.Math.Round(System.Math.Abs(P5.X - P6.X))
        Me.txtCOL_Cy.Text = System.Math.Round(System.Math.Abs(P5.Y - P6.Y))

        ' Example: cap edges at X = 1000 and Y = 1000, Lx = Ly = 2000, column corners (1200, 1100)
        ' and (1600, 1500). This gives Cx = 400, Cy = 400, X = 1400 - 1000 - 1000 = -600 and Y =
        ' 1300 - 1000 - 1000 = -700.
        Me.txtCOL_X.Text = System.Math.Round((P5.X / 2 + P6.X / 2 - P1.X) - DaiX / 2)
        Me.txtCOL_Y.Text = System.Math.Round((P5.Y / 2 + P6.Y / 2 - P2.Y) - DaiY / 2)

        Get_Data()
Exit_sub:
        Me.Show()
    End Sub
#End Region
    ''' <summary>
    ''' Ctrl+S and Ctrl+O run the save and open toolbar handlers. There is no Handles clause, so
    ''' this runs only if attached with AddHandler.
    ''' </summary>
    Private Sub ain_MongDon_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs)
        ' In VB the comparison binds before And, so this is e.Control And (e.KeyCode = Keys.S).
        If e.Control And e.KeyCode = Keys.S Then
            ts_Save_Click(sender, e)

        End If
        If e.Control And e.KeyCode = Keys.O Then
            ts_Open_Click(sender, e)
        End If
    End Sub
    ''' <summary>
    ''' Clears every pile row, then recomputes.
    ''' </summary>
    Private Sub Button18_Click(sender As Object, e As EventArgs) Handles Button18.Click
        Me.dataPILE_Pile.Rows.Clear()
        Get_Data()
    End Sub
    ''' <summary>
    ''' The form is closed first, then TKL_SXCAD is queued in the active document. The trailing
    ''' space acts as Enter, and the flags activate the document without echoing the command.
    ''' </summary>
    Private Sub bTKL_cad_Click(sender As Object, e As EventArgs) Handles bTKL_cad.Click
        Me.Close()
        Dim doc As Document = Core.Application.DocumentManager.MdiActiveDocument
        doc.SendStringToExecute("TKL_SXCAD ", True, False, False)
    End Sub
    ''' <summary>
    ''' Resets the quick-setting dialog to its two section types and preselects index 1 in the rows
    ''' and columns lists before showing it modally.
    ''' </summary>
    Private Sub ts_New_Click(sender As Object, e As EventArgs) Handles ts_New.Click
        With frmQuick_Setting1
            .cboPILE_Section_Type.Items.Clear()
            .cboPILE_Section_Type.Items.Add("Cọc vuông")
            .cboPILE_Section_Type.Items.Add("Cọc tròn")
            .cboPILE_Section_Type.SelectedIndex = 0

            .cboPile_Rows.SelectedIndex = 1
            .cboPile_Cols.SelectedIndex = 1

            .ShowDialog()
        End With
    End Sub
    Private Sub ts_Open_Click(sender As Object, e As EventArgs) Handles ts_Open.Click
        Project_Open2()
    End Sub
    Private Sub ts_Save_Click(sender As Object, e As EventArgs) Handles ts_Save.Click
        Project_Save_As()
    End Sub

    ''' <summary>
    ''' Each of these toolbar buttons opens the address held in its link variable.
    ''' </summary>
    Private Sub tsb_zalo_Click(sender As Object, e As EventArgs) Handles tsb_zalo.Click
        OpenBrowser(link_ZL)
    End Sub

    Private Sub tsb_facebook_Click(sender As Object, e As EventArgs) Handles tsb_facebook.Click
        OpenBrowser(link_FB)
    End Sub

    Private Sub tsb_youtube_Click(sender As Object, e As EventArgs) Handles tsb_youtube.Click
        OpenBrowser(link_YTB)
    End Sub

    Private Sub tsb_web_Click(sender As Object, e As EventArgs) Handles tsb_web.Click
        OpenBrowser(link_WB)
    End Sub

    ''' <summary>
    ''' There is no Handles clause, so this runs only if attached with AddHandler.
    ''' </summary>
    Private Sub TS_sl_excel_Click(sender As Object, e As EventArgs)
        OpenBrowser(link_htsale)
    End Sub

    Private Sub tsb_link_video_Click(sender As Object, e As EventArgs) Handles tsb_link_video.Click

        tsb_link_video.LinkVisited = True
        OpenBrowser(link_VMC)
    End Sub

    Private Sub tsb_cad_Click(sender As Object, e As EventArgs) Handles tsb_cad.Click
        View_AutoCAD()
    End Sub

#Region "Mặt bằng móng"

    ''' <summary>
    ''' Draws the foundation plan at a picked point. On cancel the form reappears. On success it
    ''' stays hidden after the temporary save.
    ''' </summary>
    Private Sub btn_vemong_Click(sender As Object, e As EventArgs) Handles btn_vemong.Click
        Me.Hide()
        Dim DiemChen As Point3d = Get_Point2("" & vbLf & "Chọn điểm đặt mặt bằng móng cọc: ")
        If SYS_GET_OUT2 = True Then
            Me.Show()
            Exit Sub
        End If
        ' The Double coordinates are converted to Decimal to match the parameters of Draw_MB_Mong.
        Dim x As Decimal = DiemChen.X
        Dim y As Decimal = DiemChen.Y

        Draw_MB_Mong(x, y)


        File_Save_Temp()
    End Sub

    ''' <summary>
    ''' Draws the plan in four steps: border, label, piles, then columns. It reads only the first
    ''' row of Data_Pilecap_Table, which must exist.
    ''' </summary>
    Public Sub Draw_MB_Mong(Xo As Decimal, Yo As Decimal)
        Dim is_x_section As Boolean = Data_Pilecap_Table.Rows(0)("is_x_section")

        've duong norlazo ken
        Draw_Plan_Border1(Xo, Yo, is_x_section)
        ' The label height comes from tHtextMB, with 100 passed as the second argument to
        ' Maths.CDouble.
        Dim heightBorderWordHead As Double = Maths.CDouble(tHtextMB.Text, (100))

        Dim label As String = Data_Pilecap_Table.Rows(0)("label")

        ' The label is placed 300 units right of and above the insertion point.
        Add_Text_M_BIGText_with_Layer_WFactor2(Xo + 300,
                                                      Yo + 300,
                                                      label,
                                                      LA_TEXT,
                                                      heightBorderWordHead,
                                                      "MONGCOC_SXCAD.TEXT",
                                                      label,
                                                      LA_TEXT)

        HelpPFD.Draw_Plan_Pile(Xo, Yo) 'Ve vi tri cac coc

        HelpPFD.Draw_Plan_Column2(Xo, Yo) 'Ve vi tri cac cot

    End Sub

#End Region

End Class

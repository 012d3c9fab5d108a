' Generates a rectangular pile cap from a few inputs on this form. The OK handler reads the sizes
' and the pile grid counts, works out the cap's plan size, and overwrites the first row of the
' shared pile-cap table. It then rebuilds the pile table as a grid centred on the origin and the
' column table as one column. Finally it calls Update_Value with SYS_Load_File_Status2 raised and
' closes the form. The drag fields are shared by the Panel1 mouse handlers to move the window by
' hand.
Imports System.Math

Public Class frmQuick_PFD
    Dim drag As Boolean = False
    Dim dragCursor As Point
    Dim dragForm As Point

    Private Sub txtPILE_Section_Size_TextChanged(sender As Object, e As EventArgs) Handles txtPILE_Section_Size.TextChanged
        ' While SYS_Load_File_Status2 is True, as it is around Update_Value below, the pile
        ' spacing is not overwritten.
        If SYS_Load_File_Status2 = True Then Exit Sub
        If IsNumeric(txtPILE_Section_Size.Text) AndAlso CDbl(txtPILE_Section_Size.Text) > 0 Then
            ' The spacing defaults to three times the section size, e.g. 300 gives 900.
            txtPile_Dis.Text = 3 * CDbl(txtPILE_Section_Size.Text)
        End If
    End Sub

    Private Sub Panel1_MouseUp(sender As Object, e As System.Windows.Forms.MouseEventArgs)
        drag = False
    End Sub

    Private Sub Panel1_MouseMove(sender As Object, e As System.Windows.Forms.MouseEventArgs)
        Dim screenWidth As Integer = SystemInformation.VirtualScreen.Width
        Dim screenHeight As Integer = SystemInformation.VirtualScreen.Height

        If drag Then
            ' The cursor's movement since MouseDown is added to the form's starting location, so
            ' the form keeps its offset from the cursor.
            Dim p0 As Point = Point.Subtract(Cursor.Position, New Size(dragCursor))
            Dim p1 As Point = Point.Add(dragForm, New Size(p0))

            If p1.X < 0 Then p1.X = 0

            If p1.Y < 0 Then p1.Y = 0

            ' The clamps keep the whole form inside the virtual screen's width and height measured
            ' from zero.
            If (p1.X + MyBase.Width) > screenWidth Then
                p1.X = screenWidth - MyBase.Width
            End If

            If (p1.Y + MyBase.Height) > screenHeight Then
                p1.Y = screenHeight - MyBase.Height
            End If

            MyBase.Location = p1
        End If
    End Sub

    Private Sub Panel1_MouseDown(sender As Object, e As System.Windows.Forms.MouseEventArgs)
        drag = True
        ' Starting positions for the offset computed in Panel1_MouseMove.
        dragCursor = Cursor.Position
        dragForm = MyBase.Location
    End Sub

    Private Sub btnThuNho_Click(sender As Object, e As EventArgs)
        MyBase.WindowState = System.Windows.Forms.FormWindowState.Minimized
    End Sub

    Private Sub btnDong_Click(sender As Object, e As EventArgs)
        Me.Close()
    End Sub

    Private Sub cboPILE_Section_Type_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cboPILE_Section_Type.SelectedIndexChanged
        ' Only the square-pile item gets the size label; any other selection gets the diameter
        ' label.
        If cboPILE_Section_Type.SelectedItem = "Cọc vuông" Then
            Label20.Text = "- Kích thước (mm):"
        Else
            Label20.Text = "- Đường kính (mm):"
        End If
    End Sub

    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles btn_DongY.Click
        'GET INFO
        Dim pilecap_thick As Integer = CInt(CDbl(txtPilecap_Thick.Text))
        ' CDbl then CInt rounds decimal input to whole millimetres; non-numeric text throws here.
        Dim pile_size As Integer = CInt(CDbl(txtPILE_Section_Size.Text))
        Dim pile_dis As Integer = CInt(CDbl(txtPile_Dis.Text))
        Dim pile_cap_dis As Integer = CInt(CDbl(txtPile_Cap_Dis.Text))

        Dim nPile_col As Integer = cboPile_Cols.SelectedItem
        Dim nPile_row As Integer = cboPile_Rows.SelectedItem

        Dim c_x As Integer = CInt(CDbl(txtCx.Text))
        Dim c_y As Integer = CInt(CDbl(txtCy.Text))

        'CALCULATE

        Dim lx As Decimal = (nPile_col - 1) * pile_dis + pile_size + 2 * pile_cap_dis
        ' Each side is the span between the outer piles plus one pile size plus two edge
        ' distances. For example, 2 columns at 900 spacing, size 300 and edge 150 give lx = 900 +
        ' 300 + 300 = 1500.
        Dim ly As Decimal = (nPile_row - 1) * pile_dis + pile_size + 2 * pile_cap_dis

        'PILECAP TABLE
        Data_Pilecap_Table.Rows(0).Item("so_canh") = 1
        ' Row 0 is overwritten in place, so the table must already hold a row.
        Data_Pilecap_Table.Rows(0).Item("lx") = lx
        Data_Pilecap_Table.Rows(0).Item("ly") = ly
        Data_Pilecap_Table.Rows(0).Item("h") = pilecap_thick
        Data_Pilecap_Table.Rows(0).Item("pile_shape") = Return_Shape_ID_by_Text(cboPILE_Section_Type.SelectedItem)
        Data_Pilecap_Table.Rows(0).Item("pile_size") = pile_size

        ' Beams on all four sides get fixed defaults: offset 0, width 220, height 500.
        Data_Pilecap_Table.Rows(0).Item("is_have_beam_left") = True
        Data_Pilecap_Table.Rows(0).Item("is_have_beam_right") = True
        Data_Pilecap_Table.Rows(0).Item("is_have_beam_up") = True
        Data_Pilecap_Table.Rows(0).Item("is_have_beam_down") = True

        Data_Pilecap_Table.Rows(0).Item("beam_xl") = 0
        Data_Pilecap_Table.Rows(0).Item("beam_bl") = 220
        Data_Pilecap_Table.Rows(0).Item("beam_hl") = 500

        Data_Pilecap_Table.Rows(0).Item("beam_xr") = 0
        Data_Pilecap_Table.Rows(0).Item("beam_br") = 220
        Data_Pilecap_Table.Rows(0).Item("beam_hr") = 500

        Data_Pilecap_Table.Rows(0).Item("beam_xu") = 0
        Data_Pilecap_Table.Rows(0).Item("beam_bu") = 220
        Data_Pilecap_Table.Rows(0).Item("beam_hu") = 500

        Data_Pilecap_Table.Rows(0).Item("beam_xd") = 0
        Data_Pilecap_Table.Rows(0).Item("beam_bd") = 220
        Data_Pilecap_Table.Rows(0).Item("beam_hd") = 500

        'PILE TABLE
        Data_Pile_Table.Clear()
        ' Piles are added row by row, with columns running along x inside each row.
        For row = 1 To nPile_row
            For col = 1 To nPile_col
                Dim new_row As DataRow = Data_Pile_Table.NewRow

                ' The grid is centred on the cap. With the example above, x = -750 + 150 + 150 =
                ' -450 for the first pile and 450 for the second.
                new_row.Item("x") = -lx / 2 + pile_cap_dis + pile_size / 2 + (col - 1) * pile_dis
                new_row.Item("y") = -ly / 2 + pile_cap_dis + pile_size / 2 + (row - 1) * pile_dis

                Data_Pile_Table.Rows.Add(new_row)
            Next
        Next

        'COLUMN TABLE
        Data_Column_Table.Clear()

        ' One column at the origin, with the entered cx and cy and fixed default bar values.
        Dim new_row_ As DataRow = Data_Column_Table.NewRow
        new_row_.Item("shape") = 1
        new_row_.Item("cx") = c_x
        new_row_.Item("cy") = c_y
        new_row_.Item("x") = 0
        new_row_.Item("y") = 0
        new_row_.Item("ncx") = 2
        new_row_.Item("ncy") = 2

        new_row_.Item("is_single") = True

        new_row_.Item("f1") = 22
        new_row_.Item("sh1") = 0

        new_row_.Item("f2") = 22
        new_row_.Item("sh2") = 0

        new_row_.Item("f3") = 6
        new_row_.Item("a3") = 400
        new_row_.Item("sh3") = 0

        Data_Column_Table.Rows.Add(new_row_)

        ' The flag is raised during Update_Value so the TextChanged handler does not recompute the
        ' spacing, and it is lowered afterwards.
        SYS_Load_File_Status2 = True
        Update_Value()
        SYS_Load_File_Status2 = False

        Me.Close()
    End Sub

    Private Sub Button6_Click(sender As Object, e As EventArgs) Handles Button6.Click
        Me.Close()
    End Sub
End Class

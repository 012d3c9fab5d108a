''' <summary>
''' Collects a new concrete column's name, quantity and story range, and lets the user set section
''' sizes Cx and Cy per story group in the grid Data1. It then appends the column to the shared
''' global arrays. Picking a start story refills the end-story list, and picking an end story
''' rebuilds Data1 with one row per story group, seeded from SYS_DESIGN_Column_Cx/Cy. Selecting a
''' row copies its sizes into the text boxes, and edits there flow back into that row and the shared
''' defaults. Button5 validates the input, grows every column array by one, runs auto design,
''' redraws and closes.
''' </summary>
Public Class frmColumn_Add
    Private Sub Data1_CellClick(sender As Object, e As System.Windows.Forms.DataGridViewCellEventArgs) Handles Data1.CellClick

        ' The row index comes from the first selected row, not from e.RowIndex, so clicks that
        ' leave no full row selected change nothing.
        If Data1.SelectedRows.Count = 0 Then Exit Sub
        Dim i As Integer
        i = Data1.SelectedRows.Item(0).Index

        ' Column 2 holds Cx and column 3 holds Cy. Setting Text fires the TextChanged handlers
        ' below, which validate the value and write it back into the same row and into the shared
        ' defaults.
        txtCx.Text = Data1.Item(2, i).Value
        txtCy.Text = Data1.Item(3, i).Value

    End Sub

    Private Sub Data1_CellContentClick(sender As Object, e As System.Windows.Forms.DataGridViewCellEventArgs) Handles Data1.CellContentClick

    End Sub

    Private Sub cboStory_Start_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cboStory_Start.SelectedIndexChanged
        cboStory_End.Items.Clear()
        Dim j As Integer
        Dim i As Integer
        ' The start story's group is the lower bound. The end list gets that group and every later
        ' one up to Data_Story_Group_Num, each labelled by the story at the group's end. For
        ' example, starting at group 3 of 7 gives five entries.
        i = Return_Story_Group_ID_by_Story_Name(cboStory_Start.SelectedItem)
        For j = i To Data_Story_Group_Num
            Dim k As Integer
            k = Data_Story_Group_List(j).B_Story_End
            cboStory_End.Items.Add(Data_Story_List(k).A_Label.Trim)
        Next j
        ' Selecting the last entry fires cboStory_End_SelectedIndexChanged, so by default the grid
        ' covers the whole remaining range.
        cboStory_End.SelectedIndex = cboStory_End.Items.Count - 1

    End Sub

    Private Sub cboStory_End_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cboStory_End.SelectedIndexChanged
        Dim k As Integer
        k = Return_Story_Group_ID_by_Story_Name(cboStory_Start.SelectedItem)
        Dim m As Integer
        m = Return_Story_Group_ID_by_Story_Name(cboStory_End.SelectedItem)
        ' There is one row per group from k to m inclusive, so k=2 and m=5 gives 4 rows. Row js -
        ' k maps to group js, and Button5 uses the same offset when it reads the sizes back.
        Data1.RowCount = m - k + 1
        Dim js As Integer
        For js = k To m
            ' Column 0 is a 1-based sequence number and column 1 is the group name.
            Data1.Item(0, js - k).Value = js - k + 1
            Data1.Item(1, js - k).Value = Return_Story_Group_Name_by_ID(js)
            ' Each row starts from the shared defaults, which the text boxes update, so a rebuilt
            ' range reuses the last size that was entered.
            Data1.Item(2, js - k).Value = SYS_DESIGN_Column_Cx
            Data1.Item(3, js - k).Value = SYS_DESIGN_Column_Cy
        Next
    End Sub

    Private Sub txtCx_TextChanged(sender As Object, e As EventArgs) Handles txtCx.TextChanged
        If Data1.SelectedRows.Count = 0 Then Exit Sub
        Dim i As Integer
        i = Data1.SelectedRows.Item(0).Index

        ' Val reads the leading numeric text, and the conversion to Integer rounds any fraction.
        ' Empty or non-numeric text gives 0 and fails the check.
        Dim iValue As Integer = Val(txtCx.Text)
        If iValue <= 0 Then
            MsgBox("Giá trị Cx phải >0 !", MsgBoxStyle.Information, "Thông báo!")
            ' Restoring Text re-enters this handler with the row's old value, which passes the
            ' check if it was positive.
            txtCx.Text = Data1.Item(2, i).Value
            txtCx.SelectAll()
            txtCx.Focus()
            Exit Sub
        End If

        ' Only the selected row changes. The shared default is also updated, so the next rebuilt
        ' grid starts from this value.
        Data1.Item(2, i).Value = iValue
        SYS_DESIGN_Column_Cx = iValue


    End Sub

    ''' <summary>
    ''' Same steps as txtCx_TextChanged, applied to Cy in column 3.
    ''' </summary>
    Private Sub txtCy_TextChanged(sender As Object, e As EventArgs) Handles txtCy.TextChanged
        If Data1.SelectedRows.Count = 0 Then Exit Sub
        Dim i As Integer
        i = Data1.SelectedRows.Item(0).Index

        Dim iValue As Integer = Val(txtCy.Text)
        If iValue <= 0 Then
            MsgBox("Giá trị Cy phải >0 !", MsgBoxStyle.Information, "Thông báo!")
            txtCy.Text = Data1.Item(3, i).Value
            txtCy.SelectAll()
            txtCy.Focus()
            Exit Sub
        End If

        Data1.Item(3, i).Value = iValue
        SYS_DESIGN_Column_Cy = iValue
    End Sub

    ''' <summary>
    ''' Copies both boxes into the selected row and every row below it, so sizes cascade up to the
    ''' top group. The text is stored as typed, without the positive check.
    ''' </summary>
    Private Sub butCx_Apply_Click(sender As Object, e As EventArgs) Handles butCx_Apply.Click
        If Data1.SelectedRows.Count = 0 Then Exit Sub
        Dim i, j As Integer
        i = Data1.SelectedRows.Item(0).Index
        For j = i To Data1.RowCount - 1
            Data1.Item(2, j).Value = txtCx.Text
            Data1.Item(3, j).Value = txtCy.Text
        Next j
    End Sub

    ''' <summary>
    ''' Copies only Cy down from the selected row to the last row.
    ''' </summary>
    Private Sub butCy_Apply_Click(sender As Object, e As EventArgs) Handles butCy_Apply.Click
        If Data1.SelectedRows.Count = 0 Then Exit Sub
        Dim i, j As Integer
        i = Data1.SelectedRows.Item(0).Index
        For j = i To Data1.RowCount - 1
            Data1.Item(3, j).Value = txtCy.Text
        Next j
    End Sub

    ''' <summary>
    ''' Each validation failure focuses the box at fault and exits before any shared array changes,
    ''' so a rejected attempt leaves the model as it was.
    ''' </summary>
    Private Sub Button5_Click(sender As Object, e As EventArgs) Handles Button5.Click

        Dim Column_Name As String = txtColumn_Name.Text
        ' A name made only of blanks trims to "", which VB string comparison treats as equal to
        ' Nothing, so it is rejected.
        If Column_Name = "" Or Column_Name.Trim = Nothing Then
            MsgBox("Tên cột không được để trống !", MsgBoxStyle.Information, "Thông báo!")
            txtColumn_Name.SelectAll()
            txtColumn_Name.Focus()
            Exit Sub
        End If

        Dim js As Integer
        For js = 1 To Data_Column_Num
            ' Compares case-insensitively against the trimmed existing labels 1..Data_Column_Num.
            ' The new name is not trimmed before the comparison.
            If UCase(Column_Name) = UCase(Data_Column_List(js).A_Label.Trim) Then
                MsgBox("Tên cột đã được sử dụng !", MsgBoxStyle.Information, "Thông báo!")
                txtColumn_Name.SelectAll()
                txtColumn_Name.Focus()
                Exit Sub
            End If
        Next

        Dim iValue As Integer = Val(txtColumn_Quantity.Text)

        If iValue <= 0 Then
            MsgBox("Số lượng Cột cần > 0 !", MsgBoxStyle.Information, "Thông báo!")
            txtColumn_Quantity.SelectAll()
            txtColumn_Quantity.Focus()
            Exit Sub
        End If

        Dim Start_ID As Integer
        Dim End_ID As Integer
        ' The range is read again from the combo boxes. The grid rows must still match it, with
        ' row js1 - Start_ID holding group js1.
        Start_ID = Return_Story_Group_ID_by_Story_Name(cboStory_Start.SelectedItem)
        End_ID = Return_Story_Group_ID_by_Story_Name(cboStory_End.SelectedItem)

        '--------------------------------------------------------------
        '1.CHEN DU LIEU MANG Data_Column_List va _Properties_List-----
        '--------------------------------------------------------------
        Data_Column_Num = Data_Column_Num + 1
        ' The arrays are used from index 1, so the new column goes in at index Data_Column_Num.
        ReDim Preserve Data_Column_List(Data_Column_Num)

        With Data_Column_List(Data_Column_Num)
            .A_Label = txtColumn_Name.Text
            .B_Story_Start = Start_ID
            .C_Story_End = End_ID
            .D_Quantity = iValue
            .F_Rectangle = True
        End With

        '   Chen du lieu vao Mang Properties
        Dim Temp(,) As Object
        ' ReDim Preserve can only resize the last dimension, so the column dimension is grown by
        ' copying the old columns into Temp, reallocating, and copying them back.
        ReDim Temp(Data_Column_Num, Data_Story_Num)
        Dim js1, js2, js3 As Integer
        For js1 = 1 To Data_Column_Num - 1
            For js2 = 1 To Data_Story_Group_Num
                Temp(js1, js2) = Data_Column_Properties_List(js1, js2)
            Next
        Next
        ReDim Data_Column_Properties_List(Data_Column_Num, Data_Story_Num)
        For js1 = 1 To Data_Column_Num - 1
            For js2 = 1 To Data_Story_Group_Num
                Data_Column_Properties_List(js1, js2) = CType(Temp(js1, js2), DATA_COLUMN_PROPERTIES_INFO)
            Next
        Next
        ' Shrinks the temporary buffer once the copy is done.
        ReDim Temp(0, 0)
        ' Only groups inside the chosen range get A_Exist True and a section. The new column's
        ' other groups keep default values.
        For js1 = Start_ID To End_ID
            With Data_Column_Properties_List(Data_Column_Num, js1)
                .A_Exist = True
                ' Grid cells may hold Integers or text from the apply buttons, and VB converts
                ' them implicitly to the field types.
                .B_Section.A_Cx = Data1.Item(2, js1 - Start_ID).Value
                .B_Section.B_Cy = Data1.Item(3, js1 - Start_ID).Value
            End With
        Next

        '-----------------------------------------------------
        '2.CHEN DU LIEU MANG STIRRUP CHO DU_LIEU_CHAN---------
        '-----------------------------------------------------
        '2.1. Mang dai de xay ra truong hop vuot qua gioi han Stack
        '     Temp la mang trung gian, de trung du lieu mang X vao do 
        '     va chen them du lieu moi -> trung du lieu ve X -> Khoi tao mang X va chen du lieu tu Temp vao
        Dim Temp_Stirrup(,,) As Object      '   Du lieu trung gian
        ' Uses the same copy, reallocate and copy-back pattern for the three-dimensional X stirrup
        ' array. The new column's stirrup slots stay at their defaults.
        ReDim Temp_Stirrup(Data_Column_Num, Data_Story_Num, Stirrup_Max_Num)
        For js1 = 1 To Data_Column_Num - 1
            For js2 = 1 To Data_Story_Group_Num
                For js3 = 1 To Stirrup_Max_Num
                    Temp_Stirrup(js1, js2, js3) = Data_Column_Stirrup_X_List(js1, js2, js3)
                Next
            Next
        Next
        ReDim Data_Column_Stirrup_X_List(Data_Column_Num, Data_Story_Num, Stirrup_Max_Num)
        For js1 = 1 To Data_Column_Num - 1
            For js2 = 1 To Data_Story_Group_Num
                For js3 = 1 To Stirrup_Max_Num
                    Data_Column_Stirrup_X_List(js1, js2, js3) = CType(Temp_Stirrup(js1, js2, js3), STIRRUP_INFO)
                Next
            Next
        Next
        ' Reuses Temp_Stirrup for the Y stirrups, overwriting every old column's X data, which has
        ' already been restored.
        For js1 = 1 To Data_Column_Num - 1
            For js2 = 1 To Data_Story_Group_Num
                For js3 = 1 To Stirrup_Max_Num
                    Temp_Stirrup(js1, js2, js3) = Data_Column_Stirrup_Y_List(js1, js2, js3)
                Next
            Next
        Next
        ReDim Data_Column_Stirrup_Y_List(Data_Column_Num, Data_Story_Num, Stirrup_Max_Num)
        For js1 = 1 To Data_Column_Num - 1
            For js2 = 1 To Data_Story_Group_Num
                For js3 = 1 To Stirrup_Max_Num
                    Data_Column_Stirrup_Y_List(js1, js2, js3) = CType(Temp_Stirrup(js1, js2, js3), STIRRUP_INFO)
                Next
            Next
        Next
        ' Releases the stirrup buffer.
        ReDim Temp_Stirrup(0, 0, 0)

        '----------------------------------
        '3.CHAY THIET KE TU DONG
        '-----------------------
        Column_AutoDesign_by_ID(Data_Column_Num)

        '-----------------------------
        '4.Reset General 3D------
        '----------------------------
        Dim Pos_Max As Integer
        ' If the new index exceeds the number of columns the general model shows, the start ID
        ' shifts so the newest columns are drawn. For example, Pos_Max=10 with 12 columns gives
        ' start 3, covering columns 3..12. This must run before Draw_General_Model.
        Pos_Max = Return_Draw_General_Model_Col_Max()
        If Pos_Max < Data_Column_Num Then
            SYS_General_Model_Col_Start_ID = Data_Column_Num - Pos_Max + 1
        End If

        '------------------------------
        '5.Reset General 3D------
        '-------------------------
        Draw_General_Model()

        '--------------------------
        '5.Sap xep thu tu cot ID----
        '-----------------------------
        Relist_Column_List()

        ' Closes only after the arrays, the drawing and the relisting are all updated.
        Me.Close()

    End Sub
    '______________
    'AUTO_MOVE_FORM
    Dim drag As Boolean = False
    ''' <summary>
    ''' The drag works by capturing the cursor and form positions on mouse down. Each move adds the
    ''' cursor's displacement to the form's starting position.
    ''' </summary>
    Dim dragCursor As Point
    Dim dragForm As Point
    ''' <summary>
    ''' One field is shared by all four icons and holds the original size of whichever icon was last
    ''' hovered.
    ''' </summary>
    Dim initialSize As Size

    Private Sub Panel1_MouseUp(sender As Object, e As MouseEventArgs) Handles Panel1.MouseUp
        drag = False
    End Sub

    Private Sub Panel1_MouseMove(sender As Object, e As MouseEventArgs) Handles Panel1.MouseMove
        ' The form's location is clamped to the box from (0,0) to the virtual screen's width and
        ' height. For example, with a width of 1920 and a form 400 wide, a target X of 1700
        ' becomes 1520.
        Dim screenWidth As Integer = SystemInformation.VirtualScreen.Width
        Dim screenHeight As Integer = SystemInformation.VirtualScreen.Height

        If drag Then
            Dim dif As Point = Point.Subtract(Cursor.Position, New Size(dragCursor))
            Dim updatedFormLoc As Point = Point.Add(dragForm, New Size(dif))

            If updatedFormLoc.X < 0 Then
                updatedFormLoc.X = 0
            End If

            If updatedFormLoc.Y < 0 Then
                updatedFormLoc.Y = 0
            End If

            If updatedFormLoc.X + Me.Width > screenWidth Then
                updatedFormLoc.X = screenWidth - Me.Width
            End If

            If updatedFormLoc.Y + Me.Height > screenHeight Then
                updatedFormLoc.Y = screenHeight - Me.Height
            End If

            Me.Location = updatedFormLoc
        End If
    End Sub

    Private Sub Panel1_MouseDown(sender As Object, e As MouseEventArgs) Handles Panel1.MouseDown
        ' Drag mode stays on until MouseUp on Panel1, and MouseMove acts only while it is on.
        drag = True
        dragCursor = Cursor.Position
        dragForm = Me.Location
    End Sub

    Private Sub btnThuNho_Click(sender As Object, e As EventArgs) Handles btnThuNho.Click
        Me.WindowState = FormWindowState.Minimized
    End Sub

    ''' <summary>
    ''' btnDong and Button1 both close the form without adding anything to the shared arrays.
    ''' </summary>
    Private Sub btnDong_Click(sender As Object, e As EventArgs) Handles btnDong.Click, Button1.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Does the same as butCx_Apply_Click: it copies both sizes into the selected row and every row
    ''' below it.
    ''' </summary>
    Private Sub Button2_Click(sender As Object, e As EventArgs) Handles Button2.Click
        If Data1.SelectedRows.Count = 0 Then Exit Sub
        Dim i, j As Integer
        i = Data1.SelectedRows.Item(0).Index
        For j = i To Data1.RowCount - 1
            Data1.Item(2, j).Value = txtCx.Text
            Data1.Item(3, j).Value = txtCy.Text
        Next j
    End Sub

    Private Sub frmColumn_Add_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        txtCy.Enabled = True
        txtColumn_Quantity.Enabled = True
    End Sub
    '_________________________________
    '___Hien thi thong tin hop tac________
    Private Sub pic_vallaVan_Click(sender As Object, e As EventArgs) Handles pic_vallaVan.Click
        ' Opens a fixed web address with the system's default handler.
        System.Diagnostics.Process.Start("http://vendor.example/")
    End Sub

    Private Sub Pic_facebook_Click(sender As Object, e As EventArgs) Handles Pic_facebook.Click
        System.Diagnostics.Process.Start("https://www.facebook.com/examplepage")
    End Sub

    Private Sub pic_zalo_Click(sender As Object, e As EventArgs) Handles pic_zalo.Click
        System.Diagnostics.Process.Start("https://zalo.me/0123456789")
    End Sub

    Private Sub pic_youtube_Click(sender As Object, e As EventArgs) Handles pic_youtube.Click
        System.Diagnostics.Process.Start("https://www.youtube.com/@ExampleChannel/featured")
    End Sub

    Private Sub pic_vallaVan_MouseEnter(sender As Object, e As EventArgs) Handles pic_vallaVan.MouseEnter
        initialSize = pic_vallaVan.Size
        ' Enlarges the icon by 10% in each dimension, with the Double products rounded to Integer.
        ' MouseLeave restores the stored size.
        pic_vallaVan.Size += New Size(pic_vallaVan.Width * 0.1, pic_vallaVan.Height * 0.1)
    End Sub

    Private Sub pic_vallaVan_MouseLeave(sender As Object, e As EventArgs) Handles pic_vallaVan.MouseLeave
        pic_vallaVan.Size = initialSize
    End Sub

    Private Sub pic_zalo_MouseEnter(sender As Object, e As EventArgs) Handles pic_zalo.MouseEnter
        initialSize = pic_zalo.Size
        pic_zalo.Size += New Size(pic_zalo.Width * 0.1, pic_zalo.Height * 0.1)
    End Sub

    Private Sub pic_zalo_MouseLeave(sender As Object, e As EventArgs) Handles pic_zalo.MouseLeave
        pic_zalo.Size = initialSize
    End Sub

    Private Sub pic_youtube_MouseEnter(sender As Object, e As EventArgs) Handles pic_youtube.MouseEnter
        initialSize = pic_youtube.Size
        pic_youtube.Size += New Size(pic_youtube.Width * 0.1, pic_youtube.Height * 0.1)
    End Sub

    Private Sub pic_youtube_MouseLeave(sender As Object, e As EventArgs) Handles pic_youtube.MouseLeave
        pic_youtube.Size = initialSize
    End Sub

    Private Sub Pic_facebook_MouseEnter(sender As Object, e As EventArgs) Handles Pic_facebook.MouseEnter
        initialSize = Pic_facebook.Size
        Pic_facebook.Size += New Size(Pic_facebook.Width * 0.1, Pic_facebook.Height * 0.1)
    End Sub

    Private Sub Pic_facebook_MouseLeave(sender As Object, e As EventArgs) Handles Pic_facebook.MouseLeave
        Pic_facebook.Size = initialSize
    End Sub

End Class

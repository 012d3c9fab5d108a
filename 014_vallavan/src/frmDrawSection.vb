' Shows a section model kept in shared 1-based lists (axes, borders, spans with bottom and top bar
' data, supports) in five DataGridViews and lets the user edit it. The Relist methods copy list
' data into the grids with SYS_Load_File_Status_SAN raised, so every CellValueChanged handler
' returns at once and a refill is not read back as an edit. User edits go the other way: each
' handler writes the cell into the list, reruns the matching continuity or layout helpers, then
' calls GRAPHIC_Draw_Model_SAN. Grid row r always maps to list index r + 1. The buttons collect
' AutoCAD points, take X or Y according to SYS_SECTION_DIR, skip positions already listed, sort,
' and relist. A border change must be followed by span recalculation, automatic bar layout and
' refilling of the bar and span grids, in that order.
Imports Autodesk.AutoCAD.Geometry

Public Class frmDrawSection

    ''' <summary>
    ''' True from a MouseDown to the next MouseUp on the panel; Panel1_MouseMove moves the form only
    ''' while it is set.
    ''' </summary>
    Private drag As Boolean = False
    ''' <summary>
    ''' Screen position of the cursor at MouseDown. Subtracting it from the current cursor position
    ''' gives how far the mouse has moved.
    ''' </summary>
    Private dragCursor As Point
    ''' <summary>
    ''' Form location at MouseDown. Each move is computed from this start point, not from the
    ''' current location.
    ''' </summary>
    Private dragForm As Point
    ''' <summary>
    ''' Size of the hovered icon before it was enlarged. All four icons share this one field, so a
    ''' MouseLeave restores whatever the most recent MouseEnter stored.
    ''' </summary>
    Private initialSize As Size

    ''' <summary>
    ''' Stretches the form to the working-area width less 100 px and places it 50 px from the left,
    ''' which leaves equal margins. Example: a 1920 px working area gives a 1820 px form with 50 px
    ''' on each side. tabMain and picModel are then sized from the new width.
    ''' </summary>
    Private Sub Form_Resize()

        Me.Width = Screen.PrimaryScreen.WorkingArea.Width - 100
        Me.Left = 50
        ' Centres vertically. Example: with a 1040 px working area and a 600 px form, Top = 520 -
        ' 300 = 220.
        Me.Top = Screen.PrimaryScreen.WorkingArea.Height / 2 - Me.Height / 2

        With tabMain
            .Left = 5
            .Width = Me.Width - 15
        End With

        With picModel
            ' Reads tabMain's top and height, so tabMain has to be laid out first. The picture
            ' starts 5 px below the tabs and takes the remaining height less 35 px.
            .Top = tabMain.Top + tabMain.Height + 5
            .Left = 5
            .Width = Me.Width - 15
            .Height = Me.Height - .Top - 35

        End With


    End Sub
    ''' <summary>
    ''' Rebuilds dataGEO_Axis with one row per axis: the 1-based number, the label if there is one,
    ''' the value of Return_Section_Toa_Do_So_Voi_Goc for its A_Toa_Do, and the value of
    ''' Return_Section_Axis_Nhip for its index. Both numbers are shown truncated by Int.
    ''' </summary>
    Public Sub Relist_Axis()

        ' While this flag is True, dataGEO_Axis_CellValueChanged exits at once. Without it, each
        ' cell written below would be treated as a user edit and would rewrite the axis positions.
        SYS_Load_File_Status_SAN = True

        Dim i As Integer
        Dim dTOADO_AXIS As Decimal

        Dim AXIS_INFO As DATA_SECTION_AXIS_INFO

        With dataGEO_Axis

            .Rows.Clear()
            ' After Clear, setting RowCount creates exactly Data_Section_Axis_Num blank rows. With
            ' a count of zero the grid stays empty and the loop does not run.
            .RowCount = Data_Section_Axis_Num

            For i = 1 To Data_Section_Axis_Num
                ' List entry i goes to grid row i - 1. The edit handlers use the reverse mapping
                ' e.RowIndex + 1, so the two must stay in step.
                AXIS_INFO = Data_Section_Axis_List(i)

                dTOADO_AXIS = Return_Section_Toa_Do_So_Voi_Goc(AXIS_INFO.A_Toa_Do)

                .Item(0, i - 1).Value = i
                ' An axis with C_isHaveLabel False keeps an empty name cell, even if B_Label still
                ' holds an older text.
                If AXIS_INFO.C_isHaveLabel Then .Item(1, i - 1).Value = AXIS_INFO.B_Label
                ' Int rounds down: 1234.7 shows as 1234 and -2.5 as -3. Only the shown value is
                ' cut; the stored position is not changed.
                .Item(2, i - 1).Value = Int(dTOADO_AXIS)
                .Item(3, i - 1).Value = Int(Return_Section_Axis_Nhip(i))

            Next

        End With

        ' Lowered again so that later cell changes are handled as user edits.
        SYS_Load_File_Status_SAN = False

    End Sub
    ''' <summary>
    ''' Fills dataGEO_Border like Relist_Axis: number, position from
    ''' Return_Section_Toa_Do_So_Voi_Goc, the Return_Section_Border_Nhip value, and a text column
    ''' for B_Loai_Bien_Doc_Lap.
    ''' </summary>
    Public Sub Relist_Border()

        SYS_Load_File_Status_SAN = True

        Dim i As Integer
        Dim dTOADO_Border As Decimal

        With dataGEO_Border

            .Rows.Clear()
            .RowCount = Data_Section_Border_Num

            For i = 1 To Data_Section_Border_Num

                dTOADO_Border = Return_Section_Toa_Do_So_Voi_Goc(Data_Section_Border_List(i).A_Toa_Do)


                .Item(0, i - 1).Value = i
                .Item(1, i - 1).Value = Int(dTOADO_Border)
                .Item(2, i - 1).Value = Int(Return_Section_Border_Nhip(i))


                ' "BDL" or "---" are the texts that dataGEO_Border_CellValueChanged compares
                ' against "BDL". A change to either side has to keep them matching exactly.
                If Data_Section_Border_List(i).B_Loai_Bien_Doc_Lap Then
                    .Item(3, i - 1).Value = "BDL"
                Else
                    .Item(3, i - 1).Value = "---"

                End If

            Next


        End With

        SYS_Load_File_Status_SAN = False

    End Sub
    ''' <summary>
    ''' Fills dataGEO_Span with each span's index plus A_Thick and B_Dy from its A_GEO, both
    ''' truncated by Int. The row count follows Data_Section_Span_Num.
    ''' </summary>
    Public Sub Relist_Span()

        SYS_Load_File_Status_SAN = True

        Dim i As Integer
        Dim ii As DATA_SECTION_SPAN_GEO_INFO

        With dataGEO_Span

            .Rows.Clear()
            .RowCount = Data_Section_Span_Num

            For i = 1 To Data_Section_Span_Num

                ii = Data_Section_Span_List(i).A_GEO

                .Item(0, i - 1).Value = i                       'index
                .Item(1, i - 1).Value = Int(ii.A_Thick)         'chieu day san
                .Item(2, i - 1).Value = Int(ii.B_Dy)            'chenh cao san

            Next

        End With

        SYS_Load_File_Status_SAN = False

    End Sub
    ''' <summary>
    ''' One row per span: index, type text from Return_Section_Bar_Type_Bottom_Text_by_ID, then the
    ''' B_BAR group in columns 2-4 and the C_SNode group in columns 5-7.
    ''' dataBarBottom_CellValueChanged writes edits back using the same column numbers.
    ''' </summary>
    Public Sub Relist_Bar_Bottom()

        SYS_Load_File_Status_SAN = True

        Dim i As Integer

        Dim ii As DATA_SECTION_BAR_BOTTOM_INFO
        With dataBarBottom
            .Rows.Clear()
            .RowCount = Data_Section_Span_Num

            For i = 1 To Data_Section_Span_Num
                ii = Data_Section_Span_List(i).B_Bar_Bottom

                .Item(0, i - 1).Value = i

                'Type
                .Item(1, i - 1).Value = Return_Section_Bar_Type_Bottom_Text_by_ID(ii.A_Type)


                ' Type ID 1 leaves columns 2-7 blank, so that span shows only its number and type.
                ' Every other ID fills both groups.
                If ii.A_Type <> 1 Then

                    '-thep hang
                    .Item(2, i - 1).Value = ii.B_BAR.A_SH.Trim
                    .Item(3, i - 1).Value = ii.B_BAR.B_Fi
                    .Item(4, i - 1).Value = ii.B_BAR.C_A

                    '-thep Cham
                    .Item(5, i - 1).Value = ii.C_SNode.A_SH.Trim
                    .Item(6, i - 1).Value = ii.C_SNode.B_Fi
                    .Item(7, i - 1).Value = ii.C_SNode.C_A

                End If

            Next

        End With

        SYS_Load_File_Status_SAN = False

    End Sub
    ''' <summary>
    ''' Same idea for top bars, but with two sides. Columns 2-8 hold B_BarLeft: A_BAR text, B_Fi,
    ''' C_A and D_Lenght, then B_SNode text, B_Fi and C_A. Columns 9-15 hold C_BarRight in the same
    ''' order. dataBarTop_CellValueChanged relies on this layout.
    ''' </summary>
    Public Sub Relist_Bar_Top()

        SYS_Load_File_Status_SAN = True

        Dim i As Integer

        Dim ii As DATA_SECTION_BAR_TOP_INFO

        With dataBarTop

            .Rows.Clear()
            .RowCount = Data_Section_Span_Num

            For i = 1 To Data_Section_Span_Num


                ii = Data_Section_Span_List(i).C_Bar_Top

                'i
                .Item(0, i - 1).Value = i

                'Type
                .Item(1, i - 1).Value = Return_Section_Bar_Type_Top_Text_by_ID(ii.A_Type)

                If ii.A_Type <> 1 Then
                    ' Type IDs choose the sides shown. IDs 2, 3 and 5 fill the left columns; IDs 2
                    ' and 4 fill the right columns. So type 2 fills both sides, while ID 1 and any
                    ' unlisted ID leave both blank.
                    If ii.A_Type = 2 Or ii.A_Type = 3 Or ii.A_Type = 5 Then
                        '-thep hang
                        .Item(2, i - 1).Value = ii.B_BarLeft.A_BAR.A_SH.Trim
                        .Item(3, i - 1).Value = ii.B_BarLeft.A_BAR.B_Fi
                        .Item(4, i - 1).Value = ii.B_BarLeft.A_BAR.C_A
                        .Item(5, i - 1).Value = ii.B_BarLeft.A_BAR.D_Lenght

                        '-thep Cham
                        .Item(6, i - 1).Value = ii.B_BarLeft.B_SNode.A_SH.Trim
                        .Item(7, i - 1).Value = ii.B_BarLeft.B_SNode.B_Fi
                        .Item(8, i - 1).Value = ii.B_BarLeft.B_SNode.C_A

                    End If

                    If ii.A_Type = 2 Or ii.A_Type = 4 Then
                        '-thep hang
                        .Item(9, i - 1).Value = ii.C_BarRight.A_BAR.A_SH.Trim
                        .Item(10, i - 1).Value = ii.C_BarRight.A_BAR.B_Fi
                        .Item(11, i - 1).Value = ii.C_BarRight.A_BAR.C_A
                        .Item(12, i - 1).Value = ii.C_BarRight.A_BAR.D_Lenght

                        '-thep Cham
                        .Item(13, i - 1).Value = ii.C_BarRight.B_SNode.A_SH.Trim
                        .Item(14, i - 1).Value = ii.C_BarRight.B_SNode.B_Fi
                        .Item(15, i - 1).Value = ii.C_BarRight.B_SNode.C_A
                    End If

                End If

            Next

        End With

        SYS_Load_File_Status_SAN = False

    End Sub



    ''' <summary>
    ''' Turns off the system header style so that the custom header colour and centred alignment
    ''' take effect. The same three settings are applied to each of the five grids.
    ''' </summary>
    Private Sub frmDrawSection_Load(sender As Object, e As EventArgs) Handles Me.Load

        dataBarBottom.EnableHeadersVisualStyles = False
        dataBarBottom.ColumnHeadersDefaultCellStyle.BackColor = Color.MediumAquamarine
        dataBarBottom.ColumnHeadersDefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter

        dataBarTop.EnableHeadersVisualStyles = False
        dataBarTop.ColumnHeadersDefaultCellStyle.BackColor = Color.MediumAquamarine
        dataBarTop.ColumnHeadersDefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter

        dataGEO_Axis.EnableHeadersVisualStyles = False
        dataGEO_Axis.ColumnHeadersDefaultCellStyle.BackColor = Color.MediumAquamarine
        dataGEO_Axis.ColumnHeadersDefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter

        dataGEO_Border.EnableHeadersVisualStyles = False
        dataGEO_Border.ColumnHeadersDefaultCellStyle.BackColor = Color.MediumAquamarine
        dataGEO_Border.ColumnHeadersDefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter

        dataGEO_Span.EnableHeadersVisualStyles = False
        dataGEO_Span.ColumnHeadersDefaultCellStyle.BackColor = Color.MediumAquamarine
        dataGEO_Span.ColumnHeadersDefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter


    End Sub

    ''' <summary>
    ''' Both radio handlers run the same two checks, so the handler that fires last when the
    ''' selection moves leaves SYS_SECTION_DIR at 1 for X or 2 for Y. The point-import buttons read
    ''' this value to choose between a point's X and Y.
    ''' </summary>
    Private Sub radDIR_X_CheckedChanged(sender As Object, e As EventArgs) Handles radDIR_X.CheckedChanged
        If radDIR_X.Checked Then SYS_SECTION_DIR = 1
        If radDIR_Y.Checked Then SYS_SECTION_DIR = 2
    End Sub

    ''' <summary>
    ''' Mirror of radDIR_X_CheckedChanged. CheckedChanged fires on both buttons when the selection
    ''' switches, and either order ends with the same value.
    ''' </summary>
    Private Sub radDIR_Y_CheckedChanged(sender As Object, e As EventArgs) Handles radDIR_Y.CheckedChanged
        If radDIR_X.Checked Then SYS_SECTION_DIR = 1
        If radDIR_Y.Checked Then SYS_SECTION_DIR = 2
    End Sub

    ''' <summary>
    ''' Writes an edit on the border grid back to Data_Section_Border_List. Column 2 changes one
    ''' border's value and rebuilds all later positions; column 3 switches B_Loai_Bien_Doc_Lap and
    ''' rebuilds spans and bars. Other columns fall straight through to the span relist and the
    ''' redraw. Exceptions are caught and dropped.
    ''' </summary>
    Private Sub dataGEO_Border_CellValueChanged(sender As Object, e As DataGridViewCellEventArgs) Handles dataGEO_Border.CellValueChanged
        ' Returns at once for changes made by the Relist methods, which raise this flag while they
        ' refill the grids.
        If SYS_Load_File_Status_SAN Then Exit Sub
        Dim i As Integer

        Try
            With dataGEO_Border
                Select Case e.ColumnIndex
                    'SELECT CASE (TOA DO BO sung them-
                    Case 2
                        ' Val returns 0 for text that does not start with a number, so blank and
                        ' non-numeric entries are refused along with zero and negative ones.
                        If Val(.Item(2, e.RowIndex).Value) <= 0 Then
                            MsgBox("Giá trị nhập vào không hợp lệ!", MsgBoxStyle.Critical, "Thông báo !")
                            ' Writing the old value back raises this event again while the flag is
                            ' down. That second pass holds a valid number, goes through the Else
                            ' branch and recomputes positions with the unchanged value.
                            .Item(2, e.RowIndex).Value = Return_Section_Border_Nhip(e.RowIndex + 1)
                            Exit Sub
                        Else
                            ' Sized 0..N so it can be indexed 1..N like the list. Element 0 is not
                            ' used.
                            Dim dNHIP_X(Data_Section_Border_Num) As Decimal
                            For i = 1 To Data_Section_Border_Num
                                dNHIP_X(i) = Return_Section_Border_Nhip(i)
                            Next
                            ' Only the edited row's entry is replaced. Every other row keeps the
                            ' value Return_Section_Border_Nhip gives for it.
                            dNHIP_X(e.RowIndex + 1) = .Item(2, e.RowIndex).Value
                            ' Rebuilds positions as a running sum from border 1, which never
                            ' moves. Example: border 1 at 1000 with values 3000 and 4000 for rows
                            ' 2 and 3 gives 4000 and 8000. Changing row 2 to 3500 gives 4500 and
                            ' 8500, so every later border shifts by the same 500. Editing row 1's
                            ' value changes nothing, because the loop starts at 2.
                            For i = 2 To Data_Section_Border_Num
                                Data_Section_Border_List(i).A_Toa_Do = Data_Section_Border_List(i - 1).A_Toa_Do + dNHIP_X(i)
                            Next
                        End If

                    'Select case (thay doi bien doc lap
                    Case 3
                        ' Any text other than exactly "BDL" clears the flag, including the "---"
                        ' placeholder.
                        If dataGEO_Border.Item(e.ColumnIndex, e.RowIndex).Value = "BDL" Then
                            Data_Section_Border_List(e.RowIndex + 1).B_Loai_Bien_Doc_Lap = True
                        Else
                            Data_Section_Border_List(e.RowIndex + 1).B_Loai_Bien_Doc_Lap = False
                        End If
                        ' Order matters: spans are redetermined first, then bars are laid out on
                        ' them, and only then are both bar grids refilled from the new data.
                        Call Section_Xac_Dinh_Nhip_San()
                        Call Section_Tu_Dong_Bo_Tri_Thep()
                        Call Relist_Bar_Bottom()
                        Call Relist_Bar_Top()
                End Select
                ' Reached after every column except a refused value, which exits early. This keeps
                ' the span grid and the drawing in step with the border list.
                Call Relist_Span()
                Call GRAPHIC_Draw_Model_SAN()
            End With
        Catch ex As Exception

        End Try
    End Sub

    Private Sub dataGEO_Axis_CellContentClick(sender As Object, e As DataGridViewCellEventArgs) Handles dataGEO_Axis.CellContentClick

    End Sub

    ''' <summary>
    ''' Column 1 edits the axis label and column 3 its value. After either one, unless the value is
    ''' refused, the model is redrawn. Axis edits never touch spans, bars or the other grids.
    ''' </summary>
    Private Sub dataGEO_Axis_CellValueChanged(sender As Object, e As DataGridViewCellEventArgs) Handles dataGEO_Axis.CellValueChanged
        If SYS_Load_File_Status_SAN Then Exit Sub
        Dim i As Integer


        Try

            With dataGEO_Axis
                Select Case e.ColumnIndex
                    'SELECT CASE (doi ten truc-
                    Case 1
                        ' Convert.ToString turns an empty cell into an empty string, so clearing
                        ' the cell and typing only spaces both remove the label. B_Label keeps its
                        ' old text but is hidden through C_isHaveLabel.
                        If Convert.ToString(.Item(1, e.RowIndex).Value).Trim() <> "" Then
                            Data_Section_Axis_List(e.RowIndex + 1).C_isHaveLabel = True
                            Data_Section_Axis_List(e.RowIndex + 1).B_Label = .Item(1, e.RowIndex).Value
                        Else
                            Data_Section_Axis_List(e.RowIndex + 1).C_isHaveLabel = False
                        End If


                    'SELECT CASE (TOA DO BO sung them-
                    Case 3
                        ' Same rule as the border column: non-numeric, zero and negative values
                        ' are refused, and the old value is written back. Writing it back raises
                        ' this event again.
                        If Val(.Item(3, e.RowIndex).Value) <= 0 Then
                            MsgBox("Giá trị nhập vào không hợp lệ!", MsgBoxStyle.Critical, "Thông báo !")
                            .Item(3, e.RowIndex).Value = Return_Section_Axis_Nhip(e.RowIndex + 1)
                            Exit Sub
                        Else
                            Dim dNHIP_X(Data_Section_Axis_Num) As Decimal
                            For i = 1 To Data_Section_Axis_Num
                                dNHIP_X(i) = Return_Section_Axis_Nhip(i)
                            Next
                            dNHIP_X(e.RowIndex + 1) = .Item(3, e.RowIndex).Value
                            For i = 2 To Data_Section_Axis_Num
                                ' Running sum from axis 1, as in the border handler. Changing one
                                ' row moves that axis and every axis after it by the same amount,
                                ' and axis 1 never moves.
                                Data_Section_Axis_List(i).A_Toa_Do = Data_Section_Axis_List(i - 1).A_Toa_Do + dNHIP_X(i)
                            Next
                        End If
                End Select
            End With
            Call GRAPHIC_Draw_Model_SAN()
        Catch ex As Exception

        End Try

    End Sub

    Private Sub tabGEO_Click(sender As Object, e As EventArgs) Handles tabGEO.Click


    End Sub

    ''' <summary>
    ''' Sets SYS_FORM_SECTION_PAR_TAB to 1 for this tab (2 for tabBAR) before the redraw, so any use
    ''' of it during drawing sees the tab that was just entered.
    ''' </summary>
    Private Sub tabGEO_Enter(sender As Object, e As EventArgs) Handles tabGEO.Enter
        SYS_FORM_SECTION_PAR_TAB = 1
        Call GRAPHIC_Draw_Model_SAN()
    End Sub

    Private Sub tabBAR_Click(sender As Object, e As EventArgs) Handles tabBAR.Click

    End Sub

    Private Sub tabBAR_Enter(sender As Object, e As EventArgs) Handles tabBAR.Enter
        SYS_FORM_SECTION_PAR_TAB = 2
        Call GRAPHIC_Draw_Model_SAN()
    End Sub

    Private Sub picModel_Click(sender As Object, e As EventArgs) Handles picModel.Click



    End Sub

    Private Sub picModel_MouseClick(sender As Object, e As MouseEventArgs) Handles picModel.MouseClick
        ' Only the horizontal pixel position of the click is passed on; the vertical position is
        ' dropped.
        Call Section_Model_Pic_Click(e.X)
    End Sub


    Private Sub dataGEO_Span_CellContentClick(sender As Object, e As DataGridViewCellEventArgs) Handles dataGEO_Span.CellContentClick

    End Sub

    Private Sub dataGEO_Span_CellEndEdit(sender As Object, e As DataGridViewCellEventArgs) Handles dataGEO_Span.CellEndEdit

    End Sub

    ''' <summary>
    ''' iSPAN is the 1-based span for the edited row. cValue is the raw cell object, converted to a
    ''' number only where it is stored.
    ''' </summary>
    Private Sub dataGEO_Span_CellValueChanged(sender As Object, e As DataGridViewCellEventArgs) Handles dataGEO_Span.CellValueChanged
        If SYS_Load_File_Status_SAN Then Exit Sub
        'INDEX
        Try
            'infomation of current span CAD  
            Dim iSPAN As Integer : iSPAN = e.RowIndex + 1
            ' value of the data in this cell of dataGrid 
            Dim cValue As Object : cValue = dataGEO_Span.Item(e.ColumnIndex, e.RowIndex).Value
            'infomation of current span 
            Dim infSPAN_GEO As DATA_SECTION_SPAN_GEO_INFO : infSPAN_GEO = Data_Section_Span_List(iSPAN).A_GEO

            Select Case e.ColumnIndex

                'truong thong tin bien
                Case 1
                    'Kiem tra gia tri hop le
                    If Val(cValue) <= 0 Then
                        Form_Thong_Norlazo_Nhap_So_Lieu_Khong_Hop_Le()

                        ' A_Thick in the list is not written until after this check, so
                        ' infSPAN_GEO.A_Thick still holds the old thickness to put back.
                        dataGEO_Span.Item(e.ColumnIndex, e.RowIndex).Value = infSPAN_GEO.A_Thick 'tra lai gia tri truoc thay doi 
                        Exit Sub
                    End If
                    ' The cell object is converted to the field's type on assignment. If the
                    ' conversion fails, control goes to the Catch and the field is not changed.
                    Data_Section_Span_List(iSPAN).A_GEO.A_Thick = cValue
                    ' Rechecks bottom continuity for iSPAN - 1 and iSPAN, the two indices around
                    ' the edited span. For the first row, iSPAN - 1 is 0.
                    Call Section_Xet_Tinh_Lien_Tuc_Thep_Duoi(iSPAN - 1)
                    Call Section_Xet_Tinh_Lien_Tuc_Thep_Duoi(iSPAN)

                'truong thong tin truc mat cat
                Case 2


                    ' B_Dy takes Val of the cell with no range check. Zero and negative values are
                    ' accepted, and non-numeric text becomes 0.
                    Data_Section_Span_List(iSPAN).A_GEO.B_Dy = Val(cValue)

                    ' A B_Dy change rechecks both top and bottom continuity around the span, while
                    ' a thickness change rechecks only the bottom.
                    Call Section_Xet_Tinh_Lien_Tuc_Thep_Tren(iSPAN - 1)
                    Call Section_Xet_Tinh_Lien_Tuc_Thep_Tren(iSPAN)
                    Call Section_Xet_Tinh_Lien_Tuc_Thep_Duoi(iSPAN - 1)
                    Call Section_Xet_Tinh_Lien_Tuc_Thep_Duoi(iSPAN)
            End Select

            Call GRAPHIC_Draw_Model_SAN()
        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Columns match Relist_Bar_Bottom: 1 is the type, 2-4 are the B_BAR text, B_Fi and C_A, and
    ''' 5-7 the same for C_SNode. On any exception the user is warned and the whole grid is refilled
    ''' from the list, which discards the bad cell.
    ''' </summary>
    Private Sub dataBarBottom_CellValueChanged(sender As Object, e As DataGridViewCellEventArgs) Handles dataBarBottom.CellValueChanged
        If SYS_Load_File_Status_SAN Then Exit Sub
        'INDEX
        Try
            'infomation of current span CAD  
            Dim iSPAN As Integer : iSPAN = e.RowIndex + 1
            ' value of the data in this cell of dataGrid 
            Dim cValue As Object : cValue = dataBarBottom.Item(e.ColumnIndex, e.RowIndex).Value
            'infomation of current span 
            Dim infBAR_BOT As DATA_SECTION_BAR_BOTTOM_INFO : infBAR_BOT = Data_Section_Span_List(iSPAN).B_Bar_Bottom

            Select Case e.ColumnIndex

                'truong thong tin bien
                Case 1
                    ' The shown type text is turned back into an ID. The grid is then refilled,
                    ' because a new type can show or blank the bar columns.
                    Data_Section_Span_List(iSPAN).B_Bar_Bottom.A_Type = Return_Section_Bar_Type_Bottom_ID_by_Text(cValue)
                    Call Section_Xet_Tinh_Lien_Tuc_Thep_Duoi(iSPAN - 1)
                    Call Section_Xet_Tinh_Lien_Tuc_Thep_Duoi(iSPAN)
                    Call Relist_Bar_Bottom()
                    ' Relist cleared every row, so the edited row is selected again through its
                    ' column 0 cell.
                    dataBarBottom.Item(0, e.RowIndex).Selected = True


                'truong thong tin bien
                Case 2
                    ' An emptied text cell is stored as "?" rather than as an empty value.
                    If cValue = "" Then cValue = "?"
                    Data_Section_Span_List(iSPAN).B_Bar_Bottom.B_BAR.A_SH = cValue

                'truong thong tin bien
                Case 3
                    'Kiem tra gia tri hop le
                    If Val(cValue) <= 0 Then
                        Form_Thong_Norlazo_Nhap_So_Lieu_Khong_Hop_Le()

                        ' Puts the old B_Fi back. The reassignment raises this event again with a
                        ' valid value, which is stored unchanged.
                        dataBarBottom.Item(e.ColumnIndex, e.RowIndex).Value = infBAR_BOT.B_BAR.B_Fi 'tra lai gia tri truoc thay doi 
                        Exit Sub
                    End If
                    Data_Section_Span_List(iSPAN).B_Bar_Bottom.B_BAR.B_Fi = cValue
                    ' Only the main group's B_Fi and C_A trigger the bottom continuity recheck.
                    ' The C_SNode columns and the text columns only redraw.
                    Call Section_Xet_Tinh_Lien_Tuc_Thep_Duoi(iSPAN - 1)
                    Call Section_Xet_Tinh_Lien_Tuc_Thep_Duoi(iSPAN)

                'truong thong tin bien
                Case 4
                    'Kiem tra gia tri hop le
                    If Val(cValue) <= 0 Then
                        Form_Thong_Norlazo_Nhap_So_Lieu_Khong_Hop_Le()

                        dataBarBottom.Item(e.ColumnIndex, e.RowIndex).Value = infBAR_BOT.B_BAR.C_A 'tra lai gia tri truoc thay doi 
                        Exit Sub
                    End If
                    Data_Section_Span_List(iSPAN).B_Bar_Bottom.B_BAR.C_A = cValue
                    Call Section_Xet_Tinh_Lien_Tuc_Thep_Duoi(iSPAN - 1)
                    Call Section_Xet_Tinh_Lien_Tuc_Thep_Duoi(iSPAN)

                'truong thong tin bien
                Case 5
                    If cValue = "" Then cValue = "?"
                    Data_Section_Span_List(iSPAN).B_Bar_Bottom.C_SNode.A_SH = cValue

                    'truong thong tin bien
                Case 6
                    'Kiem tra gia tri hop le
                    If Val(cValue) <= 0 Then
                        Form_Thong_Norlazo_Nhap_So_Lieu_Khong_Hop_Le()

                        dataBarBottom.Item(e.ColumnIndex, e.RowIndex).Value = infBAR_BOT.C_SNode.B_Fi 'tra lai gia tri truoc thay doi 
                        Exit Sub
                    End If
                    Data_Section_Span_List(iSPAN).B_Bar_Bottom.C_SNode.B_Fi = cValue


                    'truong thong tin bien
                Case 7
                    'Kiem tra gia tri hop le
                    If Val(cValue) <= 0 Then
                        Form_Thong_Norlazo_Nhap_So_Lieu_Khong_Hop_Le()

                        dataBarBottom.Item(e.ColumnIndex, e.RowIndex).Value = infBAR_BOT.C_SNode.C_A 'tra lai gia tri truoc thay doi 
                        Exit Sub
                    End If
                    Data_Section_Span_List(iSPAN).B_Bar_Bottom.C_SNode.C_A = cValue

            End Select

            Call GRAPHIC_Draw_Model_SAN()
        Catch ex As Exception
            Form_Thong_Norlazo_Nhap_So_Lieu_Khong_Hop_Le()
            Call Relist_Bar_Bottom()
        End Try
    End Sub

    Private Sub dataBarTop_CellContentClick(sender As Object, e As DataGridViewCellEventArgs) Handles dataBarTop.CellContentClick

    End Sub

    ''' <summary>
    ''' Columns match Relist_Bar_Top: 1 is the type, 2-8 write to B_BarLeft and 9-15 to C_BarRight.
    ''' Refused values are written back, which raises the event again. An exception warns the user
    ''' and refills the grid.
    ''' </summary>
    Private Sub dataBarTop_CellValueChanged(sender As Object, e As DataGridViewCellEventArgs) Handles dataBarTop.CellValueChanged
        If SYS_Load_File_Status_SAN Then Exit Sub
        'INDEX
        Try
            'infomation of current span CAD  
            Dim iSPAN As Integer : iSPAN = e.RowIndex + 1
            ' value of the data in this cell of dataGrid 
            Dim cValue As Object : cValue = dataBarTop.Item(e.ColumnIndex, e.RowIndex).Value
            'infomation of current span 
            Dim infBAR_TOP As DATA_SECTION_BAR_TOP_INFO : infBAR_TOP = Data_Section_Span_List(iSPAN).C_Bar_Top

            Select Case e.ColumnIndex

                'truong thong tin bien
                Case 1
                    ' As with bottom bars, the type text becomes an ID and the grid is refilled,
                    ' because the type decides which side's columns are shown.
                    Data_Section_Span_List(iSPAN).C_Bar_Top.A_Type = Return_Section_Bar_Type_Top_ID_by_Text(cValue)
                    Call Section_Xet_Tinh_Lien_Tuc_Thep_Tren(iSPAN - 1)
                    Call Section_Xet_Tinh_Lien_Tuc_Thep_Tren(iSPAN)
                    Call Relist_Bar_Top()
                    dataBarTop.Item(0, e.RowIndex).Selected = True

                'truong thong tin bien
                Case 2
                    If cValue = "" Then cValue = "?"
                    Data_Section_Span_List(iSPAN).C_Bar_Top.B_BarLeft.A_BAR.A_SH = cValue


                'truong thong tin bien
                Case 3
                    'Kiem tra gia tri hop le
                    If Val(cValue) <= 0 Then
                        Form_Thong_Norlazo_Nhap_So_Lieu_Khong_Hop_Le()

                        dataBarTop.Item(e.ColumnIndex, e.RowIndex).Value = infBAR_TOP.B_BarLeft.A_BAR.B_Fi 'tra lai gia tri truoc thay doi 
                        Exit Sub
                    End If
                    Data_Section_Span_List(iSPAN).C_Bar_Top.B_BarLeft.A_BAR.B_Fi = cValue
                    ' Diameter and spacing edits on either side recheck top continuity for iSPAN -
                    ' 1 and iSPAN. Length, node and text columns only redraw.
                    Call Section_Xet_Tinh_Lien_Tuc_Thep_Tren(iSPAN - 1)
                    Call Section_Xet_Tinh_Lien_Tuc_Thep_Tren(iSPAN)

                'truong thong tin bien
                Case 4
                    'Kiem tra gia tri hop le
                    If Val(cValue) <= 0 Then
                        Form_Thong_Norlazo_Nhap_So_Lieu_Khong_Hop_Le()

                        dataBarTop.Item(e.ColumnIndex, e.RowIndex).Value = infBAR_TOP.B_BarLeft.A_BAR.C_A 'tra lai gia tri truoc thay doi 
                        Exit Sub
                    End If
                    Data_Section_Span_List(iSPAN).C_Bar_Top.B_BarLeft.A_BAR.C_A = cValue
                    Call Section_Xet_Tinh_Lien_Tuc_Thep_Tren(iSPAN - 1)
                    Call Section_Xet_Tinh_Lien_Tuc_Thep_Tren(iSPAN)


                'truong thong tin bien
                Case 5
                    'Kiem tra gia tri hop le
                    If Val(cValue) <= 0 Then
                        Form_Thong_Norlazo_Nhap_So_Lieu_Khong_Hop_Le()

                        ' D_Lenght follows the same rule as diameter and spacing: it must be a
                        ' positive number, or the old value is restored.
                        dataBarTop.Item(e.ColumnIndex, e.RowIndex).Value = infBAR_TOP.B_BarLeft.A_BAR.D_Lenght 'tra lai gia tri truoc thay doi 
                        Exit Sub
                    End If
                    Data_Section_Span_List(iSPAN).C_Bar_Top.B_BarLeft.A_BAR.D_Lenght = cValue


                    'truong thong tin bien
                Case 6
                    If cValue = "" Then cValue = "?"
                    Data_Section_Span_List(iSPAN).C_Bar_Top.B_BarLeft.B_SNode.A_SH = cValue


                    'truong thong tin bien
                Case 7
                    'Kiem tra gia tri hop le
                    If Val(cValue) <= 0 Then
                        Form_Thong_Norlazo_Nhap_So_Lieu_Khong_Hop_Le()

                        dataBarTop.Item(e.ColumnIndex, e.RowIndex).Value = infBAR_TOP.B_BarLeft.B_SNode.B_Fi 'tra lai gia tri truoc thay doi 
                        Exit Sub
                    End If
                    Data_Section_Span_List(iSPAN).C_Bar_Top.B_BarLeft.B_SNode.B_Fi = cValue


                    'truong thong tin bien
                Case 8
                    'Kiem tra gia tri hop le
                    If Val(cValue) <= 0 Then
                        Form_Thong_Norlazo_Nhap_So_Lieu_Khong_Hop_Le()

                        dataBarTop.Item(e.ColumnIndex, e.RowIndex).Value = infBAR_TOP.B_BarLeft.B_SNode.C_A 'tra lai gia tri truoc thay doi 
                        Exit Sub
                    End If
                    Data_Section_Span_List(iSPAN).C_Bar_Top.B_BarLeft.B_SNode.C_A = cValue


                'truong thong tin bien
                Case 9
                    If cValue = "" Then cValue = "?"
                    Data_Section_Span_List(iSPAN).C_Bar_Top.C_BarRight.A_BAR.A_SH = cValue


                'truong thong tin bien
                Case 10
                    'Kiem tra gia tri hop le
                    If Val(cValue) <= 0 Then
                        Form_Thong_Norlazo_Nhap_So_Lieu_Khong_Hop_Le()

                        dataBarTop.Item(e.ColumnIndex, e.RowIndex).Value = infBAR_TOP.C_BarRight.A_BAR.B_Fi 'tra lai gia tri truoc thay doi 
                        Exit Sub
                    End If
                    Data_Section_Span_List(iSPAN).C_Bar_Top.C_BarRight.A_BAR.B_Fi = cValue
                    Call Section_Xet_Tinh_Lien_Tuc_Thep_Tren(iSPAN - 1)
                    Call Section_Xet_Tinh_Lien_Tuc_Thep_Tren(iSPAN)

                'truong thong tin bien
                Case 11
                    'Kiem tra gia tri hop le
                    If Val(cValue) <= 0 Then
                        Form_Thong_Norlazo_Nhap_So_Lieu_Khong_Hop_Le()

                        dataBarTop.Item(e.ColumnIndex, e.RowIndex).Value = infBAR_TOP.C_BarRight.A_BAR.C_A 'tra lai gia tri truoc thay doi 
                        Exit Sub
                    End If
                    Data_Section_Span_List(iSPAN).C_Bar_Top.C_BarRight.A_BAR.C_A = cValue
                    Call Section_Xet_Tinh_Lien_Tuc_Thep_Tren(iSPAN - 1)
                    Call Section_Xet_Tinh_Lien_Tuc_Thep_Tren(iSPAN)

                'truong thong tin bien
                Case 12
                    'Kiem tra gia tri hop le
                    If Val(cValue) <= 0 Then
                        Form_Thong_Norlazo_Nhap_So_Lieu_Khong_Hop_Le()

                        dataBarTop.Item(e.ColumnIndex, e.RowIndex).Value = infBAR_TOP.C_BarRight.A_BAR.D_Lenght 'tra lai gia tri truoc thay doi 
                        Exit Sub
                    End If
                    Data_Section_Span_List(iSPAN).C_Bar_Top.C_BarRight.A_BAR.D_Lenght = cValue

                'truong thong tin bien
                Case 13
                    If cValue = "" Then cValue = "?"
                    Data_Section_Span_List(iSPAN).C_Bar_Top.C_BarRight.B_SNode.A_SH = cValue

                'truong thong tin bien
                Case 14
                    'Kiem tra gia tri hop le
                    If Val(cValue) <= 0 Then
                        Form_Thong_Norlazo_Nhap_So_Lieu_Khong_Hop_Le()

                        dataBarTop.Item(e.ColumnIndex, e.RowIndex).Value = infBAR_TOP.C_BarRight.B_SNode.B_Fi 'tra lai gia tri truoc thay doi 
                        Exit Sub
                    End If
                    Data_Section_Span_List(iSPAN).C_Bar_Top.C_BarRight.B_SNode.B_Fi = cValue

                   'truong thong tin bien
                Case 15
                    'Kiem tra gia tri hop le
                    If Val(cValue) <= 0 Then
                        Form_Thong_Norlazo_Nhap_So_Lieu_Khong_Hop_Le()

                        dataBarTop.Item(e.ColumnIndex, e.RowIndex).Value = infBAR_TOP.C_BarRight.B_SNode.C_A 'tra lai gia tri truoc thay doi 
                        Exit Sub
                    End If
                    Data_Section_Span_List(iSPAN).C_Bar_Top.C_BarRight.B_SNode.C_A = cValue

            End Select

            Call GRAPHIC_Draw_Model_SAN()
        Catch ex As Exception
            ' A failed conversion in any column shows the warning and refills dataBarTop, which
            ' restores every cell from the list.
            Form_Thong_Norlazo_Nhap_So_Lieu_Khong_Hop_Le()
            Call Relist_Bar_Top()
        End Try
    End Sub

#Region "MENU BAR"

    ''' <summary>
    ''' Ends the drag, so further mouse moves leave the form where it is.
    ''' </summary>
    Private Sub Panel1_MouseUp(sender As Object, e As MouseEventArgs)
        drag = False
    End Sub
    Private Sub Panel1_MouseMove(sender As Object, e As MouseEventArgs)
        Dim screenWidth As Integer = SystemInformation.VirtualScreen.Width
        Dim screenHeight As Integer = SystemInformation.VirtualScreen.Height

        If drag = True Then
            Dim mousePos As Point = System.Windows.Forms.Cursor.Position
            ' diff is how far the cursor has moved since MouseDown. Adding it to dragForm gives
            ' the new form location.
            Dim diff As Point = Point.Subtract(mousePos, New Size(dragCursor))
            Dim formNewPos As Point = Point.Add(dragForm, New Size(diff))

            ' Clamps the form to the virtual screen. Example: a width of 1920, a form 1820 wide
            ' and a target X of 200 give 200 + 1820 > 1920, so X becomes 100.
            If formNewPos.X < 0 Then
                formNewPos.X = 0
            End If

            If formNewPos.Y < 0 Then
                formNewPos.Y = 0
            End If

            If formNewPos.X + Me.Width > screenWidth Then
                formNewPos.X = screenWidth - Me.Width
            End If

            If formNewPos.Y + Me.Height > screenHeight Then
                formNewPos.Y = screenHeight - Me.Height
            End If

            Me.Location = formNewPos
        End If

    End Sub
    ''' <summary>
    ''' Records the cursor and form positions that every later move is measured from.
    ''' </summary>
    Private Sub Panel1_MouseDown(sender As Object, e As MouseEventArgs)
        drag = True ' Sets the variable drag to true.
        dragCursor = System.Windows.Forms.Cursor.Position
        dragForm = Me.Location
    End Sub

#End Region

#Region "Events Form, Btn"


    Private Sub btnThuNho_Click(sender As Object, e As EventArgs)
        Call Section_ViewAutoCAD()
    End Sub
    Private Sub btnDong_Click(sender As Object, e As EventArgs)
        Me.Close()
    End Sub
#End Region

#Region "TAB GEO   "

#Region "Action Button: GEO - Chiều dày sàn mặc định"

    ''' <summary>
    ''' Applies the thickness typed in txtGEO_Chieu_Day_San_Mac_Dinh to every span at once. Val
    ''' turns non-numeric text into 0, which is refused like any value at or below zero.
    ''' </summary>
    Private Sub Button5_Click(sender As Object, e As EventArgs) Handles Button5.Click
        Dim dBEAM_TICK As Decimal : dBEAM_TICK = Val(txtGEO_Chieu_Day_San_Mac_Dinh.Text)

        If dBEAM_TICK <= 0 Then
            Call Form_Thong_Norlazo_Nhap_So_Lieu_Khong_Hop_Le()
            Exit Sub
        End If

        'Reset seting tuong tu menu CAD
        Dim iCOUNT As Integer
        For iCOUNT = 1 To Data_Section_Span_Num
            Data_Section_Span_List(iCOUNT).A_GEO.A_Thick = dBEAM_TICK
        Next

        'Update to dataGEO_Span (INSIDE CAD version)
        Call Relist_Span()

        ' Rechecks bottom continuity for indices 1 to N - 1 only. With a single span the loop does
        ' not run.
        For iCOUNT = 1 To Data_Section_Span_Num - 1
            Call Section_Xet_Tinh_Lien_Tuc_Thep_Duoi(iCOUNT)
        Next

        Call GRAPHIC_Draw_Model_SAN()


    End Sub

#End Region

#Region "Chọn nhanh trục và biên dầm"
    ''' <summary>
    ''' Reads points grouped by the configured layers into axis and border candidates. Each
    ''' coordinate not already listed is added, then the lists are sorted and the grids refilled. At
    ''' least one layer in Data_Section_Layer_List is required.
    ''' </summary>
    Private Sub Button6_Click(sender As Object, e As EventArgs) Handles Button6.Click

        Dim ii As Integer, iii As Integer
        Dim ternar As Autodesk.AutoCAD.Geometry.Point3d
        Dim dTOA_DO As Decimal
        Dim bDA_CO As Boolean

        If Data_Section_Layer_Num = 0 Then
            MsgBox("Chưa thiết lập Layer cho chế độ chọn nhanh!", MsgBoxStyle.Information, "Thông báo !")
            Exit Sub
        End If

        Dim POINTARRAY_Axis As ArrayList
        Dim POINTARRAY_Border As ArrayList

        POINTARRAY_Axis = New ArrayList
        POINTARRAY_Border = New ArrayList

        'lay du lieu tu cursus
        Call Section_Phan_Nhom_Diem_Tu_Tap_Hop_Chon_Theo_Layer(POINTARRAY_Axis, POINTARRAY_Border)

        ' One axis point is enough to add axes, while borders are taken only when at least two
        ' points come back.
        If POINTARRAY_Axis.Count > 0 Then

            For ii = 1 To POINTARRAY_Axis.Count
                ternar = POINTARRAY_Axis.Item(ii - 1)
                dTOA_DO = ternar.X

                If SYS_SECTION_DIR = 2 Then
                    dTOA_DO = ternar.Y
                End If

                bDA_CO = False

                For iii = 1 To Data_Section_Axis_Num
                    ' Duplicates are found only by exact equality with a stored position, so
                    ' coordinates that differ by any fraction become separate entries.
                    If Data_Section_Axis_List(iii).A_Toa_Do = dTOA_DO Then
                        bDA_CO = True
                        Exit For
                    End If
                Next

                If bDA_CO = False Then
                    Data_Section_Axis_Num = Data_Section_Axis_Num + 1
                    ' ReDim Preserve grows the 1-based array by one slot and keeps the existing
                    ' entries. Only A_Toa_Do of the new entry is set here.
                    ReDim Preserve Data_Section_Axis_List(Data_Section_Axis_Num)
                    Data_Section_Axis_List(Data_Section_Axis_Num).A_Toa_Do = dTOA_DO
                End If


            Next

            ' New positions were appended at the end, so the list has to be sorted before it is
            ' shown.
            Call Section_Sap_Xep_Lai_Truc_Theo_Toan_Do()
            Call Relist_Axis()

        End If

        If POINTARRAY_Border.Count > 1 Then

            For ii = 1 To POINTARRAY_Border.Count
                ternar = POINTARRAY_Border.Item(ii - 1)
                dTOA_DO = ternar.X

                If SYS_SECTION_DIR = 2 Then
                    dTOA_DO = ternar.Y
                End If

                bDA_CO = False

                For iii = 1 To Data_Section_Border_Num
                    If Data_Section_Border_List(iii).A_Toa_Do = dTOA_DO Then
                        bDA_CO = True
                        Exit For
                    End If
                Next

                If bDA_CO = False Then
                    Data_Section_Border_Num = Data_Section_Border_Num + 1
                    ReDim Preserve Data_Section_Border_List(Data_Section_Border_Num)
                    Data_Section_Border_List(Data_Section_Border_Num).A_Toa_Do = dTOA_DO
                End If


            Next

            Call Section_Sap_Xep_Lai_Border_Theo_Toan_Do()
            Call Relist_Border()

            ' Same order as a BDL change in the border grid: spans, bar layout, bar grids, then
            ' the span grid.
            Call Section_Xac_Dinh_Nhip_San()
            Call Section_Tu_Dong_Bo_Tri_Thep()
            Call Relist_Bar_Bottom()
            Call Relist_Bar_Top()
            Call Relist_Span()
        End If

        Call GRAPHIC_Draw_Model_SAN()
        '-------------
        Me.Show()

    End Sub
#End Region

#Region "Tạo mặt cắt, cài đặt layer, vẽ mặt cắt"
    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        Call Project_Section_New()
    End Sub

    ''' <summary>
    ''' Loads every layer name into both combo boxes of frmThiet_Lap_Che_Do_Chon_Nhanh1. The saved
    ''' layers are split by B_Type_ID: 1 goes to the axis list and every other value to the border
    ''' list.
    ''' </summary>
    Private Sub Button2_Click(sender As Object, e As EventArgs) Handles Button2.Click
        With frmThiet_Lap_Che_Do_Chon_Nhanh1
            Dim arrLAYER As ArrayList = Return_LayerName_Array()

            .cboLAYER_AXIS.Items.Clear()
            .cboLAYER_BORDER.Items.Clear()

            Dim oLAYER As Object
            For Each oLAYER In arrLAYER
                .cboLAYER_AXIS.Items.Add(oLAYER)
                .cboLAYER_BORDER.Items.Add(oLAYER)
            Next

            ' Both combos get the same items, so checking the axis combo's count is enough before
            ' selecting the first entry in each.
            If .cboLAYER_AXIS.Items.Count > 0 Then
                .cboLAYER_AXIS.SelectedIndex = 0
                .cboLAYER_BORDER.SelectedIndex = 0
            End If

            .lstLAYER_Axis.Items.Clear()
            .lstLAYER_Border.Items.Clear()

            Dim iLAYER As Integer
            For iLAYER = 1 To Data_Section_Layer_Num
                If Data_Section_Layer_List(iLAYER).B_Type_ID = 1 Then
                    .lstLAYER_Axis.Items.Add(Data_Section_Layer_List(iLAYER).A_Label.Trim)
                Else
                    .lstLAYER_Border.Items.Add(Data_Section_Layer_List(iLAYER).A_Label.Trim)
                End If
            Next

            ' Opened modally; this handler does not read the dialog result.
            .ShowDialog()
        End With
    End Sub

    Private Sub Button4_Click(sender As Object, e As EventArgs) Handles Button4.Click
        Call Draw_Section_SAN()
    End Sub
#End Region

#Region "Thêm, xóa trục và biên dầm"
    ''' <summary>
    ''' Asks frmDrawSection_OPER1 how to collect points. It hides this form while the user works in
    ''' the drawing, then adds any new axis positions.
    ''' </summary>
    Private Sub Button8_Click(sender As Object, e As EventArgs) Handles Button8.Click
        Dim arrPOINT As ArrayList = New ArrayList

        If frmDrawSection_OPER1.ShowDialog() = System.Windows.Forms.DialogResult.Cancel Then Exit Sub

        ' Reset before picking. If it is True after the chosen routine returns, the collected
        ' points are ignored.
        SYS_GET_OUT_SAN = False
        Me.Hide()

        ' SYS_DIALOG_RESULT_INTEGER_1 picks the source: 1 uses Get_Point_SAN_Array_SAN, 2 uses
        ' Return_Section_Cac_Diem_Tu_Tap_Hop_Line_Duoc_Chon. For 3 or any other value nothing is
        ' collected and arrPOINT stays empty.
        Select Case SYS_DIALOG_RESULT_INTEGER_1
            Case 1
                arrPOINT = Get_Point_SAN_Array_SAN("Chọn các điểm: ")
            Case 2
                arrPOINT = Return_Section_Cac_Diem_Tu_Tap_Hop_Line_Duoc_Chon()
            Case 3
        End Select

        If Not SYS_GET_OUT_SAN Then
            Dim ii As Integer, iii As Integer
            For ii = 1 To arrPOINT.Count
                Dim ternar As Autodesk.AutoCAD.Geometry.Point3d
                Dim dTOA_DO As Decimal
                Dim bDA_CO As Boolean

                ' Items are unboxed as Point3d. X is used when SYS_SECTION_DIR is 1 and Y when it
                ' is 2.
                ternar = arrPOINT.Item(ii - 1)
                dTOA_DO = ternar.X

                If SYS_SECTION_DIR = 2 Then
                    dTOA_DO = ternar.Y
                End If

                bDA_CO = False

                For iii = 1 To Data_Section_Axis_Num
                    If Data_Section_Axis_List(iii).A_Toa_Do = dTOA_DO Then
                        bDA_CO = True
                        Exit For
                    End If
                Next

                If bDA_CO = False Then
                    Data_Section_Axis_Num = Data_Section_Axis_Num + 1
                    ReDim Preserve Data_Section_Axis_List(Data_Section_Axis_Num)
                    Data_Section_Axis_List(Data_Section_Axis_Num).A_Toa_Do = dTOA_DO
                End If
            Next

            Call Section_Sap_Xep_Lai_Truc_Theo_Toan_Do()
            Call Relist_Axis()
            Call GRAPHIC_Draw_Model_SAN()
        End If

        ' The form is shown again whether or not points were added. A cancelled dialog exits
        ' before Hide, so it needs no Show.
        Me.Show()
    End Sub

    ''' <summary>
    ''' After confirmation, clears the axes by setting the count to zero. The array keeps its size,
    ''' and later additions ReDim up from the zero count.
    ''' </summary>
    Private Sub Button7_Click(sender As Object, e As EventArgs) Handles Button7.Click
        If MsgBox("Bạn muốn xóa hết danh sách?", MsgBoxStyle.OkCancel Or MsgBoxStyle.Question, "Thông báo") = MsgBoxResult.Cancel Then Exit Sub

        Data_Section_Axis_Num = 0
        dataGEO_Axis.Rows.Clear()

        Call GRAPHIC_Draw_Model_SAN()
    End Sub

    ''' <summary>
    ''' Same collection flow as Button8 but for borders. It also redetermines spans and bar layout
    ''' and then refills every dependent grid, in the same order as the border edits.
    ''' </summary>
    Private Sub Button10_Click(sender As Object, e As EventArgs) Handles Button10.Click
        Dim arrPOINT As ArrayList = New ArrayList

        If frmDrawSection_OPER1.ShowDialog() = System.Windows.Forms.DialogResult.Cancel Then Exit Sub

        SYS_GET_OUT_SAN = False
        Me.Hide()

        Select Case SYS_DIALOG_RESULT_INTEGER_1
            Case 1
                arrPOINT = Get_Point_SAN_Array_SAN("Chọn các điểm: ")
            Case 2
                arrPOINT = Return_Section_Cac_Diem_Tu_Tap_Hop_Line_Duoc_Chon()
            Case 3
        End Select

        If Not SYS_GET_OUT_SAN Then
            Dim ii As Integer, iii As Integer
            For ii = 1 To arrPOINT.Count
                Dim ternar As Autodesk.AutoCAD.Geometry.Point3d
                Dim dTOA_DO As Decimal
                Dim bDA_CO As Boolean

                ternar = arrPOINT.Item(ii - 1)
                dTOA_DO = ternar.X

                If SYS_SECTION_DIR = 2 Then
                    dTOA_DO = ternar.Y
                End If

                bDA_CO = False

                For iii = 1 To Data_Section_Border_Num
                    If Data_Section_Border_List(iii).A_Toa_Do = dTOA_DO Then
                        bDA_CO = True
                        Exit For
                    End If
                Next

                If bDA_CO = False Then
                    Data_Section_Border_Num = Data_Section_Border_Num + 1
                    ReDim Preserve Data_Section_Border_List(Data_Section_Border_Num)
                    Data_Section_Border_List(Data_Section_Border_Num).A_Toa_Do = dTOA_DO
                End If
            Next

            Call Section_Sap_Xep_Lai_Border_Theo_Toan_Do()
            Call Relist_Border()

            Call Section_Xac_Dinh_Nhip_San()
            Call Section_Tu_Dong_Bo_Tri_Thep()
            Call Relist_Bar_Bottom()
            Call Relist_Bar_Top()
            Call Relist_Span()
            Call GRAPHIC_Draw_Model_SAN()
        End If

        Me.Show()
    End Sub

    ''' <summary>
    ''' Clears borders and spans together, resetting both counts and grids. The bar grids are left
    ''' as they are.
    ''' </summary>
    Private Sub Button9_Click(sender As Object, e As EventArgs) Handles Button9.Click
        If MsgBox("Bạn muốn xóa hết danh sách?", MsgBoxStyle.OkCancel Or MsgBoxStyle.Question, "Thông báo") = MsgBoxResult.Cancel Then Exit Sub

        Data_Section_Border_Num = 0
        Data_Section_Span_Num = 0
        dataGEO_Border.Rows.Clear()
        dataGEO_Span.Rows.Clear()

        Call GRAPHIC_Draw_Model_SAN()
    End Sub
#End Region

#End Region


#Region "TAB BAR "
    ''' <summary>
    ''' Toggles D_Thep_Duoi_Lien_Tuc on the support picked in the drawing, which requires selection
    ''' mode 4. Object IDs 1 and Data_Section_Span_Num exit silently, so with 4 spans only supports
    ''' 2 and 3 can be toggled. Turning the flag off always succeeds. Turning it on needs equal B_Fi
    ''' and C_A for the bottom main bars of spans iSUPPORT and iSUPPORT + 1.
    ''' </summary>
    Private Sub Button11_Click(sender As Object, e As EventArgs) Handles Button11.Click
        If SYS_GRAPHIC_Select_Mode_ID <> 4 Then
            MsgBox("Chưa chọn gối (Click chọn dưới hình)", MsgBoxStyle.Information, "Thông báo!")
            Exit Sub
        Else
            If SYS_GRAPHIC_Select_Object_ID = 1 Or SYS_GRAPHIC_Select_Object_ID = Data_Section_Span_Num Then Exit Sub

            Dim iSUPPORT As Integer : iSUPPORT = SYS_GRAPHIC_Select_Object_ID

            With Data_Section_Support_List(iSUPPORT)
                'update to CAD INFO
                If Data_Section_Support_List(iSUPPORT).D_Thep_Duoi_Lien_Tuc Then
                    .D_Thep_Duoi_Lien_Tuc = False
                Else
                    'kiem tra he so rai thep phai giong nhau
                    If Data_Section_Span_List(iSUPPORT).B_Bar_Bottom.B_BAR.B_Fi <> Data_Section_Span_List(iSUPPORT + 1).B_Bar_Bottom.B_BAR.B_Fi Or _
                        Data_Section_Span_List(iSUPPORT).B_Bar_Bottom.B_BAR.C_A <> Data_Section_Span_List(iSUPPORT + 1).B_Bar_Bottom.B_BAR.C_A Then
                        MsgBox("Đường kính cốt thép hoặc khoảng rải thép giữa hai nhịp không trùng nhau!", MsgBoxStyle.Information, "Thông báo !")
                        Exit Sub
                    Else
                        .D_Thep_Duoi_Lien_Tuc = True
                    End If

                End If
            End With

            'update 3d model

            Call GRAPHIC_Draw_Model_SAN()
        End If


    End Sub

    ''' <summary>
    ''' Marks the link as visited, then opens its fixed address with the shell's default handler.
    ''' </summary>
    Private Sub LinkLabel111_LinkClicked(sender As Object, e As LinkLabelLinkClickedEventArgs) Handles LinkLabel111.LinkClicked
        LinkLabel111.LinkVisited = True
        System.Diagnostics.Process.Start("https://video.example/slab-section-guide")
    End Sub

    ''' <summary>
    ''' Top-bar counterpart of Button11. Before setting E_Thep_Tren_Lien_Tuc, it compares C_BarRight
    ''' of span iSUPPORT with B_BarLeft of span iSUPPORT + 1, on both B_Fi and C_A. The same support
    ''' range applies.
    ''' </summary>
    Private Sub Button12_Click(sender As Object, e As EventArgs) Handles Button12.Click
        If SYS_GRAPHIC_Select_Mode_ID <> 4 Then
            MsgBox("Chưa chọn gối (Click chọn dưới hình)", MsgBoxStyle.Information, "Thông báo !")
            Exit Sub
        Else
            If SYS_GRAPHIC_Select_Object_ID = 1 Or SYS_GRAPHIC_Select_Object_ID = Data_Section_Span_Num Then Exit Sub

            Dim iSUPPORT As Integer : iSUPPORT = SYS_GRAPHIC_Select_Object_ID

            With Data_Section_Support_List(iSUPPORT)

                'update to CAD INFO
                If Data_Section_Support_List(iSUPPORT).E_Thep_Tren_Lien_Tuc Then
                    .E_Thep_Tren_Lien_Tuc = False
                Else
                    'kiem tra he so rai thep phai giong nhau
                    If Data_Section_Span_List(iSUPPORT).C_Bar_Top.C_BarRight.A_BAR.B_Fi <> Data_Section_Span_List(iSUPPORT + 1).C_Bar_Top.B_BarLeft.A_BAR.B_Fi Or _
                        Data_Section_Span_List(iSUPPORT).C_Bar_Top.C_BarRight.A_BAR.C_A <> Data_Section_Span_List(iSUPPORT + 1).C_Bar_Top.B_BarLeft.A_BAR.C_A Then
                        MsgBox("Đường kính cốt thép hoặc khoảng rải thép giữa hai nhịp không trùng nhau!", MsgBoxStyle.Information, "Thông báo !")
                        Exit Sub
                    Else
                        .E_Thep_Tren_Lien_Tuc = True
                    End If
                End If
            End With
            'update 3d model
            Call GRAPHIC_Draw_Model_SAN()
        End If
    End Sub


#End Region

#Region "Huong dan - Lien he"
    ''' <summary>
    ''' Each icon opens the address held in its own variable with the shell's default handler.
    ''' </summary>
    Private Sub pic_vallaVan_Click(sender As Object, e As EventArgs) Handles pic_vallaVan.Click
        System.Diagnostics.Process.Start(link_WB)
    End Sub

    Private Sub Pic_facebook_Click(sender As Object, e As EventArgs) Handles Pic_facebook.Click
        System.Diagnostics.Process.Start(link_FB)
    End Sub

    Private Sub pic_zalo_Click(sender As Object, e As EventArgs) Handles pic_zalo.Click
        System.Diagnostics.Process.Start(link_ZL)
    End Sub

    Private Sub pic_youtube_Click(sender As Object, e As EventArgs) Handles pic_youtube.Click
        System.Diagnostics.Process.Start(link_YTB)
    End Sub

    Private Sub pic_vallaVan_MouseEnter(sender As Object, e As EventArgs) Handles pic_vallaVan.MouseEnter
        initialSize = pic_vallaVan.Size
        ' Saves the current size, then grows the icon by a tenth in each direction: 40 x 40
        ' becomes 44 x 44. Fractional results are rounded to whole pixels.
        pic_vallaVan.Size += New Size(pic_vallaVan.Width * 0.1, pic_vallaVan.Height * 0.1)
    End Sub

    Private Sub pic_vallaVan_MouseLeave(sender As Object, e As EventArgs) Handles pic_vallaVan.MouseLeave
        ' Restores the size saved by the matching MouseEnter.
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

    Private Sub btn_Autocad_Click(sender As Object, e As EventArgs) Handles btn_Autocad.Click
        Call molDRAW_ORG2.View_AutoCAD()
    End Sub

    Private Sub Pic_facebook_MouseLeave(sender As Object, e As EventArgs) Handles Pic_facebook.MouseLeave
        Pic_facebook.Size = initialSize
    End Sub
#End Region


End Class

' Collects beam span and column-support dimensions from points and text picked in an AutoCAD
' drawing, then saves them to two random-access record files. The command method opens the form
' modally. The axis buttons fill the shared Beam_DIM_Axis_List with sorted, deduplicated
' coordinates along X, or along Y when radPhuongY is checked, and Relist_Axis turns each gap
' between neighbouring axes into a span row in dataGEO_Axis. The support buttons pair picked
' column-edge coordinates and attach each pair to one axis slot in Beam_DIM_SUP_List, which
' Relist_Support shows in dataGEO_Sup. Both arrays are 1-based with Beam_DIM_Axis_Num live
' entries, so axes must exist before supports are placed, and Save_Beam_DIM writes from the grids
' rather than from the arrays.
Imports System.IO
Imports System.Math
Imports System.Reflection.Assembly

Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices

Public Class frmGetBeamDIM

    ''' <summary>
    ''' AutoCAD command entry point; the dialog is shown modally through the AutoCAD application, so
    ''' the command does not return until the form closes.
    ''' </summary>
    <CommandMethod("LKD1_SXCAD")> _
    Public Sub Xuat_du_lieu()

        Dim dlg As New frmGetBeamDIM
        Application.ShowModalDialog(dlg)

    End Sub

    ''' <summary>
    ''' Sorts entries 1..Beam_DIM_Axis_Num ascending by comparing every pair (i, j&gt;i) and calling
    ''' Trao_Doi_Gia_Tri on each pair found out of order; index 0 is never touched. Later code
    ''' relies on this order, because spans are differences of neighbours and support matching looks
    ''' at the previous and next axis.
    ''' </summary>
    Private Sub Section_Sap_Xep_Lai_Truc_Theo_Toa_Do()

        Dim i As Integer, j As Integer
        For i = 1 To Beam_DIM_Axis_Num - 1
            For j = i + 1 To Beam_DIM_Axis_Num
                If Beam_DIM_Axis_List(i) > Beam_DIM_Axis_List(j) Then
                    Call Trao_Doi_Gia_Tri(Beam_DIM_Axis_List(i), Beam_DIM_Axis_List(j))
                End If
            Next
        Next

    End Sub

    ''' <summary>
    ''' Rebuilds the span grid from the sorted axis list, filling width, height and offset with the
    ''' current text-box defaults and dropping any per-row edits made earlier.
    ''' </summary>
    Private Sub Relist_Axis()

        With dataGEO_Axis

            .Rows.Clear()
            ' One row per gap between neighbouring axes, so n axes give n-1 rows; a single axis
            ' gives an empty grid.
            .RowCount = Beam_DIM_Axis_Num - 1

            Dim i As Integer
            Dim t1 As Decimal, t2 As Decimal
            For i = 1 To Beam_DIM_Axis_Num - 1
                t1 = Beam_DIM_Axis_List(i)
                t2 = Beam_DIM_Axis_List(i + 1)

                .Item(0, i - 1).Value = i
                ' Span length is the distance between neighbouring axes, truncated by Int; e.g.
                ' axes 0, 6000, 13500 give rows 6000 and 7500.
                .Item(1, i - 1).Value = Int(t2 - t1)
                .Item(2, i - 1).Value = Val(txtSPAN_B.Text)
                .Item(3, i - 1).Value = Val(txtSPAN_H.Text)
                .Item(4, i - 1).Value = Val(txtSPAN_Dx.Text)
            Next

        End With

    End Sub

    ''' <summary>
    ''' Shows one row per axis; axes whose support width A_B is still 0 keep blank width and offset
    ''' cells, and Save_Beam_DIM turns those blanks back into 0 through Val.
    ''' </summary>
    Private Sub Relist_Support()

        With dataGEO_Sup

            .Rows.Clear()
            .RowCount = Beam_DIM_Axis_Num

            Dim i As Integer
            For i = 1 To Beam_DIM_Axis_Num
                .Item(0, i - 1).Value = i
                If Beam_DIM_SUP_List(i).A_B > 0 Then
                    .Item(1, i - 1).Value = Beam_DIM_SUP_List(i).A_B
                    .Item(2, i - 1).Value = Beam_DIM_SUP_List(i).B_Dx
                End If
            Next

        End With

    End Sub

    ''' <summary>
    ''' Writes the span grid to cbd3.arx and the support grid to cbd4.arx, both in the folder of the
    ''' executing assembly, as fixed-length random records numbered from 1 in grid order.
    ''' </summary>
    Public Sub Save_Beam_DIM()

        ' Open files
        Dim strDirectory_Path As String, fileAxis As String, fileSupport As String
        strDirectory_Path = GetExecutingAssembly().Location
        strDirectory_Path = Path.GetDirectoryName(strDirectory_Path)

        ' Ensures a trailing separator so the file names can be appended directly.
        If Microsoft.VisualBasic.Right(strDirectory_Path, 1) <> "\" Then strDirectory_Path = strDirectory_Path & "\"

        fileAxis = strDirectory_Path & "cbd3.arx"
        fileSupport = strDirectory_Path & "cbd4.arx"

        Dim stream As Integer
        stream = FreeFile()

        ' Ghi file Thông tin Dầm
        If File.Exists(fileAxis) Then File.Delete(fileAxis)
        ' The old file is deleted first because random-mode opening does not shorten a file, so
        ' records from a longer earlier list would otherwise remain after the new last record.
        ' Record length comes from element 0 of the span array, so the structure layout fixes the
        ' record size.
        FileOpen(stream, fileAxis, Microsoft.VisualBasic.OpenMode.Random, OpenAccess.Write, OpenShare.Default, Len(Beam_DIM_Span_List(0)))

        Dim j As Integer
        Dim TD_DIM_Span As STR_BEAM_DIM_SPAN_INFO
        Try
            ' Span cells are assigned without Val, so each cell's value must convert to the field
            ' types of STR_BEAM_DIM_SPAN_INFO; the Finally still closes the file if a conversion
            ' throws.
            For j = 1 To Beam_DIM_Axis_Num - 1
                TD_DIM_Span.A_L = dataGEO_Axis.Item(1, j - 1).Value
                TD_DIM_Span.B_B = dataGEO_Axis.Item(2, j - 1).Value
                TD_DIM_Span.C_H = dataGEO_Axis.Item(3, j - 1).Value
                TD_DIM_Span.D_Dx = dataGEO_Axis.Item(4, j - 1).Value

                ' Record number j matches grid row j-1, so record 1 is the first span.
                FilePut(stream, TD_DIM_Span, j)
            Next j
        Finally
            FileClose(stream)
        End Try

        ' Ghi file Thông tin Gối dầm
        stream = FreeFile()
        ' Same delete-then-open step for the support file, so it holds exactly Beam_DIM_Axis_Num
        ' records.
        If File.Exists(fileSupport) Then File.Delete(fileSupport)
        FileOpen(stream, fileSupport, Microsoft.VisualBasic.OpenMode.Random, OpenAccess.Write, OpenShare.Default, Len(Beam_DIM_SUP_List(0)))

        Dim i As Integer
        Dim TD_DIM_Sup As STR_BEAM_DIM_SUP_INFO
        For i = 1 To Beam_DIM_Axis_Num
            ' Val turns blank cells (axes without a support) into 0.
            TD_DIM_Sup.A_B = Val(dataGEO_Sup.Item(1, i - 1).Value)
            TD_DIM_Sup.B_Dx = Val(dataGEO_Sup.Item(2, i - 1).Value)

            FilePut(stream, TD_DIM_Sup, i)
        Next i

        FileClose(stream)

    End Sub

    ''' <summary>
    ''' Saves and then closes; the in-memory arrays stay in the shared fields after the form closes.
    ''' </summary>
    Private Sub butSave_Exit_Click(sender As System.Object, e As System.EventArgs) Handles butSave_Exit.Click
        Call Save_Beam_DIM()
        Me.Close()
    End Sub

    Private Sub butSave_Click(sender As System.Object, e As System.EventArgs) Handles butSave.Click
        Call Save_Beam_DIM()
    End Sub

    Private Sub butExit_Click(sender As System.Object, e As System.EventArgs) Handles butExit.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Replaces the whole axis list with the picked points. The form hides while the user picks in
    ''' the drawing and reappears through Hien_Form on every exit path.
    ''' </summary>
    Private Sub butAXIS_New_Click(sender As System.Object, e As System.EventArgs) Handles butAXIS_New.Click

        Dim Point_Array As New ArrayList
        ' Reset before picking, so a True value afterwards means the pick just made was abandoned.
        SYS_GET_OUT = False

        Me.Hide()

        Point_Array = Get_Point_Array("Chọn các điểm là các trục: ")

        ' On a cancelled pick the existing axis data and grids stay untouched.
        If SYS_GET_OUT = True Then GoTo Hien_Form

        If Point_Array.Count < 2 Then
            MsgBox("Số lượng điểm chọn tối thiểu là 2!", MsgBoxStyle.Information, "Thông báo!")
            GoTo Hien_Form
        End If

        ' Starting from zero means earlier axes are discarded; the Add handler skips this reset
        ' and appends instead.
        Beam_DIM_Axis_Num = 0   ' Số lượng điểm trục

        Dim i As Integer, j As Integer
        For i = 1 To Point_Array.Count
            ' Lấy giá trị tọa độ X của điểm trục: Do code được viết cho người Nhật, người Nhật đọc từ trên xuống dưới
            Dim p_Point As Point3d = Point_Array(i - 1)
            ' Coordinates are rounded to whole units before comparison, so points within rounding
            ' of each other (e.g. 5999.6 and 6000.4 both become 6000) count as one axis.
            Dim TD_DiemTruc As Decimal = CDec(Math.Round(p_Point.X))
            If radPhuongY.Checked = True Then
                TD_DiemTruc = CDec(Math.Round(p_Point.Y))
            End If

            ' Kiểm tra sự hiện diện của Điểm trục
            Dim Is_Truc_Existed As Boolean = False
            ' Linear duplicate check against axes kept so far; a repeated coordinate is silently
            ' skipped.
            For j = 1 To Beam_DIM_Axis_Num
                If Beam_DIM_Axis_List(j) = TD_DiemTruc Then
                    Is_Truc_Existed = True
                    Exit For
                End If
            Next j

            If Is_Truc_Existed = False Then
                Beam_DIM_Axis_Num = Beam_DIM_Axis_Num + 1
                ' The array grows one slot at a time and index 0 stays unused, so valid data lives
                ' in 1..Beam_DIM_Axis_Num.
                ReDim Preserve Beam_DIM_Axis_List(Beam_DIM_Axis_Num)
                Beam_DIM_Axis_List(Beam_DIM_Axis_Num) = TD_DiemTruc
            End If
        Next i

        ' ReDim without Preserve clears every support entry, because supports are matched to axis
        ' positions that have just changed.
        ReDim Beam_DIM_SUP_List(Beam_DIM_Axis_Num)

        ' Sắp xếp lại thứ tự tăng dần các Điểm trục
        Call Section_Sap_Xep_Lai_Truc_Theo_Toa_Do()

        ' Return list on DataGridView
        Call Relist_Axis()
        Call Relist_Support()

' Reached both after normal processing and from the early exits above.
Hien_Form:
        Me.Show()

    End Sub

    ''' <summary>
    ''' Same as butAXIS_New but keeps existing axes and appends new unique coordinates; there is no
    ''' minimum point count here.
    ''' </summary>
    Private Sub butAXIS_Add_Click(sender As System.Object, e As System.EventArgs) Handles butAXIS_Add.Click

        Dim Point_Array As New ArrayList
        SYS_GET_OUT = False

        Me.Hide()

        Point_Array = Get_Point_Array("Chọn các điểm là các trục: ")

        If SYS_GET_OUT = True Then GoTo Hien_Form

        Dim i As Integer, j As Integer
        For i = 1 To Point_Array.Count
            ' Lấy giá trị tọa độ X của điểm trục: Do code được viết cho người Nhật, người Nhật đọc từ trên xuống dưới
            Dim p_Point As Point3d = Point_Array(i - 1)
            Dim TD_DiemTruc As Decimal = CDec(Math.Round(p_Point.X))
            If radPhuongY.Checked = True Then
                TD_DiemTruc = CDec(Math.Round(p_Point.Y))
            End If

            ' Kiểm tra sự hiện diện của Điểm trục
            Dim Is_Truc_Existed As Boolean = False
            For j = 1 To Beam_DIM_Axis_Num
                If Beam_DIM_Axis_List(j) = TD_DiemTruc Then
                    Is_Truc_Existed = True
                    Exit For
                End If
            Next j

            If Is_Truc_Existed = False Then
                Beam_DIM_Axis_Num = Beam_DIM_Axis_Num + 1
                ReDim Preserve Beam_DIM_Axis_List(Beam_DIM_Axis_Num)
                Beam_DIM_Axis_List(Beam_DIM_Axis_Num) = TD_DiemTruc
            End If
        Next i

        ' Supports are cleared here too, since inserting axes shifts the positions that support
        ' entries are tied to.
        ReDim Beam_DIM_SUP_List(Beam_DIM_Axis_Num)

        ' Sắp xếp lại thứ tự tăng dần các Điểm trục
        Call Section_Sap_Xep_Lai_Truc_Theo_Toa_Do()

        ' Return list on DataGridView
        Call Relist_Axis()
        Call Relist_Support()

Hien_Form:
        Me.Show()

    End Sub

    ''' <summary>
    ''' Turns picked column-edge points into (left edge, right edge) pairs and assigns each pair to
    ''' an axis slot in Beam_DIM_SUP_List, storing width A_B = right-left and offset B_Dx =
    ''' axis-left.
    ''' </summary>
    Private Sub butSUP_New_Click(sender As System.Object, e As System.EventArgs) Handles butSUP_New.Click

        Dim Point_Array As New ArrayList
        SYS_GET_OUT = False

        Me.Hide()

        Point_Array = Get_Point_Array("Chọn các điểm là các mép cột: ")

        If SYS_GET_OUT = True Then GoTo Hien_Form

        If Point_Array.Count < 2 Then
            MsgBox("Số lượng điểm chọn tối thiểu là 2!", MsgBoxStyle.Information, "Thông báo!")
            GoTo Hien_Form
        End If

        ' Preserve keeps support entries already set, so a new pick only fills axes whose A_B is
        ' still 0.
        ReDim Preserve Beam_DIM_SUP_List(Beam_DIM_Axis_Num)

        ' Edge coordinates use 1-based indexing like the axis list; slot 0 is unused.
        Dim TD_Sup_Truc() As Decimal = New Decimal(1) {}
        Dim Beam_DIM_SUP_Num_Temp As Integer = 0

        Dim i As Integer, j As Integer
        For i = 1 To Point_Array.Count
            ' Lấy giá trị tọa độ X của điểm trục: Do code được viết cho người Nhật, người Nhật đọc từ trên xuống dưới
            Dim p_Point As Point3d = Point_Array(i - 1)
            Dim TD_DiemTruc As Decimal = CDec(Math.Round(p_Point.X))
            If radPhuongY.Checked = True Then
                TD_DiemTruc = CDec(Math.Round(p_Point.Y))
            End If

            ' Kiểm tra sự hiện diện của Điểm trục
            Dim Is_Truc_Existed As Boolean = False
            For j = 1 To Beam_DIM_SUP_Num_Temp
                If TD_Sup_Truc(j) = TD_DiemTruc Then
                    Is_Truc_Existed = True
                    Exit For
                End If
            Next j

            If Is_Truc_Existed = False Then
                Beam_DIM_SUP_Num_Temp = Beam_DIM_SUP_Num_Temp + 1
                ReDim Preserve TD_Sup_Truc(Beam_DIM_SUP_Num_Temp)
                TD_Sup_Truc(Beam_DIM_SUP_Num_Temp) = TD_DiemTruc
            End If
        Next i

        ' Sắp xếp lại thứ tự tăng dần các Điểm trục
        For i = 1 To Beam_DIM_SUP_Num_Temp - 1
            For j = i + 1 To Beam_DIM_SUP_Num_Temp
                If TD_Sup_Truc(i) > TD_Sup_Truc(j) Then
                    Call Trao_Doi_Gia_Tri(TD_Sup_Truc(i), TD_Sup_Truc(j))
                End If
            Next
        Next

        ' Loại bỏ đi khoảng cách của chữ B(mm) ở giữa: (B/2 ... B/2)
        If Beam_DIM_SUP_Num_Temp / 2 > Int(Beam_DIM_SUP_Num_Temp / 2) Then
            ' With an odd number of unique edges the largest one is dropped, because edges are
            ' consumed as consecutive left/right pairs; e.g. 5 edges give 4 and then 2 pairs.
            Beam_DIM_SUP_Num_Temp = Beam_DIM_SUP_Num_Temp - 1
        End If

        ' Each pair's index is (j+1)/2, so sorted edges 1-2 become pair 1 and edges 3-4 become
        ' pair 2.
        Dim Num_Truc As Integer = CInt(Beam_DIM_SUP_Num_Temp / 2)
        Dim TD_List_Temp(Num_Truc, 2) As Decimal

        For j = 1 To Beam_DIM_SUP_Num_Temp - 1 Step 2
            TD_List_Temp(((j + 1) / 2), 1) = TD_Sup_Truc(j)
            TD_List_Temp(((j + 1) / 2), 2) = TD_Sup_Truc(j + 1)
        Next j

        ' So sánh với danh sách trục
        Dim Axis_Num_Temp As Integer = 0
        Dim Axis_List_Temp(Num_Truc, 2) As Decimal

        ' First pass: a pair that encloses an axis goes to the first such axis that has no support
        ' yet. E.g. axis 0 with edges -200 and 200 gives A_B 400 and B_Dx 200.
        For i = 1 To Num_Truc
            Dim TD_Sup_Truc_Trai As Decimal = TD_List_Temp(i, 1)
            Dim TD_Sup_Truc_Phai As Decimal = TD_List_Temp(i, 2)

            Dim Sup_For_Entity_Existed As Boolean = False
            For j = 1 To Beam_DIM_Axis_Num
                Dim TD_Axis As Decimal = Beam_DIM_Axis_List(j)
                If TD_Sup_Truc_Trai <= TD_Axis And TD_Sup_Truc_Phai >= TD_Axis And Beam_DIM_SUP_List(j).A_B = 0 Then
                    Beam_DIM_SUP_List(j).A_B = TD_Sup_Truc_Phai - TD_Sup_Truc_Trai
                    Beam_DIM_SUP_List(j).B_Dx = TD_Axis - TD_Sup_Truc_Trai
                    Sup_For_Entity_Existed = True
                    Exit For
                End If
            Next j

            ' Pairs enclosing no free axis are kept for the nearest-axis pass below.
            If Sup_For_Entity_Existed = False Then
                Axis_Num_Temp = Axis_Num_Temp + 1
                Axis_List_Temp(Axis_Num_Temp, 1) = TD_Sup_Truc_Trai
                Axis_List_Temp(Axis_Num_Temp, 2) = TD_Sup_Truc_Phai
            End If
        Next i

        ' Second pass: each leftover pair goes to at most one free axis, chosen by which side of
        ' the axis the pair lies on and by comparing its gap to this axis with its gap to the
        ' neighbouring axis. B_Dx becomes negative when the pair lies right of its axis.
        For i = 1 To Axis_Num_Temp
            Dim TD_Sup_Truc_Trai As Decimal = Axis_List_Temp(i, 1)
            Dim TD_Sup_Truc_Phai As Decimal = Axis_List_Temp(i, 2)

            For j = 1 To Beam_DIM_Axis_Num
                ' Axes already holding a support are skipped, so no pass overwrites an entry.
                If Beam_DIM_SUP_List(j).A_B > 0 Then GoTo Next_Axis_Temp_1
                Dim TD_Axis As Decimal = Beam_DIM_Axis_List(j)

                ' Kiểm tra tính gần nhau giữa 2 Mép Cột trái và phải với Trục
                If j = 1 Then
                    ' First axis: a pair lying fully left of it, or any pair when only one axis
                    ' exists, belongs to it.
                    If TD_Sup_Truc_Phai < TD_Axis Or Beam_DIM_Axis_Num = 1 Then
                        Beam_DIM_SUP_List(j).A_B = CInt(TD_Sup_Truc_Phai - TD_Sup_Truc_Trai)
                        Beam_DIM_SUP_List(j).B_Dx = CInt(TD_Axis - TD_Sup_Truc_Trai)
                        Exit For
                    Else
                        Dim Sup_Phai As Decimal = Beam_DIM_Axis_List(j + 1)
                        If TD_Sup_Truc_Trai > Sup_Phai Then GoTo Next_Axis_Temp_1
                        ' Assigns to the first axis when the pair is closer to it than to the next
                        ' axis, or when the next axis is taken. E.g. axes 0 and 6000 with pair
                        ' (100,500): 100 < 5500, so A_B is 400 and B_Dx is -100.
                        If (TD_Sup_Truc_Trai - TD_Axis) < (Sup_Phai - TD_Sup_Truc_Phai) Or Beam_DIM_SUP_List(j + 1).A_B > 0 Then
                            Beam_DIM_SUP_List(j).A_B = CInt(TD_Sup_Truc_Phai - TD_Sup_Truc_Trai)
                            Beam_DIM_SUP_List(j).B_Dx = CInt(TD_Axis - TD_Sup_Truc_Trai)
                            Exit For
                        End If
                    End If
                ElseIf j = Beam_DIM_Axis_Num Then
                    ' Last axis: a pair starting right of it belongs to it; otherwise the pair is
                    ' weighed against the previous axis.
                    If TD_Sup_Truc_Trai > TD_Axis Then
                        Beam_DIM_SUP_List(j).A_B = CInt(TD_Sup_Truc_Phai - TD_Sup_Truc_Trai)
                        Beam_DIM_SUP_List(j).B_Dx = CInt(TD_Axis - TD_Sup_Truc_Trai)
                        Exit For
                    Else
                        Dim Sup_Trai As Decimal = Beam_DIM_Axis_List(j - 1)
                        If TD_Sup_Truc_Phai < Sup_Trai Then GoTo Next_Axis_Temp_1
                        If (TD_Axis - TD_Sup_Truc_Phai) < (TD_Sup_Truc_Trai - Sup_Trai) Or Beam_DIM_SUP_List(j - 1).A_B > 0 Then
                            Beam_DIM_SUP_List(j).A_B = CInt(TD_Sup_Truc_Phai - TD_Sup_Truc_Trai)
                            Beam_DIM_SUP_List(j).B_Dx = CInt(TD_Axis - TD_Sup_Truc_Trai)
                            Exit For
                        End If
                    End If
                Else
                    ' Middle axis, pair ending left of it: compare its gap to this axis with its
                    ' gap to the previous axis. A pair lying wholly beyond the previous axis is
                    ' passed over.
                    If TD_Sup_Truc_Phai < TD_Axis Then
                        Dim Sup_Trai As Decimal = Beam_DIM_Axis_List(j - 1)
                        If TD_Sup_Truc_Phai < Sup_Trai Then GoTo Next_Axis_Temp_1
                        If (TD_Axis - TD_Sup_Truc_Phai) < (TD_Sup_Truc_Trai - Sup_Trai) Or Beam_DIM_SUP_List(j - 1).A_B > 0 Then
                            Beam_DIM_SUP_List(j).A_B = CInt(TD_Sup_Truc_Phai - TD_Sup_Truc_Trai)
                            Beam_DIM_SUP_List(j).B_Dx = CInt(TD_Axis - TD_Sup_Truc_Trai)
                            Exit For
                        End If
                    Else
                        ' Middle axis, pair on the right: compare with the next axis, and move on
                        ' to the next j if the pair starts beyond that axis.
                        Dim Sup_Phai As Decimal = Beam_DIM_Axis_List(j + 1)
                        If TD_Sup_Truc_Trai > Sup_Phai Then GoTo Next_Axis_Temp_1
                        If (TD_Sup_Truc_Trai - TD_Axis) < (Sup_Phai - TD_Sup_Truc_Phai) Or Beam_DIM_SUP_List(j + 1).A_B > 0 Then
                            Beam_DIM_SUP_List(j).A_B = CInt(TD_Sup_Truc_Phai - TD_Sup_Truc_Trai)
                            Beam_DIM_SUP_List(j).B_Dx = CInt(TD_Axis - TD_Sup_Truc_Trai)
                            Exit For
                        End If
                    End If
                End If
' Jump target that continues the j loop with the next axis; pairs that fit no axis are dropped
' without a message.
Next_Axis_Temp_1:
            Next j
        Next i

        ' Return list on DataGridView
        Call Relist_Support()

Hien_Form:
        Me.Show()

    End Sub

    ''' <summary>
    ''' Same edge pairing and matching as butSUP_New, but without resizing Beam_DIM_SUP_List, so the
    ''' array must already hold Beam_DIM_Axis_Num+1 slots from an axis pick.
    ''' </summary>
    Private Sub butSUP_Add_Click(sender As System.Object, e As System.EventArgs) Handles butSUP_Add.Click

        Dim Point_Array As New ArrayList
        SYS_GET_OUT = False

        Me.Hide()

        Point_Array = Get_Point_Array("Chọn các điểm mép Cột: ")

        If SYS_GET_OUT = True Then GoTo Hien_Form

        If Point_Array.Count < 2 Then
            MsgBox("Số lượng điểm chọn tối thiểu là 2!", MsgBoxStyle.Information, "Thông báo!")
            GoTo Hien_Form
        End If

        ' Edge coordinates are rounded, deduplicated, sorted and paired exactly as in butSUP_New.
        Dim TD_Sup_Truc() As Decimal = New Decimal(1) {}
        Dim Beam_DIM_SUP_Num_Temp As Integer = 0

        Dim i As Integer, j As Integer
        For i = 1 To Point_Array.Count
            ' Lấy giá trị tọa độ X của điểm trục: Do code được viết cho người Nhật, người Nhật đọc từ trên xuống dưới
            Dim p_Point As Point3d = Point_Array(i - 1)
            Dim TD_DiemTruc As Decimal = CDec(Math.Round(p_Point.X))
            If radPhuongY.Checked = True Then
                TD_DiemTruc = CDec(Math.Round(p_Point.Y))
            End If

            ' Kiểm tra sự hiện diện của Điểm trục
            Dim Is_Truc_Existed As Boolean = False
            For j = 1 To Beam_DIM_SUP_Num_Temp
                If TD_Sup_Truc(j) = TD_DiemTruc Then
                    Is_Truc_Existed = True
                    Exit For
                End If
            Next j

            If Is_Truc_Existed = False Then
                Beam_DIM_SUP_Num_Temp = Beam_DIM_SUP_Num_Temp + 1
                ReDim Preserve TD_Sup_Truc(Beam_DIM_SUP_Num_Temp)
                TD_Sup_Truc(Beam_DIM_SUP_Num_Temp) = TD_DiemTruc
            End If
        Next i

        ' Sắp xếp lại thứ tự tăng dần các Điểm trục
        For i = 1 To Beam_DIM_SUP_Num_Temp - 1
            For j = i + 1 To Beam_DIM_SUP_Num_Temp
                If TD_Sup_Truc(i) > TD_Sup_Truc(j) Then
                    Call Trao_Doi_Gia_Tri(TD_Sup_Truc(i), TD_Sup_Truc(j))
                End If
            Next
        Next

        ' Loại bỏ đi khoảng cách của chữ B(mm) ở giữa: (B/2 ... B/2)
        If Beam_DIM_SUP_Num_Temp / 2 > Int(Beam_DIM_SUP_Num_Temp / 2) Then
            Beam_DIM_SUP_Num_Temp = Beam_DIM_SUP_Num_Temp - 1
        End If

        Dim Num_Truc As Integer = CInt(Beam_DIM_SUP_Num_Temp / 2)
        Dim TD_List_Temp(Num_Truc, 2) As Decimal

        For j = 1 To Beam_DIM_SUP_Num_Temp - 1 Step 2
            TD_List_Temp(((j + 1) / 2), 1) = TD_Sup_Truc(j)
            TD_List_Temp(((j + 1) / 2), 2) = TD_Sup_Truc(j + 1)
        Next j

        ' So sánh với danh sách trục
        Dim Axis_Num_Temp As Integer = 0
        Dim Axis_List_Temp(Num_Truc, 2) As Decimal

        For i = 1 To Num_Truc
            Dim TD_Sup_Truc_Trai As Decimal = TD_List_Temp(i, 1)
            Dim TD_Sup_Truc_Phai As Decimal = TD_List_Temp(i, 2)

            Dim Sup_For_Entity_Existed As Boolean = False
            For j = 1 To Beam_DIM_Axis_Num
                Dim TD_Axis As Decimal = Beam_DIM_Axis_List(j)
                ' Unlike butSUP_New, the enclosing-pair values are passed through CInt here.
                If TD_Sup_Truc_Trai <= TD_Axis And TD_Sup_Truc_Phai >= TD_Axis And Beam_DIM_SUP_List(j).A_B = 0 Then
                    Beam_DIM_SUP_List(j).A_B = CInt(TD_Sup_Truc_Phai - TD_Sup_Truc_Trai)
                    Beam_DIM_SUP_List(j).B_Dx = CInt(TD_Axis - TD_Sup_Truc_Trai)
                    Sup_For_Entity_Existed = True
                    Exit For
                End If
            Next j

            If Sup_For_Entity_Existed = False Then
                Axis_Num_Temp = Axis_Num_Temp + 1
                Axis_List_Temp(Axis_Num_Temp, 1) = TD_Sup_Truc_Trai
                Axis_List_Temp(Axis_Num_Temp, 2) = TD_Sup_Truc_Phai
            End If
        Next i

        ' Nearest-axis pass identical to butSUP_New's; the GoTo targets Next_Axis_Temp_2 so it
        ' continues the j loop.
        For i = 1 To Axis_Num_Temp
            Dim TD_Sup_Truc_Trai As Decimal = Axis_List_Temp(i, 1)
            Dim TD_Sup_Truc_Phai As Decimal = Axis_List_Temp(i, 2)

            For j = 1 To Beam_DIM_Axis_Num
                If Beam_DIM_SUP_List(j).A_B > 0 Then GoTo Next_Axis_Temp_2
                Dim TD_Axis As Decimal = Beam_DIM_Axis_List(j)

                ' Kiểm tra tính gần nhau giữa 2 Mép Cột trái và phải với Trục
                If j = 1 Then
                    If TD_Sup_Truc_Phai < TD_Axis Or Beam_DIM_Axis_Num = 1 Then
                        Beam_DIM_SUP_List(j).A_B = CInt(TD_Sup_Truc_Phai - TD_Sup_Truc_Trai)
                        Beam_DIM_SUP_List(j).B_Dx = CInt(TD_Axis - TD_Sup_Truc_Trai)
                        Exit For
                    Else
                        Dim Sup_Phai As Decimal = Beam_DIM_Axis_List(j + 1)
                        If TD_Sup_Truc_Trai > Sup_Phai Then GoTo Next_Axis_Temp_2
                        If (TD_Sup_Truc_Trai - TD_Axis) < (Sup_Phai - TD_Sup_Truc_Phai) Or Beam_DIM_SUP_List(j + 1).A_B > 0 Then
                            Beam_DIM_SUP_List(j).A_B = CInt(TD_Sup_Truc_Phai - TD_Sup_Truc_Trai)
                            Beam_DIM_SUP_List(j).B_Dx = CInt(TD_Axis - TD_Sup_Truc_Trai)
                            Exit For
                        End If
                    End If
                ElseIf j = Beam_DIM_Axis_Num Then
                    If TD_Sup_Truc_Trai > TD_Axis Then
                        Beam_DIM_SUP_List(j).A_B = CInt(TD_Sup_Truc_Phai - TD_Sup_Truc_Trai)
                        Beam_DIM_SUP_List(j).B_Dx = CInt(TD_Axis - TD_Sup_Truc_Trai)
                        Exit For
                    Else
                        Dim Sup_Trai As Decimal = Beam_DIM_Axis_List(j - 1)
                        If TD_Sup_Truc_Phai < Sup_Trai Then GoTo Next_Axis_Temp_2
                        If (TD_Axis - TD_Sup_Truc_Phai) < (TD_Sup_Truc_Trai - Sup_Trai) Or Beam_DIM_SUP_List(j - 1).A_B > 0 Then
                            Beam_DIM_SUP_List(j).A_B = CInt(TD_Sup_Truc_Phai - TD_Sup_Truc_Trai)
                            Beam_DIM_SUP_List(j).B_Dx = CInt(TD_Axis - TD_Sup_Truc_Trai)
                            Exit For
                        End If
                    End If
                Else
                    If TD_Sup_Truc_Phai < TD_Axis Then
                        Dim Sup_Trai As Decimal = Beam_DIM_Axis_List(j - 1)
                        If TD_Sup_Truc_Phai < Sup_Trai Then GoTo Next_Axis_Temp_2
                        If (TD_Axis - TD_Sup_Truc_Phai) < (TD_Sup_Truc_Trai - Sup_Trai) Or Beam_DIM_SUP_List(j - 1).A_B > 0 Then
                            Beam_DIM_SUP_List(j).A_B = CInt(TD_Sup_Truc_Phai - TD_Sup_Truc_Trai)
                            Beam_DIM_SUP_List(j).B_Dx = CInt(TD_Axis - TD_Sup_Truc_Trai)
                            Exit For
                        End If
                    Else
                        Dim Sup_Phai As Decimal = Beam_DIM_Axis_List(j + 1)
                        If TD_Sup_Truc_Trai > Sup_Phai Then GoTo Next_Axis_Temp_2
                        If (TD_Sup_Truc_Trai - TD_Axis) < (Sup_Phai - TD_Sup_Truc_Phai) Or Beam_DIM_SUP_List(j + 1).A_B > 0 Then
                            Beam_DIM_SUP_List(j).A_B = CInt(TD_Sup_Truc_Phai - TD_Sup_Truc_Trai)
                            Beam_DIM_SUP_List(j).B_Dx = CInt(TD_Axis - TD_Sup_Truc_Trai)
                            Exit For
                        End If
                    End If
                End If
Next_Axis_Temp_2:
            Next j
        Next i

        ' Return list on DataGridView
        Call Relist_Support()

Hien_Form:
        Me.Show()

    End Sub

    ''' <summary>
    ''' Keeps the default offset at half the width; e.g. typing 300 sets Dx to 150.
    ''' </summary>
    Private Sub txtSPAN_B_TextChanged(sender As System.Object, e As System.EventArgs) Handles txtSPAN_B.TextChanged
        txtSPAN_Dx.Text = CStr(Val(txtSPAN_B.Text) / 2)
    End Sub

    ''' <summary>
    ''' Reads a beam label of the form "...(BxH)..." from selected drawing text and applies B and H
    ''' to every span row.
    ''' </summary>
    Private Sub butBH_Click(sender As System.Object, e As System.EventArgs) Handles butBH.Click

        If dataGEO_Axis.RowCount = 0 Then Exit Sub

        Dim Text_Theo_Phan_Tu As String = Return_Selected_Text_Content()
        ' A cancelled selection leaves the grid unchanged without a message.
        If SYS_GET_OUT = True Then Exit Sub

        If Text_Theo_Phan_Tu = "" Then
            MsgBox("Không đọc được tham số kích thước từ Text được chọn!", MsgBoxStyle.Information, "Thông báo!")
            Exit Sub
        End If

        Dim vitri_Ngoac_mo As Integer
        Dim vitri_X As Integer
        Dim vitri_Ngoac_dong As Integer
        vitri_Ngoac_mo = Text_Theo_Phan_Tu.IndexOf("(")
        vitri_X = Text_Theo_Phan_Tu.IndexOf("x")
        vitri_Ngoac_dong = Text_Theo_Phan_Tu.IndexOf(")")

        ' Requires "(" before the first "x" and the first ")" after it; a text with no "x" yields
        ' -1 and fails this check.
        If vitri_X <= vitri_Ngoac_mo Or vitri_Ngoac_dong <= vitri_X Then
            MsgBox("Không đọc được tham số kích thước từ Text được chọn!", MsgBoxStyle.Information, "Thông báo!")
            Exit Sub
        End If

        ' Both numbers are scaled by 10, e.g. "(30x60)" gives B 300 and H 600, and Dx becomes 150.
        Dim TD_SPAN_B As Integer = CInt(Val(Text_Theo_Phan_Tu.Substring(vitri_Ngoac_mo + 1, vitri_X - vitri_Ngoac_mo - 1)) * 10)
        Dim TD_SPAN_H As Integer = CInt(Val(Text_Theo_Phan_Tu.Substring(vitri_X + 1, vitri_Ngoac_dong - vitri_X - 1)) * 10)

        Dim i As Integer
        For i = 1 To dataGEO_Axis.RowCount
            dataGEO_Axis.Item(2, i - 1).Value = TD_SPAN_B
            dataGEO_Axis.Item(3, i - 1).Value = TD_SPAN_H
            ' Giả định Dầm lệch trục B/2
            dataGEO_Axis.Item(4, i - 1).Value = TD_SPAN_B / 2
        Next i

        txtSPAN_B.Text = TD_SPAN_B
        txtSPAN_H.Text = TD_SPAN_H

    End Sub

    ''' <summary>
    ''' Measures one beam offset from two picked points and applies it to every span row.
    ''' </summary>
    Private Sub butDx_Click(sender As System.Object, e As System.EventArgs) Handles butDx.Click

        If dataGEO_Axis.RowCount = 0 Then Exit Sub

        Me.Hide()

        Dim p_Point As Point3d = Get_Point("Chọn điểm biên dầm:")
        Dim p_Truc As Point3d = Get_Point("Chọn điểm Trục:")

        ' For X-direction axes the offset is the Y distance from the axis point to the edge point,
        ' e.g. 250 minus 0 gives 250; for Y-direction it is axis X minus edge X, so the sign is
        ' reversed.
        Dim TD_Dx As Decimal = Math.Round(p_Point.Y - p_Truc.Y)
        If radPhuongY.Checked = True Then
            TD_Dx = Math.Round(p_Truc.X - p_Point.X)
        End If

        Dim i As Integer
        For i = 1 To dataGEO_Axis.RowCount
            dataGEO_Axis.Item(4, i - 1).Value = TD_Dx
        Next i

        txtSPAN_Dx.Text = TD_Dx

        Me.Show()

    End Sub

    ''' <summary>
    ''' Drag state for moving the form by Panel1: the cursor and form positions at mouse-down are
    ''' kept so each move applies the total cursor travel to the starting form position.
    ''' </summary>
    Private drag As Boolean = False
    Private dragCursor As Point
    Private dragForm As Point
    Private Sub Panel1_MouseUp(sender As System.Object, e As System.Windows.Forms.MouseEventArgs) Handles Panel1.MouseUp
        drag = False
    End Sub

    Private Sub Panel1_MouseMove(sender As System.Object, e As System.Windows.Forms.MouseEventArgs) Handles Panel1.MouseMove

        Dim monitorWidth As Integer = SystemInformation.VirtualScreen.Width
        Dim monitorHeight As Integer = SystemInformation.VirtualScreen.Height

        If drag Then
            ' Cursor travel since mouse-down, added to the form's starting location.
            Dim dif As Point = Point.Subtract(Cursor.Position, New Size(dragCursor))
            Dim dbr As Point = Point.Add(dragForm, New Size(dif))
            If dbr.X < 0 Then
                dbr.X = 0
            End If

            If dbr.Y < 0 Then
                dbr.Y = 0
            End If
            ' Clamps the form inside the virtual screen so it cannot be dragged past the right or
            ' bottom edge of the combined monitors.
            If (dbr.X + Me.Width) > monitorWidth Then dbr.X = monitorWidth - Me.Width
            If (dbr.Y + Me.Height) > monitorHeight Then dbr.Y = monitorHeight - Me.Height

            Me.Location = dbr
        End If
    End Sub

    ''' <summary>
    ''' Captures the starting positions that MouseMove offsets from; MouseUp ends the drag.
    ''' </summary>
    Private Sub Panel1_MouseDown(sender As System.Object, e As System.Windows.Forms.MouseEventArgs) Handles Panel1.MouseDown
        drag = True
        dragCursor = Cursor.Position
        dragForm = Me.Location
    End Sub

    Private Sub btnThuNho_Click(sender As System.Object, e As System.EventArgs) Handles btnThuNho.Click
        Me.WindowState = FormWindowState.Minimized
    End Sub

    Private Sub btnDong_Click(sender As System.Object, e As System.EventArgs) Handles btnDong.Click
        Me.Close()
    End Sub
End Class

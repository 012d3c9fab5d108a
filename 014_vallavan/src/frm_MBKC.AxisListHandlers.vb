' Provides the AutoCAD command that opens the structural-plan form, plus the form's handlers for
' its X and Y axis grids. Each grid is a ListView whose rows hold a row number, the spacing from
' the previous axis, the running total of spacings and three section sizes taken from text boxes.
' The first row is a seed with zero spacing and only the first three columns. Axes come either
' from typed spacings or from points picked in the drawing; picked points are rounded,
' deduplicated into the shared 1-based Beam_DIM_Axis_List, ordered and turned into spacing rows.
' Each edit redraws the preview through Ve_hinh_truc_XY, and Load and FormClosing copy the prefix
' and size fields to and from shared variables.
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.Geometry
Imports AcadApp = Autodesk.AutoCAD.ApplicationServices.Application
Imports System.IO.Path
Imports System.IO

Partial Public Class frm_MBKC
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Entry command: sets up the drawing environment and dimension style first, then shows a fresh
    ''' form instance modally, so the command blocks until the form closes.
    ''' </summary>
    <CommandMethod("MBKC_SXCAD")> _
    Public Sub form()
        Khoi_Tao_Moi_Truong_Do_Hoa()
        Create_Dim_Style(100)

        Dim Frm As New frm_MBKC
        AcadApp.ShowModalDialog(Frm)
    End Sub

    Private Sub Form2_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        mdl_new_open_save.RestoreFormSetting(Me)

        ' Derived from the smaller side of the picture box, so a 600 x 450 box gives 300.
        kkkkk = Math.Min(PictureBox1.Width, PictureBox1.Height) - 150 'banh kinh doi tru hien thi
        Ve_hinh_truc_XY(PictureBox1, Liv_X, Liv_Y)
        ' These shared values are written back in FormClosing, so the fields reopen with whatever
        ' the last session left.
        tbTienTo.Text = N0
        txt_Xcot.Text = B0.ToString
        txt_Ycot.Text = H0.ToString
        txt_X1cot.Text = L0.ToString
        txt_Y1cot.Text = Bt0.ToString

        ' The registry value is a tab page name; TabPages.Item by key returns Nothing when no page
        ' has that name, which falls back to Tab_MB.
        Dim LastTab As String = My.Computer.Registry.GetValue("HKEY_CURRENT_USER\Software\sxCAD\mat_bang_ket_cau", "LastTabPage", "")
        If String.IsNullOrEmpty(LastTab) Then
            Me.TabControl1.SelectedTab = Tab_MB
        Else
            Dim tb As TabPage = Me.TabControl1.TabPages.Item(LastTab)
            If tb IsNot Nothing Then
                Me.TabControl1.SelectedTab = tb
            Else
                Me.TabControl1.SelectedTab = Tab_MB
            End If
        End If
    End Sub

    Private Sub frm_MBKC_Closing(sender As Object, e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        N0 = Me.tbTienTo.Text
        ' A failed TryParse stores 0 in the shared variable, so a blank or non-numeric field comes
        ' back as 0 next time.
        Double.TryParse(Me.txt_Xcot.Text, B0)
        Double.TryParse(Me.txt_Ycot.Text, H0)
        Double.TryParse(Me.txt_X1cot.Text, L0)
        Double.TryParse(Me.txt_Y1cot.Text, Bt0)
        mdl_new_open_save.SaveFormSertting(Me, KYHIEU)
    End Sub

    Private Sub btn_vao_cad_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_vao_cad.Click
        View_AutoCAD()
    End Sub

    Private Sub btn_Get_data_y_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_Get_data_y.Click
        ' Seeds the Y grid with its first row if it is empty, so Relist_Axis_Y always finds at
        ' least one row and appends spans instead of only seeding.
        THEM_TRUC_Y()

        Dim i As Integer
        Dim k As Integer
        Dim DIM_AXIS_Pick_Array As ArrayList
        Dim Point_On_Axis As Point3d
        Dim Val_On_Axis As Decimal
        Dim Val_On_Axis_Exist_Flag As Boolean

        DIM_AXIS_Pick_Array = New ArrayList

        ' Reset before picking; a True value after Get_Point_Array ends the handler and just shows
        ' the form again.
        SYS_GET_OUT = False
        Me.Hide()
        DIM_AXIS_Pick_Array = Get_Point_Array("Chọn các điểm là các trục: ")
        If SYS_GET_OUT = True Then
            Me.Show()
            Exit Sub
        End If

        If DIM_AXIS_Pick_Array.Count < 2 Then
            MsgBox("Số lượng điểm chọn tối thiểu là 2!", MsgBoxStyle.Information, "Thông báo!")
            Me.Show()
            Exit Sub
        End If

        ' Rebuilds the axis list from scratch, using indices 1 to Beam_DIM_Axis_Num; index 0 is
        ' kept but unused.
        Beam_DIM_Axis_Num = 0
        For i = 1 To DIM_AXIS_Pick_Array.Count
            Point_On_Axis = DIM_AXIS_Pick_Array.Item(i - 1)
            ' Math.Round on a Double rounds halves to even, so picks at Y = 2999.6 and 3000.4 both
            ' become 3000 and yield one axis.
            Val_On_Axis = Math.Round(Point_On_Axis.Y)

            Val_On_Axis_Exist_Flag = False
            ' Linear search of the values kept so far; a duplicate is skipped, so the axis count
            ' can end up below the number of picked points.
            For k = 1 To Beam_DIM_Axis_Num
                If Beam_DIM_Axis_List(k) = Val_On_Axis Then
                    Val_On_Axis_Exist_Flag = True
                    Exit For
                End If
            Next k
            If Val_On_Axis_Exist_Flag = False Then
                Beam_DIM_Axis_Num = Beam_DIM_Axis_Num + 1
                ReDim Preserve Beam_DIM_Axis_List(Beam_DIM_Axis_Num)
                Beam_DIM_Axis_List(Beam_DIM_Axis_Num) = Val_On_Axis
            End If
        Next i

        ' Clears the support list and sizes it to match the new axis count, with indices 1 to
        ' Beam_DIM_Axis_Num.
        ReDim Beam_DIM_SUP_List(Beam_DIM_Axis_Num)

        ' Ordering must happen before listing, because each row's spacing is the difference
        ' between neighbouring entries.
        Section_Sap_Xep_Lai_Truc_Theo_Toa_Do()

        Relist_Axis_Y()

        Relist_Support()
        Me.Show()
    End Sub

    Private Sub btn_Get_data_x_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_Get_data_x.Click
        ' Same flow as the Y handler, but keyed on the rounded X coordinate and listing into
        ' Liv_X.
        THEM_TRUC_X()

        Dim i As Integer
        Dim k As Integer
        Dim DIM_AXIS_Pick_Array As ArrayList
        Dim Point_On_Axis As Point3d
        Dim Val_On_Axis As Decimal
        Dim Val_On_Axis_Exist_Flag As Boolean

        DIM_AXIS_Pick_Array = New ArrayList

        SYS_GET_OUT = False
        Me.Hide()
        DIM_AXIS_Pick_Array = Get_Point_Array("Chọn các điểm là các trục: ")
        If SYS_GET_OUT = True Then
            Me.Show()
            Exit Sub
        End If

        If DIM_AXIS_Pick_Array.Count < 2 Then
            MsgBox("Số lượng điểm chọn tối thiểu là 2!", MsgBoxStyle.Information, "Thông báo!")
            Me.Show()
            Exit Sub
        End If

        Beam_DIM_Axis_Num = 0
        For i = 1 To DIM_AXIS_Pick_Array.Count
            Point_On_Axis = DIM_AXIS_Pick_Array.Item(i - 1)
            Val_On_Axis = Math.Round(Point_On_Axis.X)

            Val_On_Axis_Exist_Flag = False
            For k = 1 To Beam_DIM_Axis_Num
                If Beam_DIM_Axis_List(k) = Val_On_Axis Then
                    Val_On_Axis_Exist_Flag = True
                    Exit For
                End If
            Next k
            If Val_On_Axis_Exist_Flag = False Then
                Beam_DIM_Axis_Num = Beam_DIM_Axis_Num + 1
                ReDim Preserve Beam_DIM_Axis_List(Beam_DIM_Axis_Num)
                Beam_DIM_Axis_List(Beam_DIM_Axis_Num) = Val_On_Axis
            End If
        Next i

        ReDim Beam_DIM_SUP_List(Beam_DIM_Axis_Num)

        Section_Sap_Xep_Lai_Truc_Theo_Toa_Do()

        Relist_Axis_X()

        Relist_Support()
        Me.Show()
    End Sub

    ''' <summary>
    ''' Exchange sort over indices 1 to Beam_DIM_Axis_Num: each pair i &lt; k whose earlier value is
    ''' larger is passed to Trao_Doi_Gia_Tri.
    ''' </summary>
    Private Sub Section_Sap_Xep_Lai_Truc_Theo_Toa_Do()
        Dim i As Integer
        Dim k As Integer

        For i = 1 To Beam_DIM_Axis_Num - 1
            For k = i + 1 To Beam_DIM_Axis_Num
                If Beam_DIM_Axis_List(i) > Beam_DIM_Axis_List(k) Then
                    Trao_Doi_Gia_Tri(Beam_DIM_Axis_List(i), Beam_DIM_Axis_List(k))
                End If
            Next k
        Next i

    End Sub

    ''' <summary>
    ''' Appends one row per gap between neighbouring axes after any rows already in Liv_X; with an
    ''' empty grid it only adds the seed row.
    ''' </summary>
    Private Sub Relist_Axis_X()
        Dim ITem_L1 As ListViewItem
        Dim k As Integer
        Dim Val1 As Decimal
        Dim Val2 As Decimal
        Dim Val As Decimal
        Dim ValAx As Integer
        Dim ValAy As Integer
        With Liv_X
            If Liv_X.Items.Count = 0 Then
                ITem_L1 = New ListViewItem(Liv_X.Items.Count + 1)
                ITem_L1.SubItems.Add(0)
                ITem_L1.SubItems.Add(0)
                Liv_X.Items.Add(ITem_L1)
            Else
                For k = 1 To Beam_DIM_Axis_Num - 1
                    Val1 = Beam_DIM_Axis_List(k)
                    Val2 = Beam_DIM_Axis_List(k + 1)
                    ' Int truncates the gap toward negative infinity, for example 4500.0 stays
                    ' 4500.
                    Val = Int(Val2 - Val1)
                    ITem_L1 = New ListViewItem(Liv_X.Items.Count + 1)
                    ITem_L1.SubItems.Add(Val)
                    'Tinh truc cong don
                    ValAx = 0
                    ' The running total sums the spacing column of every row already present and
                    ' then adds this gap. With a seed row and axes at 0, 3000 and 7500, the new
                    ' rows get totals 3000 and 7500. ValAx is an Integer, so each addition is
                    ' rounded to a whole number.
                    For ValAy = 0 To Liv_X.Items.Count - 1
                        ValAx += CDbl(Liv_X.Items(ValAy).SubItems(1).Text)
                    Next
                    ValAx += Val
                    ITem_L1.SubItems.Add(ValAx)

                    ITem_L1.SubItems.Add(txt_BX.Text)
                    ITem_L1.SubItems.Add(txt_HX.Text)
                    ITem_L1.SubItems.Add(Me.txt_B1X.Text)
                    Liv_X.Items.Add(ITem_L1)
                Next k
            End If
        End With
        Ve_hinh_truc_XY(PictureBox1, Liv_X, Liv_Y)
    End Sub

    ''' <summary>
    ''' Mirror of Relist_Axis_X for Liv_Y, taking section sizes from the Y text boxes.
    ''' </summary>
    Private Sub Relist_Axis_Y()
        Dim ITem_L1 As ListViewItem
        Dim k As Integer
        Dim Val1 As Decimal
        Dim Val2 As Decimal
        Dim Val As Decimal
        Dim ValAx As Integer
        Dim ValAy As Integer
        With Liv_Y
            If Liv_Y.Items.Count = 0 Then
                ITem_L1 = New ListViewItem(Liv_Y.Items.Count + 1)
                ITem_L1.SubItems.Add(0)
                ITem_L1.SubItems.Add(0)
                Liv_Y.Items.Add(ITem_L1)
            Else
                For k = 1 To Beam_DIM_Axis_Num - 1
                    Val1 = Beam_DIM_Axis_List(k)
                    Val2 = Beam_DIM_Axis_List(k + 1)
                    Val = Int(Val2 - Val1)
                    ITem_L1 = New ListViewItem(Liv_Y.Items.Count + 1)
                    ITem_L1.SubItems.Add(Val)
                    'Tinh truc cong don
                    ValAx = 0
                    For ValAy = 0 To Liv_Y.Items.Count - 1
                        ValAx += CDbl(Liv_Y.Items(ValAy).SubItems(1).Text)
                    Next
                    ValAx += Val
                    ITem_L1.SubItems.Add(ValAx)

                    ITem_L1.SubItems.Add(Me.txt_BY.Text)
                    ITem_L1.SubItems.Add(Me.txt_HY.Text)
                    ITem_L1.SubItems.Add(Me.txt_B1Y.Text)
                    Liv_Y.Items.Add(ITem_L1)
                Next k
            End If
        End With
        Ve_hinh_truc_XY(PictureBox1, Liv_X, Liv_Y)
    End Sub

    Private Sub Relist_Support()

    End Sub

    ''' <summary>
    ''' Writes the axis data to two random-access files next to the executing assembly: one span
    ''' record per gap and one support record per axis, both numbered from 1.
    ''' </summary>
    Public Sub Save_Beam_DIM()
        Dim ACAD_DIRECTORY As String
        Dim VER_AD_FILE As String
        Dim VER_TD_FILE As String
        Dim FileNum As Integer
        Dim i As Integer
        Dim STR_BEAM_DIM_SPAN_INFO_EMPTY As STR_BEAM_DIM_SPAN_INFO
        Dim STR_BEAM_DIM_SUP_INFO_EMPTY As STR_BEAM_DIM_SUP_INFO

        ACAD_DIRECTORY = System.Reflection.Assembly.GetExecutingAssembly().Location
        ACAD_DIRECTORY = Path.GetDirectoryName(ACAD_DIRECTORY)

        If Strings.Right(ACAD_DIRECTORY, 1) <> "\" Then
            ACAD_DIRECTORY = ACAD_DIRECTORY & "\"
        End If

        VER_AD_FILE = ACAD_DIRECTORY & "Axisx1.arx"
        VER_TD_FILE = ACAD_DIRECTORY & "Axisx2.arx"

        'Ghi thong tin cua cac nhip dam
        FileNum = FreeFile()
        ' Deleted first because opening in Random mode does not truncate, so records beyond the
        ' new count would survive from an earlier save.
        If File.Exists(VER_AD_FILE) Then
            File.Delete(VER_AD_FILE)
        End If

        ' The record length is taken from element 0 of each list, so both lists must already be
        ' dimensioned before this call.
        FileOpen(FileNum, VER_AD_FILE, OpenMode.Random, OpenAccess.Write, , Len(Beam_DIM_Span_List(0)))
        For i = 1 To Beam_DIM_Axis_Num - 1
            ' A span runs from its axis to the next one in the sorted list.
            STR_BEAM_DIM_SPAN_INFO_EMPTY.A_L = Beam_DIM_Axis_List(i + 1) - Beam_DIM_Axis_List(i)
            ' Only A_L is assigned in this reused structure, so every record carries the other
            ' fields' default values.
            FilePut(FileNum, STR_BEAM_DIM_SPAN_INFO_EMPTY, i) ''''''Export to File
        Next i
        FileClose(FileNum)

        'Ghi thong tin cua cac goi tua cot
        FileNum = FreeFile()
        If File.Exists(VER_TD_FILE) Then
            File.Delete(VER_TD_FILE)
        End If

        FileOpen(FileNum, VER_TD_FILE, OpenMode.Random, OpenAccess.Write, , Len(Beam_DIM_SUP_List(0)))
        For i = 1 To Beam_DIM_Axis_Num
            ' Entries are copied as they stand; after a pick in this form they are the empty
            ' values left by ReDim.
            STR_BEAM_DIM_SUP_INFO_EMPTY = Beam_DIM_SUP_List(i)
            FilePut(FileNum, STR_BEAM_DIM_SUP_INFO_EMPTY, i) ''''''Export to File
        Next i
        FileClose(FileNum)
    End Sub


    Private Sub btnThemX_Click(sender As System.Object, e As System.EventArgs) Handles btnThemX.Click
        THEM_TRUC_X()
        Ve_hinh_truc_XY(PictureBox1, Liv_X, Liv_Y)
    End Sub

    Private Sub btnSuaX_Click(sender As System.Object, e As System.EventArgs) Handles btnSuaX.Click
        ' Edits the focused row. Non-numeric spacing text leaves the row untouched.
        If Liv_X.FocusedItem Is Nothing Then Exit Sub
        Dim r As Integer = Liv_X.FocusedItem.Index
        Dim kc As Decimal
        If Not Decimal.TryParse(txt_kcX.Text.Trim(), kc) Then Exit Sub
        Liv_X.Items(r).SubItems(1).Text = txt_kcX.Text.Trim()
        ' The seed row has only three columns, so the section sizes are written only to rows that
        ' have columns 3 to 5.
        If Liv_X.Items(r).SubItems.Count > 5 Then
            Liv_X.Items(r).SubItems(3).Text = txt_BX.Text.Trim()
            Liv_X.Items(r).SubItems(4).Text = txt_HX.Text.Trim()
            Liv_X.Items(r).SubItems(5).Text = txt_B1X.Text.Trim()
        End If
        ' Recomputes numbers and running totals from the edited row down, because every later
        ' total depends on this spacing.
        UpdateRowIndex(r)
        Ve_hinh_truc_XY(PictureBox1, Liv_X, Liv_Y)
    End Sub

    Private Sub btnXoaX_Click(sender As System.Object, e As System.EventArgs) Handles btnXoaX.Click
        Try
            If Liv_X.Items.Count = 0 Then
                MsgBox("Dòng chưa có thông tin.", vbOKOnly, "Thông báo!")
            ElseIf Liv_X.SelectedItems.Count <= 0 Then
                MsgBox("Chọn trục cần xóa.", vbOKOnly, "Thông báo")
            Else
                ' Only the first selected row is removed; renumbering starts at its old index, and
                ' removing the last row leaves nothing to renumber.
                Dim index As Integer = Liv_X.SelectedIndices(0)
                Liv_X.Items.RemoveAt(index)
                UpdateRowIndex(index)
                Ve_hinh_truc_XY(PictureBox1, Liv_X, Liv_Y)
            End If
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Adds one X row. An empty grid gets the seed row whatever the spacing box holds; otherwise
    ''' the spacing must pass IsNumeric or nothing is added.
    ''' </summary>
    Public Sub THEM_TRUC_X()
        Dim ITem_L1 As ListViewItem
        Dim k As Integer
        Dim ValAx As Integer
        With Liv_X
            If Liv_X.Items.Count = 0 Then
                ITem_L1 = New ListViewItem(Liv_X.Items.Count + 1)
                ITem_L1.SubItems.Add(0)
                ITem_L1.SubItems.Add(0)
                Liv_X.Items.Add(ITem_L1)
            Else
                If IsNumeric(txt_kcX.Text) Then
                    ITem_L1 = New ListViewItem(Liv_X.Items.Count + 1)
                    ITem_L1.SubItems.Add(txt_kcX.Text)
                    'Tinh truc cong don
                    ValAx = 0
                    ' Total of all existing spacings plus the new one, held in an Integer.
                    ' Spacings 3000 and 4500.5 give 7500 because the half rounds to even.
                    For k = 0 To Liv_X.Items.Count - 1
                        ValAx += CDbl(Liv_X.Items(k).SubItems(1).Text)
                    Next
                    ValAx += CDbl(txt_kcX.Text)
                    ITem_L1.SubItems.Add(ValAx)

                    ITem_L1.SubItems.Add(txt_BX.Text)
                    ITem_L1.SubItems.Add(txt_HX.Text)
                    ITem_L1.SubItems.Add(Me.txt_B1X.Text)
                    Liv_X.Items.Add(ITem_L1)
                End If
            End If
        End With
    End Sub

    ''' <summary>
    ''' Walks Liv_X from row i to the end, setting each row's number to its position plus 1 and its
    ''' running total to its own spacing plus the previous row's total (0 for the first row).
    ''' Example: spacings 0, 3000, 4500 with row 1 changed to 3600 give totals 0, 3600, 8100.
    ''' Decimal.Parse throws on non-numeric cells.
    ''' </summary>
    Private Sub UpdateRowIndex(ByVal i As Integer)
        Dim k As Integer
        Dim Val1 As Decimal
        Dim Val2 As Decimal
        For k = i To Liv_X.Items.Count - 1
            Val1 = Decimal.Parse(Liv_X.Items(k).SubItems(1).Text)
            Val2 = 0
            If k > 0 Then
                Val2 = Decimal.Parse(Liv_X.Items(k - 1).SubItems(2).Text)
            End If
            Liv_X.Items(k).SubItems(0).Text = k + 1
            Liv_X.Items(k).SubItems(2).Text = Val1 + Val2
        Next k
    End Sub

    ''' <summary>
    ''' Copies the focused row into the edit boxes so that btnSuaX can write them back; the seed row
    ''' fills only the spacing box.
    ''' </summary>
    Private Sub Liv_X_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Liv_X.SelectedIndexChanged
        Dim r As ListView = DirectCast(sender, ListView)
        If r.FocusedItem Is Nothing Then Exit Sub
        Dim i As Integer = r.FocusedItem.Index
        If i >= 0 Then
            txt_kcX.Text = r.Items(i).SubItems(1).Text
            If r.Items(i).SubItems.Count > 5 Then
                txt_BX.Text = r.Items(i).SubItems(3).Text
                txt_HX.Text = r.Items(i).SubItems(4).Text
                txt_B1X.Text = r.Items(i).SubItems(5).Text
            End If
        End If
    End Sub

    Private Sub btn_del_all_H_Click(sender As System.Object, e As System.EventArgs) Handles btn_del_all_H.Click
        Try
            ' Removes from the last index down, so the indices still to be removed stay valid
            ' after each removal.
            For i As Integer = Liv_H.Items.Count - 1 To 0 Step -1
                Liv_H.Items.RemoveAt(i)
            Next
        Catch ex As Exception
        End Try
    End Sub

    Private Sub btn_del_all_x_Click(sender As System.Object, e As System.EventArgs) Handles btn_del_all_x.Click
        Try
            For i As Integer = Liv_X.Items.Count - 1 To 0 Step -1
                Liv_X.Items.RemoveAt(i)
            Next
        Catch ex As Exception
        End Try
    End Sub

    Private Sub btn_del_all_y_Click(sender As System.Object, e As System.EventArgs) Handles btn_del_all_y.Click
        Try
            For i As Integer = Liv_Y.Items.Count - 1 To 0 Step -1
                Liv_Y.Items.RemoveAt(i)
            Next
        Catch ex As Exception
        End Try
    End Sub

    Private Sub btnThemY_Click(sender As System.Object, e As System.EventArgs) Handles btnThemY.Click
        THEM_TRUC_Y()
        Ve_hinh_truc_XY(PictureBox1, Liv_X, Liv_Y)
    End Sub

    ''' <summary>
    ''' Y counterpart of btnSuaX. It writes columns 3 to 5 without checking the column count, and
    ''' renumbers through UpdateRowIndex_Y instead of UpdateRowIndex.
    ''' </summary>
    Private Sub btnSuaY_Click(sender As System.Object, e As System.EventArgs) Handles btnSuaY.Click
        If Liv_Y.FocusedItem Is Nothing Then Exit Sub
        Dim r As Integer = Liv_Y.FocusedItem.Index
        Dim kc As Decimal
        If Not Decimal.TryParse(txt_kcY.Text.Trim(), kc) Then Exit Sub
        Liv_Y.Items(r).SubItems(1).Text = txt_kcY.Text.Trim()
        Liv_Y.Items(r).SubItems(3).Text = txt_BY.Text.Trim()
        Liv_Y.Items(r).SubItems(4).Text = txt_HY.Text.Trim()
        Liv_Y.Items(r).SubItems(5).Text = txt_B1Y.Text.Trim()
        UpdateRowIndex_Y(r)
        Ve_hinh_truc_XY(PictureBox1, Liv_X, Liv_Y)
    End Sub

    Private Sub btnXoaY_Click(sender As System.Object, e As System.EventArgs) Handles btnXoaY.Click
        Try
            If Liv_Y.Items.Count = 0 Then
                MsgBox("Dòng chưa có thông tin.", vbOKOnly, "Thông báo!")
            ElseIf Liv_Y.SelectedItems.Count <= 0 Then
                MsgBox("Chọn trục cần xóa.", vbOKOnly, "Thông báo")
            Else
                ' Same removal rule as the X grid: the first selected row goes, and the Y grid is
                ' renumbered from that index.
                Dim index As Integer = Liv_Y.SelectedIndices(0)
                Liv_Y.Items.RemoveAt(index)
                UpdateRowIndex_Y(index)
                Ve_hinh_truc_XY(PictureBox1, Liv_X, Liv_Y)
            End If
        Catch ex As Exception

        End Try
    End Sub

End Class

' A Windows form, opened by an AutoCAD command, that builds the structural axis grid in two list
' views, one each for X and Y, plus a level list for Z. Each axis row holds its number, its
' spacing from the previous axis, its running coordinate and three section texts. Picked drawing
' points are rounded, deduplicated and ordered in the shared globals Beam_DIM_Axis_List and
' Beam_DIM_Axis_Num. The Relist methods then turn the gaps between those points into appended
' rows. Manual add, edit and delete keep the coordinates consistent through UpdateRowIndex, and
' every change ends with a redraw of PicXY. Field values and the last tab are restored on load and
' written back to globals on close.
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.ApplicationServices.Core
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.Runtime
Imports System.IO

Partial Public Class frm_MBKC
    Inherits System.Windows.Forms.Form

    Friend WithEvents btn_del_all_z As System.Windows.Forms.Button
    Friend WithEvents btn_Get_data_z As System.Windows.Forms.Button
    Friend WithEvents btnSuaZ As System.Windows.Forms.Button
    ''' <summary>
    ''' Filled by TangZManager when the form loads and drawn into Pic_Z together with the X and Y
    ''' lists.
    ''' </summary>
    Friend WithEvents Liv_Z As System.Windows.Forms.ListView
    Friend WithEvents ColumnHeader14 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader15 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader16 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader17 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader18 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader25 As System.Windows.Forms.ColumnHeader
    Friend WithEvents txt_kcZ As System.Windows.Forms.TextBox
    Friend WithEvents btnXoaZ As System.Windows.Forms.Button
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents btnThemZ As System.Windows.Forms.Button
    Friend WithEvents bXuatLuoiTang As System.Windows.Forms.Button
    Friend WithEvents bChonViTriMB3d As System.Windows.Forms.Button
    Friend WithEvents tbXName As System.Windows.Forms.TextBox
    ''' <summary>
    ''' Its Checked state is passed to Ve_hinh_cao_Z when the form loads.
    ''' </summary>
    Friend WithEvents chkXZ As System.Windows.Forms.CheckBox

    ''' <summary>
    ''' ShowModalDialog blocks until the form closes. Each run builds a new form, so nothing carries
    ''' over except through the globals and the saved settings.
    ''' </summary>
    <CommandMethod("MBKC_SXCAD")> Public Sub form()
        Dim frm As New frm_MBKC
        Autodesk.AutoCAD.ApplicationServices.Application.ShowModalDialog(frm)
    End Sub

    Private Sub Form2_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        RestoreFormSetting(Me)
        Khoi_Tao_sxcad()
        ' Set from the smaller side of PicXY before the first drawing. A 600×500 box gives 350.
        kkkkk = Math.Min(PicXY.Width, PicXY.Height) - 150
        Ve_hinh_truc_XY(PicXY, Liv_X, Liv_Y)

        If SelectLevelOnly Then
            Tab_MB.Visible = False
        End If

        tbTienTo.Text = N0
        txt_Xcot.Text = B0.ToString
        txt_Ycot.Text = H0.ToString
        txt_X1cot.Text = L0.ToString
        txt_Y1cot.Text = Bt0.ToString

        ' GetValue returns Nothing when the key is missing and "" when only the value is missing.
        ' Both cases fall back to Tab_MB below.
        Dim lastTabName As String = My.Computer.Registry.GetValue("HKEY_CURRENT_USER\Software\sxCAD\mat_bang_ket_cau", "LastTabPage", "")
        If String.IsNullOrEmpty(lastTabName) Then
            TabControl1.SelectedTab = Tab_MB
        Else
            ' The string indexer matches a tab's Name and returns Nothing when none matches, which
            ' the next check handles.
            Dim targetTab As TabPage = TabControl1.TabPages(lastTabName)
            If targetTab IsNot Nothing Then
                TabControl1.SelectedTab = targetTab
            Else
                TabControl1.SelectedTab = Tab_MB
            End If
        End If

        TangZManager.LoadTangZToListView(Liv_Z)
        Ve_hinh_cao_Z(Pic_Z, Liv_X, Liv_Y, Liv_Z, chkXZ.Checked)
    End Sub

    Private Sub frm_MBKC_Closing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        ' TryParse writes 0 when it fails, so a box left non-numeric resets its global to 0 for
        ' the next run.
        N0 = tbTienTo.Text
        Double.TryParse(txt_Xcot.Text, B0)
        Double.TryParse(txt_Ycot.Text, H0)
        Double.TryParse(txt_X1cot.Text, L0)
        Double.TryParse(txt_Y1cot.Text, Bt0)
        SaveFormSertting(Me, "MBKC")
    End Sub

    ''' <summary>
    ''' Rebuilds Beam_DIM_Axis_List from picked points, using their Y values, and appends the
    ''' resulting spacings to Liv_Y.
    ''' </summary>
    Private Sub btn_Get_data_y_Click(sender As Object, e As EventArgs) Handles btn_Get_data_y.Click
        ' An empty list first gets its origin row. Relist_Axis_Y then takes its append branch, so
        ' the first picked point lines up with coordinate 0.
        If Liv_Y.Items.Count = 0 Then
            THEM_TRUC_Y()
        End If
        Dim Pts As New ArrayList
        ' Checked after picking. When it is set, the picks are discarded and the lists stay
        ' unchanged.
        SYS_GET_OUT = False

        ' The form is hidden so points can be picked in the drawing. Leaving the Using block
        ' shows it again on every path.
        Using ui As EditorUserInteraction = Core.Application.DocumentManager.MdiActiveDocument.Editor.StartUserInteraction(Me)
        Pts = Get_Point_Array("Chọn các điểm là các trục: ")

        If SYS_GET_OUT Then
            ''''
        ElseIf Pts.Count < 2 Then
            MsgBox("Số lượng điểm chọn tối thiểu là 2!", MsgBoxStyle.Information, "Thông báo!")
        Else
            Using doclock As DocumentLock = Core.Application.DocumentManager.MdiActiveDocument.LockDocument()
                ' The axis list is rebuilt from scratch on each pick and is one-based. Index 0 is
                ' never filled here.
                Beam_DIM_Axis_Num = 0

                Dim j As Integer
                Dim i As Integer
                Dim check As Boolean

                For i = 1 To Pts.Count

                    Dim pt = CType(Pts(i - 1), Point3d)
                    Dim _y As Decimal
                    ' Rounds to a whole unit, with midpoints going to the even value. Picks at
                    ' 1999.6 and 2000.4 both become 2000 and count as one axis.
                    _y = Math.Round(pt.Y)

                    check = False
                    For j = 1 To Beam_DIM_Axis_Num
                        If Beam_DIM_Axis_List(j) = _y Then
                            check = True
                            Exit For
                        End If
                    Next

                    If check = False Then
                        Beam_DIM_Axis_Num += 1
                        ReDim Preserve Beam_DIM_Axis_List(Beam_DIM_Axis_Num)
                        Beam_DIM_Axis_List(Beam_DIM_Axis_Num) = _y
                    End If
                Next

                ' ReDim without Preserve clears the support entries and sizes them to the new axis
                ' count.
                ReDim Beam_DIM_SUP_List(Beam_DIM_Axis_Num)
                Section_Sap_Xep_Lai_Truc_Theo_Toa_Do()
                Relist_Axis_Y()
                Relist_Support()
            End Using
        End If

        End Using
    End Sub

    ''' <summary>
    ''' Same flow as the Y handler, but it keys axes on each point's X value and fills Liv_X.
    ''' </summary>
    Private Sub btn_Get_data_x_Click(sender As Object, e As EventArgs) Handles btn_Get_data_x.Click
        If Liv_X.Items.Count = 0 Then
            THEM_TRUC_X()
        End If
        Dim Pts As New ArrayList
        SYS_GET_OUT = False

        Using ui As EditorUserInteraction = Core.Application.DocumentManager.MdiActiveDocument.Editor.StartUserInteraction(Me)
        Pts = Get_Point_Array("Chọn các điểm là các trục: ")

        If SYS_GET_OUT Then
            ''''
        ElseIf Pts.Count < 2 Then
            MsgBox("Số lượng điểm chọn tối thiểu là 2!", MsgBoxStyle.Information, "Thông báo!")
        Else
            Using doclock As DocumentLock = Core.Application.DocumentManager.MdiActiveDocument.LockDocument()
                Beam_DIM_Axis_Num = 0
                Dim j As Integer
                Dim i As Integer
                Dim check As Boolean

                For i = 1 To Pts.Count
                    Dim pt = CType(Pts(i - 1), Point3d)
                    Dim _x As Decimal
                    _x = Math.Round(pt.X)
                    check = False

                    For j = 1 To Beam_DIM_Axis_Num
                        If Beam_DIM_Axis_List(j) = _x Then
                            check = True
                            Exit For
                        End If
                    Next

                    If check = False Then
                        Beam_DIM_Axis_Num += 1
                        ReDim Preserve Beam_DIM_Axis_List(Beam_DIM_Axis_Num)
                        Beam_DIM_Axis_List(Beam_DIM_Axis_Num) = _x
                    End If
                Next

                ReDim Beam_DIM_SUP_List(Beam_DIM_Axis_Num)
                Section_Sap_Xep_Lai_Truc_Theo_Toa_Do()
                Relist_Axis_X()
                Relist_Support()
            End Using
        End If
        End Using
    End Sub

    Private Sub Section_Sap_Xep_Lai_Truc_Theo_Toa_Do()
        Dim i As Integer
        Dim j As Integer

        ' Compares every pair i < j in positions 1..Beam_DIM_Axis_Num and hands the pair to
        ' Trao_Doi_Gia_Tri whenever the earlier value is larger.
        For i = 1 To Beam_DIM_Axis_Num - 1
            For j = i + 1 To Beam_DIM_Axis_Num
                If Beam_DIM_Axis_List(i) > Beam_DIM_Axis_List(j) Then
                    Trao_Doi_Gia_Tri(Beam_DIM_Axis_List(i), Beam_DIM_Axis_List(j))
                End If
            Next
        Next
    End Sub

    Private Sub Relist_Axis_X()
        Dim itm As ListViewItem
        With Liv_X
            ' Adds only the origin row, with three columns and no section texts. The pick handlers
            ' add this row before picking, so after a pick the append branch runs.
            If Liv_X.Items.Count = 0 Then
                itm = New ListViewItem(CStr(Liv_X.Items.Count + 1))
                itm.SubItems.Add(CStr(0))
                itm.SubItems.Add(CStr(0))
                Liv_X.Items.Add(itm)
            Else
                Dim i As Integer
                Dim kc As Decimal
                Dim kc1 As Decimal
                Dim ktg As Decimal

                ' N axes give N-1 new rows. Existing rows are kept, and each row's number
                ' continues from the current count. Axes at 1000, 4000 and 8500 after the origin
                ' row add spacings 3000 and 4500.
                For i = 1 To Beam_DIM_Axis_Num - 1
                    kc = Beam_DIM_Axis_List(i)
                    kc1 = Beam_DIM_Axis_List(i + 1)
                    ' Int floors the difference.
                    ktg = Int(kc1 - kc)

                    itm = New ListViewItem(CStr(Liv_X.Items.Count + 1))
                    itm.SubItems.Add(CStr(ktg))
                    Dim so As Decimal = Nothing
                    ' The new row's coordinate is the sum of every existing spacing plus the new
                    ' one. Existing 0 and 3000 with a new 4500 give 7500. Cell text is converted
                    ' to Decimal implicitly, so non-numeric text throws.
                    For k As Integer = 0 To Liv_X.Items.Count - 1
                        so += Liv_X.Items(k).SubItems(1).Text
                    Next
                    so += ktg
                    itm.SubItems.Add(CStr(so))
                    itm.SubItems.Add(txt_BX.Text)
                    itm.SubItems.Add(txt_HX.Text)
                    itm.SubItems.Add(txt_B1X.Text)
                    Liv_X.Items.Add(itm)
                Next i
            End If
        End With
        Ve_hinh_truc_XY(PicXY, Liv_X, Liv_Y)
    End Sub

    ''' <summary>
    ''' Mirrors Relist_Axis_X for Liv_Y and the Y-section text boxes.
    ''' </summary>
    Private Sub Relist_Axis_Y()
        Dim itm As ListViewItem

        With Liv_Y
            If Liv_Y.Items.Count = 0 Then
                itm = New ListViewItem(CStr(Liv_Y.Items.Count + 1))
                itm.SubItems.Add(CStr(0))
                itm.SubItems.Add(CStr(0))
                Liv_Y.Items.Add(itm)
            Else
                Dim i As Integer
                Dim kc As Decimal
                Dim kc1 As Decimal
                Dim ktg As Decimal

                For i = 1 To Beam_DIM_Axis_Num - 1
                    kc = Beam_DIM_Axis_List(i)
                    kc1 = Beam_DIM_Axis_List(i + 1)
                    ktg = Int(kc1 - kc)

                    itm = New ListViewItem(CStr(Liv_Y.Items.Count + 1))
                    itm.SubItems.Add(CStr(ktg))
                    ' As in the X version, the sum includes rows added earlier in this same loop,
                    ' so each coordinate builds on the last one.
                    Dim so As Decimal = Nothing
                    For k As Integer = 0 To Liv_Y.Items.Count - 1
                        so += Liv_Y.Items(k).SubItems(1).Text
                    Next
                    so += ktg
                    itm.SubItems.Add(CStr(so))
                    itm.SubItems.Add(txt_BY.Text)
                    itm.SubItems.Add(txt_HY.Text)
                    itm.SubItems.Add(txt_B1Y.Text)
                    Liv_Y.Items.Add(itm)
                Next

            End If
        End With
        Ve_hinh_truc_XY(PicXY, Liv_X, Liv_Y)
    End Sub

    Private Sub Relist_Support()
    End Sub

    ''' <summary>
    ''' Writes two random-access files beside the running assembly. One holds a span record per gap
    ''' between consecutive axes, and the other holds a support record per axis. Both use one-based
    ''' record numbers.
    ''' </summary>
    Sub Save_Beam_DIM()
        Dim str As String
        Dim str_axis_x As String
        Dim str_axis_x1 As String
        str = Reflection.Assembly.GetExecutingAssembly.Location
        str = Path.GetDirectoryName(str)
        ' Makes sure the folder path ends in a separator before the file names are appended.
        If Strings.Right(str, 1) = "\" Then
        Else
            str += "\"
        End If

        str_axis_x = str + "Axisx1.arx"
        str_axis_x1 = str + "Axisx2.arx"

        Dim i As Integer
        Dim FNum As Integer
        FNum = FreeFile()

        Dim Span As STR_BEAM_DIM_SPAN_INFO
        Dim Sup As STR_BEAM_DIM_SUP_INFO

        ' Deleting first stops records left from a longer earlier save from surviving past the new
        ' count.
        If System.IO.File.Exists(str_axis_x) Then
            System.IO.File.Delete(str_axis_x)
        End If

        ' The record length comes from element 0 of Beam_DIM_Span_List, so that array must already
        ' exist. With fewer than two axes the loop writes nothing and the file is left empty.
        FileOpen(FNum, str_axis_x, OpenMode.Random, OpenAccess.Write, , Len(Beam_DIM_Span_List(0)))
        For i = 1 To Beam_DIM_Axis_Num - 1
            ' A span runs from its axis to the next one in the sorted list.
            Span.A_L = Beam_DIM_Axis_List(i + 1) - Beam_DIM_Axis_List(i)
            FilePut(FNum, Span, i)
        Next
        FileClose(FNum)

        '================================
        FNum = FreeFile()
        If System.IO.File.Exists(str_axis_x1) Then
            System.IO.File.Delete(str_axis_x1)
        End If

        ' Records 1..Beam_DIM_Axis_Num come from Beam_DIM_SUP_List, which each pick clears and
        ' resizes.
        FileOpen(FNum, str_axis_x1, OpenMode.Random, OpenAccess.Write, , Len(Beam_DIM_SUP_List(0)))
        For i = 1 To Beam_DIM_Axis_Num
            Sup = Beam_DIM_SUP_List(i)
            FilePut(FNum, Sup, i)
        Next
        FileClose(FNum)
    End Sub

    Private Sub btnThemX_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnThemX.Click
        THEM_TRUC_X()
        Ve_hinh_truc_XY(PicXY, Liv_X, Liv_Y)
    End Sub

    ''' <summary>
    ''' Overwrites the selected row's spacing and, for full rows, its section texts. It then
    ''' recomputes numbers and coordinates from that row down.
    ''' </summary>
    Private Sub btnSuaX_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSuaX.Click
        Try
            If Liv_X.Items.Count = 0 Then
                MsgBox("The line has no information.", MsgBoxStyle.OkOnly, "Notification")
                Exit Sub
            End If
            If Liv_X.SelectedItems.Count <= 0 Then
                MsgBox("Select the axis to edit.", MsgBoxStyle.OkOnly, "Notification")
                Exit Sub
            End If
            With Liv_X
                Dim i As Integer = .SelectedIndices(0)
                Dim kcX As Decimal
                If Not Decimal.TryParse(txt_kcX.Text.Trim(), kcX) Then
                    MsgBox("The spacing must be a number.", MsgBoxStyle.OkOnly, "Notification")
                    Exit Sub
                End If
                .Items(i).SubItems(1).Text = txt_kcX.Text.Trim
                ' The origin row has only three subitems, so its section columns are skipped.
                If .Items(i).SubItems.Count > 5 Then
                    .Items(i).SubItems(3).Text = txt_BX.Text.Trim
                    .Items(i).SubItems(4).Text = txt_HX.Text.Trim
                    .Items(i).SubItems(5).Text = txt_B1X.Text.Trim
                End If
                ' Coordinates of every later row depend on this spacing, so the recalculation
                ' starts at the edited row.
                UpdateRowIndex(Liv_X, i)
            End With
            Ve_hinh_truc_XY(PicXY, Liv_X, Liv_Y)
        Catch ex As Autodesk.AutoCAD.Runtime.Exception

        End Try
    End Sub

    ''' <summary>
    ''' Removes the selected row and renumbers and recomputes coordinates from its position. When
    ''' the first row is removed, the new first row's coordinate becomes its own spacing.
    ''' </summary>
    Private Sub btnXoaX_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnXoaX.Click
        If Liv_X.Items.Count = 0 Then
            MsgBox("Dòng chưa có thông tin.", MsgBoxStyle.OkOnly, "Thông báo!")
        ElseIf Liv_X.SelectedItems.Count <= 0 Then
            MsgBox("Chọn trục cần xóa.", MsgBoxStyle.OkOnly, "Thông báo")
        Else
            Try
                With Liv_X
                    Dim i As Integer = .SelectedIndices(0)
                    .Items.RemoveAt(i)
                    UpdateRowIndex(Liv_X, i)
                    Ve_hinh_truc_XY(PicXY, Liv_X, Liv_Y)
                End With
            Catch ex As Autodesk.AutoCAD.Runtime.Exception
            End Try
        End If
    End Sub


    ''' <summary>
    ''' An empty list gets the origin row. Otherwise the row is appended only when txt_kcX is
    ''' numeric, and non-numeric text adds nothing and shows no message. The coordinate is the sum
    ''' of all spacings plus the new one.
    ''' </summary>
    Sub THEM_TRUC_X()
        With Liv_X
            Dim itm As ListViewItem
            If Liv_X.Items.Count = 0 Then
                itm = New ListViewItem(CStr(Liv_X.Items.Count + 1))
                itm.SubItems.Add(CStr(0))
                itm.SubItems.Add(CStr(0))
                Liv_X.Items.Add(itm)
            Else
                If IsNumeric(txt_kcX.Text) Then
                    itm = New ListViewItem(CStr(Liv_X.Items.Count + 1))
                    itm.SubItems.Add(CStr(txt_kcX.Text))

                    Dim so As Decimal = Nothing
                    For k As Integer = 0 To Liv_X.Items.Count - 1
                        so += Liv_X.Items(k).SubItems(1).Text
                    Next
                    so += txt_kcX.Text
                    itm.SubItems.Add(CStr(so))
                    itm.SubItems.Add(txt_BX.Text)
                    itm.SubItems.Add(txt_HX.Text)
                    itm.SubItems.Add(txt_B1X.Text)
                    Liv_X.Items.Add(itm)
                End If
            End If
        End With
    End Sub

    ''' <summary>
    ''' From row i to the end, each row is numbered i+1 and given the coordinate spacing plus the
    ''' previous row's coordinate. Row 0's coordinate equals its own spacing. Spacings 0, 3000 and
    ''' 4500 give 0, 3000 and 7500.
    ''' </summary>
    Private Sub UpdateRowIndex(ByVal Liv_X As ListView, ByVal i As Integer)
        Try
            ' The parameter i doubles as the loop variable. A start index past the last row does
            ' nothing.
            For i = i To (Liv_X.Items.Count - 1)
                Dim a As Decimal = Decimal.Parse(Liv_X.Items(i).SubItems(1).Text)
                Dim b As Decimal = Nothing
                If i > 0 Then
                    b = Decimal.Parse(Liv_X.Items(i - 1).SubItems(2).Text)
                End If
                Liv_X.Items(i).SubItems(0).Text = CStr(i + 1)
                Liv_X.Items(i).SubItems(2).Text = CStr(a + b)
            Next
        Catch ex As FormatException
        End Try
    End Sub
End Class

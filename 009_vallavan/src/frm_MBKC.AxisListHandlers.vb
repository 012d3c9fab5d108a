' Backs the MBKC_VALLAVAN command's modal dialog, where the user builds two lists of grid axes,
' Liv_X and Liv_Y. Each row holds a number, the spacing from the previous axis, the running
' distance from the first axis, and three size fields. Axes are added row by row or by picking
' points in the drawing. Picked points are rounded, deduplicated and sorted into the shared
' 1-based Beam_DIM_Axis_List, and rows are then appended from the gaps between them. Edits and
' deletions recompute running distances, and most changes end in a call to Main. Save_Beam_DIM
' writes whatever Beam_DIM_Axis_List last held, from either direction, to two random-access files
' beside the assembly.
Imports System
Imports System.IO
Imports System.Runtime.InteropServices
Imports System.Reflection
Imports Autodesk.AutoCAD.ApplicationServices.Application
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.Colors
Imports Autodesk.AutoCAD.ApplicationServices
Imports acad = Autodesk.AutoCAD.ApplicationServices.Application
Partial Public Class frm_MBKC
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' The graphics environment and dimension style are set up on every run. A new form instance is
    ''' then shown modally through AutoCAD, so the command waits until the dialog closes.
    ''' </summary>
    <CommandMethod("MBKC_VALLAVAN")> _
    Public Sub form()
        Khoi_Tao_Moi_Truong_Do_Hoa_LT()
        Khoi_Tao_Dim_Style(100)
        Dim Frm_moments_sagging_reinforcement As New frm_MBKC
        Autodesk.AutoCAD.ApplicationServices.Application.ShowModalDialog(Frm_moments_sagging_reinforcement)

    End Sub

    Private Sub Tab_MB_Click(sender As Object, e As EventArgs) Handles Tab_MB.Click
        ' Each tab click only records the page in lastTabPageUsed. The tab chosen on load comes
        ' from the LastTabPage registry value instead.
        lastTabPageUsed = Tab_MB
    End Sub
    Private Sub Tab_mat_dung_Click(sender As Object, e As EventArgs) Handles Tab_mat_dung.Click
        lastTabPageUsed = Tab_mat_dung
    End Sub
    Private Sub Tab_tien_luong_Click(sender As Object, e As EventArgs) Handles Tab_tien_luong.Click
        lastTabPageUsed = Tab_tien_luong
    End Sub
    Private Sub tab_mb_cot_Click(sender As Object, e As EventArgs) Handles tab_mb_cot.Click
        lastTabPageUsed = tab_mb_cot
    End Sub
    Private Sub Form2_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        RestoreFormSetting(Me)

        ' k is the smaller picture-box dimension minus 150; for example, a 600 by 450 box gives k
        ' = 300.
        k = Math.Min(PictureBox1.Width, PictureBox1.Height) - 150
        ' The text boxes start from module-level values that frm_MBKC_Closing writes back each
        ' time the form closes.
        tbTienTo.Text = N0
        txt_Xcot.Text = B0.ToString
        txt_Ycot.Text = H0.ToString
        txt_X1cot.Text = L0.ToString
        txt_Y1cot.Text = Bt0.ToString
        ' The registry value holds a tab page name. A missing value, or one that names no existing
        ' page, falls back to Tab_MB.
        Dim lastTabPageName As String = My.Computer.Registry.GetValue("HKEY_CURRENT_USER\Software\vallaVan\mat_bang_ket_cau", "LastTabPage", "")
        If String.IsNullOrEmpty(lastTabPageName) Then
            TabControl1.SelectedTab = Tab_MB
        Else
            Dim lastTabPage As TabPage = TabControl1.TabPages(lastTabPageName)
            If lastTabPage IsNot Nothing Then
                TabControl1.SelectedTab = lastTabPage
            Else
                TabControl1.SelectedTab = Tab_MB
            End If
        End If

    End Sub
    Private Sub frm_MBKC_Closing(sender As Object, e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        N0 = tbTienTo.Text

        ' Double.TryParse writes 0 to its target when the text does not parse, so an unreadable
        ' size is kept as 0 rather than its previous value.
        Double.TryParse(txt_Xcot.Text, B0)
        Double.TryParse(txt_Ycot.Text, H0)
        Double.TryParse(txt_X1cot.Text, L0)
        Double.TryParse(txt_Y1cot.Text, Bt0)

        ' The module values are updated before the form settings are saved under KYHIEU.
        SaveFormSertting(Me, KYHIEU)
    End Sub

    Private Sub btn_vao_cad_Click(sender As Object, e As EventArgs) Handles btn_vao_cad.Click
        View_AutoCAD()
    End Sub
    Private Sub btn_Get_data_y_Click(sender As Object, e As EventArgs) Handles btn_Get_data_y.Click
        ' A list that is still empty first gets its three-column origin row, so the span rows
        ' appended by Relist_Axis_Y follow it.
        If Liv_Y.Items.Count = 0 Then THEM_TRUC_Y()
        Dim arrPoints_span_beam_DIM As New ArrayList
        Dim ptStart_span_beam_DIM As Point3d
        Dim ptEnd3_span_beam_DIM As Point3d
        sys_get_out = False
        ' The form steps aside while points are picked in the drawing and comes back, still modal,
        ' when the Using block ends.
        Using ui As EditorUserInteraction = acad.DocumentManager.MdiActiveDocument.Editor.StartUserInteraction(Me)
        arrPoints_span_beam_DIM = Get_Point_Array("Chọn các điểm là các trục: ")
        ' When sys_get_out is true after Get_Point_Array, the axis data and lists are left
        ' untouched.
        If sys_get_out = True Then
        ElseIf arrPoints_span_beam_DIM.Count < 2 Then
            MsgBox("Số lượng điểm chọn tối thiểu là 2!", 64, "Thông báo!")
        Else
            ' The axis list is rebuilt from scratch, 1-based with slot 0 unused. Each point's Y is
            ' rounded by Math.Round, which takes halves to even, and is added only if no earlier
            ' point gave the same value. For example, Y = 0.4, 3000.2, 3000.4 and 7500 give axes
            ' 0, 3000 and 7500, with Beam_DIM_Axis_Num = 3.
            Beam_DIM_Axis_Num = 0
            Dim j As Integer
            For j = 1 To arrPoints_span_beam_DIM.Count
                ptStart_span_beam_DIM = arrPoints_span_beam_DIM(j - 1)
                Dim nx As Decimal = Math.Round(ptStart_span_beam_DIM.Y)
                Dim IFexit As Boolean = False
                Dim l As Integer
                For l = 1 To Beam_DIM_Axis_Num
                    If Beam_DIM_Axis_List(l) = nx Then
                        IFexit = True
                        Exit For
                    End If
                Next
                If IFexit = False Then
                    Beam_DIM_Axis_Num = Beam_DIM_Axis_Num + 1
                    ReDim Preserve Beam_DIM_Axis_List(0 To Beam_DIM_Axis_Num)
                    Beam_DIM_Axis_List(Beam_DIM_Axis_Num) = nx
                End If
            Next j
            ' The support array is re-created empty with one slot per axis, which drops earlier
            ' support data. Sorting afterwards only reorders the axis list, so this size stays
            ' valid.
            ReDim Beam_DIM_SUP_List(0 To Beam_DIM_Axis_Num)
            Section_Sap_Xep_Lai_Truc_Theo_Toa_Do()
            ' Rows are appended after whatever Liv_Y already holds. In the example, the origin row
            ' is followed by spacings 3000 and 4500 at distances 3000 and 7500.
            Relist_Axis_Y()

            Relist_Support()
        End If
        End Using
    End Sub

    Private Sub btn_Get_data_x_Click(sender As Object, e As EventArgs) Handles btn_Get_data_x.Click
        If Liv_X.Items.Count = 0 Then THEM_TRUC_X()
        Dim arrPoints_span_beam_DIM As New ArrayList
        Dim ptStart_span_beam_DIM As Point3d
        Dim ptEnd3_span_beam_DIM As Point3d
        sys_get_out = False
        Using ui As EditorUserInteraction = acad.DocumentManager.MdiActiveDocument.Editor.StartUserInteraction(Me)
        arrPoints_span_beam_DIM = Get_Point_Array("Chọn các điểm là các trục: ")
        If sys_get_out = True Then
        ElseIf arrPoints_span_beam_DIM.Count < 2 Then
            MsgBox("Số lượng điểm chọn tối thiểu là 2!", 64, "Thông báo!")
        Else

            Beam_DIM_Axis_Num = 0

            Dim j As Integer

            For j = 1 To arrPoints_span_beam_DIM.Count

                ptStart_span_beam_DIM = arrPoints_span_beam_DIM(j - 1)

                ' The pipeline matches the Y pick, but it is keyed on each point's X coordinate
                ' and feeds Liv_X.
                Dim nx As Decimal = Math.Round(ptStart_span_beam_DIM.X)

                Dim IFexit As Boolean = False

                Dim l As Integer

                For l = 1 To Beam_DIM_Axis_Num

                    If Beam_DIM_Axis_List(l) = nx Then

                        IFexit = True

                        Exit For

                    End If

                Next

                If IFexit = False Then

                    Beam_DIM_Axis_Num = Beam_DIM_Axis_Num + 1

                    ReDim Preserve Beam_DIM_Axis_List(0 To Beam_DIM_Axis_Num)

                    Beam_DIM_Axis_List(Beam_DIM_Axis_Num) = nx

                End If

            Next j

            ReDim Beam_DIM_SUP_List(0 To Beam_DIM_Axis_Num)
            Section_Sap_Xep_Lai_Truc_Theo_Toa_Do()
            Relist_Axis_X()

            Relist_Support()
        End If
        End Using
    End Sub

    Private Sub Section_Sap_Xep_Lai_Truc_Theo_Toa_Do()
        '' Sắp xếp theo thứ tự trục cac nhip
        Dim i As Integer
        ' Sorts slots 1 to Beam_DIM_Axis_Num in ascending order, in place. Each slot i ends with
        ' the smallest remaining value, because every later smaller value is passed to
        ' Trao_Doi_Gia_Tri with it. With fewer than two axes, the outer loop does not run.
        For i = 1 To Beam_DIM_Axis_Num - 1
            For j = i + 1 To Beam_DIM_Axis_Num
                If Beam_DIM_Axis_List(i) > Beam_DIM_Axis_List(j) Then
                    Call Trao_Doi_Gia_Tri(Beam_DIM_Axis_List(i), Beam_DIM_Axis_List(j))
                End If
            Next j
        Next i
    End Sub
    Private Sub Relist_Axis_X()
        With Liv_X

            ' An empty list receives only the three-column origin row and no spans. The pick
            ' handlers avoid this path by adding that row beforehand.
            If Liv_X.Items.Count = 0 Then

                Dim lvi As New ListViewItem((Liv_X.Items.Count + 1).ToString)

                lvi.SubItems.Add(0.ToString)
                lvi.SubItems.Add(0.ToString)

                Liv_X.Items.Add(lvi)

            Else
                Dim index As Integer

                For index = 1 To Beam_DIM_Axis_Num - 1
                    Dim xInfo1 As Decimal = Beam_DIM_Axis_List(index)
                    Dim xInfo2 As Decimal = Beam_DIM_Axis_List(index + 1)
                    ' The span is the gap between neighbouring sorted axes, so it is never
                    ' negative. Int leaves these already-rounded values unchanged.
                    Dim xInfo As Decimal = Int(xInfo2 - xInfo1)
                    Dim lvi As New ListViewItem((Liv_X.Items.Count + 1).ToString)
                    lvi.SubItems.Add(xInfo.ToString)
                    Dim khoangcach As Decimal = 0
                    Dim ix As Integer = 0
                    ' The running distance is the sum of every existing row's spacing column plus
                    ' the new gap. Each cell's text is converted to Decimal, and a cell that is
                    ' not numeric text makes the conversion throw.
                    For ix = 0 To Liv_X.Items.Count - 1
                        khoangcach = khoangcach + Liv_X.Items(ix).SubItems(1).Text
                    Next
                    khoangcach = khoangcach + xInfo


                    lvi.SubItems.Add(khoangcach.ToString)
                    ' Size columns 3 to 5 copy the current text boxes into every appended row, so
                    ' all spans from one pick share one set of sizes.
                    lvi.SubItems.Add(txt_BX.Text)
                    lvi.SubItems.Add(txt_HX.Text)
                    lvi.SubItems.Add(txt_B1X.Text)
                    Liv_X.Items.Add(lvi)


                Next
            End If
        End With
        ' Main runs once after the loop, whether or not any rows were added.
        Main()
    End Sub
    ''' <summary>
    ''' Mirrors Relist_Axis_X on Liv_Y, using the Y size boxes.
    ''' </summary>
    Private Sub Relist_Axis_Y()
        With Liv_Y

            If Liv_Y.Items.Count = 0 Then

                Dim lvi As New ListViewItem((Liv_Y.Items.Count + 1).ToString)

                lvi.SubItems.Add(0.ToString)
                lvi.SubItems.Add(0.ToString)

                Liv_Y.Items.Add(lvi)

            Else
                Dim index As Integer

                For index = 1 To Beam_DIM_Axis_Num - 1

                    Dim xInfo1 As Decimal = Beam_DIM_Axis_List(index)

                    Dim xInfo2 As Decimal = Beam_DIM_Axis_List(index + 1)

                    Dim xInfo As Decimal = Int(xInfo2 - xInfo1)

                    Dim lvi As New ListViewItem((Liv_Y.Items.Count + 1).ToString)

                    lvi.SubItems.Add(xInfo.ToString)

                    Dim khoangcach As Decimal = 0
                    Dim ix As Integer = 0
                    For ix = 0 To Liv_Y.Items.Count - 1
                        khoangcach = khoangcach + Liv_Y.Items(ix).SubItems(1).Text
                    Next
                    khoangcach = khoangcach + xInfo

                    lvi.SubItems.Add(khoangcach.ToString)
                    lvi.SubItems.Add(txt_BY.Text)
                    lvi.SubItems.Add(txt_HY.Text)
                    lvi.SubItems.Add(txt_B1Y.Text)
                    Liv_Y.Items.Add(lvi)


                Next

            End If

        End With
        Main()
    End Sub

    Private Sub Relist_Support()

    End Sub
    Public Sub Save_Beam_DIM()
        Dim path As String
        ' Both output files are written next to the loaded assembly. A backslash is appended only
        ' when the directory path lacks one.
        path = [Assembly].GetExecutingAssembly().Location()
        path = System.IO.Path.GetDirectoryName(path)
        If Strings.Right(path, 1) <> "\" Then path = path & "\"

        Dim WriteNumber1 As String = path & "Axisx1.arx"
        Dim WriteNumber2 As String = path & "Axisx2.arx"
        Dim fileNo As Integer = FreeFile()

        ' Random-mode FileOpen does not shorten an existing file. Deleting the file first keeps
        ' records from a longer earlier list from surviving.
        If System.IO.File.Exists(WriteNumber1) Then
            System.IO.File.Delete(WriteNumber1)
        End If

        ' The record length comes from one element of Beam_DIM_Span_List, so every record has that
        ' structure's size.
        FileOpen(fileNo, WriteNumber1, Microsoft.VisualBasic.OpenMode.Random, OpenAccess.Write, , Len(Beam_DIM_Span_List(0)))

        Dim ix As Integer

        Dim BeamDimInfo0 As STR_BEAM_DIM_SPAN_INFO

        ' Record numbers match axis slots. Axes 0, 3000 and 7500 give record 1 = 3000 and record 2
        ' = 4500. Only A_L is assigned in the reused structure, so its other fields stay at their
        ' defaults.
        For ix = 1 To Beam_DIM_Axis_Num - 1

            ' A span runs from its axis to the next one in the sorted list.
            BeamDimInfo0.A_L = Beam_DIM_Axis_List(ix + 1) - Beam_DIM_Axis_List(ix)
            FilePut(fileNo, BeamDimInfo0, ix)

        Next

        FileClose(fileNo)

        fileNo = FreeFile()

        If System.IO.File.Exists(WriteNumber2) Then

            System.IO.File.Delete(WriteNumber2)

        End If

        ' The support file holds one record per axis, with records 1 to Beam_DIM_Axis_Num copied
        ' from Beam_DIM_SUP_List. After a new pick, these are the freshly re-created entries.
        FileOpen(fileNo, WriteNumber2, Microsoft.VisualBasic.OpenMode.Random, OpenAccess.Write, , Len(Beam_DIM_SUP_List(0)))

        Dim iy As Integer

        Dim ColSuppInfo0 As STR_BEAM_DIM_SUP_INFO

        For iy = 1 To Beam_DIM_Axis_Num

            ColSuppInfo0 = Beam_DIM_SUP_List(iy)
            FilePut(fileNo, ColSuppInfo0, iy)

        Next

        FileClose(fileNo)

    End Sub
    Private Sub btnThemX_Click(sender As Object, e As EventArgs) Handles btnThemX.Click
        THEM_TRUC_X()
        Main()
    End Sub

    Private Sub btnSuaX_Click(sender As Object, e As EventArgs) Handles btnSuaX.Click
        ' Only full six-column rows can be edited, so the origin row is skipped. A spacing that is
        ' not a decimal cancels the edit without a message.
        If Liv_X.FocusedItem Is Nothing OrElse Liv_X.FocusedItem.SubItems.Count < 6 Then Exit Sub
        Dim kc As Decimal
        If Not Decimal.TryParse(txt_kcX.Text.Trim(), kc) Then Exit Sub
        Dim i As Integer = Liv_X.FocusedItem.Index

        Liv_X.Items(i).SubItems(1).Text = txt_kcX.Text.Trim()
        Liv_X.Items(i).SubItems(3).Text = txt_BX.Text.Trim()
        Liv_X.Items(i).SubItems(4).Text = txt_HX.Text.Trim()
        Liv_X.Items(i).SubItems(5).Text = txt_B1X.Text.Trim()
        ' Running distances are rebuilt from the edited row down. With spacings 0, 3000 and 4500,
        ' changing the second row to 3500 gives distances 0, 3500 and 8000.
        UpdateRowIndex(i)
        Main()
    End Sub

    Private Sub btnXoaX_Click(sender As Object, e As EventArgs) Handles btnXoaX.Click
        ' Only Autodesk runtime exceptions are caught, and they are ignored. Any other error
        ' propagates to the caller.
        Try
            If (Liv_X.Items.Count = 0) Then
                MsgBox("Dòng chưa có thông tin.", vbOKOnly, "Thông báo!")
                Exit Sub
            End If
            If (Liv_X.SelectedItems.Count <= 0) Then
                MsgBox("Chọn trục cần xóa.", vbOKOnly, "Thông báo")
                Exit Sub
            End If
            ' Only the first selected row is removed. Renumbering starts at its old index, which
            ' now holds the following row, so deleting the last row leaves nothing to recompute.
            Dim iSel As Integer = Liv_X.SelectedIndices(0)
            Liv_X.Items.RemoveAt(iSel)
            UpdateRowIndex(iSel)
            Main()

        Catch ex As Autodesk.AutoCAD.Runtime.Exception

        End Try
    End Sub
    ''' <summary>
    ''' Appends one axis row to Liv_X. The first row is the origin, with spacing and distance 0 and
    ''' only three columns. A later row needs numeric text in txt_kcX; otherwise nothing is added
    ''' and no message is shown.
    ''' </summary>
    Public Sub THEM_TRUC_X()
        txt_BX.Enabled = False
        txt_B1X.Enabled = False
        If Liv_X.Items.Count = 0 Then
            Dim lvi As New ListViewItem((Liv_X.Items.Count + 1).ToString)
            lvi.SubItems.Add(0.ToString)
            lvi.SubItems.Add(0.ToString)

            Liv_X.Items.Add(lvi)

        Else

            If IsNumeric(txt_kcX.Text) Then
                Dim lvi As New ListViewItem((Liv_X.Items.Count + 1).ToString)
                lvi.SubItems.Add(txt_kcX.Text)
                ' The distance is the sum of all spacings, fractions kept, as UpdateRowIndex gives it.
                Dim khoangcach As Decimal = 0
                Dim ix As Integer = 0
                For ix = 0 To Liv_X.Items.Count - 1
                    khoangcach = khoangcach + Liv_X.Items(ix).SubItems(1).Text
                Next
                ' The typed spacing is stored as text in column 1 and converted to Decimal only
                ' for the sum. For example, existing spacings 0 and 3000 with 4500 typed give a
                ' distance of 7500.
                khoangcach = khoangcach + txt_kcX.Text
                lvi.SubItems.Add(khoangcach.ToString)
                lvi.SubItems.Add(txt_BX.Text)
                lvi.SubItems.Add(txt_HX.Text)
                lvi.SubItems.Add(txt_B1X.Text)
                Liv_X.Items.Add(lvi)

            End If
        End If
    End Sub
    ''' <summary>
    ''' Recomputes every row from i to the end. The number becomes index + 1, and the distance
    ''' becomes the row's own spacing plus the previous row's distance; row 0 uses its spacing
    ''' alone. Rows before i are taken as already correct, and both parsed columns must hold decimal
    ''' text or Decimal.Parse throws.
    ''' </summary>
    Private Sub UpdateRowIndex(ByVal i As Integer)

        For index As Integer = i To Liv_X.Items.Count - 1
            Dim kc As Decimal = Decimal.Parse(Liv_X.Items(index).SubItems(1).Text)
            Dim vtt As Decimal = 0
            If index > 0 Then
                vtt = Decimal.Parse(Liv_X.Items(index - 1).SubItems(2).Text)
            End If
            Liv_X.Items(index).SubItems(0).Text = index + 1
            Liv_X.Items(index).SubItems(2).Text = (kc + vtt)
        Next
    End Sub

    Private Sub Liv_X_SelectedIndexChanged(sender As Object, e As EventArgs) Handles Liv_X.SelectedIndexChanged
        Dim lv = CType(sender, ListView)
        ' The focused row, not the selection, is copied into the edit boxes. The three-column
        ' origin row is ignored, which leaves the boxes as they were.
        Dim i As Integer = If(lv.FocusedItem Is Nothing, -1, lv.FocusedItem.Index)
        If (i >= 0) AndAlso lv.Items(i).SubItems.Count > 5 Then
            txt_kcX.Text = lv.Items(i).SubItems(1).Text
            txt_BX.Text = lv.Items(i).SubItems(3).Text
            txt_HX.Text = lv.Items(i).SubItems(4).Text
            txt_B1X.Text = lv.Items(i).SubItems(5).Text
        End If
    End Sub
    Private Sub btnThemY_Click(sender As Object, e As EventArgs) Handles btnThemY.Click
        THEM_TRUC_Y()
        Main()
    End Sub
    ''' <summary>
    ''' Same as btnSuaX_Click, but on Liv_Y, with distances recomputed by UpdateRowIndex_Y.
    ''' </summary>
    Private Sub btnSuaY_Click(sender As Object, e As EventArgs) Handles btnSuaY.Click
        If Liv_Y.FocusedItem Is Nothing OrElse Liv_Y.FocusedItem.SubItems.Count < 6 Then Exit Sub
        Dim kc As Decimal
        If Not Decimal.TryParse(txt_kcY.Text.Trim(), kc) Then Exit Sub
        Dim i As Integer = Liv_Y.FocusedItem.Index
        Liv_Y.Items(i).SubItems(1).Text = txt_kcY.Text.Trim()
        Liv_Y.Items(i).SubItems(3).Text = txt_BY.Text.Trim()
        Liv_Y.Items(i).SubItems(4).Text = txt_HY.Text.Trim()
        Liv_Y.Items(i).SubItems(5).Text = txt_B1Y.Text.Trim()
        UpdateRowIndex_Y(i)
        Main()
    End Sub
    ''' <summary>
    ''' Same as btnXoaX_Click, but on Liv_Y.
    ''' </summary>
    Private Sub btnXoaY_Click(sender As Object, e As EventArgs) Handles btnXoaY.Click

        Try
            If (Liv_Y.Items.Count = 0) Then
                MsgBox("Dòng chưa có thông tin.", vbOKOnly, "Thông báo!")
                Exit Sub
            End If
            If (Liv_Y.SelectedItems.Count <= 0) Then
                MsgBox("Chọn trục cần xóa.", vbOKOnly, "Thông báo")
                Exit Sub
            End If
            Dim iSel As Integer = Liv_Y.SelectedIndices(0)
            Liv_Y.Items.RemoveAt(iSel)
            UpdateRowIndex_Y(iSel)
            Main()

        Catch ex As Autodesk.AutoCAD.Runtime.Exception

        End Try
    End Sub

    ''' <summary>
    ''' Mirror of THEM_TRUC_X for Liv_Y. It disables txt_BY and txt_B1Y and reads the spacing from
    ''' txt_kcY.
    ''' </summary>
    Public Sub THEM_TRUC_Y()
        txt_BY.Enabled = False
        txt_B1Y.Enabled = False
        If Liv_Y.Items.Count = 0 Then
            Dim lvi As New ListViewItem((Liv_Y.Items.Count + 1).ToString)
            lvi.SubItems.Add(0.ToString)
            lvi.SubItems.Add(0.ToString)
            Liv_Y.Items.Add(lvi)
        Else
            If IsNumeric(txt_kcY.Text) Then
                Dim lvi As New ListViewItem((Liv_Y.Items.Count + 1).ToString)
                lvi.SubItems.Add(txt_kcY.Text)
                Dim khoangcach As Decimal = 0
                Dim ix As Integer = 0
                For ix = 0 To Liv_Y.Items.Count - 1
                    khoangcach = khoangcach + Liv_Y.Items(ix).SubItems(1).Text
                Next
                khoangcach = khoangcach + txt_kcY.Text
                lvi.SubItems.Add(khoangcach.ToString)
                lvi.SubItems.Add(txt_BY.Text)
                lvi.SubItems.Add(txt_HY.Text)
                lvi.SubItems.Add(txt_B1Y.Text)
                Liv_Y.Items.Add(lvi)
            End If
        End If
    End Sub


    ''' <summary>
    ''' Same as Liv_X_SelectedIndexChanged, filling the Y edit boxes.
    ''' </summary>
    Private Sub Liv_y_SelectedIndexChanged(sender As Object, e As EventArgs) Handles Liv_Y.SelectedIndexChanged
        Dim lv = CType(sender, ListView)
        Dim i As Integer = If(lv.FocusedItem Is Nothing, -1, lv.FocusedItem.Index)
        If (i >= 0) AndAlso lv.Items(i).SubItems.Count > 5 Then
            txt_kcY.Text = lv.Items(i).SubItems(1).Text
            txt_BY.Text = lv.Items(i).SubItems(3).Text
            txt_HY.Text = lv.Items(i).SubItems(4).Text
            txt_B1Y.Text = lv.Items(i).SubItems(5).Text
        End If

    End Sub
    ''' <summary>
    ''' Same recomputation as UpdateRowIndex, applied to Liv_Y.
    ''' </summary>
    Private Sub UpdateRowIndex_Y(ByVal i As Integer)

        For index As Integer = i To Liv_Y.Items.Count - 1
            Dim kc As Decimal = Decimal.Parse(Liv_Y.Items(index).SubItems(1).Text)
            Dim vtt As Decimal = 0
            If index > 0 Then
                vtt = Decimal.Parse(Liv_Y.Items(index - 1).SubItems(2).Text)
            End If

            Liv_Y.Items(index).SubItems(0).Text = index + 1
            Liv_Y.Items(index).SubItems(2).Text = (kc + vtt)
        Next
    End Sub
End Class

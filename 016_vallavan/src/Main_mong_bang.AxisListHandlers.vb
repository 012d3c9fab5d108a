' Keeps the axis list Liv_MB in step with the span and column text boxes and redraws it with
' SHOW_ANH after most changes. Each row holds a running number, a span length, the cumulative
' distance, the column width and the left-edge-to-centre offset. Rows come from manual entry or
' from points picked in the drawing. Picked points have their coordinates rounded and
' de-duplicated into the 1-based Beam_DIM_Axis_List, which is then sorted and turned into spans
' between neighbouring axes. UpdateRowIndex repairs the numbering and cumulative column after an
' edit or delete.
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput

Partial Public Class Main_mong_bang
    Inherits System.Windows.Forms.Form

    Private Sub btnThem_Click(sender As Object, e As EventArgs) Handles btnThem.Click
        THEM_TRUC_X()
        SHOW_ANH()
    End Sub

    ''' <summary>
    ''' Edits the focused row in place. Only the span is validated, and the width and offset text is
    ''' copied as typed. Rows from this index down are then recomputed so the cumulative column
    ''' reflects the new span.
    ''' </summary>
    Private Sub btnSua_Click(sender As Object, e As EventArgs) Handles btnSua.Click
        If Liv_MB.FocusedItem Is Nothing Then Return
        Dim _SelectedIndex As Integer = Liv_MB.FocusedItem.Index
        Dim L_moi As Decimal
        If Not Decimal.TryParse(txt_L_phu.Text.Trim(), L_moi) Then
            MsgBox("Khoảng cách nhịp phải là số.", vbOKOnly, "Thông báo!")
            Return
        End If
        Liv_MB.Items(_SelectedIndex).SubItems(1).Text = txt_L_phu.Text.Trim()
        Liv_MB.Items(_SelectedIndex).SubItems(3).Text = txt_RongCotMB.Text.Trim()
        Liv_MB.Items(_SelectedIndex).SubItems(4).Text = txt_MepTraiDenTim.Text.Trim()
        ' Rows above the edited one keep their cumulative values, so the recount starts here.
        UpdateRowIndex(_SelectedIndex)
        SHOW_ANH()
    End Sub

    ''' <summary>
    ''' Removes the first selected row. Only AutoCAD runtime exceptions are caught; any other error
    ''' still propagates.
    ''' </summary>
    Private Sub btnXoa_Click(sender As Object, e As EventArgs) Handles btnXoa.Click
        Try
            If Me.Liv_MB.Items.Count = 0 Then
                MsgBox("Dòng chưa có thông tin.", MsgBoxStyle.ApplicationModal, "Thông báo!")
                Return
            ElseIf Me.Liv_MB.SelectedItems.Count <= 0 Then
                MsgBox("Chọn nhịp cần xóa.", MsgBoxStyle.ApplicationModal, "Thông báo")
                Return
            End If

            Dim iSelectedIndex As Integer = Me.Liv_MB.SelectedIndices(0)
            Me.Liv_MB.Items.RemoveAt(iSelectedIndex)
            ' The row that moved into the deleted slot now needs the previous row's total. When
            ' the last row was deleted, the loop in UpdateRowIndex has nothing to do.
            UpdateRowIndex(iSelectedIndex)
            SHOW_ANH()
        Catch ex As Autodesk.AutoCAD.Runtime.Exception
        End Try
    End Sub

    ''' <summary>
    ''' Clears rows from the end backwards so each RemoveAt index stays valid. Unlike the other
    ''' handlers, it does not call SHOW_ANH.
    ''' </summary>
    Private Sub btn_del_all_Click(sender As Object, e As EventArgs) Handles btn_del_all.Click
        Try
            Dim i As Integer
            For i = Me.Liv_MB.Items.Count - 1 To 0 Step -1
                Me.Liv_MB.Items.RemoveAt(i)
            Next
        Catch ex As Autodesk.AutoCAD.Runtime.Exception
        End Try
    End Sub

    ''' <summary>
    ''' Calls THEM_TRUC_X when the list is empty so it has a row before the picked spans are appended;
    ''' Relist_Axis_X only adds spans when the list is not empty.
    ''' </summary>
    Private Sub btn_Get_data_Click(sender As Object, e As EventArgs) Handles btn_Get_data.Click
        If Me.Liv_MB.Items.Count = 0 Then THEM_TRUC_X()

        Dim TList As New ArrayList
        ' SYS_GET_OUT is reset before picking and read afterwards to tell a cancelled pick apart
        ' from a short one. The form is hidden so the user can pick in the drawing and is shown
        ' again on every path below.
        SYS_GET_OUT = False
        Me.Hide()
        TList = Get_Point_Array("Chọn các điểm là các trục: ")

        If SYS_GET_OUT = True Then
        ElseIf TList.Count < 2 Then
            MsgBox("Số lượng điểm chọn tối thiểu là 2!", MsgBoxStyle.Information, "Thông báo!")
        Else
            Dim iSelectedPoint As Autodesk.AutoCAD.Geometry.Point3d
            Dim SelectedX As Decimal
            Dim bIsExist As Boolean

            Beam_DIM_Axis_Num = 0
            For I As Integer = 1 To TList.Count
                iSelectedPoint = DirectCast(TList(I - 1), Autodesk.AutoCAD.Geometry.Point3d)
                ' Math.Round uses round-half-to-even, so for example 2.5 becomes 2 and 3.5 becomes
                ' 4. Points that round to the same X count as one axis.
                SelectedX = Math.Round(iSelectedPoint.X)
                bIsExist = False

                ' Entries 1 to Beam_DIM_Axis_Num hold the distinct values found so far, and index
                ' 0 is never filled. For example, X values 0.4, 6000.2, 3000 and 6000 store 0,
                ' 6000 and 3000, and the second 6000 is skipped.
                For K As Integer = 1 To Beam_DIM_Axis_Num
                    If Beam_DIM_Axis_List(K) = SelectedX Then
                        bIsExist = True
                        Exit For
                    End If
                Next

                If bIsExist = False Then
                    Beam_DIM_Axis_Num = Beam_DIM_Axis_Num + 1
                    ReDim Preserve Beam_DIM_Axis_List(Beam_DIM_Axis_Num)
                    Beam_DIM_Axis_List(Beam_DIM_Axis_Num) = SelectedX
                End If
            Next I

            ' ReDim without Preserve clears the support list and sizes it to the new axis count.
            ReDim Beam_DIM_SUP_List(0 To Beam_DIM_Axis_Num)
            ' Sorting must come before Relist_Axis_X, which takes neighbouring entries as spans.
            ' In the example, 0, 6000, 3000 becomes 0, 3000, 6000 and gives two spans of 3000.
            Section_Sap_Xep_Lai_Truc_Theo_Toa_Do()

            Relist_Axis_X()
        End If
        Me.Show()
    End Sub

    ''' <summary>
    ''' On an empty list, adds the base row with a span of 0 and a cumulative distance of 0.
    ''' Otherwise it adds a row whose span is txt_L_phu and whose cumulative distance is the sum of
    ''' every existing span plus that span. For example, with spans 0, 3000 and 4500 and a txt_L_phu
    ''' of 2000, the new row gets 9500. Non-numeric span text silently adds nothing.
    ''' </summary>
    Sub THEM_TRUC_X()
        Me.txt_TrucMB.Enabled = False

        If Me.Liv_MB.Items.Count = 0 Then
            Dim myItem As New ListViewItem(Me.Liv_MB.Items.Count + 1)
            myItem.SubItems.Add(0)
            myItem.SubItems.Add(0)
            myItem.SubItems.Add(Me.txt_RongCotMB.Text)
            myItem.SubItems.Add(Me.txt_MepTraiDenTim.Text)
            Me.Liv_MB.Items.Add(myItem)
        Else
            If Not IsNumeric(Me.txt_L_phu.Text) Then Exit Sub

            Dim myItem As New ListViewItem(Me.Liv_MB.Items.Count + 1)
            myItem.SubItems.Add(Me.txt_L_phu.Text)

            Dim k As Integer = New Integer
            ' The running total is held in an Integer, so summed text values are converted to
            ' whole numbers.
            For i As Integer = 0 To Me.Liv_MB.Items.Count - 1
                k = k + Me.Liv_MB.Items(i).SubItems(1).Text
            Next
            k = k + Me.txt_L_phu.Text

            myItem.SubItems.Add(k)
            myItem.SubItems.Add(Me.txt_RongCotMB.Text)
            myItem.SubItems.Add(Me.txt_MepTraiDenTim.Text)
            Me.Liv_MB.Items.Add(myItem)
        End If
    End Sub

    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        ' THEM_TRUC_Y runs whether or not the list is empty. On a non-empty list with a numeric
        ' txt_L_phu, it appends that span before the picked ones. The rest mirrors btn_Get_data
        ' but uses Y coordinates.
        THEM_TRUC_Y()
        Dim TList As New ArrayList
        SYS_GET_OUT = False
        Me.Hide()
        TList = Get_Point_Array("Chọn các điểm là các trục: ")

        If SYS_GET_OUT = True Then
        ElseIf TList.Count < 2 Then
            MsgBox("Số lượng điểm chọn tối thiểu là 2!", MsgBoxStyle.Information, "Thông báo!")
        Else
            Dim iSelectedPoint As Autodesk.AutoCAD.Geometry.Point3d
            Dim SelectedY As Decimal
            Dim bIsExist As Boolean

            Beam_DIM_Axis_Num = 0
            For I As Integer = 1 To TList.Count
                iSelectedPoint = DirectCast(TList(I - 1), Autodesk.AutoCAD.Geometry.Point3d)
                SelectedY = Math.Round(iSelectedPoint.Y)
                bIsExist = False

                For K As Integer = 1 To Beam_DIM_Axis_Num
                    If Beam_DIM_Axis_List(K) = SelectedY Then
                        bIsExist = True
                        Exit For
                    End If
                Next

                If bIsExist = False Then
                    Beam_DIM_Axis_Num = Beam_DIM_Axis_Num + 1
                    ReDim Preserve Beam_DIM_Axis_List(Beam_DIM_Axis_Num)
                    Beam_DIM_Axis_List(Beam_DIM_Axis_Num) = SelectedY
                End If
            Next I

            ReDim Beam_DIM_SUP_List(0 To Beam_DIM_Axis_Num)
            Section_Sap_Xep_Lai_Truc_Theo_Toa_Do()

            Relist_Axis_Y()
        End If
        Me.Show()
    End Sub
    ''' <summary>
    ''' Same row-adding logic as THEM_TRUC_X.
    ''' </summary>
    Sub THEM_TRUC_Y()
        Me.txt_TrucMB.Enabled = False

        If Me.Liv_MB.Items.Count = 0 Then
            Dim myItem As New ListViewItem(Me.Liv_MB.Items.Count + 1)
            myItem.SubItems.Add(0)
            myItem.SubItems.Add(0)
            myItem.SubItems.Add(Me.txt_RongCotMB.Text)
            myItem.SubItems.Add(Me.txt_MepTraiDenTim.Text)
            Me.Liv_MB.Items.Add(myItem)
        Else
            If Not IsNumeric(Me.txt_L_phu.Text) Then Exit Sub

            Dim myItem As New ListViewItem(Me.Liv_MB.Items.Count + 1)
            myItem.SubItems.Add(Me.txt_L_phu.Text)

            Dim k As Integer = New Integer
            For i As Integer = 0 To Me.Liv_MB.Items.Count - 1
                k = k + Me.Liv_MB.Items(i).SubItems(1).Text
            Next
            k = k + Me.txt_L_phu.Text

            myItem.SubItems.Add(k)
            myItem.SubItems.Add(Me.txt_RongCotMB.Text)
            myItem.SubItems.Add(Me.txt_MepTraiDenTim.Text)
            Me.Liv_MB.Items.Add(myItem)
        End If
    End Sub

    ''' <summary>
    ''' Appends one row per gap between consecutive sorted axes, so N distinct axes give N-1 rows.
    ''' It relies on Beam_DIM_Axis_List having been sorted first.
    ''' </summary>
    Private Sub Relist_Axis_Y()
        With Me.Liv_MB
            ' This branch adds only the number, span and cumulative cells, without the width and
            ' offset cells.
            If Me.Liv_MB.Items.Count = 0 Then
                Dim myItem As New ListViewItem(Me.Liv_MB.Items.Count + 1)
                myItem.SubItems.Add(0)
                myItem.SubItems.Add(0)
                Me.Liv_MB.Items.Add(myItem)
            Else
                Dim F As Decimal, F_Next As Decimal
                Dim kc As Decimal

                For I As Integer = 1 To Beam_DIM_Axis_Num - 1
                    F = Beam_DIM_Axis_List(I)
                    F_Next = Beam_DIM_Axis_List(I + 1)
                    ' The axes are already rounded and sorted, so each difference is a
                    ' non-negative whole number and Int leaves it unchanged.
                    kc = Int((F_Next - F))

                    Dim myItem As New ListViewItem(Me.Liv_MB.Items.Count + 1)
                    myItem.SubItems.Add(kc)

                    ' The total is re-summed over every row, including the ones added earlier in
                    ' this loop, so each new row continues the running distance.
                    Dim k As Integer = 0
                    For x As Integer = 0 To Me.Liv_MB.Items.Count - 1
                        k = k + Me.Liv_MB.Items(x).SubItems(1).Text
                    Next
                    k = k + kc
                    myItem.SubItems.Add(k)
                    myItem.SubItems.Add(Me.txt_RongCotMB.Text)
                    myItem.SubItems.Add(Me.txt_MepTraiDenTim.Text)
                    Me.Liv_MB.Items.Add(myItem)
                Next
            End If
        End With

        SHOW_ANH()
    End Sub
    ''' <summary>
    ''' Rewrites the running number and the cumulative distance from row i to the end. Each
    ''' cumulative value is the row's own span plus the previous row's cumulative value, which is 0
    ''' for row 0. For example, with spans 0, 3000 and 4000 starting at i = 1, the totals become
    ''' 3000 and 7000. Decimal.Parse throws if a span or earlier total is not numeric.
    ''' </summary>
    Private Sub UpdateRowIndex(ByVal i As Integer)
        Dim iSTT_before As Decimal
        Dim k As Decimal = Nothing

        For iRow As Integer = i To Liv_MB.Items.Count - 1
            k = Decimal.Parse(Liv_MB.Items(iRow).SubItems(1).Text)
            iSTT_before = 0

            If iRow > 0 Then
                iSTT_before = Decimal.Parse(Liv_MB.Items(iRow - 1).SubItems(2).Text)
            End If

            Liv_MB.Items(iRow).SubItems(0).Text = iRow + 1
            Liv_MB.Items(iRow).SubItems(2).Text = k + iSTT_before
        Next
    End Sub
    ''' <summary>
    ''' Compares each entry from 1 upward with every later one and calls Trao_Doi_Gia_Tri on any
    ''' pair that is out of ascending order. Index 0 is left alone.
    ''' </summary>
    Private Sub Section_Sap_Xep_Lai_Truc_Theo_Toa_Do()
        Dim I As Integer, J As Integer

        For I = 1 To Beam_DIM_Axis_Num - 1
            For J = I + 1 To Beam_DIM_Axis_Num
                If Beam_DIM_Axis_List(I) > Beam_DIM_Axis_List(J) Then
                    Call Trao_Doi_Gia_Tri(Beam_DIM_Axis_List(I), Beam_DIM_Axis_List(J))
                End If
            Next J
        Next I
    End Sub
    ''' <summary>
    ''' X-axis counterpart of Relist_Axis_Y, with identical row building.
    ''' </summary>
    Private Sub Relist_Axis_X()
        With Me.Liv_MB
            If Me.Liv_MB.Items.Count = 0 Then
                Dim myItem As New ListViewItem(Me.Liv_MB.Items.Count + 1)
                myItem.SubItems.Add(0)
                myItem.SubItems.Add(0)
                Me.Liv_MB.Items.Add(myItem)
            Else
                Dim F As Decimal, F_Next As Decimal
                Dim kc As Decimal

                For I As Integer = 1 To Beam_DIM_Axis_Num - 1
                    F = Beam_DIM_Axis_List(I)
                    F_Next = Beam_DIM_Axis_List(I + 1)
                    kc = Int((F_Next - F))

                    Dim myItem As New ListViewItem(Me.Liv_MB.Items.Count + 1)
                    myItem.SubItems.Add(kc)

                    Dim k As Integer = 0
                    For x As Integer = 0 To Me.Liv_MB.Items.Count - 1
                        k = k + Me.Liv_MB.Items(x).SubItems(1).Text
                    Next
                    k = k + kc
                    myItem.SubItems.Add(k)
                    myItem.SubItems.Add(Me.txt_RongCotMB.Text)
                    myItem.SubItems.Add(Me.txt_MepTraiDenTim.Text)
                    Me.Liv_MB.Items.Add(myItem)
                Next
            End If
        End With

        SHOW_ANH()
    End Sub

    ''' <summary>
    ''' Loads the focused row's span, width and offset into the text boxes, which btnSua later
    ''' writes back. The focused item is used here, while btnXoa acts on the selection.
    ''' </summary>
    Private Sub Liv_MB_SelectedIndexChanged(sender As Object, e As EventArgs) Handles Liv_MB.SelectedIndexChanged
        Dim listView As ListView = DirectCast(sender, ListView)
        If listView.FocusedItem Is Nothing Then Return
        Dim _SelectedIndex As Integer = listView.FocusedItem.Index

        If (_SelectedIndex < 0) Then Return
        Me.txt_L_phu.Text = listView.Items(_SelectedIndex).SubItems(1).Text
        Me.txt_RongCotMB.Text = listView.Items(_SelectedIndex).SubItems(3).Text
        Me.txt_MepTraiDenTim.Text = listView.Items(_SelectedIndex).SubItems(4).Text

    End Sub
End Class

' Handlers for the section form. One adds border coordinates picked in AutoCAD and rebuilds the
' span, bar and grid data before redrawing. Another clears the border and span lists. Two more
' turn bottom or top bar continuity on or off at the support selected in the drawing. The rest
' open stored links, call View_AutoCAD, or enlarge picture boxes on hover. Most of these handlers
' work on shared Data_Section_* arrays and counters and call GRAPHIC_Draw_Model_SAN afterwards so
' the drawing matches the changed data.
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports System.Collections
Imports System.Math
Imports System.Convert

Partial Public Class frmDrawSection
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Gets points through the mode chosen in frmDrawSection_OPER1 and appends each one's
    ''' coordinate to Data_Section_Border_List, ignoring values already present. It then rebuilds
    ''' the dependent lists in a fixed order. The form is hidden while the user works in AutoCAD and
    ''' shown again on every path except a Cancel in the first dialog, where it is never hidden.
    ''' </summary>
    Private Sub Button10_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button10.Click
        Dim A_Coordinate_1 As Double
        Dim ListPoint As New ArrayList
        Dim k As Integer
        Dim countPoint As Integer
        Dim Oject_Select As Object
        Dim Oject_Selectq As Object
        Dim APOINT As Point3d
        Dim A_Coordinate_2 As Decimal
        Dim ANS_BOOL As Boolean
        Dim ii As Integer
        Dim j As Integer

        '------------------------------------------------------------
        '------Đưa các điểm vào khung nhìn của Section
        If frmDrawSection_OPER1.ShowDialog = System.Windows.Forms.DialogResult.Cancel Then Exit Sub
        ' The flag is reset before picking, so only a value set during this pick can abort the
        ' handler below.
        SYS_GET_OUT_SAN = False
        Me.Hide()
        ' Mode 1 picks individual points and mode 2 takes them from selected lines. Mode 3 leaves
        ' ListPoint empty, so the loop adds nothing but the rebuild and redraw still run.
        If SYS_DIALOG_RESULT_INTEGER_1 = 1 Then
            ListPoint = Get_Point_SAN_Array_SAN("Chọn các điểm: ")
        ElseIf SYS_DIALOG_RESULT_INTEGER_1 = 2 Then
            ListPoint = Return_Section_Cac_Diem_Tu_Tap_Hop_Line_Duoc_Chon()
        ElseIf SYS_DIALOG_RESULT_INTEGER_1 = 3 Then
        End If
        ' On an aborted pick the form comes back with the border list untouched.
        If SYS_GET_OUT_SAN = True Then
            Me.Show()
            Exit Sub
        End If

        '-------------------------------------------------------------
        '------Lần lượt đưa các điểm tọa độ vào trong hệ thống
        countPoint = ListPoint.Count
        ' ListPoint is zero-based while the border array is filled from index 1, hence k - 1 here.
        For k = 1 To countPoint
            Oject_Selectq = ListPoint(k - 1)
            APOINT = CType(Oject_Selectq, Point3d)
            A_Coordinate_2 = CType(APOINT.X, Decimal)
            ' The section runs along X unless SYS_SECTION_DIR is 2, in which case Y is used as the
            ' border coordinate.
            If SYS_SECTION_DIR = 2 Then
                A_Coordinate_2 = CType(APOINT.Y, Decimal)
            End If
            '----------Điều kiện không cho trùng nhau tại nhịp-----
            ANS_BOOL = False
            ' Linear duplicate scan over indices 1..Data_Section_Border_Num, comparing as Decimal.
            ' With borders 0 and 5000, picking X = 5000 and X = 8000 adds only 8000, leaving a
            ' count of 3.
            For ii = 1 To Data_Section_Border_Num
                If Data_Section_Border_List(ii).A_Toa_Do = A_Coordinate_2 Then
                    ANS_BOOL = True
                    Exit For
                End If
            Next
            ' A new coordinate grows the array by one with ReDim Preserve and fills only A_Toa_Do
            ' in the new slot.
            If ANS_BOOL = False Then
                Data_Section_Border_Num = Data_Section_Border_Num + 1
                ReDim Preserve Data_Section_Border_List(Data_Section_Border_Num)
                Data_Section_Border_List(Data_Section_Border_Num).A_Toa_Do = A_Coordinate_2
            End If

        Next
        '---------------------
        Section_Sap_Xep_Lai_Border_Theo_Toan_Do()
        ' Runs after Section_Sap_Xep_Lai_Border_Theo_Toan_Do, so this and the later calls see the
        ' added borders in sorted order.
        Relist_Border()
        Section_Xac_Dinh_Nhip_San()
        Section_Tu_Dong_Bo_Tri_Thep()
        Relist_Bar_Bottom()
        Relist_Bar_Top()
        Relist_Span()

        GRAPHIC_Draw_Model_SAN()
        Me.Show()
    End Sub

    Private Sub Button9_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button9.Click
        If MsgBox("Bạn muốn xóa hết danh sách?", MsgBoxStyle.Question + MsgBoxStyle.OkCancel, "Thông báo") = MsgBoxResult.Cancel Then Exit Sub
        ' Zeroing the counters empties every loop bounded by them. The arrays keep their size
        ' until the next ReDim Preserve.
        Data_Section_Border_Num = 0
        Data_Section_Span_Num = 0
        dataGEO_Border.Rows.Clear()
        dataGEO_Span.Rows.Clear()
        GRAPHIC_Draw_Model_SAN()

    End Sub

    Private Sub Button11_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button11.Click
        Dim ii As Integer

        ' Mode 4 means the last click in the drawing selected a support, and
        ' SYS_GRAPHIC_Select_Object_ID holds its index.
        If SYS_GRAPHIC_Select_Mode_ID <> 4 Then
            MsgBox("Chưa chọn gối (Click chọn dưới hình)", MsgBoxStyle.Information, "Thông báo!")
            Exit Sub
        End If

        ' IDs 1 and Data_Section_Span_Num are skipped, so the ii + 1 span read below stays within
        ' the span count.
        If SYS_GRAPHIC_Select_Object_ID = 1 Or SYS_GRAPHIC_Select_Object_ID = Data_Section_Span_Num Then Exit Sub
        ii = SYS_GRAPHIC_Select_Object_ID
        With Data_Section_Support_List(ii)
            If .D_Thep_Duoi_Lien_Tuc = True Then
                .D_Thep_Duoi_Lien_Tuc = False
            Else
                ' Continuity can be switched on only when spans ii and ii + 1 have equal B_Fi and
                ' C_A on their bottom bars. Switching it off needs no check.
                If Data_Section_Span_List(ii).B_Bar_Bottom.B_BAR.B_Fi <> Data_Section_Span_List(ii + 1).B_Bar_Bottom.B_BAR.B_Fi Or _
                    Data_Section_Span_List(ii).B_Bar_Bottom.B_BAR.C_A <> Data_Section_Span_List(ii + 1).B_Bar_Bottom.B_BAR.C_A Then
                    MsgBox("Đường kính cốt thép hoặc khoảng rải thép giữa hai nhịp không trùng nhau!", MsgBoxStyle.Information, "Thông báo !")
                    Exit Sub
                End If
                .D_Thep_Duoi_Lien_Tuc = True
            End If

        End With
        GRAPHIC_Draw_Model_SAN()
    End Sub

    Private Sub LinkLabel111_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs)
        LinkLabel111.LinkVisited = True
        System.Diagnostics.Process.Start(New System.Diagnostics.ProcessStartInfo("https://youtu.be/ILImraqcyt8") With {.UseShellExecute = True})
    End Sub

    Private Sub Button12_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button12.Click
        Dim ii As Integer

        If SYS_GRAPHIC_Select_Mode_ID <> 4 Then
            MsgBox("Chưa chọn gối (Click chọn dưới hình)", MsgBoxStyle.Information, "Thông báo !")
            Exit Sub
        End If

        ' Same selection and index rules as Button11_Click, applied to the top-bar flag.
        If SYS_GRAPHIC_Select_Object_ID = 1 Or SYS_GRAPHIC_Select_Object_ID = Data_Section_Span_Num Then Exit Sub
        ii = SYS_GRAPHIC_Select_Object_ID
        With Data_Section_Support_List(ii)
            If .E_Thep_Tren_Lien_Tuc = True Then
                .E_Thep_Tren_Lien_Tuc = False
            Else
                ' Compares the right-hand top bar of span ii with the left-hand top bar of span ii
                ' + 1, the two bars meeting at this support.
                If Data_Section_Span_List(ii).C_Bar_Top.C_BarRight.A_BAR.B_Fi <> Data_Section_Span_List(ii + 1).C_Bar_Top.B_BarLeft.A_BAR.B_Fi Or _
                    Data_Section_Span_List(ii).C_Bar_Top.C_BarRight.A_BAR.C_A <> Data_Section_Span_List(ii + 1).C_Bar_Top.B_BarLeft.A_BAR.C_A Then
                    MsgBox("Đường kính cốt thép hoặc khoảng rải thép giữa hai nhịp không trùng nhau!", MsgBoxStyle.Information, "Thông báo !")
                    Exit Sub
                End If
                .E_Thep_Tren_Lien_Tuc = True
            End If

        End With
        GRAPHIC_Draw_Model_SAN()
    End Sub

    ''' <summary>
    ''' The picture-box click handlers each pass one stored link to OpenShell.
    ''' </summary>
    Private Sub pic_vallaVan_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Call OpenShell(link_WB)
    End Sub

    Private Sub Pic_facebook_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Call OpenShell(link_FB)
    End Sub

    Private Sub pic_zalo_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Call OpenShell(link_ZL)
    End Sub

    Private Sub pic_youtube_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Call OpenShell(link_YTB)
    End Sub


    ''' <summary>
    ''' All four hover handlers share the single initialSize field. Each MouseLeave restores
    ''' whatever the last MouseEnter saved, so a 40x40 box grows to 44x44 and returns to 40x40.
    ''' </summary>
    Private Sub pic_vallaVan_MouseEnter(sender As Object, e As EventArgs)
        ' Save the initial size of the PictureBox
        initialSize = pic_vallaVan.Size

        ' Increase the size of the PictureBox by 10%
        pic_vallaVan.Size += New Size(CInt(pic_vallaVan.Width * 0.1), CInt(pic_vallaVan.Height * 0.1))
    End Sub

    Private Sub pic_vallaVan_MouseLeave(sender As Object, e As EventArgs)
        ' Restore the initial size of the PictureBox
        pic_vallaVan.Size = initialSize
    End Sub

    Private Sub pic_zalo_MouseEnter(sender As Object, e As EventArgs)
        ' Save the initial size of the PictureBox
        initialSize = pic_zalo.Size

        ' Increase the size of the PictureBox by 10%
        pic_zalo.Size += New Size(CInt(pic_zalo.Width * 0.1), CInt(pic_zalo.Height * 0.1))
    End Sub

    Private Sub pic_zalo_MouseLeave(sender As Object, e As EventArgs)
        ' Restore the initial size of the PictureBox
        pic_zalo.Size = initialSize
    End Sub

    Private Sub pic_youtube_MouseEnter(sender As Object, e As EventArgs)
        ' Save the initial size of the PictureBox
        initialSize = pic_youtube.Size

        ' Increase the size of the PictureBox by 10%
        pic_youtube.Size += New Size(CInt(pic_youtube.Width * 0.1), CInt(pic_youtube.Height * 0.1))
    End Sub

    Private Sub pic_youtube_MouseLeave(sender As Object, e As EventArgs)
        ' Restore the initial size of the PictureBox
        pic_youtube.Size = initialSize
    End Sub

    Private Sub Pic_facebook_MouseEnter(sender As Object, e As EventArgs)
        ' Save the initial size of the PictureBox
        initialSize = Pic_facebook.Size

        ' Increase the size of the PictureBox by 10%
        Pic_facebook.Size += New Size(CInt(Pic_facebook.Width * 0.1), CInt(Pic_facebook.Height * 0.1))
    End Sub


    ''' <summary>
    ''' Delegates entirely to View_AutoCAD.
    ''' </summary>
    Private Sub btn_Autocad_Click(sender As Object, e As EventArgs)
        Call View_AutoCAD()
    End Sub
    Private Sub Pic_facebook_MouseLeave(sender As Object, e As EventArgs)
        ' Restore the initial size of the PictureBox
        Pic_facebook.Size = initialSize
    End Sub
End Class

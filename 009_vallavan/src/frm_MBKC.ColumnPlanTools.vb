' Event handlers for a column-plan tool form inside AutoCAD. They count column polylines in the
' drawing into a grid, let the user place columns interactively, and keep named snapshots of the
' form's settings ("versions") in a user-chosen .sxc file. Saving or opening a file sets
' PATH_FILE_USER_STORE, which the add, delete and update handlers then rely on. Selecting a list
' entry sets NameVersion, which delete and update act on. DATA_VERSION caches the versions read
' from that file.
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.Runtime

Imports System.Runtime.InteropServices

Partial Public Class frm_MBKC
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Groups the selected column polylines by ColumnInfor.Name and fills both the Data grid and
    ''' Rows with one line per name, sorted by name. Example: three polylines named C1 at 220x300
    ''' plus one C2 give a C1 row with count 3 and a C2 row with count 1.
    ''' </summary>
    Private Sub btn_tk_mb_cot_Click(sender As Object, e As EventArgs) Handles btn_tk_mb_cot.Click
#Region "KLMB cot"
        Dim doc As Document = Autodesk.AutoCAD.ApplicationServices.Application.DocumentManager.MdiActiveDocument
        Dim ed As Editor = doc.Editor
        ' Matches any "*POLYLINE" type, but only entities whose xdata is registered under
        ' MIVELIA.VHH.COL.
        Dim rest As PromptSelectionResult = ed.GetSelection(New SelectionFilter(New TypedValue() {New TypedValue(CInt(DxfCode.Start), "*POLYLINE"), New TypedValue(CInt(DxfCode.XDataStart)), New TypedValue(CInt(DxfCode.ExtendedDataRegAppName), "MIVELIA.VHH.COL")}))
        ' A cancelled or failed selection ends here, before any transaction is opened.
        If rest.Status <> PromptStatus.OK Then Exit Sub

        Dim db As Database = HostApplicationServices.WorkingDatabase
        Dim result As New List(Of List(Of String))
        Using ts As Transaction = db.TransactionManager.StartTransaction
            Dim cSpace As BlockTableRecord = TryCast(ts.GetObject(db.CurrentSpaceId, OpenMode.ForRead), BlockTableRecord)

            Dim columns As New List(Of ColumnInfor)
            For Each id In rest.Value
                'return pline content info
                Dim curve As Curve = TryCast(ts.GetObject(id.ObjectId, OpenMode.ForRead), Curve)
                Dim cl As New ColumnInfor(curve)
                ' Entities without a name are dropped, so they neither create a row nor add to any
                ' count.
                If cl.Name = "" Then Continue For
                ' Matching is by exact name. The first polyline seen keeps its B and H; later ones
                ' with the same name only raise Count, even if their sizes differ.
                Dim col = columns.FirstOrDefault(Function(x) x.Name = cl.Name)
                If col IsNot Nothing Then
                    col.Count += 1
                Else
                    columns.Add(cl)
                End If
            Next
            ed.WriteMessage(vbLf & "cvs=" & columns.Count)
            Dim rows As New List(Of List(Of String))
            For Each cv As ColumnInfor In columns.OrderBy(Function(x) x.Name)
                Dim row As New List(Of String)
                ' Format "0" rounds to a whole number, so a B of 219.6 is shown as 220.
                row.Add(cv.Name & " (" & cv.B.ToString("0") & "x" & cv.H.ToString("0") & ")")
                row.Add(cv.B.ToString("0"))
                row.Add(cv.H.ToString("0"))
                row.Add(cv.Count.ToString)
                rows.Add(row)
            Next
            ed.WriteMessage(vbLf & "rows=" & rows.Count)
            result.AddRange(rows)
            ts.Commit()
        End Using
        ' The grid and Rows are rebuilt from scratch, so repeated runs never accumulate. Each grid
        ' row is prefixed with a 1-based index taken from the current row count.
        Data.Rows.Clear()
        Rows = New List(Of String)
        For Each row As List(Of String) In result
            ' Rows keeps tab-joined text such as "C1 (220x300)", "220", "300", "3" separated by
            ' tabs.
            Rows.Add(Join(row.ToArray, vbTab))
            Dim add_arr As New List(Of String) From {(Data.Rows.Count + 1).ToString()}
            add_arr.AddRange(row.ToArray())
            Data.Rows.Add(add_arr.ToArray())
        Next
        For Each row As List(Of String) In result
            ed.WriteMessage(vbLf & Join(row.ToArray, vbTab))
        Next
#End Region
    End Sub

    ''' <summary>
    ''' Shows a fixed informational notice and does nothing else. The other handlers with the same
    ''' message behave the same way.
    ''' </summary>
    Private Sub brn_copy_ra_excel_Click(sender As Object, e As EventArgs) Handles brn_copy_ra_excel.Click
        MsgBox("AutoCAD 2007-2012 quá cũ không hỗ trợ tính năng này, Vui lòng dùng AutoCAD từ 2015 trở lên để sử dụng tính năng này được tốt nhất.", MsgBoxStyle.Information, "Thông báo!")
    End Sub

    ''' <summary>
    ''' Reads the column definition from the prefix and four coordinate boxes. A B or H below
    ''' 0.00001 aborts while the form is still open.
    ''' </summary>
    Private Sub btn_chen_cot_Click(sender As Object, e As EventArgs) Handles btn_chen_cot.Click
        cl = ReadColumn(Me, tbTienTo.Text, txt_Xcot.Text, txt_Ycot.Text, txt_X1cot.Text, txt_Y1cot.Text)
        If cl.B < 0.00001 OrElse cl.H < 0.00001 Then Exit Sub
        ' The form is hidden and closed before the jig starts, so the user can pick points in the
        ' drawing.
        Me.Hide()
        Me.Close()
        Dim midPoint As Point3d = Point3d.Origin
        Dim str1 = ""
        ' Builds the preview entities that the jig drags. An empty result means there is nothing
        ' to place.
        Dim cols = GenerateColumns1(cl)
        If cols.Count = 0 Then Exit Sub
        Dim ids As New ObjectIdCollection
        ' While midPoint equals the origin, the jig that asks for a base point is used; otherwise
        ' the variant without a base point is used. The loop keeps placing columns until the jig
        ' returns anything other than OK.
        Do While If(midPoint.DistanceTo(Point3d.Origin) = 0, Tao_Thep.JigTranslation(cols, midPoint, "", str1, ""), Tao_Thep.JigTranslationWithoutBasePoint(cols, midPoint, "", str1, "")) = PromptStatus.OK
            ' Each accepted placement creates the columns at midPoint. Null ids are skipped so
            ' only real entities are collected.
            For Each id As ObjectId In GenerateColumns(cl, {midPoint}).Values
                If Not id.IsNull Then ids.Add(id)
            Next
            ' The preview set is regenerated for the next placement pass.
            cols = GenerateColumns1(cl)
            If cols.Count = 0 Then Exit Sub
        Loop

        ' Every column created across all passes is sent to the bottom of the draw order in one
        ' call.
        If ids.Count > 0 Then DrawOrders.MoveToBottom(ids)

    End Sub

    Private Sub btn_chuyen_MB_vallavan_Click(sender As Object, e As EventArgs) Handles btn_chuyen_MB_vallavan.Click
        MsgBox("AutoCAD 2007-2012 quá cũ không hỗ trợ tính năng này, Vui lòng dùng AutoCAD từ 2015 trở lên để sử dụng tính năng này được tốt nhất.", MsgBoxStyle.Information, "Thông báo!")
    End Sub

    Private Sub btn_hoan_thien_MB_cot_Click(sender As Object, e As EventArgs) Handles btn_hoan_thien_MB_cot.Click
        MsgBox("AutoCAD 2007-2012 quá cũ không hỗ trợ tính năng này, Vui lòng dùng AutoCAD từ 2015 trở lên để sử dụng tính năng này được tốt nhất.", MsgBoxStyle.Information, "Thông báo!")
    End Sub

    Private Sub btn_xuat_mb_cot_Click(sender As Object, e As EventArgs) Handles btn_xuat_mb_cot.Click
        MsgBox("AutoCAD 2007-2012 quá cũ không hỗ trợ tính năng này, Vui lòng dùng AutoCAD từ 2015 trở lên để sử dụng tính năng này được tốt nhất.", MsgBoxStyle.Information, "Thông báo!")
    End Sub

    Private Sub btn_chen_nhieu_cot_Click(sender As Object, e As EventArgs) Handles btn_chen_nhieu_cot.Click

        MsgBox("AutoCAD 2007-2012 quá cũ không hỗ trợ tính năng này, Vui lòng dùng AutoCAD từ 2015 trở lên để sử dụng tính năng này được tốt nhất.", MsgBoxStyle.Information, "Thông báo!")
    End Sub

    Private Sub pic_vallaVan_Click(sender As Object, e As EventArgs) Handles pic_vallaVan.Click
        ' Opens the stored link through the shell's default handler.
        Process.Start(link_WB)
    End Sub

    Private Sub Pic_facebook_Click(sender As Object, e As EventArgs) Handles Pic_facebook.Click
        Process.Start(link_FB)
    End Sub

    Private Sub pic_zalo_Click(sender As Object, e As EventArgs) Handles pic_zalo.Click
        Process.Start(link_ZL)
    End Sub

    Private Sub pic_youtube_Click(sender As Object, e As EventArgs) Handles pic_youtube.Click
        Process.Start(link_YTB)
    End Sub

    Private Sub pic_vallaVan_MouseEnter(sender As Object, e As EventArgs) Handles pic_vallaVan.MouseEnter
        ' initialSize is a single field shared by all four pictures; MouseLeave restores from it.
        ' Growth is 10% per side, so 50x40 becomes 55x44.
        initialSize = pic_vallaVan.Size
        ' Increase size by 10%
        pic_vallaVan.Size += New Size(CInt(pic_vallaVan.Width * 0.1), CInt(pic_vallaVan.Height * 0.1))
    End Sub

    Private Sub pic_vallaVan_MouseLeave(sender As Object, e As EventArgs) Handles pic_vallaVan.MouseLeave
        ' Revert to the initial size
        pic_vallaVan.Size = initialSize
    End Sub
    Private Sub pic_zalo_MouseEnter(sender As Object, e As EventArgs) Handles pic_zalo.MouseEnter
        initialSize = pic_zalo.Size
        ' Increase size by 10%
        pic_zalo.Size += New Size(CInt(pic_zalo.Width * 0.1), CInt(pic_zalo.Height * 0.1))
    End Sub

    Private Sub pic_zalo_MouseLeave(sender As Object, e As EventArgs) Handles pic_zalo.MouseLeave
        ' Revert to the initial size
        pic_zalo.Size = initialSize
    End Sub

    Private Sub pic_youtube_MouseEnter(sender As Object, e As EventArgs) Handles pic_youtube.MouseEnter
        initialSize = pic_youtube.Size
        ' Increase size by 10%
        pic_youtube.Size += New Size(CInt(pic_youtube.Width * 0.1), CInt(pic_youtube.Height * 0.1))
    End Sub

    Private Sub pic_youtube_MouseLeave(sender As Object, e As EventArgs) Handles pic_youtube.MouseLeave
        ' Revert to the initial size
        pic_youtube.Size = initialSize
    End Sub

    Private Sub Pic_facebook_MouseEnter(sender As Object, e As EventArgs) Handles Pic_facebook.MouseEnter
        initialSize = Pic_facebook.Size
        ' Increase size by 10%
        Pic_facebook.Size += New Size(CInt(Pic_facebook.Width * 0.1), CInt(Pic_facebook.Height * 0.1))
    End Sub

    Private Sub Pic_facebook_MouseLeave(sender As Object, e As EventArgs) Handles Pic_facebook.MouseLeave
        ' Revert to the initial size
        Pic_facebook.Size = initialSize
    End Sub

    ''' <summary>
    ''' Choosing a file empties it, makes it the current store and resets the version name to KYHIEU
    ''' followed by "1".
    ''' </summary>
    Private Sub btn_Save_file_Click(sender As Object, e As EventArgs) Handles btn_save_file.Click
        Dim dialog As New SaveFileDialog
        dialog.Filter = "vallaVan files (*.sxc)|*.sxc"
        dialog.Title = "Save vallaVan file"
        dialog.DefaultExt = ".sxc"
        dialog.AddExtension = True
        If dialog.ShowDialog = Windows.Forms.DialogResult.OK Then
            PATH_FILE_USER_STORE = dialog.FileName
            System.IO.File.WriteAllText(PATH_FILE_USER_STORE, "")
            txtVersionName.Text = KYHIEU & "1"
        End If
    End Sub
    ''' <summary>
    ''' Needs a non-empty trimmed name. On a reply containing "OK", the list is reloaded and the
    ''' text after the first "|" becomes the next suggested suffix, so "OK|2" yields KYHIEU &amp;
    ''' "2".
    ''' </summary>
    Private Sub btn_add_file_Click(sender As Object, e As EventArgs) Handles btn_add_file.Click
        Try
            Dim name As String = txtVersionName.Text.Trim
            If String.IsNullOrEmpty(name) Then
                MsgBox("Bạn chưa nhập tên!", MsgBoxStyle.Information, "Thông báo!")
                Exit Sub
            End If
            Dim msg = SaveSettingAsVersion(Me, PATH_FILE_USER_STORE, KYHIEU, name)
            If msg.Contains("OK") Then
                LoadDataToListView(PATH_FILE_USER_STORE)
                Dim tmp = msg.Split("|"c)(1)
                txtVersionName.Text = KYHIEU & tmp
                MsgBox("Lưu xong!", MsgBoxStyle.Information, "Thông báo!")
            Else
                MessageBox.Show("Thông báo: " & msg, "Message")
            End If
        Catch ex As Autodesk.AutoCAD.Runtime.Exception
        End Try
    End Sub
    ''' <summary>
    ''' Sets the store path even if the file is later rejected. Only the first version's FormName is
    ''' compared with this form's Name; on a mismatch the list stays empty.
    ''' </summary>
    Public Sub LoadDataToListView(ByVal fileName As String)
        lvVersion.Items.Clear()
        PATH_FILE_USER_STORE = fileName
        DATA_VERSION = OpenSettingAsVersion(fileName)
        If DATA_VERSION.Count > 0 Then
            Dim form_name As String = DATA_VERSION.FirstOrDefault.FormName
            If form_name <> Me.Name Then
                MsgBox("File không đúng định dạng!", MsgBoxStyle.MsgBoxHelp, "Thông báo!")
                Exit Sub
            End If
            For Each state In DATA_VERSION
                Dim item As New ListViewItem(state.Name)
                lvVersion.Items.Add(item)
            Next
        End If
    End Sub
    Private Sub btn_open_file_Click(sender As Object, e As EventArgs) Handles btn_open_file.Click
        Dim dialog As New OpenFileDialog
        dialog.Filter = "vallaVan files (*.sxc)|*.sxc"
        dialog.Title = "Open vallaVan file"
        dialog.DefaultExt = ".sxc"
        ' CheckFileExists and CheckPathExists keep the dialog from returning a path that does not
        ' exist.
        dialog.CheckFileExists = True
        dialog.CheckPathExists = True
        If dialog.ShowDialog = Windows.Forms.DialogResult.OK Then
            Dim path As String = dialog.FileName
            LoadDataToListView(path)
        End If
    End Sub
    ''' <summary>
    ''' Selection records NameVersion and restores that version's saved control values into the
    ''' form. With duplicate names, the first match in DATA_VERSION is used.
    ''' </summary>
    Private Sub lvVersion_ItemSelectionChanged(sender As Object, e As ListViewItemSelectionChangedEventArgs) Handles lvVersion.ItemSelectionChanged
        If lvVersion.SelectedItems.Count > 0 Then
            Dim item As ListViewItem = lvVersion.SelectedItems(0)
            NameVersion = item.SubItems(0).Text
            Dim qr As VerisonState = (From x In DATA_VERSION Where x.Name = NameVersion).FirstOrDefault
            RestoreSettingsToForm(Me, qr.ListVerison)
        End If

    End Sub

    ''' <summary>
    ''' Acts on the last selected version. On success the list and DATA_VERSION are reloaded from
    ''' the file.
    ''' </summary>
    Private Sub bt_delete_file_Click(sender As Object, e As EventArgs) Handles bt_delete_file.Click
        If Not String.IsNullOrEmpty(NameVersion) Then
            Dim dg = MessageBox.Show("Bạn có muốn xóa: " & NameVersion & "?", "Thông báo", MessageBoxButtons.YesNo)
            If dg = Windows.Forms.DialogResult.Yes Then
                Dim del = DeleteVerisonStateByName(PATH_FILE_USER_STORE, NameVersion)
                If del Then
                    MsgBox("Xóa thành công!", MsgBoxStyle.Information, "Thông báo!")
                    LoadDataToListView(PATH_FILE_USER_STORE)
                Else
                    MsgBox("Xóa thất bại!", MsgBoxStyle.Information, "Thông báo!")
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Overwrites the selected version with the form's current settings after confirmation. On
    ''' success only DATA_VERSION is re-read; the list view is left as it was.
    ''' </summary>
    Private Sub Butsua_Click(sender As Object, e As EventArgs)
        If Not String.IsNullOrEmpty(NameVersion) Then
            Dim dg = MessageBox.Show("Bạn có muốn chỉnh sửa version tên: " & NameVersion & "?", "Thông báo", MessageBoxButtons.YesNo)
            If dg = Windows.Forms.DialogResult.Yes Then
                Dim _res = UpdateSettingAsVersion(Me, PATH_FILE_USER_STORE, KYHIEU, NameVersion)
                If _res.Contains("OK") Then
                    DATA_VERSION = OpenSettingAsVersion(PATH_FILE_USER_STORE)
                    MessageBox.Show("Cập nhật thành công")
                Else
                    MessageBox.Show("Cập nhật thất bại")
                End If
            End If
        End If
    End Sub
End Class

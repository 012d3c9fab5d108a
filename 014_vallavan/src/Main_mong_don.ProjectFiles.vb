' Handles this form's button events and saves its 23 text box values to a .sfd file as one
' tab-separated line. Project_Save, Project_Save_As and Project_Open2 share the path in
' SYS_File_Project2. An empty path sends a save through the save dialog, and both dialogs store
' the chosen path so later saves write back to that file. GhiFile and DocFile must agree on field
' order, because DocFile assigns fields purely by position.
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.Colors
Imports System.IO

Partial Public Class Main_mong_don
    Inherits System.Windows.Forms.Form

    Private Sub btn_xuat_excel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_xuat_excel.Click
        Dim m As New Active_main()
        ' The export and the closing message run only when Kiem_Tra_Ban_Quyen99 returns True;
        ' otherwise a new Active_main form is shown modally and nothing is exported.
        Dim b As Boolean = m.Kiem_Tra_Ban_Quyen99()
        'Neu co chuoi "kich hoat" thi cho phep lap trinh chạy tiếp
        If b = True Then
            ' Data123 is the data passed to the export, and the message below reaches the active
            ' document's command line only after this call returns.
            Call Xuat_tl_excel_ok(Me.Data123)
            'Overide lên dấu nhắc dòng lệnh AutoCAD
            Dim ed As Editor = Application.DocumentManager.MdiActiveDocument.Editor
            ed.WriteMessage(vbLf + "Cảm ơn bạn đã sử dụng vallaVan!")
        Else
            Dim frm As New Active_main()
            Application.ShowModalDialog(frm)
        End If
    End Sub

    Private Function GhiFile(ByVal filename As String) As Boolean
        ' Overwrite mode: every save replaces the file with one line. DocFile applies each line in
        ' turn, so the last saved line is what the form shows.
        Dim wto As StreamWriter = Nothing
        Try
            wto = New StreamWriter(filename, False)
            ' The 23 values go out in a fixed order, index 0 for txt_Xmong through 22 for txt_Hm,
            ' joined by 22 tabs; DocFile reads them back by these same positions, so adding or
            ' reordering a field means changing both methods together.
            wto.WriteLine(txt_Xmong.Text & vbTab & txt_Ymong.Text & vbTab & txt_Xcc1.Text & vbTab & txt_Ycc1.Text & vbTab & txt_Btl.Text & vbTab & txt_Hdm1.Text & vbTab & txt_Hcm.Text & vbTab & txt_Hcom.Text & vbTab & txt_Hg.Text & vbTab & txt_Xcot1.Text & vbTab & txt_Ycot1.Text & vbTab & txt_X11.Text & vbTab & txt_Y11.Text & vbTab & txt_FaX.Text & vbTab & txt_a_X.Text & vbTab & txt_FaY.Text & vbTab & txt_a_Y.Text & vbTab & txt_SL_Thep_Cx1.Text & vbTab & txt_SL_Thep_Cy1.Text & vbTab & txt_DK_Thep1.Text & vbTab & txt_FaDai1.Text & vbTab & txt_aDai1.Text & vbTab & txt_Hm.Text)
        Catch ex As System.Exception
            ' Any exception while opening or writing gives False, and the Finally block still
            ' closes a writer that was created.
            Return False
        Finally
            If wto IsNot Nothing Then wto.Close()
        End Try
        Return True
    End Function
    Private Function DocFile(ByVal filename As String) As Boolean
        Dim rti As New StreamReader(filename)
        Dim linetext() As String
        Try
            While Not rti.EndOfStream
                linetext = rti.ReadLine().ToString().Split(CChar(vbTab))
                ' A line is accepted when splitting gives at least 23 pieces: 22 tabs give 23 and
                ' pass, while 20 tabs give 21 and end the read with False. Values filled from
                ' earlier lines stay on the form, and pieces after index 22 are ignored.
                If linetext.Length < 23 Then Return False
                txt_Xmong.Text = linetext(0)
                txt_Ymong.Text = linetext(1)
                txt_Xcc1.Text = linetext(2)
                txt_Ycc1.Text = linetext(3)
                txt_Btl.Text = linetext(4)
                txt_Hdm1.Text = linetext(5)
                txt_Hcm.Text = linetext(6)
                txt_Hcom.Text = linetext(7)
                txt_Hg.Text = linetext(8)
                txt_Xcot1.Text = linetext(9)
                txt_Ycot1.Text = linetext(10)
                txt_X11.Text = linetext(11)
                txt_Y11.Text = linetext(12)
                txt_FaX.Text = linetext(13)
                txt_a_X.Text = linetext(14)
                txt_FaY.Text = linetext(15)
                txt_a_Y.Text = linetext(16)
                txt_SL_Thep_Cx1.Text = linetext(17)
                txt_SL_Thep_Cy1.Text = linetext(18)
                txt_DK_Thep1.Text = linetext(19)
                txt_FaDai1.Text = linetext(20)
                txt_aDai1.Text = linetext(21)
                txt_Hm.Text = linetext(22)
            End While
        Catch ex As Autodesk.AutoCAD.Runtime.Exception
            Return False
        Finally
            ' Close runs on every exit from the Try, including the early Return False above.
            rti.Close()
        End Try
        Return True
    End Function
    Sub Project_Save()
        ' An empty path means nothing has been saved or opened yet, so the save goes through the
        ' dialog. Once Project_Save_As stores a path it calls back here, and the non-empty path
        ' then ends the round trip at GhiFile.
        If SYS_File_Project2 = "" Then
            Project_Save_As()
            Exit Sub
        End If
        Call GhiFile(SYS_File_Project2)
    End Sub
    Sub Project_Save_As()
        Dim ofd As New SaveFileDialog
        With ofd
            .Filter = "File móng đơn (*.sfd)|*.sfd"
            .RestoreDirectory = True
            If .ShowDialog = Windows.Forms.DialogResult.OK Then
                SYS_File_Project2 = ofd.FileName
            Else
                ' Cancelling leaves SYS_File_Project2 unchanged and writes nothing.
                Exit Sub
            End If
        End With
        Call Project_Save()
    End Sub
    Sub Project_Open2()
        Dim ofd As New OpenFileDialog
        With ofd
            .FileName = ""
            .RestoreDirectory = True
            .Filter = "File móng đơn (*.sfd)|*.sfd"
            If .ShowDialog = Windows.Forms.DialogResult.OK Then
                SYS_File_Project2 = ofd.FileName
            Else
                ' Cancelling keeps the previous path and leaves the form's values as they were.
                Exit Sub
            End If
        End With
        ' The opened path becomes the save target, so a later Project_Save overwrites this same
        ' file.
        Call DocFile(SYS_File_Project2)
    End Sub

    Private Sub SystemTray_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SystemTray.Click
        ' The three KhoiTao calls run before xuat_tien_luong_mong_don, and the form closes only
        ' after all four return.
        Call KhoiTao("KL_DT_1")
        Call KhoiTao("KL_DT_2")
        Call KhoiTao("KL_DT_3")
        Call xuat_tien_luong_mong_don()
        Me.Close()
    End Sub

    Private Sub btn_excel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_excel.Click
        Dim frm As New excel_mongdon
        ' Because the form is shown modally, this handler waits until excel_mongdon is closed.
        Application.ShowModalDialog(frm)
    End Sub

    Private Sub Button7_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button7.Click
        Call View_AutoCAD()
    End Sub

End Class

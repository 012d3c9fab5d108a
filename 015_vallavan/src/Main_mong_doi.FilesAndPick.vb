' Keeps the form's input boxes in a one-line, tab-separated .fmd file, fills dimension and level
' boxes from points picked in the active AutoCAD drawing, and wires the toolbar and export
' buttons. SYS_File_Project_mong_doi is the shared state: Save As and Open set it from a file
' dialog, and Save writes to it, falling back to Save As while it is empty. GhiFile_mong_doi and
' DocFile_mong_doi must keep the same 28-field order, because reading assigns fields purely by
' position. The export handler serializes DKL to JSON, running tong_hop_kl first only when DKL is
' empty.
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports System.Windows.Forms
Imports System.Data.OleDb
Imports System.IO
Imports System.Diagnostics

Imports Microsoft.Web.WebView2.Core
Imports Newtonsoft.Json
Imports vallavan.Mat_Bang_Dam

Partial Public Class Main_mong_doi
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Full path of the current .fmd file; empty or Nothing means the form has not been saved or
    ''' opened yet, so the next Save asks for a name.
    ''' </summary>
    Public SYS_File_Project_mong_doi As String

    Public Sub Save_mong_doi()
        ' In VB a Nothing string compares equal to "", so an unset path also takes the Save As
        ' branch.
        If SYS_File_Project_mong_doi = "" Then

            ' Save As sets the path and then calls back into this method, which then takes the
            ' Else branch; the recursion ends after one round because the path is no longer empty.
            Save_mong_doi_As()
        Else
            GhiFile_mong_doi(SYS_File_Project_mong_doi)
        End If
    End Sub

    'Ham ghi du lieu ra file
    Public Sub Save_mong_doi_As()

        Dim saveFD As New SaveFileDialog
        With saveFD
            .Filter = "File móng đôi (*.fmd)|*.fmd"
            .RestoreDirectory = True
        End With

        ' Cancelling the dialog leaves SYS_File_Project_mong_doi unchanged and writes nothing.
        If saveFD.ShowDialog = Windows.Forms.DialogResult.OK Then
            SYS_File_Project_mong_doi = saveFD.FileName
        Else
            Exit Sub
        End If

        ' Reenters Save_mong_doi rather than writing directly, so the actual write always goes
        ' through the single GhiFile_mong_doi call.
        Save_mong_doi()
    End Sub


    ''' <summary>
    ''' Returns True once the line is written and False on any exception; the Finally block closes
    ''' the writer in both cases.
    ''' </summary>
    Private Function GhiFile_mong_doi(ByVal filename As String) As Boolean
        ' Opened in overwrite mode, so each save replaces the file with one line. The reader loops
        ' over every line, so the last line written is the one that ends up on the form.
        Dim writer As StreamWriter = Nothing
        Try
            writer = New StreamWriter(filename, False)
            ' Field order here defines the file format: position 0 is txt_X1 and position 27 is
            ' txt_sl_mong. Adding, removing or reordering a box means changing DocFile_mong_doi
            ' and its 28-field check to match, or old files will load into the wrong boxes.
            writer.WriteLine(txt_X1.Text & vbTab _
                             & txt_X2.Text & vbTab _
                             & txt_X3.Text & vbTab _
                             & txt_X4.Text & vbTab _
                             & txt_X5.Text & vbTab _
                             & txt_Y1.Text & vbTab _
                             & txt_Y2.Text & vbTab _
                             & txt_Y3.Text & vbTab _
                             & txt_Hg.Text & vbTab _
                             & txt_Hcom.Text & vbTab _
                             & txt_Hcm.Text & vbTab _
                             & txt_Hdm.Text & vbTab _
                             & txt_btl.Text & vbTab _
                             & txt_SL_Cx3.Text & vbTab _
                             & txt_SL_Cy3.Text & vbTab _
                             & txt_DK_Thep3.Text & vbTab _
                             & txt_DK_Thep4.Text & vbTab _
                             & txt_a4.Text & vbTab _
                             & txt_SL_Cx5.Text & vbTab _
                             & txt_SL_Cy5.Text & vbTab _
                             & txt_DK_Thep5.Text & vbTab _
                             & txt_DK_Thep6.Text & vbTab _
                             & txt_a6.Text & vbTab _
                             & txt_FaX1.Text & vbTab _
                             & txt_a_X1.Text & vbTab _
                             & txt_FaY2.Text & vbTab _
                             & txt_a_Y2.Text & vbTab _
                             & txt_sl_mong.Text _
                             )
            Return True
        Catch ex As System.Exception
            Return False
        Finally
            ' The writer stays Nothing if the constructor throws, such as when the path cannot be
            ' opened, so the check avoids closing a writer that was never created.
            If writer IsNot Nothing Then writer.Close()
        End Try
    End Function


    ''' <summary>
    ''' Sets SYS_File_Project_mong_doi before reading, so a later Save writes back into the file
    ''' that was opened.
    ''' </summary>
    Public Sub Project_Open_Mong_doi()

        Dim FileDialog As New OpenFileDialog
        With FileDialog
            .FileName = ""
            .RestoreDirectory = True
            .Filter = "File móng đôi (*.fmd)|*.fmd"
        End With

        ' On cancel the current path and the boxes stay as they are.
        If FileDialog.ShowDialog = Windows.Forms.DialogResult.OK Then
            SYS_File_Project_mong_doi = FileDialog.FileName
        Else
            Exit Sub
        End If
        DocFile_mong_doi(SYS_File_Project_mong_doi)
    End Sub

    Private Function DocFile_mong_doi(ByVal filename As String) As Boolean
        ' The reader is created before the Try, so a failure to open the file happens outside the
        ' Try and its Finally.
        Dim reader As New StreamReader(filename)
        Try
            Dim arr_data() As String
            ' An empty file never enters the loop and returns True with every box left unchanged.
            Do Until reader.EndOfStream
                ' A line with fewer than 28 tab-separated fields is rejected with a notice before
                ' any box of that line is changed.
                arr_data = reader.ReadLine.ToString.Split(vbTab)
                ' Lines accepted earlier in the loop have already filled the boxes, so an early
                ' return leaves their values in place. Extra fields past the 28th are ignored.
                If arr_data.Length < 28 Then MessageBox.Show("Không đọc được file móng đôi!", "Thông báo!") : Return False
                ' Indexes mirror the write order in GhiFile_mong_doi one for one.
                txt_X1.Text = arr_data(00)
                txt_X2.Text = arr_data(01)
                txt_X3.Text = arr_data(02)
                txt_X4.Text = arr_data(03)
                txt_X5.Text = arr_data(04)
                txt_Y1.Text = arr_data(05)
                txt_Y2.Text = arr_data(06)
                txt_Y3.Text = arr_data(07)
                txt_Hg.Text = arr_data(08)
                txt_Hcom.Text = arr_data(09)
                txt_Hcm.Text = arr_data(10)
                txt_Hdm.Text = arr_data(11)
                txt_btl.Text = arr_data(12)
                txt_SL_Cx3.Text = arr_data(13)
                txt_SL_Cy3.Text = arr_data(14)
                txt_DK_Thep3.Text = arr_data(15)
                txt_DK_Thep4.Text = arr_data(16)
                txt_a4.Text = arr_data(17)
                txt_SL_Cx5.Text = arr_data(18)
                txt_SL_Cy5.Text = arr_data(19)
                txt_DK_Thep5.Text = arr_data(20)
                txt_DK_Thep6.Text = arr_data(21)
                txt_a6.Text = arr_data(22)
                txt_FaX1.Text = arr_data(23)
                txt_a_X1.Text = arr_data(24)
                txt_FaY2.Text = arr_data(25)
                txt_a_Y2.Text = arr_data(26)
                txt_sl_mong.Text = arr_data(27)
            Loop
            Return True
        Catch ex As Autodesk.AutoCAD.Runtime.Exception
            Return False
        Finally
            ' Runs on every exit, including the early Return False inside the loop.
            reader.Close()
        End Try
    End Function

    Private Sub Button3_Click(sender As Object, e As EventArgs) Handles Button3.Click
        ' Fills the dimension and level boxes from points picked in the drawing.
        Lay_14Diem_DaiXY()
    End Sub

    ''' <summary>
    ''' Asks for fourteen points in a fixed order and converts each from UCS to WCS. Only after the
    ''' last pick does it write rounded coordinate differences into twelve boxes. Cancelling or
    ''' failing any prompt skips all remaining prompts and changes no box.
    ''' </summary>
    Public Sub Lay_14Diem_DaiXY()
        Dim ThisDrawing As Document = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
        Dim thisEd As Editor = ThisDrawing.Editor
        ' The UCS-to-world matrix is read once, so every picked point is converted with the same
        ' transform.
        Dim WU As Matrix3d = thisEd.CurrentUserCoordinateSystem

        Dim ptOptBase As PromptPointOptions = Nothing
        Dim BasePtRes As PromptPointResult = Nothing

        ' The form is hidden so the user can pick in the drawing; Me.Show at the end runs whether
        ' the picks finish or not.
        Me.Hide()
        ptOptBase = New PromptPointOptions(vbLf & "Chọn mép trái đế móng")
        BasePtRes = thisEd.GetPoint(ptOptBase)
        If BasePtRes.Status = PromptStatus.OK Then
            Dim P1 As Point3d = BasePtRes.Value.TransformBy(WU)
            thisEd.WriteMessage(vbLf + "P1=" + P1.ToString)

            ptOptBase = New PromptPointOptions(vbLf & "Chọn X2")
            ' BasePoint takes the raw, untransformed result because the editor expects it in UCS;
            ' it draws a rubber-band line from the previous pick.
            ptOptBase.BasePoint = BasePtRes.Value
            BasePtRes = thisEd.GetPoint(ptOptBase)
            If BasePtRes.Status = PromptStatus.OK Then
                Dim P2 As Point3d = BasePtRes.Value.TransformBy(WU)
                thisEd.WriteMessage(vbLf + "P2=" + P2.ToString)

                ptOptBase = New PromptPointOptions(vbLf & "Chọn X3")
                ptOptBase.BasePoint = BasePtRes.Value
                BasePtRes = thisEd.GetPoint(ptOptBase)
                If BasePtRes.Status = PromptStatus.OK Then
                    Dim P3 As Point3d = BasePtRes.Value.TransformBy(WU)
                    thisEd.WriteMessage(vbLf + "P3=" + P3.ToString)

                    ptOptBase = New PromptPointOptions(vbLf & "Chọn X4")
                    ptOptBase.BasePoint = BasePtRes.Value
                    BasePtRes = thisEd.GetPoint(ptOptBase)
                    If BasePtRes.Status = PromptStatus.OK Then
                        Dim P4 As Point3d = BasePtRes.Value.TransformBy(WU)
                        thisEd.WriteMessage(vbLf + "P4=" + P4.ToString)

                        ptOptBase = New PromptPointOptions(vbLf & "Chọn X5")
                        ptOptBase.BasePoint = BasePtRes.Value
                        BasePtRes = thisEd.GetPoint(ptOptBase)
                        If BasePtRes.Status = PromptStatus.OK Then
                            Dim P5 As Point3d = BasePtRes.Value.TransformBy(WU)
                            thisEd.WriteMessage(vbLf + "P5=" + P5.ToString)

                            ptOptBase = New PromptPointOptions(vbLf & "Chọn X6")
                            ptOptBase.BasePoint = BasePtRes.Value
                            BasePtRes = thisEd.GetPoint(ptOptBase)
                            If BasePtRes.Status = PromptStatus.OK Then
                                Dim P6 As Point3d = BasePtRes.Value.TransformBy(WU)
                                thisEd.WriteMessage(vbLf + "P6=" + P6.ToString)

                                ptOptBase = New PromptPointOptions(vbLf & "Chọn Y1")
                                ptOptBase.BasePoint = BasePtRes.Value
                                BasePtRes = thisEd.GetPoint(ptOptBase)
                                If BasePtRes.Status = PromptStatus.OK Then
                                    Dim P7 As Point3d = BasePtRes.Value.TransformBy(WU)
                                    thisEd.WriteMessage(vbLf + "P7=" + P7.ToString)

                                    ptOptBase = New PromptPointOptions(vbLf & "Chọn Y2")
                                    ptOptBase.BasePoint = BasePtRes.Value
                                    BasePtRes = thisEd.GetPoint(ptOptBase)
                                    If BasePtRes.Status = PromptStatus.OK Then
                                        Dim P8 As Point3d = BasePtRes.Value.TransformBy(WU)
                                        thisEd.WriteMessage(vbLf + "P8=" + P8.ToString)

                                        ptOptBase = New PromptPointOptions(vbLf & "Chọn Y3")
                                        ptOptBase.BasePoint = BasePtRes.Value
                                        BasePtRes = thisEd.GetPoint(ptOptBase)
                                        If BasePtRes.Status = PromptStatus.OK Then
                                            Dim P9 As Point3d = BasePtRes.Value.TransformBy(WU)
                                            thisEd.WriteMessage(vbLf + "P9=" + P9.ToString)

                                            ptOptBase = New PromptPointOptions(vbLf & "Chọn cao độ 0.00")
                                            ptOptBase.BasePoint = BasePtRes.Value
                                            BasePtRes = thisEd.GetPoint(ptOptBase)
                                            If BasePtRes.Status = PromptStatus.OK Then
                                                Dim P10 As Point3d = BasePtRes.Value.TransformBy(WU)
                                                thisEd.WriteMessage(vbLf + "P10=" + P10.ToString)

                                                ptOptBase = New PromptPointOptions(vbLf & "Chọn cao độ đáy giằng")
                                                ptOptBase.BasePoint = BasePtRes.Value
                                                BasePtRes = thisEd.GetPoint(ptOptBase)
                                                If BasePtRes.Status = PromptStatus.OK Then
                                                    Dim P11 As Point3d = BasePtRes.Value.TransformBy(WU)
                                                    thisEd.WriteMessage(vbLf + "P11=" + P11.ToString)

                                                    ptOptBase = New PromptPointOptions(vbLf & "Chọn cao độ đáy cổ cột")
                                                    ptOptBase.BasePoint = BasePtRes.Value
                                                    BasePtRes = thisEd.GetPoint(ptOptBase)
                                                    If BasePtRes.Status = PromptStatus.OK Then
                                                        Dim P12 As Point3d = BasePtRes.Value.TransformBy(WU)
                                                        thisEd.WriteMessage(vbLf + "P12=" + P12.ToString)

                                                        ptOptBase = New PromptPointOptions(vbLf & "Chọn cao độ cánh móng")
                                                        ptOptBase.BasePoint = BasePtRes.Value
                                                        BasePtRes = thisEd.GetPoint(ptOptBase)
                                                        If BasePtRes.Status = PromptStatus.OK Then
                                                            Dim P13 As Point3d = BasePtRes.Value.TransformBy(WU)
                                                            thisEd.WriteMessage(vbLf + "P13=" + P13.ToString)

                                                            ptOptBase = New PromptPointOptions(vbLf & "Chọn cao độ đáy móng")
                                                            ptOptBase.BasePoint = BasePtRes.Value
                                                            BasePtRes = thisEd.GetPoint(ptOptBase)
                                                            If BasePtRes.Status = PromptStatus.OK Then
                                                                Dim P14 As Point3d = BasePtRes.Value.TransformBy(WU)
                                                                thisEd.WriteMessage(vbLf + "P14=" + P14.ToString)

                                                                ' Widths are X differences between successive picks
                                                                ' P1 to P6, rounded to whole units. Example: P1.X =
                                                                ' 1000 and P2.X = 2350.4 give txt_X1 = 1350.
                                                                ' Math.Round uses banker's rounding, so 1350.5 also
                                                                ' gives 1350.
                                                                txt_X1.Text = Math.Round(P2.X - P1.X, 0).ToString
                                                                txt_X2.Text = Math.Round(P3.X - P2.X, 0).ToString
                                                                txt_X3.Text = Math.Round(P4.X - P3.X, 0).ToString
                                                                txt_X4.Text = Math.Round(P5.X - P4.X, 0).ToString
                                                                txt_X5.Text = Math.Round(P6.X - P5.X, 0).ToString

                                                                ' The three Y spans are measured from P1, then P7
                                                                ' and P8, so the Y picks continue upward from the
                                                                ' first point.
                                                                txt_Y1.Text = Math.Round(P7.Y - P1.Y, 0).ToString
                                                                txt_Y2.Text = Math.Round(P8.Y - P7.Y, 0).ToString
                                                                txt_Y3.Text = Math.Round(P9.Y - P8.Y, 0).ToString

                                                                ' Heights are Y differences between consecutive
                                                                ' level picks P10 to P14, each upper minus lower.
                                                                ' Example: P13.Y = -1200 and P14.Y = -1500 give
                                                                ' txt_Hdm = 300. Picking them in any other order
                                                                ' gives negative values.
                                                                txt_Hdm.Text = Math.Round(P13.Y - P14.Y, 0).ToString
                                                                txt_Hcm.Text = Math.Round(P12.Y - P13.Y, 0).ToString
                                                                txt_Hcom.Text = Math.Round(P11.Y - P12.Y, 0).ToString
                                                                ' Example: P10.Y = 0 and P11.Y = -300 give txt_Hg =
                                                                ' 300.
                                                                txt_Hg.Text = Math.Round(P10.Y - P11.Y, 0).ToString


                                                            End If
                                                        End If
                                                    End If
                                                End If
                                            End If
                                        End If
                                    End If
                                End If
                            End If
                        End If
                    End If
                End If
            End If
        End If
        Me.Show()
    End Sub

    Private Sub tsb_zalo_Click(sender As Object, e As EventArgs) Handles tsb_zalo.Click
        ' Each toolbar handler passes one stored link to OpenBrowser and does nothing else.
        OpenBrowser(link_ZL)
    End Sub

    Private Sub tsb_facebook_Click(sender As Object, e As EventArgs) Handles tsb_facebook.Click
        OpenBrowser(link_FB)
    End Sub

    Private Sub tsb_youtube_Click(sender As Object, e As EventArgs) Handles tsb_youtube.Click
        OpenBrowser(link_YTB)
    End Sub

    Private Sub tsb_web_Click(sender As Object, e As EventArgs) Handles tsb_web.Click
        OpenBrowser(link_WB)
    End Sub


    Private Sub TS_sl_excel_Click(sender As Object, e As EventArgs) Handles TS_sl_excel.Click
        OpenBrowser(link_htsale)
    End Sub


    Private Sub tsb_link_video_Click(sender As Object, e As EventArgs) Handles tsb_link_video.Click
        ' Marks the link label as visited so it is drawn in the visited-link colour.
        tsb_link_video.LinkVisited = True
        OpenBrowser(link_MOD)
    End Sub

    Private Sub tsb_cad_Click(sender As Object, e As EventArgs) Handles tsb_cad.Click
        ' Hands control to View_AutoCAD with no arguments.
        View_AutoCAD()
    End Sub


    Private Sub Main_mong_doi_FormClosing(sender As Object, e As EventArgs) Handles Me.FormClosing
        ' Passes the form and KYHIEU to SaveFormSertting each time the form closes, including when
        ' the close is later cancelled.
        SaveFormSertting(Me, KYHIEU)
    End Sub

    ''' <summary>
    ''' Exports DKL as a JSON text file with the .esp extension chosen through a save dialog.
    ''' </summary>
    Private Sub btn_Ex_Espro_Click(sender As Object, e As EventArgs) Handles btn_Ex_Espro.Click

        ' tong_hop_kl is only run here when DKL has no entries. If DKL already holds entries, it
        ' is exported as is, and Button4 is the way to rerun it.
        If DKL.Count = 0 Then
            tong_hop_kl()
        End If
        ' Debug.Print is conditional on the DEBUG symbol, so this line has no effect in release
        ' builds.
        Debug.Print(DKL.Count)
        ' The form's full type name and "ExportPath" are passed to GetSavePath as its first two
        ' arguments, with the file filter as the fifth.
        Dim savePath = DuToan.Files.GetSavePath(Me.GetType().FullName, "ExportPath", "", "", "ESPro quantity file (*.esp)|*.esp", True)
        ' `Is vbNullString` is a reference test, and the `= ""` test also matches Nothing in VB,
        ' so both checks together stop on any empty result.
        If savePath Is vbNullString OrElse savePath = "" Then
            Exit Sub
        End If
        ' The old file is removed first, and the write runs only if the removal took effect.
        If File.Exists(savePath) Then File.Delete(savePath)
        If Not File.Exists(savePath) Then
            ' Serializes the whole DKL collection with Newtonsoft defaults and writes the result
            ' as the complete file content.
            File.WriteAllText(savePath, JsonConvert.SerializeObject(DKL))
        End If
    End Sub


    Private Sub Button4_Click(sender As Object, e As EventArgs) Handles Button4.Click
        ' Runs tong_hop_kl whenever this button is clicked, even when DKL already holds entries,
        ' unlike the export handler.
        tong_hop_kl()
    End Sub

End Class

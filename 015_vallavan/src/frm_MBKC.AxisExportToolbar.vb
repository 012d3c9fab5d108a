' Adds the grid form's export and toolbar handlers: drawing the X/Y axis grid into the active
' drawing, saving and loading the form as .sxc files, opening fixed web links, and inserting a
' story block that carries the Z levels as xdata. An export builds entities around the origin
' while the shared field pt is Point3d.Origin. It then lets the user pick a point with a jig, and
' only afterwards translates the entities by that point and adds them to the database. Axis
' coordinates come from the third sub-item of each Liv_X and Liv_Y row, and the last row gives the
' overall extent. Increase produces successive axis labels from a starting name.
Imports System.Drawing.Drawing2D
Imports System.Windows.Forms.ListView
Imports vallavan.mdl_ve
Imports grcad_CS_API
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports vallavan.mdl_setup_vallavan
Imports System.Text
Imports grcad_CS_API.Xdatas
Imports AcadMDI.mdl_new_open_save
Imports vallavan.mdl_ve_pic
Imports vallavan.mdl_MatBangLuoi
Imports System.IO
Imports vallavan.KHUNG_BTCT_3D
Imports vallavan.Tao_Thep

Partial Public Class frm_MBKC
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' When the form was opened only to choose levels, the button just closes it and draws nothing.
    ''' </summary>
    Private Sub btn_xuat_ban_ve_Click_1(sender As Object, e As EventArgs) Handles btn_xuat_ban_ve.Click
        If SelectLevelOnly Then
            Me.Close()
        Else

            Try


                ' Y is checked before X, so with both lists empty only the Y message is shown.
                If Liv_Y.Items.Count = 0 Then
                    MsgBox("Chưa nhập hệ trục theo phương Y!", MsgBoxStyle.Exclamation, "Thông báo")
                    Exit Sub
                End If
                If Liv_X.Items.Count = 0 Then
                    MsgBox("Chưa nhập hệ trục theo phương X!", MsgBoxStyle.Exclamation, "Thông báo")
                    Exit Sub
                End If
                ' The form is hidden rather than closed so its list views stay readable while the
                ' jig runs.
                Me.Hide()
                Dim objs As DBObjectCollection = Nothing

                Using Application.DocumentManager.MdiActiveDocument.LockDocument
                    ' Resetting pt first makes the grid build around the origin, which the later
                    ' displacement by the picked point relies on.
                    pt = Point3d.Origin
                    objs = Drawing_MBLUOI_dbs(Liv_X, Liv_Y, tbXName.Text, tbYName.Text, ToDouble(tylebvLuoi.Text, 200), "%%UMẶT BẰNG LƯỚI TRỤC")
                End Using


                Dim key As String = ""
                ' Only a jig result of 5100 moves the entities and adds them to the drawing; any
                ' other result leaves them outside the database.
                If Jigs.JigTranslationWithoutBasePoint(objs, pt, "", key, "Chọn điểm chèn...") = 5100 Then

                    Using Application.DocumentManager.MdiActiveDocument.LockDocument
                        ' chèn thành công mới di chuyển 
                        For Each obj As Entity In objs
                            ' Because the entities were built at the origin, displacing them by
                            ' the picked point's vector places the grid at that point.
                            obj.TransformBy(Matrix3d.Displacement(pt.GetAsVector()))
                        Next
                        ' Đưa vào bản vẽ 
                        objs.ToDatabase()
                        Dim ed As Editor = Application.DocumentManager.MdiActiveDocument.Editor
                        ed.WriteMessage(vbLf & "vallaVan chúc bạn làm việc hiệu quả *_*")

                    End Using
                Else
                    ' These entities were never added to the database, so they are disposed here.
                    For Each obj As Entity In objs
                        obj.Dispose()
                    Next
                End If


            Catch ex As Autodesk.AutoCAD.Runtime.Exception
                MsgBox(ex.Message, MsgBoxStyle.Exclamation, "Thông báo !")
            End Try
            ' Only AutoCAD runtime exceptions are caught above; any other exception leaves this
            ' method before the form is closed.
            Me.Close()

        End If
    End Sub

    ''' <summary>
    ''' Builds, without adding to the database, the axis lines, dimensions, bubble blocks and labels
    ''' for both directions relative to the shared point pt, and returns them in one collection.
    ''' </summary>
    Public Function Drawwing_Axis_dbs(Optional tbxname As String = "", Optional tbyname As String = "") As DBObjectCollection
        Dim XName = If(String.IsNullOrEmpty(tbxname), "", tbxname)
        Dim YName = If(String.IsNullOrEmpty(tbyname), "", tbyname)
        ' Every offset below scales with this factor; for example a text height of 300 gives 1, so
        ' kc11 = 700, kc_16_1 = 1000, kc2 = 1800 and kc3 = 2600.
        Dim ClevelHight As Double = text_hight_luoi_truc_mb() / 300  ' cao do text lon ban dau

        Dim objs As New DBObjectCollection
        ' From here on a runtime error moves execution to the next statement, so a bad or missing
        ' row value does not stop the drawing.
        On Error Resume Next
        ' The last row's coordinate serves as the full axis length, so rows are expected in
        ' increasing coordinate order.
        Dim length_xx As Integer = CInt(Liv_X.Items.Item(Liv_X.Items.Count - 1).SubItems(2).Text.ToString) ' cac thanh phan chieu dai truc
        Dim length_yy As Integer = CInt(Liv_Y.Items.Item(Liv_Y.Items.Count - 1).SubItems(2).Text.ToString)
        ' Assigning a Double product to an Integer rounds it, so the offsets are whole drawing
        ' units.
        Dim kc11 As Integer = 700 * ClevelHight ' cac thanh phan khoang cach
        Dim kc_16_1 As Integer = 1000 * ClevelHight ' cac thanh phan khoang cach
        Dim kc2 As Integer = 800 * ClevelHight + kc_16_1
        Dim kc3 As Integer = 800 * ClevelHight + 800 * ClevelHight + kc_16_1
        Dim doc As Document = Application.DocumentManager.MdiActiveDocument
        Dim db As Database = doc.Database
        Dim Obj2 As DBObject
        Dim blockObjs As New DBObjectCollection
        ' The application name has to be registered before the xdata that tags each axis line can
        ' be attached.
        AddRegApp("vallaVan.MBKC.Grid")
        Using trans As Transaction = db.TransactionManager.StartTransaction
            ' Đánh số trục theo hệ A,B,C,D
            For i As Integer = 0 To Liv_Y.Items.Count - 1
                ' Without a starting name, labels come from ToABCD(i, True); with one, the name is
                ' used and then advanced by Increase, for example "C" gives "D" and "C1" gives
                ' "C2".
                Dim idx As String = If(String.IsNullOrEmpty(YName), ToABCD(i, True), YName)
                If Not String.IsNullOrEmpty(YName) Then YName = Increase(YName, 1, True)
                Dim leght_x As Integer = CType(Liv_Y.Items(i).SubItems(2).Text, Integer)
                ' Each Y axis is a horizontal line at its coordinate that extends kc11 past both
                ' ends of the X extent.
                Obj2 = AddlineNetDut1(pt.X - kc11, pt.Y + leght_x, pt.X + length_xx + kc11, pt.Y + leght_x, LA_TRUC, 30)
                ' The label is stored in the line's xdata so the axis can be identified later.
                If Not Obj2 Is Nothing Then _
                    Xdatas.AddXdata(Obj2, "vallaVan.MBKC.Grid", {idx, 0, Point3d.Origin}) : objs.Add(Obj2)
                ' Spacing dimensions join each axis to the next one, so the last axis adds none;
                ' they are placed on both the left and right sides.
                If i < Liv_Y.Items.Count - 1 Then
                    Dim lv3 = CDec(Liv_Y.Items(i).SubItems(2).Text) : Dim lv3_next = CDec(Liv_Y.Items(i + 1).SubItems(2).Text)
                    Obj2 = AddDim_MBKC(pt.X - kc_16_1, pt.Y + lv3, pt.X - kc_16_1, pt.Y + lv3_next, pt.X - kc2, pt.Y, 90) : If Not Obj2 Is Nothing Then objs.Add(Obj2)
                    Obj2 = AddDim_MBKC(pt.X + kc_16_1 + length_xx, pt.Y + lv3, pt.X + kc_16_1 + length_xx, pt.Y + lv3_next, pt.X + kc2 + length_xx, pt.Y, 90) : If Not Obj2 Is Nothing Then objs.Add(Obj2)
                End If

                ' A TX2 bubble goes at each end of the axis, and every returned entity is
                ' collected and passed to ScaleEntity with the same coordinates and factor.
                blockObjs = Insert_Block1(-kc3 - kc_16_1 + 125 * ClevelHight, leght_x, "TX2", pt.X, pt.Y)
                For Each objn As Entity In blockObjs
                    objs.Add(objn)
                    ScaleEntity(objn, -kc3 - kc_16_1 + 125 * ClevelHight, leght_x, ClevelHight)
                Next
                blockObjs = Insert_Block1(kc3 + length_xx + 125 * ClevelHight, leght_x, "TX2", pt.X, pt.Y)
                For Each objn As Entity In blockObjs
                    objs.Add(objn)
                    ScaleEntity(objn, kc3 + length_xx + 125 * ClevelHight, leght_x, ClevelHight)
                Next
                ' The label text sits half of kc_16_1 inside the outer offset kc3 on each side, at
                ' the axis height.
                Obj2 = AddTextMID1(pt.X - kc3 - kc_16_1 + kc_16_1 * 0.5, pt.Y + leght_x, text_hight_luoi_truc_mb(), idx, LA_TEXT, 0.7) : If Not Obj2 Is Nothing Then objs.Add(Obj2)

                Obj2 = AddTextMID1(pt.X + kc3 + length_xx + kc_16_1 - kc_16_1 * 0.5, pt.Y + leght_x, text_hight_luoi_truc_mb(), idx, LA_TEXT, 0.7) : If Not Obj2 Is Nothing Then objs.Add(Obj2)

            Next

            ' The overall dimensions run from pt.Y, not from the first axis, up to the last axis,
            ' on the outer line kc3.
            Obj2 = AddDim_MBKC(pt.X - kc_16_1, pt.Y, pt.X - kc_16_1, pt.Y + length_yy, pt.X - kc3, pt.Y, 90) : If Not Obj2 Is Nothing Then objs.Add(Obj2)
            Obj2 = AddDim_MBKC(pt.X + kc_16_1 + length_xx, pt.Y, pt.X + kc_16_1 + length_xx, pt.Y + length_yy, pt.X + kc3 + length_xx, pt.Y, 90) : If Not Obj2 Is Nothing Then objs.Add(Obj2)


            ' Đánh số cột
            Dim kc1 As Integer = 1000 * ClevelHight ' Khoảng cách từ trụ tới lưới trục 
            Dim kc2_1 As Integer = 800 * ClevelHight + kc1
            Dim kc3_1 As Integer = 800 * ClevelHight + 800 * ClevelHight + kc1
            For i As Integer = 0 To Liv_X.Items.Count - 1
                ' X axes are numbered 1, 2, 3 unless a starting name is given.
                Dim idx As String = If(String.IsNullOrEmpty(XName), (i + 1).ToString, XName)
                If Not String.IsNullOrEmpty(XName) Then XName = Increase(XName, 1, True)

                Dim leght_y As Integer = CType(Liv_X.Items(i).SubItems(2).Text, Integer)
                ' X axes are vertical lines, mirroring the Y axes, with xdata added in the same
                ' way.
                Dim Obj22_1 As Line = AddlineNetDut1(pt.X + leght_y, pt.Y - kc11, pt.X + leght_y, pt.Y + length_yy + kc11, LA_TRUC, 30)
                If Not Obj22_1 Is Nothing Then objs.Add(Obj22_1) : Xdatas.AddXdata(Obj22_1, "vallaVan.MBKC.Grid", {idx, 0, Point3d.Origin})
                ' Spacing dimensions go below and above the grid, between each axis and the next.
                If i < Liv_X.Items.Count - 1 Then
                    Dim lv1 As Decimal = CDec(Liv_X.Items(i).SubItems(2).Text) : Dim lv1n As Decimal = CDec(Liv_X.Items(i + 1).SubItems(2).Text)
                    Obj2 = AddDim_MBKC(pt.X + lv1, pt.Y - kc1, pt.X + lv1n, pt.Y - kc1, pt.X, pt.Y - kc2_1, 0) : If Not Obj2 Is Nothing Then objs.Add(Obj2)
                    Obj2 = AddDim_MBKC(pt.X + lv1, pt.Y + kc1 + length_yy, pt.X + lv1n, pt.Y + kc1 + length_yy, pt.X, pt.Y + length_yy + kc2_1, 0) : If Not Obj2 Is Nothing Then objs.Add(Obj2)
                End If
                ' TY2 bubbles are placed below and above, each scaled in the same way as TX2.
                blockObjs = Insert_Block1(leght_y, -kc3_1 - 125 * ClevelHight, "TY2", pt.X, pt.Y)
                For Each objn As Entity In blockObjs
                    objs.Add(objn)
                    ScaleEntity(objn, leght_y, -kc3_1 - 125 * ClevelHight, ClevelHight)
                Next

                '   Chèn Block TY2
                blockObjs = Insert_Block1(leght_y, kc_16_1 + length_yy + kc3_1 - 125 * ClevelHight, "TY2", pt.X, pt.Y)
                For Each objn As Entity In blockObjs
                    objs.Add(objn)
                    ScaleEntity(objn, leght_y, kc_16_1 + length_yy + kc3_1 - 125 * ClevelHight, ClevelHight)
                Next
                Obj2 = AddTextMID1(pt.X + leght_y, pt.Y - kc3_1 - kc_16_1 * 0.5, text_hight_luoi_truc_mb(), idx, LA_TEXT, 0.7) : If Not Obj2 Is Nothing Then objs.Add(Obj2)
                Obj2 = AddTextMID1(pt.X + leght_y, pt.Y + length_yy + kc3_1 + kc_16_1 * 0.5, text_hight_luoi_truc_mb(), idx, LA_TEXT, 0.7) : If Not Obj2 Is Nothing Then objs.Add(Obj2)

            Next

            ' The overall X dimensions span from pt.X to the last axis coordinate.
            Obj2 = AddDim_MBKC(pt.X, pt.Y - kc1, pt.X + length_xx, pt.Y - kc1, pt.X, pt.Y - kc3_1, 0) : If Not Obj2 Is Nothing Then objs.Add(Obj2)
            Obj2 = AddDim_MBKC(pt.X, pt.Y + kc1 + length_yy, pt.X + length_xx, pt.Y + kc1 + length_yy, pt.X, pt.Y + length_yy + kc3_1, 0) : If Not Obj2 Is Nothing Then objs.Add(Obj2)

            ' The transaction is disposed without a commit, and the entities are returned for the
            ' caller to place.
            trans.Dispose()
        End Using
        Return objs
    End Function

    ''' <summary>
    ''' Advances the last run of digits in text by increment while keeping its zero padding, or
    ''' changes the last character when text has no digits.
    ''' </summary>
    Public Function Increase(
        ByVal text As String,
        Optional increment As Integer = 1,
        Optional characteronly As Boolean = False
    ) As String
        Dim str As String = text
        ' With no digits and characteronly False, "A" becomes "A1"; with characteronly True, "A"
        ' becomes "B", because the last character code is raised by one.
        If str.Where(Function(n) Char.IsNumber(n)).Count = 0 Then
            If Not characteronly Then
                Return text & "1"
            Else
                Dim c As Integer = Asc(text.Last)
                Return (text.Substring(0, text.Count - 1) & Chr(c + 1))
            End If
        End If
        ' This check comes after the no-digit branch, so text without digits changes even when
        ' increment is 0.
        If increment = 0 Then Return text


        Dim mystring As String
        Dim prefix As String
        Dim number As String
        Dim suffix As String
        Dim ZeroDigit As String

        ' The text is reversed so that TakeWhile can find the last digit run from its end;
        ' everything is reversed back at the end.
        mystring = New String(CStr(text).Reverse.ToArray)
        ' Despite its name, prefix holds the reversed characters that follow the last digit run,
        ' and suffix holds everything before that run.
        prefix = New String(mystring.TakeWhile(Function(n) Not Char.IsNumber(n)).ToArray)
        number = New String(mystring.Skip(prefix.Length).TakeWhile(Function(n) Char.IsNumber(n)).Reverse.ToArray)
        ' Zeros are counted only before the run's final digit, so "0" keeps no padding while "09"
        ' keeps one zero.
        ZeroDigit = New String(number.Substring(0, number.Length - 1).TakeWhile(Function(n) n.Equals("0"c)).ToArray)
        suffix = mystring.Substring(prefix.Length + number.Length)

        ' A digit run too long for Integer makes Parse throw.
        Dim oldnumber As Integer = Integer.Parse(number)
        Dim newnumber As Integer = oldnumber + increment
        ' Results below zero are clamped, so "A0" with -1 gives "A0".
        If newnumber < 0 Then newnumber = 0
        number = newnumber.ToString
        Dim sb As New StringBuilder
        sb.Append(prefix)
        sb.Append(New String(number.Reverse().ToArray))
        ' When the number gains a digit, one padding zero is dropped, so "A09" becomes "A10"; when
        ' it loses one, a zero is added, so "A10" with -1 becomes "A09".
        Dim leadingZero As Integer = number.Length - oldnumber.ToString.Length
        If leadingZero > 0 Then
            If ZeroDigit.Length > 0 Then
                ZeroDigit = ZeroDigit.Remove(0, Math.Min(ZeroDigit.Length, leadingZero))
            End If
        ElseIf leadingZero < 0 Then
            For i As Integer = 0 To oldnumber.ToString.Length - newnumber.ToString.Length - 1
                ZeroDigit = ZeroDigit & "0"
            Next
        End If
        sb.Append(ZeroDigit)
        sb.Append(suffix)

        ' Reversing again puts the text back in its normal order.
        Return New String(sb.ToString.Reverse.ToArray)
    End Function


    ''' <summary>
    ''' When True, the export button only closes the form.
    ''' </summary>
    Public Property SelectLevelOnly As Boolean

    ''' <summary>
    ''' Without a known file path the save goes through Save As, so the user is asked for a path
    ''' first.
    ''' </summary>
    Private Sub ts_Save_Click(sender As Object, e As EventArgs) Handles ts_Save.Click
        If String.IsNullOrEmpty(currentFilePathNP) Then
            ' Nếu chưa có đường dẫn, gọi Save As
            TS_SaveAs_Click(sender, e)
        Else
            ' Lưu trực tiếp vào đường dẫn đang có
            Dim projectName As String = System.IO.Path.GetFileNameWithoutExtension(currentFilePathNP)
            SaveFormMBKC(Me, projectName, currentFilePathNP)
            Me.Text = "vallaVan - Vẽ nhanh lưới trục | www.gridcad.example | www.buildportal.example - " & System.IO.Path.GetFileName(currentFilePathNP)
        End If
    End Sub

    Private Sub TS_SaveAs_Click(sender As Object, e As EventArgs) Handles TS_SaveAs.Click
        Dim saveDialog As New SaveFileDialog()
        saveDialog.Filter = "vallaVan files (*.sxc)|*.sxc"
        saveDialog.Title = "Save vallaVan file"
        saveDialog.DefaultExt = ".sxc"
        saveDialog.AddExtension = True

        If saveDialog.ShowDialog() = DialogResult.OK Then
            ' The chosen path is kept so that a later Save writes to the same file without asking.
            currentFilePathNP = saveDialog.FileName
            ' Lưu thông tin xuống file sxc
            Dim projectName As String = System.IO.Path.GetFileNameWithoutExtension(currentFilePathNP)
            SaveFormMBKC(Me, projectName, currentFilePathNP)
            Me.Text = "vallaVan - Vẽ nhanh lưới trục | www.gridcad.example | www.buildportal.example - " & System.IO.Path.GetFileName(currentFilePathNP)
        End If
    End Sub

    Private Sub ts_Open_Click(sender As Object, e As EventArgs) Handles ts_Open.Click
        Dim openDialog As New OpenFileDialog()
        openDialog.Filter = "vallaVan files (*.sxc)|*.sxc"
        openDialog.Title = "Open vallaVan file"
        openDialog.DefaultExt = ".sxc"

        If openDialog.ShowDialog() = DialogResult.OK Then
            currentFilePathNP = openDialog.FileName
            OpenFormMBKC(Me, currentFilePathNP)
            ' kkkkk is recomputed from the picture box size before the preview is redrawn from the
            ' loaded lists.
            kkkkk = Math.Min(PicXY.Width, PicXY.Height) - 150
            ' sau khi mỏ file hãy tạo hình ảnh 
            Ve_hinh_truc_XY(PicXY, Liv_X, Liv_Y)
            Me.Text = "vallaVan - Vẽ nhanh lưới trục | www.gridcad.example | www.buildportal.example - " & System.IO.Path.GetFileName(currentFilePathNP)
        End If
    End Sub
    Private Sub tsb_zalo_Click(sender As Object, e As EventArgs) Handles tsb_zalo.Click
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
    Private Sub tsb_link_video_Click(sender As Object, e As EventArgs) Handles tsb_link_video.Click
        ' The link is marked as visited before the browser opens.
        tsb_link_video.LinkVisited = True
        OpenBrowser(link_MBKC)
    End Sub

    Private Sub tsb_cad_Click(sender As Object, e As EventArgs) Handles tsb_cad.Click
        View_AutoCAD()
    End Sub


    Private Sub bChonViTriMB3d_Click(sender As Object, e As EventArgs) Handles bChonViTriMB3d.Click
        ' The block table record is created before the Liv_Z check, so it is created even when the
        ' method then exits at that check.
        Dim xstoryBtname As ObjectId = StoryManages.CreateNewStoryBlockTableRecord(Curs.Database, 1.0)
        ' A null id ends the command without any message.
        If xstoryBtname.IsNull Then Return
        EDs.WriteLine("Chương trình Chèn Block tầng T3/2026", "")
        '    Chọn điểm chèn
        If Liv_Z.Items.Count = 0 Then
            MsgBox("Chưa có lưới tầng nào được tạo. Vui lòng tạo lưới trước khi chạy lệnh này.")

            Return
        End If
        '    Jig Chèn block BRT 
        Dim brt As New BlockReference(Point3d.Origin, xstoryBtname)

        Dim DBO As New DBObjectCollection
        Dim pint3d As Point3d = Point3d.Origin
        Dim stt As String = ""
        ' The jig runs on an empty collection and is used only to obtain the insertion point; any
        ' result other than 5100 cancels the command.
        Dim ketqua = Jigs.JigTranslationWithoutBasePoint(DBO, pint3d, "", stt, "Xác định vị trí")
        If ketqua <> 5100 Then Exit Sub
        DBO.TransformBy(Matrix3d.Displacement(pint3d.GetAsVector()))
        Using Trans As Transaction = Curs.Start(Nothing)
            ' The block is added to the current space, so it lands in model or paper space
            ' depending on which one is active.
            Dim BlkTb As BlockTableRecord = Trans.GetObject(Curs.Database.CurrentSpaceId, OpenMode.ForWrite)
            ' Ham Tao Layer
            Tbls.AddLayer(Curs.Database, CStr(StoryManages.StoryBlock), False, 3, "CONTINUOUS", False)
            If brt Is Nothing Then
                MsgBox("Không tìm thấy block sxBRT.StoryBlock trong thư viện. Vui lòng kiểm tra lại.", vbOKOnly)
                Return
            End If
            ' Đặt vị trí cho block mới
            brt.Position = pint3d
            ' The layer is created first so that the block can be placed on it.
            Tbls.SetLayer(brt, CStr(StoryManages.StoryBlock))
            ' Đặt dữ liêụ  cho block
            brt.ToDatabase(Trans, BlkTb)
            ' Thêm các dữ liệu Xdata từ Liv_Z vào block
            Dim rb As ResultBuffer = InitXdata(CStr(StoryManages.XName3D))
            ' Each Liv_Z row adds its first three cells to the xdata as three strings, in row
            ' order.
            For k As Integer = 0 To Liv_Z.Items.Count - 1
                rb.Append(Liv_Z.Items(k).SubItems(0).Text, Liv_Z.Items(k).SubItems(1).Text, Liv_Z.Items(k).SubItems(2).Text)
            Next
            ' Thêm Xdata vào block
            brt.XData = rb
            ' The block, its layer and its xdata are written only by this commit.
            Trans.Commit()
        End Using

        ' Thoát form
        Me.Close()

    End Sub


    Private Sub bXuatLuoiTang_Click(sender As Object, e As EventArgs) Handles bXuatLuoiTang.Click
        ' The button only shows a notice and changes nothing in the drawing.
        MsgBox("Đang phát triển tiếp!")

    End Sub
End Class

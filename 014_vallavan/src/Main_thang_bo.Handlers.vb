' Runs the stair-parameter form: it moves the window by dragging a panel, saves and reopens the
' form's 26 text boxes as one tab-separated line in a .vct file, and switches which images, labels
' and inputs show for each stair layout choice. Open and Save share SYS_File_Project_thang. Open
' stores the chosen path before reading, and Save writes straight to that path or first asks for
' one through Save As. Form settings go through RegistryHelper_lanhto under one key, loaded when
' the form loads and saved when it closes. The hover handlers of the link pictures share the
' initialSize field to grow a picture and shrink it back.
Partial Public Class Main_thang_bo
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Keeps Thang_L11 equal to Thang_L1 each time Thang_L1's text changes, whether the user typed
    ''' it or code set it.
    ''' </summary>
    Private Sub Thang_L1_TextChanged(sender As System.Object, e As System.EventArgs) Handles Thang_L1.TextChanged
        Thang_L11.Text = Thang_L1.Text
    End Sub

    ''' <summary>
    ''' Clearing drag here stops Panel1_MouseMove from moving the form on later mouse moves with no
    ''' button held.
    ''' </summary>
    Private Sub Panel1_MouseUp(sender As System.Object, e As System.Windows.Forms.MouseEventArgs)
        drag = False
    End Sub
    ''' <summary>
    ''' Moves the form by the cursor's offset from where the drag started, added to the form's
    ''' position at that moment, then clamps it to the virtual screen. Example: a press at cursor
    ''' (500,300) with the form at (100,50), then the cursor at (520,310), gives p1 (20,10) and
    ''' newpos (120,60).
    ''' </summary>
    Private Sub Panel1_MouseMove(sender As System.Object, e As System.Windows.Forms.MouseEventArgs)
        Dim Screen_Width = SystemInformation.VirtualScreen.Width
        Dim Screen_Height = SystemInformation.VirtualScreen.Height

        If drag Then
            Dim p1 As Point = Point.Subtract(Cursor.Position, New Size(dragCursor))
            Dim newpos As Point = Point.Add(dragForm, New Size(p1))

            ' Keeps the top-left corner from going left of or above the zero coordinate.
            If newpos.X < 0 Then newpos.X = 0
            If newpos.Y < 0 Then newpos.Y = 0

            ' Keeps the far edges on screen: with a 1920-wide virtual screen and an 800-wide form,
            ' a newpos.X of 1500 reaches 2300, which is over 1920, so X becomes 1120.
            If newpos.X + Me.Width > Screen_Width Then newpos.X = Screen_Width - Me.Width
            If newpos.Y + Me.Height > Screen_Height Then newpos.Y = Screen_Height - Me.Height

            Me.Location = newpos

        End If
    End Sub

    ''' <summary>
    ''' Records the cursor and form positions at the press, and Panel1_MouseMove measures every
    ''' later move from these two values.
    ''' </summary>
    Private Sub Panel1_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
        drag = True
        dragCursor = Cursor.Position
        dragForm = Me.Location
    End Sub

    Private Sub btnThuNho_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Me.WindowState = FormWindowState.Minimized
    End Sub

    Private Sub btnDong_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Me.Close()
    End Sub

    Private Sub Button7_Click(sender As Object, e As EventArgs) Handles Button7.Click
        molDRAW_ORG2.View_AutoCAD()
    End Sub

    Private Sub Button8_Click(sender As Object, e As EventArgs) Handles Button8.Click
        Project_Open_Thang()
    End Sub

    Private Sub Button9_Click(sender As Object, e As EventArgs) Handles Button9.Click
        Project_Save_Thang()
    End Sub
    ''' <summary>
    ''' Writes the 26 boxes as one tab-separated line. The field order must match the indices in
    ''' DocFile_Thang, or values load into the wrong boxes. Returns False when the write throws and
    ''' True otherwise.
    ''' </summary>
    Private Function GhiFile_Thang(ByVal filename As String) As Boolean
        Dim Project_File As System.IO.StreamWriter = Nothing
        Try
            ' The writer opens in overwrite mode, so every save replaces the file with a single
            ' line. DocFile_Thang reads each line in turn, so the line saved is the one that ends
            ' up in the form.
            Project_File = New System.IO.StreamWriter(filename, False)
            Project_File.WriteLine(Thang_L1.Text & Chr(9) &
                                   Thang_L2.Text & Chr(9) &
                                   Thang_L3.Text & Chr(9) &
                                   Thang_L11.Text & Chr(9) &
                                   Thang_B1.Text & Chr(9) &
                                   Thang_B2.Text & Chr(9) &
                                   Thang_H1.Text & Chr(9) &
                                   Thang_H2.Text & Chr(9) &
                                   Thang_Hb.Text & Chr(9) &
                                   fa1.Text & Chr(9) &
                                   fa2.Text & Chr(9) &
                                   fa3.Text & Chr(9) &
                                   fa4.Text & Chr(9) &
                                   fa5.Text & Chr(9) &
                                   fa6.Text & Chr(9) &
                                   fa7.Text & Chr(9) &
                                   fa8.Text & Chr(9) &
                                   fa11.Text & Chr(9) &
                                   fa22.Text & Chr(9) &
                                   fa33.Text & Chr(9) &
                                   fa44.Text & Chr(9) &
                                   fa55.Text & Chr(9) &
                                   fa66.Text & Chr(9) &
                                   fa77.Text & Chr(9) &
                                   fa88.Text & Chr(9) &
                                   Ten_Thang.Text
                                   )
        Catch ex As System.Exception
            ' Any failure, such as a locked or read-only file, becomes False here.
            Return False
        Finally
            ' Closing in Finally flushes and releases the file on both the success path and the
            ' failure path.
            If Project_File IsNot Nothing Then Project_File.Close()
        End Try
        Return True
    End Function

    ''' <summary>
    ''' Reads the file line by line, splits each line on tabs and fills the 26 boxes from indices 0
    ''' to 25. Fields after the 26th are ignored. Returns True once the loop ends, and False when an
    ''' Autodesk.AutoCAD.Runtime.Exception is caught.
    ''' </summary>
    Private Function DocFile_Thang(ByVal filename As String) As Boolean
        Dim thong_ke As System.IO.StreamReader
        thong_ke = New System.IO.StreamReader(filename)
        Try
            Dim str() As String
            While thong_ke.EndOfStream = False
                ' A line with fewer than 26 fields is skipped and changes no box.
                str = thong_ke.ReadLine().ToString().Split(Chr(9))
                If str.Length < 26 Then Continue While
                Thang_L1.Text = str(0)
                Thang_L2.Text = str(1)
                Thang_L3.Text = str(2)
                ' This must stay after the Thang_L1 assignment, because setting Thang_L1 copies
                ' its text into Thang_L11 through Thang_L1_TextChanged, and this line then puts
                ' the file's own fourth field back.
                Thang_L11.Text = str(3)
                Thang_B1.Text = str(4)
                Thang_B2.Text = str(5)
                Thang_H1.Text = str(6)
                Thang_H2.Text = str(7)
                Thang_Hb.Text = str(8)
                fa1.Text = str(9)
                fa2.Text = str(10)
                fa3.Text = str(11)
                fa4.Text = str(12)
                fa5.Text = str(13)
                fa6.Text = str(14)
                fa7.Text = str(15)
                fa8.Text = str(16)
                fa11.Text = str(17)
                fa22.Text = str(18)
                fa33.Text = str(19)
                fa44.Text = str(20)
                fa55.Text = str(21)
                fa66.Text = str(22)
                fa77.Text = str(23)
                fa88.Text = str(24)
                Ten_Thang.Text = str(25)

            End While
        Catch ex As Autodesk.AutoCAD.Runtime.Exception
            Return False
        Finally
            ' The reader is closed whether or not the loop finished.
            thong_ke.Close()
        End Try
        Return True
    End Function

    ''' <summary>
    ''' Uses the remembered path when there is one. With an empty path it goes through
    ''' Project_Save_As_Thang, which stores a path and calls back here, so the second call takes the
    ''' GhiFile_Thang branch.
    ''' </summary>
    Public Sub Project_Save_Thang()
        If SYS_File_Project_thang = "" Then
            Project_Save_As_Thang()
        Else
            GhiFile_Thang(SYS_File_Project_thang)
        End If
    End Sub
    ''' <summary>
    ''' Cancelling the dialog leaves SYS_File_Project_thang unchanged and writes nothing. After OK,
    ''' the new path is also the target of later plain saves.
    ''' </summary>
    Public Sub Project_Save_As_Thang()
        Dim saveFileDialog1 As New SaveFileDialog()
        With saveFileDialog1
            .Filter = "File thông số thang bộ (*.vct)|*.vct"
            .RestoreDirectory = True
            If .ShowDialog() <> DialogResult.OK Then
                Exit Sub
            Else
                SYS_File_Project_thang = .FileName
            End If
        End With
        Project_Save_Thang()
    End Sub

    ''' <summary>
    ''' Restores the form's saved settings from the same key string that Main_thang_bo_FormClosing
    ''' writes to, so the two strings must match.
    ''' </summary>
    Private Sub Main_thang_bo_Load(sender As System.Object, e As System.EventArgs)
        RegistryHelper_lanhto.LoadAllSettings("vallaVan\Ve_thang_bo", Me)
    End Sub

    ''' <summary>
    ''' Shows an open dialog limited to .vct files and loads the chosen file into the form.
    ''' Cancelling changes neither the path nor any box.
    ''' </summary>
    Public Sub Project_Open_Thang()
        Dim openFileDialog1 As New OpenFileDialog()
        With openFileDialog1
            .FileName = ""
            .RestoreDirectory = True
            .Filter = "File thông số thang bộ (*.vct)|*.vct"
            If .ShowDialog() <> DialogResult.OK Then
                Exit Sub
            Else
                ' The chosen path is kept before reading, so a later Save writes to the file that
                ' was opened.
                SYS_File_Project_thang = .FileName
            End If
        End With
        DocFile_Thang(SYS_File_Project_thang)
    End Sub

    ''' <summary>
    ''' Every layout choice calls hinh_anh_thang, which decides from all the choices at once and not
    ''' from the sender.
    ''' </summary>
    Private Sub thang_hai_ve_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles thang_hai_ve.CheckedChanged
        hinh_anh_thang()
    End Sub
    Private Sub thang_ba_ve_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles thang_ba_ve.CheckedChanged
        hinh_anh_thang()
    End Sub
    Private Sub Ziczac1_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles Ziczac1.CheckedChanged
        hinh_anh_thang()
    End Sub
    Private Sub Ziczac2_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles Ziczac2.CheckedChanged
        hinh_anh_thang()
    End Sub
    Private Sub thang_cuon_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles thang_cuon.CheckedChanged
        hinh_anh_thang()
    End Sub


    ''' <summary>
    ''' Saves settings on every close, including a close started by btnDong_Click.
    ''' </summary>
    Private Sub Main_thang_bo_FormClosing(sender As System.Object, e As System.Windows.Forms.FormClosingEventArgs)
        RegistryHelper_lanhto.SaveAllSettings("vallaVan\Ve_thang_bo", Me)
    End Sub

    Private Sub LinkLabel111_LinkClicked(ByVal sender As System.Object,
        ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles LinkLabel111.LinkClicked

        ' Marks the link as visited, so it is drawn in the visited colour.
        LinkLabel111.LinkVisited = True

        ' Call the Process.Start method to open the default 
        ' browser with a URL.
        System.Diagnostics.Process.Start("https://www.youtube.com/playlist?list=EXAMPLE_PLAYLIST")
    End Sub

    ''' <summary>
    ''' Checks the layout choices in a fixed order (thang_hai_ve, thang_ba_ve, Ziczac1, Ziczac2,
    ''' thang_cuon) and applies only the first one that is checked. Each branch sets which images,
    ''' labels and inputs are visible and writes default numbers into some boxes. Any value typed in
    ''' Thang_H3, Thang_B2, Cao_bac_B1 or the so_bac_doan boxes is therefore replaced whenever a
    ''' choice changes. The numbers are assigned to Text and become strings such as "200".
    ''' </summary>
    Public Sub hinh_anh_thang()
        If thang_hai_ve.Checked = True Then
            pic2_ve.Visible = True
            pic3_ve.Visible = False
            mb_thang_3ve.Visible = False
            mb_thang_2ve.Visible = True
            lblh3.Visible = False
            Thang_H3.Visible = False
            ' Thang_H3 is hidden in this layout but still set to 0, so the hidden box does not
            ' keep an earlier value such as 600.
            Thang_H3.Text = 0

            Label47.Visible = False
            Thang_B2.Text = 200

            mb_thang_ziczac1.Visible = False
            mb_thang_ziczac2.Visible = False
            mc_ziczac1.Visible = False
            mc_ziczac2.Visible = False

            Label48.Visible = False
            Label51.Visible = False
            Label54.Visible = False
            so_bac_doan_L2.Visible = False
            so_bac_doan_B2.Visible = False
            Cao_bac_B1.Visible = False

        ElseIf thang_ba_ve.Checked = True Then
            pic2_ve.Visible = False
            pic3_ve.Visible = True
            mb_thang_3ve.Visible = True
            mb_thang_2ve.Visible = False
            lblh3.Visible = True
            Thang_H3.Visible = True
            Thang_H3.Text = 600

            Label47.Visible = True
            Thang_B2.Text = 810

            mb_thang_ziczac1.Visible = False
            mb_thang_ziczac2.Visible = False
            mc_ziczac1.Visible = False
            mc_ziczac2.Visible = False

            Label48.Visible = False
            Label51.Visible = False
            Label54.Visible = False
            so_bac_doan_L2.Visible = False
            so_bac_doan_B2.Visible = False
            Cao_bac_B1.Visible = False

            ' Cao_bac_B1 and Label54 are hidden along with the others above and then shown again
            ' here, so in this layout they end up visible, with Cao_bac_B1 set to 150.
            Cao_bac_B1.Visible = True
            Cao_bac_B1.Text = 150
            Label54.Visible = True


        ElseIf Ziczac1.Checked = True Then
            pic2_ve.Visible = False
            pic3_ve.Visible = False
            mb_thang_3ve.Visible = False
            mb_thang_2ve.Visible = False
            lblh3.Visible = False
            Thang_H3.Visible = False
            Thang_H3.Text = 0

            Label47.Visible = False
            Thang_B2.Text = 200

            mb_thang_ziczac1.Visible = True
            mb_thang_ziczac2.Visible = False
            mc_ziczac1.Visible = True
            mc_ziczac2.Visible = False

            Label48.Visible = True
            Label51.Visible = False
            Label54.Visible = False
            so_bac_doan_L2.Visible = True
            ' Only the first so_bac_doan box is used in this layout, and it starts at 10.
            so_bac_doan_L2.Text = 10
            so_bac_doan_B2.Visible = False
            Cao_bac_B1.Visible = False


        ElseIf Ziczac2.Checked = True Then
            ' Ziczac2 uses the same Thang_H3 600 and Thang_B2 810 defaults as thang_ba_ve. It also
            ' shows both so_bac_doan boxes, filled with 10 and 3.
            pic2_ve.Visible = False
            pic3_ve.Visible = False
            mb_thang_3ve.Visible = False
            mb_thang_2ve.Visible = False
            lblh3.Visible = True
            Thang_H3.Visible = True
            Thang_H3.Text = 600

            Label47.Visible = True
            Thang_B2.Text = 810

            mb_thang_ziczac1.Visible = False
            mb_thang_ziczac2.Visible = True
            mc_ziczac1.Visible = False
            mc_ziczac2.Visible = True

            Label48.Visible = True
            Label51.Visible = True
            Label54.Visible = True

            so_bac_doan_L2.Visible = True
            so_bac_doan_L2.Text = 10
            so_bac_doan_B2.Visible = True
            so_bac_doan_B2.Text = 3

            Cao_bac_B1.Visible = True
            Cao_bac_B1.Text = 150

        ElseIf thang_cuon.Checked = True Then
            ' This choice only shows a message box and changes no control, so whatever the
            ' previous branch displayed stays on screen.
            MsgBox("Chức năng đang phát triển")

        End If
    End Sub


    ''' <summary>
    ''' Each picture passes a link string held in Module_vallavan to Process.Start, which hands it
    ''' to the system's default handler.
    ''' </summary>
    Private Sub pic_vallaVan_Click(sender As Object, e As EventArgs) Handles pic_vallaVan.Click
        Dim s As String = Module_vallavan.link_WB
        Process.Start(s)
    End Sub

    Private Sub Pic_facebook_Click(sender As Object, e As EventArgs) Handles Pic_facebook.Click
        Dim s As String = Module_vallavan.link_FB
        Process.Start(s)
    End Sub

    Private Sub pic_zalo_Click(sender As Object, e As EventArgs) Handles pic_zalo.Click
        Dim s As String = Module_vallavan.link_ZL
        Process.Start(s)
    End Sub

    Private Sub pic_youtube_Click(sender As Object, e As EventArgs) Handles pic_youtube.Click
        Dim s As String = Module_vallavan.link_YTB
        Process.Start(s)
    End Sub
    ''' <summary>
    ''' initialSize is one field shared by all four pictures. Each MouseLeave restores the size its
    ''' own MouseEnter saved, as long as the pointer leaves one picture before entering another.
    ''' Example: a 40 by 40 picture grows by 4 each way, to 44 by 44.
    ''' </summary>
    Private Sub pic_vallaVan_MouseEnter(sender As Object, e As EventArgs) Handles pic_vallaVan.MouseEnter
        ' Store the initial size of the button
        initialSize = pic_vallaVan.Size

        ' Enlarge the button by 10% on mouse over
        pic_vallaVan.Size += New Size(pic_vallaVan.Width * 0.1, pic_vallaVan.Height * 0.1)
    End Sub

    Private Sub pic_vallaVan_MouseLeave(sender As Object, e As EventArgs) Handles pic_vallaVan.MouseLeave
        ' Restore the initial size of the button on mouse leave
        pic_vallaVan.Size = initialSize
    End Sub

    ''' <summary>
    ''' Same grow step as pic_vallaVan, overwriting the shared initialSize with this picture's size.
    ''' </summary>
    Private Sub pic_zalo_MouseEnter(sender As Object, e As EventArgs) Handles pic_zalo.MouseEnter
        ' Store the initial size of the button
        initialSize = pic_zalo.Size

        ' Enlarge the button by 10% on mouse over
        pic_zalo.Size += New Size(pic_zalo.Width * 0.1, pic_zalo.Height * 0.1)
    End Sub

    Private Sub pic_zalo_MouseLeave(sender As Object, e As EventArgs) Handles pic_zalo.MouseLeave
        ' Restore the initial size of the button on mouse leave
        pic_zalo.Size = initialSize
    End Sub

    ''' <summary>
    ''' Same grow step, saving this picture's own size first so its MouseLeave can undo the 10
    ''' percent.
    ''' </summary>
    Private Sub pic_youtube_MouseEnter(sender As Object, e As EventArgs) Handles pic_youtube.MouseEnter
        ' Store the initial size of the button
        initialSize = pic_youtube.Size

        ' Enlarge the button by 10% on mouse over
        pic_youtube.Size += New Size(pic_youtube.Width * 0.1, pic_youtube.Height * 0.1)
    End Sub

    Private Sub pic_youtube_MouseLeave(sender As Object, e As EventArgs) Handles pic_youtube.MouseLeave
        ' Restore the initial size of the button on mouse leave
        pic_youtube.Size = initialSize
    End Sub

    Private Sub Pic_facebook_MouseEnter(sender As Object, e As EventArgs) Handles Pic_facebook.MouseEnter
        ' Store the initial size of the button
        initialSize = Pic_facebook.Size

        ' Enlarge the button by 10% on mouse over
        Pic_facebook.Size += New Size(Pic_facebook.Width * 0.1, Pic_facebook.Height * 0.1)
    End Sub

    ''' <summary>
    ''' Restores from the shared initialSize, which holds the size saved by Pic_facebook_MouseEnter
    ''' if no other picture was entered in between.
    ''' </summary>
    Private Sub Pic_facebook_MouseLeave(sender As Object, e As EventArgs) Handles Pic_facebook.MouseLeave
        ' Restore the initial size of the button on mouse leave
        Pic_facebook.Size = initialSize
    End Sub


End Class

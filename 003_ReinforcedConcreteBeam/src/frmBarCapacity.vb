''' <summary>
''' Lets the user edit seven rows of the shared molSYS_VAR.Config_Bar_Capacity_List, each pairing a
''' value typed in TextBoxN with a case picked in ComboBoxN, where N is the row index 1 to 7. The
''' confirm handlers copy every control into its row and look up each case ID by its displayed name
''' through molFunc. They then persist through molFile and close, and on any exception they swap in
''' a snapshot taken first and keep the form open. The default handlers only refill the controls, so
''' nothing is stored until a confirm button runs. Panel1 drags the window within the virtual
''' screen, and four picture boxes open web pages and grow while hovered.
''' </summary>
Public Class frmBarCapacity
    Private Sub butCancel_Click(sender As Object, e As EventArgs) Handles butCancel.Click
        Me.Close()
    End Sub

    Private Sub butOK_Click(sender As Object, e As EventArgs) Handles butOK.Click

        ' The snapshot is taken before the first row is touched, so the Catch has a list to put
        ' back no matter which assignment fails.
        Dim Old_List = molSYS_VAR.Config_Bar_Capacity_List.Clone()
        Try
            ' Rows are addressed from 1 to 7 to match TextBox1..7 and ComboBox1..7, so an element
            ' at index 0, if the list has one, is never written here. Under VB's implicit
            ' conversion, text that cannot become the type of A_B raises here and goes to the
            ' Catch.
            molSYS_VAR.Config_Bar_Capacity_List(1).A_B = TextBox1.Text
            ' The combo shows names, while the row stores the ID that
            ' molFunc.Return_CONFIG_Bar_Capacity_ID_by_Name returns for the selected name.
            ' SelectedItem is Nothing when the user has picked nothing.
            molSYS_VAR.Config_Bar_Capacity_List(1).B_Bar_Capacity_Case = molFunc.Return_CONFIG_Bar_Capacity_ID_by_Name(ComboBox1.SelectedItem)
            molSYS_VAR.Config_Bar_Capacity_List(2).A_B = TextBox2.Text
            molSYS_VAR.Config_Bar_Capacity_List(2).B_Bar_Capacity_Case = molFunc.Return_CONFIG_Bar_Capacity_ID_by_Name(ComboBox2.SelectedItem)
            molSYS_VAR.Config_Bar_Capacity_List(3).A_B = TextBox3.Text
            molSYS_VAR.Config_Bar_Capacity_List(3).B_Bar_Capacity_Case = molFunc.Return_CONFIG_Bar_Capacity_ID_by_Name(ComboBox3.SelectedItem)
            molSYS_VAR.Config_Bar_Capacity_List(4).A_B = TextBox4.Text
            molSYS_VAR.Config_Bar_Capacity_List(4).B_Bar_Capacity_Case = molFunc.Return_CONFIG_Bar_Capacity_ID_by_Name(ComboBox4.SelectedItem)
            molSYS_VAR.Config_Bar_Capacity_List(5).A_B = TextBox5.Text
            molSYS_VAR.Config_Bar_Capacity_List(5).B_Bar_Capacity_Case = molFunc.Return_CONFIG_Bar_Capacity_ID_by_Name(ComboBox5.SelectedItem)
            molSYS_VAR.Config_Bar_Capacity_List(6).A_B = TextBox6.Text
            molSYS_VAR.Config_Bar_Capacity_List(6).B_Bar_Capacity_Case = molFunc.Return_CONFIG_Bar_Capacity_ID_by_Name(ComboBox6.SelectedItem)
            molSYS_VAR.Config_Bar_Capacity_List(7).A_B = TextBox7.Text
            molSYS_VAR.Config_Bar_Capacity_List(7).B_Bar_Capacity_Case = molFunc.Return_CONFIG_Bar_Capacity_ID_by_Name(ComboBox7.SelectedItem)
            ' The save runs only after all seven rows have been assigned. If any line above
            ' throws, the save and the close are skipped, every row gets back its old value and
            ' the form stays open with the error shown.
            molFile.Save_Config_Bar_Capatity()
            ' Closing comes last, so the window disappears only after the save call has returned
            ' without raising.
            Me.Close()
        Catch ex As Exception
            molSYS_VAR.Config_Bar_Capacity_List = Old_List
            ' The exception text appears in a critical message box and the form stays open, so the
            ' user can correct a field and confirm again.
            MsgBox(ex.Message, MsgBoxStyle.Critical, "Thông báo!")
        End Try
    End Sub

    Private Sub butDefault_Click(sender As Object, e As EventArgs) Handles butDefault.Click
        ' The integer literals become text through implicit conversion. These handlers only fill
        ' controls, so the stored list and file change only when a confirm button runs afterwards.
        TextBox1.Text = 150
        TextBox2.Text = 220
        TextBox3.Text = 300
        TextBox4.Text = 400
        TextBox5.Text = 500
        TextBox6.Text = 750
        TextBox7.Text = 800
        ' Each combo is set by matching its item text, so these strings must equal the loaded
        ' combo entries exactly as written. What happens on a text with no match is decided inside
        ' molFunc.Form_Select_Combo_by_Item.
        molFunc.Form_Select_Combo_by_Item(ComboBox1, "3 thanh")
        molFunc.Form_Select_Combo_by_Item(ComboBox2, "4 thanh loại 1")
        molFunc.Form_Select_Combo_by_Item(ComboBox3, "4 thanh loại 2")
        molFunc.Form_Select_Combo_by_Item(ComboBox4, "5 thanh loai 1")
        molFunc.Form_Select_Combo_by_Item(ComboBox5, "6 thanh")
        molFunc.Form_Select_Combo_by_Item(ComboBox6, "7 thanh")
        molFunc.Form_Select_Combo_by_Item(ComboBox7, "9 thanh")
    End Sub

    Private Sub Button4_Click(sender As Object, e As EventArgs) Handles Button4.Click
        ' Runs the same copy, save and close sequence as butOK_Click, with the same snapshot and
        ' restore on failure.
        Dim Old_List = molSYS_VAR.Config_Bar_Capacity_List.Clone()
        Try
            molSYS_VAR.Config_Bar_Capacity_List(1).A_B = TextBox1.Text
            molSYS_VAR.Config_Bar_Capacity_List(1).B_Bar_Capacity_Case = molFunc.Return_CONFIG_Bar_Capacity_ID_by_Name(ComboBox1.SelectedItem)
            molSYS_VAR.Config_Bar_Capacity_List(2).A_B = TextBox2.Text
            molSYS_VAR.Config_Bar_Capacity_List(2).B_Bar_Capacity_Case = molFunc.Return_CONFIG_Bar_Capacity_ID_by_Name(ComboBox2.SelectedItem)
            molSYS_VAR.Config_Bar_Capacity_List(3).A_B = TextBox3.Text
            molSYS_VAR.Config_Bar_Capacity_List(3).B_Bar_Capacity_Case = molFunc.Return_CONFIG_Bar_Capacity_ID_by_Name(ComboBox3.SelectedItem)
            molSYS_VAR.Config_Bar_Capacity_List(4).A_B = TextBox4.Text
            molSYS_VAR.Config_Bar_Capacity_List(4).B_Bar_Capacity_Case = molFunc.Return_CONFIG_Bar_Capacity_ID_by_Name(ComboBox4.SelectedItem)
            molSYS_VAR.Config_Bar_Capacity_List(5).A_B = TextBox5.Text
            molSYS_VAR.Config_Bar_Capacity_List(5).B_Bar_Capacity_Case = molFunc.Return_CONFIG_Bar_Capacity_ID_by_Name(ComboBox5.SelectedItem)
            molSYS_VAR.Config_Bar_Capacity_List(6).A_B = TextBox6.Text
            molSYS_VAR.Config_Bar_Capacity_List(6).B_Bar_Capacity_Case = molFunc.Return_CONFIG_Bar_Capacity_ID_by_Name(ComboBox6.SelectedItem)
            molSYS_VAR.Config_Bar_Capacity_List(7).A_B = TextBox7.Text
            molSYS_VAR.Config_Bar_Capacity_List(7).B_Bar_Capacity_Case = molFunc.Return_CONFIG_Bar_Capacity_ID_by_Name(ComboBox7.SelectedItem)
            molFile.Save_Config_Bar_Capatity()
            Me.Close()
        Catch ex As Exception
            molSYS_VAR.Config_Bar_Capacity_List = Old_List
            MsgBox(ex.Message, MsgBoxStyle.Critical, "Thông báo!")
        End Try
    End Sub

    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        Me.Close()
    End Sub

    Private Sub Button2_Click(sender As Object, e As EventArgs) Handles Button2.Click
        ' Fills the same controls as butDefault_Click with preset values, differing only in the
        ' value put in TextBox6.
        TextBox1.Text = 150
        TextBox2.Text = 220
        TextBox3.Text = 300
        TextBox4.Text = 400
        TextBox5.Text = 500
        TextBox6.Text = 600
        TextBox7.Text = 800
        molFunc.Form_Select_Combo_by_Item(ComboBox1, "3 thanh")
        molFunc.Form_Select_Combo_by_Item(ComboBox2, "4 thanh loại 1")
        molFunc.Form_Select_Combo_by_Item(ComboBox3, "4 thanh loại 2")
        molFunc.Form_Select_Combo_by_Item(ComboBox4, "5 thanh loai 1")
        molFunc.Form_Select_Combo_by_Item(ComboBox5, "6 thanh")
        molFunc.Form_Select_Combo_by_Item(ComboBox6, "7 thanh")
        molFunc.Form_Select_Combo_by_Item(ComboBox7, "9 thanh")
    End Sub

    ' Di chuyen form khi khong co thanh tren
    Private drag As Boolean = False
    ''' <summary>
    ''' Screen position of the cursor when the press started, the reference from which every move is
    ''' measured.
    ''' </summary>
    Private dragCursor As Point
    ''' <summary>
    ''' Window location at the moment of the press. Each move adds the cursor's total travel to this
    ''' fixed point rather than to the current location.
    ''' </summary>
    Private dragForm As Point
    Private Sub Panel1_MouseUp(sender As Object, e As MouseEventArgs) Handles Panel1.MouseUp
        ' Releasing the button ends the drag, so later moves over Panel1 leave the window in
        ' place.
        drag = False
    End Sub
    Private Sub Panel1_MouseMove(sender As Object, e As MouseEventArgs) Handles Panel1.MouseMove
        ' The clamp below treats the virtual screen, which spans all monitors, as running from 0
        ' to its width and height.
        Dim screenWidth As Integer = SystemInformation.VirtualScreen.Width
        Dim screenHeight As Integer = SystemInformation.VirtualScreen.Height
        If drag Then
            ' The offset is the cursor's travel since the press. Example: a window at (100, 50), a
            ' press at (300, 200) and the cursor now at (350, 180) give dif (50, -20) and
            ' newLocation (150, 30).
            Dim dif As Point = Point.Subtract(Cursor.Position, New Size(dragCursor))
            Dim newLocation As Point = Point.Add(dragForm, New Size(dif))

            ' Check if the new location is within the screen bounds
            If newLocation.X < 0 Then
                newLocation.X = 0
            End If

            If newLocation.Y < 0 Then
                newLocation.Y = 0
            End If

            ' This keeps the right edge on screen. Example: a screen width of 1920, a form width
            ' of 400 and newLocation.X of 1600 add up to 2000, so X becomes 1520. The right and
            ' bottom checks run after the left and top ones, so a window larger than the screen
            ' ends with a negative coordinate.
            If newLocation.X + Me.Width > screenWidth Then
                newLocation.X = screenWidth - Me.Width
            End If

            If newLocation.Y + Me.Height > screenHeight Then
                newLocation.Y = screenHeight - Me.Height
            End If

            Me.Location = newLocation
        End If
    End Sub
    ''' <summary>
    ''' Both reference points are recorded together, so the first MouseMove computes a zero offset
    ''' and the window does not jump.
    ''' </summary>
    Private Sub Panel1_MouseDown(sender As Object, e As MouseEventArgs) Handles Panel1.MouseDown
        drag = True
        dragCursor = Cursor.Position
        dragForm = Me.Location
    End Sub
    Private Sub btnThuNho_Click(sender As Object, e As EventArgs) Handles btnThuNho.Click
        Me.WindowState = FormWindowState.Minimized
    End Sub
    Private Sub btnDong_Click(sender As Object, e As EventArgs) Handles btnDong.Click
        Me.Close()
    End Sub
    'Khai norlazo lien ket
    Private Sub pic_vallaVan_Click(sender As Object, e As EventArgs) Handles pic_vallaVan.Click
        ' Process.Start receives the web address, and the system decides which program opens it.
        Process.Start("http://beamtools.example/")
    End Sub
    Private Sub Pic_facebook_Click(sender As Object, e As EventArgs) Handles Pic_facebook.Click
        Process.Start("https://www.facebook.com/beamtoolspage")
    End Sub
    Private Sub pic_zalo_Click(sender As Object, e As EventArgs) Handles pic_zalo.Click
        Process.Start("https://zalo.me/0900000000")
    End Sub
    Private Sub pic_youtube_Click(sender As Object, e As EventArgs) Handles pic_youtube.Click
        Process.Start("https://www.youtube.com/@BeamToolsChannel/featured")
    End Sub
    ' hieu ung picture box zoom
    Private initialSize As Size
    ''' <summary>
    ''' initialSize is shared by all four picture boxes and each MouseEnter overwrites it. The
    ''' restore therefore relies on the pointer leaving one box before it enters the next.
    ''' </summary>
    Private Sub pic_vallaVan_MouseEnter(sender As Object, e As EventArgs) Handles pic_vallaVan.MouseEnter
        ' Store the initial size of the PictureBox
        initialSize = pic_vallaVan.Size
        ' Increase the size of the PictureBox
        pic_vallaVan.Size += New Size((pic_vallaVan.Width * 0.1), (pic_vallaVan.Height * 0.1))
    End Sub
    ''' <summary>
    ''' The stored size is restored instead of subtracting 10 percent, because shrinking an already
    ''' rounded size would not land exactly on the original.
    ''' </summary>
    Private Sub pic_vallaVan_MouseLeave(sender As Object, e As EventArgs) Handles pic_vallaVan.MouseLeave
        ' Return the PictureBox to its initial size
        pic_vallaVan.Size = initialSize
    End Sub

    ''' <summary>
    ''' Width * 0.1 is a Double that VB rounds to Integer for New Size. A 48 by 48 box grows by 4.8,
    ''' rounded to 5, to 53 by 53.
    ''' </summary>
    Private Sub pic_zalo_MouseEnter(sender As Object, e As EventArgs) Handles pic_zalo.MouseEnter
        ' Store the initial size of the PictureBox
        initialSize = pic_zalo.Size
        ' Increase the size of the PictureBox
        pic_zalo.Size += New Size((pic_zalo.Width * 0.1), (pic_zalo.Height * 0.1))
    End Sub
    Private Sub pic_zalo_MouseLeave(sender As Object, e As EventArgs) Handles pic_zalo.MouseLeave
        ' Return the PictureBox to its initial size
        pic_zalo.Size = initialSize
    End Sub

    Private Sub pic_youtube_MouseEnter(sender As Object, e As EventArgs) Handles pic_youtube.MouseEnter
        ' Store the initial size of the PictureBox
        initialSize = pic_youtube.Size
        ' Increase the size of the PictureBox
        pic_youtube.Size += New Size((pic_youtube.Width * 0.1), (pic_youtube.Height * 0.1))
    End Sub
    Private Sub pic_youtube_MouseLeave(sender As Object, e As EventArgs) Handles pic_youtube.MouseLeave
        ' Return the PictureBox to its initial size
        pic_youtube.Size = initialSize
    End Sub

    Private Sub Pic_facebook_MouseEnter(sender As Object, e As EventArgs) Handles Pic_facebook.MouseEnter
        ' Store the initial size of the PictureBox
        initialSize = Pic_facebook.Size
        ' Increase the size of the PictureBox
        Pic_facebook.Size += New Size((Pic_facebook.Width * 0.1), (Pic_facebook.Height * 0.1))
    End Sub
    ''' <summary>
    ''' Only this handler shrinks the box back, so the box keeps its enlarged size until a Leave
    ''' arrives.
    ''' </summary>
    Private Sub Pic_facebook_MouseLeave(sender As Object, e As EventArgs) Handles Pic_facebook.MouseLeave
        ' Return the PictureBox to its initial size
        Pic_facebook.Size = initialSize
    End Sub
End Class

' Handles the strip-footing form: it saves and loads the ListView rows as dash-separated text,
' converts text between two character-code tables, draws a live rebar section preview in
' PictureBox1, and keeps the offset and dimension textboxes in step with each other. The preview
' always follows one path. Input changes, focus changes and resizing call Main1. Main1 first calls
' newbitmap1, which makes a fresh bitmap and points the shared Graphics field g at it. Velop then
' draws each bar row into g, so it must run only after newbitmap1. The bar radius r and the
' largest row count maxsl are form fields shared by these methods and updated by the input
' handlers.
Imports System.IO
Imports Microsoft.VisualBasic
Imports System.Drawing.Imaging
Imports System.Drawing.Drawing2D
Imports System.Drawing
Imports System.Windows.Forms
Imports System.Math
Partial Public Class frm_MongBang
    Inherits System.Windows.Forms.Form

#If False Then ' declared again by 014's frm_MongBang pieces, which the build takes
    Friend WithEvents txtTenCauKien As System.Windows.Forms.TextBox
    Friend WithEvents txtB As System.Windows.Forms.TextBox
    Friend WithEvents txtB1 As System.Windows.Forms.TextBox
    Friend WithEvents txtBD As System.Windows.Forms.TextBox
    Friend WithEvents txtSL_3_2 As System.Windows.Forms.TextBox
    Friend WithEvents txtSL_3_1 As System.Windows.Forms.TextBox
    Friend WithEvents txtSL_6 As System.Windows.Forms.TextBox
    Friend WithEvents txtSL_4_2 As System.Windows.Forms.TextBox
    Friend WithEvents txtSL_4_1 As System.Windows.Forms.TextBox
    Friend WithEvents txtdktruc As System.Windows.Forms.TextBox
    Friend WithEvents CheckBox1 As System.Windows.Forms.CheckBox
    Friend WithEvents PictureBox1 As System.Windows.Forms.PictureBox
    Friend WithEvents Lech_2_ben As System.Windows.Forms.RadioButton
    Friend WithEvents Lech_Phai As System.Windows.Forms.RadioButton
    Friend WithEvents Lech_trai As System.Windows.Forms.RadioButton
    Friend WithEvents Thong_thuong As System.Windows.Forms.RadioButton
    Friend WithEvents mc_lech_phai As System.Windows.Forms.RadioButton
    Friend WithEvents mc_lech_trai As System.Windows.Forms.RadioButton
    Friend WithEvents mc_thuong As System.Windows.Forms.RadioButton
    Friend WithEvents txt_L_phu As System.Windows.Forms.TextBox
    Friend WithEvents txt_phu_mc_mb As System.Windows.Forms.TextBox
    Friend WithEvents L2cc As System.Windows.Forms.TextBox
    Friend WithEvents DK_fa3 As System.Windows.Forms.ComboBox
    Friend WithEvents DK_fa2 As System.Windows.Forms.ComboBox
    Friend WithEvents DK_fa1 As System.Windows.Forms.ComboBox
#End If

#Region "Khai norlazo bien"
    ' Tao buiderBitmap
    ' Thiet lap bo cuc
#If False Then ' declared again by 014's frm_MongBang pieces, which the build takes
    Dim y As Integer                ' ban kinh cho hinh chu nhat bang dan tron canh 
    Dim r As Integer                         ' ban kinh vong tron cot thep
    Dim maxsl As Integer                    'so luong cot thep lon nhat
    Dim drag As Boolean
    Dim dragCursor As System.Drawing.Point
    Dim dragForm As System.Drawing.Point
#End If
#End Region

#Region "Export, import"
    ''' <summary>
    ''' The default file name is the member name in lower case, and the filter limits the dialog to
    ''' the .tha extension.
    ''' </summary>
    Private Sub btn_Export_Click(sender As Object, e As EventArgs) Handles btn_Export.Click
        Dim savefile As New SaveFileDialog
        savefile.Title = "Export file"
        savefile.FileName = txtTenCauKien.Text.ToLower
        savefile.Filter = "File móng băng |*.tha"
        If savefile.ShowDialog = DialogResult.OK Then
            Dim writer As New StreamWriter(savefile.FileName, False)
            ' Each row is written as the texts of its first five columns, each followed by "-", so
            ' a line always ends in "-". For example, the columns A, 1, 2, 3, 4 become
            ' "A-1-2-3-4-".
            For Each i As ListViewItem In Liv_MB.Items
                writer.Write(i.SubItems(0).Text & "-")
                writer.Write(i.SubItems(1).Text & "-")
                writer.Write(i.SubItems(2).Text & "-")
                writer.Write(i.SubItems(3).Text & "-")
                writer.Write(i.SubItems(4).Text & "-")
                writer.WriteLine()
            Next
            MsgBox("Export success", MsgBoxStyle.Information, "Thông báo")
            writer.Close()
        Else
            MsgBox("Export not success", MsgBoxStyle.Exclamation, "Thông báo")
        End If
    End Sub

    ''' <summary>
    ''' Imported rows are added after any rows already in Liv_MB; nothing is cleared first.
    ''' </summary>
    Private Sub btn_Import_Click(sender As Object, e As EventArgs) Handles btn_Import.Click
        Dim OPF As New OpenFileDialog
        OPF.Title = "Import file"
        OPF.FileName = ""
        OPF.Filter = "File móng băng |*.tha"
        If OPF.ShowDialog = DialogResult.OK Then
            Dim s As String()
            s = File.ReadAllLines(OPF.FileName)
            For Each D As String In s
                Dim P As String()
                ' The trailing "-" written by export gives each split line an empty last element,
                ' so "A-1-2-3-4-" becomes six subitems. Any "-" inside a column's text also splits
                ' that column into two.
                P = D.Split("-"c)
                Dim LIt As New ListViewItem(P)
                Liv_MB.Items.Add(LIt)
            Next
            ' The form-level counter i is set to the new row count, so later additions continue
            ' from the end of the imported list.
            i = Liv_MB.Items.Count
            MsgBox("Import success", MsgBoxStyle.Information, "Thông báo")
        Else
            MsgBox("Import not success", MsgBoxStyle.Exclamation, "Thông báo")

        End If
        ' Main() runs whether or not the dialog was confirmed.
        Main()
    End Sub
#End Region

    ''' <summary>
    ''' Every character with a code above 122 is first swapped for a "[code]" placeholder, and its
    ''' position in one lookup table is recorded. Each placeholder is then replaced by the entry at
    ''' that same position in the other table, or by an "&amp;#n;" reference when isISO is set. The
    ''' default mode looks up in tempAsc2 and writes tempAsc. isReversed does the opposite. A character
    ''' that the lookup table lacks stays as it was.
    ''' </summary>
    Public Function ToUnicode(ByVal txtString As String, Optional ByVal isReversed As Boolean = False, Optional ByVal isISO As Boolean = False) As String
        Dim strExchange As String
        ToUnicode = txtString
        strExchange = txtString
        Dim intLen As Long
        Dim i As Long
        Dim j As Long
        Dim strChar As String
        ' There are 134 slots, one per distinct character above code 122. Replacing every
        ' occurrence in strExchange at once means a repeated character takes only one slot.
        Dim arrTemp(1, 133) As String
        Dim tempAsc() As Integer = {225, 224, 7843, 227, 7841, 259, 7855, 7857, _
            7859, 7861, 7863, 226, 7845, 7847, 7849, 7851, _
            7853, 233, 232, 7867, 7869, 7865, 234, 7871, _
            7873, 7875, 7877, 7879, 237, 236, 7881, 297, _
            7883, 243, 242, 7887, 245, 7885, 244, 7889, 7891, _
            7893, 7895, 7897, 417, 7899, 7901, 7903, 7905, _
            7907, 250, 249, 7911, 361, 7909, 432, 7913, _
            7915, 7917, 7919, 7921, 253, 7923, 7927, 7929, _
            7925, 273, _
            193, 192, 195, 258, 194, 212, 416, 431, 272}

        Dim tempAsc2() As Integer = {184, 181, 182, 183, 185, 168, 190, 187, _
            188, 189, 198, 169, 202, 199, 200, 201, _
            203, 208, 204, 206, 207, 209, 170, 213, _
            210, 211, 212, 214, 221, 215, 216, 220, _
            222, 227, 223, 225, 226, 228, 171, 232, _
            229, 230, 231, 233, 172, 237, 234, 235, _
            236, 238, 243, 239, 241, 242, 244, 173, _
            248, 245, 246, 247, 249, 253, 250, 251, _
            252, 254, 174, 193, 192, 195, 161, 162, _
            164, 165, 166, 167}
        ' strExchange is a working copy that is scanned position by position, while txtString
        ' collects the placeholders. Overwriting handled characters with a space keeps the length
        ' the same, so j stays aligned with the text.
        intLen = Len(strExchange)
        j = 1
        Do While j <= intLen
            strChar = Mid(strExchange, j, 1)
            ' Codes 122 and below are left as they are. Only higher codes get a "[code]"
            ' placeholder and a table lookup.
            If AscW(strChar) > 122 Then
                txtString = Replace(txtString, strChar, "[" & AscW(strChar) & "]")
                strExchange = Replace(strExchange, strChar, " ")
                arrTemp(1, i) = "[" & AscW(strChar) & "]"
                ' The ISO and reversed modes both look the code up in tempAsc. Only the default
                ' mode searches tempAsc2.
                If isISO Then
                    arrTemp(0, i) = GetElementNo(AscW(strChar), tempAsc)
                Else
                    If isReversed Then
                        arrTemp(0, i) = GetElementNo(AscW(strChar), tempAsc)
                    Else
                        arrTemp(0, i) = GetElementNo(AscW(strChar), tempAsc2)
                    End If
                End If
                i = i + 1
            End If
            j = j + 1
        Loop
        ' i counts the placeholders recorded. At zero the text had no code above 122 and is
        ' returned unchanged.
        If i = 0 Then
            ToUnicode = txtString
            Exit Function
        Else
            ' The array is shrunk to the slots actually used, so the second loop stops at the last
            ' recorded placeholder.
            ReDim Preserve arrTemp(1, i - 1)
            Dim bm As Long
            bm = UBound(arrTemp, 2)
            j = 0
            Do While j <= bm
                If arrTemp(0, j) Is Nothing Then
                    ' Not in the table: the placeholder goes back to the character it stood for.
                    txtString = Replace(txtString, arrTemp(1, j), ChrW(Val(Mid(arrTemp(1, j), 2))))
                ElseIf isReversed Then
                    ' The reversed case is tested before isISO here, so with both flags set the
                    ' output comes from tempAsc2. For example, in reversed mode "[225]" (tempAsc
                    ' index 0) becomes the character with code tempAsc2(0), which is 184.
                    txtString = Replace(txtString, arrTemp(1, j), ChrW(tempAsc2(Val(arrTemp(0, j)))))
                Else
                    If isISO Then
                        ' The index found in tempAsc is written back as the same tempAsc code in
                        ' "&#n;" form, so a character is only re-expressed as a numeric reference.
                        txtString = Replace(txtString, arrTemp(1, j), ("&#" & tempAsc(Val(arrTemp(0, j))) & ";"))
                    Else
                        txtString = Replace(txtString, arrTemp(1, j), ChrW(tempAsc(Val(arrTemp(0, j)))))
                    End If
                End If
                j = j + 1
            Loop
            Return txtString
        End If
    End Function

    ''' <summary>
    ''' This is a linear search that returns the first matching index as a string, which the caller
    ''' turns back into a number with Val. It returns Nothing when no element matches, and ToUnicode
    ''' uses that to keep the original character.
    ''' </summary>
    Private Function GetElementNo(ByVal iTxt As Long, ByVal iObj As Object) As String
        Dim iCnt As Long
        Dim iEnd As Long
        iEnd = UBound(iObj)
        iCnt = 0
        Do While iCnt <= iEnd
            If iTxt = iObj(iCnt) Then
                Return iCnt
            End If
            iCnt = iCnt + 1
        Loop
        Return Nothing
    End Function

    ''' <summary>
    ''' Starts every redraw. It makes a new bitmap the size of the picture box and stores its
    ''' Graphics in g for Velop and Main1 to use. Any exception, such as a zero-sized box, is
    ''' swallowed, and then no new image is set.
    ''' </summary>
    Public Sub newbitmap1(ByVal pic As PictureBox)
        algleft = 5
        Try
            Dim b As New Bitmap(pic.Width, pic.Height)
            g = Graphics.FromImage(b)
            g.SmoothingMode = SmoothingMode.AntiAlias


            've tuong
            Drawdashdotline(New Point(pic.Width / 2, 5), New Point(pic.Width / 2, pic.Height - 5), 15.4)
            've hinh chu nhat
            Dim p(7) As Point

            ' These eight points are where the straight edges of a rounded rectangle meet its
            ' corner arcs, with a 5-pixel margin. The form fields x and y are the horizontal and
            ' vertical corner radii.
            p(0) = New Point(x + 5, 5)
            p(1) = New Point(pic.Width - x - 5, 5)
            p(2) = New Point(pic.Width - 5, y + 5)
            p(3) = New Point(pic.Width - 5, pic.Height - y - 5)
            p(4) = New Point(pic.Width - x - 5, pic.Height - 5)
            p(5) = New Point(x + 5, pic.Height - 5)
            p(6) = New Point(5, pic.Height - y - 5)
            p(7) = New Point(5, y + 5)


            g.DrawLine(Pens.OrangeRed, p(0), p(1))
            g.DrawLine(Pens.OrangeRed, p(2), p(3))
            g.DrawLine(Pens.OrangeRed, p(4), p(5))
            g.DrawLine(Pens.OrangeRed, p(6), p(7))

            'Ve cung tron xoay hinh
            g.DrawArc(Pens.OrangeRed, New Rectangle(5, 5, 2 * x, 2 * y), 180, 90)
            g.DrawArc(Pens.OrangeRed, New Rectangle(5, 5, 2 * x, 2 * y), 180, 90)
            g.DrawArc(Pens.OrangeRed, New Rectangle(pic.Width - 5 - 2 * x, 5, 2 * x, 2 * y), -90, 90)
            g.DrawArc(Pens.OrangeRed, New Rectangle(pic.Width - 5 - 2 * x, 5, 2 * x, 2 * y), -90, 90)
            g.DrawArc(Pens.OrangeRed, New Rectangle(pic.Width - 5 - 2 * x, pic.Height - 5 - 2 * y, 2 * x, 2 * y), 0, 90)
            g.DrawArc(Pens.OrangeRed, New Rectangle(pic.Width - 5 - 2 * x, pic.Height - 5 - 2 * y, 2 * x, 2 * y), 0, 90)
            g.DrawArc(Pens.OrangeRed, New Rectangle(5, pic.Height - 5 - 2 * y, 2 * x, 2 * y), 90, 90)
            g.DrawArc(Pens.OrangeRed, New Rectangle(5, pic.Height - 5 - 2 * y, 2 * x, 2 * y), 90, 90)
            ' The bitmap is given to the picture box here. Main1 then keeps drawing bars into the
            ' same bitmap through g.
            pic.Image = b
        Catch
        End Try
    End Sub

    ''' <summary>
    ''' Draws a vertical dash-dot line with white dashes of length d, each moved 10 pixels further
    ''' down per step, and a short 2-pixel dot 4 to 6 pixels after each dash. With p1.Y = 5 and d =
    ''' 15.4, the first dash runs from 5 to 20, the dot from 24 to 26, and the next dash from 30 to
    ''' 46.
    ''' </summary>
    Public Sub Drawdashdotline(ByVal p1 As Point, ByVal p2 As Point, ByVal d As Double)
        Dim i As Integer
        For f As Double = p1.Y To p2.Y Step d
            g.DrawLine(Pens.White, p1.X, CInt(f + 10 * i), p2.X, CInt(f + d + 10 * i))
            ' The dot is left out once f is within seven dash lengths of the end point.
            If (f < (p2.Y - d * 7)) Then
                g.DrawLine(Pens.White, p1.X, CInt(f + d + 10 * i) + 4, p2.X, CInt(f + d + 10 * i) + 6)
            End If
            i = i + 1
        Next
    End Sub

    ' Ve hinh tron

    'iSL: so cot thep trong hang
    'y: tung do tam
    'Focus ma textbox rong xac dinh ban kinh r
    Public Sub Velop(ByVal n As Integer, ByVal y As Integer, ByVal focus As Boolean)
        ' n is the number of bars in a row and y is the top edge of the circles. focus switches
        ' the colours from cadet blue with lime outlines to blue with red outlines, to show the
        ' row being edited. A count of zero or less draws nothing.
        If n > 0 Then
            ' Die x: khoang cach giua cac tam duong tron theo phuong Ox
            Dim d As Double
            Dim r1 As Integer
            Dim i As Integer
            r1 = (PictureBox1.Width - 10) / r

            If n > 1 Then
                ' The gap d spreads the bars so the first starts at x = 10 and the last ends at
                ' Width - 10. For a width of 200, r = 10 and n = 3: d = (200 - 20 - 60) / 2 = 60,
                ' so the circles start at 10, 90 and 170 and the last ends at 190.
                d = (PictureBox1.Width - 20 - 2 * r * n) / (n - 1)
                For i = 0 To n - 1
                    If focus = False Then
                        g.FillEllipse(Brushes.CadetBlue, New Rectangle(10 + i * (d + 2 * r), y, 2 * r, 2 * r))
                        g.DrawEllipse(Pens.Lime, New Rectangle(10 + i * (d + 2 * r), y, 2 * r, 2 * r))
                    Else
                        g.FillEllipse(Brushes.Blue, New Rectangle(10 + i * (d + 2 * r), y, 2 * r, 2 * r))
                        g.DrawEllipse(Pens.Red, New Rectangle(10 + i * (d + 2 * r), y, 2 * r, 2 * r))
                    End If
                Next
            Else
                ' A single bar is centred horizontally, since the spacing formula would divide by
                ' zero.
                If focus = False Then
                    g.FillEllipse(Brushes.CadetBlue, New Rectangle(PictureBox1.Width / 2 - r, y, 2 * r, 2 * r))
                    g.DrawEllipse(Pens.Lime, New Rectangle(PictureBox1.Width / 2 - r, y, 2 * r, 2 * r))
                Else
                    g.FillEllipse(Brushes.Blue, New Rectangle(PictureBox1.Width / 2 - r, y, 2 * r, 2 * r))
                    g.DrawEllipse(Pens.Red, New Rectangle(PictureBox1.Width / 2 - r, y, 2 * r, 2 * r))

                End If

            End If


        End If
    End Sub
    ''' <summary>
    ''' Redraws the whole preview. It gets a fresh background, optionally recomputes r to fit, then
    ''' draws five rows: two from the top, one in the middle and two from the bottom. Each row comes
    ''' from its own textbox.
    ''' </summary>
    Public Sub Main1()
        newbitmap1(PictureBox1)

        ' r is recomputed only in automatic mode (CheckBox1 checked) and when some row has bars.
        ' Otherwise it keeps the value set from txtdktruc.
        If maxsl > 0 Then
            If CheckBox1.Checked Then
                'ban kinh r lon nhat
                If (Min(PictureBox1.Height, PictureBox1.Width) - 20) / (2 * maxsl) > 10 Then
                    r = 10
                Else
                    r = (Min(PictureBox1.Height, PictureBox1.Width) - 20) / (2 * maxsl) - 1
                    If r < 1 Then
                        r = 1
                    End If
                End If
            End If
        End If

        ' Each row is drawn in its own Try, so a blank or non-numeric count skips only that row
        ' instead of stopping the redraw.
        Try

            Velop(txtSL_3_1.Text, 10, txtSL_3_1.Focused) 've cot 1

        Catch
        End Try
        Try

            ' The second row sits one bar diameter plus a 6-pixel gap below the first row, which
            ' starts at y = 10.
            Velop(txtSL_3_2.Text, 10 + 2 * r + 6, txtSL_3_2.Focused)  '105 've cot tren

        Catch
        End Try

        Try

            ' The middle row is centred vertically. With more than one bar, a horizontal line is
            ' also drawn along the top of the bars, with short slanted ticks below each end. A
            ' count of zero or less draws nothing in this row.
            Select Case CInt(txtSL_6.Text)
                Case 1
                    Velop(txtSL_6.Text, PictureBox1.Height / 2 - r, txtSL_6.Focused)
                Case Is > 1
                    g.DrawLine(Pens.OrangeRed, 10 + r, CInt(PictureBox1.Height / 2 - r), PictureBox1.Width - 10 - r, CInt(PictureBox1.Height / 2 - r))
                    g.DrawLine(Pens.OrangeRed, 10 + r - 1, CInt(PictureBox1.Height / 2 + r), 10 + r + 5, CInt(PictureBox1.Height / 2 + r) + 5)
                    g.DrawLine(Pens.OrangeRed, PictureBox1.Width - 10 - r + 1, CInt(PictureBox1.Height / 2 + r), PictureBox1.Width - 10 - r - 5, CInt(PictureBox1.Height / 2 + r) + 5)
                    Velop(txtSL_6.Text, PictureBox1.Height / 2 - r, txtSL_6.Focused)
            End Select
        Catch
        End Try


        Try
            ' The two bottom rows mirror the top two: the outer row ends 10 pixels above the
            ' bottom edge, and the inner row sits one diameter plus 6 pixels above it.
            Velop(txtSL_4_2.Text, PictureBox1.Height - 10 - 2 * r - 6 - 2 * r, txtSL_4_2.Focused)
        Catch
        End Try

        Try
            Velop(txtSL_4_1.Text, PictureBox1.Height - 10 - 2 * r, txtSL_4_1.Focused) 've cot canh
        Catch
        End Try
    End Sub
    ''' <summary>
    ''' Returns the largest of five counts, never less than 0, so all-zero or negative input gives
    ''' 0. That value then disables the automatic radius step in Main1.
    ''' </summary>
    Public Function Max5so(ByVal a As Integer, ByVal b As Integer, ByVal c As Integer, ByVal d As Integer, ByVal e As Integer)
        Dim max As Integer
        max = 0
        If a > max Then
            max = a
        End If
        If b > max Then
            max = b
        End If
        If c > max Then
            max = c
        End If
        If d > max Then
            max = d
        End If
        If e > max Then
            max = e
        End If
        Return max
    End Function
    ''' <summary>
    ''' Redrawing on focus moves the highlight to the row whose textbox was just entered, because
    ''' Velop reads each box's Focused state.
    ''' </summary>
    Private Sub txtdktruc_GotFocus(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtdktruc.GotFocus, txtSL_3_1.GotFocus, txtSL_3_2.GotFocus, txtSL_4_1.GotFocus, txtSL_4_2.GotFocus, txtSL_6.GotFocus
        Main1()
    End Sub
    Private Sub txtsllop1_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtSL_3_1.TextChanged, txtSL_3_2.TextChanged, txtSL_4_1.TextChanged, txtSL_4_2.TextChanged, txtSL_6.TextChanged
        Try
            ' When any count is not numeric, the conversion throws and maxsl keeps its previous
            ' value. The redraw still goes ahead.
            maxsl = Max5so(txtSL_3_1.Text, txtSL_3_2.Text, txtSL_6.Text, txtSL_4_2.Text, txtSL_4_1.Text)
        Catch
        End Try
        Main1()
    End Sub

#Region "Form1"
    Private Sub Form1_Resize(sender As Object, e As EventArgs) Handles Me.Resize
        Main1()
    End Sub
#End Region

    ''' <summary>
    ''' Checked means automatic radius, so the diameter box is locked. Unchecked takes r as half the
    ''' typed diameter before the redraw.
    ''' </summary>
    Private Sub CheckBox1_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckBox1.CheckedChanged
        If CheckBox1.Checked = True Then
            txtdktruc.Enabled = False

        Else
            txtdktruc.Enabled = True
            r = CDbl(txtdktruc.Text) / 2
        End If
        Main1()
    End Sub
    Private Sub txtdktruc_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtdktruc.TextChanged
        Try
            ' The typed value is a diameter, so r is half of it, rounded to the integer field. Bad
            ' input leaves r unchanged and skips the redraw.
            r = CDbl(txtdktruc.Text) / 2
            Main1()
        Catch
        End Try
    End Sub

#Region "Form1_Keydown"
    Private Sub frm_MongBang_KeyDown(sender As Object, e As KeyEventArgs) Handles Me.KeyDown
        ' Ctrl+S and Ctrl+O reuse the export and import handlers.
        If e.Control = True And e.KeyCode = Keys.S Then
            btn_Export_Click(sender, e)
        End If
        If e.Control = True And e.KeyCode = Keys.O Then
            btn_Import_Click(sender, e)
        End If
    End Sub
#End Region

    Private Sub Panel1_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
        drag = False
    End Sub

    ''' <summary>
    ''' Moves the form by the distance the cursor has moved since the mouse button went down. It
    ''' clamps the new position so the form stays inside the virtual screen's width and height.
    ''' </summary>
    Private Sub Panel1_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)

        Dim screenWidth As Integer = SystemInformation.VirtualScreen.Width
        Dim screenHeight As Integer = SystemInformation.VirtualScreen.Height

        If drag Then
            Dim newPosition As Point = Point.Subtract(Cursor.Position, New Size(dragCursor))
            Dim newPos As Point = Point.Add(dragForm, New Size(newPosition))
            If newPos.X < 0 Then newPos.X = 0
            If newPos.Y < 0 Then newPos.Y = 0
            If newPos.X + Me.Width > screenWidth Then newPos.X = screenWidth - Me.Width
            If newPos.Y + Me.Height > screenHeight Then newPos.Y = screenHeight - Me.Height
            Me.Location = newPos

        End If

    End Sub

    ''' <summary>
    ''' Records the cursor and form positions that MouseMove measures from.
    ''' </summary>
    Private Sub Panel1_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
        drag = True
        dragCursor = Cursor.Position
        dragForm = Me.Location
    End Sub

    Private Sub btnThuNho_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Me.WindowState = FormWindowState.Minimized
    End Sub

    ''' <summary>
    ''' This button, Button1 and VAO_ACAD all make the same View_AutoCAD call.
    ''' </summary>
    Private Sub Button7_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button7.Click
        molDRAW_ORG2.View_AutoCAD()
    End Sub

    ''''''''''ACAD
    Private Sub Button1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button1.Click
        molDRAW_ORG2.View_AutoCAD()
    End Sub
    Private Sub btnDong_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Me.Close()
    End Sub
    '............................móng lệch
    Sub Mong_bang_lech()
        ' Sets the edge distances and the span txt_KhoangCach for the chosen offset mode. An
        ' offset side takes its value from txt_MepTraiDenTim and is locked, and the span is the
        ' length minus the offset sides. With txt_L_phu = 3000 and an edge distance of 400: a left
        ' or right offset gives 2600, and both sides give 2200.
        If Lech_trai.Checked = True Then
            txt_Trai.Text = txt_MepTraiDenTim.Text
            txt_Trai.Enabled = False
            txt_Phai.Enabled = True
            txt_KhoangCach.Text = CDbl(txt_L_phu.Text) - CDbl(txt_Trai.Text)
        ElseIf Lech_Phai.Checked = True Then
            txt_Phai.Text = txt_MepTraiDenTim.Text
            txt_Phai.Enabled = False
            txt_Trai.Enabled = True
            txt_KhoangCach.Text = CDbl(txt_L_phu.Text) - CDbl(txt_Phai.Text)
        ElseIf Lech_2_ben.Checked = True Then
            txt_Trai.Text = txt_MepTraiDenTim.Text
            txt_Phai.Text = txt_MepTraiDenTim.Text
            txt_Trai.Enabled = False
            txt_Phai.Enabled = False
            txt_KhoangCach.Text = CDbl(txt_L_phu.Text) - CDbl(txt_Phai.Text) - CDbl(txt_Trai.Text)
        ElseIf Thong_thuong.Checked = True Then
            ' The normal mode unlocks both sides, resets them to 800, and uses the full length as
            ' the span.
            txt_Trai.Enabled = True
            txt_Phai.Enabled = True
            txt_KhoangCach.Text = txt_L_phu.Text
            txt_Trai.Text = 800
            txt_Phai.Text = 800
        End If
    End Sub
    ''' <summary>
    ''' CheckedChanged fires for the button being cleared as well as the one being set, so
    ''' Mong_bang_lech can run twice per switch. Each run reads only the current checked state.
    ''' </summary>
    Private Sub Lech_trai_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Lech_trai.CheckedChanged
        Mong_bang_lech()
    End Sub
    Private Sub Thong_thuong_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Thong_thuong.CheckedChanged
        Mong_bang_lech()
    End Sub
    Private Sub Lech_Phai_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Lech_Phai.CheckedChanged
        Mong_bang_lech()
    End Sub
    Private Sub txt_L_phu_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txt_L_phu.TextChanged
        ' This copies the raw length whatever offset mode is chosen, replacing the span computed
        ' by Mong_bang_lech until that runs again.
        txt_KhoangCach.Text = txt_L_phu.Text
    End Sub
    Private Sub Lech_2_ben_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Lech_2_ben.CheckedChanged
        Mong_bang_lech()
    End Sub

    Private Sub mc_thuong_CheckedChanged(sender As Object, e As EventArgs) Handles mc_thuong.CheckedChanged
        MC_mong_bang_lech()
    End Sub

    Private Sub mc_lech_trai_CheckedChanged(sender As Object, e As EventArgs) Handles mc_lech_trai.CheckedChanged
        MC_mong_bang_lech()
    End Sub

    Private Sub mc_lech_phai_CheckedChanged(sender As Object, e As EventArgs) Handles mc_lech_phai.CheckedChanged
        MC_mong_bang_lech()
    End Sub

    ''' <summary>
    ''' Sets the axis position txtB1 for the cross-section offset mode. Writing txt_phu_mc_mb
    ''' triggers its TextChanged handler, which copies that text into txtB1, so the txtB1 line must
    ''' come after it to win. With txtB = 1200 and txtBD = 400: a left offset gives 200, and a right
    ''' offset gives 1200 - 200 = 1000.
    ''' </summary>
    Sub MC_mong_bang_lech()
        If mc_lech_trai.Checked = True Then
            txt_phu_mc_mb.Text = 0
            txt_phu_mc_mb.Enabled = False
            txtB1.Text = CDbl(txtBD.Text) / 2
        ElseIf mc_lech_phai.Checked = True Then
            txt_phu_mc_mb.Text = txtB.Text
            txt_phu_mc_mb.Enabled = False
            txtB1.Text = CDbl(txtB.Text) - CDbl(txtBD.Text) / 2
        ElseIf mc_thuong.Checked = True Then
            ' In normal mode the offset box is editable and txtB1 simply follows it.
            txtB1.Text = txt_phu_mc_mb.Text
            txt_phu_mc_mb.Enabled = True
        End If
    End Sub

    ''' <summary>
    ''' Changing the width or the inner dimension recomputes txtB1, so it stays consistent with the
    ''' selected mode.
    ''' </summary>
    Private Sub txtB_TextChanged(sender As Object, e As EventArgs) Handles txtB.TextChanged
        MC_mong_bang_lech()
    End Sub

    Private Sub txtBD_TextChanged(sender As Object, e As EventArgs) Handles txtBD.TextChanged
        MC_mong_bang_lech()
    End Sub

    Private Sub txt_phu_mc_mb_TextChanged(sender As Object, e As EventArgs) Handles txt_phu_mc_mb.TextChanged
        txtB1.Text = txt_phu_mc_mb.Text
    End Sub

    Private Sub DK_fa1_SelectedIndexChanged(sender As Object, e As EventArgs) Handles DK_fa1.SelectedIndexChanged
        ' L2cc is thirty times the diameter picked in DK_fa1; for example, 16 gives 480. The other
        ' two diameter boxes are set to the same value.
        L2cc.Text = CDbl(DK_fa1.Text) * 30
        DK_fa2.Text = DK_fa1.Text
        DK_fa3.Text = DK_fa1.Text
    End Sub

    Private Sub VAO_ACAD_Click(sender As Object, e As EventArgs) Handles VAO_ACAD.Click
        molDRAW_ORG2.View_AutoCAD()
    End Sub

    Private Sub Form1_MouseClick(sender As Object, e As MouseEventArgs) Handles Me.MouseClick
        ' Clicking the bare form pulls focus away from the input textboxes.
        Me.Focus()
    End Sub
End Class

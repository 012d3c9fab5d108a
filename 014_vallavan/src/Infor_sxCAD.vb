''' <summary>
''' The help window. The first tab holds picture tiles and contact links. The second holds a chat
''' that answers from the local knowledge file and can store new answers.
''' </summary>
Public Class Infor_sxCAD
    Private knowledge As New Dictionary(Of String, String)()
    ''' <summary>
    ''' The file name is appended with no separator, so the folder path must already end with one.
    ''' The file holds plain text lines in the form question^answer.
    ''' </summary>
    Private filePath As String = molFunc.Return_App_Path() + "knowledge.dll"
    Private Sub btnSetting_mong_don_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSetting_mong_don.Click
        chat_sxcad1()
    End Sub

    Private Sub txtMessage_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtQuestion.KeyDown
        ' Pressing Enter takes the same path as the Send button, so both sources of input are
        ' handled identically.
        If e.KeyCode = Keys.Enter Then
            chat_sxcad1()
        End If
    End Sub
    ''' <summary>
    ''' FormD splits each accented letter into a base letter plus combining marks, and the
    ''' NonSpacingMark test drops those marks. For example, "ệ" becomes "e". Letters with no
    ''' decomposition, such as "đ", pass through unchanged.
    ''' </summary>
    Private Function RemoveDiacritics(ByVal text As String) As String
        Dim normalized As String = text.Normalize(System.Text.NormalizationForm.FormD)
        Dim sb As New System.Text.StringBuilder()
        For i As Integer = 0 To normalized.Length - 1
            Dim c As Char = normalized(i)
            If Globalization.CharUnicodeInfo.GetUnicodeCategory(c) <> Globalization.UnicodeCategory.NonSpacingMark Then
                sb.Append(c)
            End If
        Next
        Return sb.ToString().Normalize(System.Text.NormalizationForm.FormC)
    End Function
    ''' <summary>
    ''' The knowledge file is read again on every question into a fresh dictionary, so answers saved
    ''' earlier in this session are found without reloading the form.
    ''' </summary>
    Private Sub chat_sxcad1()
        Dim knowledge1 As New Dictionary(Of String, String)()
        ' Load the knowledge from the DLL file
        If System.IO.File.Exists(filePath) Then
            Using reader As New System.IO.StreamReader(filePath)
                While Not reader.EndOfStream
                    Dim line As String = reader.ReadLine()
                    Dim parts As String() = line.Split(New Char() {"^"c}, 2)
                    ' Only the first "^" separates the question from the answer, so an answer
                    ' that contains "^" is loaded whole.
                    If parts.Length = 2 Then
                        Dim q As String = RemoveDiacritics(parts(0).ToLower().Replace("?", "").Replace(".", "").Replace("!", "").Trim())
                        ' When two lines normalise to the same key, the first line in the file
                        ' wins and later ones are ignored.
                        If Not knowledge1.ContainsKey(q) Then
                            knowledge1.Add(q, parts(1))
                        End If
                    End If
                End While
            End Using
        End If
        ' Get the question from the text box
        Dim question As String = RemoveDiacritics(txtQuestion.Text.ToLower().Replace("?", "").Replace(".", "").Replace("!", "").Replace("^", "").Trim())
        ' Check if the knowledge already has an answer
        Dim answer As String = ""
        ' On a miss, GetResponse also checks the session dictionary, which holds only answers
        ' typed since the form opened, before it prompts the user.
        If knowledge1.ContainsKey(question) Then
            answer = knowledge1(question)
        Else
            ' Get a response from the user
            answer = GetResponse(question)
        End If
        ' Add the question and answer to the text boxes
        txtAnswer.AppendText("You: " & txtQuestion.Text & vbCrLf)
        txtAnswer.AppendText("Bot_sxCAD: " & answer & vbCrLf)
        ' Clear the question text box
        txtQuestion.Text = ""
    End Sub

    Private Sub AddTextToTextBox(ByVal text As String, ByVal textBox As TextBox)
        textBox.AppendText(text & vbCrLf)
    End Sub


    Private Function GetResponse(ByVal message As String) As String
        If knowledge.ContainsKey(message) Then
            Return knowledge(message)
        Else
            Dim response As String = InputBox("Tôi chưa có thông tin câu hỏi của bạn.Bạn muốn lưu lại câu hỏi '" & message & "' cho lần sau ?")
            ' InputBox returns an empty string when the user cancels. Cancelling and submitting an
            ' empty reply both return "" and store nothing.
            If response = "" Then
                ' User closed the dialog without entering a response, return an empty string
                Return ""
            ElseIf response = Nothing Then
                Return ""
            Else
                ' Store the knowledge in the dictionary
                knowledge.Add(message, response)
                ' Write the knowledge to the DLL file
                WriteToFile()
                ' The key saved here is the already normalised question. Normalising it again when
                ' the file is loaded leaves it unchanged.
                Return response
            End If
        End If
    End Function

    ''' <summary>
    ''' Opens the file with append set to True and writes every entry in knowledge, not only the
    ''' newest one. Answers stored earlier in the session are written again on each save. The loader
    ''' keeps only the first line for each key, so the repeats do not change lookups.
    ''' </summary>
    Private Sub WriteToFile()
        ' Write the knowledge to the DLL file
        Using writer As New System.IO.StreamWriter(filePath, True)
            For Each kvp As KeyValuePair(Of String, String) In knowledge
                writer.WriteLine(kvp.Key & "^" & kvp.Value)
            Next
        End Using
    End Sub
    ''' <summary>
    ''' Wraps lines by estimating the text width as character count times the font size in points,
    ''' compared against the width in pixels. With a font of 8.25 and a width of 200, 24 characters
    ''' give 198, which fits, and 25 give 206.25, which starts a new item.
    ''' </summary>
    Public Sub AddTextToListBox(ByVal text As String, ByVal lstChat As ListBox) ' Declaration
        ' Add a new list item to the list box
        lstChat.Items.Add("")

        ' Add the text to the list item one character at a time
        Dim currentLine As String = ""
        For i As Integer = 0 To text.Length - 1
            currentLine += text(i)

            ' If the current line is longer than the list box width, start a new line
            If currentLine.Length * lstChat.Font.Size >= lstChat.Width Then
                lstChat.Items.Add("")
                currentLine = text(i)
            End If

            ' Update the text of the list item
            lstChat.Items(lstChat.Items.Count - 1) = currentLine

            ' Scroll down to the bottom of the list box
            lstChat.SelectedIndex = lstChat.Items.Count - 1
            ' Sleeps 30 ms per character on the calling thread. A 100-character text holds that
            ' thread for about 3 seconds.
            System.Threading.Thread.Sleep(30)
        Next
    End Sub
    Private Sub txtMessage_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtQuestion.TextChanged
    End Sub

    ''' <summary>
    ''' Searches only the session dictionary, not the knowledge file. StartsWith here uses the
    ''' current culture's comparison.
    ''' </summary>
    Private Function GetSuggestions(ByVal message As String) As List(Of String)
        Dim suggestions As New List(Of String)()
        For Each kvp As KeyValuePair(Of String, String) In knowledge
            If kvp.Key.StartsWith(message) Then
                suggestions.Add(kvp.Key)
            End If
        Next
        Return suggestions
    End Function

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        ' The tab is found by its Name property, so renaming TabPage2 in the designer also
        ' requires changing this string.
        TabControl1.SelectTab("TabPage2")
    End Sub

    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        ' Clears only the visible transcript. The knowledge file and the session dictionary are
        ' left as they are.
        txtAnswer.Text = ""
    End Sub

    ''' <summary>
    ''' The icon grows to the right and down only, because Location is left unchanged. Width * 0.1
    ''' is a Double that is converted when passed to Size. For example, 70 becomes 70 + 7 = 77.
    ''' </summary>
    Private Sub pic_sxCAD_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs) Handles pic_sxCAD.MouseEnter
        ' MouseLeave restores the size saved here. It is read from Pic_facebook, so the two icons
        ' must keep the same designer size (both are 70x70) for pic_sxCAD to return to its own
        ' size.
        initialSize = Pic_facebook.Size
        pic_sxCAD.Size += New Size(pic_sxCAD.Width * 0.1, pic_sxCAD.Height * 0.1)
    End Sub

    Private Sub pic_sxCAD_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles pic_sxCAD.MouseLeave
        pic_sxCAD.Size = initialSize
    End Sub

    Private Sub pic_zalo_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs) Handles pic_zalo.MouseEnter
        initialSize = pic_zalo.Size
        pic_zalo.Size += New Size(pic_zalo.Width * 0.1, pic_zalo.Height * 0.1)
    End Sub

    Private Sub pic_zalo_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles pic_zalo.MouseLeave
        pic_zalo.Size = initialSize
    End Sub

    Private Sub pic_youtube_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs) Handles pic_youtube.MouseEnter
        initialSize = pic_youtube.Size
        pic_youtube.Size += New Size(pic_youtube.Width * 0.1, pic_youtube.Height * 0.1)
    End Sub

    Private Sub pic_youtube_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles pic_youtube.MouseLeave
        pic_youtube.Size = initialSize
    End Sub

    Private Sub Pic_facebook_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs) Handles Pic_facebook.MouseEnter
        initialSize = Pic_facebook.Size
        Pic_facebook.Size += New Size(Pic_facebook.Width * 0.1, Pic_facebook.Height * 0.1)
    End Sub

    Private Sub Pic_facebook_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles Pic_facebook.MouseLeave
        Pic_facebook.Size = initialSize
    End Sub

    Private Sub pic_sxCAD_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles pic_sxCAD.Click
        ' Passing a URL to Process.Start hands it to the shell, which opens the default browser.
        Call Process.Start(link_WB)
    End Sub

    Private Sub Pic_facebook_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Pic_facebook.Click
        Call Process.Start(link_FB)
    End Sub

    Private Sub pic_zalo_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles pic_zalo.Click
        Call Process.Start(link_ZL)
    End Sub

    Private Sub pic_youtube_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles pic_youtube.Click
        Call Process.Start(link_YTB)
    End Sub

    Private Sub LinkLabel1_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles LinkLabel1.LinkClicked
        Call Process.Start(link_WB)
    End Sub

    Private Sub LinkLabel2_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles LinkLabel2.LinkClicked
        Call Process.Start("https://zalo.me/g/examplegroup1")
    End Sub

    Private Sub LinkLabel3_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles LinkLabel3.LinkClicked
        Call Process.Start("https://zalo.me/g/examplegroup2")
    End Sub

    Private Sub LinkLabel8_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles LinkLabel8.LinkClicked
        Call Process.Start(link_FB)
    End Sub

    Private Sub LinkLabel7_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles LinkLabel7.LinkClicked
        Call Process.Start("https://www.facebook.com/groups/examplegroup")
    End Sub

    Private Sub LinkLabel9_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles LinkLabel9.LinkClicked
        Call Process.Start("https://www.youtube.com/@ExampleChannel/videos")
    End Sub

    Private Sub LinkLabel6_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles LinkLabel6.LinkClicked
        Call Process.Start("https://www.youtube.com/@ExampleChannel/playlists")
    End Sub

    Private Sub PictureBox2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PictureBox2.Click
        Call Process.Start("https://www.youtube.com/@ExampleChannel/videos")
    End Sub

    Private Sub PictureBox3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PictureBox3.Click
        Call Process.Start("https://youtu.be/GdlIUKHU1HY")
    End Sub

    Private Sub PictureBox8_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PictureBox8.Click
        Call Process.Start("https://youtu.be/fa4nMLkVZ64")
    End Sub

    Private Sub PictureBox4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PictureBox4.Click
        Call Process.Start("https://youtu.be/VJ5fpgcCDH0")
    End Sub

    Private Sub PictureBox5_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PictureBox5.Click
        Call Process.Start("https://youtu.be/UVvYVxehDYU")
    End Sub

    Private Sub PictureBox1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PictureBox1.Click
        Call Process.Start("https://youtu.be/WTK2ma-64lo")
    End Sub

    Private Sub PictureBox7_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PictureBox7.Click
        Call Process.Start("https://youtu.be/el0GhuF7BT8")
    End Sub

    Private Sub PictureBox11_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PictureBox11.Click
        ' Local documents are looked up in the folder of the executing assembly, not in the
        ' working directory.
        Dim path As String = Reflection.Assembly.GetExecutingAssembly().Location
        ' Lấy thư mục cha chứa tệp đang thực thi
        Dim directoryPath As String = IO.Path.GetDirectoryName(path)

        ' Kiểm tra xem ký tự cuối cùng của đường dẫn là "\" hay không
        If Strings.Right(directoryPath, 1) <> "\" Then
            ' Nếu không phải là "\", thêm vào cuối đường dẫn
            directoryPath += "\"
        End If
        ' Tạo đường dẫn đầy đủ của tệp trong thư mục cha
        Dim filePath As String = directoryPath + "@HuongDanSuDung.pdf"
        ' Process.Start opens the file with its associated program. A missing file, or a file type
        ' with no associated program, makes it throw. This local filePath hides the field of the
        ' same name within this handler only.
        Call Process.Start(filePath)
    End Sub

    Private Sub PictureBox9_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PictureBox9.Click
        Dim path As String = Reflection.Assembly.GetExecutingAssembly().Location
        ' Lấy thư mục cha chứa tệp đang thực thi
        Dim directoryPath As String = IO.Path.GetDirectoryName(path)

        ' Kiểm tra xem ký tự cuối cùng của đường dẫn là "\" hay không
        If Strings.Right(directoryPath, 1) <> "\" Then
            ' Nếu không phải là "\", thêm vào cuối đường dẫn
            directoryPath += "\"
        End If
        ' Tạo đường dẫn đầy đủ của tệp trong thư mục cha
        Dim filePath As String = directoryPath + "@Ban_Quyen_sxCAD.png"
        ' Resolves its file the same way as PictureBox11_Click. Only the file name differs.
        Call Process.Start(filePath)
    End Sub

    Private Sub PictureBox10_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PictureBox10.Click
        Dim path As String = Reflection.Assembly.GetExecutingAssembly().Location
        ' Lấy thư mục cha chứa tệp đang thực thi
        Dim directoryPath As String = IO.Path.GetDirectoryName(path)

        ' Kiểm tra xem ký tự cuối cùng của đường dẫn là "\" hay không
        If Strings.Right(directoryPath, 1) <> "\" Then
            ' Nếu không phải là "\", thêm vào cuối đường dẫn
            directoryPath += "\"
        End If
        ' Tạo đường dẫn đầy đủ của tệp trong thư mục cha
        Dim filePath As String = directoryPath + "thu_cam_on.png"
        Call Process.Start(filePath)
    End Sub

    Private Sub PictureBox12_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PictureBox12.Click
        Dim path As String = Reflection.Assembly.GetExecutingAssembly().Location
        ' Lấy thư mục cha chứa tệp đang thực thi
        Dim directoryPath As String = IO.Path.GetDirectoryName(path)

        ' Kiểm tra xem ký tự cuối cùng của đường dẫn là "\" hay không
        If Strings.Right(directoryPath, 1) <> "\" Then
            ' Nếu không phải là "\", thêm vào cuối đường dẫn
            directoryPath += "\"
        End If

        ' Tạo đường dẫn đầy đủ của tệp trong thư mục cha
        Dim filePath As String = directoryPath + "Lenh_tat_sxCAD.xls"
        ' The shortcut list opens in whatever program is associated with .xls files.
        Call Process.Start(filePath)
    End Sub

    ''' <summary>
    ''' This single field is shared by every hover handler. Each MouseLeave restores whatever the
    ''' most recent MouseEnter stored.
    ''' </summary>
    Private initialSize As Size

    ''' <summary>
    ''' The box moves 5 left and 5 up and grows by 10 each way, so it stays centred. For example,
    ''' 230x120 at (7,19) becomes 240x130 at (2,14). newWidth and newHeight carry the left and top
    ''' edges.
    ''' </summary>
    Private Sub PictureBox1_MouseEnter(ByVal sender As Object, ByVal e As EventArgs) Handles PictureBox1.MouseEnter
        ' Store the initial size of the PictureBox
        initialSize = PictureBox1.Size

        ' Enlarge the PictureBox
        Dim newWidth As Integer = PictureBox1.Left - 5
        Dim newHeight As Integer = PictureBox1.Top - 5
        Dim newImageWidth As Integer = PictureBox1.Width + 10
        Dim newImageHeight As Integer = PictureBox1.Height + 10
        PictureBox1.SetBounds(newWidth, newHeight, newImageWidth, newImageHeight)
    End Sub

    ''' <summary>
    ''' The box is restored by relative arithmetic, not from initialSize. It returns to its designer
    ''' bounds only when each MouseEnter is paired with exactly one MouseLeave.
    ''' </summary>
    Private Sub PictureBox1_MouseLeave(ByVal sender As Object, ByVal e As EventArgs) Handles PictureBox1.MouseLeave
        ' Restore the initial size of the PictureBox
        Dim newWidth As Integer = PictureBox1.Left + 5
        Dim newHeight As Integer = PictureBox1.Top + 5
        Dim newImageWidth As Integer = PictureBox1.Width - 10
        Dim newImageHeight As Integer = PictureBox1.Height - 10
        PictureBox1.SetBounds(newWidth, newHeight, newImageWidth, newImageHeight)
    End Sub

    Private Sub PictureBox2_MouseEnter(ByVal sender As Object, ByVal e As EventArgs) Handles PictureBox2.MouseEnter
        ' Store the initial size of the PictureBox
        initialSize = PictureBox2.Size

        ' Enlarge the PictureBox
        Dim newWidth As Integer = PictureBox2.Left - 5
        Dim newHeight As Integer = PictureBox2.Top - 5
        Dim newImageWidth As Integer = PictureBox2.Width + 10
        Dim newImageHeight As Integer = PictureBox2.Height + 10
        PictureBox2.SetBounds(newWidth, newHeight, newImageWidth, newImageHeight)
    End Sub

    Private Sub PictureBox2_MouseLeave(ByVal sender As Object, ByVal e As EventArgs) Handles PictureBox2.MouseLeave
        ' Restore the initial size of the PictureBox
        Dim newWidth As Integer = PictureBox2.Left + 5
        Dim newHeight As Integer = PictureBox2.Top + 5
        Dim newImageWidth As Integer = PictureBox2.Width - 10
        Dim newImageHeight As Integer = PictureBox2.Height - 10
        PictureBox2.SetBounds(newWidth, newHeight, newImageWidth, newImageHeight)
    End Sub

    Private Sub PictureBox3_MouseEnter(ByVal sender As Object, ByVal e As EventArgs) Handles PictureBox3.MouseEnter
        ' Store the initial size of the PictureBox
        initialSize = PictureBox3.Size

        ' Enlarge the PictureBox
        Dim newWidth As Integer = PictureBox3.Left - 5
        Dim newHeight As Integer = PictureBox3.Top - 5
        Dim newImageWidth As Integer = PictureBox3.Width + 10
        Dim newImageHeight As Integer = PictureBox3.Height + 10
        PictureBox3.SetBounds(newWidth, newHeight, newImageWidth, newImageHeight)
    End Sub

    Private Sub PictureBox3_MouseLeave(ByVal sender As Object, ByVal e As EventArgs) Handles PictureBox3.MouseLeave
        ' Restore the initial size of the PictureBox
        Dim newWidth As Integer = PictureBox3.Left + 5
        Dim newHeight As Integer = PictureBox3.Top + 5
        Dim newImageWidth As Integer = PictureBox3.Width - 10
        Dim newImageHeight As Integer = PictureBox3.Height - 10
        PictureBox3.SetBounds(newWidth, newHeight, newImageWidth, newImageHeight)
    End Sub

    Private Sub PictureBox4_MouseEnter(ByVal sender As Object, ByVal e As EventArgs) Handles PictureBox4.MouseEnter
        ' Store the initial size of the PictureBox
        initialSize = PictureBox4.Size

        ' Enlarge the PictureBox
        Dim newWidth As Integer = PictureBox4.Left - 5
        Dim newHeight As Integer = PictureBox4.Top - 5
        Dim newImageWidth As Integer = PictureBox4.Width + 10
        Dim newImageHeight As Integer = PictureBox4.Height + 10
        PictureBox4.SetBounds(newWidth, newHeight, newImageWidth, newImageHeight)
    End Sub

    Private Sub PictureBox4_MouseLeave(ByVal sender As Object, ByVal e As EventArgs) Handles PictureBox4.MouseLeave
        ' Restore the initial size of the PictureBox
        Dim newWidth As Integer = PictureBox4.Left + 5
        Dim newHeight As Integer = PictureBox4.Top + 5
        Dim newImageWidth As Integer = PictureBox4.Width - 10
        Dim newImageHeight As Integer = PictureBox4.Height - 10
        PictureBox4.SetBounds(newWidth, newHeight, newImageWidth, newImageHeight)
    End Sub

    Private Sub PictureBox5_MouseEnter(ByVal sender As Object, ByVal e As EventArgs) Handles PictureBox5.MouseEnter
        ' Store the initial size of the PictureBox
        initialSize = PictureBox5.Size

        ' Enlarge the PictureBox
        Dim newWidth As Integer = PictureBox5.Left - 5
        Dim newHeight As Integer = PictureBox5.Top - 5
        Dim newImageWidth As Integer = PictureBox5.Width + 10
        Dim newImageHeight As Integer = PictureBox5.Height + 10
        PictureBox5.SetBounds(newWidth, newHeight, newImageWidth, newImageHeight)
    End Sub

    Private Sub PictureBox5_MouseLeave(ByVal sender As Object, ByVal e As EventArgs) Handles PictureBox5.MouseLeave
        ' Restore the initial size of the PictureBox
        Dim newWidth As Integer = PictureBox5.Left + 5
        Dim newHeight As Integer = PictureBox5.Top + 5
        Dim newImageWidth As Integer = PictureBox5.Width - 10
        Dim newImageHeight As Integer = PictureBox5.Height - 10
        PictureBox5.SetBounds(newWidth, newHeight, newImageWidth, newImageHeight)
    End Sub

    ''' <summary>
    ''' PictureBox6 is the chat tab background, placed at (-4,-86). Hovering shifts it by the same 5
    ''' pixels as the tiles.
    ''' </summary>
    Private Sub PictureBox6_MouseEnter(ByVal sender As Object, ByVal e As EventArgs) Handles PictureBox6.MouseEnter
        ' Store the initial size of the PictureBox
        initialSize = PictureBox6.Size

        ' Enlarge the PictureBox
        Dim newWidth As Integer = PictureBox6.Left - 5
        Dim newHeight As Integer = PictureBox6.Top - 5
        Dim newImageWidth As Integer = PictureBox6.Width + 10
        Dim newImageHeight As Integer = PictureBox6.Height + 10
        PictureBox6.SetBounds(newWidth, newHeight, newImageWidth, newImageHeight)
    End Sub

    Private Sub PictureBox6_MouseLeave(ByVal sender As Object, ByVal e As EventArgs) Handles PictureBox6.MouseLeave
        ' Restore the initial size of the PictureBox
        Dim newWidth As Integer = PictureBox6.Left + 5
        Dim newHeight As Integer = PictureBox6.Top + 5
        Dim newImageWidth As Integer = PictureBox6.Width - 10
        Dim newImageHeight As Integer = PictureBox6.Height - 10
        PictureBox6.SetBounds(newWidth, newHeight, newImageWidth, newImageHeight)
    End Sub
    Private Sub PictureBox7_MouseEnter(ByVal sender As Object, ByVal e As EventArgs) Handles PictureBox7.MouseEnter
        ' Store the initial size of the PictureBox
        initialSize = PictureBox7.Size

        ' Enlarge the PictureBox
        Dim newWidth As Integer = PictureBox7.Left - 5
        Dim newHeight As Integer = PictureBox7.Top - 5
        Dim newImageWidth As Integer = PictureBox7.Width + 10
        Dim newImageHeight As Integer = PictureBox7.Height + 10
        PictureBox7.SetBounds(newWidth, newHeight, newImageWidth, newImageHeight)
    End Sub

    Private Sub PictureBox7_MouseLeave(ByVal sender As Object, ByVal e As EventArgs) Handles PictureBox7.MouseLeave
        ' Restore the initial size of the PictureBox
        Dim newWidth As Integer = PictureBox7.Left + 5
        Dim newHeight As Integer = PictureBox7.Top + 5
        Dim newImageWidth As Integer = PictureBox7.Width - 10
        Dim newImageHeight As Integer = PictureBox7.Height - 10
        PictureBox7.SetBounds(newWidth, newHeight, newImageWidth, newImageHeight)
    End Sub

    Private Sub PictureBox8_MouseEnter(ByVal sender As Object, ByVal e As EventArgs) Handles PictureBox8.MouseEnter
        ' Store the initial size of the PictureBox
        initialSize = PictureBox8.Size

        ' Enlarge the PictureBox
        Dim newWidth As Integer = PictureBox8.Left - 5
        Dim newHeight As Integer = PictureBox8.Top - 5
        Dim newImageWidth As Integer = PictureBox8.Width + 10
        Dim newImageHeight As Integer = PictureBox8.Height + 10
        PictureBox8.SetBounds(newWidth, newHeight, newImageWidth, newImageHeight)
    End Sub

    Private Sub PictureBox8_MouseLeave(ByVal sender As Object, ByVal e As EventArgs) Handles PictureBox8.MouseLeave
        ' Restore the initial size of the PictureBox
        Dim newWidth As Integer = PictureBox8.Left + 5
        Dim newHeight As Integer = PictureBox8.Top + 5
        Dim newImageWidth As Integer = PictureBox8.Width - 10
        Dim newImageHeight As Integer = PictureBox8.Height - 10
        PictureBox8.SetBounds(newWidth, newHeight, newImageWidth, newImageHeight)
    End Sub
    Private Sub PictureBox9_MouseEnter(ByVal sender As Object, ByVal e As EventArgs) Handles PictureBox9.MouseEnter
        ' Store the initial size of the PictureBox
        initialSize = PictureBox9.Size

        ' Enlarge the PictureBox
        Dim newWidth As Integer = PictureBox9.Left - 5
        Dim newHeight As Integer = PictureBox9.Top - 5
        Dim newImageWidth As Integer = PictureBox9.Width + 10
        Dim newImageHeight As Integer = PictureBox9.Height + 10
        PictureBox9.SetBounds(newWidth, newHeight, newImageWidth, newImageHeight)
    End Sub

    Private Sub PictureBox9_MouseLeave(ByVal sender As Object, ByVal e As EventArgs) Handles PictureBox9.MouseLeave
        ' Restore the initial size of the PictureBox
        Dim newWidth As Integer = PictureBox9.Left + 5
        Dim newHeight As Integer = PictureBox9.Top + 5
        Dim newImageWidth As Integer = PictureBox9.Width - 10
        Dim newImageHeight As Integer = PictureBox9.Height - 10
        PictureBox9.SetBounds(newWidth, newHeight, newImageWidth, newImageHeight)
    End Sub

    Private Sub PictureBox10_MouseEnter(ByVal sender As Object, ByVal e As EventArgs) Handles PictureBox10.MouseEnter
        ' Store the initial size of the PictureBox
        initialSize = PictureBox10.Size

        ' Enlarge the PictureBox
        Dim newWidth As Integer = PictureBox10.Left - 5
        Dim newHeight As Integer = PictureBox10.Top - 5
        Dim newImageWidth As Integer = PictureBox10.Width + 10
        Dim newImageHeight As Integer = PictureBox10.Height + 10
        PictureBox10.SetBounds(newWidth, newHeight, newImageWidth, newImageHeight)
    End Sub

    Private Sub PictureBox10_MouseLeave(ByVal sender As Object, ByVal e As EventArgs) Handles PictureBox10.MouseLeave
        ' Restore the initial size of the PictureBox
        Dim newWidth As Integer = PictureBox10.Left + 5
        Dim newHeight As Integer = PictureBox10.Top + 5
        Dim newImageWidth As Integer = PictureBox10.Width - 10
        Dim newImageHeight As Integer = PictureBox10.Height - 10
        PictureBox10.SetBounds(newWidth, newHeight, newImageWidth, newImageHeight)
    End Sub
End Class

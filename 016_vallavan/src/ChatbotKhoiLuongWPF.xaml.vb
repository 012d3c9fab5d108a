Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Input
Imports System.Threading.Tasks

Partial Public Class ChatbotKhoiLuongWPF
    Inherits UserControl

    ' Số thứ tự của lần gửi câu hỏi mới nhất
    Private _lanGuiHienTai As Integer = 0

    ' Constructor khi đang ở trong Cad
    Public Sub New()
        InitializeComponent()
    End Sub

    Private Sub UserControl_Loaded(sender As Object, e As RoutedEventArgs)
        '-- Assign Save And Get Settings
        Dim ls As New List(Of UIElement)
        ls.Add(tencongtrinh)
        ls.Add(Diadiemxaydung)
        ls.Add(sotang)
        ls.Add(txtQuestion)

        ' Only these four controls are passed here. txtAnswer is left out.
        Mat_Bang_Dam.PaletteUtils.AssignSaveAndGetSettings(ls, "VALLAVAN.MBD", Me.GetType().Name)
        '----------------------------------------------------
    End Sub


    ' Click button send
    Private Sub BSendmes_OnClick(sender As Object, e As RoutedEventArgs)
        Call XuLyGuiCauHoiCongTrinh()
    End Sub

    ' ===== Send message: nhan Enter để gui cau hoi =====
    Private Sub txtQuestion_KeyDown(sender As Object, e As KeyEventArgs) Handles txtQuestion.KeyDown
        If e.Key = Key.Enter Then
            Call XuLyGuiCauHoiCongTrinh()
            ' Handled stops Enter from going on to the TextBox.
            e.Handled = True
        End If
    End Sub


    ' Event handler for the Save_CongTrinh button click event
    Private Sub Save_CongTrinh_OnClick(sender As Object, e As RoutedEventArgs)
        ' Path to the VALLAVAN_Project.json file
        Dim json_File As String = molFunc.Return_App_Path() & "Data\VALLAVAN_Project.json"

        ' Call the function to read and export the JSON data
        Call mdl_webhook_chatbot.ReadAndExport3DBlocks(json_File)
    End Sub

    ' ================== HÀM LÀM VIỆC CHÍNH ==================
    Private Async Sub XuLyGuiCauHoiCongTrinh()

        _lanGuiHienTai += 1
        Dim lanGui As Integer = _lanGuiHienTai

        ' The work sits inside Try because errors in an Async Sub have no caller to catch
        ' them.
        Try
            ' ... Lấy câu hỏi và thông tin công trình ...
            txtAnswer.Clear()
            txtAnswer.Text = "Chatbot đang trả lời..."


            Dim cauHoi As String = txtQuestion.Text
            Dim tenCongTrinh As String = MyCommands_chat._ChatbotKhoiLuongWPF.tencongtrinh.Text
            Dim DiadiemXayDung As String = MyCommands_chat._ChatbotKhoiLuongWPF.Diadiemxaydung.Text
            Dim SoTang As String = MyCommands_chat._ChatbotKhoiLuongWPF.sotang.Text
            ' In a custom format, "/" becomes the current culture's date separator, so the text
            ' may not use slashes.
            Dim ThoiGianTao As String = DateTime.Now.ToString("dd/MM/yyyy")


            Dim projectInfo As String =
          "- Tên dự án: " & tenCongTrinh & vbCrLf &
          "- Địa điểm: " & DiadiemXayDung & vbCrLf &
          "- Số tầng: " & SoTang & vbCrLf &
          "- Ngày tạo: " & ThoiGianTao

            ' Task.Run keeps the blocking call off the UI thread. The Await resumes on the UI
            ' thread, so txtAnswer can be updated afterwards.
            Dim reply As String = Await Task.Run(Function() mdl_webhook_chatbot.CallN8N_FromFile(cauHoi, projectInfo))
            If lanGui <> _lanGuiHienTai Then Return
            txtAnswer.Clear()
            ' vbCrLf is listed first so a CR LF pair counts as one break, not two. None keeps
            ' empty lines, so blank lines in the reply still show.
            Dim lines As String() = reply.Split(New String() {vbCrLf, vbLf, vbCr}, StringSplitOptions.None)

            ' Each line waits 300 ms, so a 20-line reply takes about 6 seconds to appear.
            For Each line In lines
                txtAnswer.AppendText(line & Environment.NewLine)
                ' scroll xuống và GIỮ máy “sống”
                txtAnswer.ScrollToEnd()

                ' delay ngắn nhưng KHÔNG block UI
                Await Task.Delay(300)
                If lanGui <> _lanGuiHienTai Then Return
            Next
        Catch ex As Exception
            If lanGui <> _lanGuiHienTai Then Return
            txtAnswer.Text = "Không kết nối được tới ChatBot: " & ex.Message
        End Try

    End Sub


End Class

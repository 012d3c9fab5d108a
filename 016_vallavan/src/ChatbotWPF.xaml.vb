' A chat panel for AutoCAD: on load it fills the language list, selects its first entry and hands
' six input controls to a settings helper. Enter in the question box or the send button runs
' XuLyGuiCauHoi, which shows a waiting message, passes the question and two checkbox flags to
' mdl_webhook_chatbot.CallN8N on a worker thread, then writes the reply line by line. Another
' button queues the DIC_VALLAVAN command on the active drawing.
Imports System.Net.Http.Headers
Imports System.Net.Http
Imports System.Threading.Thread
Imports System.Runtime.InteropServices
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.UI.Palettes
Imports Autodesk.AutoCAD.Windows
Imports System.Configuration.ConfigurationManager
Imports System.ComponentModel.TypeConverter
Imports Newtonsoft.Json
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Input
Public Class ChatbotWPF
    Public ListNgonNgu As New List(Of String) From {
        "Tiếng Anh",
        "Tiếng Việt",
        "Tiếng Trung",
        "Tiếng Pháp",
        "Tự nhập ..."
    }
    Private Sub UserControl_Loaded(sender As Object, e As RoutedEventArgs)
        ngonNgudich.ItemsSource = ListNgonNgu
        ngonNgudich.SelectedIndex = 0
        Dim lstControls As New List(Of UIElement) From {
            txtQuestion,
            ThongTinChung,
            Tieuchuanthietke,
            Dinhmucdutoan,
            ngonNgudich,
            CcoChuHoa
            }
        ' Settings are grouped under the "VALLAVAN.MBD" key and the runtime class name, here
        ' "ChatbotWPF".
        Mat_Bang_Dam.PaletteUtils.AssignSaveAndGetSettings(lstControls, "VALLAVAN.MBD", Me.GetType().Name)
    End Sub

    Private Sub BSendmes_OnClick(sender As Object, e As RoutedEventArgs)
        XuLyGuiCauHoi()
    End Sub

    Private Sub txtQuestion_KeyDown(sender As Object, e As KeyEventArgs) Handles txtQuestion.KeyDown
        If e.Key = Key.Enter Then
            XuLyGuiCauHoi()
            ' Marking the key handled stops the Enter press from going on to the text box once the
            ' question is sent.
            e.Handled = True
        End If
    End Sub

    Private Sub CheckBox_Checked(sender As Object, e As RoutedEventArgs)

    End Sub

    Private Sub BchuyenText_OnClick(sender As Object, e As RoutedEventArgs)
        Dim doc = Core.Application.DocumentManager.MdiActiveDocument
        ' The trailing space acts as Enter on the AutoCAD command line, so the command starts
        ' without further input; it is sent with activation on and echo off.
        doc.SendStringToExecute("DIC_VALLAVAN ", True, False, False)
    End Sub

    Private Sub HienGhiChuThep_Click(sender As Object, e As RoutedEventArgs) Handles HienGhiChuThep.Click

    End Sub

    Private Sub AnGhiChuThep_Click(sender As Object, e As RoutedEventArgs) Handles AnGhiChuThep.Click

    End Sub

    Private Async Sub XuLyGuiCauHoi()
        ' Hiển thị "đang trả lời..."
        txtAnswer.Clear()
        txtAnswer.Text = "Chatbot đang trả lời..."

        ' Lấy câu hỏi của người dùng
        Dim prompt As String = txtQuestion.Text
        ' The checkbox states come from the instance held in MyCommands_chat._ChatbotWPF rather
        ' than from Me.
        Dim Tchung As Boolean = MyCommands_chat._ChatbotWPF.ThongTinChung.IsChecked.Value
        Dim Tthietk As Boolean = MyCommands_chat._ChatbotWPF.Tieuchuanthietke.IsChecked.Value
        Dim Dmdutoan As Boolean = MyCommands_chat._ChatbotWPF.Dinhmucdutoan.IsChecked.Value
        ' Gọi hàm N8N xử lý
        Dim answer As String
        Try
            ' Task.Run keeps the blocking call off the UI thread; after Await the method resumes
            ' on the UI thread, so txtAnswer can be updated directly.
            answer = Await Task.Run(Function() mdl_webhook_chatbot.CallN8N(prompt, Tthietk, Dmdutoan))

            ' Xóa "đang trả lời..." trước đó
            txtAnswer.Clear()

            ' Tách answer thành từng dòng
            Dim aLines() As String = answer.Split(New String() {vbCrLf, vbLf, vbCr}, StringSplitOptions.None)

            ' Chạy từng dòng với hiệu ứng
            For Each lineaas In aLines
                txtAnswer.AppendText(lineaas & Environment.NewLine)
                txtAnswer.ScrollToEnd() ' để auto scroll xuống dưới
                ' A ten-line reply therefore takes about three seconds to appear in full.
                Await Task.Delay(300) ' delay 300ms giữa mỗi dòng
            Next

        Catch ex As Exception
            ' Any exception from the call or the output loop replaces the whole answer box with
            ' this message.
            txtAnswer.Text = "Không kết nối được tới ChatBot: " & ex.Message
        End Try
    End Sub
End Class

' Code-behind for a chatbot panel hosted in AutoCAD. When the panel loads, it fills the language
' list and hands its input controls to a settings helper. The Send button and the Enter key both
' run XuLyGuiCauHoi, which queries an n8n webhook on a worker thread and shows the reply line by
' line. Another button starts the DIC_VALLAVAN command in the active drawing.
Imports System.Windows.Media.Animation
Imports System.IO.Packaging
Imports System.Windows
Imports MyArchtectCAD

Imports System.Web
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.LayerManager

Imports Autodesk.AutoCAD.PlottingServices, System.Net, System.Reflection
Imports Autodesk.AutoCAD.GraphicsInterface
Imports vallavan.Mat_Bang_Dam


Partial Public Class ChatbotWPF
    ''' <summary>
    ''' Bound to the ngonNgudich combo box when the panel loads; index 0 is preselected.
    ''' </summary>
    Public ListNgonNgu As New List(Of String) From {"Tiếng Anh", "Tiếng Việt", "Tiếng Trung", "Tiếng Pháp", "Tự nhập ..."}

    Private Sub UserControl_Loaded(sender As Object, e As RoutedEventArgs)
        ngonNgudich.ItemsSource = ListNgonNgu
        ngonNgudich.SelectedIndex = 0
        Dim lsksave As New List(Of UIElement) From {txtQuestion, ThongTinChung, Tieuchuanthietke, Dinhmucdutoan, ngonNgudich, CcoChuHoa}
        ' The listed controls are passed together with the key "VALLAVAN.MBD" and the type name
        ' ChatbotWPF.
        lsksave.AssignSaveAndGetSettings("VALLAVAN.MBD", Me.GetType().Name)
    End Sub


    Private Sub BSendmes_OnClick(sender As Object, e As RoutedEventArgs)
        Call XuLyGuiCauHoi()

    End Sub


    Private Sub txtQuestion_KeyDown(sender As Object, e As Input.KeyEventArgs) Handles txtQuestion.KeyDown
        ' Enter sends the question.
        If e.Key = Input.Key.Enter Then
            Call XuLyGuiCauHoi()
            e.Handled = True ' Ngăn xuống dòng
        End If
    End Sub

    Private Sub CheckBox_Checked(sender As Object, e As RoutedEventArgs)
    End Sub


    Private Sub BchuyenText_OnClick(sender As Object, e As RoutedEventArgs)
        Dim doc As Autodesk.AutoCAD.ApplicationServices.Document = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
        ' The trailing space acts as Enter so the command runs; echoCommand is False, so it is not
        ' echoed.
        doc.SendStringToExecute("DIC_VALLAVAN ", True, False, False)
    End Sub

    Private Sub HienGhiChuThep_Click(sender As Object, e As RoutedEventArgs) Handles HienGhiChuThep.Click
    End Sub

    Private Sub AnGhiChuThep_Click(sender As Object, e As RoutedEventArgs) Handles AnGhiChuThep.Click
    End Sub

    Private Async Sub XuLyGuiCauHoi()
        txtAnswer.Clear()
        txtAnswer.Text = "Chatbot đang trả lời..."

        Dim cauHoi = txtQuestion.Text
        ' The checkbox states are read from MyCommands_chat._ChatbotWPF, not from Me, so they come
        ' from that instance.
        Dim thongTinCH As Boolean = MyCommands_chat._ChatbotWPF.ThongTinChung.IsChecked
        Dim tieuChuan As Boolean = MyCommands_chat._ChatbotWPF.Tieuchuanthietke.IsChecked
        Dim dinhMuc As Boolean = MyCommands_chat._ChatbotWPF.Dinhmucdutoan.IsChecked

        Try
            ' Gọi API n8n (không blocking UI)
            Dim cauTraLoi = Await Task.Run(Function() mdl_webhook_chatbot.CallN8N(cauHoi, tieuChuan, dinhMuc))

            ' Xóa vùng trả lời và chờ tạo hiệu ứng động
            txtAnswer.Clear()

            ' CRLF is listed first, so "a\r\nb" splits into two lines rather than three;
            ' StringSplitOptions.None keeps blank lines.
            Dim lines = cauTraLoi.Split({vbCr & vbLf, vbLf, vbCr}, StringSplitOptions.None)

            For Each dong In lines
                ' Thêm dòng mới và tự động cuộn xuống cuối
                txtAnswer.AppendText(dong & Environment.NewLine)
                txtAnswer.ScrollToEnd()

                ' Tạm dừng để hiệu ứng xuất hiện từng dòng
                Await Task.Delay(300)
            Next

        Catch ex As Exception
            txtAnswer.Text = "Không kết nối được tới ChatBot: " & ex.Message
        End Try
    End Sub

End Class

Imports System.Text
Imports System.IO
Imports Newtonsoft.Json
Imports Newtonsoft.Json.Linq
Imports System.Net
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput

Module mdl_webhook_chatbot
    Public Sub ReadAndExport3DBlocks(filePath As String)
        Dim doc As Document = Application.DocumentManager.MdiActiveDocument
        Dim db As Database = doc.Database
        Dim ed As Editor = doc.Editor

        ' 1. FILTER: Lọc các đối tượng hình học
        Dim blockFilter As New SelectionFilter({
            New TypedValue(DxfCode.Operator, "<OR"),
            New TypedValue(DxfCode.Start, "ARC,CIRCLE,ELLIPSE,LINE,LWPOLYLINE,SPLINE"),
            New TypedValue(DxfCode.Operator, "<AND"),
            New TypedValue(DxfCode.Start, "POLYLINE"), New TypedValue(DxfCode.Operator, "<NOT"), New TypedValue(DxfCode.Operator, "&"), New TypedValue(DxfCode.Int16, 112), New TypedValue(DxfCode.Operator, "NOT>"),
            New TypedValue(DxfCode.Operator, "AND>"),
            New TypedValue(DxfCode.Operator, "OR>")
        })

        ' The filter accepts the listed curves plus POLYLINE entities whose group 70 flags share
        ' no bit with 112. A cancelled or empty selection exits without writing any file.
        Dim selectionResult As PromptSelectionResult = ed.GetSelection(blockFilter)
        If selectionResult.Status <> PromptStatus.OK Then Exit Sub

        ' 2. DATA GATHERING: Khởi tạo list trống
        Dim listObj3d As New List(Of HinhKhoi3d.Khoi3d)

        Using tr As Transaction = db.TransactionManager.StartTransaction()
            For Each objId As ObjectId In selectionResult.Value.GetObjectIds()
                Dim ent As Entity = tr.GetObject(objId, OpenMode.ForRead)

                ' Đọc dữ liệu hình học (Không tính lại khối lượng vì đã có sẵn trong Table)
                Dim loadedObj As HinhKhoi3d.Khoi3d = HinhKhoi3d.Khoi3d.ReadFrom(ent, Nothing, True, False)

                ' Entities that carry no element data give Nothing or LoaiKhoi 0 and are dropped,
                ' so they never reach the totals.
                If loadedObj IsNot Nothing AndAlso loadedObj.LoaiKhoi <> 0 Then
                    listObj3d.Add(loadedObj)
                End If
            Next
            ' Commit ends the transaction; every entity here was opened only for read, so nothing
            ' in the drawing changes.
            tr.Commit()
        End Using

        ' 3. GROUP BY: Gộp nhóm theo SH, tên, kích thước và tính tổng
        Dim groupedData = listObj3d _
            .GroupBy(Function(x) New With {Key x.Name, Key x.SH, Key x.LoaiKhoi, Key .V = Math.Round(x.Volumn, 0), Key .VK = Math.Round(x.VanKhuon, 2)}) _
            .Select(Function(g)
                        ' Một mục dữ liệu giờ đây có: LoaiCK, TenCK, KichThuoc, SL, TheTich, VanKhuon
                        Dim firstObj As HinhKhoi3d.Khoi3d = g.First()
                        ' Each element counts SL1 × SLCauKien times, so two elements with SL1 = 2
                        ' and SLCauKien = 3 give SL = 12. Group members share Name, SH and
                        ' LoaiKhoi. Their Volumn and VanKhuon only agree after rounding to 0 and 2
                        ' decimals, which keeps tiny floating-point differences from splitting a
                        ' group.
                        Dim SL As Integer = g.Sum(Function(x) x.SL1 * x.SLCauKien)
                        ' Volumn and VanKhuon are divided by 1000^3 and 1000^2, so totals come out
                        ' in m³ and m² when the model is drawn in millimetres. For example, SL = 4
                        ' and Volumn = 250,000,000 give 4 × 250,000,000 / 1,000,000,000 = 1.000.
                        ' Totals use the first member's unrounded values, not the rounded group
                        ' key.
                        Return New With {
                            .LoaiCK = firstObj.SH,
                            .TenCK = firstObj.Name,
                            .KichThuocDisplay = GetKichThuocText(firstObj),
                            .TongSoLuong = SL,
                            .TongTheTich = Math.Round(SL * firstObj.Volumn / 1000 ^ 3, 3), ' (SL × Thể tích) / 1000^3 (Tổng thể tích (m³))
                            .TongVanKhuon = Math.Round(SL * firstObj.VanKhuon / 1000 ^ 2, 3)
                            }
                    End Function) _
            .ToList()

        ' 4. PER-TYPE GROUPING: Nhóm dữ liệu theo LoaiCK (SH)
        ' Kết quả sẽ là Dictionary với Key là LoaiCK và Value là danh sách các nhóm
        Dim typeGroups = groupedData _
            .GroupBy(Function(x) x.LoaiCK) _
            .ToDictionary(
                Function(g) g.Key, ' Key là LoaiCK (SH)
                Function(g) g.ToList() ' Value là danh sách các đối tượng đã được gộp
            )

        ' 5. EXPORT: Ghi file JSON
        Try
            ' Sử dụng Newtonsoft.Json để đảm bảo xuất ra cấu trúc JSON chính xác
            File.WriteAllText(filePath, JsonConvert.SerializeObject(typeGroups, Formatting.Indented))
            ' The count is of size groups, not of SH keys in the file. The same Name with
            ' different sizes stays as separate entries.
            ed.WriteMessage(vbLf & "Thành công! Đã cộng dồn {0} nhóm cấu kiện (Không lọc trùng Name).", groupedData.Count)
        Catch ex As Exception
            ed.WriteMessage(vbLf & "Lỗi lưu file: " & ex.Message)
        End Try
    End Sub

    ' Hàm phụ trợ để tạo chuỗi kích thước
    Private Function GetKichThuocText(obj As HinhKhoi3d.Khoi3d) As String
        Select Case obj.SH
            Case mdl_khoi3Ds.Khoi3dBeTongLot
                Return String.Format("Dài = {0}, Rộng = {1}, Dày = {2}", obj.L1, obj.L2, obj.H)

            Case mdl_khoi3Ds.Khoi3dMongDon
                ' Total length and width sum the three segments, e.g. L1 = 500, L2 = 400, L3 = 500
                ' gives Dài = 1400. L2 and B2 are reused as the column neck size.
                Return String.Format("Dài = {0}, Rộng = {1}, Dày đế móng = {2}, Dày cánh móng = {3}, Cao cổ cột H = {4}, Rộng cổ cột cạnh L = {5}, Rộng cổ cột cạnh B = {6}",
                                    obj.L1 + obj.L2 + obj.L3, obj.B1 + obj.B2 + obj.B3, obj.H1, obj.H2, obj.H3, obj.L2, obj.B2)

            Case mdl_khoi3Ds.Khoi3dMongBang
                ' Same sums as the single footing, but here the beam width B2 is listed before the
                ' length L2.
                Return String.Format("Dài = {0}, Rộng = {1}, Dày đế móng = {2}, Dày cánh móng = {3}, Cao dầm móng H = {4}, Rộng dầm móng cạnh B = {5}, Dài dầm móng cạnh L = {6}",
                                    obj.L1 + obj.L2 + obj.L3, obj.B1 + obj.B2 + obj.B3, obj.H1, obj.H2, obj.H3, obj.B2, obj.L2)

            Case mdl_khoi3Ds.Khoi3dMongCocVuong
                Return String.Format("Dài = {0}, Rộng = {1}, Cao móng = {2}", obj.L1, obj.L2, obj.H)

            Case mdl_khoi3Ds.Khoi3dMongCoc5Canh
                Return String.Format("Dài = {0}, Rộng = {1}, Cao móng = {2}, (1 góc vuông vát bởi 2 cạnh dài V1 = {3} và V2 = {4})", obj.L1, obj.L2, obj.H, obj.V1, obj.V2)

            Case mdl_khoi3Ds.Khoi3dMongCoc6Canh
                Return String.Format("Dài = {0}, Rộng = {1}, Cao móng = {2}, (2 góc vuông vát bởi 2 cặp cạnh dài V1 = {3}, V2 = {4} và V3 = {5}, V4 = {6})", obj.L1, obj.L2, obj.H, obj.V1, obj.V2, obj.V3, obj.V4)

            Case mdl_khoi3Ds.Khoi3dCoCot
                Return String.Format("Dài = {0}, Rộng = {1}, Cao = {2}", obj.L1, obj.L2, obj.H)

            Case mdl_khoi3Ds.Khoi3dGiang
                Return String.Format("Rộng giằng B = {0}, Cao giằng = {1}, Dài giằng L = {2}", obj.L1, obj.H, obj.L2)

            Case mdl_khoi3Ds.Khoi3dCotVuong
                Return String.Format("Rộng cột cạnh B = {0}, Rộng cột cạnh L = {1}, Cao cột = {2}", obj.L1, obj.L2, obj.H)

            Case mdl_khoi3Ds.Khoi3dLanhTo
                Return String.Format("Rộng lanh tô B = {0}, Cao lanh tô H = {1}, Dài lanh tô L = {2}", obj.L1, obj.H, obj.L2)

            Case mdl_khoi3Ds.Khoi3dDam
                Return String.Format("Rộng dầm B = {0}, Cao dầm H = {1}, Dài dầm L = {2}", obj.L1, obj.H, obj.L2)

            Case mdl_khoi3Ds.Khoi3dSan
                Return String.Format("Rộng sàn cạnh B = {0}, Rộng sàn cạnh L = {1}, Dày sàn = {2}", obj.L1, obj.L2, obj.H)

            Case mdl_khoi3Ds.Khoi3dGach
                Return String.Format("Rộng tường xây gạch B = {0}, Cao tường xây gạch = {1}, Dài tường gạch L = {2}", obj.L1, obj.H, obj.L2)

            Case mdl_khoi3Ds.Khoi3dDa
                Return String.Format("Rộng móng xây đá B = {0}, Cao móng xây đá = {1}, Dài móng đá L = {2}", obj.L1, obj.H, obj.L2)

            ' Element types without their own case show only L1, L2 and H.
            Case Else
                Return $"Dài L1={obj.L1}, rộng L2={obj.L2}, cao H={obj.H}"
        End Select
    End Function

    ''' <summary>
    ''' The project data that the quantity chat's save button writes (ReadAndExport3DBlocks).
    ''' Returns Nothing when the file is missing or blank, so callers must handle that case. Read or
    ''' parse errors are rethrown as a new Exception carrying only the message. Return_App_Path must
    ''' end with a path separator, because the folder name is appended to it directly.
    ''' </summary>
    Public Function Doc_Json() As JToken
        Try
            ' 1. Đường dẫn file JSON
            Dim filePath As String = Return_App_Path() & "Data\VALLAVAN_Project.json"

            ' 2. Kiểm tra file tồn tại
            If Not IO.File.Exists(filePath) Then
                Return Nothing
            End If

            ' 3. Đọc nội dung file
            Dim jsonContent As String = IO.File.ReadAllText(filePath, System.Text.Encoding.UTF8)
            If String.IsNullOrWhiteSpace(jsonContent) Then
                Return Nothing
            End If

            ' 4. Parse JSON thành JToken
            Dim json As JToken = JToken.Parse(jsonContent)

            ' 5. Trả JToken
            Return json

        Catch ex As Exception
            ' Thông báo lỗi rõ ràng
            Throw New Exception("Lỗi khi đọc file JSON: " & ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' Sends the question, the project text and the contents of the project JSON file in one POST.
    ''' Every failure comes back as a message string instead of an exception, so callers can tell
    ''' errors apart only by their text. This includes a file root that is not an object, which
    ''' makes the cast throw, and a reply that is not JSON. The TLS setting below is process-wide
    ''' and applies to every later request in the AutoCAD process.
    ''' </summary>
    Public Function CallN8N_FromFile(userQuestion As String, ThongTinDuAn As String) As String
        Try
            ' 1. Bắt buộc dùng TLS 1.2
            ServicePointManager.SecurityProtocol = SecurityProtocolType.Tls12

            ' 2. URL Webhook n8n
            Dim n8nWebhookUrl As String = My.Settings.WebhookBaseUrl & "YOUR_PROJECT_CHAT_WEBHOOK_ID"

            ' 3. Đọc dữ liệu dự án từ file JSON
            Dim userdata As JObject = CType(Doc_Json(), JObject)

            ' 4. Payload gồm câu hỏi và nội dung JSON từ file
            Dim payloadObj As New JObject()
            payloadObj("user_question") = userQuestion
            payloadObj("data") = userdata
            payloadObj("DuAn") = ThongTinDuAn

            Dim postData As String = payloadObj.ToString()

            ' 4. Khởi tạo Request
            Dim request As HttpWebRequest = CType(WebRequest.Create(n8nWebhookUrl), HttpWebRequest)
            request.Method = "POST"
            request.ContentType = "application/json"
            ' Timeout bounds the wait for the request stream and the response. ReadWriteTimeout
            ' separately bounds reading the reply body.
            request.Timeout = 60000  ' Tăng lên 60 giây cho chắc
            request.ReadWriteTimeout = 60000

            ' 5. Ghi dữ liệu vào luồng gửi đi
            Using streamWriter As Stream = request.GetRequestStream()
                Dim byteArray As Byte() = Encoding.UTF8.GetBytes(postData)
                streamWriter.Write(byteArray, 0, byteArray.Length)
            End Using

            ' 6. Xử lý phản hồi từ n8n
            Using response As HttpWebResponse = CType(request.GetResponse(), HttpWebResponse)
                Using reader As New StreamReader(response.GetResponseStream())
                    Dim responseText As String = reader.ReadToEnd()

                    ' Phân tích JSON trả về
                    Dim jsonResponse As JToken = JToken.Parse(responseText)
                    ' A missing or empty "answer" returns the whole raw reply, so error texts from
                    ' the workflow still reach the user.
                    Dim answerToken = jsonResponse.SelectToken("answer")?.ToString()

                    ' Kiểm tra xem có chứa trường "answer" không
                    If String.IsNullOrEmpty(answerToken) Then
                        ' Nếu n8n trả về thẳng chuỗi lỗi hoặc JSON tự do, hiển thị thô cho debug
                        Return responseText.Replace(vbLf, vbCrLf)
                    End If

                    ' Chuyển xuống dòng về chuẩn Windows (\r\n)
                    Return answerToken.Replace(vbLf, vbCrLf)
                End Using
            End Using

        Catch ex As Exception
            Return "Lỗi kết nối n8n: " & ex.Message
        End Try
    End Function

    Public Function CallN8N(noidung As String, isTieuChuan As Boolean, isDinhMuc As Boolean) As String
        Try
            ' 1. Bắt buộc dùng TLS 1.2
            ServicePointManager.SecurityProtocol = SecurityProtocolType.Tls12

            ' 2. URL Webhook n8n
            Dim n8nWebhookUrl As String = My.Settings.WebhookBaseUrl & "chathuongdan_sxcad"

            ' When both flags are set, isTieuChuan wins and the norms webhook is not used.
            If isTieuChuan Then
                n8nWebhookUrl = My.Settings.WebhookBaseUrl & "YOUR_STANDARDS_WEBHOOK_ID"
            ElseIf isDinhMuc Then
                n8nWebhookUrl = My.Settings.WebhookBaseUrl & "YOUR_NORMS_WEBHOOK_ID"
            Else
                n8nWebhookUrl = My.Settings.WebhookBaseUrl & "chathuongdan_sxcad"
            End If

            ' 3. Payload đơn giản chỉ chứa câu hỏi
            Dim payloadObj As New JObject()
            payloadObj("name") = noidung
            Dim postData As String = payloadObj.ToString()

            ' 4. Khởi tạo Request
            Dim request As HttpWebRequest = CType(WebRequest.Create(n8nWebhookUrl), HttpWebRequest)
            request.Method = "POST"
            request.ContentType = "application/json"
            request.Timeout = 30000  ' 30 giây

            ' 5. Ghi dữ liệu vào luồng gửi đi
            Using streamWriter As Stream = request.GetRequestStream()
                Dim byteArray As Byte() = Encoding.UTF8.GetBytes(postData)
                streamWriter.Write(byteArray, 0, byteArray.Length)
            End Using

            ' 6. Xử lý phản hồi từ n8n
            Using response As HttpWebResponse = CType(request.GetResponse(), HttpWebResponse)
                Using reader As New StreamReader(response.GetResponseStream())
                    Dim json As String = reader.ReadToEnd()

                    If String.IsNullOrEmpty(json) Then
                        Return "Lỗi: Server không trả về dữ liệu."
                    End If

                    ' A reply that is valid JSON but not an object, or not JSON at all, throws
                    ' here and ends in the "Lỗi xử lý" branch. An HTTP error status instead throws
                    ' WebException at GetResponse and ends in "Lỗi kết nối".
                    Dim root As JObject = JObject.Parse(json)

                    ' Chỉ cần lấy nội dung tại Key "answer"
                    If root("answer") IsNot Nothing Then
                        ' ToString of a string token gives its text without quotes. An object or
                        ' array answer comes back as JSON text.
                        Dim res = root("answer").ToString()

                        ' Chuyển xuống dòng chuẩn Windows trong AutoCAD để hiển thị đẹp hơn
                        Return res.Replace(vbLf, vbCrLf).Trim()
                    End If

                    ' Nếu không thấy "answer", trả về thông báo lỗi
                    Return "Lỗi: Không tìm thấy nội dung trả lời."
                End Using
            End Using

        Catch ex As WebException
            Return "Lỗi kết nối: " & ex.Message
        Catch ex As Exception
            Return "Lỗi xử lý: " & ex.Message
        End Try
    End Function

    ''' <summary>
    ''' Same request and reply handling as CallN8N, sending the text under the key "name" to the
    ''' translation webhook. Every failure starts with "Lỗi", which the translate commands test
    ''' before they change a text.
    ''' </summary>
    Public Function DichVanBan(noidung As String) As String
        Try
            ' 1. Bắt buộc dùng TLS 1.2
            ServicePointManager.SecurityProtocol = SecurityProtocolType.Tls12

            ' 2. URL Webhook n8n
            Dim n8nWebhookUrl As String = My.Settings.WebhookBaseUrl & "YOUR_TRANSLATE_WEBHOOK_ID"

            ' 3. Payload đơn giản chỉ chứa nội dung
            Dim payloadObj As New JObject()
            payloadObj("name") = noidung
            Dim postData As String = payloadObj.ToString()

            ' 4. Khởi tạo Request
            Dim request As HttpWebRequest = CType(WebRequest.Create(n8nWebhookUrl), HttpWebRequest)
            request.Method = "POST"
            request.ContentType = "application/json"
            request.Timeout = 30000  ' 30 giây

            ' 5. Ghi dữ liệu vào luồng gửi đi
            Using streamWriter As Stream = request.GetRequestStream()
                Dim byteArray As Byte() = Encoding.UTF8.GetBytes(postData)
                streamWriter.Write(byteArray, 0, byteArray.Length)
            End Using

            ' 6. Xử lý phản hồi từ n8n
            Using response As HttpWebResponse = CType(request.GetResponse(), HttpWebResponse)
                Using reader As New StreamReader(response.GetResponseStream())
                    Dim json As String = reader.ReadToEnd()

                    If String.IsNullOrEmpty(json) Then
                        Return "Lỗi: Server không trả về dữ liệu."
                    End If

                    Dim root As JObject = JObject.Parse(json)

                    ' Chỉ cần lấy nội dung tại Key "answer"
                    If root("answer") IsNot Nothing Then
                        Dim res = root("answer").ToString()

                        ' Chuyển xuống dòng chuẩn Windows trong AutoCAD để hiển thị đẹp hơn
                        Return res.Replace(vbLf, vbCrLf).Trim()
                    End If

                    ' Nếu không thấy "answer", trả về thông báo lỗi
                    Return "Lỗi: Không tìm thấy nội dung trả lời."
                End Using
            End Using

        Catch ex As WebException
            Return "Lỗi kết nối: " & ex.Message
        Catch ex As Exception
            Return "Lỗi xử lý: " & ex.Message
        End Try
    End Function

End Module

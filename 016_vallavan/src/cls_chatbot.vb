' Translates selected TEXT and MTEXT entities by sending each one's string to
' mdl_webhook_chatbot.DichVanBan and writing the reply back, inside one transaction per command.
' DICHE always asks for English and stores the reply unchanged. DIC_VALLAVAN takes the target
' language and an uppercase option from the shared chat view in MyCommands_chat, cleans the reply,
' moves entities off legacy-font styles onto a generated Arial style, and uppercases if asked.
' Replies starting with "Lỗi" leave the entity untouched, and any exception aborts the transaction
' so none of that run's changes persist. The three private helpers serve only DIC_VALLAVAN.
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Runtime
Imports System.Text.RegularExpressions
Imports System.IO

Public Class cls_chatbot

    ''' <summary>
    ''' Null or empty input gives "".
    ''' </summary>
    Private Function CleanAndConvertToUnicode(input As String) As String
        ' 1. Loại bỏ khoảng trắng và dấu ngoặc kép nếu có
        If String.IsNullOrEmpty(input) Then Return ""
        Dim res As String = input.Trim()
        ' Only one pair is removed, and only when both ends carry a quote: "abc" becomes abc,
        ' while "abc stays as it is.
        If res.StartsWith("""") AndAlso res.EndsWith("""") Then
            res = res.Substring(1, res.Length - 2)
        End If

        ' 2. Chuyển đổi Unicode Escapes (\u0110\u1EA1 -> Đạ)
        ' Ví dụ \u0110 -> Đ
        Try
            res = Regex.Replace(res, "\\u([0-9A-Fa-f]{4})", Function(m) ChrW(Convert.ToInt32(m.Groups(1).Value, 16)).ToString())
        Catch
            ' Nếu lỗi Unescape thì bỏ qua
        End Try

        Return res
    End Function

    ''' <summary>
    ''' Group 1 matches MText format codes and braces: a backslash plus one of the listed letters up
    ''' to its semicolon, a \U+XXXX escape, or a backslash with any single character. Group 2
    ''' matches plain text runs, and only these are uppercased. Example: {\fArial;abc}\Pdef becomes
    ''' {\fArial;ABC}\PDEF.
    ''' </summary>
    Private Function UpperMTextContents(contents As String) As String
        Return Regex.Replace(contents, "(\\(?:[ACcFfHQTWpS][^;]*;|U\+[0-9A-Fa-f]{4}|.)|[{}])|([^\\{}]+)",
                             Function(m) If(m.Groups(2).Success, m.Value.ToUpper(), m.Value))
    End Function

    ''' <summary>
    ''' The style name is built from the font, e.g. Arial gives AI_UNICODE_Arial with file
    ''' Arial.ttf. An existing style of that name is reused, so repeated runs add no duplicates.
    ''' </summary>
    Private Function GetOrCreateUnicodeStyle(db As Database, tr As Transaction, fontName As String) As ObjectId
        Dim tst As TextStyleTable = tr.GetObject(db.TextStyleTableId, OpenMode.ForRead)
        Dim styleName As String = "AI_UNICODE_" & fontName

        If tst.Has(styleName) Then
            Return tst(styleName)
        Else
            ' Adding a record needs the table open for write.
            tst.UpgradeOpen()
            Dim tstr As New TextStyleTableRecord()
            tstr.Name = styleName
            tstr.FileName = fontName & ".ttf"

            Dim id As ObjectId = tst.Add(tstr)
            ' Registering the record ties it to the caller's transaction, so it is kept only if
            ' that transaction commits.
            tr.AddNewlyCreatedDBObject(tstr, True)
            Return id
        End If
    End Function

    <CommandMethod("DICHE")>
    Public Sub TranslateTextWithAI_E()
        Dim doc = Application.DocumentManager.MdiActiveDocument
        Dim db = doc.Database
        Dim ed = doc.Editor
        ' The document is locked before the selection prompt, and the lock is held for the whole
        ' loop and all the webhook calls.
        Using docLock As DocumentLock = doc.LockDocument()
            Dim filter = New SelectionFilter({New TypedValue(DxfCode.Start, "TEXT,MTEXT")})
            Dim res = ed.GetSelection(filter)
            If res.Status <> PromptStatus.OK Then Exit Sub
            ed.WriteMessage(vbLf & "Đang gửi dữ liệu sang AI để dịch...")
            Using tr = db.TransactionManager.StartTransaction()
                Try
                    ' Each entity is opened read-only and upgraded only when an accepted reply
                    ' will be written.
                    For Each selId As ObjectId In res.Value.GetObjectIds()
                        Dim ent = TryCast(tr.GetObject(selId, OpenMode.ForRead), Entity)
                        Dim txt As String = ""
                        Dim isMText As Boolean = False
                        If TypeOf ent Is DBText Then
                            txt = CType(ent, DBText).TextString
                        ElseIf TypeOf ent Is MText Then
                            txt = CType(ent, MText).Contents
                            isMText = True
                        End If

                        ' Empty strings are skipped without a webhook call.
                        If Not String.IsNullOrEmpty(txt) Then
                            Dim promptContent As String = "Dịch đoạn văn bản kỹ thuật xây dựng này sang tiếng Anh, chỉ trả về nội dung đã dịch không viết gì thêm: " & txt
                            ' .Result blocks until the reply arrives, so the entities are
                            ' translated one at a time, in selection order.
                            Dim result As String = Task.Run(Function() mdl_webhook_chatbot.DichVanBan(promptContent)).Result
                            ' A reply starting with "Lỗi" counts as an error, and the entity is
                            ' left unchanged.
                            If Not result.StartsWith("Lỗi") Then
                                ent.UpgradeOpen()
                                If TypeOf ent Is DBText Then
                                    ' MText contents are sent with their format codes, and the
                                    ' reply replaces them unchanged.
                                    CType(ent, DBText).TextString = result
                                ElseIf TypeOf ent Is MText Then
                                    CType(ent, MText).Contents = result
                                End If
                                ed.WriteMessage(vbLf & "Đã dịch: " & txt & " -> " & result)
                            Else
                                ed.WriteMessage(vbLf & result)
                            End If
                        End If
                    Next
                    ' The commit comes only after the whole loop, so an exception on any entity
                    ' discards the earlier translations too.
                    tr.Commit()
                    ed.WriteMessage(vbLf & "Hoàn thành dịch thuật AI.")
                Catch ex As System.Exception
                    ed.WriteMessage(vbLf & "Lỗi hệ thống: " & ex.Message)
                    tr.Abort()
                End Try
            End Using
        End Using
    End Sub

    ' --- Hàm Dịch văn bản ---
    <CommandMethod("DIC_VALLAVAN")>
    Public Sub TranslateTextWithAI_V()
        Dim doc = Application.DocumentManager.MdiActiveDocument
        Dim db = doc.Database
        Dim ed = doc.Editor

        ' Lấy cài đặt từ UI
        Dim targetLang = MyCommands_chat._ChatbotWPF.ngonNgudich.Text
        Dim isUpperCase = MyCommands_chat._ChatbotWPF.CcoChuHoa.IsChecked.Value

        ' 1. Chọn đối tượng
        Dim filter = New SelectionFilter({New TypedValue(DxfCode.Start, "TEXT,MTEXT")})
        Dim res = ed.GetSelection(filter)
        If res.Status <> PromptStatus.OK Then Exit Sub

        ' Unlike DICHE, the selection is made before the document is locked.
        Using docLock As DocumentLock = doc.LockDocument()
            Using tr = db.TransactionManager.StartTransaction()
                Try
                    ' Đảm bảo có Style Unicode
                    Dim unicodeStyleId = GetOrCreateUnicodeStyle(db, tr, "Arial")

                    For Each selId As ObjectId In res.Value.GetObjectIds()
                        Dim ent = TryCast(tr.GetObject(selId, OpenMode.ForRead), Entity)
                        Dim txt As String = ""

                        ' Lấy nội dung
                        If TypeOf ent Is DBText Then txt = CType(ent, DBText).TextString
                        ' An entity is either DBText or MText, so at most one of these assignments
                        ' runs.
                        If TypeOf ent Is MText Then txt = CType(ent, MText).Contents

                        ' Continue skips the webhook call for empty text.
                        If String.IsNullOrEmpty(txt) Then Continue For

                        ' --- GỌI WEBHOOK DỊCH THUẬT ---
                        ' Prompt ngắn gọn để tiết kiệm token và tập trung vào ý nghĩa
                        Dim promptContent As String = $"Dịch đoạn văn bản kỹ thuật xây dựng này sang {targetLang} Unicode. " &
                                                  "Chỉ trả về nội dung đã dịch, không giải thích gì thêm. " &
                                                  $"Nội dung: ""{txt}"""

                        ' This blocks on each reply in turn. Because the prompt wraps the text in
                        ' quotes, a quoted reply is unwrapped by CleanAndConvertToUnicode.
                        Dim translatedText As String = Task.Run(Function() mdl_webhook_chatbot.DichVanBan(promptContent)).Result

                        ' --- XỬ LÝ KẾT QUẢ ---
                        Dim finalText = CleanAndConvertToUnicode(translatedText)

                        ' The check runs on the cleaned text, so a quoted reply such as "Lỗi ..."
                        ' is still treated as an error. Unlike DICHE, no message is written for
                        ' it.
                        If Not finalText.StartsWith("Lỗi") Then
                            ent.UpgradeOpen()

                            ' 1. Xử lý Font: Nếu font hiện tại có vẻ là Font cũ (VNI/TCVN), chuyển sang Unicode Style
                            Dim currentStyleId = ObjectId.Null
                            If TypeOf ent Is DBText Then currentStyleId = CType(ent, DBText).TextStyleId
                            If TypeOf ent Is MText Then currentStyleId = CType(ent, MText).TextStyleId

                            If Not currentStyleId.IsNull Then
                                ' The file name and typeface are lowercased first. A style is
                                ' swapped when either contains .vn or vni, or when the file ends
                                ' in .shx; e.g. romans.shx is swapped, while arial.ttf with
                                ' typeface Arial is kept.
                                Dim currentStyle = CType(tr.GetObject(currentStyleId, OpenMode.ForRead), TextStyleTableRecord)
                                ' Kiểm tra tên file font hoặc tên style cũ
                                If currentStyle.FileName.ToLower().Contains(".vn") OrElse
                               currentStyle.FileName.ToLower().Contains("vni") OrElse
                               currentStyle.Font.TypeFace.ToLower().Contains(".vn") OrElse
                               currentStyle.Font.TypeFace.ToLower().Contains("vni") OrElse
                               currentStyle.FileName.ToLower().EndsWith(".shx") Then

                                    ' Chuyển về Style Unicode (Arial hoặc font hệ thống)
                                    If TypeOf ent Is DBText Then CType(ent, DBText).TextStyleId = unicodeStyleId
                                    If TypeOf ent Is MText Then CType(ent, MText).TextStyleId = unicodeStyleId
                                    ed.WriteMessage(vbLf & "Đã chuyển sang font Unicode.")
                                End If
                            End If

                            ' 2. Ghi nội dung mới (Áp dụng UpperCase nếu có)
                            If TypeOf ent Is DBText Then
                                ' DBText has no inline codes, so the whole string is uppercased.
                                CType(ent, DBText).TextString = If(isUpperCase, finalText.ToUpper(), finalText)
                            ElseIf TypeOf ent Is MText Then
                                ' MText goes through UpperMTextContents so that format codes such
                                ' as \P keep their letters while the visible text is uppercased.
                                CType(ent, MText).Contents = If(isUpperCase, UpperMTextContents(finalText), finalText)
                            End If
                            ed.WriteMessage(vbLf & "Đã dịch thành công: " & finalText)
                        End If
                    Next

                    ' Only this commit keeps the text changes, style swaps and any newly created
                    ' style; the Catch aborts all of them together.
                    tr.Commit()
                    ed.WriteMessage(vbLf & "Hoàn thành!")
                Catch ex As System.Exception
                    ed.WriteMessage(vbLf & "Lỗi: " & ex.Message)
                    tr.Abort()
                End Try
            End Using
        End Using
    End Sub
End Class

' Connects the WPF window to a 3D view hosted in WebView2. Messages from the page arrive as JSON
' in OnWebMessage, which dispatches on the "action" field and changes the shared model state
' (_grid, _members, _slabCells). It then calls Send3DModel to post a freshly serialized model back
' to the page. Model-changing actions call PushUndo first, so the "undo" action can pop a JSON
' snapshot and restore grid, members and slab cells. AutoRestoreState reloads the same kind of
' JSON from AutoSavePath. Every outbound post first checks _webReady, which only the page's
' "ready" message sets, and the highlight methods send small action objects without touching the
' model.
Imports System.IO
Imports System.Text
Imports System.Windows.Interop
Imports Microsoft.Web.WebView2.Core
Imports Newtonsoft.Json
Imports Newtonsoft.Json.Linq
Imports vallavan.KHUNG_BTCT_3D

Partial Public Class KHUNG_BTCT_3D_WPF
    Inherits System.Windows.Window


    ''' <summary>
    ''' Rebuilds the model from the autosave JSON. Any exception ends the restore silently, and
    ''' fields assigned before the failure keep their new values.
    ''' </summary>
    Private Sub AutoRestoreState()
        ' With no autosave file, the current in-memory model is left unchanged.
        If Not System.IO.File.Exists(AutoSavePath) Then Return
        Try
            Dim json As String = System.IO.File.ReadAllText(AutoSavePath, System.Text.Encoding.UTF8)
            Dim root As JObject = JObject.Parse(json)
            _grid = JsonConvert.DeserializeObject(Of GridSystem)(root("grid").ToString())
            _members = JsonConvert.DeserializeObject(Of MemberCollection)(root("members").ToString())
            ' The slabCells, foundations and hiddenFoundations keys are optional. When one is
            ' absent, the matching field keeps its current value, unlike undo, which replaces slab
            ' cells with an empty collection.
            If root("slabCells") IsNot Nothing Then
                _slabCells = JsonConvert.DeserializeObject(Of SlabCellCollection)(root("slabCells").ToString())
            End If

            If root("foundations") IsNot Nothing Then
                _foundations = JsonConvert.DeserializeObject(Of Dictionary(Of String, PilecapDesignData))(root("foundations").ToString())
            End If

            If root("hiddenFoundations") IsNot Nothing Then
                Dim hiddenList = JsonConvert.DeserializeObject(Of List(Of String))(root("hiddenFoundations").ToString())
                ' Building a HashSet from the list drops duplicate keys.
                _hiddenFoundations = New HashSet(Of String)(hiddenList)
            End If

            ' Refreshing runs only after every field is loaded, so the grids and the story list
            ' show the restored data together.
            RefreshAllGrids()
            RefreshStoryCombo()
            SetStatus("Đã khôi phục dữ liệu phiên trước")
        Catch
        End Try
    End Sub
    ''' <summary>
    ''' Handles every message posted by the 3D page. All branches share one Try, so a malformed
    ''' message is reported in the status bar instead of escaping the event handler.
    ''' </summary>
    Private Sub OnWebMessage(sender As Object, e As CoreWebView2WebMessageReceivedEventArgs)
        Dim json As String = e.WebMessageAsJson
        Try
            ' WebMessageAsJson gives a JSON object when the page posted an object, or a JSON
            ' string when it posted text. A string token is therefore parsed a second time to
            ' reach the object, and any other root type makes the CType throw into the Catch.
            Dim root As JToken = JToken.Parse(json)
            Dim obj As JObject
            If root.Type = JTokenType.String Then
                obj = JObject.Parse(root.Value(Of String)())
            Else
                obj = CType(root, JObject)
            End If

            ' A missing "action" yields Nothing, which matches no Case, so the message is ignored.
            Dim action As String = obj("action")?.ToString()

            ' ── Beta.1: lỗi JS ──────────────────────────────────────────────
            Select Case action
                ' JS errors are handled in their own Select and return early, so they never reach
                ' the model-changing branches.
                Case "jserror"
                    SetStatus("[JSErr] " & obj("msg")?.ToString())
                    Return
            End Select

            Select Case action
                Case "ready"
                    ' The flag must be set before Send3DModel, because Send3DModel returns
                    ' immediately while _webReady is False.
                    _webReady = True
                    SetStatus("3D sẵn sàng")
                    Send3DModel()

                Case "update"
                    ' The snapshot is pushed before the id lookup, so an unknown id still adds an
                    ' undo step.
                    PushUndo()
                    Dim memberId As String = obj("id")?.ToString()
                    Dim target As Member = _members.GetById(memberId)
                    If target IsNot Nothing Then
                        ' Each property is overwritten only when its key is present, so a message
                        ' carrying just "h" changes only H.
                        target.Name = If(obj("name")?.ToString(), target.Name)
                        target.B = If(obj("b") IsNot Nothing, CDbl(obj("b")), target.B)
                        target.H = If(obj("h") IsNot Nothing, CDbl(obj("h")), target.H)
                        target.OffsetB1 = If(obj("offsetB1") IsNot Nothing, CDbl(obj("offsetB1")), target.OffsetB1)
                        target.OffsetB1y = If(obj("offsetB1y") IsNot Nothing, CDbl(obj("offsetB1y")), target.OffsetB1y)
                        SetStatus($"✓ Đã lưu: {target.Name} (B={target.B} H={target.H})")
                        Send3DModel()
                    End If

            Case "updateMulti"
                PushUndo()
                Dim ids As List(Of String) = obj("ids")?.ToObject(Of List(Of String))()
                ' -1 marks a value that was not sent. Sizes apply only when greater than 0, and
                ' offsets when 0 or more, so an offset can be set to zero but B or H cannot.
                ' Example: {"ids":["a","b"],"h":500} sets H=500 on both members and leaves
                ' everything else.
                Dim b As Double = If(obj("b") IsNot Nothing, CDbl(obj("b")), -1)
                Dim h As Double = If(obj("h") IsNot Nothing, CDbl(obj("h")), -1)
                Dim offsetB1 As Double = If(obj("offsetB1") IsNot Nothing, CDbl(obj("offsetB1")), -1)
                Dim offsetB1y As Double = If(obj("offsetB1y") IsNot Nothing, CDbl(obj("offsetB1y")), -1)
                Dim cnt As Integer = 0
                If ids IsNot Nothing Then
                    For Each id In ids
                        Dim m As Member = _members.GetById(id)
                        If m IsNot Nothing Then
                            If b > 0 Then m.B = b
                            If h > 0 Then m.H = h
                            If offsetB1 >= 0 Then m.OffsetB1 = offsetB1
                            If offsetB1y >= 0 Then m.OffsetB1y = offsetB1y
                            ' The count includes every id that was found, even when no field
                            ' changed.
                            cnt += 1
                        End If
                    Next
                End If
                SetStatus($"✓ Đã lưu {cnt} cấu kiện")
                Send3DModel()

                Case "delete"
                    PushUndo()
                    Dim memberId As String = obj("id")?.ToString()
                    Dim target As Member = _members.GetById(memberId)
                    If target IsNot Nothing Then
                        ' Deletion only deactivates the member, so it stays in the collection and
                        ' undo snapshots still contain it.
                        target.IsActive = False
                        SetStatus($"✓ Đã xóa: {target.Name}")
                        Send3DModel()
                    End If

            Case "deleteMulti"
                PushUndo()
                Dim ids As List(Of String) = obj("ids")?.ToObject(Of List(Of String))()
                Dim cnt As Integer = 0
                If ids IsNot Nothing Then
                    For Each id In ids
                        Dim m As Member = _members.GetById(id)
                        ' Both statements after the colon belong to the single-line If, so the
                        ' count rises only for ids that were found.
                        If m IsNot Nothing Then m.IsActive = False : cnt += 1
                    Next
                End If
                SetStatus($"✓ Đã xóa {cnt} cấu kiện")
                Send3DModel()

            Case "updateSlab"
                PushUndo()
                    Dim slabId As String = obj("slabId")?.ToString()
                    ' Unlike "update", missing keys default to 0 and are still written. A message
                    ' with only thickness=120 also sets the cell's offset to 0.
                    Dim thickness As Double = If(obj("thickness") IsNot Nothing, CDbl(obj("thickness")), 0)
                    Dim slabOff As Double = If(obj("slabOffset") IsNot Nothing, CDbl(obj("slabOffset")), 0)
                    Dim cell As SlabCell = _slabCells.GetById(slabId)
                    If cell IsNot Nothing Then
                        cell.Thickness = thickness
                        cell.SlabOffset = slabOff
                        SetStatus($"✓ Ô sàn {slabId}: dày={thickness} chênh={slabOff} mm")
                        Send3DModel()
                    End If

            Case "deleteSlabs"
                PushUndo()
                Dim ids As List(Of String) = obj("ids")?.ToObject(Of List(Of String))()
                Dim cnt As Integer = 0
                If ids IsNot Nothing Then
                    For Each id In ids
                        Dim c As SlabCell = _slabCells.GetById(id)
                        If c IsNot Nothing Then c.IsActive = False : cnt += 1
                    Next
                End If
                SetStatus($"✓ Đã xóa {cnt} ô sàn")
                Send3DModel()

                Case "undo"
                    ' Undo restores grid, members and slab cells, but not foundations. It pushes
                    ' nothing itself, so popped steps cannot be redone. Send3DModel(True) passes
                    ' resetHidden on to BuildModelJson.
                    If _undoStack.Count > 0 Then
                        Dim snapshot As String = _undoStack.Pop()
                        Dim undoRoot As JObject = JObject.Parse(snapshot)
                        _grid = JsonConvert.DeserializeObject(Of GridSystem)(undoRoot("grid").ToString())
                        _members = JsonConvert.DeserializeObject(Of MemberCollection)(undoRoot("members").ToString())
                        If undoRoot("slabCells") IsNot Nothing Then
                            _slabCells = JsonConvert.DeserializeObject(Of SlabCellCollection)(undoRoot("slabCells").ToString())
                        Else
                            _slabCells = New SlabCellCollection()
                        End If
                        RefreshAllGrids()
                        Send3DModel(True)
                        SetStatus($"⟲ Đã hoàn tác — còn {_undoStack.Count} bước")
                    Else
                        SetStatus("Không có bước undo")
                    End If

                Case "imageCapture"
                    Dim b64 As String = obj("data")?.ToString()
                    ' The image is saved only when a save path is pending. Clearing the path
                    ' afterwards means a later capture with no new request is ignored.
                    If Not String.IsNullOrEmpty(b64) AndAlso Not String.IsNullOrEmpty(_pendingSaveImagePath) Then
                        SaveBase64Image(b64, _pendingSaveImagePath)
                        _pendingSaveImagePath = ""
                    End If

                Case "columnRightClick"
                    ' C.2 — right-click cột → mở bảng thép theo colKey
                    Dim axX As String = obj("axisIdX")?.ToString()
                    Dim axY As String = obj("axisIdY")?.ToString()
                    Dim colMemberId As String = obj("memberId")?.ToString()

                    ' Lấy số đồng nhất từ JS
                    Dim qty As Integer = 1
                    ' TryParse writes 0 into qty when parsing fails, so "abc" gives 0 and the
                    ' clamp below turns it into 1.
                    Integer.TryParse(obj("quantity")?.ToString(), qty)
                    If qty < 1 Then qty = 1

                    ' The axis pair takes priority. Without it, FREE_ members, which are placed by
                    ' absolute position, get a key from rounded coordinates: posX1 1234.6 and
                    ' posY1 -50.2 give "OBL:1235_-50". Other members get their key from
                    ' DeriveObliqueColKey.
                    If Not String.IsNullOrEmpty(axX) AndAlso Not String.IsNullOrEmpty(axY) Then
                        ShowSteelColumnListForm(axX, axY, qty)
                    ElseIf Not String.IsNullOrEmpty(colMemberId) Then
                        Dim derivedKey As String = ""
                        If colMemberId.StartsWith("FREE_") Then
                            Dim cx As Double = 0, cy As Double = 0
                            Double.TryParse(obj("posX1")?.ToString(), cx)
                            Double.TryParse(obj("posY1")?.ToString(), cy)
                            derivedKey = "OBL:" & CInt(cx) & "_" & CInt(cy)
                        Else
                            derivedKey = DeriveObliqueColKey(colMemberId)
                        End If
                        If Not String.IsNullOrEmpty(derivedKey) Then
                            ShowSteelColumnListFormByKey(derivedKey, qty)
                        End If
                    End If

                Case "beamRightClick"
                    ' C.2 — right-click dầm → mở bảng thép theo beamKey
                    Dim beamMemberId As String = obj("memberId")?.ToString()
                    Dim axPerp As String = obj("axisIdPerp")?.ToString()
                    Dim storyIdB As String = obj("storyId")?.ToString()

                    ' Any of the three inputs may be Nothing when the page omits it, and they are
                    ' passed to DeriveBeamKey as they are.
                    Dim beamKey As String = DeriveBeamKey(beamMemberId, axPerp, storyIdB)
                    ShowBeamSteelForm(beamKey)

                Case "foundationRightClick"
                    ' Right-click đài → mở bảng pilecap (Đ3)
                    Dim colKey As String = obj("colKey")?.ToString()
                    If Not String.IsNullOrEmpty(colKey) Then
                        ShowPilecapListForm(colKey)
                    End If

                Case "deleteFoundation"
                    ' Xóa đài theo colKey
                    Dim colKey As String = obj("colKey")?.ToString()
                    If Not String.IsNullOrEmpty(colKey) Then
                        DeleteFoundationDesign(colKey)
                    End If

                Case "addMember"
                    Dim memberKind As String = obj("memberType")?.ToString()
                    Dim x1 As Double = 0, y1 As Double = 0, x2 As Double = 0, y2 As Double = 0
                    Double.TryParse(obj("x1")?.ToString(), x1)
                    Double.TryParse(obj("y1")?.ToString(), y1)
                    Double.TryParse(obj("x2")?.ToString(), x2)
                    Double.TryParse(obj("y2")?.ToString(), y2)
                    ' Đọc storyId từ JS thay vì dựa hoàn toàn vào cao độ hover
                    Dim jsStoryId As String = obj("storyId")?.ToString()
                    ' Without a story id or a loaded grid, nothing is added and no undo step is
                    ' pushed.
                    If Not String.IsNullOrEmpty(jsStoryId) AndAlso _grid IsNot Nothing Then
                        Dim newM As New Member()
                        newM.UseAbsolutePos = True
                        newM.IsActive = True
                        Dim targetStoryId As String = jsStoryId
                        newM.StoryId = targetStoryId
                        Dim matchAxZ = _grid.AxesZ.FirstOrDefault(Function(a) a.Name = targetStoryId)
                        ' The story number comes from the matching Z axis name with leading 'T'
                        ' characters removed, so "T3" gives "3". When no axis matches, the raw
                        ' story id is used.
                        Dim zNum As String = If(matchAxZ IsNot Nothing, matchAxZ.Name.TrimStart("T"c), targetStoryId)
                        If memberKind = "column" Then
                            newM.Type = MemberType.Column
                            newM.PosX1 = x1
                            newM.PosY1 = y1
                            Dim colBRaw As Double = 0, colHRaw As Double = 0
                            Double.TryParse(txt_ZColB.Text, colBRaw)
                            Double.TryParse(txt_ZColH.Text, colHRaw)
                            ' Sizes come from the input boxes and fall back to 300×300 for columns
                            ' (220×300 for beams) when a box is empty, unparsable or not positive.
                            newM.B = If(colBRaw > 0, colBRaw, 300)
                            newM.H = If(colHRaw > 0, colHRaw, 300)
                            ' The index counts every member already on the story, of any type and
                            ' including inactive ones, plus one. With four existing members on
                            ' "T3", the result is "FREE_C_T3_005".
                            Dim idxAbs As Integer = _members.Members.Where(Function(m) m.StoryId = targetStoryId).Count + 1
                            newM.Id = $"FREE_C_{targetStoryId}_{idxAbs.ToString("000")}"
                            newM.Name = $"C{zNum}-{idxAbs}*"
                        ElseIf memberKind = "beam" Then
                            newM.Type = MemberType.Beam
                            newM.PosX1 = x1
                            newM.PosY1 = y1
                            newM.PosX2 = x2
                            newM.PosY2 = y2
                            Dim beamBRaw As Double = 0, beamHRaw As Double = 0
                            Double.TryParse(txt_YBeamB.Text, beamBRaw)
                            Double.TryParse(txt_YBeamH.Text, beamHRaw)
                            newM.B = If(beamBRaw > 0, beamBRaw, 220)
                            newM.H = If(beamHRaw > 0, beamHRaw, 300)
                            ' A beam starts with OffsetB1 at half its width, for example 110 for
                            ' B=220.
                            newM.OffsetB1 = newM.B / 2
                            Dim idxAbs As Integer = _members.Members.Where(Function(m) m.StoryId = targetStoryId).Count + 1
                            newM.Id = $"FREE_D_{targetStoryId}_{idxAbs.ToString("000")}"
                            newM.Name = $"D{zNum}-{idxAbs}*"
                        End If

                        ' PushUndo runs before Add, so the snapshot excludes the new member.
                        ' AutoGenerateMembers then works on the updated list.
                        PushUndo()
                        _members.Members.Add(newM)
                        AutoGenerateMembers()
                        Send3DModel()
                        SetStatus($"✓ Đã thêm: {newM.Name}")
                    End If

                Case "exitDrawMode"
                    SetDrawModeButtonState("")

                Case "moveMemberRequest"
                    Dim moveMemberId As String = obj("memberId")?.ToString()
                    ShowMoveFreehandMemberDialog(moveMemberId)
            End Select
        Catch ex As Exception
            ' Changes made before the exception, including any pushed undo step, remain in place.
            SetStatus("Lỗi message: " & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Posts the whole model as one compact JSON string. The info label is updated only when the
    ''' post succeeds, and failures appear in the status bar.
    ''' </summary>
    Private Sub Send3DModel(Optional resetHidden As Boolean = False)
        If Not _webReady Then Return
        Try
            Dim modelObj As Object = BuildModelJson(resetHidden)

            Dim jsonString As String = JsonConvert.SerializeObject(modelObj, Formatting.None)
            webView3D.CoreWebView2.PostWebMessageAsString(jsonString)
            UpdateModelInfoLabel()
        Catch ex As Exception
            SetStatus("Lỗi gửi 3D: " & ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Send failures are swallowed, so highlighting never interrupts the caller.
    ''' </summary>
    Public Sub HighlightStory(storyId As String)
        ' Gửi lệnh highlight tầng xuống 3D WebView
        If Not _webReady Then Return
        Try
            Dim msg As String = JsonConvert.SerializeObject(New With {.action = "highlightStory", .storyId = storyId})
            webView3D.CoreWebView2.PostWebMessageAsString(msg)
        Catch
        End Try
    End Sub
    ' Highlight nhieu dam dong thoi
    Public Sub HighlightBeam(memberIds As List(Of String))
        If Not _webReady Then Return
        Try
            ' The anonymous object serializes to {"action":"highlightBeam","memberIds":[...]}, the
            ' same action-keyed shape the page sends back.
            Dim msg As String = JsonConvert.SerializeObject(New With {.action = "highlightBeam", .memberIds = memberIds})
            webView3D.CoreWebView2.PostWebMessageAsString(msg)
        Catch
        End Try
    End Sub

    ' Highlight cac cot theo colKey
    Public Sub HighlightColumn(colKey As String)
        If Not _webReady Then Return
        Try
            ' Column ids are resolved from the key against the current members and grid, so the
            ' result reflects the latest edits.
            Dim cols As List(Of Member) = SteelColumnBridge.GetStoryColsByKey(_members, _grid, colKey)
            Dim memberIds As List(Of String) = cols.Select(Function(m) m.Id).ToList()
            Dim msg As String = JsonConvert.SerializeObject(New With {.action = "highlightColumn", .memberIds = memberIds})
            webView3D.CoreWebView2.PostWebMessageAsString(msg)
        Catch
        End Try
    End Sub


End Class

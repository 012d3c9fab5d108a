' Restores the model from the autosave file, applies edits that the WebView2 3D view posts from
' JavaScript, and sends the rebuilt model and highlight commands back to that view. Inbound
' messages go through OnWebMessage, which parses the JSON, dispatches on its "action" field, edits
' _members, _slabCells or _grid, and then calls Send3DModel to re-serialize the whole model and
' post it. All outbound sends check _webReady, which is set only when the page posts "ready", so
' anything sent before then is dropped rather than queued. The undo stack holds JSON snapshots
' whose "grid", "members" and "slabCells" keys have the same layout that AutoRestoreState reads
' from disk.
Imports System.IO
Imports Microsoft.Web.WebView2.Core
Imports Newtonsoft.Json
Imports Newtonsoft.Json.Linq

Partial Public Class KHUNG_BTCT_3D_WPF
    Inherits System.Windows.Window

    ' ============================================================
    '  THÀNH VIÊN CHÍNH
    ' ============================================================


    ' ============================================================
    '  RESTORE
    ' ============================================================

    Private Sub AutoRestoreState()
        ' With no autosave file the method returns and the current in-memory model is left
        ' unchanged.
        If Not File.Exists(AutoSavePath) Then Return
        Try
            Dim json = File.ReadAllText(AutoSavePath, System.Text.Encoding.UTF8)
            Dim root = JObject.Parse(json)
            ' "grid" and "members" are required: if either key is absent, ToString on Nothing
            ' throws into the silent Catch. The assignments run in order, so fields assigned
            ' before a throw keep their new values while the refresh calls below are skipped.
            _grid = JsonConvert.DeserializeObject(Of KHUNG_BTCT_3D.GridSystem)(root("grid").ToString())
            _members = JsonConvert.DeserializeObject(Of KHUNG_BTCT_3D.MemberCollection)(root("members").ToString())
            ' The remaining sections are optional, so a file written without them leaves the
            ' existing slab cells, foundations and hidden set as they were.
            If root("slabCells") IsNot Nothing Then _slabCells = JsonConvert.DeserializeObject(Of KHUNG_BTCT_3D.SlabCellCollection)(root("slabCells").ToString())
            If root("foundations") IsNot Nothing Then _foundations = JsonConvert.DeserializeObject(Of Dictionary(Of String, KHUNG_BTCT_3D.PilecapDesignData))(root("foundations").ToString())
            ' The hidden foundations are stored as a JSON array of keys, and loading them into a
            ' HashSet collapses any duplicate keys.
            If root("hiddenFoundations") IsNot Nothing Then _hiddenFoundations = New HashSet(Of String)(JsonConvert.DeserializeObject(Of List(Of String))(root("hiddenFoundations").ToString()))
            ' The grids and story combo are refreshed only after every field has been assigned, so
            ' they never show a partly restored model.
            RefreshAllGrids()
            RefreshStoryCombo()
            SetStatus("Đã khôi phục dữ liệu phiên trước")
        Catch
            ' Bỏ qua lỗi đọc JSON (file cũ format khác)
        End Try
    End Sub

    ' ============================================================
    '  MESSAGE HANDLER — nhận từ JavaScript
    ' ============================================================

    Private Sub OnWebMessage(sender As Object, e As CoreWebView2WebMessageReceivedEventArgs)
        Dim json As String = e.WebMessageAsJson
        Try
            Dim tok = JToken.Parse(json)
            ' Nếu PostWebMessageAsString: WebMessageAsJson trả về string JSON (bắt đầu bằng dấu ")
            ' Cần parse 2 lần để lấy object bên trong
            Dim inner As JToken = tok
            ' A page that posts a string, such as '{"action":"ready"}', arrives as a quoted JSON
            ' string. The first parse gives a String token, and the second parse turns its text
            ' into the object. An object posted directly is already an object and skips the second
            ' parse.
            If tok.Type = JTokenType.String Then inner = JObject.Parse(tok.Value(Of String))
            ' If the payload is not an object (an array, for example), the cast throws and the
            ' outer Catch reports it in the status bar.
            Dim obj As JObject = CType(inner, JObject)
            ' A message with no "action" gives Nothing, which matches no Case, so it is ignored.
            Dim action As String = obj("action")?.ToString()

            Select Case action
                Case "jserror"
                    SetStatus("[JSErr] " & obj("msg")?.ToString())
                    Return

                Case "ready"
                    ' The flag must be set before Send3DModel, because Send3DModel returns at once
                    ' while _webReady is False.
                    _webReady = True
                    SetStatus("3D sẵn sàng")
                    Send3DModel()

                Case "update"
                    ' The snapshot is pushed before the id lookup, so an unknown id still adds an
                    ' undo step with no change.
                    PushUndo()
                    Dim id As String = obj("id")?.ToString()
                    Dim m = _members.GetById(id)
                    If m IsNot Nothing Then
                        ' Each field keeps its current value when its key is absent. A value that
                        ' CDbl cannot convert throws and is reported by the outer Catch.
                        m.Name = If(obj("name")?.ToString(), m.Name)
                        m.B = If(obj("b") IsNot Nothing, CDbl(obj("b")), m.B)
                        m.H = If(obj("h") IsNot Nothing, CDbl(obj("h")), m.H)
                        m.OffsetB1 = If(obj("offsetB1") IsNot Nothing, CDbl(obj("offsetB1")), m.OffsetB1)
                        m.OffsetB1y = If(obj("offsetB1y") IsNot Nothing, CDbl(obj("offsetB1y")), m.OffsetB1y)
                        SetStatus("✓ Đã lưu: " & m.Name & " (B=" & m.B & " H=" & m.H & ")")
                        Send3DModel()
                    End If

                Case "updateMulti"
                    PushUndo()
                    Dim ids As List(Of String) = obj("ids")?.ToObject(Of List(Of String))()
                    ' -1 stands for "not supplied". B and H are applied only when above zero, and
                    ' offsets when zero or more. For example, b=0 is ignored but offsetB1=0 is
                    ' applied to every listed member.
                    Dim updB As Double = If(obj("b") IsNot Nothing, CDbl(obj("b")), -1)
                    Dim updH As Double = If(obj("h") IsNot Nothing, CDbl(obj("h")), -1)
                    Dim updOffPlus As Double = If(obj("offsetB1") IsNot Nothing, CDbl(obj("offsetB1")), -1)
                    Dim updOffY As Double = If(obj("offsetB1y") IsNot Nothing, CDbl(obj("offsetB1y")), -1)
                    Dim updCount As Integer = 0

                    If ids IsNot Nothing Then
                        For Each uid As String In ids
                            Dim um = _members.GetById(uid)
                            If um IsNot Nothing Then
                                If updB > 0 Then um.B = updB
                                If updH > 0 Then um.H = updH
                                If updOffPlus >= 0 Then um.OffsetB1 = updOffPlus
                                If updOffY >= 0 Then um.OffsetB1y = updOffY
                                ' The count includes every id that was found, even if none of its
                                ' fields changed.
                                updCount += 1
                            End If
                        Next
                    End If

                    SetStatus("✓ Đã lưu " & updCount & " cấu kiện")
                    Send3DModel()

                Case "delete"
                    PushUndo()
                    Dim delId As String = obj("id")?.ToString()
                    Dim delM = _members.GetById(delId)
                    If delM IsNot Nothing Then
                        ' Deletion only clears IsActive, so the member stays in the collection.
                        delM.IsActive = False
                        SetStatus("✓ Đã xóa: " & delM.Name)
                        Send3DModel()
                    End If

                Case "deleteMulti"
                    PushUndo()
                    Dim ids As List(Of String) = obj("ids")?.ToObject(Of List(Of String))()
                    Dim delCount As Integer = 0
                    If ids IsNot Nothing Then
                        For Each delId In ids
                            Dim delM = _members.GetById(delId)
                            If delM IsNot Nothing Then
                                delM.IsActive = False
                                delCount += 1
                            End If
                        Next
                    End If
                    SetStatus("✓ Đã xóa " & delCount & " cấu kiện")
                    Send3DModel()

                Case "updateSlab"
                    PushUndo()
                    Dim slabId As String = obj("slabId")?.ToString()
                    ' Unlike "update", a missing thickness or offset becomes 0 and is still
                    ' written. A message carrying only slabId sets both values to 0.
                    Dim thickness As Double = If(obj("thickness") IsNot Nothing, CDbl(obj("thickness")), 0)
                    Dim slabOff As Double = If(obj("slabOffset") IsNot Nothing, CDbl(obj("slabOffset")), 0)
                    Dim updSlab = _slabCells.GetById(slabId)
                    If updSlab IsNot Nothing Then
                        updSlab.Thickness = thickness
                        updSlab.SlabOffset = slabOff
                        SetStatus("✓ Ô sàn " & slabId & ": dày=" & thickness & " chênh=" & slabOff & " mm")
                        Send3DModel()
                    End If

                Case "deleteSlabs"
                    PushUndo()
                    Dim slabIds As List(Of String) = obj("ids")?.ToObject(Of List(Of String))()
                    Dim slabDelCount As Integer = 0
                    If slabIds IsNot Nothing Then
                        For Each sid In slabIds
                            Dim delSlab = _slabCells.GetById(sid)
                            If delSlab IsNot Nothing Then
                                delSlab.IsActive = False
                                slabDelCount += 1
                            End If
                        Next
                    End If
                    SetStatus("✓ Đã xóa " & slabDelCount & " ô sàn")
                    Send3DModel()

                Case "undo"
                    ' Undo pops without pushing a snapshot, so an undone step cannot be redone.
                    If _undoStack.Count > 0 Then
                        Dim prevState = JObject.Parse(_undoStack.Pop())
                        ' Only grid, members and slab cells are read back from the snapshot.
                        ' _foundations and _hiddenFoundations are not touched here.
                        _grid = JsonConvert.DeserializeObject(Of KHUNG_BTCT_3D.GridSystem)(prevState("grid").ToString())
                        _members = JsonConvert.DeserializeObject(Of KHUNG_BTCT_3D.MemberCollection)(prevState("members").ToString())
                        If prevState("slabCells") IsNot Nothing Then
                            _slabCells = JsonConvert.DeserializeObject(Of KHUNG_BTCT_3D.SlabCellCollection)(prevState("slabCells").ToString())
                        Else
                            ' A snapshot without slab data empties the slab collection rather than
                            ' keeping the current one.
                            _slabCells = New KHUNG_BTCT_3D.SlabCellCollection()
                        End If
                        RefreshAllGrids()
                        ' resetHidden is passed on to BuildModelJson for the restored model.
                        Send3DModel(resetHidden:=True)
                        SetStatus("⟲ Đã hoàn tác — còn " & _undoStack.Count & " bước")
                    Else
                        SetStatus("Không có bước undo")
                    End If

                Case "imageCapture"
                    Dim b64 = obj("data")?.ToString()
                    ' The image is written only while a save path is pending. Clearing the path
                    ' afterwards means a later capture is dropped until a new path is set.
                    If Not String.IsNullOrEmpty(b64) AndAlso Not String.IsNullOrEmpty(_pendingSaveImagePath) Then
                        SaveBase64Image(b64, _pendingSaveImagePath)
                        _pendingSaveImagePath = ""
                    End If

                Case "columnRightClick"
                    Dim axisIdX As String = obj("axisIdX")?.ToString()
                    Dim axisIdY As String = obj("axisIdY")?.ToString()
                    Dim memberId As String = obj("memberId")?.ToString()
                    Dim qty As Integer = 1
                    ' When parsing fails, TryParse leaves qty at 0, and the clamp below raises it
                    ' to 1. The same happens to "-3".
                    Integer.TryParse(obj("quantity")?.ToString(), qty)
                    If qty < 1 Then qty = 1

                    ' When both grid axes are present they take priority over memberId.
                    If Not String.IsNullOrEmpty(axisIdX) AndAlso Not String.IsNullOrEmpty(axisIdY) Then
                        ShowSteelColumnListForm(axisIdX, axisIdY, qty)
                    ElseIf Not String.IsNullOrEmpty(memberId) Then
                        ' Oblique / column không trên lưới: derive canonical colKey rồi đi đường ByKey
                        Dim key As String = ""
                        If memberId.StartsWith("FREE_") Then
                            Dim px1 As Double = 0 : Double.TryParse(obj("posX1")?.ToString(), px1)
                            Dim py1 As Double = 0 : Double.TryParse(obj("posY1")?.ToString(), py1)
                            ' A position that does not parse becomes 0. CInt rounds half to even,
                            ' so posX1=1234.5 and posY1=5000.6 give "OBL:1234_5001".
                            key = "OBL:" & CInt(px1) & "_" & CInt(py1)
                        Else
                            key = DeriveObliqueColKey(memberId)
                        End If
                        ' If no key can be derived, no form is opened.
                        If Not String.IsNullOrEmpty(key) Then ShowSteelColumnListFormByKey(key, qty)
                    End If

                Case "beamRightClick"
                    Dim memberId As String = obj("memberId")?.ToString()
                    Dim axisIdPerp As String = obj("axisIdPerp")?.ToString()
                    Dim rawStory As String = obj("storyId")?.ToString()
                    Dim beamKey As String = DeriveBeamKey(memberId, axisIdPerp, rawStory)
                    ShowBeamSteelForm(beamKey)

                Case "foundationRightClick"
                    Dim colKey As String = obj("colKey")?.ToString()
                    If Not String.IsNullOrEmpty(colKey) Then
                        ShowPilecapListForm(colKey)
                    End If

                Case "deleteFoundation"
                    Dim dels As String = obj("colKey")?.ToString()
                    If Not String.IsNullOrEmpty(dels) Then DeleteFoundationDesign(dels)

                Case "addMember"
                    Dim memberType As String = obj("memberType")?.ToString()
                    Dim mx1 As Double = 0, my1 As Double = 0, mx2 As Double = 0, my2 As Double = 0
                    Double.TryParse(obj("x1")?.ToString(), mx1)
                    Double.TryParse(obj("y1")?.ToString(), my1)
                    Double.TryParse(obj("x2")?.ToString(), mx2)
                    Double.TryParse(obj("y2")?.ToString(), my2)
                    Dim story As String = obj("storyId")?.ToString()

                    ' Without a story id or a loaded grid the request is dropped and no status is
                    ' shown.
                    If Not String.IsNullOrEmpty(story) AndAlso _grid IsNot Nothing Then
                        Dim m = New KHUNG_BTCT_3D.Member With {.UseAbsolutePos = True, .IsActive = True}
                        m.StoryId = story
                        ' The story matches either the Z coordinate formatted with no decimals or
                        ' the axis name with all leading "T" removed. An axis "T3" at 9900 matches
                        ' story "3" or "9900", and in both cases level becomes "3".
                        Dim zAxis = _grid.AxesZ.FirstOrDefault(Function(a) a.Coordinate.ToString("0") = story OrElse a.Name.TrimStart("T"c) = story)
                        Dim level = If(zAxis IsNot Nothing, zAxis.Name.TrimStart("T"c), story)

                        If memberType = "column" Then
                            m.Type = KHUNG_BTCT_3D.MemberType.Column
                            m.PosX1 = mx1 : m.PosY1 = my1
                            ' The size comes from the column text boxes. A blank, invalid or
                            ' non-positive entry falls back to 300.
                            Dim cb As Double = 0 : Double.TryParse(txt_ZColB.Text, cb)
                            Dim ch As Double = 0 : Double.TryParse(txt_ZColH.Text, ch)
                            m.B = If(cb > 0, cb, 300) : m.H = If(ch > 0, ch, 300)
                            ' The number counts columns on every story, including inactive ones,
                            ' plus one. With 12 columns on story "3" at level "3", the Id is
                            ' "FREE_C_3_013" and the Name is "C3-13*".
                            Dim nC As Integer = _members.Members.Where(Function(x) x.Type = KHUNG_BTCT_3D.MemberType.Column).Count + 1
                            m.Id = "FREE_C_" & story & "_" & nC.ToString("000") : m.Name = "C" & level & "-" & nC & "*"
                        ElseIf memberType = "beam" Then
                            m.Type = KHUNG_BTCT_3D.MemberType.Beam
                            m.PosX1 = mx1 : m.PosY1 = my1 : m.PosX2 = mx2 : m.PosY2 = my2
                            Dim bb As Double = 0 : Double.TryParse(txt_YBeamB.Text, bb)
                            Dim bh As Double = 0 : Double.TryParse(txt_YBeamH.Text, bh)
                            ' The offset is half the width, so the default 220 mm width gives
                            ' OffsetB1=110.
                            m.B = If(bb > 0, bb, 220) : m.H = If(bh > 0, bh, 300) : m.OffsetB1 = m.B / 2
                            Dim nD As Integer = _members.Members.Where(Function(x) x.Type = KHUNG_BTCT_3D.MemberType.Beam).Count + 1
                            m.Id = "FREE_D_" & story & "_" & nD.ToString("000") : m.Name = "D" & level & "-" & nD & "*"
                        End If

                        ' The snapshot is taken before the add, so undo removes the new member.
                        ' AutoGenerateMembers runs before the model is sent so that the view
                        ' receives its result.
                        PushUndo() : _members.Members.Add(m) : AutoGenerateMembers() : Send3DModel()
                        SetStatus("✓ Đã thêm: " & m.Name)
                    End If

                Case "exitDrawMode"
                    ' An empty string passed as the mode name resets the draw-mode buttons.
                    SetDrawModeButtonState("")

                Case "moveMemberRequest"
                    Dim memberId As String = obj("memberId")?.ToString()
                    ShowMoveFreehandMemberDialog(memberId)

            End Select
        Catch ex As Exception
            ' Changes made before an exception, such as an undo snapshot already pushed, are kept.
            SetStatus("Lỗi message: " & ex.Message)
        End Try
    End Sub


    ' ============================================================
    '  3D CONTROL
    ' ============================================================

    Private Sub Send3DModel(Optional resetHidden As Boolean = False)
        ' Calls made before the page is ready are not queued. The "ready" message triggers a full
        ' send instead.
        If Not _webReady Then Return
        Try
            Dim payload = BuildModelJson(resetHidden)
            Dim json As String = JsonConvert.SerializeObject(payload, Formatting.None)
            ' The model goes out as a string, so the page receives JSON text and must parse it
            ' itself.
            webView3D.CoreWebView2.PostWebMessageAsString(json)
            ' The info label is updated only after the post has succeeded.
            UpdateModelInfoLabel()
        Catch ex As Exception
            SetStatus("Lỗi gửi 3D: " & ex.Message)
        End Try
    End Sub

    ''' <summary>Gửi tín hiệu highlight toàn bộ tầng đã chọn trong 3D.</summary>
    Public Sub HighlightStory(storyId As String)
        If Not _webReady Then Return
        Try
            ' Serializes to {"action":"highlightStory","storyId":...}, the same action/payload
            ' layout the page uses for every message.
            Dim msg As String = JsonConvert.SerializeObject(New With {
                .action = "highlightStory", .storyId = storyId})
            webView3D.CoreWebView2.PostWebMessageAsString(msg)
        Catch
            ' Ignore highlight errors — non-critical UI feature
        End Try
    End Sub

    ''' <summary>Gửi danh sách member-IDs cần tô xanh trong 3D.</summary>
    Public Sub HighlightBeam(memberIds As List(Of String))
        If Not _webReady Then Return
        Try
            Dim msg As String = JsonConvert.SerializeObject(New With {
                .action = "highlightBeam", .memberIds = memberIds})
            webView3D.CoreWebView2.PostWebMessageAsString(msg)
        Catch
        End Try
    End Sub

    ''' <summary>
    ''' Sáng xanh MỌI cột thép L1 có canonical key = colKey trên TẤT CẢ tầng.
    ''' </summary>
    Public Sub HighlightColumn(colKey As String)
        If Not _webReady Then Return
        Try
            ' The bridge gathers the columns that share this key on every story, so a single
            ' message highlights the column's whole vertical stack.
            Dim storyCols = KHUNG_BTCT_3D.SteelColumnBridge.GetStoryColsByKey(_members, _grid, colKey)
            Dim ids As List(Of String) = storyCols.Select(Function(m) m.Id).ToList()
            Dim msg As String = JsonConvert.SerializeObject(New With {.action = "highlightColumn", .memberIds = ids})
            webView3D.CoreWebView2.PostWebMessageAsString(msg)
        Catch
        End Try
    End Sub

End Class

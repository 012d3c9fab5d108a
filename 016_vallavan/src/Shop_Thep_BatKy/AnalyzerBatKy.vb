' Turns a selection of steel drawings, leaders and label texts into counted, measured and
' annotated steel bars, and lets the user trace between a placed bar and the text it was read
' from. Execute collects and explodes entities, groups steel curves into segments with
' BuildSteelSegmentsAny, and reads labels through ParseSteelText and MatchTextToSteel. It then
' fills lengths in ClassifyAndMeasure, places copies with DrawTrienKhai and labels them with
' CreateAnnotations; this order is required because each step reads fields the previous one set.
' TraceMap is the shared state: Execute clears it, MatchTextToSteel fills it, and the two drawing
' steps write its source-text handle and position as xdata under TraceXName. TraceSteelFromText
' follows that xdata in either direction to draw a marker line, and ClearTraceLines erases those
' marker lines.
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.GraphicsInterface
Imports Autodesk.AutoCAD.Runtime
Imports System.Drawing
Imports System.Text.RegularExpressions
Imports vallavan.Mat_Bang_Dam
Imports vallavan.Shop_Thep_Dam

Namespace Shop_Thep_BatKy
    Module AnalyzerBatKy

        Private Const d3 As Double = 1

        ''' <summary>
        ''' Registered application name for every xdata link this module writes. Placed curves and
        ''' annotations store the source text's handle string and position under it, and trace lines
        ''' store the literal "TRACE_LINE" under it, which is how ClearTraceLines tells them apart.
        ''' </summary>
        Private Const TraceXName As String = "sxCAD.TkBatKy.Trace"
        ''' <summary>
        ''' Segment-to-source-text record, filled by MatchTextToSteel and read by DrawTrienKhai and
        ''' CreateAnnotations. It is module level and so outlives a run, which is why Execute clears
        ''' it before anything else.
        ''' </summary>
        Private TraceMap As New Dictionary(Of SteelSegment, SteelTextResult)

        ' =============================================================================
        '  Helper: build the regex alternation of the diameter symbols
        ' =============================================================================
        Private Function BuildDiaPattern() As String
            ' Each symbol is regex-escaped so metacharacters match literally, and the whole
            ' alternation is wrapped in a capture group. That group shifts the numbering of later
            ' groups: in "(\d+)" & DiaPattern & "(\d+)" the quantity is group 1, the symbol group
            ' 2 and the diameter group 3.
            Return "(" & String.Join("|", AnalyzerSteels.DiaSymbols.Select(Function(s) Regex.Escape(s))) & ")"
        End Function
        ''' <summary>
        ''' Built once, when the module's fields are initialised, from the symbols present at that
        ''' moment; every parse and filter in this module reuses the same string.
        ''' </summary>
        Private ReadOnly DiaPattern As String = BuildDiaPattern()

        ' =============================================================================
        '  Helper: distance from a point to the closest point on a curve
        ' =============================================================================
        Private Function DistToCurve(cv As Curve, p As Point3d) As Double
            ' GetClosestPointTo is called with extend False, so the distance is measured to the
            ' curve itself and not to its infinite extension.
            Try
                Return p.DistanceTo(cv.GetClosestPointTo(p, False))
            Catch
                ' Any failure, including a Nothing curve, yields Double.MaxValue, so that curve
                ' fails every "< searchRadius" test and sorts last instead of aborting the whole
                ' matching pass.
                Return Double.MaxValue
            End Try
        End Function

        ' =============================================================================
        '  MAIN ENTRY POINT: Analyze all steels + annotations (Sub-4 + Sub-5)
        ' =============================================================================
        Friend Sub Execute(wpf As TkThepBatKyWPF)
            Try
                ' Cleared first so that segments from an earlier run cannot leave trace links
                ' behind in this one.
                TraceMap.Clear()
                Khoi_Tao_sxcad()
                ' ---- 1. Build layers list ----
                Dim layers As String = wpf.LayerSteel.Text
                ' The optional text, note and mark layers are appended only when filled in, giving
                ' a comma list such as "STEEL,TEXT,SH" that is handed to the selection together
                ' with the entity type list.
                If Not String.IsNullOrEmpty(wpf.LayerText.Text) Then
                    layers &= "," & wpf.LayerText.Text
                End If
                If Not String.IsNullOrEmpty(wpf.LayerGhiChu.Text) Then
                    layers &= "," & wpf.LayerGhiChu.Text
                End If
                If Not String.IsNullOrEmpty(wpf.LayerSH.Text) Then
                    layers &= "," & wpf.LayerSH.Text
                End If

                Dim ids = EDs.Select(Editor, 0, "INSERT,*LINE,ARC,*TEXT,LEADER,CIRCLE", 8, layers)
                ' With nothing selected the command stops before any transaction is opened.
                If ids.Count < 1 Then
                    EDs.Princ("Không chọn được đối tượng nào.")
                    Exit Sub
                End If

                ' ---- 4. Explode & collect data ----
                Using tr = Start()
                    ' The current space is opened for write because the placed curves and
                    ' annotations are appended to it later in the same transaction.
                    Dim btr = CType(tr.GetObject(Database.CurrentSpaceId, OpenMode.ForWrite), BlockTableRecord)

                    ' --- Collect geometry ---
                    Dim steelCurves As New List(Of Curve)
                    Dim curveToId As New Dictionary(Of Curve, ObjectId)
                    Dim allTexts As New List(Of DBText)
                    ' Collect leader curves separately
                    Dim leaderCurves As New List(Of Curve)
                    For Each id In ids
                        Dim ent = CType(tr.GetObject(id, OpenMode.ForWrite), Entity)
                        If ent Is Nothing Then
                            Continue For
                        End If
                        ' Leaders are tested before the general Curve case because Leader derives
                        ' from Curve in AutoCAD; without this order a leader would be exploded as
                        ' a steel bar.
                        Dim ld1 = TryCast(ent.Clone, Leader)
                        If ld1 IsNot Nothing Then
                            Dim pts = AnalyzerLayers.GetCoordinates(ld1)
                            If pts.Count > 1 Then
                                ' Create a single Polyline from all vertices
                                Dim pl = New Polyline
                                For i = 0 To pts.Count - 1
                                    pl.AddVertexAt(i, New Point2d(pts(i).X, pts(i).Y), 0, 0, 0)
                                Next
                                Dim collection1 As New DBObjectCollection From {pl}
                                Dim lis = CmdTaoMatCatDams.Explode(collection1)
                                For Each lis1 As Curve In lis
                                    ' Pieces of length 1 or less are dropped, and each kept piece
                                    ' takes the leader's layer so later layer checks see the
                                    ' leader's layer.
                                    If lis1.Length > 1 Then
                                        lis1.Layer = ld1.Layer
                                        leaderCurves.Add(lis1)
                                    End If
                                Next

                            End If
                            Continue For
                        End If
                        ' Every other curve is cloned before exploding, so the drawing's own
                        ' entity is never altered. Each piece is mapped back to the ObjectId of
                        ' the entity it came from, so all pieces of one polyline share an id,
                        ' which the counting mode of BuildSteelSegmentsAny relies on.
                        Dim cv1 = TryCast(ent.Clone, Curve)
                        If cv1 IsNot Nothing Then
                            Dim lis1 = Curves.Explode(cv1).ToList(Of Curve)(Nothing)
                            For Each lis2 In lis1
                                If lis2.Length > 1 Then
                                    steelCurves.Add(lis2)
                                    curveToId(lis2) = id
                                End If
                            Next
                            Continue For
                        End If
                        ' Try explode blocks and levels
                        Dim br1 = TryCast(ent, BlockReference)
                        ' Only non-empty DBText pieces are kept from a burst block; other geometry
                        ' inside the block is ignored, and the texts keep their own layers.
                        If br1 IsNot Nothing Then
                            For Each obj1 In ShopThepExts.BurstDBS(br1)
                                Dim t1 = TryCast(obj1, DBText)
                                If t1 IsNot Nothing AndAlso Not String.IsNullOrEmpty(t1.TextString) Then
                                    allTexts.Add(t1)
                                End If
                            Next
                            Continue For
                        End If
                        Dim mt1 = TryCast(ent, MText)
                        ' MText is exploded into DBText pieces, and each piece is given the
                        ' MText's layer so the text-layer filter in MatchTextToSteel still matches
                        ' it.
                        If mt1 IsNot Nothing Then
                            For Each obj1 In Curves.Explode(mt1)
                                Dim t1 = TryCast(obj1, DBText)
                                If t1 IsNot Nothing AndAlso Not String.IsNullOrEmpty(t1.TextString) Then
                                    t1.Layer = mt1.Layer
                                    allTexts.Add(t1)
                                End If
                            Next
                            Continue For
                        End If
                        Dim tx1 = TryCast(ent, DBText)
                        ' A plain DBText is kept as the database object itself, so its ObjectId is
                        ' real and can later be written into trace xdata.
                        If tx1 IsNot Nothing AndAlso Not String.IsNullOrEmpty(tx1.TextString) Then
                            allTexts.Add(tx1)
                        End If
                    Next

                    ' --- Get layer lists (must be local for lambda capture) ---
                    Dim layerSteels0 = wpf.LayerSteel.Text.ConvertToList

                    ' --- Split curves: steels on the steel layers, longest first ---
                    ' noiLine=True: nối các đường thép liên tục
                    ' noiLine=False: đếm số lượng thanh (mỗi thanh riêng biệt)
                    Dim steelForThongKe = (From x In steelCurves Where layerSteels0.Any(Function(s) Mat_Bang_Dam.Maths.Eq(s, x.Layer))).
                        OrderBy(Function(x) -x.Length).ToList
                    ' Curves not on a steel layer become candidates for extra leader lines below;
                    ' Except compares curve objects by reference.
                    Dim steelUncommon = steelCurves.Except(steelForThongKe).ToList

                    '' --- Step 1: Nối thép liên tục (connect) ---
                    Dim segments = BuildSteelSegmentsAny(steelForThongKe, curveToId, noiLine:=CType(wpf.cbNoiLine.IsChecked, Boolean))
                    ' When no steel is found the transaction is committed with nothing added and
                    ' the command ends.
                    If segments.Count = 0 Then
                        MsgBox("Không tìm thấy đoạn thép nào trên layer " & wpf.LayerSteel.Text, MsgBoxStyle.Information, "sxCAD")
                        tr.Commit()
                        Exit Sub
                    End If
                    '' --- Step 3: GET → CHECK → CALC (Sub-4) ---
                    '' Parse text and match to segments
                    Dim modeName As String = If(wpf.cbThuTuText.Text?.ToString().Trim(), "Tự động")
                    If String.IsNullOrEmpty(modeName) Then modeName = "Tự động"
                    ' The radius is read with 500 given as the fallback and is never below 50; for
                    ' example an entry of 20 becomes 50, while 800 stays 800.
                    Dim searchRadius As Double = Math.Max(50, wpf.tbKhoangTimText.Text.ToDouble(500))

                    ' Detect whether mode includes L information (for callout formatting)
                    Dim modeHasL As Boolean = modeName.Contains("-L")

                    Dim layerText = wpf.LayerText.Text.ConvertToList
                    Dim layerSH = wpf.LayerSH.Text.ConvertToList
                    Dim layerMongDon = wpf.LayerGhiChu.Text.ConvertToList
                    ' ToList copies the leader pieces, so adding the note-layer curves below does
                    ' not change leaderCurves.
                    Dim leaders = leaderCurves.ToList
                    ' Curves on the note layers join the leader candidates only when at least one
                    ' note layer name is non-empty; steel-layer curves are never among them
                    ' because steelUncommon excludes them.
                    If layerMongDon.Any(Function(s) Not String.IsNullOrEmpty(s)) Then
                        leaders.AddRange(steelUncommon.Where(Function(x) layerMongDon.Any(Function(s) Mat_Bang_Dam.Maths.Eq(s, x.Layer))))
                    End If
                    Editor.WriteMessage($"{vbCrLf}[DEBUG] Segments tìm được: {segments.Count} | Curves tổng: {steelForThongKe.Count} | Texts tổng: {allTexts.Count}")
                    Editor.WriteMessage($"{vbCrLf}[DEBUG] LayerSteel={wpf.LayerSteel.Text} | LayerText={wpf.LayerText.Text} | Radius={searchRadius}")
                    ' Fills DK, SL1, SH and possibly DAI on the matched segments and records each
                    ' match in TraceMap.
                    MatchTextToSteel(allTexts, segments, leaders, modeName, searchRadius, modeHasL, layerText, layerSH)
                    ' --- DEBUG: Hiển thị segments không tìm được text trong radius ---
                    Dim unmatchedCount As Integer = 0
                    For Each seg In segments
                        ' A diameter below 6, including an empty one that reads as 0, is the same
                        ' test ParseSteelText results must pass in MatchTextToSteel, so it singles
                        ' out segments that received no label.
                        If seg.SteelInfor.DK.ToDouble(0) < 6 Then
                            unmatchedCount += 1
                            Editor.WriteMessage($"{vbCrLf}[DEBUG] Segment UNMATCHED: L={Math.Round(If(seg.Curve IsNot Nothing, seg.Curve.Length, 0), 0)}mm | ObjectId.IsNull={seg.ObjectId.IsNull}")
                            If Not seg.ObjectId.IsNull Then
                                Dim ent = TryCast(tr.GetObject(seg.ObjectId, OpenMode.ForWrite), Entity)
                                ' The source entity of an unlabelled segment is coloured with
                                ' colour index 2 so it stands out; this change is kept only if the
                                ' transaction is committed at the end.
                                If ent IsNot Nothing Then ent.ColorIndex = 2
                            End If
                        End If
                    Next
                    Editor.WriteMessage($"{vbCrLf}[DEBUG] Matched={segments.Count - unmatchedCount} | Unmatched={unmatchedCount}")
                    '' --- Step 4: CHECK Dụng - classify + measure length (Sub-5) ---
                    ClassifyAndMeasure(segments, modeHasL)

                    ' --- Step 5: Nhân số lượng cấu kiện ---
                    Dim soluongCK = Math.Max(1, Maths.CInt(wpf.SoluongCK.Text, 1))
                    For Each seg In segments
                        Dim SLx = Maths.CInt(seg.SteelInfor.SL1, 1)
                        ' The total quantity is the per-bar quantity times the component count;
                        ' for example SL1 "6" with 4 components gives SLA "24", and a segment
                        ' whose SL1 was set to "0" gets "0".
                        seg.SteelInfor.SLA = CStr(SLx * soluongCK)
                        seg.SteelInfor.CauKien = wpf.TenCK.Text
                    Next

                    ' --- Sub-4: Trien khai (unfold) steels to sheet layout ---
                    ' A cancelled placement drag ends the command without annotations or commit.
                    If Not DrawTrienKhai(segments, tr, btr) Then Exit Sub

                    ' --- Draw annotations ---
                    CreateAnnotations(segments, tr, btr)

                    ' The count printed is the number of segments, matched or not.
                    EDs.Princ("Thống kê thép hoàn tất: " & segments.Count.ToString & " thanh thép.")
                    tr.Commit()
                End Using

            Catch ex As Exception
                ' On any exception the message and stack trace are printed, and the transaction is
                ' disposed without commit, so nothing from this run is kept.
                Editor.WriteMessage(vbCrLf & "Lỗi ThongKeThepBatKy: " & ex.Message & vbCrLf & ex.StackTrace)
            End Try

        End Sub

        ' =============================================================================
        '  Step 1-2: Connect steel curves into segments (any-mode with noiLine option)
        ' =============================================================================
        Private Function BuildSteelSegmentsAny(
        steelCurves As List(Of Curve),
        curveToId As Dictionary(Of Curve, ObjectId),
        Optional noiLine As Boolean = True
    ) As List(Of SteelSegment)

            ' Because the input is sorted longest first, each new segment is seeded by the longest
            ' curve not yet used; that seed becomes CVMax and supplies the ObjectId and elevation.
            Dim segments As New List(Of SteelSegment)
            Dim usedCurves As New List(Of Curve)

            For Each cv In steelCurves
                ' A curve already absorbed into an earlier segment never seeds a new one.
                If usedCurves.Contains(cv) Then Continue For

                ' The unused list is rebuilt on every pass, so the connection search never reaches
                ' curves claimed by earlier segments.
                Dim unused = steelCurves.Except(usedCurves).ToList

                Dim connected As List(Of Curve)
                ' With noiLine, FindConnected gathers curves connected to the seed from the unused
                ' pool, so one continuous bar drawn as several pieces becomes one segment.
                If noiLine Then
                    ' === Nối tất cả đường thép liên tục ===
                    connected = FindConnected(cv, unused, 1)
                Else
                    ' === THỐNG KÊ: mỗi thanh chỉ nối với nó (đếm số lượng) ===
                    Dim currentId = If(curveToId.ContainsKey(cv), curveToId(cv), ObjectId.Null)
                    ' A seed with no known source entity forms a segment on its own; it is added
                    ' to the group just below.
                    If currentId.IsNull Then
                        connected = New List(Of Curve)
                    Else
                        ' In counting mode the group is every unused piece exploded from the same
                        ' drawing entity, so one polyline gives exactly one segment, whatever it
                        ' touches.
                        connected = unused.Where(Function(c) curveToId.ContainsKey(c) AndAlso curveToId(c) = currentId).ToList
                    End If
                End If
                ' The seed is added when the connection search did not return it, so a segment is
                ' never empty.
                If Not connected.Contains(cv) Then connected.Add(cv)
                For Each cc In connected
                    ' Every grouped curve is marked used so it can neither seed nor join a later
                    ' segment.
                    If Not usedCurves.Contains(cc) Then usedCurves.Add(cc)
                Next
                '' Combine connected curves, keep the longest:
                Dim cv1 = RemoveArcs(connected, 0.1).TryCombine(False, 1) _
                .OfType(Of Curve).OrderBy(Function(x) x.Length).LastOrDefault
                ' When arc removal and combining produce nothing, the seed curve stands in, so
                ' every segment has a curve.
                If cv1 Is Nothing Then
                    cv1 = cv
                End If
                ' --- Flatten ---
                Dim clone = TryCast(cv1.Clone, Curve)
                ' The flattened copy becomes Curve and is used for all distance tests and length
                ' measuring, while CurveFull keeps the unflattened combined curve.
                Dim flat = Flatten(clone)
                Dim seg As New SteelSegment With {
                .CurveFull = clone,
                .Curve = flat,
                .CVMax = cv,
                .CVS = connected.ToList,
                .IsUp = True,
                .Elevation = Mat_Bang_Dam.Curves.MidPoint(cv).Y,
                .SteelInfor = New SteelInfor()
            }
                ' The ObjectId comes from the seed's source entity and stays null when the seed
                ' has none.
                If curveToId.ContainsKey(cv) Then seg.ObjectId = curveToId(cv)
                segments.Add(seg)
            Next

            Return segments
        End Function

        ' =============================================================================
        '  Step 3-4: Parse text content (GET + CHECK logic)
        ' =============================================================================
        ''' <summary>
        ''' Parses one steel text into a result.
        ''' </summary>
        Friend Function ParseSteelText(textString As String, mode As String) As SteelTextResult
            Dim result As New SteelTextResult()
            ' Only the outer whitespace is trimmed; every pattern below searches inside the string
            ' rather than matching all of it.
            Dim str = textString.Trim()

            ' Extract L value first (if not already assigned)
            Dim lm = Regex.Match(str, "L\s*=\s*(\d+\.?\d*)", RegexOptions.IgnoreCase)
            ' An explicit "L=" wins, for example "2 symbol 16 L=3500" gives L 3500; "L=0" is read
            ' but does not set HasL.
            If lm.Success Then
                result.L = ToDouble(lm.Groups(1).Value, 0)
                result.HasL = result.L > 0
            Else
                ' Without "L=", length-bearing modes and the automatic mode fall back to the last
                ' number. For example in "3-2 symbol 16 2450" the numbers are 3, 2, 16 and 2450,
                ' so L becomes 2450; a plain "2 symbol 16" has only two numbers and gets no L.
                Dim Kt = mode.EndsWith("-L") OrElse mode.EndsWith("-L ") OrElse mode = "Tự động"
                If Kt Then
                    Dim matches = Regex.Matches(str, "(\d+\.?\d*)")     ' Simple numeric match for L
                    ' Take the last of 3+ numbers when it is > 100
                    If matches.Count >= 3 Then
                        Dim lv = ToDouble(matches(matches.Count - 1).Groups(1).Value, 0)
                        ' The last number must exceed 100, so a diameter such as the 16 in "3-2
                        ' symbol 16" is never taken for a length.
                        If lv > 100 Then result.L = lv : result.HasL = True
                    End If
                End If
            End If
            ' Parse SL/DK/SH based on mode
            Select Case mode
                ' A mode string that matches none of the cases below leaves SL and DK at their
                ' defaults, and only L can have been set.
                Case "Tự động"
                    ' Pure auto-detect: try common patterns
                    Dim m2 = Regex.Match(str, "(\d+)" & DiaPattern & "(\d+)", RegexOptions.IgnoreCase)
                    ' The quantity is clamped to at least 1, so "0 symbol 20" gives SL 1 and DK
                    ' 20; a digit run too large for Integer makes CInt throw, and nothing in this
                    ' function catches it.
                    If m2.Success Then
                        ' "6F3C18" → SL=6, DK=18
                        result.SL = Math.Max(1, CInt(m2.Groups(1).Value))
                        result.DK = CInt(m2.Groups(3).Value)
                    End If

                Case "SLφDK"
                    Dim m2 = Regex.Match(str, "(\d+)" & DiaPattern & "(\d+)", RegexOptions.IgnoreCase)
                    If m2.Success Then
                        result.SL = Math.Max(1, CInt(m2.Groups(1).Value))
                        result.DK = CInt(m2.Groups(3).Value)
                    End If

                ' Identical to the previous case for SL and DK; the "-L" suffix only affects the
                ' length fallback above.
                Case "SLφDK-L"
                    Dim m2 = Regex.Match(str, "(\d+)" & DiaPattern & "(\d+)", RegexOptions.IgnoreCase)
                    If m2.Success Then
                        result.SL = Math.Max(1, CInt(m2.Groups(1).Value))
                        result.DK = CInt(m2.Groups(3).Value)
                    End If

                Case "SH-SLφDK"
                    ' The mark, quantity and diameter are groups 1, 2 and 4, because DiaPattern is
                    ' group 3. For "12-4 symbol 20" this gives SH "12", SL 4, DK 20. Without a
                    ' separator, "32 symbol 16" backtracks to SH "3" and SL 2, because the second
                    ' number needs at least one digit.
                    Dim m2 = Regex.Match(str, "(\d+)\s*[-–.]?\s*(\d+)" & DiaPattern & "(\d+)", RegexOptions.IgnoreCase)
                    If m2.Success Then
                        ' SH is kept as text, so a mark such as "07" keeps its leading zero.
                        result.SH = m2.Groups(1).Value
                        result.HasSH = True
                        result.SL = Math.Max(1, CInt(m2.Groups(2).Value))
                        result.DK = CInt(m2.Groups(4).Value)
                    End If

                Case "SH-SLφDK-L"
                    ' Same pattern as the previous case; the "-L" suffix only affects the length
                    ' fallback.
                    Dim m2 = Regex.Match(str, "(\d+)\s*[-–.]?\s*(\d+)" & DiaPattern & "(\d+)", RegexOptions.IgnoreCase)
                    If m2.Success Then
                        result.SH = m2.Groups(1).Value
                        result.HasSH = True
                        result.SL = Math.Max(1, CInt(m2.Groups(2).Value))
                        result.DK = CInt(m2.Groups(4).Value)
                    End If
            End Select

            ' Callers treat a DK below 6 as no label found, so an unparsed string is dropped
            ' rather than raising an error.
            Return result
        End Function

        ' =============================================================================
        '  Step 3-4: Match text objects to steel segments (GET logic)
        ' =============================================================================
        Private Sub MatchTextToSteel(
        allTexts As List(Of DBText),
        segments As List(Of SteelSegment),
        leaderCurves As List(Of Curve),
        mode As String,
        searchRadius As Double,
        modeHasL As Boolean,
    layerText As List(Of String),
    layerSH As List(Of String))

            ' Filter texts to only those containing diameter symbols
            Dim textPatterns = allTexts.Where(Function(x) layerText.Any(Function(s) Mat_Bang_Dam.Maths.Eq(s, x.Layer)) AndAlso
                                                          x.TextString.Any(AnalyzerSteels.DiaSymbols.ToArray)).ToList

            ' SH texts: for modes without SH in the steel text, collect them separately
            Dim hasSH = (mode = "Tự động" OrElse mode = "SLφDK" OrElse mode = "SLφDK-L")
            ' Separate mark texts are collected only for modes whose steel label carries no mark.
            ' They must sit on a mark layer and must not look like a "number symbol number" label,
            ' so steel labels on a shared layer are not read as marks.
            Dim shTexts = If(hasSH,
                 allTexts.Where(Function(x) layerSH.Any(Function(s) Mat_Bang_Dam.Maths.Eq(s, x.Layer)) AndAlso
                                Not Regex.IsMatch(x.TextString, "\d+" & DiaPattern & "\d+", RegexOptions.IgnoreCase)).ToList,
                 New List(Of DBText))
            Editor.WriteMessage($"{vbCrLf}[DEBUG] txtsDK={textPatterns.Count} | segments={segments.Count} | leaders={leaderCurves.Count}")
            For Each t In textPatterns
                Editor.WriteMessage($"{vbCrLf}[DEBUG] Text: ""{t.TextString}"" Layer={t.Layer}")
            Next
            ' === BƯỚC 1: Build intermediate list of (text, segment, parsed, dist) pairs ===
            Dim pairs As New List(Of TextSegPair)

            For Each txt In textPatterns
                Dim parsed = ParseSteelText(txt.TextString, mode)
                ' Labels with no diameter or a diameter below 6 never become candidates.
                If parsed.DK < 6 Then Continue For

                Dim txtCenter = txt.MiddleCenter
                ' Use the far leader endpoint as reference point if available
                Dim refPoint = txtCenter
                ' When leaders exist, the nearest leader within the radius replaces the text
                ' centre as the reference point, using whichever end lies farther from the text.
                ' For example, a leader from (0,0) to (400,0) with its text at (10,5) gives
                ' (400,0), the end pointing away from the label.
                If leaderCurves.Count > 0 Then
                    Dim closestLeader = leaderCurves _
                .Where(Function(cv) DistToCurve(cv, txtCenter) < searchRadius) _
                .OrderBy(Function(cv) DistToCurve(cv, txtCenter)).FirstOrDefault
                    If closestLeader IsNot Nothing Then
                        refPoint = If(closestLeader.StartPoint.Dist2d(txtCenter) > closestLeader.EndPoint.Dist2d(txtCenter),
                            closestLeader.StartPoint, closestLeader.EndPoint)
                    End If
                End If

                ' Every segment within the radius of the reference point becomes a candidate, so
                ' one text may pair with several segments and one segment with several texts.
                For Each seg In segments
                    Dim d = DistToCurve(seg.Curve, refPoint)
                    If d < searchRadius Then
                        pairs.Add(New TextSegPair With {.txt = txt, .parsed = parsed, .seg = seg, .dist = d})
                    End If
                Next
            Next

            Editor.WriteMessage($"{vbCrLf}[DEBUG] Pairs trong radius: {pairs.Count}")
            For Each p In pairs
                Editor.WriteMessage($"{vbCrLf}[DEBUG] Pair: ""{p.txt.TextString}"" → L={Math.Round(If(p.seg.Curve IsNot Nothing, p.seg.Curve.Length, 0), 0)}mm dist={Math.Round(p.dist, 1)}")
            Next

            ' --- Diagnostic: log segments with no nearby text ---
            Dim pairedSegs = New HashSet(Of SteelSegment)(pairs.Select(Function(p) p.seg))
            ' Diagnostic only: for each segment with no candidate, the distance to the nearest
            ' label centre is printed, and it shows "N/A" when the segment has no curve or no
            ' labels exist.
            For Each seg In segments
                If pairedSegs.Contains(seg) Then Continue For
                Dim hasCurve = seg.Curve IsNot Nothing
                Dim minDist As Double = Double.MaxValue
                If hasCurve Then
                    For Each txt In textPatterns
                        Dim d = DistToCurve(seg.Curve, MiddleCenter(txt))
                        If d < minDist Then minDist = d
                    Next
                End If
                Dim distStr = If(minDist = Double.MaxValue, "N/A", Math.Round(minDist, 0).ToString())
                Editor.WriteMessage($"{vbCrLf}[DEBUG] Seg NO-PAIR L={Math.Round(If(hasCurve, seg.Curve.Length, 0), 0)}mm | CurveNull={(Not hasCurve).ToString()} | MinDistToText={distStr}")
            Next

            ' Sort pairs: closest first
            pairs = pairs.OrderBy(Function(p) p.dist).ToList()

            ' === BƯỚC 2: Build adjacency and run bipartite matching ===
            Dim segIndex As New Dictionary(Of SteelSegment, Integer)
            ' Maps each segment to its index, used as the segment side of the matching.
            For i As Integer = 0 To segments.Count - 1
                segIndex(segments(i)) = i
            Next

            ' Only texts with at least one candidate get an index. Since pairs are already sorted
            ' by distance, texts are numbered by their own closest distance, and that is the order
            ' in which the matching tries them.
            Dim textIndex As New Dictionary(Of DBText, Integer)
            Dim textList As New List(Of DBText)
            For Each p In pairs
                If Not textIndex.ContainsKey(p.txt) Then
                    textIndex(p.txt) = textList.Count
                    textList.Add(p.txt)
                End If
            Next

            Dim nT = textList.Count
            Dim nS = segments.Count

            ' With no candidate pairs the matching is skipped, and every segment keeps its empty
            ' label.
            If nT > 0 AndAlso nS > 0 Then
                ' Build adjacency: textIdx → list of segIdx
                Dim adj(nT - 1) As List(Of Integer)
                ' The array was declared with upper bound nT - 1, so it holds nT lists, each
                ' filled here before use.
                For i As Integer = 0 To nT - 1 : adj(i) = New List(Of Integer)() : Next

                ' Pairs are read in ascending distance, so each text's list tries its closer
                ' segments first; duplicates are skipped.
                For Each p In pairs
                    Dim ti = textIndex(p.txt)
                    Dim si = segIndex(p.seg)
                    If Not adj(ti).Contains(si) Then adj(ti).Add(si)
                Next

                ' Bipartite matching (augmenting paths)
                Dim matchSeg(nS - 1) As Integer ' segIdx → textIdx (0-based, -1 = unmatched)
                ' -1 marks a free segment, which AugmentMatch tests for.
                For i As Integer = 0 To nS - 1 : matchSeg(i) = -1 : Next

                ' This is augmenting-path matching: each text gets a fresh visited array and may
                ' move earlier texts to other segments. For example, if text A is near segments 1
                ' and 2 (1 closer) and text B is near segment 1 only, A first takes 1, then B's
                ' search moves A to 2 and B takes 1. The result matches as many texts as possible,
                ' one per segment.
                For ti As Integer = 0 To nT - 1
                    Dim visited(nS - 1) As Boolean
                    AugmentMatch(ti, adj, matchSeg, visited)
                Next

                ' Apply results
                For si As Integer = 0 To nS - 1
                    ' Segments left at -1 keep their empty label and are reported as unmatched by
                    ' Execute.
                    If matchSeg(si) < 0 Then Continue For
                    Dim ti = matchSeg(si)
                    Dim seg = segments(si)
                    Dim txt = textList(ti)

                    ' Find the original pair data
                    Dim pair = pairs.FirstOrDefault(Function(p) p.txt Is txt AndAlso p.seg Is seg)
                    ' The original pair is looked up by reference to recover its parsed values and
                    ' distance.
                    If pair Is Nothing Then Continue For

                    ' Apply parsed data to segment
                    seg.SteelInfor.DK = pair.parsed.DK.ToString()
                    seg.SteelInfor.SL1 = pair.parsed.SL.ToString()
                    seg.SteelItem.DK = pair.parsed.DK
                    seg.SteelItem.SL = pair.parsed.SL

                    ' A mark is written only when the label contained one, so a mark set earlier
                    ' is not cleared.
                    If pair.parsed.HasSH Then
                        seg.SteelInfor.SH = pair.parsed.SH
                        seg.SteelItem.SH = pair.parsed.SH
                    End If

                    ' --- Apply L if parsed from text ---
                    If pair.parsed.HasL AndAlso modeHasL Then
                        ' The "0" format rounds to a whole number, for example 2450.6 becomes
                        ' "2451"; ClassifyAndMeasure later keeps this value only in length-bearing
                        ' modes.
                        seg.SteelInfor.DAI = pair.parsed.L.ToString("0")
                    End If

                    ' --- Store original extracted text position for trace ---
                    Dim traceResult As New SteelTextResult
                    With traceResult
                        ' Texts that were never added to the database carry a null ObjectId, and
                        ' both drawing steps then skip writing trace xdata for them.
                        .SourceTextId = txt.ObjectId
                        .SourceTextPosition = txt.MiddleCenter
                        .SH = pair.parsed.SH
                        .SL = pair.parsed.SL
                        .DK = pair.parsed.DK
                        .L = pair.parsed.L
                    End With
                    ' A later match for the same segment replaces the earlier record rather than
                    ' adding a duplicate.
                    If Not TraceMap.ContainsKey(seg) Then TraceMap.Add(seg, traceResult) Else TraceMap(seg) = traceResult

                    Editor.WriteMessage($"{vbCrLf}[DEBUG] Matched: ""{txt.TextString}"" → L={Math.Round(seg.Curve.Length, 0)}mm dist={Math.Round(pair.dist, 1)}")
                Next

                ' Diagnostic: log match count
                Editor.WriteMessage($"{vbCrLf}[DEBUG] BipartiteMatching: Matched={matchSeg.Count(Function(x) x >= 0)}/{nS}")
            End If

            ' === BƯỚC 3: SH-only texts for segments without SH (search by text center) ===
            If hasSH Then
                ' Each mark text goes to the nearest segment whose mark is still empty or "???".
                ' Once given, that segment stops qualifying, so texts earlier in the list claim
                ' first and a segment gets at most one mark from this step.
                For Each shTxt In shTexts
                    ' Blank mark texts are skipped so they cannot fill a mark with whitespace.
                    If String.IsNullOrEmpty(shTxt.TextString.Trim()) Then Continue For

                    Dim shCenter = shTxt.MiddleCenter

                    ' Marks are searched from the text centre, not through leaders, and within
                    ' twice the label radius, for example 1000 when the radius is 500.
                    Dim closestSeg As SteelSegment = segments _
                .Where(Function(s) DistToCurve(s.Curve, shCenter) < searchRadius * 2 _
                AndAlso (String.IsNullOrEmpty(s.SteelInfor.SH) OrElse s.SteelInfor.SH = "???")) _
                .OrderBy(Function(s) DistToCurve(s.Curve, shCenter)) _
                .FirstOrDefault

                    If closestSeg IsNot Nothing Then
                        closestSeg.SteelInfor.SH = shTxt.TextString.Trim()
                        closestSeg.SteelItem.SH = shTxt.TextString.Trim()
                    End If
                Next
            End If
        End Sub

        ''' <summary>
        ''' Internal pair used during match algorithm.
        ''' </summary>
        Private Class TextSegPair
            Public txt As DBText
            Public parsed As SteelTextResult
            Public seg As SteelSegment
            ''' <summary>
            ''' Distance from the reference point, either the far leader end or the text centre, to
            ''' the segment's flattened curve; it sets the pair order and so the matching
            ''' preference.
            ''' </summary>
            Public dist As Double
        End Class

        ''' <summary>
        ''' Augmenting path search for bipartite matching.
        ''' </summary>
        Private Function AugmentMatch(ti As Integer, adj As List(Of Integer)(),
                                       matchSeg As Integer(), visited As Boolean()) As Boolean
            ' Segments are tried in the order of the adjacency list, which is nearest first.
            For Each si In adj(ti)
                ' Each segment is visited at most once per search, which keeps the recursion
                ' finite and bounded by the number of segments.
                If visited(si) Then Continue For
                visited(si) = True
                ' A segment is taken if it is free, or if the text holding it can be moved to
                ' another segment of its own list.
                If matchSeg(si) = -1 OrElse AugmentMatch(matchSeg(si), adj, matchSeg, visited) Then
                    matchSeg(si) = ti
                    Return True
                End If
            Next
            ' False leaves the matches unchanged for this text, and it stays unmatched.
            Return False
        End Function

        ' =============================================================================
        '  Sub-4 + Sub-5 merged: CHECK Dụng - classify + measure length
        ' =============================================================================
        Private Sub ClassifyAndMeasure(segments As List(Of SteelSegment), modeHasL As Boolean)
            For Each seg In segments
                ' Classify the steel shape
                FindMatchSteel(seg.SteelInfor, seg.Curve)

                ' CHECK: User L > 0 → keep it; User L = 0 → measure length
                If Not (modeHasL AndAlso Not String.IsNullOrEmpty(seg.SteelInfor.DAI)) OrElse
                    seg.SteelInfor.DAI.ToDouble(0) = 0 Then
                    ' The measured length is used when the mode has no length, when DAI is empty,
                    ' or when DAI reads as 0. For example "SLφDK-L" with DAI "3500" keeps 3500,
                    ' while "SLφDK" always measures; 2999.6 gives "3000". Math.Round rounds half
                    ' to even, so 2500.5 gives "2500".
                    seg.SteelInfor.DAI = Math.Round(seg.Curve.Length, 0).ToString("0")
                End If
                If String.IsNullOrEmpty(seg.SteelInfor.Block) Then
                    ' "TH.2" is the default block when classification set none.
                    seg.SteelInfor.Block = "TH.2"
                End If
                ' Set key and name
                seg.SteelInfor.Key = seg.SteelInfor.Block.Replace(".", "_")
                ' The key is the block name with dots turned into underscores, for example "TH.2"
                ' gives "TH_2", while Name keeps the dotted form.
                seg.SteelInfor.Name = seg.SteelInfor.Block

                ' Default quantity when empty
                If String.IsNullOrEmpty(seg.SteelInfor.SL1) Then seg.SteelInfor.SL1 = "0"

                ' DT copies the final length, whether it came from the label or from measuring.
                seg.SteelInfor.DT = seg.SteelInfor.DAI
            Next
        End Sub


        ' =============================================================================
        '  Sub-4: DRAW Triển khai - unfold steel segments to sheet layout
        ' =============================================================================
        ' Returns False only when the placement drag is cancelled.
        Private Function DrawTrienKhai(segments As List(Of SteelSegment),
                                   tr As Transaction, btr As BlockTableRecord) As Boolean
            ' An empty list counts as success, so Execute still commits.
            If segments.Count = 0 Then Return True

            ' Calculate center of all curves
            Dim sumX As Double = 0, sumY As Double = 0, sumZ As Double = 0
            ' The jig's base point is the average of the flattened curves' midpoints; for example
            ' midpoints (0,0,0) and (1000,200,0) give (500,100,0).
            Dim cntc As Integer = 0
            For Each seg In segments
                If seg.Curve Is Nothing Then Continue For
                Dim c = Mat_Bang_Dam.Curves.MidPoint(seg.Curve)
                sumX += c.X : sumY += c.Y : sumZ += c.Z
                cntc += 1
            Next
            ' When no segment has a curve there is nothing to place, and the step still reports
            ' success.
            If cntc = 0 Then Return True

            Dim centercode = New Point3d(sumX / cntc, sumY / cntc, sumZ / cntc)
            Dim cvs As New List(Of Curve)
            ' Collect clones for jig preview
            For Each seg In segments
                If seg.Curve IsNot Nothing Then
                    ' The preview uses clones so dragging never moves the segment curves
                    ' themselves.
                    cvs.Add(TryCast(seg.Curve.Clone(), Curve))
                End If
            Next

            ' Jig for interactive placement
            Dim jig = New TrienKhaiJig(cvs, centercode, Editor.CurrentUserCoordinateSystem)
            Dim rs = Editor.Drag(jig)
            ' The preview clones are disposed whether the drag succeeded or not.
            cvs.ForEach(Sub(c) If c IsNot Nothing Then c.Dispose())

            ' A cancelled drag returns False, and Execute then leaves without committing.
            If rs.Status <> PromptStatus.OK Then Return False

            Dim ptResult = jig.ResultPoint
            ' Every curve moves by the same vector, so the layout keeps its shape; for example
            ' base (500,100) and pick (5500,100) shift each curve 5000 in X.
            Dim moveVec = ptResult - centercode

            ' Transform each segment from original position to final position
            For Each seg In segments
                If seg.Curve Is Nothing Then Continue For

                ' Detach segment curve (clone if it is already in the database)
                If Not seg.Curve.ObjectId.IsNull Then
                    ' A curve that already lives in the database is cloned so the drawing's
                    ' original is not moved.
                    seg.Curve = TryCast(seg.Curve.Clone(), Curve)
                End If

                ' The steel data is written onto the curve before it is moved and added to the
                ' database.
                seg.SteelInfor.SaveTo(seg.Curve)
                seg.MiddleCenter = Mat_Bang_Dam.Curves.MidPoint(seg.Curve)

                ' Move to final placement
                seg.Curve.TransformBy(Matrix3d.Displacement(moveVec))
                ' Add to database on the TC layer
                SetLayer(seg.Curve, "LA.TC")
                ' Added on layer "LA.TC" in the current space, inside the same transaction as the
                ' annotations.
                ToDatabase(seg.Curve, tr, btr)

                ' Save trace xdata
                If TraceMap.ContainsKey(seg) AndAlso Not TraceMap(seg).SourceTextId.IsNull Then
                    ' The source text's handle string and original position are stored on the
                    ' placed curve, and TraceSteelFromText reads the handle back to find the text.
                    seg.Curve.AddXdata(TraceXName, TraceMap(seg).SourceTextId.Handle.ToString(), TraceMap(seg).SourceTextPosition)
                End If

                ' Recomputed after the move, so the annotation xdata in CreateAnnotations records
                ' the placed position and not the original one.
                seg.MiddleCenter = Mat_Bang_Dam.Curves.MidPoint(seg.Curve)
            Next
            Return True
        End Function
        ' =============================================================================
        '  Sub-5: DRAW Ghi chú - annotation text at segment locations
        ' =============================================================================
        Private Sub CreateAnnotations(segments As List(Of SteelSegment),
                                       tr As Transaction, btr As BlockTableRecord)
            For Each seg In segments
                ' Segments without item data or a curve get no annotation.
                If seg.SteelItem Is Nothing OrElse seg.Curve Is Nothing Then Continue For
                ' Unlabelled segments are placed by DrawTrienKhai but receive no annotation.
                If seg.SteelInfor.DK.ToDouble(0) < 6 Then Continue For
                Try
                    Dim ents = Shop_Thep_Dam.SteelItemExts.
                        TaoGhiChu_fom_Shop_Dam(seg.SteelInfor, seg.Curve.ConvertToList,
                        tr, btr, True, Nothing, True)
                    If ents IsNot Nothing Then
                        ' Each annotation entity is tagged with the segment's placed midpoint,
                        ' and, when known, with the same trace xdata as the curve, so selecting an
                        ' annotation also leads back to the source text.
                        ents.ForEach(Sub(x)
                                         ' Save xdata with object data
                                         x.AddXdata("vallaVan.MBT.Connect", "", seg.MiddleCenter)
                                         ' Save trace xdata with original text position
                                         If TraceMap.ContainsKey(seg) AndAlso Not TraceMap(seg).SourceTextId.IsNull Then
                                             x.AddXdata(TraceXName, TraceMap(seg).SourceTextId.Handle.ToString(), TraceMap(seg).SourceTextPosition)
                                         End If
                                     End Sub)
                    End If
                Catch ex As Exception
                    ' Each segment has its own error handler, so one failed annotation is reported
                    ' and the rest are still drawn.
                    EDs.Princ("Lỗi tạo ghi chú: " & ex.Message)
                End Try
            Next
        End Sub

        ' =============================================================================
        '  TraceSteelFromText: Trace from a selected text/geometry
        '  - Select text (or any annotation) → finds linked steel + draws trace line
        '  - Select a steel on TC layer → finds original text source + draws trace line
        ' =============================================================================
        Friend Sub TraceSteelFromText()
            Try
                ' --- Step 1: Select objects ---
                Dim selPrev = EDs.ED.SelectImplied()
                If selPrev.Status <> PromptStatus.OK OrElse selPrev.Value.Count = 0 Then
                    Dim prso = New PromptSelectionOptions With {
                        .MessageForAdding = vbCrLf & "Chọn text gốc hoặc thép triển khai: ",
                        .SingleOnly = True
                    }
                    selPrev = EDs.ED.GetSelection(prso)
                    If selPrev.Status <> PromptStatus.OK Then Exit Sub
                End If
                Dim selIds = selPrev.Value.GetObjectIds().ToList()

                If selIds.Count = 0 Then Exit Sub

                ' The document lock is taken before the transaction and held until it ends.
                Using doclock = Document.LockDocument()
                Using tr = Start()
                    Dim btr = CType(tr.GetObject(Database.CurrentSpaceId, OpenMode.ForWrite), BlockTableRecord)
                    ' Only the first selected object is traced.
                    Dim id = selIds(0)
                    Dim ent = TryCast(tr.GetObject(id, OpenMode.ForRead), Entity)

                    ' --- Determine if clicked object is steel with TraceXName xdata ---
                    Dim xdata = ent.GetXdataForApplication(TraceXName)

                    ' Objects carrying this xdata are placed curves or annotations; element 0 is
                    ' the application name, and element 1 is the handle string of the source text.
                    If xdata IsNot Nothing Then
                        ' Direction: Steel → Original text
                        Dim data = xdata.AsArray()
                        If data.Length >= 2 Then
                            Dim handleStr = data(1).Value.ToString()
                            Dim textId = handleStr.GetObjectId(Nothing)
                            ' An erased or unresolved source text falls through to the "not found"
                            ' message.
                            If textId <> ObjectId.Null AndAlso Not textId.IsErased Then
                                Dim textEnt = TryCast(tr.GetObject(textId, OpenMode.ForRead), Entity)
                                If textEnt IsNot Nothing Then
                                    ' The marker runs from the steel's representative point to the
                                    ' text's, on "LA.KHAC" with colour 8, and is tagged
                                    ' "TRACE_LINE" so ClearTraceLines can remove it.
                                    Dim steelMid = GetEntityMidPoint(ent)   ' Steel midpoint
                                    Dim textPos = GetEntityMidPoint(textEnt)  ' Original text midpoint
                                    Dim tracer = New Line(steelMid, textPos)
                                    SetLayer(tracer, "LA.KHAC")
                                    tracer.ColorIndex = 8
                                    tracer.LinetypeScale = 5
                                    tracer.AddXdata(TraceXName, "TRACE_LINE")
                                    tracer.ToDatabase(tr, btr)
                                    EDs.Princ("← Đã tìm ngược text gốc từ thép triển khai.")
                                    tr.Commit()
                                    Exit Sub
                                End If
                            End If
                        End If
                        ' Committing here changes nothing, since nothing was added on this path.
                        EDs.Princ("Không tìm thấy text gốc. XData có thể đã bị xóa.")
                        tr.Commit()
                        Exit Sub
                    End If

                    ' Direction: Text/annotation → Steel
                    Dim textOrigin = GetEntityMidPoint(ent)
                    ' Origin is GetEntityMidPoint's "no point" result, so an object whose
                    ' representative point really is the origin is also rejected.
                    If textOrigin = Point3d.Origin Then
                        EDs.Princ("Đối tượng được chọn không hợp lệ.")
                        tr.Commit()
                        Exit Sub
                    End If

                    ' Find the steel whose xdata links to this text's handle
                    Dim matchSteel As Entity = Nothing
                    Dim steelPos As Point3d = Point3d.Origin
                    ' The clicked object's handle is compared with the handle strings stored by
                    ' DrawTrienKhai and CreateAnnotations.
                    Dim clickedHandle As String = id.Handle.ToString()

                    ' The current space is scanned in its own order and the first object linked to
                    ' this handle wins, which may be the placed curve or one of its annotations;
                    ' objects that fail to open are skipped.
                    For Each bobjId As ObjectId In btr
                        If bobjId.IsErased Then Continue For
                        Try
                            Dim sent = tr.GetObject(bobjId, OpenMode.ForRead)
                            Dim sxdata = sent.GetXdataForApplication(TraceXName)
                            If sxdata IsNot Nothing Then
                                Dim sdata = sxdata.AsArray()
                                If sdata.Length >= 2 AndAlso sdata(1).Value.ToString() = clickedHandle Then
                                    matchSteel = CType(sent, Entity)
                                    steelPos = GetEntityMidPoint(CType(sent, Entity))
                                    Exit For
                                End If
                            End If
                        Catch
                        End Try
                    Next

                    ' No link means Execute never placed a steel for this text, or its xdata is
                    ' gone.
                    If matchSteel Is Nothing Then
                        EDs.Princ("Không tìm thấy thép tương ứng. Vui lòng chạy Thống kê trước.")
                        tr.Commit()
                        Exit Sub
                    End If

                    ' Draw trace line from text to steel
                    Dim traceLine = New Line(textOrigin, steelPos)
                    SetLayer(traceLine, "LA.KHAC")
                    ' Colour 9 tells text-to-steel markers apart from the colour 8 steel-to-text
                    ' ones.
                    traceLine.ColorIndex = 9
                    traceLine.LinetypeScale = 5
                    traceLine.AddXdata(TraceXName, "TRACE_LINE")
                    traceLine.ToDatabase(tr, btr)

                    EDs.Princ("→ Đã tìm thép triển khai từ text gốc.")
                    tr.Commit()
                End Using
                End Using
            Catch ex As Exception
                ' Any exception, such as a selected object that does not open as an Entity, ends
                ' here with a message.
                EDs.Princ("Lỗi TraceSteelFromText: " & ex.Message)
            End Try
        End Sub

        ''' <summary>
        ''' Get a representative point for matching an entity.
        ''' DBText → MiddleCenter; Curve → MidPoint; Other → bounds center
        ''' </summary>
        Private Function GetEntityMidPoint(ent As Entity) As Point3d
            ' DBText uses its middle centre, curves their midpoint, and anything else the centre
            ' of its bounds; Origin is returned when no bounds exist, and callers check for it.
            Dim txt = TryCast(ent, DBText)
            If txt IsNot Nothing Then Return txt.MiddleCenter
            Dim cv = TryCast(ent, Curve)
            If cv IsNot Nothing Then Return cv.MidPoint
            If ent.Bounds.HasValue Then Return ent.Bounds.Value.MiddleCenter
            Return Point3d.Origin
        End Function

        ''' <summary>
        ''' Clear all trace lines (Lines with TraceXName "TRACE_LINE" xdata)
        ''' from the database.
        ''' </summary>
        Friend Sub ClearTraceLines()
            Dim erased As Integer = 0
            Try
                Using doclock = Document.LockDocument()
                Using tr = Start()
                    Dim btr = CType(tr.GetObject(Database.CurrentSpaceId, OpenMode.ForWrite), BlockTableRecord)
                    ' Every object in the current space is checked, but only Lines carrying this
                    ' xdata with "TRACE_LINE" are erased; placed curves store a handle there
                    ' instead, so they are kept.
                    For Each id As ObjectId In btr
                        If id.IsErased Then Continue For
                        Try
                            Dim line = TryCast(tr.GetObject(id, OpenMode.ForRead), Line)
                            If line Is Nothing Then Continue For
                            Dim xdata = line.GetXdataForApplication(TraceXName)
                            If xdata Is Nothing Then Continue For
                            Dim data = xdata.AsArray()
                            If data.Length >= 2 AndAlso data(1).Value.ToString() = "TRACE_LINE" Then
                                ' Lines are opened for read and upgraded only when they will be
                                ' erased.
                                line.UpgradeOpen()
                                line.Erase()
                                erased += 1
                            End If
                        Catch
                        End Try
                    Next
                    ' One commit removes all marked lines together; objects that failed to open
                    ' were skipped.
                    tr.Commit()
                End Using
                End Using
                ' The count is printed only after a successful commit.
                EDs.Princ("Đã xóa " & erased & " đường Line tìm thép.")
            Catch ex As Exception
                EDs.Princ("Lỗi khi xóa Trace Line: " & ex.Message)
            End Try
        End Sub

    End Module
End Namespace

' Read-only AutoCAD command that scans model space for entities carrying this application's xdata.
' It splits them into wall polylines, with their wall data kept in two dictionaries keyed by
' handle string, and derived entities, kept as rows of their xdata strings. Four independent
' checks (A–D) then run over those collections in order, each printing its own PASS/FAIL line.
' Their failure counts are summed into one final verdict. Shape-based distance helpers link
' derived entities to walls: the position of each derived entity is approximated from its bounding
' box.
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Runtime
Imports Acad = Autodesk.AutoCAD.ApplicationServices.Core.Application

Namespace Shop_Tuong
Public Class KiemTraCommands

    ''' <summary>
    ''' Tự kiểm shop TƯỜNG — chỉ chạy vào phần tường. Đọc-thuần (không sửa gì, rẻ tài nguyên, dùng lúc rảnh).
    ''' Các lỗi nhóm "copy" để dấu vết có thể đo: tag Id/tên double, tag cửa lạc Id, vỏ mồ côi (dọn chưa sạch),
    ''' partners trỏ tường chết/đã xa. PASS = không có dấu vết. Xuất cửa sổ lệnh.
    ''' </summary>
    <CommandMethod("TKIEMTRA_SXCAD")>
    Public Shared Sub TKIEMTRA_SXCAD()
        Dim acDoc = Acad.DocumentManager.MdiActiveDocument
        ' Exits silently when no drawing is active.
        If acDoc Is Nothing Then Exit Sub
        Dim db As Database = acDoc.Database
        Dim ed As Editor = acDoc.Editor
        Dim settings As WallSettings = WallSettings.Current
        ed.WriteMessage(vbLf & "── TỰ KIỂM SHOP TƯỜNG (chỉ đọc, không sửa gì) ──")
        ' Accumulates the failure counts of checks A to D for the final verdict.
        Dim tongFail As Integer = 0

        Try
            Using tr As Transaction = db.TransactionManager.StartTransaction()
                Dim bt As BlockTable = tr.GetObject(db.BlockTableId, OpenMode.ForRead)
                Dim ms As BlockTableRecord = tr.GetObject(bt(BlockTableRecord.ModelSpace), OpenMode.ForRead)

                ' === Gom tường ===
                Dim dsWall As New List(Of ObjectId)
                ' Keyed by handle string and always filled together with dataById, so any key
                ' found in plById can be used to index dataById.
                Dim plById As New Dictionary(Of String, Polyline)
                Dim dataById As New Dictionary(Of String, WallData)
                ' Each row holds {ObjectId, first string, second string, third string or ""}.
                ' Check C reads the second string as the owning wall's handle, and check B reads
                ' the third as the opening Id.
                Dim dsDanXuat As New List(Of Object())
                For Each oid As ObjectId In ms
                    Dim ent As Entity = TryCast(tr.GetObject(oid, OpenMode.ForRead), Entity)
                    If ent Is Nothing Then Continue For
                    Dim xd = ent.GetXDataForApplication(settings.AppName)
                    If xd Is Nothing Then Continue For
                    Dim codes As New List(Of String)
                    ' Disposes the ResultBuffer once its strings are copied out.
                    Using xd
                        For Each tv In xd.AsArray()
                            ' Only type-1000 string values are kept, in order, so positions in
                            ' codes count strings only and skip any other xdata types.
                            If tv.TypeCode = 1000 Then codes.Add(CStr(tv.Value))
                        Next
                    End Using
                    If codes.Count = 0 Then Continue For
                    ' An entity tagged "CENTERLINE" is kept only if it is also a Polyline with
                    ' readable wall data. Otherwise it is dropped entirely, not treated as a
                    ' derived entity.
                    If codes(0) = "CENTERLINE" OrElse WallEngine.ReadWallData(tr, oid) IsNot Nothing Then
                        Dim pl = TryCast(ent, Polyline)
                        Dim wd = WallEngine.ReadWallData(tr, oid)
                        If pl IsNot Nothing AndAlso wd IsNot Nothing Then
                            dsWall.Add(oid)
                            plById(oid.Handle.ToString()) = pl
                            dataById(oid.Handle.ToString()) = wd
                        End If
                    Else
                        ' Derived rows need at least two strings, and a missing third string
                        ' becomes "".
                        If codes.Count >= 2 Then
                            dsDanXuat.Add(New Object() {oid, codes(0), codes(1), If(codes.Count >= 3, codes(2), "")})
                        End If
                    End If
                Next
                ed.WriteMessage(vbLf & "Tường: " & dsWall.Count & " | entity dẫn xuất: " & dsDanXuat.Count)

                ' === A/B: tag tên & tag cửa lạc Id (lỗi nhóm copy) ===
                Dim dsTag As New Dictionary(Of String, Integer)
                ' Check A attaches each TAG entity to the nearest wall within 5500 units and
                ' counts tags per wall. A TAG with no wall in range is skipped.
                For Each xd In dsDanXuat
                    If CStr(xd(1)) <> "TAG" Then Continue For
                    Dim key = TimGanNhat(tr, plById, xd(0), 5500.0)
                    If key.Length = 0 Then Continue For
                    If Not dsTag.ContainsKey(key) Then dsTag(key) = 0
                    dsTag(key) += 1
                Next
                Dim failA As Integer = 0
                For Each kv In dsTag
                    ' A wall is counted once however many tags it has. For example, three tags add
                    ' 1 to failA, and the message reports 3.
                    If kv.Value >= 2 Then
                        failA += 1
                        InLoi(ed, "A", "Tường '" & TenTuong(dataById, kv.Key) & "' có " & kv.Value & " tag tên (double)", plById, kv.Key)
                    End If
                Next
                InKetQua(ed, "A. Tag tên tường (double)", failA)
                tongFail += failA

                Dim dsTagCua As New Dictionary(Of String, Integer)
                Dim failB As Integer = 0
                For Each xd In dsDanXuat
                    If CStr(xd(1)) <> "OPTAG" Then Continue For
                    Dim idCua = CStr(xd(3))
                    Dim wKey = TimGanNhat(tr, plById, xd(0), 5500.0)
                    If wKey.Length = 0 Then Continue For
                    ' The opening Id is tested against the nearest wall only, so a tag lying
                    ' closer to a neighbouring wall is reported as a mismatch against that
                    ' neighbour.
                    Dim okId As Boolean = WallEngine.CoCuaId(dataById(wKey), idCua)
                    If Not okId Then
                        failB += 1
                        InLoi(ed, "B", "Tag cửa Id '" & idCua & "' không khớp cửa nào của tường '" & TenTuong(dataById, wKey) & "'", plById, wKey)
                        Continue For
                    End If
                    ' The key joins wall handle and opening Id with "|", so equal Ids on different
                    ' walls are counted separately.
                    Dim kCua = wKey & "|" & idCua
                    If Not dsTagCua.ContainsKey(kCua) Then dsTagCua(kCua) = 0
                    dsTagCua(kCua) += 1
                    ' Testing for exactly 2 reports each doubled opening once. Four tags on one
                    ' opening add one failure, not three.
                    If dsTagCua(kCua) = 2 Then
                        failB += 1
                        InLoi(ed, "B", "Cửa Id '" & idCua & "' của tường '" & TenTuong(dataById, wKey) & "' có ≥2 tag (double)", plById, wKey)
                    End If
                Next
                InKetQua(ed, "B. Tag cửa (double / lạc Id)", failB)
                tongFail += failB

                ' === C: dẫn xuất đứng lơ lửng ở xa tường chủ (vỏ mồ côi sót sau dọn — lỗi nhóm copy) ===
                Dim failC As Integer = 0
                For Each xd In dsDanXuat
                    Dim t As String = CStr(xd(1))
                    ' Only FACE, HATCH and PLASTER rows are checked here, and every other derived
                    ' type is ignored.
                    If t <> "FACE" AndAlso t <> "HATCH" AndAlso t <> "PLASTER" Then Continue For
                    ' Unlike checks A and B, the owner comes from the entity's own stored handle
                    ' rather than from a nearest-wall search.
                    Dim wKeyA = CStr(xd(2))
                    Dim mo As Boolean = False
                    ' A handle that names no collected wall (deleted, not a wall, or empty) marks
                    ' the entity as orphaned.
                    If Not plById.ContainsKey(wKeyA) Then
                        mo = True
                    Else
                        Dim gang = plById(wKeyA)
                        ' The allowed distance grows with wall width. For example, width 200 gives
                        ' 5200 units.
                        Dim nguong = dataById(wKeyA).Width + 5000.0
                        ' If the entity cannot be measured, the helper returns Double.MaxValue, so
                        ' it is also counted as orphaned.
                        If KhoangCachToiTim(tr, xd(0), gang) > nguong Then mo = True
                    End If
                    If mo Then
                        failC += 1
                        ' Only the first 10 cases are printed, but failC still counts all of them.
                        If failC <= 10 Then InLoiViTri(ed, "C", t & " mồ côi (parent " & If(wKeyA.Length > 0, wKeyA, "?") & " chết/ở xa)", tr, xd(0))
                    End If
                Next
                InKetQua(ed, "C. Vỏ mồ côi (dấu vết copy chưa dọn)", failC)
                tongFail += failC

                ' === D: Partners stale — quan hệ giao trỏ tới tường đã chết/đã xa (dangle sau dọn) ===
                Dim failD As Integer = 0
                For Each wKeyA In plById.Keys
                    Dim gang = plById(wKeyA)
                    Dim data = dataById(wKeyA)
                    ' Each partner handle is checked for existence and then for distance from this
                    ' wall.
                    For Each pk In data.Partners
                        Dim xa As Boolean = False
                        If Not plById.ContainsKey(pk) Then
                            xa = True
                        Else
                            Dim gangPk = plById(pk)
                            Dim d As Double = Double.MaxValue
                            Try
                                ' The partner's start, end and midpoint are sampled, and the
                                ' smallest of their distances to this wall is kept.
                                Dim diems() As Point3d = {gangPk.StartPoint, gangPk.EndPoint, gangPk.GetPointAtDist(gangPk.Length / 2)}
                                For Each dm In diems
                                    Dim gClose = gang.GetClosestPointTo(dm, False)
                                    d = Math.Min(d, gClose.DistanceTo(dm))
                                Next
                            Catch
                            End Try
                            ' If sampling threw, d is still Double.MaxValue, so the partner counts
                            ' as too far. The threshold uses this wall's own width.
                            If d > data.Width + 5000.0 Then xa = True
                        End If
                        If xa Then
                            failD += 1
                            ' Printing is capped at 10 lines, as in check C.
                            If failD <= 10 Then InLoi(ed, "D", "Tường '" & TenTuong(dataById, wKeyA) & "' còn Partner stale (" & pk & ")", plById, wKeyA)
                        End If
                    Next
                Next
                InKetQua(ed, "D. Partners stale (quan hệ giao trỏ tường chết/xa)", failD)
                tongFail += failD

                ' Nothing was opened for write, so committing only ends the transaction.
                tr.Commit()
            End Using
        Catch ex As System.Exception
            ' Any exception stops all remaining checks, and the final verdict is not printed.
            ed.WriteMessage(vbLf & "Lỗi tự kiểm: " & ex.Message)
            Return
        End Try

        If tongFail = 0 Then
            ed.WriteMessage(vbLf & "══ KẾT QUẢ: PASS — không phát hiện dấu vết lỗi nhóm copy. ══")
        Else
            ed.WriteMessage(vbLf & "══ KẾT QUẢ: FAIL — " & tongFail & " lỗi (xem chi tiết ở trên; sửa cấu kiện liên quan hoặc báo dev). ══")
        End If
    End Sub

    ''' <summary>
    ''' Linear scan of all walls that returns the key of the closest wall at or under nguong, or ""
    ''' if none qualifies. Because the comparison is strict, ties keep the first wall found, and
    ''' cost grows with tags times walls.
    ''' </summary>
    Private Shared Function TimGanNhat(ByVal tr As Transaction, ByVal timPl As Dictionary(Of String, Polyline), ByVal idEnt As ObjectId, ByVal nguong As Double) As String
        Dim best As String = ""
        Dim bestD As Double = Double.MaxValue
        For Each kv In timPl
            Dim d = KhoangCachToiTim(tr, idEnt, kv.Value)
            If d <= nguong AndAlso d < bestD Then
                bestD = d : best = kv.Key
            End If
        Next
        Return best
    End Function

    ''' <summary>
    ''' Approximates the entity by the four corners and centre of its extents flattened to Z=0, then
    ''' returns the smallest distance from those points to the polyline (not extended). For example,
    ''' extents (0,0)–(100,50) against a polyline along y=-10 gives 10. A non-entity or any
    ''' exception returns Double.MaxValue.
    ''' </summary>
    Private Shared Function KhoangCachToiTim(ByVal tr As Transaction, ByVal idEnt As ObjectId, ByVal tim As Polyline) As Double
        Try
            Dim e As Entity = TryCast(tr.GetObject(idEnt, OpenMode.ForRead), Entity)
            If e Is Nothing Then Return Double.MaxValue
            Dim ex = e.GeometricExtents
            Dim diems() As Point3d = {
                New Point3d(ex.MinPoint.X, ex.MinPoint.Y, 0), New Point3d(ex.MaxPoint.X, ex.MinPoint.Y, 0),
                New Point3d(ex.MaxPoint.X, ex.MaxPoint.Y, 0), New Point3d(ex.MinPoint.X, ex.MaxPoint.Y, 0),
                New Point3d((ex.MinPoint.X + ex.MaxPoint.X) / 2, (ex.MinPoint.Y + ex.MaxPoint.Y) / 2, 0)}
            Dim d As Double = Double.MaxValue
            For Each di In diems
                d = Math.Min(d, tim.GetClosestPointTo(di, False).DistanceTo(di))
            Next
            Return d
        Catch
            Return Double.MaxValue
        End Try
    End Function

    ''' <summary>
    ''' Uses the trimmed wall name, and falls back to the handle when the wall is unknown or its
    ''' name is blank.
    ''' </summary>
    Private Shared Function TenTuong(ByVal timData As Dictionary(Of String, WallData), ByVal h As String) As String
        If timData.ContainsKey(h) AndAlso timData(h).Name.Trim().Length > 0 Then Return timData(h).Name.Trim()
        Return "(handle " & h & ")"
    End Function

    Private Shared Sub InKetQua(ByVal ed As Editor, ByVal ten As String, ByVal fail As Integer)
        ' A count of zero prints PASS with no count, and any other count prints FAIL with the
        ' number of errors.
        ed.WriteMessage(vbLf & "  [" & If(fail = 0, "PASS", "FAIL") & "] " & ten & If(fail > 0, " — " & fail & " lỗi", ""))
    End Sub

    ''' <summary>
    ''' Appends the wall's midpoint, rounded to integers, as a location hint. Any failure simply
    ''' omits the location.
    ''' </summary>
    Private Shared Sub InLoi(ByVal ed As Editor, ByVal muc As String, ByVal msg As String, ByVal timPl As Dictionary(Of String, Polyline), ByVal h As String)
        Dim buQuan As String = ""
        Try
            If timPl.ContainsKey(h) Then
                Dim mid = timPl(h).GetPointAtDist(timPl(h).Length / 2)
                buQuan = " @(" & CInt(mid.X) & "," & CInt(mid.Y) & ")"
            End If
        Catch
        End Try
        ed.WriteMessage(vbLf & "    [" & muc & "] " & msg & buQuan)
    End Sub

    ''' <summary>
    ''' Same output as InLoi, but the location is the centre of the entity's own extents, for
    ''' entities whose owning wall may not exist.
    ''' </summary>
    Private Shared Sub InLoiViTri(ByVal ed As Editor, ByVal muc As String, ByVal msg As String, ByVal tr As Transaction, ByVal idEnt As ObjectId)
        Dim buQuan As String = ""
        Try
            Dim e As Entity = TryCast(tr.GetObject(idEnt, OpenMode.ForRead), Entity)
            If e IsNot Nothing Then
                Dim ex = e.GeometricExtents
                buQuan = " @(" & CInt((ex.MinPoint.X + ex.MaxPoint.X) / 2) & "," & CInt((ex.MinPoint.Y + ex.MaxPoint.Y) / 2) & ")"
            End If
        Catch
        End Try
        ed.WriteMessage(vbLf & "    [" & muc & "] " & msg & buQuan)
    End Sub

End Class
End Namespace

' Turns the 3D solids a user selects in AutoCAD into one HTML page that replays construction in
' Three.js with running quantity and cost totals. ExportBIM4D reads storey elevations, measures
' each solid's axis-aligned box, picks a structural type from XData and shape, and takes volume
' and formwork area from quantity XData, a matching 2D footing curve or the box itself. Solids are
' grouped by storey and type, sorted by elevation and then TypeOrder, and written as JSON that
' GenerateHtml pastes into the page template. EscapeJs guards every string placed inside those
' literals, and FindStoreyIndex maps a height to a storey.
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.Runtime
Imports System.Collections.Generic
Imports System.Linq
Imports System.Text
Imports vallavan.Mat_Bang_Dam
Imports System.IO

Namespace Global.vallavan.Tao3D
''' <summary>
''' Holds three lookup tables keyed by the type keys that ExportBIM4D assigns. TypeOrder sets the
''' build order within a storey, and keys missing from it sort as 5, after walls. TypeColors gives
''' each phase its colour and TypeLabels its display label; the 'other' entries and the inline
''' defaults cover keys missing from a table. The synonyms footing, framing and slab share the order
''' of foundation, beam and floor, and they match the synonyms the generated viewer accepts when it
''' counts batches and totals.
''' </summary>
Public Class Bim4DExportManager

    ''' <summary>Thứ tự logic thi công: Móng → Cột → Dầm → Sàn → Tường</summary>
    Private Shared ReadOnly TypeOrder As New Dictionary(Of String, Integer) From {
        {"foundation", 0}, {"footing", 0},   ' Móng
        {"column", 1},                        ' Cột
        {"beam", 2}, {"framing", 2},          ' Dầm
        {"floor", 3}, {"slab", 3},            ' Sàn
        {"wall", 4},                           ' Tường
        {"other", 5}                           ' Khác
    }

    ''' <summary>Màu đặc trưng cho từng loại cấu kiện</summary>
    Private Shared ReadOnly TypeColors As New Dictionary(Of String, String) From {
        {"foundation", "#8C8C91"},
        {"column", "#A0A0A0"},
        {"beam", "#BEBEBE"},
        {"floor", "#C8C3B9"},
        {"wall", "#DCBEAA"},
        {"other", "#B0B0B0"}
    }

    ''' <summary>Tên hiển thị thân thiện theo loại cấu kiện</summary>
    Private Shared ReadOnly TypeLabels As New Dictionary(Of String, String) From {
        {"foundation", "Móng"},
        {"column", "Cột"},
        {"beam", "Dầm"},
        {"floor", "Sàn"},
        {"wall", "Tường"},
        {"other", "Khác"}
    }

    ''' <summary>
    ''' Giao diện lệnh trong AutoCAD (Autodesk Command Prompt)
    ''' </summary>
    <CommandMethod("BIM4D_SXCAD")>
    Public Sub RunExportBIM4D()
        ' The AutoCAD command entry only forwards to the shared ExportBIM4D, so the export keeps
        ' no instance state and can also be started from other code without the command.
        ExportBIM4D()
    End Sub

    ''' <summary>
    ''' Logic chính: quét 3D Solids trong bản vẽ, gom nhóm theo Tầng → Loại,
    ''' xuất ra file HTML với dữ liệu JSON nhúng (Self-contained).
    ''' </summary>
    Public Shared Sub ExportBIM4D()
        ' Works on the active drawing: every read below goes through its database, and every
        ' progress and error message goes to its command line.
        Dim doc As Document = Application.DocumentManager.MdiActiveDocument
        Dim db As Database = doc.Database
        Dim ed As Editor = doc.Editor

        ' Chọn quét tất cả 3D Solids
        Dim filterList As TypedValue() = {New TypedValue(DxfCode.Start, "3DSOLID")}
        ' The DXF start-code filter limits the selection to 3DSOLID entities, so nothing else the
        ' user picks reaches the extraction loops; those loops still type-check each id as Solid3d
        ' before using it.
        Dim psOpts As New PromptSelectionOptions With {
            .MessageForAdding = vbLf & "Chọn các 3D Solid để xuất BIM 4D Web Viewer: "
        }
        Dim psResult = ed.GetSelection(psOpts, New SelectionFilter(filterList))
        ' If the user cancels or selects nothing, the command ends before the save dialog appears
        ' and no file is written.
        If psResult.Status <> PromptStatus.OK Then Return

        ' Hộp thoại lưu tệp
        Dim dialog As New Microsoft.Win32.SaveFileDialog()
        dialog.Filter = "HTML 3D Viewer (*.html)|*.html"
        dialog.Title = "Hiển thị Tiến độ 4D BIM (sxCAD)"
        ' Only a default file name is proposed; the path the user finally chooses is used later
        ' both for writing and for highlighting the file in Explorer.
        dialog.FileName = "sxCAD_4D_Viewer.html"

        ' Cancelling the dialog returns False and ends the export before any geometry is read.
        If dialog.ShowDialog() <> True Then Exit Sub

        ed.WriteMessage(vbLf & "Đang phân tích cấu kiện 3D Solid...")

        ' Every later step runs inside this Try. Any System.Exception, including a failure while
        ' writing the file, is reported with its stack trace on the command line instead of
        ' propagating into AutoCAD, and in that case the summary and the Explorer step are
        ' skipped.
        Try
            ' =====================================================
            ' BƯỚC 1: Đọc dữ liệu StoryBlock (phân tầng từ lệnh Zmap)
            ' =====================================================
            Dim listStorey As New List(Of TangItem)
            ' listStoreyZ and listStoreyLevel are parallel lists. Index i holds the elevation and
            ' the display name of the same storey, and FindStoreyIndex returns an index that is
            ' valid in both.
            Dim listStoreyZ As New List(Of Double)
            Dim listStoreyLevel As New List(Of String)

            ' Storey reading is best effort. Any exception from locating or parsing the story
            ' block is swallowed and leaves listStorey empty or partly filled. The second source
            ' below is tried only when nothing at all was read.
            Try
                Dim originPoint As New Point3d(0, 0, 0)
                Dim resultBuffer As ResultBuffer = Nothing
                ' The search point is the origin. resultBuffer starts as Nothing and is read
                ' afterwards as the XData that describes the storeys.
                Dim objIdStory = StoryManages.FindStoryBlock(db, originPoint, resultBuffer)

                If Not objIdStory.IsNull AndAlso resultBuffer IsNot Nothing Then
                    Dim data = resultBuffer.AsArray()
                    ' Parsing starts at index 1, so the first XData element is skipped. It then
                    ' looks for runs of three consecutive 1000-code string values, and each run
                    ' becomes one TangItem with STT, HTang and CaoDo in that order.
                    Dim ii As Integer = 1
                    Do While (ii + 2) < data.Length
                        ' An element that does not fit moves the window by one, so stray values
                        ' are skipped until three strings line up again. Example: codes [x, 1000,
                        ' 1000, 1000, 1070, 1000, 1000, 1000] give two storeys, read at indices 1
                        ' and 5, and the loop stops at index 8.
                        If data(ii).TypeCode = 1000 AndAlso data(ii + 1).TypeCode = 1000 AndAlso data(ii + 2).TypeCode = 1000 Then
                            listStorey.Add(New TangItem With {
                                .STT = data(ii).Value.ToString,
                                .HTang = data(ii + 1).Value.ToString,
                                .CaoDo = data(ii + 2).Value.ToString
                            })
                            ii += 3
                        Else
                            ii += 1
                        End If
                    Loop
                    ed.WriteMessage(vbLf & $"[*] Đã đọc {listStorey.Count} tầng từ StoryBlock XData.")
                End If
            Catch
            End Try

            ' TangZManager is consulted only when the story block produced no storeys.
            If listStorey.Count = 0 Then
                listStorey = TangZManager.LoadTangZ()
                If listStorey.Count > 0 Then
                    ed.WriteMessage(vbLf & $"[*] Đã đọc {listStorey.Count} tầng từ TangZManager.")
                End If
            End If

            If listStorey.Count > 0 Then
                For Each tang In listStorey
                    Dim Z As Double = 0
                    ' A CaoDo that fails to parse leaves Z at 0. Such a storey is placed at
                    ' elevation 0 while its label still shows the original text.
                    Double.TryParse(tang.CaoDo, Z)
                    listStoreyZ.Add(Z)
                    ' Label example: STT '2' with CaoDo '3600' yields 'Tầng 2 (CĐ:3600)'. This
                    ' string is part of the grouping key and is shown in the viewer for every step
                    ' of that storey.
                    listStoreyLevel.Add("Tầng " & tang.STT & " (CĐ:" & tang.CaoDo & ")")
                Next
            Else
                ' Không có phân tầng → Tất cả nằm Tầng Cơ Sở (Z=0)
                listStoreyZ.Add(0)
                ' With no storey data a single base storey at elevation 0 is created.
                ' FindStoreyIndex then always returns 0, so every solid lands in one level.
                listStoreyLevel.Add("Tầng Cơ Sở")
                ed.WriteMessage(vbLf & "[!] Cảnh báo: Không tìm thấy phân tầng, nhóm tất cả vào Tầng Cơ Sở.")
            End If

            ' =====================================================
            ' BƯỚC 2: Trích xuất hình học 3D Solid (AABB Method)
            ' =====================================================
            Dim allMeshes As New List(Of MeshExportData)

            ' AutoCAD Coordinate Origin Shift: Subtract the master origin to keep bounds small
            Dim masterOffsetX As Double = Double.MaxValue
            ' The three offsets start at Double.MaxValue so that the first solid's minimum corner
            ' always replaces them. They end as the smallest X, Y and Z over all selected solids,
            ' each axis taken separately.
            Dim masterOffsetY As Double = Double.MaxValue
            Dim masterOffsetZ As Double = Double.MaxValue

            ' The selected ids are walked twice below, once to find the offsets and once to build
            ' the boxes, because every centre has to be shifted by the final minimum.
            Dim selIds As ObjectId() = psResult.Value.GetObjectIds()

            ' Bước 2a: Pre-scan Móng Đơn curves cho QTO 2D
            Dim mainCurveInfos As New Dictionary(Of String, MongDonInfor)
            ' One transaction serves the footing pre-scan and both passes. Objects are only opened
            ' for read, and the transaction is committed at the end of the block.
            Using tr0 As Transaction = db.TransactionManager.StartTransaction()
                Try
                    Dim bt0 As BlockTable = tr0.GetObject(db.BlockTableId, OpenMode.ForRead)
                    Dim btr0 As BlockTableRecord = tr0.GetObject(bt0(BlockTableRecord.ModelSpace), OpenMode.ForRead)
                    ' The pre-scan covers the whole model space, not only the selection, so a
                    ' footing curve can be matched to a solid even when the user did not pick the
                    ' curve.
                    For Each oid0 As ObjectId In btr0
                        Dim ent0 = TryCast(tr0.GetObject(oid0, OpenMode.ForRead), Entity)
                        ' Entities without bounds are skipped because their extents are needed to
                        ' build the centre key.
                        If ent0 Is Nothing OrElse Not ent0.Bounds.HasValue Then Continue For
                        Dim cv0 = TryCast(ent0, Curve)
                        ' Only curves that carry the named XData application are read.
                        ' MongDonInfor.ReadFrom may still return Nothing, and such a curve is then
                        ' ignored.
                        If cv0 IsNot Nothing AndAlso ent0.GetXDataForApplication("MONGDON_VALLAVAN_MB") IsNot Nothing Then
                            Dim inf As MongDonInfor = MongDonInfor.ReadFrom(cv0)
                            If inf IsNot Nothing Then
                                ' The key is the curve's bounding-box centre rounded to whole
                                ' drawing units, with Math.Round's default rounding to even.
                                ' Example: X 1000..2001 and Y 500..1500 give centre (1500.5, 1000)
                                ' and key '1500_1000'. Two curves with the same key overwrite each
                                ' other, so the last one in model-space order wins.
                                Dim cx = Math.Round((cv0.GeometricExtents.MinPoint.X + cv0.GeometricExtents.MaxPoint.X) / 2, 0)
                                Dim cy = Math.Round((cv0.GeometricExtents.MinPoint.Y + cv0.GeometricExtents.MaxPoint.Y) / 2, 0)
                                mainCurveInfos($"{cx}_{cy}") = inf
                            End If
                        End If
                    Next
                    If mainCurveInfos.Count > 0 Then
                        ed.WriteMessage(vbLf & $"[QTO] Pre-scan: Tìm thấy {mainCurveInfos.Count} 2D curves Móng Đơn")
                    End If
                Catch ex As Autodesk.AutoCAD.Runtime.Exception
                    ' Only AutoCAD runtime exceptions are caught here. The map keeps whatever was
                    ' collected before the error, and the extraction passes still run.
                    ed.WriteMessage(vbLf & $"[QTO] Pre-scan lỗi: {ex.Message}")
                End Try

                ' Phase 1: Find the minimum starting point of all objects
                For Each oid As ObjectId In selIds
                    ' Pass one reads only GeometricExtents. Ids that are not Solid3d are ignored
                    ' and do not affect the offsets.
                    Dim solid As Solid3d = TryCast(tr0.GetObject(oid, OpenMode.ForRead), Solid3d)
                    If solid IsNot Nothing Then
                        Dim ext = solid.GeometricExtents
                        If ext.MinPoint.X < masterOffsetX Then masterOffsetX = ext.MinPoint.X
                        If ext.MinPoint.Y < masterOffsetY Then masterOffsetY = ext.MinPoint.Y
                        If ext.MinPoint.Z < masterOffsetZ Then masterOffsetZ = ext.MinPoint.Z
                    End If
                Next

                ' If no selected id is a Solid3d, the offsets would stay at MaxValue. Resetting
                ' them to 0 keeps the later subtraction finite, and the empty mesh list then ends
                ' the command.
                If masterOffsetX = Double.MaxValue Then masterOffsetX = 0
                If masterOffsetY = Double.MaxValue Then masterOffsetY = 0
                If masterOffsetZ = Double.MaxValue Then masterOffsetZ = 0

                ' Phase 2: Extract individual Boxes relative to the massive coordinate shift
                For Each oid As ObjectId In selIds
                    ' Pass two builds one MeshExportData per solid. Non-solids are skipped, so
                    ' allMeshes can be shorter than the selection.
                    Dim curSolid As Solid3d = TryCast(tr0.GetObject(oid, OpenMode.ForRead), Solid3d)
                    If curSolid Is Nothing Then Continue For

                    ' All sizes come from the axis-aligned extents, so a rotated or irregular
                    ' solid is represented by the box that encloses it. The factor 0.001 applied
                    ' later turns these drawing units into the metre values the comments label.
                    Dim ext = curSolid.GeometricExtents

                    ' Absolute unit dimensions
                    Dim absW As Double = ext.MaxPoint.X - ext.MinPoint.X  ' Width X
                    ' absW is the X extent, absH the Y extent and absL the vertical Z extent; the
                    ' type rules below test absL as the height.
                    Dim absH As Double = ext.MaxPoint.Y - ext.MinPoint.Y  ' Height Y
                    Dim absL As Double = ext.MaxPoint.Z - ext.MinPoint.Z  ' Length Z

                    ' The absolute base position (Z-min)
                    Dim solidBaseZ As Double = ext.MinPoint.Z
                    Dim solidCenterZ As Double = (ext.MinPoint.Z + ext.MaxPoint.Z) / 2

                    ' The storey is chosen from the box's mid-height. storeyIdx is valid in both
                    ' parallel storey lists.
                    Dim storeyIdx As Integer = FindStoreyIndex(solidCenterZ, listStoreyZ)
                    ' A solid that matches no rule keeps 'other'. It sorts last, gets the 'other'
                    ' colour, and in the viewer it is never split into batches or added to the
                    ' quantity totals.
                    Dim typeKey As String = "other"

                    ' --- Structural type detection (priority-based) ---
                    Dim hasColumnXdata As Boolean = False
                    ' Each flag is set by scanning every XData application on the solid. Several
                    ' flags can be true at once, and the priority order below decides the type.
                    Dim hasBeamXdata As Boolean = False
                    Dim hasFoundationXdata As Boolean = False
                    Dim hasWallXdata As Boolean = False
                    Dim hasPrcFloorCategory As Boolean = False

                    ' XData for all registered applications comes back in one buffer. The scan
                    ' therefore looks at each application-name entry and, where needed, at the
                    ' value right after it.
                    Dim xdataBuf As ResultBuffer = curSolid.XData
                    If xdataBuf IsNot Nothing Then
                        Dim rbds = xdataBuf.AsArray()
                        For rbdindex As Integer = 0 To rbds.Length - 1
                            If rbds(rbdindex).TypeCode = DxfCode.ExtendedDataRegAppName Then
                                Dim appname As String = rbds(rbdindex).Value.ToString()
                                If appname = "MIVELIA.MBD.ColumnInfor.3DSOLID" Then hasColumnXdata = True
                                If appname = "MIVELIA.MBD.BeamInfor.3DSOLID" Then hasBeamXdata = True
                                If appname = "MIVELIA.MBD.MongCocInfor.3DSOLID" OrElse appname = "MIVELIA.MBD.MongDonInfor.3DSOLID" Then hasFoundationXdata = True
                                ' For the quantity application, the value directly after the name
                                ' must equal the wall type constant. The index check prevents
                                ' reading past the end when the name is the last entry.
                                If appname = QtoXdataConsts.QTO_APP AndAlso rbdindex + 1 < rbds.Length AndAlso CStr(rbds(rbdindex + 1).Value) = QtoXdataConsts.TYPE_WALL Then hasWallXdata = True
                                ' For this application the next ASCII string is a category. Floor
                                ' categories set the floor flag, and wall or layer categories set
                                ' the wall flag. Any other or missing category is decided by
                                ' height: above 1200 units gives a wall, otherwise a foundation.
                                ' Example: an uncategorised solid 2500 high becomes a wall, and
                                ' one 800 high becomes a foundation.
                                If appname = "MIVELIA.PRC.3DSOLID" Then
                                    Dim prcCategory As String = ""
                                    If rbdindex + 1 < rbds.Length AndAlso rbds(rbdindex + 1).TypeCode = DxfCode.ExtendedDataAsciiString Then
                                        prcCategory = rbds(rbdindex + 1).Value.ToString()
                                    End If

                                    If prcCategory = "SanBT" OrElse prcCategory = "Floor" Then
                                        hasPrcFloorCategory = True
                                    ElseIf prcCategory = "Wall" OrElse prcCategory = "Layer" Then
                                        hasWallXdata = True
                                    Else
                                        If absL > 1200 Then hasWallXdata = True Else hasFoundationXdata = True
                                    End If
                                End If
                            End If
                        Next
                    End If

                    ' The priority is foundation, then column, then beam, then floor category,
                    ' then wall. Each later rule runs only while typeKey is still 'other', so a
                    ' solid flagged both foundation and column becomes a foundation.
                    If hasFoundationXdata Then typeKey = "foundation"
                    If typeKey = "other" AndAlso hasColumnXdata Then typeKey = "column"
                    If typeKey = "other" AndAlso hasBeamXdata Then
                        ' Beam-tagged solids are reclassified by shape. Wider than 1000 in both
                        ' plan directions and at most 300 high gives a floor, e.g. 5000 x 4000 x
                        ' 150. At least 1500 high with the thinner plan side at most 600 gives a
                        ' wall, e.g. 200 x 4000 x 3000. Anything else stays a beam, e.g. 300 x
                        ' 6000 x 500.
                        If absW > 1000 AndAlso absH > 1000 AndAlso absL <= 300 Then
                            typeKey = "floor"
                        ElseIf absL >= 1500 AndAlso Math.Min(absW, absH) <= 600 Then
                            typeKey = "wall"
                        Else
                            typeKey = "beam"
                        End If
                    End If
                    ' Floor and wall XData apply only when nothing stronger matched, so a
                    ' column-tagged solid that also carries a wall marker stays a column.
                    If typeKey = "other" AndAlso hasPrcFloorCategory Then typeKey = "floor"
                    If typeKey = "other" AndAlso hasWallXdata Then typeKey = "wall"

                    ' --- QTO Resolution: XDATA-first, Box-fallback ---
                    Dim qtoVol As Double = 0
                    ' qtoVol and qtoForm stay 0 unless one of the two XData sources below fills
                    ' them. When both are still 0, the bounding-box estimate is used later.
                    Dim qtoForm As Double = 0

                    ' Quantity XData has the highest precedence. When present, it can override the
                    ' type decided above, it supplies the quantities through QtoCalculator, and
                    ' the footing-curve lookup is skipped entirely.
                    Dim qtoData = QtoXdataConsts.ReadQtoXdata(curSolid)
                    If qtoData IsNot Nothing Then
                        ' STEP 1: QTO XDATA-first (NEW format — instant read)
                        ed.WriteMessage(vbLf & $"[QTO-READ] Solid {oid.Handle}: TypeKey={qtoData.TypeKey} Data={qtoData.RawData}")
                        ' Known quantity type keys map onto the five viewer types, with pilecap,
                        ' stripfound and gradebeam all folded into foundation. Any other key
                        ' leaves the type from the flags unchanged.
                        Select Case qtoData.TypeKey
                            Case "column"
                                typeKey = "column"
                            Case "beam"
                                typeKey = "beam"
                            Case "floor"
                                typeKey = "floor"
                            Case "wall"
                                typeKey = "wall"
                            Case "foundation", "pilecap", "stripfound"
                                typeKey = "foundation"
                            Case "gradebeam"
                                typeKey = "foundation"
                        End Select
                        Dim qtoResult = QtoCalculator.Calculate(qtoData)
                        ' If Calculate returns Nothing, both quantities stay 0 and the box
                        ' estimate is used even though XData was present.
                        If qtoResult IsNot Nothing Then
                            qtoVol = qtoResult.BeTong
                            qtoForm = qtoResult.VanKhuon
                            ' Xay and Trat replace BeTong and VanKhuon in the same two fields when
                            ' they are positive. Example: BeTong 0.5 with Xay 1.8 reports a volume
                            ' of 1.8.
                            If qtoResult.Xay > 0 Then qtoVol = qtoResult.Xay
                            If qtoResult.Trat > 0 Then qtoForm = qtoResult.Trat
                            ed.WriteMessage(vbLf & $"[QTO-READ] → BeTong={Math.Round(qtoVol, 4)} VanKhuon={Math.Round(qtoForm, 4)}")
                        End If
                    Else
                        ' STEP 2: Fallback — Móng Đơn 2D XDATA
                        If hasFoundationXdata AndAlso mainCurveInfos.Count > 0 Then
                            ' This fallback runs only for foundation-flagged solids, and only when
                            ' the pre-scan found curves. The solid's plan centre is rounded
                            ' exactly like the curve keys, so a solid and a curve that are aligned
                            ' produce the same key.
                            Dim mdCx = Math.Round((ext.MinPoint.X + ext.MaxPoint.X) / 2, 0)
                            Dim mdCy = Math.Round((ext.MinPoint.Y + ext.MaxPoint.Y) / 2, 0)
                            Dim mongKey As String = $"{mdCx}_{mdCy}"
                            Dim matchedInfo As MongDonInfor = Nothing
                            If mainCurveInfos.ContainsKey(mongKey) Then
                                matchedInfo = mainCurveInfos(mongKey)
                            Else
                                ' When no key matches exactly, the nearest curve centre closer
                                ' than 500 drawing units wins. A tie keeps the first one found,
                                ' and nothing 500 or more away is matched. Example: solid key
                                ' (1500, 1000) against curve keys (1520, 1000) and (1500, 1300)
                                ' gives distances 20 and 300, so the first curve is used.
                                Dim bestDist As Double = 500.0
                                For Each kvp In mainCurveInfos
                                    Dim parts = kvp.Key.Split("_"c)
                                    Dim dx = Double.Parse(parts(0)) - mdCx
                                    Dim dy = Double.Parse(parts(1)) - mdCy
                                    Dim d = Math.Sqrt(dx * dx + dy * dy)
                                    If d < bestDist Then
                                        bestDist = d
                                        matchedInfo = kvp.Value
                                    End If
                                Next
                            End If
                            If matchedInfo IsNot Nothing Then
                                ' Every dimension is multiplied by 0.001, so these quantities come
                                ' out on the same metre scale as the box estimate.
                                Dim bMM = matchedInfo.B * 0.001
                                Dim hMM = matchedInfo.H * 0.001
                                Dim h1MM = matchedInfo.H1 * 0.001
                                Dim h2MM = matchedInfo.H2 * 0.001
                                Dim hdmMM = matchedInfo.Hdm * 0.001
                                Dim hcMM = matchedInfo.Hc * 0.001
                                Dim bcMM = matchedInfo.Bc * 0.001
                                ' bcb and hcb are Bc and Hc, each enlarged by 0.1 after scaling.
                                ' They form the far face of the tapered part in the volume
                                ' formula.
                                Dim bcb = bcMM + 0.1
                                Dim hcb = hcMM + 0.1
                                ' The volume is the sum of three parts: a B x H block of height
                                ' H1, a Bc x Hc block of height Hdm, and a tapered block of height
                                ' H2 between B x H and bcb x hcb, using h/6 x (ab + (a+c)(b+d) +
                                ' cd). Formwork covers only the side faces of the two straight
                                ' blocks. Example: B = H = 1000, H1 = 300, H2 = Hdm = 0 gives
                                ' volume 0.3 and area 2 x 2 x 0.3 = 1.2.
                                qtoVol = bMM * hMM * h1MM + bcMM * hcMM * hdmMM + (h2MM / 6.0) * (bMM * hMM + (bMM + bcb) * (hMM + hcb) + bcb * hcb)
                                qtoForm = 2 * (bMM + hMM) * h1MM + 2 * (bcMM + hcMM) * hdmMM
                                ed.WriteMessage(vbLf & $"[QTO-2D] Solid {oid.Handle}: B={matchedInfo.B} H={matchedInfo.H} H1={matchedInfo.H1} H2={matchedInfo.H2} Hdm={matchedInfo.Hdm} Hc={matchedInfo.Hc} Bc={matchedInfo.Bc} → BT={Math.Round(qtoVol, 4)} VK={Math.Round(qtoForm, 4)}")
                            Else
                                ' No curve matched, so both quantities stay 0 and the box estimate
                                ' below applies.
                                ed.WriteMessage(vbLf & $"[QTO-2D] Solid {oid.Handle}: KHONG tim thay 2D curve phu hop → dung BoundingBox")
                            End If
                        Else
                            ' Không có XDATA QTO → log
                            ed.WriteMessage(vbLf & $"[QTO-READ] Solid {oid.Handle}: KHONG CO QTO → dung BoundingBox fallback")
                        End If
                    End If

                    ' Prepare Offset Extracted Data
                    Dim meshData As New MeshExportData With {
                        .TypeKey = typeKey,
                        .LevelElevation = listStoreyZ(storeyIdx),
                        .LevelName = listStoreyLevel(storeyIdx),
                        .ElementName = oid.Handle.ToString(),
                        .WidthX = absW * 0.001,    ' m
                        .WidthY = absH * 0.001,    ' m
                        .HeightZ = absL * 0.001    ' m
                    }

                    ' QTO: dùng khối lượng từ XDATA nếu có
                    Dim minDx As Double
                    ' The mesh record built above holds the box size in metres, the storey
                    ' elevation and name found earlier, and the solid handle as its name. minDx
                    ' and minDy receive the plan centre relative to the master offset.
                    Dim minDy As Double
                    ' If either XData value is positive, both XData values are kept, even when the
                    ' other one is 0. Only when both are 0 does the box estimate replace them.
                    If qtoVol > 0 OrElse qtoForm > 0 Then
                        meshData.Volume = qtoVol
                        meshData.FormworkArea = qtoForm
                    Else
                        ' Default box-based QTO as fallback
                        meshData.Volume = meshData.WidthX * meshData.WidthY * meshData.HeightZ
                        Select Case typeKey
                            Case "foundation"
                                ' Foundations and columns get all four side faces. The column
                                ' above gives 2 x (0.4 + 0.3) x 3.0 = 4.2.
                                meshData.FormworkArea = 2 * (meshData.WidthX + meshData.WidthY) * meshData.HeightZ
                            Case "column"
                                meshData.FormworkArea = 2 * (meshData.WidthX + meshData.WidthY) * meshData.HeightZ
                            Case "beam"
                                ' Beams get the soffit plus two sides along the longer plan side.
                                ' A 300 x 6000 x 500 beam gives (0.3 + 2 x 0.5) x 6.0 = 7.8.
                                Dim minD = Math.Min(meshData.WidthX, meshData.WidthY)
                                Dim maxD = Math.Max(meshData.WidthX, meshData.WidthY)
                                meshData.FormworkArea = (minD + 2 * meshData.HeightZ) * maxD
                            Case "floor"
                                ' Floors use only the plan area, e.g. 5000 x 4000 gives 20.
                                meshData.FormworkArea = meshData.WidthX * meshData.WidthY
                            Case "wall"
                                ' Walls count both faces along the longer plan side. A 200 x 4000
                                ' x 3000 wall gives 2 x 4.0 x 3.0 = 24.
                                meshData.FormworkArea = 2 * Math.Max(meshData.WidthX, meshData.WidthY) * meshData.HeightZ
                            Case Else
                                meshData.FormworkArea = 0
                        End Select
                    End If

                    ' Save relative offset from the start of the drawing (Ground origin 0,0,0)
                    minDx = ((ext.MinPoint.X + ext.MaxPoint.X) / 2) - masterOffsetX
                    ' Plan centres are measured from the minimum corner of all solids, so exported
                    ' coordinates stay small even when the drawing sits far from the world origin.
                    ' Example: a centre at X 1002000 with an offset of 1000000 exports as 2.0.
                    minDy = ((ext.MinPoint.Y + ext.MaxPoint.Y) / 2) - masterOffsetY
                    Dim centerZ As Double = solidCenterZ - masterOffsetZ

                    meshData.CenterX = minDx * 0.001
                    ' Axes are swapped for the viewer, whose Y points up. Drawing Z becomes
                    ' CenterY and drawing Y becomes CenterZ, which matches the h and l sizes
                    ' written to the JSON.
                    meshData.CenterY = centerZ * 0.001  ' WebGL Y is Architecture Z
                    meshData.CenterZ = minDy * 0.001  ' WebGL Z is Architecture Y

                    allMeshes.Add(meshData)
                Next

                ' Committing changes nothing in the drawing, because every object was opened for
                ' read.
                tr0.Commit()
            End Using

            ' When no solids were found, no file is written; the Return leaves through the outer
            ' Try without an error.
            If allMeshes.Count = 0 Then
                ed.WriteMessage(vbLf & "Không tìm thấy cấu kiện 3D Solid hợp lệ.")
                Return
            End If

            ' =====================================================
            ' BƯỚC 3: Gom nhóm theo Tầng → Loại cấu kiện
            ' =====================================================
            ' Sắp xếp: Z tầng tăng dần → Thứ tự loại (Móng→Cột→Dầm→Sàn→Tường)
            Dim grouped = allMeshes.GroupBy(Function(m) New With {Key m.LevelName, Key m.LevelElevation, Key m.TypeKey})
            ' Groups are keyed on storey name, storey elevation and type key together. They are
            ' sorted by elevation and then by TypeOrder. LINQ OrderBy is stable, so groups that
            ' tie keep the order in which their first solid was selected. Each resulting group
            ' becomes one raw phase of the animation.
            Dim sortedGroups = grouped.OrderBy(Function(g) g.Key.LevelElevation) _
                                      .ThenBy(Function(g) If(TypeOrder.ContainsKey(g.Key.TypeKey), TypeOrder(g.Key.TypeKey), 5)) _
                                      .ToList()

            ' =====================================================
            ' BƯỚC 4: Sinh JSON cho từng Phase
            ' =====================================================
            Dim phasesJson As New StringBuilder()
            ' The phase array is assembled by hand, with a separator added before every item after
            ' the first.
            phasesJson.Append("[")

            Dim phaseIdx As Integer = 0
            For Each g In sortedGroups
                If phaseIdx > 0 Then phasesJson.Append(",")

                ' These fallbacks match the 'other' entries and are used for any key missing from
                ' the tables.
                Dim colorHex As String = If(TypeColors.ContainsKey(g.Key.TypeKey), TypeColors(g.Key.TypeKey), "#B0B0B0")
                Dim label As String = If(TypeLabels.ContainsKey(g.Key.TypeKey), TypeLabels(g.Key.TypeKey), "Khác")

                phasesJson.Append("{")
                ' phase is the zero-based position in sorted order. The viewer builds its own step
                ' numbering and does not read this field.
                phasesJson.Append($"""phase"":{phaseIdx},")
                ' Strings go through EscapeJs because the JSON is later pasted into the page as a
                ' JavaScript literal. Colour values come from the fixed table and are written as
                ' they are.
                phasesJson.Append($"""level"":""{EscapeJs(g.Key.LevelName)}"",")
                phasesJson.Append($"""type"":""{EscapeJs(g.Key.TypeKey)}"",")
                phasesJson.Append($"""label"":""{EscapeJs(label)}"",")
                phasesJson.Append($"""color"":""{colorHex}"",")
                ' count equals the number of meshes in the group and feeds the viewer's total
                ' element count.
                phasesJson.Append($"""count"":{g.Count()},")
                phasesJson.Append("""meshes"":[")

                Dim meshIdx As Integer = 0
                For Each m In g
                    If meshIdx > 0 Then phasesJson.Append(",")
                    ' Numbers are rounded to four decimals and formatted with the invariant
                    ' culture, so the decimal separator is always a dot, as JSON requires,
                    ' whatever the regional settings of the machine.
                    Dim sx As String = Math.Round(m.CenterX, 4).ToString(Globalization.CultureInfo.InvariantCulture)
                    Dim sy As String = Math.Round(m.CenterY, 4).ToString(Globalization.CultureInfo.InvariantCulture)
                    Dim sz As String = Math.Round(m.CenterZ, 4).ToString(Globalization.CultureInfo.InvariantCulture)
                    Dim sw As String = Math.Round(m.WidthX, 4).ToString(Globalization.CultureInfo.InvariantCulture)
                    ' Field mapping for the viewer box: w is the X size, h the vertical size and l
                    ' the drawing-Y size, matching BoxGeometry(w, h, l) in the page.
                    Dim sh As String = Math.Round(m.HeightZ, 4).ToString(Globalization.CultureInfo.InvariantCulture)
                    Dim sl As String = Math.Round(m.WidthY, 4).ToString(Globalization.CultureInfo.InvariantCulture)
                    ' QTO dữ liệu
                    Dim sVol As String = Math.Round(m.Volume, 4).ToString(Globalization.CultureInfo.InvariantCulture)
                    Dim sArea As String = Math.Round(m.FormworkArea, 4).ToString(Globalization.CultureInfo.InvariantCulture)

                    ' The doubled braces in the interpolated string produce the literal braces
                    ' around each mesh object.
                    phasesJson.Append($"{{""x"":{sx},""y"":{sy},""z"":{sz},""w"":{sw},""h"":{sh},""l"":{sl},""vol"":{sVol},""area"":{sArea}}}")
                    meshIdx += 1
                Next

                phasesJson.Append("]}")
                phaseIdx += 1
            Next

            phasesJson.Append("]")

            ' The project name is the drawing's document name without its folder or extension.
            Dim projectName As String = Path.GetFileNameWithoutExtension(doc.Name)
            Dim htmlContent As String = GenerateHtml(phasesJson.ToString(), phaseIdx, projectName)

            ' =====================================================
            ' BƯỚC 5: Ghi file & mở
            ' =====================================================
            File.WriteAllText(dialog.FileName, htmlContent, Encoding.UTF8)

            ' This point is reached only after the file was written. A write failure jumps to the
            ' catch and skips this summary and the Explorer step.
            ed.WriteMessage(vbLf & "═══════════════════════════════════════════════════")
            ed.WriteMessage(vbLf & "ĐÃ XUẤT 4D BIM VIEWER THÀNH CÔNG:")
            ed.WriteMessage(vbLf & $"- {allMeshes.Count} cấu kiện 3DSolid")
            ' phaseIdx counts storey-and-type groups. The viewer later splits each group into
            ' batches and two sub-steps, so it shows more steps than this number.
            ed.WriteMessage(vbLf & $"- {phaseIdx} giai đoạn thi công (Móng → Tường)")
            ed.WriteMessage(vbLf & $"Tệp: {dialog.FileName}")
            ed.WriteMessage(vbLf & "Mở file HTML bằng trình duyệt Web để bắt đầu mô phỏng.")
            ed.WriteMessage(vbLf & "═══════════════════════════════════════════════════")

            If File.Exists(dialog.FileName) Then
                ' Explorer is started with /select so the new file is highlighted. The path is
                ' quoted so that folders with spaces still work.
                mdl_vallavan_chung.OpenShell("explorer.exe", "/select,""" & dialog.FileName & """")
            End If

        Catch ex As System.Exception
            ed.WriteMessage(vbLf & "[Lỗi Export BIM4D]: " & ex.Message & vbLf & ex.StackTrace)
        End Try
    End Sub

    ''' <summary>
    ''' Escape chuỗi dành cho JSON/JS an toàn.
    ''' </summary>
    Friend Shared Function EscapeJs(s As String) As String
        ' Null and empty input both return an empty string.
        If String.IsNullOrEmpty(s) Then Return ""
        ' Backslashes are doubled first, so the backslashes then added in front of quotes are not
        ' doubled again. Line breaks are removed rather than escaped. Example: C:\x "y" becomes
        ' C:\\x \"y\".
        Return s.Replace("\", "\\").Replace("""", "\""").Replace(vbLf, "").Replace(vbCr, "")
    End Function

    ''' <summary>
    ''' Returns the highest index whose elevation, lowered by a 100-unit tolerance, is at or below
    ''' zValue, scanning from the last entry down. With elevations [0, 3300, 6600], a centre at 3250
    ''' fails 6500, passes 3200 and gets index 1. A centre at -500 passes nothing and keeps the
    ''' default 0. ExportBIM4D always passes at least one elevation, so index 0 is valid.
    ''' </summary>
    Private Shared Function FindStoreyIndex(zValue As Double, storeyElevations As List(Of Double)) As Integer
        Dim idx = 0
        For z = storeyElevations.Count - 1 To 0 Step -1
            If zValue >= storeyElevations(z) - 100 Then
                idx = z
                Exit For
            End If
        Next
        Return idx
    End Function

    ''' <summary>
    ''' Tạo tệp HTML 4D BIM Viewer với Three.js, JSON nhúng sẵn.
    ''' </summary>
    Private Shared Function GenerateHtml(phasesJson As String, totalPhases As Integer, projectName As String) As String
        ' Builds the page in one StringBuilder with two placeholders, ___PROJECT_NAME___ and
        ' ___PHASESJSON___. Both are replaced only after the whole template has been assembled, so
        ' the template text itself never depends on the data.
        Dim sb As New StringBuilder()

        sb.Append("<!DOCTYPE html>" & vbLf)
        sb.Append("<html lang=""vi"">" & vbLf)
        sb.Append("<head>" & vbLf)
        sb.Append("<meta charset=""UTF-8"">" & vbLf)
        sb.Append("<meta name=""viewport"" content=""width=device-width, initial-scale=1.0"">" & vbLf)
        ' The project-name placeholder appears here and again in the header, and the Replace at
        ' the end fills both.
        sb.Append("<title>sxCAD 4D BIM — ___PROJECT_NAME___</title>" & vbLf)

        ' CSS
        sb.Append("<style>" & vbLf)
        sb.Append("* { margin:0; padding:0; box-sizing:border-box; }" & vbLf)
        sb.Append("body { font-family: 'Segoe UI', system-ui, sans-serif; background: #1a1a2e; color: #e0e0e0; overflow: hidden; height: 100vh; }" & vbLf)
        sb.Append("#canvas-container { width: 100%; height: 100vh; position: relative; }" & vbLf)
        sb.Append("canvas { display: block; }" & vbLf)
        sb.Append(vbLf)

        ' Bottom Control Bar
        sb.Append("#controls {" & vbLf)
        sb.Append("    position: fixed; bottom: 0; left: 0; right: 0;" & vbLf)
        sb.Append("    background: linear-gradient(transparent, rgba(10,10,30,0.97) 30%);" & vbLf)
        sb.Append("    padding: 24px 24px 16px; z-index: 10;" & vbLf)
        sb.Append("}" & vbLf)
        sb.Append("#timeline-row { display: flex; align-items: center; gap: 10px; margin-bottom: 8px; }" & vbLf)
        sb.Append("#timeline {" & vbLf)
        sb.Append("    flex: 1; height: 6px; -webkit-appearance: none; appearance: none;" & vbLf)
        sb.Append("    background: rgba(255,255,255,0.15); border-radius: 3px; outline: none; cursor: pointer;" & vbLf)
        sb.Append("}" & vbLf)
        sb.Append("#timeline::-webkit-slider-thumb {" & vbLf)
        sb.Append("    -webkit-appearance: none; width: 18px; height: 18px; border-radius: 50%;" & vbLf)
        sb.Append("    background: #4fc3f7; cursor: pointer; box-shadow: 0 0 10px rgba(79,195,247,0.5);" & vbLf)
        sb.Append("}" & vbLf)
        sb.Append(".btn {" & vbLf)
        sb.Append("    width: 36px; height: 36px; border: none; border-radius: 50%;" & vbLf)
        sb.Append("    background: rgba(255,255,255,0.12); color: #fff; font-size: 14px;" & vbLf)
        sb.Append("    cursor: pointer; display: flex; align-items: center; justify-content: center;" & vbLf)
        sb.Append("    transition: all 0.2s; flex-shrink: 0;" & vbLf)
        sb.Append("}" & vbLf)
        sb.Append(".btn:hover { background: rgba(79,195,247,0.3); }" & vbLf)
        sb.Append(".btn.active { background: #4fc3f7; color: #1a1a2e; }" & vbLf)
        sb.Append("#info-row { display: flex; gap: 16px; align-items: center; flex-wrap: wrap; }" & vbLf)
        sb.Append("#phase-label { font-size: 16px; font-weight: 600; color: #4fc3f7; }" & vbLf)
        sb.Append("#phase-info { font-size: 13px; opacity: 0.8; }" & vbLf)
        sb.Append("#progress { font-size: 12px; opacity: 0.5; }" & vbLf)
        sb.Append("#speed-label { font-size: 11px; opacity: 0.5; min-width: 24px; text-align: center; }" & vbLf)
        sb.Append(vbLf)

        ' Header
        sb.Append("#header {" & vbLf)
        sb.Append("    position: fixed; top: 0; left: 0; right: 0;" & vbLf)
        sb.Append("    background: linear-gradient(rgba(10,10,30,0.92), transparent);" & vbLf)
        sb.Append("    padding: 14px 20px; z-index: 10; display: flex; align-items: center; gap: 14px;" & vbLf)
        sb.Append("}" & vbLf)
        sb.Append("#logo { font-size: 20px; font-weight: 700; color: #4fc3f7; }" & vbLf)
        sb.Append("#project-name { font-size: 13px; opacity: 0.6; }" & vbLf)
        sb.Append(vbLf)

        ' Legend
        sb.Append("#legend {" & vbLf)
        sb.Append("    position: fixed; top: 60px; right: 16px; z-index: 10;" & vbLf)
        sb.Append("    background: rgba(20,20,40,0.88); border-radius: 10px;" & vbLf)
        sb.Append("    padding: 12px 14px; font-size: 11px; backdrop-filter: blur(10px);" & vbLf)
        sb.Append("    border: 1px solid rgba(255,255,255,0.08);" & vbLf)
        sb.Append("}" & vbLf)
        sb.Append(".legend-item { display: flex; align-items: center; gap: 6px; margin: 3px 0; }" & vbLf)
        sb.Append(".legend-dot { width: 10px; height: 10px; border-radius: 2px; }" & vbLf)
        sb.Append(".legend-wire { width: 10px; height: 10px; border: 1.5px dashed; border-radius: 2px; background: transparent; }" & vbLf)
        sb.Append(vbLf)

        ' Stats panel
        sb.Append("/* Stats panel */" & vbLf)
        sb.Append("#stats {" & vbLf)
        sb.Append("    position: fixed; top: 60px; left: 16px; z-index: 10;" & vbLf)
        sb.Append("    background: rgba(20,20,40,0.88); border-radius: 10px;" & vbLf)
        sb.Append("    padding: 14px 16px; font-size: 12px; backdrop-filter: blur(10px);" & vbLf)
        sb.Append("    border: 1px solid rgba(255,255,255,0.08); min-width: 200px;" & vbLf)
        sb.Append("    max-height: calc(100vh - 140px); overflow-y: auto;" & vbLf)
        sb.Append("}" & vbLf)
        sb.Append("#stats::-webkit-scrollbar { width: 4px; }" & vbLf)
        sb.Append("#stats::-webkit-scrollbar-thumb { background: rgba(255,255,255,0.2); border-radius: 2px; }" & vbLf)
        sb.Append(vbLf)

        sb.Append(".stat-row { display: flex; justify-content: space-between; margin: 4px 0; }" & vbLf)
        sb.Append(".stat-label { opacity: 0.6; }" & vbLf)
        sb.Append(".stat-val { font-weight: 600; color: #4fc3f7; }" & vbLf)
        sb.Append("#progress-bar-wrap {" & vbLf)
        sb.Append("    height: 4px; background: rgba(255,255,255,0.1); border-radius: 2px; margin-top: 8px; margin-bottom: 8px;" & vbLf)
        sb.Append("}" & vbLf)
        sb.Append("#progress-bar {" & vbLf)
        sb.Append("    height: 100%; background: linear-gradient(90deg, #4fc3f7, #81d4fa); border-radius: 2px;" & vbLf)
        sb.Append("    transition: width 0.5s ease; width: 0%;" & vbLf)
        sb.Append("}" & vbLf)
        sb.Append(".stat-group-title {" & vbLf)
        sb.Append("    margin-top: 10px; font-weight: 700; opacity: 0.8; font-size: 11px; text-transform: uppercase;" & vbLf)
        sb.Append("    border-bottom: 1px solid rgba(255,255,255,0.1); padding-bottom: 3px; margin-bottom: 4px; color: #81d4fa;" & vbLf)
        sb.Append("}" & vbLf)
        sb.Append(vbLf)

        ' 5D BIM Cost & Gantt chart
        sb.Append("/* 5D BIM Cost */" & vbLf)
        sb.Append(".cost-total { margin-top: 12px; padding-top: 8px; border-top: 1px dashed rgba(255,255,255,0.2); }" & vbLf)
        sb.Append(".cost-total .stat-val { font-size: 15px; color: #ffeb3b; text-shadow: 0 0 5px rgba(255,235,59,0.3); }" & vbLf)
        sb.Append(vbLf)

        sb.Append("/* Gantt Chart */" & vbLf)
        sb.Append("#gantt-container {" & vbLf)
        ' The Gantt strip sits just above the fixed control bar. Each bar flexes to share the
        ' width, with a 3px minimum, so a long timeline scrolls horizontally.
        sb.Append("    position: fixed; bottom: 84px; left: 24px; right: 24px; height: 28px;" & vbLf)
        sb.Append("    background: rgba(20,20,40,0.8); border-radius: 4px; display: flex;" & vbLf)
        sb.Append("    overflow-x: auto; overflow-y: hidden; z-index: 10;" & vbLf)
        sb.Append("    border: 1px solid rgba(255,255,255,0.1); backdrop-filter: blur(5px);" & vbLf)
        sb.Append("}" & vbLf)
        sb.Append("#gantt-container::-webkit-scrollbar { height: 4px; }" & vbLf)
        sb.Append("#gantt-container::-webkit-scrollbar-thumb { background: rgba(79,195,247,0.5); border-radius: 2px; }" & vbLf)
        sb.Append(".gantt-bar {" & vbLf)
        sb.Append("    flex: 1; min-width: 3px; height: 100%; border-right: 1px solid rgba(0,0,0,0.4);" & vbLf)
        ' Bars stay dimmed until the step they stand for has been reached; setPhase adds the
        ' active class.
        sb.Append("    cursor: pointer; opacity: 0.3; transition: opacity 0.2s;" & vbLf)
        sb.Append("}" & vbLf)
        sb.Append(".gantt-bar:hover { opacity: 0.8 !important; }" & vbLf)
        sb.Append(".gantt-bar.active { opacity: 1; border-bottom: 3px solid #fff; box-shadow: 0 0 8px inset rgba(255,255,255,0.3); }" & vbLf)
        sb.Append(vbLf)

        sb.Append("/* Sun Control */" & vbLf)
        sb.Append("#sun-control {" & vbLf)
        sb.Append("    display: flex; align-items: center; gap: 8px; margin-left: auto;" & vbLf)
        sb.Append("    background: rgba(255,255,255,0.1); padding: 5px 12px; border-radius: 20px;" & vbLf)
        sb.Append("}" & vbLf)
        sb.Append("#sun-slider { width: 80px; -webkit-appearance: none; height: 4px; background: #ffca28; border-radius: 2px; outline: none; }" & vbLf)
        sb.Append("#sun-slider::-webkit-slider-thumb { -webkit-appearance: none; width: 14px; height: 14px; border-radius: 50%; background: #fff; cursor: pointer; box-shadow: 0 0 5px #ffca28; }" & vbLf)
        sb.Append(vbLf)

        ' Settings panel
        sb.Append("/* Settings panel */" & vbLf)
        sb.Append("#settings-panel {" & vbLf)
        sb.Append("    position: fixed; top: 50%; left: 50%; transform: translate(-50%, -50%);" & vbLf)
        sb.Append("    background: rgba(20, 20, 45, 0.96); border-radius: 16px;" & vbLf)
        sb.Append("    padding: 24px 28px; z-index: 100; min-width: 340px;" & vbLf)
        sb.Append("    backdrop-filter: blur(20px); border: 1px solid rgba(79,195,247,0.2);" & vbLf)
        ' The settings panel and its overlay stay hidden until toggleSettings adds the show class
        ' to both.
        sb.Append("    box-shadow: 0 20px 60px rgba(0,0,0,0.5); display: none;" & vbLf)
        sb.Append("}" & vbLf)
        sb.Append("#settings-panel.show { display: block; }" & vbLf)
        sb.Append("#settings-overlay {" & vbLf)
        sb.Append("    position: fixed; inset: 0; background: rgba(0,0,0,0.5); z-index: 99; display: none;" & vbLf)
        sb.Append("}" & vbLf)
        sb.Append("#settings-overlay.show { display: block; }" & vbLf)
        sb.Append(".settings-title { font-size: 16px; font-weight: 700; color: #4fc3f7; margin-bottom: 16px; }" & vbLf)
        sb.Append(".setting-row {" & vbLf)
        sb.Append("    display: flex; align-items: center; justify-content: space-between;" & vbLf)
        sb.Append("    padding: 8px 0; border-bottom: 1px solid rgba(255,255,255,0.06);" & vbLf)
        sb.Append("}" & vbLf)
        sb.Append(".setting-row:last-child { border-bottom: none; }" & vbLf)
        sb.Append(".setting-label { font-size: 13px; display: flex; align-items: center; gap: 8px; }" & vbLf)
        sb.Append(".setting-icon { font-size: 16px; }" & vbLf)
        sb.Append(".batch-select {" & vbLf)
        sb.Append("    background: rgba(255,255,255,0.1); border: 1px solid rgba(255,255,255,0.15);" & vbLf)
        sb.Append("    color: #fff; padding: 4px 10px; border-radius: 6px; font-size: 13px;" & vbLf)
        sb.Append("    cursor: pointer; outline: none;" & vbLf)
        sb.Append("}" & vbLf)
        sb.Append(".batch-select:focus { border-color: #4fc3f7; }" & vbLf)
        sb.Append(".settings-btn {" & vbLf)
        sb.Append("    width: 100%; padding: 10px; margin-top: 16px; border: none;" & vbLf)
        sb.Append("    background: linear-gradient(135deg, #4fc3f7, #29b6f6); color: #1a1a2e;" & vbLf)
        sb.Append("    font-weight: 700; font-size: 14px; border-radius: 8px; cursor: pointer;" & vbLf)
        sb.Append("    transition: transform 0.1s;" & vbLf)
        sb.Append("}" & vbLf)
        sb.Append(".settings-btn:hover { transform: scale(1.02); }" & vbLf)
        sb.Append(".settings-btn:active { transform: scale(0.98); }" & vbLf)
        sb.Append("</style>" & vbLf)
        sb.Append("</head>" & vbLf)
        sb.Append("<body>" & vbLf)
        sb.Append(vbLf)

        ' Header
        sb.Append("<div id=""header"">" & vbLf)
        sb.Append("    <div id=""logo"">🏗️ sxCAD BIM 4D</div>" & vbLf)
        sb.Append("    <div id=""project-name"">___PROJECT_NAME___</div>" & vbLf)
        sb.Append("</div>" & vbLf)
        sb.Append(vbLf)

        ' Stats panel
        sb.Append("<div id=""stats"">" & vbLf)
        ' setPhase fills these ids. The st-<key>-vol and st-<key>-area ids must match the keys
        ' fnd, col, beam, floor and wall used in the script; for any other id the lookup returns
        ' null and that row is skipped.
        sb.Append("    <div class=""stat-row""><span class=""stat-label"">📦 Cấu kiện</span><span class=""stat-val"" id=""st-count"">0 / 0</span></div>" & vbLf)
        sb.Append("    <div class=""stat-row""><span class=""stat-label"">🔄 Giai đoạn</span><span class=""stat-val"" id=""st-phase"">0 / 0</span></div>" & vbLf)
        sb.Append("    <div class=""stat-row""><span class=""stat-label"">📐 Tiến độ</span><span class=""stat-val"" id=""st-pct"">0%</span></div>" & vbLf)
        sb.Append("    <div id=""progress-bar-wrap""><div id=""progress-bar""></div></div>" & vbLf)
        sb.Append(vbLf)

        sb.Append("    <div class=""stat-group-title"">Phần Móng</div>" & vbLf)
        sb.Append("    <div class=""stat-row""><span class=""stat-label"">Bê tông</span><span class=""stat-val"" id=""st-fnd-vol"">0 / 0 m³</span></div>" & vbLf)
        sb.Append("    <div class=""stat-row""><span class=""stat-label"">Ván khuôn</span><span class=""stat-val"" id=""st-fnd-area"">0 / 0 m²</span></div>" & vbLf)
        sb.Append(vbLf)

        sb.Append("    <div class=""stat-group-title"">Phần Cột</div>" & vbLf)
        sb.Append("    <div class=""stat-row""><span class=""stat-label"">Bê tông</span><span class=""stat-val"" id=""st-col-vol"">0 / 0 m³</span></div>" & vbLf)
        sb.Append("    <div class=""stat-row""><span class=""stat-label"">Ván khuôn</span><span class=""stat-val"" id=""st-col-area"">0 / 0 m²</span></div>" & vbLf)
        sb.Append(vbLf)

        sb.Append("    <div class=""stat-group-title"">Phần Dầm</div>" & vbLf)
        sb.Append("    <div class=""stat-row""><span class=""stat-label"">Bê tông</span><span class=""stat-val"" id=""st-beam-vol"">0 / 0 m³</span></div>" & vbLf)
        sb.Append("    <div class=""stat-row""><span class=""stat-label"">Ván khuôn</span><span class=""stat-val"" id=""st-beam-area"">0 / 0 m²</span></div>" & vbLf)
        sb.Append(vbLf)

        sb.Append("    <div class=""stat-group-title"">Phần Sàn</div>" & vbLf)
        sb.Append("    <div class=""stat-row""><span class=""stat-label"">Bê tông</span><span class=""stat-val"" id=""st-floor-vol"">0 / 0 m³</span></div>" & vbLf)
        sb.Append("    <div class=""stat-row""><span class=""stat-label"">Ván khuôn</span><span class=""stat-val"" id=""st-floor-area"">0 / 0 m²</span></div>" & vbLf)
        sb.Append(vbLf)

        sb.Append("    <div class=""stat-group-title"">Phần Tường</div>" & vbLf)
        sb.Append("    <div class=""stat-row""><span class=""stat-label"">Khối xây</span><span class=""stat-val"" id=""st-wall-vol"">0 / 0 m³</span></div>" & vbLf)
        sb.Append("    <div class=""stat-row""><span class=""stat-label"">Trát 2 mặt</span><span class=""stat-val"" id=""st-wall-area"">0 / 0 m²</span></div>" & vbLf)
        sb.Append(vbLf)

        ' Bảng chi phí tổng hợp
        sb.Append("    <div class=""stat-row cost-total"">" & vbLf)
        sb.Append("        <span class=""stat-label"">💰 Tổng Chi Phí:</span>" & vbLf)
        sb.Append("        <span class=""stat-val"" id=""st-total-cost"">0 đ</span>" & vbLf)
        sb.Append("    </div>" & vbLf)
        sb.Append("</div>" & vbLf)
        sb.Append(vbLf)

        ' Legend
        sb.Append("<div id=""legend"">" & vbLf)
        ' The legend colours are repeated here as literals and match TypeColors only as long as
        ' both are edited together. The heatmap button hides this legend.
        sb.Append("    <div class=""legend-item""><div class=""legend-wire"" style=""border-color:#8C8C91""></div> Ván khuôn</div>" & vbLf)
        sb.Append("    <div class=""legend-item""><div class=""legend-dot"" style=""background:#8C8C91""></div> Móng</div>" & vbLf)
        sb.Append("    <div class=""legend-item""><div class=""legend-dot"" style=""background:#A0A0A0""></div> Cột</div>" & vbLf)
        sb.Append("    <div class=""legend-item""><div class=""legend-dot"" style=""background:#BEBEBE""></div> Dầm</div>" & vbLf)
        sb.Append("    <div class=""legend-item""><div class=""legend-dot"" style=""background:#C8C3B9""></div> Sàn</div>" & vbLf)
        sb.Append("    <div class=""legend-item""><div class=""legend-dot"" style=""background:#DCBEAA""></div> Tường</div>" & vbLf)
        sb.Append("</div>" & vbLf)
        sb.Append(vbLf)

        sb.Append("<div id=""canvas-container""></div>" & vbLf)
        sb.Append(vbLf)

        ' Settings overlay + panel (hidden by default)
        sb.Append("<div id=""settings-overlay"" onclick=""toggleSettings()""></div>" & vbLf)
        sb.Append("<div id=""settings-panel"">" & vbLf)
        sb.Append("    <div class=""settings-title"">⚙️ Thiết lập phân đợt thi công</div>" & vbLf)
        sb.Append("    <div class=""setting-row"">" & vbLf)
        sb.Append("        <span class=""setting-label""><span class=""setting-icon"">🧱</span> Móng</span>" & vbLf)
        ' Each select offers 1 to 5 batches with 2 preselected. getBatchCount reads them, and the
        ' Dầm + Sàn select controls beams and floors together.
        sb.Append("        <select class=""batch-select"" id=""batch-foundation""><option>1</option><option selected>2</option><option>3</option><option>4</option><option>5</option></select>" & vbLf)
        sb.Append("    </div>" & vbLf)
        sb.Append("    <div class=""setting-row"">" & vbLf)
        sb.Append("        <span class=""setting-label""><span class=""setting-icon"">🏛️</span> Cột</span>" & vbLf)
        sb.Append("        <select class=""batch-select"" id=""batch-column""><option>1</option><option selected>2</option><option>3</option><option>4</option><option>5</option></select>" & vbLf)
        sb.Append("    </div>" & vbLf)
        sb.Append("    <div class=""setting-row"">" & vbLf)
        sb.Append("        <span class=""setting-label""><span class=""setting-icon"">📐</span> Dầm + Sàn</span>" & vbLf)
        sb.Append("        <select class=""batch-select"" id=""batch-beamfloor""><option>1</option><option selected>2</option><option>3</option><option>4</option><option>5</option></select>" & vbLf)
        sb.Append("    </div>" & vbLf)
        sb.Append("    <div class=""setting-row"">" & vbLf)
        sb.Append("        <span class=""setting-label""><span class=""setting-icon"">🧱</span> Tường</span>" & vbLf)
        sb.Append("        <select class=""batch-select"" id=""batch-wall""><option>1</option><option selected>2</option><option>3</option><option>4</option><option>5</option></select>" & vbLf)
        sb.Append("    </div>" & vbLf)
        sb.Append("    <button class=""settings-btn"" onclick=""applySettings()"">🔄 Cập nhật Timeline</button>" & vbLf)
        sb.Append("</div>" & vbLf)
        sb.Append(vbLf)

        ' Timeline controls + Gantt + Sun Slider
        sb.Append("<div id=""gantt-container""></div>" & vbLf)
        sb.Append("<div id=""controls"">" & vbLf)
        sb.Append("    <div id=""timeline-row"">" & vbLf)
        sb.Append("        <button class=""btn"" id=""btn-prev"" title=""Lùi"">⏪</button>" & vbLf)
        sb.Append("        <button class=""btn"" id=""btn-play"" title=""Phát"">▶</button>" & vbLf)
        sb.Append("        <button class=""btn"" id=""btn-next"" title=""Tiến"">⏩</button>" & vbLf)
        ' The timeline max starts at 1, and buildDisplayPhases resets it to the number of display
        ' steps. Value 0 means nothing is built yet.
        sb.Append("        <input type=""range"" id=""timeline"" min=""0"" max=""1"" value=""0"" step=""1"">" & vbLf)
        sb.Append("        <span id=""speed-label"">1x</span>" & vbLf)
        sb.Append("        <button class=""btn"" id=""btn-speed"" title=""Tốc độ"">⚡</button>" & vbLf)
        sb.Append("        <button class=""btn"" id=""btn-heatmap"" title=""Bản đồ nhiệt chi phí"">🔥</button>" & vbLf)
        sb.Append("        <button class=""btn"" id=""btn-settings"" title=""Thiết lập"">⚙</button>" & vbLf)
        ' The sun slider spans 6 to 18 in steps of 0.1 and drives updateSun. Its initial 10 has no
        ' effect until the slider is moved, so the light keeps its setup position until then.
        sb.Append("        <div id=""sun-control"" title=""Giờ mặt trời"">☀️ <input type=""range"" id=""sun-slider"" min=""6"" max=""18"" value=""10"" step=""0.1""></div>" & vbLf)
        sb.Append("    </div>" & vbLf)
        sb.Append("    <div id=""info-row"">" & vbLf)
        sb.Append("        <div id=""phase-label"">Bấm ▶ để xem thi công</div>" & vbLf)
        sb.Append("        <div id=""phase-info""></div>" & vbLf)
        sb.Append("        <div id=""progress""></div>" & vbLf)
        sb.Append("    </div>" & vbLf)
        sb.Append("</div>" & vbLf)
        sb.Append(vbLf)

        ' Three.js CDN
        sb.Append("<script src=""https://cdnjs.cloudflare.com/ajax/libs/three.js/r128/three.min.js""></script>" & vbLf)

        ' JavaScript
        sb.Append("<script>" & vbLf)
        sb.Append("// ====== RAW DATA FROM AUTOCAD ======" & vbLf)
        ' The phase JSON replaces this placeholder verbatim and becomes a JavaScript array
        ' literal. It has to stay valid JSON, which is why every string in it passes through
        ' EscapeJs.
        sb.Append("const RAW_PHASES = ___PHASESJSON___;" & vbLf)
        sb.Append(vbLf)
        sb.Append("// ====== THREE.JS SETUP ======" & vbLf)
        sb.Append("const container = document.getElementById('canvas-container');" & vbLf)
        sb.Append("const scene = new THREE.Scene();" & vbLf)
        sb.Append("scene.background = new THREE.Color(0x1a1a2e);" & vbLf)
        ' The fog starts at 10 and is complete at 500 units, and the camera sees up to 1000, so
        ' very large models fade into the background colour with distance.
        sb.Append("scene.fog = new THREE.Fog(0x1a1a2e, 10, 500);" & vbLf)
        sb.Append(vbLf)
        sb.Append("const camera = new THREE.PerspectiveCamera(50, window.innerWidth / window.innerHeight, 0.1, 1000);" & vbLf)
        sb.Append("const renderer = new THREE.WebGLRenderer({ antialias: true, alpha: true });" & vbLf)
        sb.Append("renderer.setSize(window.innerWidth, window.innerHeight);" & vbLf)
        sb.Append("renderer.setPixelRatio(Math.min(window.devicePixelRatio, 2));" & vbLf)
        ' Shadow maps are enabled here, but only objects flagged castShadow or receiveShadow take
        ' part: the solid boxes and the ground.
        sb.Append("renderer.shadowMap.enabled = true;" & vbLf)
        sb.Append("renderer.shadowMap.type = THREE.PCFSoftShadowMap;" & vbLf)
        sb.Append("container.appendChild(renderer.domElement);" & vbLf)
        sb.Append(vbLf)
        sb.Append("// Lights" & vbLf)
        sb.Append("const ambientLight = new THREE.AmbientLight(0xffffff, 0.5);" & vbLf)
        sb.Append("scene.add(ambientLight);" & vbLf)
        sb.Append("const dirLight = new THREE.DirectionalLight(0xffffff, 0.8);" & vbLf)
        sb.Append("dirLight.position.set(30, 50, 20);" & vbLf)
        sb.Append("dirLight.castShadow = true;" & vbLf)
        sb.Append("dirLight.shadow.mapSize.width = 2048;" & vbLf)
        sb.Append("dirLight.shadow.mapSize.height = 2048;" & vbLf)
        sb.Append("scene.add(dirLight);" & vbLf)
        sb.Append("scene.add(new THREE.DirectionalLight(0x8090b0, 0.3)).position.set(-20, 10, -10);" & vbLf)
        sb.Append(vbLf)
        sb.Append("// ====== COMPUTE ALL BOUNDS ======" & vbLf)
        ' The combined bounds cover every box in all raw phases, each box taken as its centre plus
        ' or minus half its size on every axis. These bounds drive the camera, the ground, the
        ' grid and the sun distance.
        sb.Append("let allBounds = new THREE.Box3();" & vbLf)
        sb.Append("RAW_PHASES.forEach(p => {" & vbLf)
        sb.Append("    p.meshes.forEach(m => {" & vbLf)
        sb.Append("        // m is now an AABB Box definition: x, y, z as center, w, h, l as dimensions" & vbLf)
        sb.Append("        const hw = m.w / 2, hh = m.h / 2, hl = m.l / 2;" & vbLf)
        sb.Append("        allBounds.expandByPoint(new THREE.Vector3(m.x - hw, m.y - hh, m.z - hl));" & vbLf)
        sb.Append("        allBounds.expandByPoint(new THREE.Vector3(m.x + hw, m.y + hh, m.z + hl));" & vbLf)
        sb.Append("    });" & vbLf)
        sb.Append("});" & vbLf)
        sb.Append(vbLf)
        ' An empty model falls back to a centre at the origin and a 10-unit cube, so the camera
        ' and grid maths still have sizes to work with.
        sb.Append("const sceneCenter = allBounds.isEmpty() ? new THREE.Vector3() : allBounds.getCenter(new THREE.Vector3());" & vbLf)
        sb.Append("const sceneSize = allBounds.isEmpty() ? new THREE.Vector3(10,10,10) : allBounds.getSize(new THREE.Vector3());" & vbLf)
        sb.Append(vbLf)
        sb.Append("// Ground + Grid adapting to project space" & vbLf)
        ' Ground and grid cover 1.5 times the larger plan size (x or z), never less than 50 units.
        ' A 40 x 20 model gives 60, and a 20 x 10 model gives 50. The ground plane is twice that
        ' width.
        sb.Append("const maxDim = Math.max(sceneSize.x, sceneSize.z) * 1.5;" & vbLf)
        sb.Append("const gridDim = Math.max(50, maxDim);" & vbLf)
        sb.Append("const ground = new THREE.Mesh(" & vbLf)
        sb.Append("    new THREE.PlaneGeometry(gridDim*2, gridDim*2)," & vbLf)
        sb.Append("    new THREE.MeshStandardMaterial({ color: 0x2a2a3e, roughness: 0.9 })" & vbLf)
        sb.Append(");" & vbLf)
        sb.Append("ground.rotation.x = -Math.PI / 2; ground.receiveShadow = true;" & vbLf)
        sb.Append("scene.add(ground);" & vbLf)
        sb.Append("const grid = new THREE.GridHelper(gridDim, Math.ceil(gridDim/5), 0x3a3a5e, 0x2a2a4e);" & vbLf)
        sb.Append("scene.add(grid);" & vbLf)
        sb.Append(vbLf)
        sb.Append("if (!allBounds.isEmpty()) {" & vbLf)
        ' Ground and grid sit just below the lowest box, at slightly different depths so the two
        ' surfaces do not coincide.
        sb.Append("    ground.position.set(sceneCenter.x, allBounds.min.y - 0.05, sceneCenter.z);" & vbLf)
        sb.Append("    grid.position.set(sceneCenter.x, allBounds.min.y - 0.02, sceneCenter.z);" & vbLf)
        ' The light's target has to be in the scene for its moved position to take effect, so it
        ' is added here.
        sb.Append("    dirLight.target.position.copy(sceneCenter);" & vbLf)
        sb.Append("    scene.add(dirLight.target);" & vbLf)
        sb.Append("}" & vbLf)
        sb.Append(vbLf)
        sb.Append("// ====== ORBIT CAMERA ======" & vbLf)
        sb.Append("let isDown = false, prevX = 0, prevY = 0;" & vbLf)
        ' The camera position is kept in spherical coordinates around sceneCenter: theta is the
        ' angle around the vertical axis, phi the angle down from straight up, and radius the
        ' distance.
        sb.Append("let theta = Math.PI / 4, phi = Math.PI / 3.5;" & vbLf)
        ' The starting radius is 0.9 times the largest model size, at least 10. The mouse wheel
        ' later keeps it between 2 and 500.
        sb.Append("let radius = Math.max(sceneSize.x, sceneSize.y, sceneSize.z) * 0.9;" & vbLf)
        sb.Append("if (radius < 10) radius = 10;" & vbLf)
        sb.Append("let camTarget = sceneCenter.clone();" & vbLf)
        sb.Append(vbLf)
        sb.Append("function updateCameraOrbit() {" & vbLf)
        sb.Append("    camera.position.x = sceneCenter.x + radius * Math.sin(phi) * Math.cos(theta);" & vbLf)
        sb.Append("    camera.position.y = sceneCenter.y + radius * Math.cos(phi);" & vbLf)
        sb.Append("    camera.position.z = sceneCenter.z + radius * Math.sin(phi) * Math.sin(theta);" & vbLf)
        sb.Append("    camera.lookAt(sceneCenter);" & vbLf)
        sb.Append("}" & vbLf)
        sb.Append("updateCameraOrbit();" & vbLf)
        sb.Append(vbLf)
        ' Dragging starts on the canvas, but mouse movement and release are tracked on the window,
        ' so a drag that leaves the canvas keeps rotating until the button is released.
        sb.Append("renderer.domElement.addEventListener('mousedown', e => { isDown = true; prevX = e.clientX; prevY = e.clientY; });" & vbLf)
        sb.Append("window.addEventListener('mouseup', () => { isDown = false; });" & vbLf)
        sb.Append("window.addEventListener('mousemove', e => {" & vbLf)
        sb.Append("    if (!isDown) return;" & vbLf)
        sb.Append("    theta -= (e.clientX - prevX) * 0.005;" & vbLf)
        sb.Append("    phi -= (e.clientY - prevY) * 0.005;" & vbLf)
        ' phi is clamped to 0.1..π-0.1, so the camera never reaches straight above or below the
        ' centre, where lookAt would lose its up direction.
        sb.Append("    phi = Math.max(0.1, Math.min(Math.PI - 0.1, phi));" & vbLf)
        sb.Append("    prevX = e.clientX; prevY = e.clientY;" & vbLf)
        sb.Append("    updateCameraOrbit();" & vbLf)
        sb.Append("});" & vbLf)
        sb.Append("renderer.domElement.addEventListener('wheel', e => {" & vbLf)
        ' Each wheel event scales the distance by 8 percent: outward for a positive deltaY, inward
        ' otherwise.
        sb.Append("    radius *= e.deltaY > 0 ? 1.08 : 0.92;" & vbLf)
        sb.Append("    radius = Math.max(2, Math.min(500, radius));" & vbLf)
        sb.Append("    updateCameraOrbit();" & vbLf)
        sb.Append("});" & vbLf)
        ' A single-finger touch mirrors mouse dragging with the same factor and clamps. The
        ' listeners are passive because they never call preventDefault.
        sb.Append("renderer.domElement.addEventListener('touchstart', e => {" & vbLf)
        sb.Append("    if (e.touches.length === 1) { isDown = true; prevX = e.touches[0].clientX; prevY = e.touches[0].clientY; }" & vbLf)
        sb.Append("}, {passive: true});" & vbLf)
        sb.Append("renderer.domElement.addEventListener('touchmove', e => {" & vbLf)
        sb.Append("    if (!isDown || e.touches.length !== 1) return;" & vbLf)
        sb.Append("    theta -= (e.touches[0].clientX - prevX) * 0.005;" & vbLf)
        sb.Append("    phi -= (e.touches[0].clientY - prevY) * 0.005;" & vbLf)
        sb.Append("    phi = Math.max(0.1, Math.min(Math.PI - 0.1, phi));" & vbLf)
        sb.Append("    prevX = e.touches[0].clientX; prevY = e.touches[0].clientY;" & vbLf)
        sb.Append("    updateCameraOrbit();" & vbLf)
        sb.Append("}, {passive: true});" & vbLf)
        sb.Append("renderer.domElement.addEventListener('touchend', () => { isDown = false; });" & vbLf)
        sb.Append(vbLf)
        sb.Append("// ====== BATCH SPLITTING + SUB-PHASE ENGINE ======" & vbLf)
        ' displayPhases and displayGroups are index-aligned: entry i of one always describes entry
        ' i of the other. setPhase, the Gantt bars and the heatmap all rely on this.
        sb.Append("let displayPhases = [];" & vbLf)
        sb.Append("let displayGroups = []; " & vbLf)
        sb.Append("let totalDisplayPhases = 0;" & vbLf)
        sb.Append("let totalElementCount = 0;" & vbLf)
        ' totalTotals holds the whole-model volume and area for each viewer key and is shown as
        ' the denominator of each quantity row.
        sb.Append("let totalTotals = { fnd: {v:0, a:0}, col: {v:0, a:0}, beam: {v:0, a:0}, floor: {v:0, a:0}, wall: {v:0, a:0} };" & vbLf)
        sb.Append(vbLf)
        ' Each raw phase type reads its own select for the batch count: foundations, columns,
        ' beams together with floors, and walls. An unparsable value falls back to 2, and any
        ' other type is never split.
        sb.Append("function getBatchCount(typeKey) {" & vbLf)
        sb.Append("    if (typeKey === 'foundation' || typeKey === 'footing') return parseInt(document.getElementById('batch-foundation').value) || 2;" & vbLf)
        sb.Append("    if (typeKey === 'column') return parseInt(document.getElementById('batch-column').value) || 2;" & vbLf)
        sb.Append("    if (typeKey === 'beam' || typeKey === 'framing' || typeKey === 'floor' || typeKey === 'slab') return parseInt(document.getElementById('batch-beamfloor').value) || 2;" & vbLf)
        sb.Append("    if (typeKey === 'wall') return parseInt(document.getElementById('batch-wall').value) || 2;" & vbLf)
        sb.Append("    return 1;" & vbLf)
        sb.Append("}" & vbLf)
        sb.Append(vbLf)
        sb.Append("function getMeshCentroid(m) {" & vbLf)
        sb.Append("    return { x: m.x, y: m.y, z: m.z };" & vbLf)
        sb.Append("}" & vbLf)
        sb.Append(vbLf)
        ' Splits the meshes into slices after sorting them by x + z, so the batches advance
        ' diagonally across the plan from the low corner. The slice size is ceil(n / numBatches),
        ' which can give fewer slices than asked: 5 meshes in 4 batches gives size 2 and slices of
        ' 2, 2 and 1. A batch count of 1 or a single mesh returns one slice holding the original
        ' array.
        sb.Append("function splitMeshes(meshes, numBatches) {" & vbLf)
        sb.Append("    if (numBatches <= 1 || meshes.length <= 1) return [meshes];" & vbLf)
        sb.Append("    const withPos = meshes.map(m => ({ m, c: getMeshCentroid(m) }));" & vbLf)
        sb.Append("    withPos.sort((a, b) => (a.c.x + a.c.z) - (b.c.x + b.c.z));" & vbLf)
        sb.Append("    const batches = [];" & vbLf)
        sb.Append("    const batchSize = Math.ceil(withPos.length / numBatches);" & vbLf)
        sb.Append("    for (let i = 0; i < withPos.length; i += batchSize) {" & vbLf)
        sb.Append("        batches.push(withPos.slice(i, i + batchSize).map(w => w.m));" & vbLf)
        sb.Append("    }" & vbLf)
        sb.Append("    return batches;" & vbLf)
        sb.Append("}" & vbLf)
        sb.Append(vbLf)
        ' Rebuilds every display step from RAW_PHASES with the current batch settings, replaces
        ' the previous scene groups and Gantt bars, and resets playback to step 0. It runs at load
        ' and after applySettings.
        sb.Append("function buildDisplayPhases() {" & vbLf)
        ' The old groups are removed from the scene before the arrays are cleared; otherwise their
        ' boxes would stay visible after a rebuild.
        sb.Append("    displayGroups.forEach(dg => scene.remove(dg.groupWire));" & vbLf)
        sb.Append("    displayGroups.forEach(dg => scene.remove(dg.groupSolid));" & vbLf)
        sb.Append("    displayGroups = [];" & vbLf)
        sb.Append("    displayPhases = [];" & vbLf)
        sb.Append("    totalElementCount = 0;" & vbLf)
        sb.Append("    totalTotals = { fnd: {v:0, a:0}, col: {v:0, a:0}, beam: {v:0, a:0}, floor: {v:0, a:0}, wall: {v:0, a:0} };" & vbLf)
        sb.Append(vbLf)
        sb.Append("    RAW_PHASES.forEach(phase => {" & vbLf)
        sb.Append("        const numBatches = getBatchCount(phase.type);" & vbLf)
        sb.Append("        const batches = splitMeshes(phase.meshes, numBatches);" & vbLf)
        ' Element and quantity totals use the whole raw phase, so they do not change when the
        ' batch settings change.
        sb.Append("        totalElementCount += phase.count;" & vbLf)
        sb.Append("        " & vbLf)
        sb.Append("        let key = '';" & vbLf)
        sb.Append("        if (phase.type === 'foundation' || phase.type === 'footing') key = 'fnd';" & vbLf)
        sb.Append("        else if (phase.type === 'column') key = 'col';" & vbLf)
        sb.Append("        else if (phase.type === 'beam' || phase.type === 'framing') key = 'beam';" & vbLf)
        sb.Append("        else if (phase.type === 'floor' || phase.type === 'slab') key = 'floor';" & vbLf)
        sb.Append("        else if (phase.type === 'wall') key = 'wall';" & vbLf)
        sb.Append("        " & vbLf)
        ' Types with no key, such as other, are left out of the quantity totals but still get
        ' display steps.
        sb.Append("        if (key) {" & vbLf)
        sb.Append("            phase.meshes.forEach(m => {" & vbLf)
        sb.Append("                totalTotals[key].v += (m.vol || 0);" & vbLf)
        sb.Append("                totalTotals[key].a += (m.area || 0);" & vbLf)
        sb.Append("            });" & vbLf)
        sb.Append("        }" & vbLf)
        sb.Append(vbLf)
        ' Each batch becomes two consecutive steps, formwork then concrete, sharing the same mesh
        ' list. A raw phase split into 2 batches therefore adds 4 steps.
        sb.Append("        batches.forEach((batch, bIdx) => {" & vbLf)
        ' The batch suffix is added only when a phase is actually split, e.g. ' (Đợt 2/3)' for the
        ' second of three.
        sb.Append("            const batchLabel = batches.length > 1 ? ` (Đợt ${bIdx+1}/${batches.length})` : '';" & vbLf)
        sb.Append(vbLf)
        sb.Append("            // SUB-PHASE 1: Wireframe (Ván khuôn)" & vbLf)
        sb.Append("            displayPhases.push({" & vbLf)
        sb.Append("                level: phase.level," & vbLf)
        sb.Append("                type: phase.type," & vbLf)
        sb.Append("                label: phase.label + batchLabel," & vbLf)
        sb.Append("                color: phase.color," & vbLf)
        sb.Append("                subPhase: 'formwork'," & vbLf)
        sb.Append("                subLabel: '🔲 Ván khuôn'," & vbLf)
        sb.Append("                meshes: batch," & vbLf)
        sb.Append("                meshCount: batch.length" & vbLf)
        sb.Append("            });" & vbLf)
        sb.Append(vbLf)
        sb.Append("            // SUB-PHASE 2: Solid (Đổ bê tông)" & vbLf)
        sb.Append("            displayPhases.push({" & vbLf)
        sb.Append("                level: phase.level," & vbLf)
        sb.Append("                type: phase.type," & vbLf)
        sb.Append("                label: phase.label + batchLabel," & vbLf)
        sb.Append("                color: phase.color," & vbLf)
        sb.Append("                subPhase: 'concrete'," & vbLf)
        sb.Append("                subLabel: '🏗️ Đổ bê tông'," & vbLf)
        sb.Append("                meshes: batch," & vbLf)
        sb.Append("                meshCount: batch.length" & vbLf)
        sb.Append("            });" & vbLf)
        sb.Append("        });" & vbLf)
        sb.Append("    });" & vbLf)
        sb.Append(vbLf)
        sb.Append("    totalDisplayPhases = displayPhases.length;" & vbLf)
        sb.Append(vbLf)
        sb.Append("    // Build three.js groups using pure BoxGeometry" & vbLf)
        ' One group is built per display step, in the same order: formwork steps get edge lines
        ' and concrete steps get solid boxes. Each box is created at the origin and then
        ' translated by its centre, so its geometry already holds scene coordinates.
        sb.Append("    displayPhases.forEach((dp, idx) => {" & vbLf)
        sb.Append("        const color = new THREE.Color(dp.color);" & vbLf)
        sb.Append(vbLf)
        sb.Append("        if (dp.subPhase === 'formwork') {" & vbLf)
        sb.Append("            const groupWire = new THREE.Group();" & vbLf)
        sb.Append("            groupWire.visible = false;" & vbLf)
        sb.Append("            dp.meshes.forEach(m => {" & vbLf)
        sb.Append("                const geo = new THREE.BoxGeometry(m.w, m.h, m.l);" & vbLf)
        sb.Append("                geo.translate(m.x, m.y, m.z);" & vbLf)
        sb.Append("                const edges = new THREE.EdgesGeometry(geo);" & vbLf)
        ' The lines start at opacity 0 inside a hidden group, and setPhase turns them fully on
        ' when their step is reached.
        sb.Append("                const mat = new THREE.LineBasicMaterial({ color: color, transparent: true, opacity: 0 });" & vbLf)
        sb.Append("                groupWire.add(new THREE.LineSegments(edges, mat));" & vbLf)
        sb.Append("            });" & vbLf)
        sb.Append("            scene.add(groupWire);" & vbLf)
        sb.Append("            displayGroups.push({ groupWire, groupSolid: null, dp, fadeState: 0 });" & vbLf)
        sb.Append("        } else {" & vbLf)
        sb.Append("            const groupSolid = new THREE.Group();" & vbLf)
        sb.Append("            groupSolid.visible = false;" & vbLf)
        sb.Append("            dp.meshes.forEach(m => {" & vbLf)
        sb.Append("                const geo = new THREE.BoxGeometry(m.w, m.h, m.l);" & vbLf)
        sb.Append("                geo.translate(m.x, m.y, m.z);" & vbLf)
        ' Each box gets its own material so that its opacity and heatmap colour can change on
        ' their own. setPhase later sets the opacity to 0.15 or 1.
        sb.Append("                const mat = new THREE.MeshStandardMaterial({" & vbLf)
        sb.Append("                    color: color, roughness: 0.7, metalness: 0.1," & vbLf)
        sb.Append("                    transparent: true, opacity: 0" & vbLf)
        sb.Append("                });" & vbLf)
        sb.Append("                const mesh = new THREE.Mesh(geo, mat);" & vbLf)
        sb.Append("                mesh.castShadow = true;" & vbLf)
        sb.Append("                mesh.receiveShadow = true;" & vbLf)
        sb.Append("                groupSolid.add(mesh);" & vbLf)
        sb.Append("            });" & vbLf)
        sb.Append("            scene.add(groupSolid);" & vbLf)
        sb.Append("            displayGroups.push({ groupWire: null, groupSolid, dp, fadeState: 0 });" & vbLf)
        sb.Append("        }" & vbLf)
        sb.Append("    });" & vbLf)
        sb.Append(vbLf)
        ' One Gantt bar is created per display step, in the same order. Clicking bar idx calls
        ' setPhase(idx + 1), so that step and every step before it are shown.
        sb.Append("    const ganttContainer = document.getElementById('gantt-container');" & vbLf)
        sb.Append("    ganttContainer.innerHTML = '';" & vbLf)
        sb.Append("    displayPhases.forEach((dp, idx) => {" & vbLf)
        sb.Append("        const bar = document.createElement('div');" & vbLf)
        sb.Append("        bar.className = 'gantt-bar';" & vbLf)
        sb.Append("        bar.style.backgroundColor = dp.color;" & vbLf)
        sb.Append("        bar.title = `Giai đoạn ${idx + 1}: ${dp.label} - ${dp.subLabel}`;" & vbLf)
        sb.Append("        bar.onclick = () => setPhase(idx + 1);" & vbLf)
        sb.Append("        ganttContainer.appendChild(bar);" & vbLf)
        sb.Append("    });" & vbLf)
        sb.Append(vbLf)
        ' timeline, currentPhase and setPhase are declared further down. This works because
        ' buildDisplayPhases is first called at the end of the script, after those declarations
        ' have run; calling it earlier would throw a ReferenceError for the let and const names.
        sb.Append("    timeline.max = totalDisplayPhases;" & vbLf)
        sb.Append("    timeline.value = 0;" & vbLf)
        sb.Append("    currentPhase = 0;" & vbLf)
        sb.Append("    setPhase(0);" & vbLf)
        sb.Append("}" & vbLf)
        sb.Append(vbLf)
        sb.Append("// ====== ANIMATION STATE ======" & vbLf)
        sb.Append("let currentPhase = 0;" & vbLf)
        sb.Append("let playing = false;" & vbLf)
        sb.Append("let speed = 1;" & vbLf)
        sb.Append("const speeds = [0.5, 1, 2, 4];" & vbLf)
        sb.Append("let speedIdx = 1;" & vbLf)
        sb.Append("let animTimer = 0;" & vbLf)
        sb.Append(vbLf)
        sb.Append("const timeline = document.getElementById('timeline');" & vbLf)
        sb.Append("const btnPlay = document.getElementById('btn-play');" & vbLf)
        sb.Append("const phaseLabel = document.getElementById('phase-label');" & vbLf)
        sb.Append("const phaseInfo = document.getElementById('phase-info');" & vbLf)
        sb.Append("const progressEl = document.getElementById('progress');" & vbLf)
        sb.Append("const speedLabel = document.getElementById('speed-label');" & vbLf)
        sb.Append(vbLf)
        ' Shows every step before p, clamps p to 0..totalDisplayPhases, and refreshes the label,
        ' counters, quantities, cost and Gantt bars. Navigation, playback, settings and the
        ' heatmap toggle all go through here.
        sb.Append("function setPhase(p) {" & vbLf)
        sb.Append("    currentPhase = Math.max(0, Math.min(totalDisplayPhases, p));" & vbLf)
        sb.Append("    timeline.value = currentPhase;" & vbLf)
        sb.Append(vbLf)
        sb.Append("    displayGroups.forEach((dg, i) => {" & vbLf)
        ' Step i is visible once currentPhase exceeds i. The step at currentPhase - 1 is the one
        ' just reached.
        sb.Append("        const shouldShow = i < currentPhase;" & vbLf)
        sb.Append("        const isActive = (i === currentPhase - 1);" & vbLf)
        sb.Append(vbLf)
        sb.Append("        if (dg.groupWire) {" & vbLf)
        ' A formwork step's lines disappear once the step after its concrete step has been
        ' reached. With formwork at i = 0 and concrete at i = 1, the lines stay visible up to
        ' currentPhase 2 and disappear at 3.
        sb.Append("            const solidDone = (i + 2) < currentPhase;" & vbLf)
        sb.Append("            dg.groupWire.visible = shouldShow;" & vbLf)
        sb.Append("            dg.groupWire.traverse(child => {" & vbLf)
        sb.Append("                if (child.isLineSegments) {" & vbLf)
        sb.Append("                    if (solidDone) {" & vbLf)
        sb.Append("                        child.material.opacity = 0;" & vbLf)
        sb.Append("                        child.visible = false;" & vbLf)
        sb.Append("                    } else if (shouldShow) {" & vbLf)
        sb.Append("                        child.material.opacity = 1;" & vbLf)
        sb.Append("                        child.visible = true;" & vbLf)
        sb.Append("                    }" & vbLf)
        sb.Append("                }" & vbLf)
        sb.Append("            });" & vbLf)
        sb.Append("        }" & vbLf)
        sb.Append(vbLf)
        sb.Append("        if (dg.groupSolid) {" & vbLf)
        sb.Append("            dg.groupSolid.visible = shouldShow;" & vbLf)
        ' The step just reached restarts at opacity 0.15 with transparency on, and animate then
        ' fades it up. Earlier shown steps become opaque at once, so jumping ahead shows the old
        ' work solid and only the newest step fading in.
        sb.Append("            if (isActive) {" & vbLf)
        sb.Append("                dg.fadeState = 0.15;" & vbLf)
        sb.Append("                dg.groupSolid.traverse(child => {" & vbLf)
        sb.Append("                    if (child.isMesh) {" & vbLf)
        sb.Append("                        child.material.transparent = true;" & vbLf)
        sb.Append("                        child.material.opacity = 0.15;" & vbLf)
        sb.Append("                    }" & vbLf)
        sb.Append("                });" & vbLf)
        sb.Append("            } else if (shouldShow) {" & vbLf)
        sb.Append("                dg.fadeState = 1;" & vbLf)
        sb.Append("                dg.groupSolid.traverse(child => {" & vbLf)
        sb.Append("                    if (child.isMesh) {" & vbLf)
        sb.Append("                        child.material.opacity = 1;" & vbLf)
        sb.Append("                        child.material.transparent = false;" & vbLf)
        sb.Append("                    }" & vbLf)
        sb.Append("                });" & vbLf)
        sb.Append("            }" & vbLf)
        sb.Append("        }" & vbLf)
        sb.Append("    });" & vbLf)
        sb.Append(vbLf)
        ' The label and info line describe the step just reached; at step 0 the start prompt comes
        ' back.
        sb.Append("    if (currentPhase > 0 && currentPhase <= totalDisplayPhases) {" & vbLf)
        sb.Append("        const dp = displayPhases[currentPhase - 1];" & vbLf)
        sb.Append("        phaseLabel.textContent = dp.level + ' — ' + dp.label;" & vbLf)
        sb.Append("        phaseInfo.textContent = dp.subLabel + ' (' + dp.meshCount + ' cấu kiện)';" & vbLf)
        sb.Append("    } else {" & vbLf)
        sb.Append("        phaseLabel.textContent = 'Bấm ▶ để xem thi công';" & vbLf)
        sb.Append("        phaseInfo.textContent = '';" & vbLf)
        sb.Append("    }" & vbLf)
        sb.Append(vbLf)
        sb.Append("    let shownCount = 0;" & vbLf)
        sb.Append("    let curTotals = { fnd: {v:0, a:0}, col: {v:0, a:0}, beam: {v:0, a:0}, floor: {v:0, a:0}, wall: {v:0, a:0} };" & vbLf)
        sb.Append(vbLf)
        ' The shown element count adds only concrete steps, so each element is counted once even
        ' though it appears in two steps. Formwork steps add area and concrete steps add volume,
        ' so after a batch's formwork step its area counts but its volume does not yet.
        sb.Append("    for (let i = 0; i < currentPhase && i < displayPhases.length; i++) {" & vbLf)
        sb.Append("        const dp = displayPhases[i];" & vbLf)
        sb.Append("        if (dp.subPhase === 'concrete') shownCount += dp.meshCount;" & vbLf)
        sb.Append(vbLf)
        sb.Append("        let key = '';" & vbLf)
        sb.Append("        if (dp.type === 'foundation' || dp.type === 'footing') key = 'fnd';" & vbLf)
        sb.Append("        else if (dp.type === 'column') key = 'col';" & vbLf)
        sb.Append("        else if (dp.type === 'beam' || dp.type === 'framing') key = 'beam';" & vbLf)
        sb.Append("        else if (dp.type === 'floor' || dp.type === 'slab') key = 'floor';" & vbLf)
        sb.Append("        else if (dp.type === 'wall') key = 'wall';" & vbLf)
        sb.Append(vbLf)
        sb.Append("        if(key) {" & vbLf)
        sb.Append("            if (dp.subPhase === 'formwork') {" & vbLf)
        sb.Append("                curTotals[key].a += dp.meshes.reduce((sum, m) => sum + (m.area||0), 0);" & vbLf)
        sb.Append("            } else if (dp.subPhase === 'concrete') {" & vbLf)
        sb.Append("                curTotals[key].v += dp.meshes.reduce((sum, m) => sum + (m.vol||0), 0);" & vbLf)
        sb.Append("            }" & vbLf)
        sb.Append("        }" & vbLf)
        sb.Append("    }" & vbLf)
        sb.Append(vbLf)
        ' The percentage of steps reached is rounded: 3 of 8 steps gives 38%.
        sb.Append("    const pct = totalDisplayPhases > 0 ? Math.round(currentPhase / totalDisplayPhases * 100) : 0;" & vbLf)
        sb.Append("    document.getElementById('st-count').textContent = shownCount + ' / ' + totalElementCount;" & vbLf)
        sb.Append("    document.getElementById('st-phase').textContent = currentPhase + ' / ' + totalDisplayPhases;" & vbLf)
        sb.Append("    document.getElementById('st-pct').textContent = pct + '%';" & vbLf)
        sb.Append("    document.getElementById('progress-bar').style.width = pct + '%';" & vbLf)
        sb.Append("    progressEl.textContent = currentPhase + ' / ' + totalDisplayPhases;" & vbLf)
        sb.Append(vbLf)
        sb.Append("    const keys = ['fnd', 'col', 'beam', 'floor', 'wall'];" & vbLf)
        sb.Append("    keys.forEach(k => {" & vbLf)
        sb.Append("        const elV = document.getElementById('st-' + k + '-vol');" & vbLf)
        sb.Append("        const elA = document.getElementById('st-' + k + '-area');" & vbLf)
        sb.Append("        if (elV) elV.textContent = curTotals[k].v.toFixed(1) + ' / ' + totalTotals[k].v.toFixed(1) + ' m³';" & vbLf)
        sb.Append("        if (elA) elA.textContent = curTotals[k].a.toFixed(1) + ' / ' + totalTotals[k].a.toFixed(1) + ' m²';" & vbLf)
        sb.Append("    });" & vbLf)
        sb.Append(vbLf)
        sb.Append("    // Gantt Sync" & vbLf)
        sb.Append("    const ganttBars = document.querySelectorAll('.gantt-bar');" & vbLf)
        sb.Append("    ganttBars.forEach((b, idx) => {" & vbLf)
        sb.Append("        if (idx < currentPhase) b.classList.add('active');" & vbLf)
        sb.Append("        else b.classList.remove('active');" & vbLf)
        sb.Append("    });" & vbLf)
        sb.Append(vbLf)
        sb.Append("    // Cost Calculator" & vbLf)
        ' The cost is each key's reached volume and area multiplied by its unit price from this
        ' table, and '|| 0' turns a missing price's NaN into 0. Example: 2 volume and 10 area
        ' under col give 2 x 3200000 + 10 x 250000 = 8900000. applyHeatmapColors repeats the same
        ' table, and the two copies only agree if both are edited together.
        sb.Append("    const UNIT_PRICES = { fnd_vol: 2000000, fnd_area: 200000, col_vol: 3200000, col_area: 250000, beam_vol: 3000000, beam_area: 220000, floor_vol: 2600000, floor_area: 200000, wall_vol: 2200000, wall_area: 200000 };" & vbLf)
        sb.Append("    let finalCost = 0;" & vbLf)
        sb.Append("    keys.forEach(k => {" & vbLf)
        sb.Append("        finalCost += (curTotals[k].v * UNIT_PRICES[k + '_vol'] || 0) + (curTotals[k].a * UNIT_PRICES[k + '_area'] || 0);" & vbLf)
        sb.Append("    });" & vbLf)
        ' The total is rounded to a whole number and formatted with vi-VN digit grouping.
        sb.Append("    document.getElementById('st-total-cost').textContent = Math.round(finalCost).toLocaleString('vi-VN') + ' VNĐ';" & vbLf)
        sb.Append(vbLf)
        ' In heatmap mode the colours are recomputed after every step change, because maxCost
        ' depends on which steps are visible.
        sb.Append("    if (isHeatmapMode) applyHeatmapColors();" & vbLf)
        sb.Append("}" & vbLf)
        sb.Append(vbLf)
        sb.Append("btnPlay.addEventListener('click', () => {" & vbLf)
        sb.Append("    playing = !playing;" & vbLf)
        sb.Append("    btnPlay.textContent = playing ? '⏸' : '▶';" & vbLf)
        sb.Append("    btnPlay.classList.toggle('active', playing);" & vbLf)
        ' Starting playback at the last step rewinds to 0 without redrawing, so the full model
        ' stays on screen until the first tick shows step 1.
        sb.Append("    if (playing && currentPhase >= totalDisplayPhases) currentPhase = 0;" & vbLf)
        sb.Append("});" & vbLf)
        sb.Append(vbLf)
        sb.Append("document.getElementById('btn-prev').addEventListener('click', () => { setPhase(currentPhase - 1); });" & vbLf)
        sb.Append("document.getElementById('btn-next').addEventListener('click', () => { setPhase(currentPhase + 1); });" & vbLf)
        sb.Append("timeline.addEventListener('input', () => { setPhase(parseInt(timeline.value)); });" & vbLf)
        sb.Append(vbLf)
        sb.Append("document.getElementById('btn-speed').addEventListener('click', () => {" & vbLf)
        ' The speed cycles through 0.5, 1, 2 and 4 and then wraps. It starts at index 1, which is
        ' the 1x shown in the label.
        sb.Append("    speedIdx = (speedIdx + 1) % speeds.length;" & vbLf)
        sb.Append("    speed = speeds[speedIdx];" & vbLf)
        sb.Append("    speedLabel.textContent = speed + 'x';" & vbLf)
        sb.Append("});" & vbLf)
        sb.Append(vbLf)
        sb.Append("document.getElementById('btn-settings').addEventListener('click', toggleSettings);" & vbLf)
        sb.Append("function toggleSettings() {" & vbLf)
        sb.Append("    document.getElementById('settings-panel').classList.toggle('show');" & vbLf)
        sb.Append("    document.getElementById('settings-overlay').classList.toggle('show');" & vbLf)
        sb.Append("}" & vbLf)
        sb.Append(vbLf)
        ' Applying the settings closes the panel, stops playback and rebuilds from step 0, because
        ' a change in batches renumbers every step.
        sb.Append("function applySettings() {" & vbLf)
        sb.Append("    toggleSettings();" & vbLf)
        sb.Append("    if (playing) { playing = false; btnPlay.textContent = '▶'; btnPlay.classList.remove('active'); }" & vbLf)
        sb.Append("    buildDisplayPhases();" & vbLf)
        sb.Append("}" & vbLf)
        sb.Append(vbLf)
        sb.Append("// ====== 5D BIM HEATMAP ======" & vbLf)
        sb.Append("let isHeatmapMode = false;" & vbLf)
        sb.Append("const btnHeatmap = document.getElementById('btn-heatmap');" & vbLf)
        ' Turning the heatmap off restores each solid box to its phase colour and shows the legend
        ' again; turning it on hides the legend. setPhase then redraws, and it applies heatmap
        ' colours only while the mode is on.
        sb.Append("btnHeatmap.addEventListener('click', () => {" & vbLf)
        sb.Append("    isHeatmapMode = !isHeatmapMode;" & vbLf)
        sb.Append("    btnHeatmap.classList.toggle('active', isHeatmapMode);" & vbLf)
        sb.Append("    if (!isHeatmapMode) {" & vbLf)
        sb.Append("        displayGroups.forEach(dg => {" & vbLf)
        sb.Append("            if (dg.groupSolid) {" & vbLf)
        sb.Append("                dg.groupSolid.traverse(child => {" & vbLf)
        sb.Append("                    if (child.isMesh) child.material.color.set(dg.dp.color);" & vbLf)
        sb.Append("                });" & vbLf)
        sb.Append("            }" & vbLf)
        sb.Append("        });" & vbLf)
        sb.Append("        document.getElementById('legend').style.display = 'block';" & vbLf)
        sb.Append("    } else {" & vbLf)
        sb.Append("        document.getElementById('legend').style.display = 'none';" & vbLf)
        sb.Append("    }" & vbLf)
        sb.Append("    setPhase(currentPhase);" & vbLf)
        sb.Append("});" & vbLf)
        sb.Append(vbLf)
        ' Colours every box in the steps already reached by its own cost, relative to the most
        ' expensive reached box. A box's cost is its vol and area multiplied by the unit prices of
        ' its key, and boxes of types without a key keep their colour.
        sb.Append("function applyHeatmapColors() {" & vbLf)
        sb.Append("    const UNIT_PRICES = { fnd_vol: 2000000, fnd_area: 200000, col_vol: 3200000, col_area: 250000, beam_vol: 3000000, beam_area: 220000, floor_vol: 2600000, floor_area: 200000, wall_vol: 2200000, wall_area: 200000 };" & vbLf)
        sb.Append("    let maxCost = 0;" & vbLf)
        sb.Append("    " & vbLf)
        sb.Append("    displayGroups.forEach((dg, idx) => {" & vbLf)
        sb.Append("        if (!dg.groupSolid || idx >= currentPhase) return;" & vbLf)
        sb.Append("        let key = '';" & vbLf)
        sb.Append("        if (dg.dp.type === 'foundation' || dg.dp.type === 'footing') key = 'fnd';" & vbLf)
        sb.Append("        else if (dg.dp.type === 'column') key = 'col';" & vbLf)
        sb.Append("        else if (dg.dp.type === 'beam' || dg.dp.type === 'framing') key = 'beam';" & vbLf)
        sb.Append("        else if (dg.dp.type === 'floor' || dg.dp.type === 'slab') key = 'floor';" & vbLf)
        sb.Append("        else if (dg.dp.type === 'wall') key = 'wall';" & vbLf)
        sb.Append(vbLf)
        sb.Append("        if (key) {" & vbLf)
        ' Children are matched to dp.meshes by index. This holds because buildDisplayPhases adds
        ' exactly one box per mesh, in the same order.
        sb.Append("           dg.groupSolid.children.forEach((mesh, mIdx) => {" & vbLf)
        sb.Append("               const origMesh = dg.dp.meshes[mIdx];" & vbLf)
        sb.Append("               const cVol = (origMesh.vol || 0) * UNIT_PRICES[key + '_vol'];" & vbLf)
        sb.Append("               const cArea = (origMesh.area || 0) * UNIT_PRICES[key + '_area'];" & vbLf)
        sb.Append("               mesh.userData.cost = cVol + cArea;" & vbLf)
        sb.Append("               if (mesh.userData.cost > maxCost) maxCost = mesh.userData.cost;" & vbLf)
        sb.Append("           });" & vbLf)
        sb.Append("        }" & vbLf)
        sb.Append("    });" & vbLf)
        sb.Append(vbLf)
        sb.Append("    displayGroups.forEach((dg, idx) => {" & vbLf)
        sb.Append("        if (!dg.groupSolid || idx >= currentPhase) return;" & vbLf)
        sb.Append("        dg.groupSolid.children.forEach(mesh => {" & vbLf)
        ' A box without a computed cost, or a maxCost of 0, leaves the box's colour unchanged.
        sb.Append("            if (maxCost > 0 && mesh.userData.cost !== undefined) {" & vbLf)
        sb.Append("                const ratio = Math.min(1, mesh.userData.cost / maxCost);" & vbLf)
        sb.Append("                // Biến thiên từ Xanh lục (rẻ) -> Đỏ (đắt đỏ)" & vbLf)
        ' The ramp runs from green through yellow to red: ratio 0 gives (0, 1, 0), 0.5 gives (1,
        ' 1, 0), 0.75 gives (1, 0.5, 0) and 1 gives (1, 0, 0).
        sb.Append("                const r = ratio < 0.5 ? 2 * ratio : 1;" & vbLf)
        sb.Append("                const g = ratio < 0.5 ? 1 : 1 - 2 * (ratio - 0.5);" & vbLf)
        sb.Append("                mesh.material.color.setRGB(r, Math.max(0, g), 0);" & vbLf)
        sb.Append("            }" & vbLf)
        sb.Append("        });" & vbLf)
        sb.Append("        if (isHeatmapMode && dg.groupWire) dg.groupWire.visible = false;" & vbLf)
        sb.Append("    });" & vbLf)
        sb.Append("}" & vbLf)
        sb.Append(vbLf)
        sb.Append("// ====== SUN & SHADOW ANALYSIS ======" & vbLf)
        sb.Append("const sunSlider = document.getElementById('sun-slider');" & vbLf)
        ' Maps the slider hour 6..18 to an angle 0..π and swings the light in an arc over the
        ' model. At 12 the angle is π/2, the light stands r above the centre and its intensity is
        ' 1.5. Near 6 or 18 the intensity drops to its 0.1 floor. r is at least 200.
        sb.Append("function updateSun() {" & vbLf)
        sb.Append("    const t = parseFloat(sunSlider.value);" & vbLf)
        sb.Append("    const angle = (t - 6) / 12 * Math.PI; // 0 to PI (Sunrise to Sunset)" & vbLf)
        sb.Append("    const r = Math.max(200, sceneSize.x * 1.5, sceneSize.z * 1.5);" & vbLf)
        sb.Append("    // Ánh sáng quay quanh trục X theo phương YZ (hướng Đông Tây)" & vbLf)
        sb.Append("    dirLight.position.set(sceneCenter.x + Math.cos(Math.PI - angle) * r, sceneCenter.y + Math.sin(angle) * r, sceneCenter.z + 50);" & vbLf)
        sb.Append("    dirLight.intensity = Math.max(0.1, Math.sin(angle) * 1.5);" & vbLf)
        sb.Append("}" & vbLf)
        sb.Append("sunSlider.addEventListener('input', updateSun);" & vbLf)
        sb.Append(vbLf)
        sb.Append("const clock = new THREE.Clock();" & vbLf)
        sb.Append(vbLf)
        ' Each frame advances playback, fades in the newest solids and renders the scene. At speed
        ' 1 one step is taken every second; at speed 4, every quarter second.
        sb.Append("function animate() {" & vbLf)
        sb.Append("    requestAnimationFrame(animate);" & vbLf)
        sb.Append("    const delta = clock.getDelta();" & vbLf)
        sb.Append(vbLf)
        sb.Append("    if (playing) {" & vbLf)
        sb.Append("        animTimer += delta * speed;" & vbLf)
        sb.Append("        if (animTimer >= 1.0) {" & vbLf)
        ' The timer resets to 0 rather than carrying over the excess, so at most one step fires
        ' per frame.
        sb.Append("            animTimer = 0;" & vbLf)
        sb.Append("            setPhase(currentPhase + 1);" & vbLf)
        ' Playback stops by itself at the last step and resets the button.
        sb.Append("            if (currentPhase >= totalDisplayPhases) {" & vbLf)
        sb.Append("                playing = false;" & vbLf)
        sb.Append("                btnPlay.textContent = '▶';" & vbLf)
        sb.Append("                btnPlay.classList.remove('active');" & vbLf)
        sb.Append("            }" & vbLf)
        sb.Append("        }" & vbLf)
        sb.Append("    }" & vbLf)
        sb.Append(vbLf)
        ' Only visible solid groups are faded. Transparent boxes gain 1.5 opacity per second, so a
        ' step that starts at 0.15 is fully opaque after about 0.57 s and then switches back to
        ' non-transparent rendering.
        sb.Append("    displayGroups.forEach(dg => {" & vbLf)
        sb.Append("        if (!dg.groupSolid || !dg.groupSolid.visible) return;" & vbLf)
        sb.Append("        dg.groupSolid.traverse(child => {" & vbLf)
        sb.Append("            if (child.isMesh && child.material.transparent && child.material.opacity < 1) {" & vbLf)
        sb.Append("                child.material.opacity = Math.min(1, child.material.opacity + delta * 1.5);" & vbLf)
        sb.Append("                if (child.material.opacity >= 0.99) {" & vbLf)
        sb.Append("                    child.material.opacity = 1;" & vbLf)
        sb.Append("                    child.material.transparent = false;" & vbLf)
        sb.Append("                }" & vbLf)
        sb.Append("            }" & vbLf)
        sb.Append("        });" & vbLf)
        sb.Append("    });" & vbLf)
        sb.Append(vbLf)
        sb.Append("    renderer.render(scene, camera);" & vbLf)
        sb.Append("}" & vbLf)
        sb.Append(vbLf)
        sb.Append("animate();" & vbLf)
        sb.Append(vbLf)
        ' Resizing keeps the camera aspect ratio and the canvas size matched to the window.
        sb.Append("window.addEventListener('resize', () => {" & vbLf)
        sb.Append("    camera.aspect = window.innerWidth / window.innerHeight;" & vbLf)
        sb.Append("    camera.updateProjectionMatrix();" & vbLf)
        sb.Append("    renderer.setSize(window.innerWidth, window.innerHeight);" & vbLf)
        sb.Append("});" & vbLf)
        sb.Append(vbLf)
        ' The first build runs last, after every declaration and listener exists. It creates the
        ' groups and Gantt bars and shows step 0.
        sb.Append("buildDisplayPhases();" & vbLf)
        sb.Append("</script>" & vbLf)
        sb.Append("</body>" & vbLf)
        sb.Append("</html>")

        ' Thay thế placeholder bằng nội dung thực tế
        Dim result As String = sb.ToString()
        ' The project name passes through EscapeJs before it replaces both occurrences of its
        ' placeholder.
        result = result.Replace("___PROJECT_NAME___", EscapeJs(projectName))
        ' The phase JSON is inserted unchanged and after the name replacement, so any
        ' placeholder-like text inside the JSON is not touched by the name replacement.
        result = result.Replace("___PHASESJSON___", phasesJson)
        Return result
    End Function
End Class
End Namespace

Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.Runtime
Imports System.Globalization
Imports System.Text
Imports ETABSv1

Imports vallavan.Mat_Bang_Dam

Namespace ETABS
''' <summary>
''' Service xuất dữ liệu từ Buffer CAD lên ETABS thông qua COM API.
'''
'''   Lưới trục: Database Tables "Grid Definitions - Grid Lines"
'''   Tầng: Story.SetStories_2
'''   Cột, Dầm: Frame Objects
'''   Vách, Sàn: Area Objects
'''   Tải tường→dầm: Frame Load DistLoad
'''   Tổ hợp tải: Load Patterns + Response Combinations
''' </summary>
Public Class EtabsExportService

    ' ═══════════════════════════════════════════════════════════
    ' 1. GRIDS (Lưới Trục)
    ' ═══════════════════════════════════════════════════════════
    ''' <summary>
    ''' Xuất lưới trục lên ETABS thông qua Database Tables.
    ''' </summary>
    Public Shared Sub ExportGrids(grids As List(Of GridInfor), origin As Point3d)
        If grids Is Nothing OrElse grids.Count < 1 Then Return
        Dim mySapModel As cSapModel = EtabsConnectionService.GetSapModel()
        If mySapModel Is Nothing Then Return

        ' Phân loại và sắp xếp X (Trục dọc sẽ cắt các trục ngang)
        Dim gridsX = grids.Where(Function(x) Eq(x.CenterLine.StartPoint.X, x.CenterLine.EndPoint.X, 1.0)) _
                          .OrderBy(Function(x) Math.Round(x.CenterLine.StartPoint.X, 1)).ToList()
        
        ' Sắp xếp Y (Trục ngang sẽ cắt các trục dọc)
        Dim gridsY = grids.Where(Function(x) Eq(x.CenterLine.StartPoint.Y, x.CenterLine.EndPoint.Y, 1.0)) _
                          .OrderBy(Function(x) Math.Round(x.CenterLine.StartPoint.Y, 1)).ToList()

        ' Fallback: có trục xiên (không vuông góc) thì xuất toàn bộ trục dạng General.
        Dim gridsGen = grids.Except(gridsX).Except(gridsY).ToList()
        ' One oblique grid is enough to send every grid as a General line with both end points.
        ' The X and Y lists are emptied so that no grid is written twice.
        If gridsGen.Count > 0 Then
            gridsGen = grids
            gridsX = New List(Of GridInfor)()
            gridsY = New List(Of GridInfor)()
        End If
        
        Dim TableKey As String = "Grid Definitions - Grid Lines"
        Dim FieldKeysIncludingBlanks As String = ""
        Dim NumberRecords As Integer
        Dim TableVersion As Integer
        Dim FieldsIncludingBlanks() As String
        Dim TableDataIncludingBlanks() As String
        
        ' The read supplies TableVersion and the field list that the write must echo back; the
        ' rows it returns are not used.
        Dim ret As Integer = mySapModel.DatabaseTables.GetTableForEditingArray(TableKey, FieldKeysIncludingBlanks, TableVersion, FieldsIncludingBlanks, NumberRecords, TableDataIncludingBlanks)
        
        Dim tableData As New List(Of String)
        
        ' ========================================================
        ' ÁP MÃ LƯỚI VUÔNG TRỤC THEO ETABS AUTO-GRID
        ' Trục hàng dọc (X) = A, B, C...
        ' Trục hàng ngang (Y) = 1, 2, 3...
        ' ========================================================
        Dim Ys_Rounded As String() = gridsX.Select(Function(x) ((x.CenterLine.StartPoint.X - gridsX(0).CenterLine.StartPoint.X)).ToString("0.##")).ToArray()
        ' Both offset arrays measure from the first grid after sorting, not from origin, so the
        ' first grid of each direction is always 0. "0.##" keeps at most two decimals, so a
        ' spacing of 3600.456 is written as "3600.46".
        Dim Xs_Rounded As String() = gridsY.Select(Function(x) ((x.CenterLine.StartPoint.Y - gridsY(0).CenterLine.StartPoint.Y)).ToString("0.##")).ToArray()
        
        ' Nhập Trục Dọc (X axis => Label là A, B, C)
        For i As Integer = 0 To Ys_Rounded.Length - 1
            Dim row As New List(Of String)
            ' Each record is 11 values in the column order of the table's fields, and the array is
            ' flat, so NumberRecords tells ETABS how many rows it holds. Index 0 gives label "A"
            ' and 1 gives "B".
            row.AddRange({"G1", "X (Cartesian)", Chr(i + 65).ToString(), Ys_Rounded(i), "", "", "", "", "", "End", "Yes"})
            tableData.AddRange(row)
        Next
        
        ' Nhập Trục Ngang (Y axis => Label là 1, 2, 3)
        For i As Integer = 0 To Xs_Rounded.Length - 1
            Dim row As New List(Of String)
            row.AddRange({"G1", "Y (Cartesian)", (i + 1).ToString(), Xs_Rounded(i), "", "", "", "", "", "Start", "Yes"})
            tableData.AddRange(row)
        Next
        
        ' Nhập Trục Xiên (Generals)
        For i As Integer = 0 To gridsGen.Count - 1
            Dim g = gridsGen(i)
            Dim row As New List(Of String)
            ' General lines get both end points measured from origin, unlike the X and Y rows.
            row.AddRange({"G1", "General (Cartesian)", "G" & (i + 1).ToString(), "", "", CStr(g.CenterLine.StartPoint.X - origin.X), CStr(g.CenterLine.StartPoint.Y - origin.Y), CStr(g.CenterLine.EndPoint.X - origin.X), CStr(g.CenterLine.EndPoint.Y - origin.Y), "Start", "Yes"})
            tableData.AddRange(row)
        Next
        
        ' This must equal the rows appended above, so that tableData holds NumberRecords × 11
        ' values.
        NumberRecords = gridsX.Count + gridsY.Count + gridsGen.Count
        TableDataIncludingBlanks = tableData.ToArray()
        
        ' Only the records built here are submitted; rows read at the start are not carried over.
        ret = mySapModel.DatabaseTables.SetTableForEditingArray(TableKey, TableVersion, FieldsIncludingBlanks, NumberRecords, TableDataIncludingBlanks)
        
        Dim FillImportLog As Boolean = False
        Dim NumberErrors As Integer
        Dim NumberErrorMsgs As Integer
        Dim NumberWarnings As Integer
        Dim NumberInfoMsgs As Integer
        Dim ImportLog As String = ""
        ' Edited tables take effect only when applied. With FillImportLog False the log is not
        ' filled, so the error message may carry no detail.
        ret = mySapModel.DatabaseTables.ApplyEditedTables(FillImportLog, NumberErrors, NumberErrorMsgs, NumberWarnings, NumberInfoMsgs, ImportLog)
        If NumberErrors > 0 Then
            EDs.Princ("ETABS Grid Import Error: " & ImportLog, "")
        End If
        
        ret = mySapModel.View.RefreshView(0, False)
    End Sub

    ' ═══════════════════════════════════════════════════════════
    ' 2. STORIES (Tầng) — qua Story.SetStories_2
    ' ═══════════════════════════════════════════════════════════
    ''' <summary>
    ''' Mapping TangItem (đã parse) sang tầng ETABS.
    ''' </summary>
    Public Shared Sub ExportStories(stories As List(Of TangItem))
        If stories Is Nothing OrElse stories.Count = 0 Then Return
        Dim mySapModel As cSapModel = EtabsConnectionService.GetSapModel()
        If mySapModel Is Nothing Then Return

        ' Lọc tầng có chiều cao > 0
        Dim validStories = stories.Where(Function(x) SafeDouble(x.HTang) > 0).ToList()
        If validStories.Count = 0 Then Return

        ' ETABS dùng Story Height (chiều cao), không phải Elevation trực tiếp.
        ' Phải gửi HTang (chiều cao tầng) — ETABS tự tính elevation lũy kế.
        Dim nStories As Integer = validStories.Count
        Dim names(nStories - 1) As String
        Dim heights(nStories - 1) As Double
        Dim isMaster(nStories - 1) As Boolean
        Dim similarTo(nStories - 1) As String
        Dim spliceAbove(nStories - 1) As Boolean
        Dim spliceHeight(nStories - 1) As Double
        Dim color(nStories - 1) As Integer

        For i As Integer = 0 To nStories - 1
            ' Stories that share the same STT get the same name.
            names(i) = "Tầng " & validStories(i).STT.ToString()
            heights(i) = SafeDouble(validStories(i).HTang)
            isMaster(i) = False
            similarTo(i) = "None"
            spliceAbove(i) = False
            spliceHeight(i) = 0
            color(i) = 0
        Next

        Dim baseElev As Double = 0.0
        ' Stories stack upward from baseElev 0 in list order, and each elevation is the sum of the
        ' heights so far. Heights 3.6 and 3.3 give elevations 3.6 and 6.9, so the list must run
        ' bottom to top.
        Dim ret As Integer = mySapModel.Story.SetStories_2(baseElev, nStories, names, heights, isMaster, similarTo, spliceAbove, spliceHeight, color)
        If ret <> 0 Then
             EDs.Princ("ETABS SetStories_2 failed, ret=" & ret, "")
        End If

        ret = mySapModel.View.RefreshView(0, False)
    End Sub

    ' ═══════════════════════════════════════════════════════════
    ' 3. MATERIAL (Vật Liệu)
    ' ═══════════════════════════════════════════════════════════
    Public Shared Sub ExportMaterial(mySapModel As cSapModel, capBeTong As String)
        ' An empty grade falls back to "B25".
        If String.IsNullOrEmpty(capBeTong) Then capBeTong = "B25"

        ' Thêm vật liệu — eMatType.Concrete = 2
        ' myName là tên vật liệu do ETABS trả về trong hàm AddMaterial
        Dim myName As String = ""
        ' AddMaterial picks its own name and returns it in myName; ChangeName then gives it the
        ' grade name, which every section refers to as MatProp. The weight 2.5e-5 and E = 27500
        ' below are read in the model's current units and fit N and mm: 25 kN/m³ = 25000 N / 1e9
        ' mm³.
        Dim ret As Integer = mySapModel.PropMaterial.AddMaterial(myName, eMatType.Concrete, "User", "User", "", "")
        
        ' Đổi tên Material thành cấp bê tông đúng ý
        ret = mySapModel.PropMaterial.ChangeName(myName, capBeTong)

        ' Trọng lượng riêng (MyOption = 1): 2.5e-5 (25 kN/m³ tính theo N/mm³)
        ret = mySapModel.PropMaterial.SetWeightAndMass(capBeTong, 1, 0.000025, 0.0)

        ' Modulus đàn hồi E = 27500, hệ số Poisson U = 0.2, hệ số giãn nở nhiệt A = 9.9e-6
        ret = mySapModel.PropMaterial.SetMPIsotropic(capBeTong, 27500.0, 0.2, 0.0000099, 0.0)
    End Sub

    ' ═══════════════════════════════════════════════════════════
    ' 4. SECTIONS (Mặt Cắt)
    ' ═══════════════════════════════════════════════════════════
    Public Shared Sub ExportSections(mySapModel As cSapModel, capBeTong As String, beamBatches As List(Of EtabsBatch(Of Mat_Bang_Dam.BeamInfor)), columnBatches As List(Of EtabsBatch(Of ColumnInfor)), wallBatches As List(Of EtabsBatch(Of WallInfor)), floors As List(Of Mat_Bang_Dam.FloorSumary))
        Dim allSections As New List(Of String)
        
        ' Thu thập Mặt cắt dầm
        If beamBatches IsNot Nothing Then
            For Each batch In beamBatches
                For Each db In batch.Items
                    ' Items with a width or depth of 0.001 or less get no section.
                    If db.B > 0.001 AndAlso db.H > 0.001 Then
                        ' Đổi đơn vị mét → milimét nếu cần cho quy chuẩn ETABS
                        If db.B < 1.0 Then db.B *= 1000.0
                        If db.H < 1.0 Then db.H *= 1000.0
                        Dim sName As String = "D" & db.B & "x" & db.H
                        If Not allSections.Contains(sName) Then allSections.Add(sName)
                    End If
                Next
            Next
        End If
        
        ' Thu thập Mặt cắt cột
        If columnBatches IsNot Nothing Then
            For Each batch In columnBatches
                For Each kb In batch.Items
                    If kb.B > 0.001 AndAlso kb.H > 0.001 Then
                        If kb.B < 1.0 Then kb.B *= 1000.0
                        If kb.H < 1.0 Then kb.H *= 1000.0
                        Dim sName As String = "C" & kb.B & "x" & kb.H
                        If Not allSections.Contains(sName) Then allSections.Add(sName)
                    End If
                Next
            Next
        End If

        ' Thu thập Mặt cắt Vách
        If wallBatches IsNot Nothing Then
             For Each batch In wallBatches
                 For Each wb In batch.Items
                     ' Nếu WallInfor.B đã chuẩn hóa đơn vị milimet ở VẼ RA thì KHÔNG NHÂN 1000 nữa!
                     Dim bVal As Double = If((wb.B > 0.0 AndAlso wb.B < 1.0), wb.B * 1000.0, (If(wb.B >= 1.0, wb.B, 200.0)))
                     Dim sName As String = "W" & bVal
                     If Not allSections.Contains(sName) Then allSections.Add(sName)
                 Next
             Next
        End If

        ' Thu thập Mặt cắt Sàn
        If floors IsNot Nothing Then
            For Each items In floors
                Dim tk As Double = items.Thickness
                If tk <= 0 Then tk = 100.0
                ' Zero or negative thickness becomes 100 first, and a value below 10 is then read
                ' as metres, so 0.12 gives "S120".
                If tk < 10.0 Then tk *= 1000.0 ' Hơn 10 là tính bằng mm, dưới 10 tính bằng mét.
                Dim sName As String = "S" & tk
                If Not allSections.Contains(sName) Then allSections.Add(sName)
            Next
        End If

        For Each sName In allSections
            ' The first letter of the name selects the ETABS property type. Beams and columns
            ' share the rectangle path and differ only by prefix.
            Select Case sName(0)
                Case "D", "C"
                    ' The section name is the only carrier of the dimensions: "D220x500" splits
                    ' into width 220 and depth 500. Changing the name format in the collecting
                    ' loops breaks this parse.
                    Dim parts = sName.Remove(0, 1).Split("x"c)
                    If parts.Length = 2 Then
                        ' SetRectangle(Name, MatProp, T3, T2, Color, Notes, GUID)
                        ' T3 = parts(1) -> Depth (H)
                        ' T2 = parts(0) -> Width (B)
                        Dim ret As Integer = mySapModel.PropFrame.SetRectangle(sName, capBeTong, CDbl(parts(1)), CDbl(parts(0)), -1, "", "")
                    End If
                Case "S"
                    Dim tk = CDbl(sName.Remove(0, 1))
                    ' SetSlab(Name, SlabType, ShellType, MatProp, Thickness, Color, Notes, GUID) — ShellThin = 1
                    Dim ret As Integer = mySapModel.PropArea.SetSlab(sName, eSlabType.Slab, eShellType.ShellThin, capBeTong, tk, -1, "", "")
                Case "W"
                    Dim tk = CDbl(sName.Remove(0, 1))
                    ' SetWall(Name, WallPropType, ShellType, MatProp, Thickness, Color, Notes, GUID)
                    Dim ret As Integer = mySapModel.PropArea.SetWall(sName, eWallPropType.Specified, eShellType.ShellThin, capBeTong, tk, -1, "", "")
            End Select
        Next
    End Sub

    ' ═══════════════════════════════════════════════════════════
    ' 5. COLUMNS (Cột)
    ' ═══════════════════════════════════════════════════════════
    ''' <summary>
    ''' Nhập Cột dạng Frame qua 2 Node Z (đáy và đỉnh tầng) tại tâm tiết diện.
    ''' </summary>
    Public Shared Sub ExportColumns(mySapModel As cSapModel, batches As List(Of EtabsBatch(Of ColumnInfor)), stories As List(Of TangItem))
        If batches Is Nothing OrElse batches.Count = 0 Then Return

        ' Every column is placed on every story of positive height, from zBot = CaoDo − HTang up to zTop = CaoDo.
        ' CaoDo 7.2 and HTang 3.6 give a column from 3.6 to 7.2.
        For Each s In stories
            If SafeDouble(s.HTang) <= 0 Then Continue For
            Dim zBot As Double = SafeDouble(s.CaoDo) - SafeDouble(s.HTang)
            Dim zTop As Double = SafeDouble(s.CaoDo)

            For Each batch In batches
                ' Column centres are measured from the batch origin; beams and walls get no such
                ' shift.
                Dim batchMatrix As Matrix3d = Matrix3d.Displacement(-batch.Origin.GetAsVector())

                For Each kb In batch.Items
                    ' This must produce the same name as ExportSections. That method has already
                    ' converted B and H to millimetres, so the test here leaves them unchanged.
                    Dim sName As String = "C" & If(kb.B < 1.0, kb.B * 1000.0, kb.B) & "x" & If(kb.H < 1.0, kb.H * 1000.0, kb.H)
                    Dim centerPt As Point3d = kb.Curve.MiddleCenter().TransformBy(batchMatrix)
                    Dim retName As String = ""
                    Dim ret As Integer = mySapModel.FrameObj.AddByCoord(centerPt.X, centerPt.Y, zBot, centerPt.X, centerPt.Y, zTop, retName, sName, "", "Global")
                Next
            Next
        Next
    End Sub

    ' ═══════════════════════════════════════════════════════════
    ' 6. BEAMS (Dầm)
    ' ═══════════════════════════════════════════════════════════
    ''' <summary>
    ''' Nhập Dầm dạng Frame (Line). 
    ''' Lưu EtabsFrameNames cho DistLoads.
    ''' </summary>
    Public Shared Sub ExportBeams(mySapModel As cSapModel, batches As List(Of EtabsBatch(Of Mat_Bang_Dam.BeamInfor)), stories As List(Of TangItem))
        If batches Is Nothing OrElse batches.Count = 0 Then Return

        ' Lặp qua từng "Floor/Story" thông qua Z Coordinate.
        For Each s In stories
            ' Beams sit at the story's top elevation CaoDo and are repeated on every story.
            Dim zStory As Double = SafeDouble(s.CaoDo)

            ' Lặp qua từng Batch
            For Each dam In batches
                Dim batchMatrix As Matrix3d = Matrix3d.Displacement(-dam.Origin.GetAsVector())

                ' Lặp qua từng Dầm trong Batch hiện tại
                For Each db In dam.Items
                    Dim sName As String = "D" & If(db.B < 1.0, db.B * 1000.0, db.B) & "x" & If(db.H < 1.0, db.H * 1000.0, db.H)

                    ' Passing Point3d.Origin leaves the drawing coordinates as they are.
                    Dim p1 As Point3d = ConvertToEtabsPoint(db.P01, Point3d.Origin)
                    Dim p2 As Point3d = ConvertToEtabsPoint(db.P02, Point3d.Origin)

                    Dim retName As String = ""
                    Dim ret As Integer = mySapModel.FrameObj.AddByCoord(p1.X, p1.Y, zStory, p2.X, p2.Y, zStory, retName, sName, "", "Global")

                    ' Each beam gathers one frame name per story, and ExportWallLoadsOnBeams loads
                    ' all of them, so a wall load reaches that beam on every story. Names are kept
                    ' only for calls that succeed.
                    If ret = 0 AndAlso Not String.IsNullOrEmpty(retName) Then
                        db.EtabsFrameNames.Add(retName)
                    End If
                Next
            Next
        Next
    End Sub

    ' ═══════════════════════════════════════════════════════════
    ' 7. WALLS (Vách)
    ' ═══════════════════════════════════════════════════════════
    ''' <summary>
    ''' Nhập Vách dạng Area Object (Shell). Vẽ từ Z_bot đến Z_top bằng AddByCoord.
    ''' </summary>
    Public Shared Sub ExportWalls(mySapModel As cSapModel, batches As List(Of EtabsBatch(Of WallInfor)), stories As List(Of TangItem))
        If batches Is Nothing OrElse batches.Count = 0 Then Return

        For Each s In stories
            If SafeDouble(s.HTang) <= 0 Then Continue For
            Dim zBot As Double = SafeDouble(s.CaoDo) - SafeDouble(s.HTang)
            Dim zTop As Double = SafeDouble(s.CaoDo)

            For Each batch In batches
                For Each wt In batch.Items
                    ' This must stay identical to the expression in ExportSections, or the wall
                    ' refers to a section that was never defined.
                    Dim bVal As Double = If((wt.B > 0.0 AndAlso wt.B < 1.0), wt.B * 1000.0, (If(wt.B >= 1.0, wt.B, 200.0)))
                    Dim sName As String = "W" & bVal

                    ' AddByCoord nhận mảng tọa độ X, Y, Z riêng nên phải lập mảng điểm thủ công
                    Dim p1 As Point3d = ConvertToEtabsPoint(wt.P01, Point3d.Origin)
                    Dim p2 As Point3d = ConvertToEtabsPoint(wt.P02, Point3d.Origin)

                    Dim aXs(3) As Double
                    Dim aYs(3) As Double
                    Dim aZs(3) As Double
                    ' The corners go round the perimeter: bottom p1, bottom p2, top p2, top p1.
                    ' Swapping the last two would give a self-crossing quadrilateral.
                    aXs(0) = p1.X : aYs(0) = p1.Y : aZs(0) = zBot
                    aXs(1) = p2.X : aYs(1) = p2.Y : aZs(1) = zBot
                    aXs(2) = p2.X : aYs(2) = p2.Y : aZs(2) = zTop
                    aXs(3) = p1.X : aYs(3) = p1.Y : aZs(3) = zTop

                    Dim retName As String = ""
                    ' 4 points: p1x_bot, p2x_bot, p2x_top, p1x_top tạo thành tường phẳng 3D
                    Dim ret As Integer = mySapModel.AreaObj.AddByCoord(4, aXs, aYs, aZs, retName, sName, "", "Global")
                Next
            Next
        Next
    End Sub

    ' ═══════════════════════════════════════════════════════════
    ' 8. FLOORS (Sàn)
    ' ═══════════════════════════════════════════════════════════
    ''' <summary>
    ''' Tạo sàn dạng Area Object theo đường biên của từng ô sàn.
    ''' </summary>
    Public Shared Sub ExportFloors(mySapModel As cSapModel, floors As List(Of Mat_Bang_Dam.FloorSumary), stories As List(Of TangItem), origin As Point3d, ByRef failCnt As Integer, ByRef debugInfo As String)
        If floors Is Nothing OrElse floors.Count = 0 Then Return

        ' Ánh xạ mã tầng → cao độ Z
        Dim storyElevMap As New Dictionary(Of String, Double)
        For Each tang In stories
            ' With duplicate STT values, the first story keeps its elevation.
            If Not storyElevMap.ContainsKey(tang.STT) Then
                storyElevMap(tang.STT) = SafeDouble(tang.CaoDo)
            End If
        Next

        Dim cntSuccess As Integer = 0
        Dim sbFail As New StringBuilder()

        For Each fItem In floors
            Dim zSan As Double = 0.0
            ' A floor is matched to a story when its Name equals STT. Unmatched floors go to the
            ' first story's elevation, or to 0 when there are no stories.
            If storyElevMap.ContainsKey(fItem.Name) Then
                zSan = storyElevMap(fItem.Name)
            ElseIf stories.Count > 0 Then
                zSan = SafeDouble(stories(0).CaoDo)
            End If

            Dim sName As String = "S" & If(fItem.Thickness <= 0, 100.0, If(fItem.Thickness < 10.0, fItem.Thickness * 1000.0, fItem.Thickness))
            Dim retName As String = ""

            For Each curve In fItem.Boundaries
                If curve IsNot Nothing Then
                    ' Lấy tọa độ các đỉnh của đường biên, bỏ các điểm trùng nhau
                    Dim rawPts = Curves.Coordinates(curve).Cast(Of Point3d)().ToList()
                    Dim CadPts As New List(Of Point3d)()
                    For Each pt In rawPts
                        ' Consecutive vertices closer than 1 drawing unit are merged, so
                        ' coincident points from the curve do not reach ETABS.
                        If CadPts.Count = 0 OrElse CadPts.Last().DistanceTo(pt) > 1.0 Then CadPts.Add(pt)
                    Next
                    ' A closed boundary repeats its start point at the end. The duplicate is
                    ' dropped so the area gets no zero-length edge.
                    If CadPts.Count > 2 AndAlso CadPts.First().DistanceTo(CadPts.Last()) < 1.0 Then CadPts.RemoveAt(CadPts.Count - 1)

                    ' Fewer than three distinct vertices cannot form an area, so the boundary is
                    ' skipped without counting as a failure.
                    If CadPts.Count >= 3 Then
                        Dim nPts = CadPts.Count
                        Dim aXs(nPts - 1) As Double
                        Dim aYs(nPts - 1) As Double
                        Dim aZs(nPts - 1) As Double

                        For j As Integer = 0 To nPts - 1
                            Dim etPt = ConvertToEtabsPoint(CadPts(j), Point3d.Origin)
                            aXs(j) = etPt.X
                            aYs(j) = etPt.Y
                            aZs(j) = zSan
                        Next

                        Dim ret As Integer = mySapModel.AreaObj.AddByCoord(nPts, aXs, aYs, aZs, retName, sName, "", "Global")
                        If ret = 0 Then
                            cntSuccess += 1
                        Else
                            ' failCnt is added to, not reset, so the count and the five-message
                            ' limit include whatever the caller passed in.
                            failCnt += 1
                            If failCnt <= 5 Then sbFail.AppendLine(String.Format("   → Lỗi ETABS tạo Sàn ({0}) tại Z={1}. Ret={2}. Số điểm={3}", sName, zSan, ret, nPts))
                        End If
                    End If
                End If
            Next
        Next

        debugInfo = sbFail.ToString()
        EDs.Princ($"ExportFloors: Đã tạo {cntSuccess} AreaObj sàn từ {floors.Count} bản ghi. Fail: {failCnt}", "")
    End Sub

    ' ═══════════════════════════════════════════════════════════
    ' TẢI TƯỜNG → DẦM (Frame Load - DistLoad)
    ' ═══════════════════════════════════════════════════════════

    ''' <summary>
    ''' Gán tải tường lên các Frame ETABS của dầm đỡ (đã lưu trong EtabsFrameNames), theo mẫu tải wallLoadPattern.
    ''' </summary>
    Public Shared Sub ExportWallLoadsOnBeams(mySapModel As cSapModel, wallLoads As List(Of WallLoadResult), wallLoadPattern As String, ByRef successCnt As Integer, ByRef failCnt As Integer, ByRef debugInfo As String)
        If wallLoads Is Nothing OrElse wallLoads.Count = 0 Then Return
        Dim sbFail As New StringBuilder()

        For Each wallRes In wallLoads
            ' A load is skipped when there is no support beam, when that beam produced no ETABS
            ' frame (ExportBeams must run first), or when the load is zero or negative.
            If wallRes.SupportBeam Is Nothing OrElse wallRes.SupportBeam.EtabsFrameNames.Count = 0 OrElse wallRes.LoadPerMeter <= 0 Then Continue For

            Dim valForce As Double = wallRes.LoadPerMeter
            Dim valForceNegative As Double = -valForce

            For Each frameName In wallRes.SupportBeam.EtabsFrameNames

                ' Gán Frame Load (Distributed) - eItemType.Objects.
                ' MyType=1 (Forces), Dir=6 (Gravity).
                Dim retCodeFl As Integer = mySapModel.FrameObj.SetLoadDistributed(frameName, wallLoadPattern, 1, 6, wallRes.StartDist, wallRes.EndDist, valForceNegative, valForceNegative, "Global", True, False, eItemType.Objects)

                If retCodeFl = 0 Then
                    successCnt += 1
                Else
                    failCnt += 1
                    If failCnt <= 5 Then
                        sbFail.AppendLine(String.Format("   → Lỗi gán tải lên dầm {0}. Force={1} kN/m. Ret={2}", frameName, valForce, retCodeFl))
                    End If
                End If
            Next
        Next
        debugInfo = sbFail.ToString()

        ' Chốt cho chắc
        mySapModel.View.RefreshView(0, False)
    End Sub

    ' ═══════════════════════════════════════════════════════════
    ' TỔ HỢP TẢI (LOAD PATTERNS & AUTO-COMBOS)
    ' ═══════════════════════════════════════════════════════════
    ''' <summary>
    ''' Khai báo Load Patterns và các tổ hợp tải (Response Combinations) lên ETABS.
    ''' </summary>
    Public Shared Sub ExportLoadCombinations(config As LoadCombinationConfig)
        If config Is Nothing Then Return
        Dim mySapModel As cSapModel = EtabsConnectionService.GetSapModel()
        If mySapModel Is Nothing Then Return

        Dim ret As Integer
        Dim cct As Double = config.CCT

        ' 1. KHAI BÁO TẢI CƠ BẢN
        ' Add(Name, MyType, SelfWTMultiplier, AddLoadCase)
        ret = mySapModel.LoadPatterns.Add(config.DL, eLoadPatternType.Dead, 1.0, True)
        ret = mySapModel.LoadPatterns.Add(config.SDL, eLoadPatternType.SuperDead, 0.0, True)
        ret = mySapModel.LoadPatterns.Add(config.DW, eLoadPatternType.SuperDead, 0.0, True)
        ret = mySapModel.LoadPatterns.Add(config.LL1, eLoadPatternType.Live, 0.0, True)
        ret = mySapModel.LoadPatterns.Add(config.LL2, eLoadPatternType.Live, 0.0, True)
        ret = mySapModel.LoadPatterns.Add(config.WXL, eLoadPatternType.Wind, 0.0, True)
        ret = mySapModel.LoadPatterns.Add(config.WXR, eLoadPatternType.Wind, 0.0, True)
        ret = mySapModel.LoadPatterns.Add(config.WYL, eLoadPatternType.Wind, 0.0, True)
        ret = mySapModel.LoadPatterns.Add(config.WYR, eLoadPatternType.Wind, 0.0, True)

        ' 2. KHAI BÁO TỔ HỢP
        Dim prefix As String = config.THPrefix
        Dim thbName As String = config.THBName

        ' Combination type 0 is linear additive. Every factor is the code factor times cct, so DL1
        ' = 1.1 with cct = 1.05 puts DL in at 1.155.
        ret = mySapModel.RespCombo.Add(prefix & "1", 0)
        ret = mySapModel.RespCombo.SetCaseList(prefix & "1", eCNameType.LoadCase, config.DL, config.DL1 * cct)
        ret = mySapModel.RespCombo.SetCaseList(prefix & "1", eCNameType.LoadCase, config.SDL, config.SDL1 * cct)
        ret = mySapModel.RespCombo.SetCaseList(prefix & "1", eCNameType.LoadCase, config.DW, config.DW1 * cct)
        ' Live load in these combinations is scaled by a further 0.9, so LL21 = 1.3 with cct = 1
        ' gives 1.17.
        ret = mySapModel.RespCombo.SetCaseList(prefix & "1", eCNameType.LoadCase, config.LL2, 0.9 * config.LL21 * cct)

        ret = mySapModel.RespCombo.Add(prefix & "2", 0)
        ret = mySapModel.RespCombo.SetCaseList(prefix & "2", eCNameType.LoadCase, config.DL, config.DL1 * cct)
        ret = mySapModel.RespCombo.SetCaseList(prefix & "2", eCNameType.LoadCase, config.SDL, config.SDL1 * cct)
        ret = mySapModel.RespCombo.SetCaseList(prefix & "2", eCNameType.LoadCase, config.DW, config.DW1 * cct)
        ret = mySapModel.RespCombo.SetCaseList(prefix & "2", eCNameType.LoadCase, config.WXL, config.WXL1 * cct)

        ret = mySapModel.RespCombo.Add(prefix & "3", 0)
        ret = mySapModel.RespCombo.SetCaseList(prefix & "3", eCNameType.LoadCase, config.DL, config.DL1 * cct)
        ret = mySapModel.RespCombo.SetCaseList(prefix & "3", eCNameType.LoadCase, config.SDL, config.SDL1 * cct)
        ret = mySapModel.RespCombo.SetCaseList(prefix & "3", eCNameType.LoadCase, config.DW, config.DW1 * cct)
        ret = mySapModel.RespCombo.SetCaseList(prefix & "3", eCNameType.LoadCase, config.WXR, config.WXR1 * cct)

        ret = mySapModel.RespCombo.Add(prefix & "4", 0)
        ret = mySapModel.RespCombo.SetCaseList(prefix & "4", eCNameType.LoadCase, config.DL, config.DL1 * cct)
        ret = mySapModel.RespCombo.SetCaseList(prefix & "4", eCNameType.LoadCase, config.SDL, config.SDL1 * cct)
        ret = mySapModel.RespCombo.SetCaseList(prefix & "4", eCNameType.LoadCase, config.DW, config.DW1 * cct)
        ret = mySapModel.RespCombo.SetCaseList(prefix & "4", eCNameType.LoadCase, config.WYL, config.WYL1 * cct)

        ret = mySapModel.RespCombo.Add(prefix & "5", 0)
        ret = mySapModel.RespCombo.SetCaseList(prefix & "5", eCNameType.LoadCase, config.DL, config.DL1 * cct)
        ret = mySapModel.RespCombo.SetCaseList(prefix & "5", eCNameType.LoadCase, config.SDL, config.SDL1 * cct)
        ret = mySapModel.RespCombo.SetCaseList(prefix & "5", eCNameType.LoadCase, config.DW, config.DW1 * cct)
        ret = mySapModel.RespCombo.SetCaseList(prefix & "5", eCNameType.LoadCase, config.WYR, config.WYR1 * cct)

        ' Các tổ hợp 6-9 (Nhóm có LL1)
        Dim windCombos(3) As (Wind As String, W1 As Double)
        windCombos(0) = (config.WXL, config.WXL1)
        windCombos(1) = (config.WXR, config.WXR1)
        windCombos(2) = (config.WYL, config.WYL1)
        windCombos(3) = (config.WYR, config.WYR1)

        ' Combinations 6 to 9 pair LL1 with WXL, WXR, WYL and WYR in that order; 10 to 13 do the
        ' same with LL2.
        For it As Integer = 0 To 3
            Dim idx1 As Integer = 6 + it
            Dim tN As String = prefix & idx1.ToString()
            ret = mySapModel.RespCombo.Add(tN, 0)
            ret = mySapModel.RespCombo.SetCaseList(tN, eCNameType.LoadCase, config.DL, config.DL1 * cct)
            ret = mySapModel.RespCombo.SetCaseList(tN, eCNameType.LoadCase, config.SDL, config.SDL1 * cct)
            ret = mySapModel.RespCombo.SetCaseList(tN, eCNameType.LoadCase, config.DW, config.DW1 * cct)
            ret = mySapModel.RespCombo.SetCaseList(tN, eCNameType.LoadCase, config.LL1, 0.9 * config.LL11 * cct)
            ret = mySapModel.RespCombo.SetCaseList(tN, eCNameType.LoadCase, windCombos(it).Wind, windCombos(it).W1 * cct)
        Next

        ' Các tổ hợp 10-13 (Nhóm có LL2)
        For it As Integer = 0 To 3
            Dim idx1 As Integer = 10 + it
            Dim tN As String = prefix & idx1.ToString()
            ret = mySapModel.RespCombo.Add(tN, 0)
            ret = mySapModel.RespCombo.SetCaseList(tN, eCNameType.LoadCase, config.DL, config.DL1 * cct)
            ret = mySapModel.RespCombo.SetCaseList(tN, eCNameType.LoadCase, config.SDL, config.SDL1 * cct)
            ret = mySapModel.RespCombo.SetCaseList(tN, eCNameType.LoadCase, config.DW, config.DW1 * cct)
            ret = mySapModel.RespCombo.SetCaseList(tN, eCNameType.LoadCase, config.LL2, 0.9 * config.LL21 * cct)
            ret = mySapModel.RespCombo.SetCaseList(tN, eCNameType.LoadCase, windCombos(it).Wind, windCombos(it).W1 * cct)
        Next

        ' Tổ hợp norlazo THB (gồm các tổ hợp 1-13)
        ret = mySapModel.RespCombo.Add(thbName, 1)
        ' The 13 here must match the highest combination number created above. Each combination
        ' enters at 1.0 because cct is already inside it.
        For iis As Integer = 1 To 13
            ret = mySapModel.RespCombo.SetCaseList(thbName, eCNameType.LoadCombo, prefix & iis.ToString(), 1.0)
        Next

        ' 3. Bộ tổ hợp CVN (tĩnh tải + từng trường hợp gió)
        Dim windComboArray As String() = {config.WXL, config.WXR, config.WYL, config.WYR}
        ' CVN names are fixed and carry no prefix; it − 1 maps 1 to 4 onto the zero-based wind
        ' array.
        For it As Integer = 1 To 4
            Dim cvnName As String = "CVN" & it
            ret = mySapModel.RespCombo.Add(cvnName, 0)
            ret = mySapModel.RespCombo.SetCaseList(cvnName, eCNameType.LoadCase, config.DL, 1.0 * cct)
            ret = mySapModel.RespCombo.SetCaseList(cvnName, eCNameType.LoadCase, config.SDL, 1.0 * cct)
            ret = mySapModel.RespCombo.SetCaseList(cvnName, eCNameType.LoadCase, config.DW, 1.0 * cct)
            ret = mySapModel.RespCombo.SetCaseList(cvnName, eCNameType.LoadCase, windComboArray(it - 1), 1.0 * cct)
        Next

        ' Tổ hợp norlazo CVN (Wind Envelope)
        ret = mySapModel.RespCombo.Add("THBCVN", 1)
        For it As Integer = 1 To 4
            ret = mySapModel.RespCombo.SetCaseList("THBCVN", eCNameType.LoadCombo, "CVN" & it, 1.0)
        Next

        ' 4. Bộ Tổ hợp CVV (tĩnh tải + LL2), nhân hệ số cct.
        ret = mySapModel.RespCombo.Add("CVV1", 0)
        ret = mySapModel.RespCombo.SetCaseList("CVV1", eCNameType.LoadCase, config.DL, 1.0 * cct)
        ret = mySapModel.RespCombo.SetCaseList("CVV1", eCNameType.LoadCase, config.SDL, 1.0 * cct)
        ret = mySapModel.RespCombo.SetCaseList("CVV1", eCNameType.LoadCase, config.DW, 1.0 * cct)
        ret = mySapModel.RespCombo.SetCaseList("CVV1", eCNameType.LoadCase, config.LL2, 1.0 * cct)

        ' 5. Bộ Tải Móng cọc F0 và F1, F23
        ret = mySapModel.RespCombo.Add("F0", 0)
        ret = mySapModel.RespCombo.SetCaseList("F0", eCNameType.LoadCase, config.DL, 1.0 * cct)
        ret = mySapModel.RespCombo.SetCaseList("F0", eCNameType.LoadCase, config.SDL, 1.0 * cct)
        ret = mySapModel.RespCombo.SetCaseList("F0", eCNameType.LoadCase, config.DW, 1.0 * cct)

        ret = mySapModel.RespCombo.Add("F1", 0)
        ret = mySapModel.RespCombo.SetCaseList("F1", eCNameType.LoadCase, config.DL, 1.0 * cct)
        ret = mySapModel.RespCombo.SetCaseList("F1", eCNameType.LoadCase, config.SDL, 1.0 * cct)
        ret = mySapModel.RespCombo.SetCaseList("F1", eCNameType.LoadCase, config.DW, 1.0 * cct)
        ret = mySapModel.RespCombo.SetCaseList("F1", eCNameType.LoadCase, config.LL1, 1.0 * cct)

        ret = mySapModel.RespCombo.Add("F23", 0)
        ret = mySapModel.RespCombo.SetCaseList("F23", eCNameType.LoadCase, config.DL, 1.0 * cct)
        ret = mySapModel.RespCombo.SetCaseList("F23", eCNameType.LoadCase, config.SDL, 1.0 * cct)
        ret = mySapModel.RespCombo.SetCaseList("F23", eCNameType.LoadCase, config.DW, 1.0 * cct)
        ret = mySapModel.RespCombo.SetCaseList("F23", eCNameType.LoadCase, config.LL1, 1.0 * cct)
        ret = mySapModel.RespCombo.SetCaseList("F23", eCNameType.LoadCase, config.LL2, 1.0 * cct)

        ret = mySapModel.View.RefreshView(0, False)
    End Sub

#Region " Tổng Lệnh Xuất Dữ Liệu "

    ''' <summary>
    ''' Hàm tổng quát, đẩy toàn bộ các gói cấu kiện lên ETABS. 
    ''' </summary>
    Public Shared Function ExportAll(buffer As EtabsBuffer) As String
        ' ═══════════════════════════════════════════════════════════
        ' BƯỚC 0: Kiểm tra kết nối
        ' ═══════════════════════════════════════════════════════════
        If buffer Is Nothing Then Return "Buffer rỗng!"
        Dim mySapModel As cSapModel = EtabsConnectionService.GetSapModel()
        If mySapModel Is Nothing Then Return "Không kết nối được ETABS!"

        Dim sb As New StringBuilder()
        sb.AppendLine("═══ BÁO CÁO XUẤT ETABS ═══")
        sb.AppendLine("Thời gian: " & DateTime.Now.ToString("dd/MM/yyyy HH:mm"))

        ' 2. GRIDS (Nếu có)
        If buffer.Grids.Count > 0 Then
            ExportGrids(buffer.Grids, buffer.Origin)
            sb.AppendLine($"✅ Lưới trục: {buffer.Grids.Count} trục")
        End If

        ' 3. Auto-Heal (trước khi xuất)
        sb.AppendLine("📡 Đang chạy Auto-Heal...")
        ' Beams are healed before sections are collected, so section names and frame positions
        ' come from the healed beams.
        AutoHealService.HealBeams(buffer.BeamBatches, buffer.ColumnBatches)

        ' 4. STORIES (Nếu có)
        If buffer.Stories.Count > 0 Then
            ExportStories(buffer.Stories)
            sb.AppendLine($"✅ Tầng: {buffer.Stories.Count} tầng")
        End If

        ' 5. MATERIAL
        Dim capBT As String = buffer.CapBeTong
        ' The material must exist before the sections, and the sections before any member, since
        ' each later call refers to the earlier one by name.
        ExportMaterial(mySapModel, capBT)
        sb.AppendLine($"✅ Material: {capBT}")

        ' 6. SECTIONS
        ExportSections(mySapModel, capBT, buffer.BeamBatches, buffer.ColumnBatches, buffer.WallBatches, buffer.Floors)
        ' 7. NHẬP CỘT
        If buffer.ColumnBatches.Count > 0 Then
            ExportColumns(mySapModel, buffer.ColumnBatches, buffer.Stories)
            Dim colCount As Integer = buffer.ColumnBatches.Sum(Function(b) b.Items.Count)
            ' The report gives input items times stories, not the members ETABS accepted.
            sb.AppendLine($"✅ Cột: {colCount} × {buffer.Stories.Count} tầng")
        End If

        ' 8. NHẬP VÁCH
        If buffer.WallBatches.Count > 0 Then
            ExportWalls(mySapModel, buffer.WallBatches, buffer.Stories)
            Dim wlCount As Integer = buffer.WallBatches.Sum(Function(b) b.Items.Count)
            sb.AppendLine($"✅ Vách: {wlCount} × {buffer.Stories.Count} tầng")
        End If

        ' 9. NHẬP DẦM
        If buffer.BeamBatches.Count > 0 Then
            ' This must run before ExportWallLoadsOnBeams, which reads the frame names recorded
            ' here.
            ExportBeams(mySapModel, buffer.BeamBatches, buffer.Stories)
            Dim beamCount As Integer = buffer.BeamBatches.Sum(Function(b) b.Items.Count)
            sb.AppendLine($"✅ Dầm: {beamCount} × {buffer.Stories.Count} tầng")
        End If

        ' 10. NHẬP SÀN
        If buffer.Floors.Count > 0 Then
            Dim slabFail As Integer = 0
            Dim slabDebug As String = ""
            ExportFloors(mySapModel, buffer.Floors, buffer.Stories, buffer.Origin, slabFail, slabDebug)
            ' This counts the boundaries in the buffer; failed boundaries are reported separately.
            sb.AppendLine($"✅ Sàn: {buffer.Floors.Sum(Function(f) f.Boundaries.Count)} ô sàn")
            If slabFail > 0 Then
                sb.AppendLine($"   → ETABS báo lỗi: {slabFail} sàn. Chi tiết:")
                sb.AppendLine(slabDebug)
            End If
        End If

        ' 11. TỔ HỢP TẢI TRỌNG
        ExportLoadCombinations(buffer.LoadConfig)
        sb.AppendLine($"✅ Tổ hợp: Đã nạp danh sách Load Patterns (Dead, Live, DW...)")

        ' 12. TẢI TƯỜNG (Gán vào Dầm)
        If buffer.WallLoads.Count > 0 Then
            Dim wlSucc As Integer = 0
            Dim wlFail As Integer = 0
            Dim wlDebug As String = ""
            ' This runs after ExportLoadCombinations because the load is assigned to a pattern
            ' created there.
            ExportWallLoadsOnBeams(mySapModel, buffer.WallLoads, buffer.LoadConfig.DW, wlSucc, wlFail, wlDebug)
            sb.AppendLine($"✅ Tải tường: {buffer.WallLoads.Count} lược gán được tạo ra.")
            For Each w In buffer.WallLoads
                sb.AppendLine($"   + Tường [{w.WallName}]: Dày={w.Thickness}mm, Cao={w.HeightNet}mm, Cửa={w.DoorWindowRatio:P2} → Load={w.LoadPerMeter} kN/m")
                sb.AppendLine($"      → Rải lên CAD Dầm: [{w.BeamName}] (Từ đoạn {w.StartDist:F2} đến {w.EndDist:F2})")
            Next
            sb.AppendLine($"   → ETABS API đã nạp thành công: {wlSucc} đoạn")
            If wlFail > 0 Then
                sb.AppendLine($"   → ETABS báo lỗi: {wlFail} lượt từ chối gán (Check LoadPattern DW)")
                sb.AppendLine(wlDebug)
            End If
        End If

        sb.AppendLine("═══════════════════════════")
        Return sb.ToString()
    End Function

    ' ═══════════════════════════════════════════════════════════
    ' HELPER: Chuyển đổi tọa độ CAD → ETABS
    ' ═══════════════════════════════════════════════════════════
    Public Shared Function ConvertToEtabsPoint(cadPt As Point3d, origin As Point3d) As Point3d
        ' Trừ gốc tọa độ origin khỏi X, Y; giữ nguyên Z.
        Return New Point3d(cadPt.X - origin.X, cadPt.Y - origin.Y, cadPt.Z)
    End Function

    Private Shared Function SafeDouble(value As Object) As Double
        If value Is Nothing Then Return 0.0
        Dim result As Double
        ' Invariant culture is tried first so that "3.6" reads the same on every machine, then the
        ' current culture. Anything else, including Nothing, gives 0.
        If Double.TryParse(value.ToString(), NumberStyles.Float, CultureInfo.InvariantCulture, result) Then
            Return result
        End If
        If Double.TryParse(value.ToString(), result) Then
            Return result
        End If
        Return 0.0
    End Function

#End Region

End Class
End Namespace

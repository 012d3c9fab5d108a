' Translates structural-grid column members into the story, column, property and stirrup arrays
' held in Ve_Cot.molSYS_VAR, which the column drawing code then reads. The query functions select
' active column members by key and order them bottom to top by the Coordinate of their story's Z
' axis. The multi-column PopulateForDraw builds one shared story list from every selected key,
' allocates the 1-based global arrays, and calls PopulateOneColumn once per key. The single-column
' overload does the same for one key. Both overloads finish by resetting the current column to 1,
' loading page sizes if none are loaded, clearing TK_Numc and choosing the CombineBoth elevation
' mode.
Imports vallavan.Ve_Cot

Namespace KHUNG_BTCT_3D

    ''' <summary>
    ''' Cầu nối giữa Steel Grid (Member/GridSystem) và hệ thống vẽ bản vẽ kết cấu (Ve_Cot).
    ''' Pure function — không gọi AutoCAD API trực tiếp.
    ''' </summary>
    Module SteelColumnBridge

        ' =====================================================================
        ' 1. TRUY VẤN COT
        ' =====================================================================

        ''' <summary>
        ''' Truy vấn tất cả Column Members theo cặp trục (axIdX, axIdY),
        ''' sắp xếp theo Z-coordinate tăng dần (từ tầng dưới lên tầng trên).
        ''' </summary>
        ''' <param name="members">Collection chứa tất cả members của mô hình.</param>
        ''' <param name="grid">Hệ trục lưới (dùng để tra Z-coordinate).</param>
        ''' <param name="axIdX">ID trục X-axis của cột (P2-P1).</param>
        ''' <param name="axIdY">ID trục Y-axis của cột (P2-P1).</param>
        ''' <returns>Danh sách members Column, sắp xếp từ tầng dưới lên trên.</returns>
        Public Function GetStoryCols(members As MemberCollection, grid As GridSystem,
                                     axIdX As String, axIdY As String) As List(Of Member)
            ' A member matches only when both its start and end axis ids match, so the pair is
            ' ordered: axIdX is compared with AxisIdStart and axIdY with AxisIdEnd. A member whose
            ' story id has no Z axis sorts as coordinate 0, below any story at positive height.
            Return members.Members.
                Where(Function(m) m.Type = MemberType.Column AndAlso m.IsActive AndAlso
                                  m.AxisIdStart = axIdX AndAlso m.AxisIdEnd = axIdY).
                OrderBy(Function(m) As Double
                            ' This is a linear search of AxesZ for each member, so sorting costs
                            ' columns times axes lookups.
                            Dim ax = grid.AxesZ.FirstOrDefault(Function(a) a.Id = m.StoryId)
                            Return If(ax IsNot Nothing, ax.Coordinate, 0.0)
                        End Function).ToList()
        End Function

        ''' <summary>
        ''' Truy vấn cột theo key dạng Column Key (mặc định y-x hoặc "OBL:x_y").
        ''' Dành cho cột xiên (diagonal columns) không dùng cặp trục grid tiêu chuẩn.
        ''' </summary>
        Public Function GetStoryColsByKey(members As MemberCollection, grid As GridSystem,
                                          colKey As String) As List(Of Member)
            ' Oblique keys carry integer plan coordinates instead of axis ids; for example
            ' "OBL:2500_1200" selects absolute-position columns whose PosX1 and PosY1 round to
            ' 2500 and 1200.
            If colKey.StartsWith("OBL:") Then
                Dim xy = colKey.Substring(4).Split("_"c)
                Dim px As Integer, py As Integer
                ' A key without two integer parts, such as "OBL:abc", falls through to the empty
                ' list, not to the grid-pair branch.
                If xy.Length >= 2 AndAlso
                   Integer.TryParse(xy(0), px) AndAlso
                   Integer.TryParse(xy(1), py) Then
                    ' CInt rounds to the nearest integer, so a column at 2500.4 matches px = 2500.
                    ' This uses the same rounding GetAllColKeys applies when it builds the key.
                    Return members.Members.
                        Where(Function(m) m.Type = MemberType.Column AndAlso m.IsActive AndAlso
                                          m.UseAbsolutePos AndAlso
                                          CInt(m.PosX1) = px AndAlso
                                          CInt(m.PosY1) = py).
                        OrderBy(Function(m) As Double
                                    Dim ax = grid.AxesZ.FirstOrDefault(Function(a) a.Id = m.StoryId)
                                    Return If(ax IsNot Nothing, ax.Coordinate, 0.0)
                                End Function).ToList()
                End If
                Return New List(Of Member)()
            End If

            ' The grid key is written Y first: "B-3" gives axIdY "B" and axIdX "3", which are
            ' passed to GetStoryCols in X, Y order. Any key with fewer than two dash-separated
            ' parts yields an empty list.
            Dim parts = colKey.Split("-"c)
            If parts.Length < 2 Then Return New List(Of Member)()
            Dim axIdY = parts(0)
            Dim axIdX = parts(1)
            Return GetStoryCols(members, grid, axIdX, axIdY)
        End Function

        ''' <summary>
        ''' Lấy danh sách KeyValuePair(colKey, colLabel) cho UI.
        ''' colKey="AxisIdEnd-AxisIdStart", colLabel="TênAxisY-TênAxisX".
        ''' </summary>
        Public Function GetAllColKeys(members As MemberCollection,
                                      grid As GridSystem) As List(Of KeyValuePair(Of String, String))
            ' seen holds every key already emitted, so a column spanning several stories appears
            ' once, in the order its first member occurs in members.Members.
            Dim result As New List(Of KeyValuePair(Of String, String))
            Dim seen As New HashSet(Of String)
            Dim oblCount As Integer = 0
            For Each m In members.Members
                If m.Type <> MemberType.Column OrElse Not m.IsActive Then Continue For
                Dim ck As String
                If m.UseAbsolutePos Then
                    ck = "OBL:" & CInt(m.PosX1) & "_" & CInt(m.PosY1)
                    ' oblCount grows only on a key's first occurrence, so oblique columns are
                    ' labelled C-01, C-02 and so on in order of first appearance. A repeated
                    ' member reuses no number and is skipped two lines later.
                    If Not seen.Contains(ck) Then oblCount += 1
                    Dim label As String = "C-" & oblCount.ToString("00")
                    If seen.Contains(ck) Then Continue For
                    seen.Add(ck)
                    result.Add(New KeyValuePair(Of String, String)(ck, label))
                    Continue For
                End If
                ' The key is AxisIdEnd-AxisIdStart, the same Y-X order GetStoryColsByKey splits.
                ' The label uses axis names where they are found and falls back to the raw ids.
                ck = m.AxisIdEnd & "-" & m.AxisIdStart
                Dim axY = grid.AxesY.FirstOrDefault(Function(a) a.Id = m.AxisIdEnd)
                Dim axX = grid.AxesX.FirstOrDefault(Function(a) a.Id = m.AxisIdStart)
                Dim label2 As String = If(axY IsNot Nothing, axY.Name, m.AxisIdEnd) & "-" & If(axX IsNot Nothing, axX.Name, m.AxisIdStart)
                If seen.Contains(ck) Then Continue For
                seen.Add(ck)
                result.Add(New KeyValuePair(Of String, String)(ck, label2))
            Next
            Return result
        End Function

        ' =====================================================================
        ' 2. POPULATE
        ' =====================================================================

        ''' <summary>
        ''' Lấp đầy Ve_Cot SYS_VAR từ Steel Grid — phiên bản cho nhiều cột (multi-column).
        ''' </summary>
        ''' <param name="grid">Hệ trục lưới.</param>
        ''' <param name="members">Collection members.</param>
        ''' <param name="colKeys">Danh sách column key (format: "AxisIdEnd-AxisIdStart").</param>
        ''' <param name="steelAllCols">Dữ liệu thép: colKey → StoryId → SteelColumnStoryData.</param>
        ''' <param name="quantities">Số lượng cột theo key (nếu Nothing hoặc thiếu key → mặc định 1).</param>
        Public Sub PopulateForDraw(grid As GridSystem,
                                    members As MemberCollection,
                                    colKeys As List(Of String),
                                    steelAllCols As Dictionary(Of String, Dictionary(Of String, SteelColumnStoryData)),
                                    Optional quantities As Dictionary(Of String, Integer) = Nothing)

            ' Without keys there is nothing to allocate, and the global arrays keep whatever an
            ' earlier call left in them.
            If colKeys.Count = 0 Then Exit Sub

            ' --- 1. TRỤC TẦNG (Story Axes): lấy từ tất cả cột trong danh sách ---
            Dim sids = colKeys.SelectMany(Function(ck)
                                             ' Each column contributes its own stories. Distinct
                                             ' merges shared ones, so the drawing gets the union
                                             ' of stories, sorted by Z coordinate.
                                             Return GetStoryColsByKey(members, grid, ck).Select(Function(c) c.StoryId)
                                         End Function).
                Distinct().
                OrderBy(Function(sid) As Double
                            Dim ax = grid.AxesZ.FirstOrDefault(Function(a) a.Id = sid)
                            Return If(ax IsNot Nothing, ax.Coordinate, 0.0)
                        End Function).ToList()

            Dim storyCount As Integer = sids.Count
            ' If no key matches any member, the method leaves before any array is reallocated.
            If storyCount = 0 Then Exit Sub

            Ve_Cot.molSYS_VAR.Data_Story_Num = storyCount
            Ve_Cot.molSYS_VAR.Data_Story_Group_Num = storyCount
            ' ReDim without Preserve discards the previous contents. The upper bound equals the
            ' count and the loops start at 1, so index 0 is left unused throughout.
            ReDim Ve_Cot.molSYS_VAR.Data_Story_List(storyCount)
            ReDim Ve_Cot.molSYS_VAR.Data_Story_Group_List(storyCount)

            Dim elevation As Decimal = 0
            For i As Integer = 1 To storyCount
                Dim sid = sids(i - 1)
                Dim axZ = grid.AxesZ.FirstOrDefault(Function(a) a.Id = sid)
                ' Heights are in millimetres, with 3000 mm assumed when the story has no Z axis.
                Dim heightMm As Decimal = If(axZ IsNot Nothing, CDec(axZ.StoryHeight), 3000D)
                Dim axIdx As Integer = If(axZ IsNot Nothing, grid.AxesZ.IndexOf(axZ), -1)
                ' The beam depth recorded for a story comes from the next axis up in AxesZ, the
                ' floor the column supports. For the top axis, or for a story without an axis, a
                ' fixed fallback id is used instead, so the depth comes only from beams tagged
                ' with that id.
                Dim nextSid As String = If(axIdx < 0 OrElse axIdx + 1 >= grid.AxesZ.Count, "Mái", grid.AxesZ(axIdx + 1).Id)
                ' DefaultIfEmpty(0.0) makes Max return 0 instead of throwing when no active beam
                ' exists on that story.
                Dim beam As Decimal = CDec(members.Members.
                    Where(Function(m) m.StoryId = nextSid AndAlso m.Type = MemberType.Beam AndAlso m.IsActive).
                    Select(Function(m) m.H).DefaultIfEmpty(0.0).Max())

                Ve_Cot.molSYS_VAR.Data_Story_List(i).A_Label = If(axZ IsNot Nothing, axZ.Name, sid)
                Ve_Cot.molSYS_VAR.Data_Story_List(i).B_Height = heightMm
                ' C_Level is in metres and holds the cumulative height of the stories below. For
                ' example, heights 3600 and 3300 give levels 0, 3.6 and then 6.9 for a third
                ' story.
                Ve_Cot.molSYS_VAR.Data_Story_List(i).C_Level = elevation
                Ve_Cot.molSYS_VAR.Data_Story_List(i).D_Beam = beam

                elevation += heightMm / 1000D

                ' Every story forms its own group, so the group count always equals the story
                ' count.
                Ve_Cot.molSYS_VAR.Data_Story_Group_List(i).A_Story_Start = i
                Ve_Cot.molSYS_VAR.Data_Story_Group_List(i).B_Story_End = i
            Next

            ' --- 2. DANH MỤC COT (Column Catalog) ---
            Dim colCount As Integer = colKeys.Count
            Ve_Cot.molSYS_VAR.Data_Column_Num = colCount
            ' The properties and stirrup arrays are indexed by column and story position in sids.
            ' They must be sized here, before PopulateOneColumn writes into them by index.
            ReDim Ve_Cot.molSYS_VAR.Data_Column_List(colCount)
            ReDim Ve_Cot.molSYS_VAR.Data_Column_Properties_List(colCount, storyCount)
            ReDim Ve_Cot.molSYS_VAR.Data_Column_Stirrup_X_List(colCount, storyCount, Ve_Cot.molSYS_VAR.Stirrup_Max_Num)
            ReDim Ve_Cot.molSYS_VAR.Data_Column_Stirrup_Y_List(colCount, storyCount, Ve_Cot.molSYS_VAR.Stirrup_Max_Num)

            For colIdx As Integer = 1 To colCount
                Dim colKey = colKeys(colIdx - 1)
                Dim steelByStory As Dictionary(Of String, SteelColumnStoryData) = Nothing
                ' A key missing from steelAllCols leaves steelByStory as Nothing, and that column
                ' then gets the default reinforcement.
                steelAllCols.TryGetValue(colKey, steelByStory)
                Dim colQty As Integer = If(quantities IsNot Nothing AndAlso quantities.ContainsKey(colKey),
                                           quantities(colKey), 1)

                ' colIdx is 1-based and follows the order of colKeys. Oblique column labels are
                ' therefore numbered by this position, not by GetAllColKeys numbering.
                PopulateOneColumn(colIdx, colKey, grid, members, steelByStory, sids, colQty)
            Next

            ' --- 3. FINALIZE ---
            Ve_Cot.molSYS_VAR.SYS_Current_Column_ID = 1
            ' Page sizes are loaded only when the array is missing or empty, so a configuration
            ' already loaded is kept.
            If Ve_Cot.mdl6.SYS_Config_Page_Size Is Nothing OrElse Ve_Cot.mdl6.SYS_Config_Page_Size.Length = 0 Then
                mdlPaperSizes.Config_Load_Page_Size()
            End If
            Thong_ke_thep_cot.TK_Numc = 0
            Ve_Cot.mdl6.SYS_Kieu_The_Hien_Mat_Dung = TheHienMatDung.CombineBoth

        End Sub

        ''' <summary>
        ''' Phiên bản cho một cột (single column).
        ''' </summary>
        Public Sub PopulateForDraw(grid As GridSystem,
                                   members As MemberCollection,
                                   colKey As String,
                                   steelByStory As Dictionary(Of String, SteelColumnStoryData))

            ' The story list here is only this column's own members, in Z order. Heights, levels
            ' and beam depths are then derived exactly as in the multi-column overload.
            Dim storyCols = GetStoryColsByKey(members, grid, colKey)
            Dim storyCount As Integer = storyCols.Count
            If storyCount = 0 Then Exit Sub
            Dim sids = storyCols.Select(Function(m) m.StoryId).ToList()

            Ve_Cot.molSYS_VAR.Data_Story_Num = storyCount
            Ve_Cot.molSYS_VAR.Data_Story_Group_Num = storyCount
            ReDim Ve_Cot.molSYS_VAR.Data_Story_List(storyCount)
            ReDim Ve_Cot.molSYS_VAR.Data_Story_Group_List(storyCount)

            Dim elevation As Decimal = 0
            For i As Integer = 1 To storyCount
                Dim col = storyCols(i - 1)
                Dim axZ = grid.AxesZ.FirstOrDefault(Function(a) a.Id = col.StoryId)
                Dim heightMm As Decimal = If(axZ IsNot Nothing, CDec(axZ.StoryHeight), 3000D)
                Dim axIdx As Integer = If(axZ IsNot Nothing, grid.AxesZ.IndexOf(axZ), -1)
                ' Same rule as the multi-column overload: the beam depth comes from the axis
                ' above, with the fixed fallback id at the top.
                Dim nextSid As String = If(axIdx < 0 OrElse axIdx + 1 >= grid.AxesZ.Count, "Mái", grid.AxesZ(axIdx + 1).Id)
                Dim beam As Decimal = CDec(members.Members.
                    Where(Function(m) m.StoryId = nextSid AndAlso m.Type = MemberType.Beam AndAlso m.IsActive).
                    Select(Function(m) m.H).DefaultIfEmpty(0.0).Max())

                Ve_Cot.molSYS_VAR.Data_Story_List(i).A_Label = If(axZ IsNot Nothing, axZ.Name, col.StoryId)
                Ve_Cot.molSYS_VAR.Data_Story_List(i).B_Height = heightMm
                Ve_Cot.molSYS_VAR.Data_Story_List(i).C_Level = elevation
                Ve_Cot.molSYS_VAR.Data_Story_List(i).D_Beam = beam

                elevation += heightMm / 1000D

                Ve_Cot.molSYS_VAR.Data_Story_Group_List(i).A_Story_Start = i
                Ve_Cot.molSYS_VAR.Data_Story_Group_List(i).B_Story_End = i
            Next

            Ve_Cot.molSYS_VAR.Data_Column_Num = 1
            ReDim Ve_Cot.molSYS_VAR.Data_Column_List(1)
            ReDim Ve_Cot.molSYS_VAR.Data_Column_Properties_List(1, storyCount)
            ReDim Ve_Cot.molSYS_VAR.Data_Column_Stirrup_X_List(1, storyCount, Ve_Cot.molSYS_VAR.Stirrup_Max_Num)
            ReDim Ve_Cot.molSYS_VAR.Data_Column_Stirrup_Y_List(1, storyCount, Ve_Cot.molSYS_VAR.Stirrup_Max_Num)

            ' The story list is this column's own, so PopulateOneColumn finds each member at its
            ' loop position, and the quantity is fixed at 1.
            PopulateOneColumn(1, colKey, grid, members, steelByStory, sids, 1)

            Ve_Cot.molSYS_VAR.SYS_Current_Column_ID = 1
            If Ve_Cot.mdl6.SYS_Config_Page_Size Is Nothing OrElse Ve_Cot.mdl6.SYS_Config_Page_Size.Length = 0 Then
                mdlPaperSizes.Config_Load_Page_Size()
            End If
            Thong_ke_thep_cot.TK_Numc = 0
            Ve_Cot.mdl6.SYS_Kieu_The_Hien_Mat_Dung = TheHienMatDung.CombineBoth
        End Sub

        Public Sub PopulateOneColumn(colIdx As Integer, colKey As String,
                                     grid As GridSystem, members As MemberCollection,
                                     steelByStory As Dictionary(Of String, SteelColumnStoryData),
                                     allStoryIds As List(Of String),
                                     Optional quantity As Integer = 1)

            ' The column is queried again from its key. Its first and last members are its lowest
            ' and highest stories, because GetStoryColsByKey sorts by Z.
            Dim storyCols = GetStoryColsByKey(members, grid, colKey)
            If storyCols.Count = 0 Then Exit Sub

            ' IndexOf returns -1 for a story that is not in allStoryIds, which becomes 0 after the
            ' +1. The next two lines then fall back to the first story and to the column's own
            ' member count.
            Dim startIdx As Integer = allStoryIds.IndexOf(storyCols(0).StoryId) + 1
            Dim endIdx As Integer = allStoryIds.IndexOf(storyCols(storyCols.Count - 1).StoryId) + 1
            If startIdx <= 0 Then startIdx = 1
            If endIdx <= 0 Then endIdx = storyCols.Count

            ' Grid columns are labelled by their key without dashes ("B-3" becomes "B3"). Oblique
            ' columns are labelled C- plus the two-digit column index, for example C-02 for colIdx
            ' 2.
            Ve_Cot.molSYS_VAR.Data_Column_List(colIdx).A_Label = If(colKey.StartsWith("OBL:"), "C-" & colIdx.ToString("00"), colKey.Replace("-", ""))
            Ve_Cot.molSYS_VAR.Data_Column_List(colIdx).B_Story_Start = startIdx
            Ve_Cot.molSYS_VAR.Data_Column_List(colIdx).C_Story_End = endIdx
            ' Quantities below 1, including 0 and negatives, are stored as 1.
            Ve_Cot.molSYS_VAR.Data_Column_List(colIdx).D_Quantity = If(quantity < 1, 1, quantity)
            Ve_Cot.molSYS_VAR.Data_Column_List(colIdx).F_Rectangle = True

            For k As Integer = 0 To storyCols.Count - 1
                Dim m = storyCols(k)
                ' idx is the story's 1-based position in the shared list, which is also the second
                ' index of the properties and stirrup arrays. A story outside the list is skipped
                ' entirely.
                Dim idx = allStoryIds.IndexOf(m.StoryId) + 1
                If idx <= 0 Then Continue For

                Dim steelData As SteelColumnStoryData = Nothing
                If steelByStory IsNot Nothing Then steelByStory.TryGetValue(m.StoryId, steelData)

                Dim prop As New Ve_Cot.molSYS_TYPE.DATA_COLUMN_PROPERTIES_INFO()
                prop.A_Exist = True
                ' Member B maps to the X dimension and H to the Y dimension, and both cover values
                ' are fixed at 40.
                prop.B_Section.A_Cx = CDec(m.B)
                prop.B_Section.B_Cy = CDec(m.H)
                prop.B_Section.C_DCx = 40
                prop.B_Section.D_DCy = 40

                ' Design values are copied only when HasDesign is set. Otherwise the stored steel
                ' data is ignored, as if it were absent.
                If steelData IsNot Nothing AndAlso steelData.HasDesign Then
                    prop.C_Bar.A_Kieu_Bo_Tri = steelData.Bar.KieuBoTri
                    prop.C_Bar.B_Fi_Main = steelData.Bar.FiMain
                    prop.C_Bar.C_Fi_Sub = steelData.Bar.FiSub
                    prop.C_Bar.D_Fi_Use_Sub = steelData.Bar.UseSubFi
                    prop.C_Bar.E_nCx = steelData.Bar.NCx
                    prop.C_Bar.F_nCy = steelData.Bar.NCy
                    prop.D_Stirrup.A_Fi_Main = steelData.Stirrup.FiMain
                    prop.D_Stirrup.B_KIEU_PHANBO = steelData.Stirrup.KieuPhanBo
                    prop.D_Stirrup.C_A1 = steelData.Stirrup.A1
                    prop.D_Stirrup.D_A2 = steelData.Stirrup.A2
                    prop.D_Stirrup.E_Sub_Fi = steelData.Stirrup.SubFi
                    prop.D_Stirrup.F_Sub_A = steelData.Stirrup.SubA
                    prop.D_Stirrup.G_Sub_Nx = steelData.Stirrup.SubNx
                    prop.D_Stirrup.H_Sub_Ny = steelData.Stirrup.SubNy

                    If steelData.StirrupsX IsNot Nothing Then
                        ' Stirrup entries go to slots kk + 1 to keep the arrays 1-based. Each list
                        ' must fit within the Stirrup_Max_Num slots given as the third bound.
                        For kk As Integer = 0 To steelData.StirrupsX.Count - 1
                            Dim st = steelData.StirrupsX(kk)
                            Ve_Cot.molSYS_VAR.Data_Column_Stirrup_X_List(colIdx, idx, kk + 1).A_Label = st.Label
                            Ve_Cot.molSYS_VAR.Data_Column_Stirrup_X_List(colIdx, idx, kk + 1).B_Type = st.TypeId
                            Ve_Cot.molSYS_VAR.Data_Column_Stirrup_X_List(colIdx, idx, kk + 1).C_Bar_ID_1 = st.BarId1
                            Ve_Cot.molSYS_VAR.Data_Column_Stirrup_X_List(colIdx, idx, kk + 1).D_Bar_ID_2 = st.BarId2
                        Next
                    End If
                    If steelData.StirrupsY IsNot Nothing Then
                        For kk As Integer = 0 To steelData.StirrupsY.Count - 1
                            Dim st = steelData.StirrupsY(kk)
                            Ve_Cot.molSYS_VAR.Data_Column_Stirrup_Y_List(colIdx, idx, kk + 1).A_Label = st.Label
                            Ve_Cot.molSYS_VAR.Data_Column_Stirrup_Y_List(colIdx, idx, kk + 1).B_Type = st.TypeId
                            Ve_Cot.molSYS_VAR.Data_Column_Stirrup_Y_List(colIdx, idx, kk + 1).C_Bar_ID_1 = st.BarId1
                            Ve_Cot.molSYS_VAR.Data_Column_Stirrup_Y_List(colIdx, idx, kk + 1).D_Bar_ID_2 = st.BarId2
                        Next
                    End If
                Else
                    ' These default bar and stirrup values are written only when no design is
                    ' available, and the sub-bar fields stay at their initial values.
                    prop.C_Bar.A_Kieu_Bo_Tri = 1
                    prop.C_Bar.B_Fi_Main = 18
                    prop.C_Bar.E_nCx = 4
                    prop.C_Bar.F_nCy = 4
                    prop.D_Stirrup.A_Fi_Main = 8
                    prop.D_Stirrup.B_KIEU_PHANBO = 1
                    prop.D_Stirrup.C_A1 = 150
                    prop.D_Stirrup.D_A2 = 200
                End If

                ' prop is stored before any auto-design step, because Column_AutoDesign_Stirrup
                ' receives only indices and works on this array entry.
                Ve_Cot.molSYS_VAR.Data_Column_Properties_List(colIdx, idx) = prop

                ' Stirrups are auto-designed when there is no design at all, or when a design has
                ' no X and no Y stirrup entries (a list counts as empty if it is Nothing or has no
                ' items).
                If (steelData Is Nothing OrElse Not steelData.HasDesign OrElse
                    ((steelData.StirrupsX Is Nothing OrElse steelData.StirrupsX.Count = 0) AndAlso
                     (steelData.StirrupsY Is Nothing OrElse steelData.StirrupsY.Count = 0))) Then
                    molDesign.Column_AutoDesign_Stirrup(colIdx, idx)
                    ' When a design exists, its stirrup main diameter, sub diameter and sub
                    ' spacing replace the values auto-design wrote. Every other stirrup field
                    ' keeps its auto-designed value.
                    If steelData IsNot Nothing AndAlso steelData.HasDesign Then
                        Ve_Cot.molSYS_VAR.Data_Column_Properties_List(colIdx, idx).D_Stirrup.A_Fi_Main = steelData.Stirrup.FiMain
                        Ve_Cot.molSYS_VAR.Data_Column_Properties_List(colIdx, idx).D_Stirrup.E_Sub_Fi = steelData.Stirrup.SubFi
                        Ve_Cot.molSYS_VAR.Data_Column_Properties_List(colIdx, idx).D_Stirrup.F_Sub_A = steelData.Stirrup.SubA
                    End If
                End If
            Next
        End Sub

    End Module
End Namespace

' Runs a Windows Forms dialog inside AutoCAD that builds a rebar schedule: member controls
' (ucChiTietCaukien) stack in the Goals panel, and each member holds bar rows (ucChiTietThep) in
' its own table. The edit boxes are copied into a SteelInfor through WriteSteel and filled back
' from one through ReadSteel. Calculate recomputes DAI whenever a length box changes. Rows come
' from the buttons, from selected block references (bReadTable_Click) or from entities carrying
' extended data (Xuat_Thong_ke_thep_da_gan), and the last two both pass through InsertIntoForm,
' AddCK and AddThep. bDraw_Click places a header and one block per row into the current space with
' a jig, then closes the form. The methods share CauKiens, the active CauKien with its active row
' ChiTietThep, and CurrentSteel taken from the shared SteelInfos catalog.
Imports cad = Autodesk.AutoCAD.DatabaseServices
Imports ads = Autodesk.AutoCAD.DatabaseServices
Imports adg = Autodesk.AutoCAD.Geometry
Imports ade = Autodesk.AutoCAD.EditorInput
Imports vallavan.Tao_Thep

Public Class TaoThepFrm
    Inherits System.Windows.Forms.Form
    ''' <summary>
    ''' Shared catalog of bar shapes, first taken from MyPlugin.SteelInfos. Load replaces it with a
    ''' new sorted list built by ToList, so the two fields stop referring to the same list after
    ''' that.
    ''' </summary>
    Public Shared SteelInfos As List(Of SteelInfor) = Tao_Thep.MyPlugin.SteelInfos

    ''' <summary>
    ''' The catalog shape that is selected. Its Block decides which length boxes are shown and which
    ''' extra term Calculate adds; WriteSteel copies its Block, Key and Image into new bars.
    ''' </summary>
    Public Property CurrentSteel As Tao_Thep.SteelInfor
    ''' <summary>
    ''' Member controls in the order they were added. The delete handlers clear or shrink this list
    ''' together with Goals.Controls so that the two stay in step.
    ''' </summary>
    Dim CauKiens As List(Of ucChiTietCaukien)
    ''' <summary>
    ''' Active member: AddThep inserts new rows here, and WriteSteel takes its SoluongCK as the
    ''' multiplier for SLA.
    ''' </summary>
    Public Property CauKien As ucChiTietCaukien
    ''' <summary>
    ''' Length boxes whose visibility and sum depend on the block's field list. The lists in
    ''' Defs.BlockTH are matched against these boxes' Name values, so renaming a box breaks the
    ''' match.
    ''' </summary>
    Dim VisibleTextbox As New List(Of TextBox)

    Private Sub TaoThepFrm_Load(sender As Object, e As System.EventArgs) Handles MyBase.Load
        If CauKiens Is Nothing Then CauKiens = New List(Of ucChiTietCaukien)
        ' Rebuilt on each Load, so Calculate and SumVis always work on these ten boxes.
        VisibleTextbox = New List(Of TextBox) From {L1, L2, L3, L4, L5, L6, L7, D, R, M}

        ' Age of the running assembly file. For example, 1 day and 3 hours formats as "1d3hs ago
        ' (...)", and 0 hours, 5 minutes and 7 seconds formats as "5ms7s ago (...)"; a plural
        ' count adds an "s" after the unit letter.
        Dim nCreated As Date = System.IO.File.GetLastWriteTime(System.Reflection.Assembly.GetExecutingAssembly().Location)
        Dim nCompare As TimeSpan = DateTime.Now.Subtract(nCreated)
        DateBuild.Text = If(nCompare.Days > 0, nCompare.Days & If(nCompare.Days > 1, "ds", "d") & If(nCompare.Hours > 0, nCompare.Hours & If(nCompare.Hours > 1, "hs", "h"), ""),
                    If(nCompare.Hours > 0, nCompare.Hours & If(nCompare.Hours > 1, "hs", "h") & If(nCompare.Minutes > 0, nCompare.Minutes & If(nCompare.Minutes > 1, "ms", "m"), ""),
                    nCompare.Minutes & If(nCompare.Minutes > 1, "ms", "m") & nCompare.Seconds & "s")) & " ago (" & nCreated.ToString & ")"

        If SteelInfos.Any Then
            ' The catalog is ordered by the integer that ToInt makes of GetIncrement(Key), with 0
            ' when that fails, so the selector lists shapes in numeric order.
            SteelInfos = SteelInfos.OrderBy(Function(x) Tao_Thep.Maths.ToInt(Mat_Bang_Dam.StringExtensions.GetIncrement(x.Key), 0)).ToList()
            ' The previous selection is kept in the VB registry settings. When no catalog key
            ' equals the stored value, the first catalog entry is used instead.
            Dim cak As String = GetSetting("ByDemands\IXSATOR\TaoThep", "TTH", "Selected", "")

            CurrentSteel = If(SteelInfos.Any(Function(x) x.Key = cak), SteelInfos.FirstOrDefault(Function(x) x.Key = cak), SteelInfos.FirstOrDefault())
            bChonThep.BackgroundImage = CurrentSteel.Image
            ' Shows only the boxes named in BlockTH for this block. A block missing from BlockTH
            ' leaves every box's visibility as it was.
            If CurrentSteel IsNot Nothing AndAlso Tao_Thep.Defs.BlockTH.ContainsKey(CurrentSteel.Block) Then
                Dim fields As List(Of String) = Tao_Thep.Defs.BlockTH(CurrentSteel.Block)
                For Each tbox In VisibleTextbox
                    tbox.Visible = fields.Contains(tbox.Name)
                Next
            End If
        End If
        ' Every length box recalculates DAI on each edit. ReadSteel raises FreeCalculate while it
        ' fills boxes so that these handlers do not overwrite the loaded DAI.
        For Each obj In VisibleTextbox
            AddHandler obj.TextChanged, Function(s1 As Object, e1 As EventArgs) Calculate()
        Next
    End Sub

    ''' <summary>
    ''' After the chooser closes with OK, the stored key is read back and the same selection and
    ''' visibility steps as Load are repeated; on any other result nothing changes.
    ''' </summary>
    Private Sub bChonThep_Click(sender As System.Object, e As System.EventArgs) Handles bChonThep.Click
        Dim frm As New ChonLoaiThepFrm
        Dim res As DialogResult = frm.ShowDialog(Me)
        If res = Windows.Forms.DialogResult.OK Then
            If SteelInfos.Any Then
                CurrentSteel = If(SteelInfos.Any(Function(x) x.Key = GetSetting("ByDemands\IXSATOR\TaoThep", "TTH", "Selected", "")),
                                                  SteelInfos.FirstOrDefault(Function(x) x.Key = GetSetting("ByDemands\IXSATOR\TaoThep", "TTH", "Selected", "")),
                                                  SteelInfos.FirstOrDefault())
                bChonThep.BackgroundImage = CurrentSteel.Image
                If CurrentSteel IsNot Nothing AndAlso Tao_Thep.Defs.BlockTH.ContainsKey(CurrentSteel.Block) Then
                    Dim fields As List(Of String) = Tao_Thep.Defs.BlockTH(CurrentSteel.Block)
                    For Each tbox In VisibleTextbox
                        tbox.Visible = fields.Contains(tbox.Name)
                    Next
                End If
            End If
        End If
    End Sub
    ''' <summary>
    ''' Clears the highlight of the previous member and of its active row, and records that row as
    ''' its member's LastThep so DeleteCK can restore it later. It then highlights ucck and hands
    ''' thep, which may be Nothing, to ActiveThep.
    ''' </summary>
    Public Sub ActiveCK(ucck As ucChiTietCaukien, Optional thep As ucChiTietThep = Nothing)
        If CauKien IsNot Nothing Then
            CauKien.BackColor = SystemColors.Control
            If CauKien.ChiTietThep IsNot Nothing Then
                CauKien.ChiTietThep.BackColor = SystemColors.Control
                CauKien.ChiTietThep.CauKien.LastThep = CauKien.ChiTietThep
            End If
        End If
        CauKien = ucck
        CauKien.BackColor = System.Drawing.SystemColors.ActiveCaption
        CauKien.ActiveThep(thep)
    End Sub
    Private Sub bAddCK_Click(sender As System.Object, e As System.EventArgs) Handles bAddCK.Click
        ' Uses the name and count boxes. AddCK then advances the name box, so pressing the button
        ' repeatedly gives each new member a new name.
        AddCK(New CauKienInfor With {.TenCK = TenCK.Text, .SoluongCK = SoluongCK.Text}, True)
    End Sub
    ''' <summary>
    ''' Creates a member control docked at the top of Goals and copies the name and count into it.
    ''' It optionally makes the member active and appends it to CauKiens. Returns the control so
    ''' that callers can make it the active member.
    ''' </summary>
    Private Function AddCK(ck As CauKienInfor, Optional active As Boolean = False) As ucChiTietCaukien
        If CauKiens Is Nothing Then CauKiens = New List(Of ucChiTietCaukien)
        Dim UCChiTietCaukienAdd As New ucChiTietCaukien
        UCChiTietCaukienAdd.Dock = DockStyle.Top
        ' Width minus the right padding, the same rule _Goals_Resize applies when the panel is
        ' resized.
        UCChiTietCaukienAdd.Width = Goals.Width - Goals.Padding.Right
        Goals.Controls.Add(UCChiTietCaukienAdd)
        UCChiTietCaukienAdd.TenCK.Text = ck.TenCK
        ' Prepares the next default name with Maths.Increase, both for button adds and for members
        ' loaded from the drawing.
        TenCK.Text = Maths.Increase(ck.TenCK, 1)
        UCChiTietCaukienAdd.SoluongCK.Text = ck.SoluongCK
        UCChiTietCaukienAdd.Parent = Goals
        UCChiTietCaukienAdd.GrandParent = Me
        If active = True Then ActiveCK(UCChiTietCaukienAdd, Nothing)
        CauKiens.Add(UCChiTietCaukienAdd)

        Return UCChiTietCaukienAdd
    End Function

    Private Sub bDeleteCK_Click(sender As System.Object, e As System.EventArgs) Handles bDeleteCK.Click
        ' Only Yes clears; No and Cancel keep every member. With no members the question is not
        ' asked.
        If CauKiens.Count > 0 AndAlso MessageBox.Show("Bạn có muốn loại bỏ Toàn bộ cấu kiện hay không?", "sxCAD | Thống kê thép | www.cadtools.example", MessageBoxButtons.YesNoCancel) = Windows.Forms.DialogResult.Yes Then
            CauKiens = New List(Of ucChiTietCaukien)
            CauKien = Nothing
            Goals.Controls.Clear()
        End If
    End Sub
    ''' <summary>
    ''' Removes one member after confirmation. If it was the active member, or the list became
    ''' empty, the last remaining member (or Nothing) becomes active. Any surviving active member is
    ''' re-activated with its LastThep, so its last highlighted row comes back.
    ''' </summary>
    Public Sub DeleteCK(ck As ucChiTietCaukien)
        If ck Is Nothing Then Return
        If MessageBox.Show("Bạn có muốn loại bỏ cấu kiện: " & ck.TenCK.Text & " Số lượng: " & ck.SoluongCK.Text & " hay không?", "sxCAD | Thống kê thép | www.cadtools.example", MessageBoxButtons.YesNoCancel) = Windows.Forms.DialogResult.Yes Then
            Dim index As Integer = CauKiens.IndexOf(ck)
            CauKiens.Remove(ck)
            If ck Is CauKien OrElse CauKiens.Count = 0 Then
                CauKien = If(CauKiens.Count > 0, CauKiens.LastOrDefault(), Nothing)
            End If
            If CauKien IsNot Nothing Then
                ActiveCK(CauKien, CauKien.LastThep)
            End If
            Goals.Controls.Remove(ck)
        End If
    End Sub
    Public Property CurrentSteelInfor As SteelInfor
    ''' <summary>
    ''' Set while ReadSteel fills boxes. Without it, each TextChanged would run Calculate and
    ''' replace the DAI just loaded with a recomputed value.
    ''' </summary>
    Dim FreeCalculate As Boolean = False
    ''' <summary>
    ''' Fills the edit boxes from a stored bar and selects the catalog shape with the same Key.
    ''' CurrentSteelInfor is assigned before the button image changes so that the
    ''' BackgroundImageChanged handler sees the new block when it sets box visibility.
    ''' </summary>
    Public Sub ReadSteel(steel As SteelInfor)
        FreeCalculate = True
        SH.Text = steel.SH
        DK.Text = steel.DK
        DAI.Text = steel.DAI
        SL1.Text = steel.SL1
        L1.Text = steel.L1
        L2.Text = steel.L2
        L3.Text = steel.L3
        L4.Text = steel.L4
        L5.Text = steel.L5
        L6.Text = steel.L6
        L7.Text = steel.L7
        D.Text = steel.D
        R.Text = steel.R
        M.Text = steel.M
        CurrentSteelInfor = steel
        If SteelInfos.Any(Function(x) x.Key = steel.Key) Then
            CurrentSteel = SteelInfos.FirstOrDefault(Function(x) x.Key = steel.Key)
            bChonThep.BackgroundImage = CurrentSteel.Image
        End If
        FreeCalculate = False
    End Sub

    ''' <summary>
    ''' Copies the edit boxes into steel. When steel is CurrentSteel itself, only the member name is
    ''' added; otherwise the shape identity (Block, Key, Image, and Name set to Key) comes from
    ''' CurrentSteel. Buoc, H and SV are always cleared.
    ''' </summary>
    Public Sub WriteSteel(steel As SteelInfor)
        If steel Is CurrentSteel Then
            steel.CauKien = TenCK.Text
        ElseIf CurrentSteel IsNot Nothing Then
            steel.Block = CurrentSteel.Block
            steel.Key = CurrentSteel.Key
            steel.Image = CurrentSteel.Image
            steel.Name = CurrentSteel.Key
        End If

        steel.SH = SH.Text
        steel.DK = DK.Text
        steel.SL1 = SL1.Text
        ' Total count is bars per member times the active member's count, e.g. SL1 "4" and
        ' SoluongCK "3" give "12". A non-numeric box is passed to ToInt with a fallback of 0.
        steel.SLA = (Tao_Thep.Maths.ToInt(SL1.Text, 0) * Tao_Thep.Maths.ToInt(If(CauKien IsNot Nothing, CauKien.SoluongCK.Text, SoluongCK.Text), 0)).ToString()
        steel.DAI = DAI.Text

        steel.L1 = L1.Text
        steel.L2 = L2.Text
        steel.L3 = L3.Text
        steel.L4 = L4.Text
        steel.L5 = L5.Text
        steel.L6 = L6.Text
        steel.L7 = L7.Text
        steel.Buoc = ""
        steel.D = D.Text
        steel.H = ""
        steel.R = R.Text
        steel.M = M.Text
        steel.SV = ""
    End Sub
    ''' <summary>
    ''' Adds one bar row to the active member and does nothing when no member is active. The new row
    ''' goes directly after the member's active row, or at the end when none is active. rename
    ''' renumbers every row, and active makes the new row current.
    ''' </summary>
    Private Sub AddThep(steel As SteelInfor, rename As Boolean, Optional active As Boolean = False)
        If CauKien Is Nothing Then Exit Sub
        Dim UCChiTietThep As New ucChiTietThep
        UCChiTietThep.Dock = DockStyle.Top

        UCChiTietThep.SH.Text = steel.SH
        UCChiTietThep.CauKien = CauKien
        UCChiTietThep.GrandParent = Me
        UCChiTietThep.Dai.Text = steel.DAI
        UCChiTietThep.SL1.Text = steel.SL1
        UCChiTietThep.SLA.Text = steel.SLA

        ' Any exception while assigning the steel or its image is ignored, so the row is still
        ' added, possibly without a picture. A non-empty Key found in the catalog refreshes the
        ' image from the catalog entry.
        Try
            UCChiTietThep.Steel = steel
            If steel.Key <> "" Then
                If SteelInfos.Any(Function(x) x.Key = steel.Key) Then
                    Dim stf As SteelInfor = SteelInfos.FirstOrDefault(Function(x) x.Key = steel.Key)
                    steel.Image = stf.Image
                End If
            End If
            UCChiTietThep.Steel.Image = steel.Image
            UCChiTietThep.PT.Image = steel.Image
        Catch
        End Try
        Dim rowIndex As Integer = CauKien.Theps.Count

        ' Insertion into the member's table: a row style is added and RowCount grows, then every
        ' control at rowIndex or below moves down one row. For example, with 3 rows and the active
        ' row at index 1, rowIndex is 2, the old third row moves to row 3, and the new row takes
        ' row 2.
        If CauKien.ChiTietThep IsNot Nothing Then
            rowIndex = CauKien.Theps.IndexOf(CauKien.ChiTietThep) + 1
            CauKien.Theps.Insert(rowIndex, UCChiTietThep)
            CauKien.Goals.RowStyles.Insert(rowIndex, New RowStyle(SizeType.AutoSize))
            CauKien.Goals.RowCount += 1
            For Each obj As Control In CauKien.Goals.Controls
                If CauKien.Goals.GetRow(obj) >= rowIndex Then CauKien.Goals.SetRow(obj, CauKien.Goals.GetRow(obj) + 1)
            Next
        Else
            CauKien.Theps.Add(UCChiTietThep)
        End If
        CauKien.Goals.Controls.Add(UCChiTietThep, 0, rowIndex)

        ' Sets each row's SH box to its position plus one ("1", "2", "3" for three rows). Only the
        ' box changes; bDraw_Click later copies the box back into Steel.SH.
        If rename Then
            For Each th As ucChiTietThep In CauKien.Theps
                th.SH.Text = (CauKien.Theps.IndexOf(th) + 1).ToString()
            Next
        End If
        If active Then
            CauKien.ActiveThep(UCChiTietThep)
            CurrentSteelInfor = UCChiTietThep.Steel
        End If
    End Sub
    ''' <summary>
    ''' Adds a bar from the edit boxes, creating a member first if none is active. The bar gets a
    ''' row label that no row of the member already uses.
    ''' </summary>
    Private Sub bAddThep_Click(sender As System.Object, e As System.EventArgs) Handles bAddThep.Click
        If CauKien Is Nothing OrElse CauKiens.Count = 0 Then
            CauKien = AddCK(New CauKienInfor With {.TenCK = TenCK.Text, .SoluongCK = SoluongCK.Text}, True)
            EDs.Princ("bAddThep_Click: Add new Caukien: " & CauKien.ToString, "")
        End If
        If CauKien Is Nothing Then Exit Sub

        Dim UCThep As SteelInfor
        ' WriteSteel below sets SLA again to SL1 times the member's count, the same product.
        Dim UCthep1 As New SteelInfor With {.DAI = DAI.Text, .SL1 = SL1.Text, .SLA = (Tao_Thep.Maths.[CInt](CauKien.SoluongCK.Text, 0) * Tao_Thep.Maths.[CInt](SL1.Text, 0)).ToString()}
        UCThep = UCthep1
        If CurrentSteel IsNot Nothing Then UCThep.Image = CurrentSteel.Image
        WriteSteel(UCThep)

        ' A taken label ending in a digit, "0" included, goes through Maths.Increase; one ending
        ' in any other character goes through NextKeyCode.
        Dim th As String = SH.Text
        If CauKien.Theps.Any(Function(x) x.SH.Text = th) Then
            th = If(Not (Mat_Bang_Dam.StringExtensions.Right(th, 1) <> "0" AndAlso Tao_Thep.Maths.ToInt(Mat_Bang_Dam.StringExtensions.Right(th, 1), 0) <= 0), Maths.Increase(th, 1), Tao_Thep.Maths.NextKeyCode(th))
        End If
        ' If the label that came from a digit ending is still taken, the original label with "A"
        ' appended is tried instead, for example "3A". The loop below then applies NextKeyCode
        ' until the label is free.
        If CauKien.Theps.Any(Function(x) x.SH.Text = th) AndAlso (Mat_Bang_Dam.StringExtensions.Right(th, 1) = "0" OrElse Tao_Thep.Maths.ToInt(Mat_Bang_Dam.StringExtensions.Right(th, 1), 0) > 0) Then th = SH.Text & "A"

        Do While CauKien.Theps.Any(Function(x) x.SH.Text = th)
            th = Tao_Thep.Maths.NextKeyCode(th)
        Loop
        UCThep.SH = th
        AddThep(UCThep, True, True)
    End Sub

    ''' <summary>
    ''' Overwrites the active row's display boxes and its Steel with the current edit boxes; it does
    ''' nothing without an active row.
    ''' </summary>
    Private Sub bUpdateThep_Click(sender As System.Object, e As System.EventArgs) Handles bUpdateThep.Click
        If CauKien Is Nothing OrElse CauKien.ChiTietThep Is Nothing Then Exit Sub

        If CurrentSteel IsNot Nothing Then CauKien.ChiTietThep.PT.Image = CurrentSteel.Image
        CauKien.ChiTietThep.SH.Text = SH.Text
        CauKien.ChiTietThep.Dai.Text = DAI.Text
        CauKien.ChiTietThep.SL1.Text = SL1.Text
        ' The row shows SL1 times this member's own count, as WriteSteel stores in Steel.SLA.
        CauKien.ChiTietThep.SLA.Text = (Tao_Thep.Maths.[CInt](CauKien.SoluongCK.Text, 0) * Tao_Thep.Maths.[CInt](SL1.Text, 0)).ToString

        WriteSteel(CauKien.ChiTietThep.Steel)
    End Sub

    Private Sub _Goals_Resize(sender As Object, e As System.EventArgs) Handles Goals.Resize
        For Each ck As ucChiTietCaukien In Goals.Controls
            ck.Width = Goals.Width - Goals.Padding.Right
        Next
    End Sub
    ''' <summary>
    ''' Rebuilds the form from block references the user selects, after optionally clearing the
    ''' existing members. Header blocks become members and bar blocks are assigned to the member
    ''' whose header bounds contain their Y position.
    ''' </summary>
    Private Sub bReadTable_Click(sender As System.Object, e As System.EventArgs) Handles bReadTable.Click
        If CauKiens.Count > 0 Then
            If MessageBox.Show("Bạn có muốn xóa toàn bộ thông tin trong bảng thống kê hay không?", "sxCAD | Thống kê thép | www.cadtools.example", MessageBoxButtons.YesNoCancel) = Windows.Forms.DialogResult.Yes Then
                CauKiens = New List(Of ucChiTietCaukien)
                CauKien = Nothing
                Goals.Controls.Clear()
            End If
        End If

        Dim doc As Autodesk.AutoCAD.ApplicationServices.Document = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
        Dim ed As ade.Editor = doc.Editor
        ' DXF group code 0 with "*INSERT" limits the selection to block references.
        Dim asm As ade.PromptSelectionResult =
            ed.GetSelection(New ade.SelectionFilter({New ads.TypedValue(0, "*INSERT")}))

        If asm.Status = ade.PromptStatus.OK Then
            Dim ckList As New List(Of CauKienInfor)
            Dim allsteels As New List(Of SteelInfor)
            Dim db As ads.Database = doc.Database
            Using tr As ads.Transaction = db.TransactionManager.StartTransaction
                Dim steels1 As New List(Of ads.BlockReference)
                For Each id As ade.SelectedObject In asm.Value
                    Dim br As ads.BlockReference = TryCast(tr.GetObject(id.ObjectId, ads.OpenMode.ForWrite), ads.BlockReference)
                    If br Is Nothing Then Continue For

                    Dim rName As String = br.RealName()
                    ' RealName is tested with the Any extension: "b.bangdauck" marks a member
                    ' header, and "th." marks a bar block.
                    If rName.Any("b.bangdauck") Then
                        ckList.Add(New CauKienInfor With {.TenCK = br.Attribute("TenCK", Nothing), .SoluongCK = Mat_Bang_Dam.StringExtensions.GetIncrement(br.Attribute("SoluongCK", Nothing)), .BlockReference = br, .Steels = New List(Of SteelInfor)})
                    ElseIf rName.Any("th.") Then
                        steels1.Add(br)
                    End If
                Next
                ' Both lists are ordered top to bottom by descending Y, so members and bars keep
                ' their drawing order.
                steels1 = steels1.OrderBy(Function(x) -x.Position.Y).ToList
                ckList = ckList.OrderBy(Function(x) -x.BlockReference.Position.Y).ToList()

                Dim ThepInCk As New List(Of ads.BlockReference)
                For Each ckInfo In ckList
                    Dim cauk As CauKienInfor = ckInfo
                    ' A bar joins a member when Maths.Inside places its insertion Y between the
                    ' header's MinPoint.Y - 1 and MaxPoint.Y - 1. A bar that falls inside several
                    ' members' bounds is added to each of them.
                    For Each steel_br In steels1.Where(Function(x) Tao_Thep.Maths.Inside(x.Position.Y, cauk.BlockReference.Bounds.Value.MinPoint.Y - 1, cauk.BlockReference.Bounds.Value.MaxPoint.Y - 1))
                        Dim sb As New SteelInfor(steel_br, cauk.TenCK)
                        ckInfo.Steels.Add(sb)
                        ThepInCk.Add(steel_br)
                    Next
                Next
                ' Bars matched to no member are grouped under a name and count asked for on the
                ' command line; the defaults are used when an answer is empty. An empty name also
                ' skips the count prompt.
                If steels1.Count > ThepInCk.Count Then
                    Dim ckName As String = "Khong biet ten"
                    Dim sl As String = "01"
                    Dim input As String = ed.GetText(vbLf & "Chọn tên Cấu kiện: ", True)
                    If input <> "" Then
                        ckName = input
                        input = ed.GetText(vbLf & "Chọn số lượng Cấu kiện: ", True)
                        If input <> "" Then
                            sl = Mat_Bang_Dam.StringExtensions.GetIncrement(input)
                        End If
                    End If

                    Dim bt As New CauKienInfor With {.TenCK = ckName, .SoluongCK = sl, .Steels = New List(Of SteelInfor)}

                    For Each steel_br In steels1.Except(ThepInCk)
                        Dim sb As New SteelInfor(steel_br, bt.TenCK)
                        bt.Steels.Add(sb)
                    Next
                    If bt.Steels.Count > 0 Then ckList.Add(bt)
                End If

                EDs.Princ(vbLf & "-------------------" & vbLf & "Danh sach cau kien: ", "")
                For Each ck In ckList
                    For Each ths In ck.Steels
                        EDs.Princ("CK: " & ck.TenCK & " " & ths.SH, "")
                    Next
                Next
                EDs.Princ("Danh sach cau kien: " & vbLf & "-------------------" & vbLf, "")
                tr.Commit()
            End Using

            ' Runs after the transaction has ended, so the form only receives SteelInfor data
            ' built from the blocks.
            InsertIntoForm(ckList)
        End If
    End Sub
    ''' <summary>
    ''' Adds each member and activates it, then appends its bars with rename False so the labels
    ''' read from the data are kept. Each bar is activated in turn, so the last bar of the last
    ''' member ends up active.
    ''' </summary>
    Private Sub InsertIntoForm(ckInfos As List(Of CauKienInfor))
        ' Natural order, so "2" comes before "10".
        ckInfos = ckInfos.OrderBy(Function(x) x.TenCK, New NaturalStringComparer).ToList()
        For Each ck As CauKienInfor In ckInfos
            AddCK(ck, True)
            For Each steel As SteelInfor In ck.Steels
                AddThep(steel, False, True)
            Next
        Next
    End Sub

    ''' <summary>
    ''' Draws the schedule into the current space. If Kiem_Tra_Ban_Quyen99 on a new Active_main
    ''' returns False, that form is shown modally and nothing is drawn.
    ''' </summary>
    Sub bDraw_Click(sender As System.Object, e As System.EventArgs) Handles bDraw.Click
        Dim fform As New Active_main
        If Not fform.Kiem_Tra_Ban_Quyen99() Then
            Autodesk.AutoCAD.ApplicationServices.Application.ShowModalDialog(fform)
            Exit Sub
        End If
        If CauKiens Is Nothing Then Exit Sub

        Dim doc As Autodesk.AutoCAD.ApplicationServices.Document = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
        Dim ed As ade.Editor = doc.Editor
        Dim db As ads.Database = doc.Database

        Debug.Print(vbCrLf & "CauKiens=" & CauKiens.Count)
        mdl_setup_sxcad.Khoi_Tao_sxcad()

        Dim objsj As New ads.DBObjectCollection
        ' The "B.BangDau" block serves as header when it is defined; otherwise a 1890 by 230
        ' outline stands in for it. Either one is built at the origin to act as the jig preview.
        Dim st As ads.ObjectId = Tbls.Search(db, "B.BangDau", Tbls.TBType.Block)
        If st <> ads.ObjectId.Null Then
            Dim brT As New adg.Point3d(0, 0, 0)
            Dim br As New ads.BlockReference(brT, st)
            objsj.Add(br)
        Else
            Dim pline As ads.Curve = Tao_Thep.Curves.FromExtents(New adg.Point3d(0, 0, 0), New adg.Point3d(1890, -230, 0))

            objsj.Add(pline)
        End If

        Dim ptF As New adg.Point3d(0, 0, 0)
        Dim input As String = ""
        ' The jig drags the preview and returns the picked point in ptF. On cancel the preview
        ' objects were never added to the database, so they are disposed here.
        Dim kq As ade.PromptStatus = Jigs.JigTranslationWithoutBasePoint(objsj, ptF, "", input, vbLf & "Xác định điểm đặt: ")
        If kq <> ade.PromptStatus.OK Then
            For Each obj As ads.DBObject In objsj
                obj.Dispose()
            Next
            Exit Sub
        End If

        Dim mat4d As adg.Matrix3d
        Using tr As cad.Transaction = Curs.Start(Nothing)
            Dim tbRec As ads.BlockTableRecord = TryCast(tr.GetObject(db.CurrentSpaceId, ads.OpenMode.ForWrite), ads.BlockTableRecord)

            ' The preview was built at the origin, so moving it by ptF's vector places it at the
            ' picked point.
            mat4d = adg.Matrix3d.Displacement(ptF.GetAsVector)
            For Each obj As ads.Entity In objsj
                obj.TransformBy(mat4d)
                obj.ToDatabase(tr, tbRec)
                Tbls.SetLayer(obj, mdl_setup_sxcad.LA_DUT())
            Next

            ' Members start 230 units below the header point, the height of the fallback outline.
            ptF = New adg.Point3d(ptF.X, ptF.Y - 230, 0)

            ' Running drop for each member. For example, if the first member's rows are 100 and
            ' 150 high, ckDai is 250 and the second member starts 250 below the first.
            Dim ckPos As Double = 0
            For Each ck In CauKiens
                Dim cki As New adg.Point3d(ptF.X, ptF.Y - ckPos, 0)
                Dim stCK As ads.ObjectId = Tbls.Search(db, "B.BangDauCK", Tbls.TBType.Block)
                Dim brCK As ads.BlockReference = If(stCK <> ads.ObjectId.Null, New ads.BlockReference(cki, stCK), Nothing)

                Dim ckDai As Double = 0

                Debug.Print("ck.Theps=" & ck.Theps.Count.ToString())
                For Each ctk In ck.Theps
                    Debug.Print("ck.ctk=" & ctk.Steel.Block)
                    ' Bar blocks sit 150 right of the member origin and stack downward by the
                    ' heights already used.
                    Dim ctki As New adg.Point3d(cki.X + 150, cki.Y - ckDai, 0)
                    ' The row boxes are copied back into Steel before Convert and the attribute
                    ' fill, so renumbered labels and edited counts are what gets drawn.
                    ctk.Steel.SH = ctk.SH.Text
                    ctk.Steel.SL1 = ctk.SL1.Text
                    ctk.Steel.SLA = ctk.SLA.Text
                    ctk.Steel.DAI = ctk.Dai.Text
                    ctk.Steel.Convert()

                    ' A bar whose block is not defined is reported and skipped, and it adds no
                    ' height to the member.
                    Dim stctk As ads.ObjectId = Tbls.Search(db, ctk.Steel.Block, Tbls.TBType.Block)
                    If stctk <> ads.ObjectId.Null Then
                        Dim brCTK = New ads.BlockReference(ctki, stctk)
                        brCTK.ToDatabase(tr, tbRec)
                        Tbls.SetLayer(brCTK, mdl_setup_sxcad.LA_DUT())

                        ctk.Steel.SaveTo(brCTK)
                        Dim ats As List(Of ads.AttributeReference) = brCTK.Initial(tr, Nothing)

                        ' The block is inserted at ctki and then moved down by the value GetHeight
                        ' returns, so its top edge lands on ctki.
                        Dim ctkHeight As Double = Tao_Thep.Defs.GetHeight(brCTK, ctk.Steel.Block)

                        brCTK.TransformBy(adg.Matrix3d.Displacement(New adg.Vector3d(0, -ctkHeight, 0)))

                        ' Each attribute gets Steel.GetProperty of its tag, or an empty string
                        ' when that returns Nothing.
                        For Each att As ads.AttributeReference In ats
                            Dim pro As Object = ctk.Steel.GetProperty(att.Tag)
                            att.TextString = If(pro IsNot Nothing, pro.ToString, "")
                        Next

                        ' A 1740-long separator starts at the block's position after the move, and
                        ' it carries the same extended data as the member header.
                        Dim ln As New ads.Line(brCTK.Position, New adg.Point3d(brCTK.Position.X + 1740, brCTK.Position.Y, 0))
                        Tbls.SetLayer(ln, mdl_setup_sxcad.LA_BT())
                        ln.ToDatabase(tr, tbRec)
                        Xdatas.AddXdata(ln, "MIVELIA.VHH.TTH.BDCK", "B.BangDauCK")

                        ckDai += ctkHeight
                    Else
                        EDs.WriteLine(vbLf & "Không tìm thấy block: " & ctk.Steel.Block, "")
                    End If
                Next
                ' The member header is inserted after its rows so that its Height property can be
                ' set to the total ckDai just measured.
                If brCK IsNot Nothing Then
                    brCK.ToDatabase(tr, tbRec)
                    Tbls.SetLayer(brCK, mdl_setup_sxcad.LA_DUT())
                    Dim ats As List(Of ads.AttributeReference) = brCK.Initial(tr, Nothing)
                    For Each att As ads.AttributeReference In ats
                        If att.Tag.Any("TenCK") Then att.TextString = ck.TenCK.Text
                        If att.Tag.Any("SoluongCK") Then att.TextString = "SL: " & ck.SoluongCK.Text
                    Next
                    brCK.SetPros("Height", ckDai)
                    Xdatas.AddXdata(brCK, "MIVELIA.VHH.TTH.BDCK", "B.BangDauCK")
                End If

                ckPos += ckDai
            Next
            tr.Commit()
        End Using
        ' The form closes only after a successful commit; a cancelled jig returns earlier and
        ' leaves it open.
        Close()
    End Sub


    ''' <summary>
    ''' Uses CurrentSteelInfor, which only ReadSteel and AddThep set. That is why Load and
    ''' bChonThep_Click also set box visibility themselves from CurrentSteel.
    ''' </summary>
    Private Sub bChonThep_BackgroundImageChanged(sender As System.Object, e As System.EventArgs) Handles bChonThep.BackgroundImageChanged
        If CurrentSteelInfor IsNot Nothing AndAlso Tao_Thep.Defs.BlockTH.ContainsKey(CurrentSteelInfor.Block) Then
            Dim fields As List(Of String) = Tao_Thep.Defs.BlockTH(CurrentSteelInfor.Block)
            For Each tbox In VisibleTextbox
                tbox.Visible = fields.Contains(tbox.Name)
            Next
        End If
    End Sub
    ''' <summary>
    ''' Returns 0 while ReadSteel is filling boxes or when no shape is known. Otherwise it sums the
    ''' boxes listed for the block, applies the block's extra term and writes the corrected length
    ''' into DAI. The shape is taken from CurrentSteel first and from CurrentSteelInfor otherwise.
    ''' </summary>
    Function Calculate() As Double
        If FreeCalculate = True Then Return 0
        Dim src = If(CurrentSteel, CurrentSteelInfor)
        If src Is Nothing Then Return 0
        Dim CurrentBlock As String = src.Block
        Dim dLL As Double = SumVis(CurrentBlock)

        If CurrentBlock.ToUpper = "TH.3" OrElse CurrentBlock.ToUpper = "TH.8" OrElse CurrentBlock.ToUpper = "TH.20" OrElse
            CurrentBlock.ToUpper = "TH.23" OrElse CurrentBlock.ToUpper = "TH.26" OrElse CurrentBlock.ToUpper = "TH.27" OrElse CurrentBlock.ToUpper = "TH.31" OrElse CurrentBlock.ToUpper = "TH.32" OrElse CurrentBlock.ToUpper = "TH.52" OrElse CurrentBlock.ToUpper = "TH.58" OrElse CurrentBlock.ToUpper = "TH.32" Then
            dLL += M.Text.ToDouble(0)

        ElseIf CurrentBlock.ToUpper = "TH.11" Then
            dLL += L1.Text.ToDouble(0)
        ElseIf CurrentBlock.ToUpper = "TH.12" Then
            dLL += M.Text.ToDouble(0)
        ElseIf CurrentBlock.ToUpper = "TH.13" Then
            dLL += L2.Text.ToDouble(0) + M.Text.ToDouble(0)
        ElseIf CurrentBlock.ToUpper = "TH.14" Then
            ' Doubles the sum: visible boxes totalling 500 give 1000.
            dLL *= 2
        ElseIf CurrentBlock.ToUpper = "TH.15" Then
            dLL += L1.Text.ToDouble(0) + L2.Text.ToDouble(0)
        ElseIf CurrentBlock.ToUpper = "TH.16" Then
            ' Replaces the sum entirely: D = 100 and M = 50 give 100 * 3.14 + 100 = 414.
            dLL = D.Text.ToDouble(0) * 3.14 + 2 * M.Text.ToDouble(0)
        ElseIf CurrentBlock.ToUpper = "TH.22" Then
            dLL += L3.Text.ToDouble(0)
        ElseIf CurrentBlock.ToUpper = "TH.24" Then
            dLL += L1.Text.ToDouble(0)
        ElseIf CurrentBlock.ToUpper = "TH.28" Then
            dLL += L1.Text.ToDouble(0) + L2.Text.ToDouble(0)
        ElseIf CurrentBlock.ToUpper = "TH.29" Then
            dLL *= 2
        ElseIf CurrentBlock.ToUpper = "TH.30" Then
            ' Visible boxes totalling 600 with L1 = 100 and M = 50 give 600 + 300 + 50 = 950.
            dLL += 3 * L1.Text.ToDouble(0) + M.Text.ToDouble(0)
        ElseIf CurrentBlock.ToUpper = "TH.33" Then
            ' Adds the sum to itself plus 1.14 * R: a sum of 200 with R = 50 gives 200 + 200 + 57
            ' = 457.
            dLL += dLL + 1.14 * R.Text.ToDouble(0)
        ElseIf CurrentBlock.ToUpper = "TH.34" Then
            dLL += L1.Text.ToDouble(0) + L2.Text.ToDouble(0)
        ElseIf CurrentBlock.ToUpper = "TH.35" Then
            dLL += L1.Text.ToDouble(0) + M.Text.ToDouble(0)
        ElseIf CurrentBlock.ToUpper = "TH.36" Then
            dLL += L2.Text.ToDouble(0) + M.Text.ToDouble(0)
        ElseIf CurrentBlock.ToUpper = "TH.38" Then
            dLL += L1.Text.ToDouble(0) + L2.Text.ToDouble(0)
        ElseIf CurrentBlock.ToUpper = "TH.41" Then
            dLL += dLL + 1.14 * R.Text.ToDouble(0)
        ElseIf CurrentBlock.ToUpper = "TH.42" Then
            dLL += L1.Text.ToDouble(0)
        ElseIf CurrentBlock.ToUpper = "TH.43" Then
            dLL += L1.Text.ToDouble(0) + L2.Text.ToDouble(0)
        ElseIf CurrentBlock.ToUpper = "TH.52" Then
            dLL += M.Text.ToDouble(0)
        ElseIf CurrentBlock.ToUpper = "TH.101" Then
            dLL += L1.Text.ToDouble(0) + L2.Text.ToDouble(0)
        ElseIf CurrentBlock.ToUpper = "TH.104" Then
            dLL += M.Text.ToDouble(0)
        End If

        ' The length is scaled to tens before correction: 1234 goes in as 10 * Maths.Round(123.4,
        ' 0), with DK as the second argument. A result of 0 or less leaves DAI untouched.
        If dLL > 0 Then
            Dim ah As String = SteelInfor.Hieu_Chinh_Chieu_Daitk(10 * Maths.Round(dLL * 0.1, 0), DK.Text.ToDouble(0))
            DAI.Text = ah.ToString
            EDs.WriteLine("hc=" & ah, "")
        Else
            EDs.WriteLine("da=" & dLL, "")
        End If

        Return dLL
    End Function
    ''' <summary>
    ''' Adds every box whose name is in the block's field list, whether or not it is visible at the
    ''' moment. A block not found in BlockTH gives 0.
    ''' </summary>
    Function SumVis(Block As String) As Double
        Dim dLL As Double = 0
        If Tao_Thep.Defs.BlockTH.ContainsKey(Block) Then
            Dim fields As List(Of String) = Tao_Thep.Defs.BlockTH(Block)
            For Each obj As TextBox In VisibleTextbox
                If fields.Contains(obj.Name) Then
                    dLL += obj.Text.ToDouble(0)
                End If
            Next
        End If
        Return dLL
    End Function

    ''' <summary>
    ''' Deletion of the active row is handed to its member, which owns the row list and the table.
    ''' </summary>
    Private Sub bDeleteThep_Click(sender As System.Object, e As System.EventArgs) Handles bDeleteThep.Click
        If CauKien IsNot Nothing AndAlso CauKien.ChiTietThep IsNot Nothing Then
            CauKien.DeleteThep(CauKien.ChiTietThep)
        End If
    End Sub
    Private Sub bReadSteel_Click(sender As System.Object, e As System.EventArgs) Handles bReadSteel.Click
        Xuat_Thong_ke_thep_da_gan()
    End Sub
    Function IsInteger(str As String) As Boolean
        Dim n As Integer
        ' Integer.TryParse decides, so "12" passes and "12.5" or "" fail.
        Return Integer.TryParse(str, n)
    End Function

    ''' <summary>
    ''' Blank values are returned unchanged. A unit above 0 rounds through SteelInfor.Round;
    ''' otherwise Math.Round rounds to whole numbers with its default to-even rule, so "12.5"
    ''' becomes "12". Text that is not a number becomes "0".
    ''' </summary>
    Private Function LamTronDoanL(gtri As String, donvi As Integer) As String
        If String.IsNullOrWhiteSpace(gtri) Then Return gtri
        Dim dbl As Double = gtri.ToDouble(0)
        Return If(donvi > 0, SteelInfor.Round(dbl, donvi), Math.Round(dbl, 0)).ToString()
    End Function
    ''' <summary>
    ''' Rebuilds the form from selected curves and blocks that carry extended data, after optionally
    ''' clearing it. Each entity's SteelInfor is normalised and grouped by member name, and equal
    ''' bars within a member are merged. The members are sorted and inserted into the form. Returns
    ''' the member list, which is empty when the selection is cancelled.
    ''' </summary>
    Public Function Xuat_Thong_ke_thep_da_gan() As List(Of Tao_Thep.CauKienInfor)
        If CauKiens IsNot Nothing AndAlso CauKiens.Count > 0 Then
            If MessageBox.Show("Bạn có muốn xóa toàn bộ thông tin trong bảng thống kê hay không?", "sxCAD | Thống kê thép | www.cadtools.example", MessageBoxButtons.YesNoCancel) = Windows.Forms.DialogResult.Yes Then
                CauKiens = New List(Of ucChiTietCaukien)
                CauKien = Nothing
                Goals.Controls.Clear()
            End If
        End If
        Dim doc As Autodesk.AutoCAD.ApplicationServices.Document = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
        Dim ed As ade.Editor = doc.Editor
        ' Code -3 opens the extended data part of the filter. Only objects carrying data for
        ' MIVELIA.VHH.TTH are offered.
        Dim filList As New ade.SelectionFilter(New ads.TypedValue() _
                                                    {New ads.TypedValue(0, "*LINE,CIRCLE,INSERT,SPLINE,ARC"),
                                                    New ads.TypedValue(-3),
                                                    New ads.TypedValue(1001, "MIVELIA.VHH.TTH")})
        Dim res As ade.PromptSelectionResult = ed.GetSelection(filList)
        Dim CauKienInfors As New List(Of Tao_Thep.CauKienInfor)

        If res.Status = ade.PromptStatus.OK Then

            Dim db As ads.Database = doc.Database

            Dim SteelInfors As New List(Of Tao_Thep.SteelInfor)
            Using tr As cad.Transaction = db.TransactionManager.StartTransaction
                ' When CurrentSteel came from SteelInfos, WriteSteel stores the current boxes into
                ' that same catalog entry, because steel Is CurrentSteel there.
                If CurrentSteel Is Nothing Then CurrentSteel = New Tao_Thep.SteelInfor
                WriteSteel(CurrentSteel)

                Dim objsj As New ads.DBObjectCollection
                Dim objsc As New List(Of cad.Curve)
                For Each id As ade.SelectedObject In res.Value
                    Dim st As Tao_Thep.SteelInfor
                    Dim dkObj As ads.Entity = TryCast(tr.GetObject(id.ObjectId, ads.OpenMode.ForWrite), ads.Entity)
                    If dkObj IsNot Nothing AndAlso dkObj.GetXDataForApplication("MIVELIA.VHH.TTH") IsNot Nothing Then
                        st = Tao_Thep.SteelInfor.ReadFrom(dkObj)
                        ' Entities without a bar label are skipped.
                        If st.SH Is Nothing OrElse st.SH = "" Then
                            Continue For
                        End If
                        ' A missing per-member count defaults to 1, and a missing total defaults
                        ' to the per-member count.
                        If String.IsNullOrEmpty(st.SL1) Then st.SL1 = "1"
                        If String.IsNullOrEmpty(st.SLA) Then st.SLA = st.SL1

                        Dim LamtronL As Integer = 0
                        Try
                            ' The rounding unit comes from the WPF window's LamtronL list when
                            ' that window exists; an AutoCAD runtime exception leaves it at 0.
                            If Not (Tao_Thep.MyCommands._TaoThepWPF Is Nothing) AndAlso Tao_Thep.MyCommands._TaoThepWPF.LamtronL IsNot Nothing Then LamtronL = CInt(Tao_Thep.MyCommands._TaoThepWPF.LamtronL.SelectedValue)
                        Catch ex As Autodesk.AutoCAD.Runtime.Exception
                            LamtronL = 0
                        End Try

                        ' DAI is corrected with DK and then rounded when a unit is set. L1 to L7
                        ' use the same unit, while D, M, R and Buoc are rounded to whole numbers.
                        Dim ALl As Double = Tao_Thep.Maths.CDouble(SteelInfor.Hieu_Chinh_Chieu_Daitk(st.DAI.ToDouble(0), st.DK.ToDouble(0)), 0)
                        st.DAI = CStr(If(LamtronL > 0, SteelInfor.Round(ALl, LamtronL), ALl))
                        st.L1 = LamTronDoanL(st.L1, LamtronL)
                        st.L2 = LamTronDoanL(st.L2, LamtronL)
                        st.L3 = LamTronDoanL(st.L3, LamtronL)
                        st.L4 = LamTronDoanL(st.L4, LamtronL)
                        st.L5 = LamTronDoanL(st.L5, LamtronL)
                        st.L6 = LamTronDoanL(st.L6, LamtronL)
                        st.L7 = LamTronDoanL(st.L7, LamtronL)
                        st.D = LamTronDoanL(st.D, 0)
                        st.M = LamTronDoanL(st.M, 0)
                        st.R = LamTronDoanL(st.R, 0)
                        st.Buoc = LamTronDoanL(st.Buoc, 0)

                        ' Bars without a member name are grouped together under one fixed name.
                        If st.CauKien Is Nothing OrElse st.CauKien = "" Then st.CauKien = "Không tên"
                        Dim ck As Tao_Thep.CauKienInfor =
                            CauKienInfors.FirstOrDefault(Function(x) x.TenCK = st.CauKien)
                        SteelInfors.Add(st)
                        If ck Is Nothing Then
                            ' The member count is derived as SLA / SL1: SLA 12 and SL1 4 give "3",
                            ' and SLA 10 and SL1 4 give "2.5". When SL1 reads as 0 the count is
                            ' "1".
                            ck = New Tao_Thep.CauKienInfor With {.TenCK = st.CauKien,
                                                        .SoluongCK = If((Tao_Thep.Maths.ToInt(st.SL1, 0) = 0), "1", (Tao_Thep.Maths.ToInt(st.SLA, 0) / Tao_Thep.Maths.ToInt(st.SL1, 0)).ToString),
                                                        .Steels = New List(Of Tao_Thep.SteelInfor) From {st}}
                            CauKienInfors.Add(ck)
                        Else
                            ' Two bars match when they have the same label and every dimension
                            ' agrees within Eq's tolerance: 0.01 for DAI and 0.1 for all the
                            ' others.
                            Dim t = ck.Steels.FirstOrDefault(Function(x) x.SH = st.SH AndAlso x.DK.ToDouble(0).Eq(st.DK.ToDouble(0), 0.1) AndAlso
                                                                         x.DAI.ToDouble(0).Eq(st.DAI.ToDouble(0), 0.01) AndAlso x.L1.ToDouble(0).Eq(st.L1.ToDouble(0), 0.1) AndAlso
                                                                         x.L2.ToDouble(0).Eq(st.L2.ToDouble(0), 0.1) AndAlso x.L3.ToDouble(0).Eq(st.L3.ToDouble(0), 0.1) AndAlso
                                                                         x.L4.ToDouble(0).Eq(st.L4.ToDouble(0), 0.1) AndAlso x.L5.ToDouble(0).Eq(st.L5.ToDouble(0), 0.1) AndAlso
                                                                         x.L6.ToDouble(0).Eq(st.L6.ToDouble(0), 0.1) AndAlso x.L7.ToDouble(0).Eq(st.L7.ToDouble(0), 0.1) AndAlso
                                                                         x.D.ToDouble(0).Eq(st.D.ToDouble(0), 0.1) AndAlso x.Buoc.ToDouble(0).Eq(st.Buoc.ToDouble(0), 0.1) AndAlso
                                                                         x.SV.ToDouble(0).Eq(st.SV.ToDouble(0), 0.1) AndAlso x.H.ToDouble(0).Eq(st.H.ToDouble(0), 0.1) AndAlso
                                                                         x.R.ToDouble(0).Eq(st.R.ToDouble(0), 0.1) AndAlso x.M.ToDouble(0).Eq(st.M.ToDouble(0), 0.1)
                                                                        )
                            If t Is Nothing Then
                                ck.Steels.Add(st)
                            Else
                                ' Merges a match by adding the counts and recomputing the total:
                                ' SL1 2 plus 3 gives 5, and with SoluongCK "3" the SLA becomes 15.
                                ' Non-numeric counts are taken as 1 here.
                                t.SL1 = (Tao_Thep.Maths.ToInt(t.SL1, 1) + Tao_Thep.Maths.ToInt(st.SL1, 1)).ToString
                                t.SLA = (Tao_Thep.Maths.ToInt(t.SL1, 1) * Tao_Thep.Maths.ToInt(ck.SoluongCK, 1)).ToString
                            End If
                        End If
                    End If
                Next
                tr.Commit()
            End Using
            ' Members and the bars within each member are put in natural order, so "2" sorts
            ' before "10".
            CauKienInfors = CauKienInfors.OrderBy(Function(x) x.TenCK, New NaturalStringComparer).ToList()

            For Each ck In CauKienInfors
                Dim ckck = ck
                ckck.Steels = ck.Steels.OrderBy(Function(x) x.SH, New NaturalStringComparer).ToList()
                For Each thp In ck.Steels
                    Debug.Print(thp.SH)
                Next
            Next
            ' The labels read from the entities are kept, because InsertIntoForm adds rows without
            ' renumbering.
            InsertIntoForm(CauKienInfors)

            Dim ed1 As ade.Editor = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Editor
            ed1.WriteMessage(vbLf & "sxCAD chúc bạn làm việc hiệu quả *_*")
            Return CauKienInfors
        End If

        Return CauKienInfors
    End Function
    Private Sub Button7_Click(sender As System.Object, e As System.EventArgs) Handles Button7.Click
        molDRAW_ORG2.View_AutoCAD()
    End Sub

End Class

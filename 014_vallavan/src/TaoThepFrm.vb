' Collects rebar entries grouped under ucChiTietCaukien controls in the Goals container, lets the
' user edit them through text boxes, and draws them into the AutoCAD drawing as a stack of blocks.
' A shape is chosen from SteelInfos as CurrentSteel, and its Block decides which dimension boxes
' show and which formula Calculate uses to fill DAI. bAddThep turns the boxes into a SteelInfor
' through WriteSteel, and AddThep places it as a ucChiTietThep row in the active CauKien.
' bReadTable and Xuat_Thong_ke_thep_da_gan rebuild the same structure from blocks or tagged curves
' and both end in InsertIntoForm. bDraw walks CauKiens in list order, and FreeCalculate stops
' Calculate from firing while ReadSteel refills the boxes.
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.DatabaseServices
Imports System.Reflection
Imports System.IO

Imports vallavan.Tao_Thep
Imports vallavan.Tao_Thep.Maths

Partial Public Class TaoThepFrm

    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' Shared, so it outlives each form instance; Load replaces it with a sorted new list, so later
    ''' instances see the sorted order.
    ''' </summary>
    Public Shared SteelInfos As List(Of SteelInfor) = MyPlugin.SteelInfos
    ''' <summary>
    ''' Selected shape template. Its Block drives box visibility and Calculate, and WriteSteel
    ''' copies Block, Key and Image from it into new entries.
    ''' </summary>
    Public Property CurrentSteel As SteelInfor

    ''' <summary>
    ''' Active ucChiTietCaukien: ActiveCK highlights it, AddThep inserts rows into it, and it is
    ''' Nothing after a full clear or when the last one is deleted.
    ''' </summary>
    Public Property CauKien As ucChiTietCaukien
    ''' <summary>
    ''' Kept apart from Goals.Controls; bDraw draws in this list's order, so the order controls are
    ''' added here is the drawing order.
    ''' </summary>
    Private CauKiens As List(Of ucChiTietCaukien)

    ''' <summary>
    ''' VisibleTextbox is filled first because the visibility loops below walk it, and the
    ''' TextChanged handlers are attached last so setup itself never triggers Calculate.
    ''' </summary>
    Private Sub TaoThepFrm_Load(sender As System.Object, e As System.EventArgs) Handles MyBase.Load
        If CauKiens Is Nothing Then CauKiens = New List(Of ucChiTietCaukien)
        VisibleTextbox = New List(Of TextBox) From {L1, L2, L3, L4, L5, L6, L7, D, R, M}
        ' The assembly file's last write time stands in as the build time shown in DateBuild.
        Dim buildTime = File.GetLastWriteTime(Assembly.GetExecutingAssembly().Location)
        With DateTime.Now.Subtract(buildTime)
            ' Only the two largest units are shown. For example 1 day 3 hours gives "1d3hs", and 0
            ' hours 5 minutes 12 seconds gives "5ms12s".
            DateBuild.Text = (If(.Days > 0, .Days & If(.Days > 1, "ds", "d") & If(.Hours > 0, .Hours & If(.Hours > 1, "hs", "h"), ""), If(.Hours > 0, .Hours & If(.Hours > 1, "hs", "h") & If(.Minutes > 0, .Minutes & If(.Minutes > 1, "ms", "m"), ""), .Minutes & If(.Minutes > 1, "ms", "m") & .Seconds & "s"))) & " ago (" & buildTime.ToString & ")"
        End With


        If SteelInfos.Any Then
            ' Ordered by the integer ToInt draws from Key.GetIncrement, so catalog keys sort
            ' numerically rather than as text.
            SteelInfos = SteelInfos.OrderBy(Function(x) x.Key.GetIncrement.ToInt(0)).ToList

            'Load currentSteed
            Dim sSteel = GetSetting("ByDemands\VHH\TaoThep", "TTH", "Selected", "")

            ' Restores the last saved choice; when its key is no longer in the catalog, the first
            ' entry is used.
            CurrentSteel = If(SteelInfos.Any(Function(x) x.Key = sSteel), SteelInfos.FirstOrDefault(Function(x) x.Key = sSteel), SteelInfos.FirstOrDefault)
            bChonThep.BackgroundImage = CurrentSteel.Image

            ' Shows only the boxes whose names Defs.BlockTH lists for this block; a block missing
            ' from BlockTH leaves visibility as it was.
            If CurrentSteel IsNot Nothing AndAlso Defs.BlockTH.ContainsKey(CurrentSteel.Block) Then
                Dim names = Defs.BlockTH(CurrentSteel.Block)
                For Each t In VisibleTextbox
                    t.Visible = names.Contains(t.Name)
                Next
            End If
        End If

        AddHandler L1.TextChanged, AddressOf Calculate
        AddHandler L2.TextChanged, AddressOf Calculate
        AddHandler L3.TextChanged, AddressOf Calculate
        AddHandler L4.TextChanged, AddressOf Calculate
        AddHandler L5.TextChanged, AddressOf Calculate
        AddHandler L6.TextChanged, AddressOf Calculate
        AddHandler L7.TextChanged, AddressOf Calculate
        AddHandler D.TextChanged, AddressOf Calculate
        AddHandler R.TextChanged, AddressOf Calculate
        AddHandler M.TextChanged, AddressOf Calculate
    End Sub
    ''' <summary>
    ''' Opens ChonLoaiThepFrm modally with this form as owner.
    ''' </summary>
    Private Sub bChonThep_Click(sender As Object, e As EventArgs) Handles bChonThep.Click
        Dim f As New ChonLoaiThepFrm
        
        If f.ShowDialog(Me) = DialogResult.OK AndAlso SteelInfos.Any Then

            ' Re-reads the same saved setting that Load uses, so CurrentSteel changes only to a
            ' key stored there, with the first catalog entry as fallback.
            CurrentSteel = If(Not SteelInfos.Any(Function(x) x.Key = GetSetting("ByDemands\VHH\TaoThep", "TTH", "Selected", "")), SteelInfos.FirstOrDefault, SteelInfos.FirstOrDefault(Function(x) x.Key = GetSetting("ByDemands\VHH\TaoThep", "TTH", "Selected", "")))
            bChonThep.BackgroundImage = CurrentSteel.Image

            If CurrentSteel IsNot Nothing AndAlso Defs.BlockTH.ContainsKey(CurrentSteel.Block) Then
                Dim names = Defs.BlockTH(CurrentSteel.Block)
                For Each t In VisibleTextbox
                    t.Visible = names.Contains(t.Name)
                Next
            End If
        End If
    End Sub
    ''' <summary>
    ''' Removes the highlight from the previous control and its active row, and stores that row in
    ''' the owning control's LastThep so DeleteCK can reactivate it later. It then highlights ucck
    ''' and activates thep, which may be Nothing.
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
        CauKien.BackColor = SystemColors.ActiveCaption
        CauKien.ActiveThep(thep)

    End Sub
    ''' <summary>
    ''' The new entry takes its name and count from the form's TenCK and SoluongCK boxes and becomes
    ''' active.
    ''' </summary>
    Private Sub bAddCK_Click(sender As Object, e As EventArgs) Handles bAddCK.Click
        Dim ck As New CauKienInfor With {.TenCK = TenCK.Text, .SoluongCK = SoluongCK.Text}
        AddCK(ck, True)
    End Sub
    ''' <summary>
    ''' Creates the control docked at the top of Goals, using the same width rule as _Goals_Resize,
    ''' copies name and count into it, and links it back through GrandParent. It optionally
    ''' activates it before appending it to CauKiens.
    ''' </summary>
    Private Function AddCK(ck As CauKienInfor,
                           Optional active As Boolean = False) As ucChiTietCaukien
        If CauKiens Is Nothing Then CauKiens = New List(Of ucChiTietCaukien)

        Dim uccauKien = New ucChiTietCaukien()
        uccauKien.Dock = System.Windows.Forms.DockStyle.Top
        uccauKien.Width = Goals.Width - Goals.Padding.Right
        Goals.Controls.Add(uccauKien)

        uccauKien.TenCK.Text = ck.TenCK
        ' Advances the form's TenCK box with Maths.Increase so the next added entry gets the next
        ' name.
        TenCK.Text = Maths.Increase(ck.TenCK, 1)

        uccauKien.SoluongCK.Text = ck.SoluongCK
        uccauKien.Parent = Goals
        uccauKien.GrandParent = Me
        If active Then ActiveCK(uccauKien, Nothing)
        CauKiens.Add(uccauKien)

        Return uccauKien
    End Function
    ''' <summary>
    ''' Resets the list and the active control and empties Goals only on Yes; No or Cancel keep
    ''' everything.
    ''' </summary>
    Private Sub bDeleteCK_Click(sender As Object, e As EventArgs) Handles bDeleteCK.Click
        If CauKiens.Count > 0 Then
            If System.Windows.Forms.MessageBox.Show("Bạn có muốn loại bỏ Toàn bộ cấu kiện hay không?", "sxCAD | Thống kê thép | www.cadtools.example", System.Windows.Forms.MessageBoxButtons.YesNoCancel) = System.Windows.Forms.DialogResult.Yes Then
                CauKiens = New List(Of ucChiTietCaukien)
                CauKien = Nothing
                Goals.Controls.Clear()
            End If
        End If
    End Sub
    Public Sub DeleteCK(ck As ucChiTietCaukien)
        If ck Is Nothing Then Exit Sub

        If System.Windows.Forms.MessageBox.Show("Bạn có muốn loại bỏ cấu kiện: " & ck.TenCK.Text & " Số lượng: " & ck.SoluongCK.Text & " hay không?", "sxCAD | Thống kê thép | www.cadtools.example", System.Windows.Forms.MessageBoxButtons.YesNoCancel) = System.Windows.Forms.DialogResult.Yes Then

            Dim i = CauKiens.IndexOf(ck)
            CauKiens.Remove(ck)

            ' Active selection moves only when the deleted control was the active one. For
            ' example, with A, B, C and B active, deleting B makes C active and restores C's
            ' LastThep.
            If ck Is CauKien OrElse CauKiens.Count = 0 Then CauKien = If(CauKiens.Count > 0, CauKiens.LastOrDefault, Nothing)

            If CauKien IsNot Nothing Then 
                ActiveCK(CauKien, CauKien.LastThep)
            End If

            ' The control leaves Goals only after CauKiens and the active selection are updated.
            Goals.Controls.Remove(ck)
        End If
    End Sub

    ''' <summary>
    ''' SteelInfor of the row being edited, set by ReadSteel and by AddThep with active True.
    ''' Calculate falls back to it, and the BackgroundImageChanged handler reads its Block.
    ''' </summary>
    Public Property CurrentSteelInfor As SteelInfor

    ''' <summary>
    ''' Copies a stored entry into the boxes. FreeCalculate stays True throughout so the TextChanged
    ''' events on L1..M do not run Calculate, which would overwrite the DAI value just loaded.
    ''' </summary>
    Public Sub ReadSteel(steel As SteelInfor)
        Dim s = steel
        FreeCalculate = True

        SH.Text = s.SH
        DK.Text = s.DK
        DAI.Text = s.DAI
        SL1.Text = s.SL1

        L1.Text = s.L1
        L2.Text = s.L2
        L3.Text = s.L3
        L4.Text = s.L4
        L5.Text = s.L5
        L6.Text = s.L6
        L7.Text = s.L7
        D.Text = s.D
        R.Text = s.R
        M.Text = s.M

        ' Assigned before the button image changes, because that image change fires
        ' bChonThep_BackgroundImageChanged, which sets visibility from CurrentSteelInfor.
        CurrentSteelInfor = s

        If SteelInfos.Any(Function(x) x.Key = s.Key) Then
            CurrentSteel = SteelInfos.FirstOrDefault(Function(x) x.Key = s.Key)
            bChonThep.BackgroundImage = CurrentSteel.Image
        End If

        FreeCalculate = False
    End Sub
    ''' <summary>
    ''' Reverse of ReadSteel: fills a SteelInfor from the boxes. When steel is the CurrentSteel
    ''' object itself, only its CauKien name is set before the box values; otherwise the shape
    ''' identity is copied from CurrentSteel.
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
        ' SL1 times the active control's SoluongCK, or the form's box when nothing is active;
        ' non-numbers count as 0. For example SL1 4 and SoluongCK 3 give "12".
        steel.SLA = (SL1.Text.ToInt(0) * If(CauKien IsNot Nothing, CauKien.SoluongCK.Text, SoluongCK.Text).ToInt(0)).ToString
        steel.DAI = DAI.Text

        steel.L1 = L1.Text
        steel.L2 = L2.Text
        steel.L3 = L3.Text
        steel.L4 = L4.Text
        steel.L5 = L5.Text
        steel.L6 = L6.Text
        steel.L7 = L7.Text
        ' Buoc, H and SV are always written empty, whatever the entry held before.
        steel.Buoc = ""

        steel.D = D.Text
        steel.H = ""

        steel.R = R.Text
        steel.M = M.Text

        steel.SV = ""
    End Sub

    ''' <summary>
    ''' Does nothing without an active control. The row shares the same SteelInfor object, so later
    ''' edits to row.Steel change the object passed in.
    ''' </summary>
    Private Sub AddThep(steel As SteelInfor, rename As Boolean, Optional active As Boolean = False)
        If CauKien Is Nothing Then Exit Sub

        Dim ThepAdd As New ucChiTietThep With {.Dock = DockStyle.Top}
        With ThepAdd
            .SH.Text = steel.SH
            .CauKien = CauKien
            .GrandParent = Me

            .Dai.Text = steel.DAI
            .SL1.Text = steel.SL1
            .SLA.Text = steel.SLA

            ' Image lookup failures are swallowed, leaving the row without a picture rather than
            ' aborting the add.
            Try
                .Steel = steel
                ' When the key exists in the catalog, the catalog image replaces the one stored on
                ' the entry.
                If Not steel.Key = "" AndAlso SteelInfos.Any(Function(x) x.Key = steel.Key) Then
                    Dim t = SteelInfos.FirstOrDefault(Function(x) x.Key = steel.Key)
                    steel.Image = t.Image
                End If
                .Steel.Image = steel.Image

                .PT.Image = steel.Image
            Catch
            End Try

            ' The default position is the end of the list; with an active row, the new row goes
            ' right after it.
            Dim currentRow As Integer = CauKien.Theps.Count
            If CauKien.ChiTietThep IsNot Nothing Then
                'Them tại vị trí kế tiếp của Thep duoc Activated
                currentRow = CauKien.Theps.IndexOf(CauKien.ChiTietThep) + 1
                ' The list, the row styles and the table cells are shifted together. For example,
                ' with rows 0–3 and row 1 active, currentRow is 2, the controls in rows 2 and 3
                ' move to 3 and 4, and the new row takes 2.
                CauKien.Theps.Insert(currentRow, ThepAdd)
                CauKien.Goals.RowStyles.Insert(currentRow, New RowStyle(SizeType.AutoSize))
                With CauKien.Goals
                    .RowCount += 1
                    For Each t As Control In CauKien.Goals.Controls
                        If Not CauKien.Goals.GetRow(t) < currentRow Then CauKien.Goals.SetRow(t, CauKien.Goals.GetRow(t) + 1)
                    Next
                End With
            Else
                CauKien.Theps.Add(ThepAdd)
            End If
            ' In the append case currentRow was taken before Add, so it equals the new row's
            ' index.
            CauKien.Goals.Controls.Add(ThepAdd, 0, currentRow)

            ' Renumbers every row's SH from 1 by list position, overwriting any existing marks.
            If rename Then
                For Each t In CauKien.Theps
                    t.SH.Text = (CauKien.Theps.IndexOf(t) + 1).ToString
                Next
            End If
            If active Then
                CauKien.ActiveThep(ThepAdd)
                CurrentSteelInfor = ThepAdd.Steel
            End If
        End With
    End Sub
    ''' <summary>
    ''' Creates and activates an entry on demand when none exists, using the form's name and count
    ''' boxes.
    ''' </summary>
    Private Sub bAddThep_Click(sender As System.Object, e As System.EventArgs) Handles bAddThep.Click
        If CauKien Is Nothing OrElse CauKiens.Count = 0 Then
            Dim ck As New CauKienInfor With {.TenCK = TenCK.Text, .SoluongCK = SoluongCK.Text}
            CauKien = AddCK(ck, True)
            EDs.Princ("bAddThep_Click: Add new Caukien: " & CauKien.ToString, "")
        End If

        If CauKien Is Nothing Then Exit Sub


        ' A fresh SteelInfor, so WriteSteel takes its non-CurrentSteel branch and copies the shape
        ' identity from CurrentSteel.
        Dim s As New SteelInfor With {.DAI = DAI.Text, .SL1 = SL1.Text, .SLA = (Tao_Thep.Maths.[CInt](CauKien.SoluongCK.Text, 0) * Tao_Thep.Maths.[CInt](SL1.Text, 0)).ToString}
        If CurrentSteel IsNot Nothing Then s.Image = CurrentSteel.Image
        ' WriteSteel recomputes SLA from the active member's SoluongCK, the same value set just
        ' above.
        WriteSteel(s)

        ' Makes the mark unique among the active control's rows. A mark ending in a letter goes
        ' through NextKeyCode, and one ending in a digit goes through Maths.Increase.
        Dim newSH = SH.Text

        If CauKien.Theps.Any(Function(x) x.SH.Text = newSH) Then
            newSH = If(Not newSH.Right(1) = "0" AndAlso newSH.Right(1).ToInt(0) <= 0, Tao_Thep.Maths.NextKeyCode(newSH), Maths.Increase(newSH, 1))
        End If

        ' If the digit-ending mark is still taken, it falls back to the original mark plus "A".
        ' The loop below then steps NextKeyCode until the mark is free.
        If CauKien.Theps.Any(Function(x) x.SH.Text = newSH) AndAlso (newSH.Right(1) = "0" OrElse newSH.Right(1).ToInt(0) > 0) Then
            newSH = SH.Text & "A"
        End If

        Do Until Not CauKien.Theps.Any(Function(x) x.SH.Text = newSH)
            newSH = Tao_Thep.Maths.NextKeyCode(newSH)
        Loop

        s.SH = newSH
        ' Because rename is True, AddThep then renumbers every row, this one included, by
        ' position.
        AddThep(s, True, True)
    End Sub

    ''' <summary>
    ''' Edits the active row in place. The SLA shown uses the same product as WriteSteel, and
    ''' WriteSteel then replaces the row's Steel shape identity with CurrentSteel's.
    ''' </summary>
    Private Sub bUpdateThep_Click(sender As System.Object, e As System.EventArgs) Handles bUpdateThep.Click
        If CauKien Is Nothing OrElse CauKien.ChiTietThep Is Nothing Then Exit Sub

        If CurrentSteel IsNot Nothing Then
            CauKien.ChiTietThep.PT.Image = CurrentSteel.Image
        End If

        CauKien.ChiTietThep.SH.Text = SH.Text
        CauKien.ChiTietThep.Dai.Text = DAI.Text
        CauKien.ChiTietThep.SL1.Text = SL1.Text
        CauKien.ChiTietThep.SLA.Text = (Tao_Thep.Maths.[CInt](CauKien.SoluongCK.Text, 0) * Tao_Thep.Maths.[CInt](SL1.Text, 0)).ToString


        WriteSteel(CauKien.ChiTietThep.Steel)
    End Sub

    ''' <summary>
    ''' Keeps each control's width in step with the rule AddCK applies when it creates one.
    ''' </summary>
    Private Sub _Goals_Resize(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Goals.Resize
        For Each t As ucChiTietCaukien In Goals.Controls
            t.Width = Goals.Width - Goals.Padding.Right
        Next
    End Sub

    ''' <summary>
    ''' Clearing is optional. If the user does not answer Yes, the loaded entries are appended after
    ''' the existing ones.
    ''' </summary>
    Private Sub bReadTable_Click(sender As System.Object, e As System.EventArgs) Handles bReadTable.Click

        If CauKiens.Count > 0 AndAlso
            System.Windows.Forms.MessageBox.Show _
            ("Bạn có muốn xóa toàn bộ thông tin trong bảng thống kê hay không?", "sxCAD | Thống kê thép | www.cadtools.example",
             System.Windows.Forms.MessageBoxButtons.YesNoCancel) = System.Windows.Forms.DialogResult.Yes Then
            CauKiens = New List(Of ucChiTietCaukien)
            CauKien = Nothing
            Goals.Controls.Clear()
        End If

        Dim doc = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
        Dim ed = doc.Editor

        ' Only block references can be picked; each one is sorted into a header block or a shape
        ' block by its real name.
        Dim sr = ed.GetSelection(New SelectionFilter(
                                {New TypedValue(DxfCode.Start, "*INSERT")}))
        If Not sr.Status = PromptStatus.OK Then Exit Sub

        Dim info As New List(Of CauKienInfor)
        Dim allSteel As New List(Of SteelInfor)

        Dim db = doc.Database
        Using tr = db.TransactionManager.StartTransaction()
            Dim brs = New List(Of BlockReference)
            For Each s As SelectedObject In sr.Value
                Dim br = TryCast(tr.GetObject(s.ObjectId, OpenMode.ForWrite), BlockReference)
                If br Is Nothing Then Continue For

                Dim blockName = br.RealName

                If blockName.Any("b.bangdauck") Then
                    info.Add(New CauKienInfor With {
                            .TenCK = br.Attribute("TenCK", Nothing),
                            .SoluongCK = br.Attribute("SoluongCK", Nothing).GetIncrement,
                            .BlockReference = br,
                            .Steels = New List(Of SteelInfor)
                            })
                ElseIf blockName.Any("th.") Then
                    brs.Add(br)
                End If
            Next

            ' Both lists run top to bottom by descending insertion Y, so headers and rows keep the
            ' drawing's vertical order.
            brs = brs.OrderBy(Function(x) -x.Position.Y).ToList
            info = info.OrderBy(Function(x) -x.BlockReference.Position.Y).ToList

            Dim InsertedBR As New List(Of BlockReference)

            For Each lo In info
                ' A shape block belongs to a header when its insertion Y lies within the header's
                ' bounds, with both limits lowered by 1.
                For Each br In brs.Where(Function(x) _
                       Tao_Thep.Maths.Inside(x.Position.Y, lo.BlockReference.Bounds.Value.MinPoint.Y - 1, lo.BlockReference.Bounds.Value.MaxPoint.Y - 1))

                    Dim st As New SteelInfor(br, lo.TenCK)

                    lo.Steels.Add(st)
                    InsertedBR.Add(br)
                Next

            Next

            ' Shape blocks not claimed by any header are gathered into one extra entry. An empty
            ' name answer keeps the defaults and skips the count prompt.
            If brs.Count > InsertedBR.Count Then

                Dim ck As New CauKienInfor With {.TenCK = "Khong biet ten", .SoluongCK = "01", .Steels = New List(Of SteelInfor)}

                Dim str As String = EditorExtensions.GetText(ed, vbLf & "Chọn tên Cấu kiện: ", True)

                If Not str = "" Then
                    ck.TenCK = str
                    str = EditorExtensions.GetText(ed, vbLf & "Chọn số lượng Cấu kiện: ", True)
                    If Not str = "" Then ck.SoluongCK = str.GetIncrement
                End If

                For Each br In brs.Except(InsertedBR)
                    Dim st As New SteelInfor(br, ck.TenCK)
                    ck.Steels.Add(st)
                Next

                ' The extra entry is added only if it received at least one block.
                If ck.Steels.Count > 0 Then info.Add(ck)

            End If

            EDs.Princ(vbLf & "-------------------" & vbLf & "Danh sach cau kien: ", "")
            For Each lo In info
                For Each st In lo.Steels
                    EDs.Princ("CK: " & lo.TenCK & " " & st.SH, "")
                Next
            Next
            EDs.Princ("Danh sach cau kien: " & vbLf & "-------------------" & vbLf, "")
            tr.Commit()
        End Using

        ' Runs after the transaction is committed; the form is filled from SteelInfor objects
        ' built inside it.
        InsertIntoForm(info)
    End Sub

    Private Sub InsertIntoForm(ckInfos As List(Of CauKienInfor))
        ' Integer names are padded to three digits, so "2" comes before "10".
        ckInfos = ckInfos.OrderBy(Function(x) If(IsInteger(x.TenCK), CInt(x.TenCK).ToString("000"), x.TenCK)).ToList
        For Each ck In ckInfos
            ' Each entry is activated so the following AddThep calls land in it. rename False
            ' keeps the marks read from the drawing.
            AddCK(ck, True)
            For Each st In ck.Steels
                AddThep(st, False, True)
            Next
        Next
    End Sub

    ''' <summary>
    ''' Runs only when Active_main's check passes; otherwise that dialog is shown modally instead.
    ''' </summary>
    Public Sub bDraw_Click(sender As System.Object, e As System.EventArgs) Handles bDraw.Click
        Dim f As New Active_main
        Dim kiemtra As Boolean = f.Kiem_Tra_Ban_Quyen99

        If kiemtra Then

            If CauKiens Is Nothing Then Exit Sub

            Dim doc = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
            Dim ed = doc.Editor

            Dim db = doc.Database
            Debug.Print(vbCrLf & "CauKiens=" & CauKiens.Count)

            ' Block definitions are prepared before any Tbls.Search looks them up.
            TaoThepVoids.InitBLocks()

            Dim objs As New DBObjectCollection()

            'Get insertpoint
            Dim bbdid = Tbls.Search(db, "B.BangDau", Tbls.TBType.Block)
            If Not bbdid = ObjectId.Null Then
                Dim br As New BlockReference(Point3d.Origin, bbdid)
                objs.Add(br)
            Else
                objs.Add(Curves.FromExtents(Point3d.Origin, New Point3d(1890, -230, 0)))
            End If

            Dim insputPoint As Point3d = Point3d.Origin
            Dim namebd As String = ""

            If Not Jigs.JigTranslationWithoutBasePoint(objs, insputPoint, "", namebd, Chr(10) & "Xác định điểm đặt: ") _
                   = PromptStatus.OK Then
                ' The objects were never added to the database, so on cancel they are disposed
                ' here.
                For Each obj As DBObject In objs
                    obj.Dispose()
                Next
                Exit Sub
            End If

            Using tr = Curs.Start(Nothing)
                Dim btr = TryCast(tr.GetObject(db.CurrentSpaceId, OpenMode.ForWrite), BlockTableRecord)
                ' Everything was built at the origin, so a displacement by the picked point's
                ' vector places it.
                Dim vec = Matrix3d.Displacement(insputPoint.GetAsVector)

                For Each o As Entity In objs
                    o.TransformBy(vec)
                    o.ToDatabase(tr, btr)

                    o.SetLayer("LA.DUT")
                Next

                ' Entries start 230 below the picked point, the same depth as the fallback
                ' outline.
                insputPoint = New Point3d(insputPoint.X, insputPoint.Y - 230, 0)
                Dim y As Double = 0

                For Each ck In CauKiens
                    Dim nckp = New Point3d(insputPoint.X, insputPoint.Y - y, 0)

                    Dim bdckid = Tbls.Search(db, "B.BangDauCK", Tbls.TBType.Block)
                    ' The header reference is created at the top of its entry, but it is added
                    ' only after the rows so its Height can be set from their total.
                    Dim BDCK As BlockReference = If(Not bdckid = ObjectId.Null, New BlockReference(nckp, bdckid), Nothing)

                    Dim ChieucaoCK As Double = 0

                    Debug.Print("ck.Theps=" & ck.Theps.Count.ToString)
                    For Each thep In ck.Theps
                        Debug.Print("ck.ctk=" & thep.Steel.Block)

                        ' Rows sit 150 to the right of the header and stack downward by the
                        ' heights accumulated so far.
                        Dim nthep = New Point3d(nckp.X + 150, nckp.Y - ChieucaoCK, 0)

                        ' The row's current text values are pushed into its Steel before Convert
                        ' and SaveTo use them.
                        thep.Steel.SH = thep.SH.Text
                        thep.Steel.SL1 = thep.SL1.Text
                        thep.Steel.SLA = thep.SLA.Text
                        thep.Steel.DAI = thep.Dai.Text
                        thep.Steel.Convert()

                        Dim BRId = Tbls.Search(db, thep.Steel.Block, Tbls.TBType.Block)
                        If Not BRId = ObjectId.Null Then
                            Dim br As New BlockReference(nthep, BRId)
                            br.ToDatabase(tr, btr)
                            br.SetLayer("LA.DUT")


                            thep.Steel.SaveTo(br)

                            ' reading height

                            Dim atts = br.Initial(tr, Nothing)

                            ' Each block is moved down by its own height, so its top meets the
                            ' bottom of the previous row.
                            Dim h = Defs.GetHeight(br, thep.Steel.Block)

                            br.TransformBy(Matrix3d.Displacement(New Vector3d(0, -h, 0)))

                            For Each item As AttributeReference In atts
                                Dim o = thep.Steel.GetProperty(item.Tag)

                                ' Attribute text comes from the Steel property named by the tag; a
                                ' missing property gives an empty string.
                                item.TextString = If(o IsNot Nothing, o.ToString, "")
                            Next


                            Dim l As New Line(br.Position, New Point3d(br.Position.X + 1740, br.Position.Y, 0))
                            l.SetLayer("LA.BT")
                            l.ToDatabase(tr, btr)
                            l.AddXdata("MIVELIA.VHH.TTH.BDCK", {"B.BangDauCK"})


                            ChieucaoCK += h
                        Else
                            ' A missing block definition is reported and adds no height, so the
                            ' next row takes its place.
                            EDs.WriteLine(vbLf & "Không tìm thấy block: " & thep.Steel.Block, "")
                        End If
                    Next

                    If Not BDCK Is Nothing Then
                        BDCK.ToDatabase(tr, btr)
                        BDCK.SetLayer("LA.DUT")


                        Dim atrs = BDCK.Initial(tr, Nothing)

                        For Each item In atrs
                            If item.Tag.Any("TenCK") Then item.TextString = ck.TenCK.Text
                            If item.Tag.Any("SoluongCK") Then item.TextString = "Số lượng: " & ck.SoluongCK.Text
                        Next
                        ' The header's Height property equals the sum of its rows, and y advances
                        ' by the same amount so the next entry starts below.
                        BDCK.SetPros("Height", ChieucaoCK)

                        BDCK.AddXdata("MIVELIA.VHH.TTH.BDCK", {"B.BangDauCK"})
                    End If

                    y += ChieucaoCK
                Next

                tr.Commit()

            End Using


            ' The form closes only after a successful commit; a cancelled jig leaves it open.
            Close()

            Dim edi = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Editor
            edi.WriteMessage(Chr(10) & "Cảm ơn bạn đã sử dụng sxCAD!")

        Else

            Dim activeForm As New Active_main
            Autodesk.AutoCAD.ApplicationServices.Application.ShowModalDialog(activeForm)
        End If
    End Sub
    ''' <summary>
    ''' Visibility here follows CurrentSteelInfor's block, while Load and bChonThep_Click use
    ''' CurrentSteel's.
    ''' </summary>
    Private Sub bChonThep_BackgroundImageChanged(sender As Object, e As EventArgs) Handles bChonThep.BackgroundImageChanged
        If CurrentSteelInfor IsNot Nothing AndAlso Defs.BlockTH.ContainsKey(CurrentSteelInfor.Block) Then
            Dim names = Defs.BlockTH(CurrentSteelInfor.Block)
            For Each t In VisibleTextbox
                t.Visible = names.Contains(t.Name)
            Next

        End If
    End Sub

    ''' <summary>
    ''' L1..L7, D, R, M in this order, filled in Load; SumVis and every visibility loop walk this
    ''' list.
    ''' </summary>
    Private VisibleTextbox As New List(Of TextBox)
    ''' <summary>
    ''' True only while ReadSteel fills the boxes.
    ''' </summary>
    Private FreeCalculate As Boolean = False
    ''' <summary>
    ''' Attached to every dimension box's TextChanged. It sums the listed fields, adds a
    ''' block-specific extra, then writes a corrected DAI derived from the length and DK. For
    ''' example, if BlockTH lists L1 and L2 for TH.11, L1 300 and L2 450 give 750 plus 300, so 1050.
    ''' </summary>
    Public Function Calculate() As Double
        If FreeCalculate Then Return 0

        ' CurrentSteel wins over CurrentSteelInfor; when neither is set nothing is computed.
        Dim src = If(CurrentSteel, CurrentSteelInfor)
        If src Is Nothing Then Return 0
        Dim block = src.Block

        Dim len As Double = SumVis(block)

        ' This branch takes TH.3, 8, 20, 23, 26, 27, 31, 32, 52 and 58; every other block goes on
        ' to its own branch below, or keeps only the visible-field sum.
        If block.ToUpper = "TH.3" OrElse
            block.ToUpper = "TH.8" OrElse
            block.ToUpper = "TH.20" OrElse
            block.ToUpper = "TH.23" OrElse
            block.ToUpper = "TH.26" OrElse
            block.ToUpper = "TH.27" OrElse
            block.ToUpper = "TH.31" OrElse
            block.ToUpper = "TH.32" OrElse
            block.ToUpper = "TH.52" OrElse
            block.ToUpper = "TH.58" OrElse
            block.ToUpper = "TH.32" Then

            ' Block-specific terms are added on top of the SumVis total, except in TH.16.
            len += M.Text.ToDouble(0)

        ElseIf block.ToUpper = "TH.11" Then

            len += L1.Text.ToDouble(0)

        ElseIf block.ToUpper = "TH.12" Then

            len += L1.Text.ToDouble(0) + M.Text.ToDouble(0)

        ElseIf block.ToUpper = "TH.13" Then

            len += L2.Text.ToDouble(0) + M.Text.ToDouble(0)

        ElseIf block.ToUpper = "TH.14" Then

            ' TH.14 and TH.29 double the summed length instead of adding a term.
            len *= 2

        ElseIf block.ToUpper = "TH.15" Then

            len += L1.Text.ToDouble(0) + L2.Text.ToDouble(0)

        ElseIf block.ToUpper = "TH.16" Then

            ' TH.16 discards the sum: D times 3.14 plus twice M. For example D 200 and M 100 give
            ' 828.
            len = D.Text.ToDouble(0) * 3.14 + 2 * M.Text.ToDouble(0)

        ElseIf block.ToUpper = "TH.22" Then

            len += L3.Text.ToDouble(0)

        ElseIf block.ToUpper = "TH.24" Then

            len += L1.Text.ToDouble(0)

        ElseIf block.ToUpper = "TH.28" Then

            len += L1.Text.ToDouble(0) + L2.Text.ToDouble(0)

        ElseIf block.ToUpper = "TH.29" Then

            len *= 2

        ElseIf block.ToUpper = "TH.30" Then

            len += 3 * L1.Text.ToDouble(0) + M.Text.ToDouble(0)

        ElseIf block.ToUpper = "TH.33" Then

            ' Here the sum is doubled and 1.14 times R is added. For example a sum of 500 and R
            ' 100 give 1114. TH.41 below does the same.
            len += len + 1.14 * R.Text.ToDouble(0)

        ElseIf block.ToUpper = "TH.34" Then

            len += L1.Text.ToDouble(0) + L2.Text.ToDouble(0)

        ElseIf block.ToUpper = "TH.35" Then

            len += L1.Text.ToDouble(0) + M.Text.ToDouble(0)

        ElseIf block.ToUpper = "TH.36" Then

            len += L2.Text.ToDouble(0) + M.Text.ToDouble(0)

        ElseIf block.ToUpper = "TH.38" Then

            len += L1.Text.ToDouble(0) + L2.Text.ToDouble(0)

        ElseIf block.ToUpper = "TH.41" Then

            len += len + 1.14 * R.Text.ToDouble(0)

        ElseIf block.ToUpper = "TH.42" Then

            len += L1.Text.ToDouble(0)

        ElseIf block.ToUpper = "TH.43" Then

            len += L1.Text.ToDouble(0) + L2.Text.ToDouble(0)

        ElseIf block.ToUpper = "TH.52" Then

            len += M.Text.ToDouble(0)
        End If

        ' Zero or negative lengths leave DAI untouched and are only logged.
        If len > 0 Then

            ' The length is taken in whole tens before correction. For example 1047 becomes 104.7,
            ' rounds to 105, and is passed as "1050" with DK.
            Dim dt = SteelInfor.Hieu_Chinh_Chieu_Daitk(CStr(10 * Maths.Round(len * 0.1, 0)), CDec(DK.Text.ToDouble(0)))
            DAI.Text = dt.ToString
            EDs.WriteLine("hc=" & dt, "")

        Else
            EDs.WriteLine("da=" & len, "")
        End If

        Return len
    End Function

    ''' <summary>
    ''' Adds the fields BlockTH names for the block, whether or not they are currently visible.
    ''' Non-numeric text counts as 0, and an unknown block gives 0.
    ''' </summary>
    Public Function SumVis(Block As String) As Double
        Dim len As Double = 0

        If Defs.BlockTH.ContainsKey(Block) Then

            Dim g = Defs.BlockTH(Block)
            For Each t In VisibleTextbox
                If g.Contains(t.Name) Then len += t.Text.ToDouble(0)
            Next
        End If
        Return len
    End Function

    ''' <summary>
    ''' Row removal is left to the active control's DeleteThep.
    ''' </summary>
    Private Sub bDeleteThep_Click(sender As Object, e As EventArgs) Handles bDeleteThep.Click
        If CauKien Is Nothing OrElse CauKien.ChiTietThep Is Nothing Then Exit Sub
        CauKien.DeleteThep(CauKien.ChiTietThep)
    End Sub

    Private Sub bReadSteel_Click(sender As Object, e As EventArgs) Handles bReadSteel.Click
        Xuat_Thong_ke_thep_da_gan()
    End Sub
    Public Function IsInteger(ByVal str As String) As Boolean
        Dim i As Integer
        Return Integer.TryParse(str, i)
    End Function

    ''' <summary>
    ''' Rebuilds the list from curves carrying the MIVELIA.VHH.TTH xdata application. It groups them
    ''' by their stored CauKien name and merges lines whose SH and every dimension match within
    ''' tolerance.
    ''' </summary>
    Public Sub Xuat_Thong_ke_thep_da_gan()

        If CauKiens IsNot Nothing AndAlso CauKiens.Count > 0 Then
            If System.Windows.Forms.MessageBox.Show _
            ("Bạn có muốn xóa toàn bộ thông tin trong bảng thống kê hay không?", "sxCAD | Thống kê thép | www.cadtools.example",
             System.Windows.Forms.MessageBoxButtons.YesNoCancel) = System.Windows.Forms.DialogResult.Yes Then
                CauKiens = New List(Of ucChiTietCaukien)
                CauKien = Nothing
                Goals.Controls.Clear()
            End If
        End If

        Dim doc = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
        Dim ed = doc.Editor

        ' The "*LINE" wildcard matches every entity type whose name ends in LINE, not only plain
        ' lines.
        Dim sr = ed.GetSelection(New SelectionFilter(
                                {New TypedValue(DxfCode.Start, "*LINE"),
                                 New TypedValue(DxfCode.XDataStart),
                                 New TypedValue(1001, "MIVELIA.VHH.TTH")}))
        If Not sr.Status = PromptStatus.OK Then Exit Sub

        Dim info As New List(Of CauKienInfor)

        Dim db = doc.Database
        Using tr = db.TransactionManager.StartTransaction()
            ' Because the argument is CurrentSteel itself, WriteSteel stores the current box
            ' values into the selected catalog entry.
            If CurrentSteel Is Nothing Then CurrentSteel = New SteelInfor
            WriteSteel(CurrentSteel)

            Dim lns As New DBObjectCollection()
            Dim merges As New List(Of SteelInfor)

            Dim brs = New List(Of Curve)
            For Each s As SelectedObject In sr.Value
                Dim br = TryCast(tr.GetObject(s.ObjectId, OpenMode.ForWrite), Curve)
                If br Is Nothing Then Continue For

                Dim st = SteelInfor.ReadFrom(br)
                ' Curves whose xdata gives no SH are ignored.
                If st.SH Is Nothing OrElse st.SH = "" Then Continue For

                If st.CauKien Is Nothing OrElse st.CauKien = "" Then st.CauKien = "Khong biet ten"

                Dim lo = info.FirstOrDefault(Function(x) x.TenCK = st.CauKien)

                If lo Is Nothing Then
                    ' The count is derived as SLA divided by SL1 using floating division, for
                    ' example SLA 12 and SL1 4 give "3"; SL1 of 0 gives "1".
                    lo = New CauKienInfor With {
                        .TenCK = st.CauKien,
                        .SoluongCK = If(st.SL1.ToInt(0) = 0, "1", (st.SLA.ToInt(0) / st.SL1.ToInt(0)).ToString),
                        .Steels = New List(Of SteelInfor) From {st}
                    }
                    info.Add(lo)
                Else
                    ' Two entries are treated as the same bar when SH matches and each dimension
                    ' matches within 0.1, or 0.01 for DAI.
                    Dim bd = lo.Steels.FirstOrDefault(Function(x) x.SH = st.SH AndAlso
                        Maths.Eq(x.DK.ToDouble(0), st.DK.ToDouble(0), 0.1) AndAlso
                        Maths.Eq(x.DAI.ToDouble(0), st.DAI.ToDouble(0), 0.01) AndAlso
                        Maths.Eq(x.L1.ToDouble(0), st.L1.ToDouble(0), 0.1) AndAlso
                        Maths.Eq(x.L2.ToDouble(0), st.L2.ToDouble(0), 0.1) AndAlso
                        Maths.Eq(x.L3.ToDouble(0), st.L3.ToDouble(0), 0.1) AndAlso
                        Maths.Eq(x.L4.ToDouble(0), st.L4.ToDouble(0), 0.1) AndAlso
                        Maths.Eq(x.L5.ToDouble(0), st.L5.ToDouble(0), 0.1) AndAlso
                        Maths.Eq(x.L6.ToDouble(0), st.L6.ToDouble(0), 0.1) AndAlso
                        Maths.Eq(x.L7.ToDouble(0), st.L7.ToDouble(0), 0.1) AndAlso
                        Maths.Eq(x.D.ToDouble(0), st.D.ToDouble(0), 0.1) AndAlso
                        Maths.Eq(x.Buoc.ToDouble(0), st.Buoc.ToDouble(0), 0.1) AndAlso
                        Maths.Eq(x.SV.ToDouble(0), st.SV.ToDouble(0), 0.1) AndAlso
                        Maths.Eq(x.H.ToDouble(0), st.H.ToDouble(0), 0.1) AndAlso
                        Maths.Eq(x.R.ToDouble(0), st.R.ToDouble(0), 0.1) AndAlso
                        Maths.Eq(x.M.ToDouble(0), st.M.ToDouble(0), 0.1))

                    If bd Is Nothing Then
                        lo.Steels.Add(st)
                    Else
                        ' SL1 becomes the count of lines merged into this bar. For
                        ' example three matching lines in a member of count 3 give SL1 3 and SLA
                        ' 9.
                        merges.Add(bd)
                        bd.SL1 = (merges.Where(Function(x) x Is bd).Count + 1).ToString
                        bd.SLA = (bd.SL1.ToInt(0) * lo.SoluongCK.ToInt(0)).ToString
                    End If
                End If

            Next
            tr.Commit()
        End Using
        ' InsertIntoForm puts the members in order. Integer marks are padded to three digits so
        ' 2 sorts before 10.
        For Each lo In info
            lo.Steels = lo.Steels.OrderBy(Function(x)
                                              Return If(IsInteger(x.SH), CInt(x.SH).ToString("000"), x.SH)
                                          End Function).ToList
        Next

        ' Marks are sorted before InsertIntoForm, which keeps them because it adds rows with
        ' rename False.
        InsertIntoForm(info)

        Dim edi = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Editor
        edi.WriteMessage(Chr(10) & "Cảm ơn bạn đã sử dụng sxCAD!")
    End Sub

    Private Sub Button7_Click(sender As Object, e As EventArgs) Handles Button7.Click
        molDRAW_ORG2.View_AutoCAD()
    End Sub

End Class

' Provides a WPF palette control that creates, reads back, copies and reports plan items (walls,
' columns, doors, windows, beams, slabs and similar) in the active AutoCAD drawing. A combo box of
' Vietnamese labels (OtherObjects) maps by position onto ItemTypes, and that mapping drives three
' things: which input rows are shown, which per-type settings are loaded, and which
' ItemSegmentType is built. GetCurrentItemSegment turns the text boxes into a new ItemSegment for
' insert and sync. ReadSteel does the reverse and fills the boxes from an existing segment. Most
' buttons either call geometry helpers inside a document lock or queue a command string with
' SendStringToExecute, often after setting the implied (pickfirst) selection so the queued command
' acts on it.
Imports System.Windows
Imports System.Windows.Controls
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports vallavan.Mat_Bang_Dam
Imports vallavan.Mat_Bang_Tuong.InsertDoorExts
Imports vallavan.Mat_Bang_Tuong.MyCommands

''' <summary>
''' TaoCKWPF.xaml 的交互逻辑
''' </summary>
Partial Public Class TaoCKWPF
    Inherits System.Windows.Controls.UserControl


    Public SelectedSet As List(Of ObjectId) = New List(Of ObjectId)
    ''' <summary>
    ''' Target entities for Sync and bSyncOther; both do nothing useful while this list is empty.
    ''' </summary>
    Public ItemSelectedSet As List(Of ObjectId) = New List(Of ObjectId)
    Public CurrentWallInfor As WallInfor

    ''' <summary>
    ''' Last segment passed to ReadSteel; that method overwrites it unconditionally.
    ''' </summary>
    Public CurrentItemSegment As Mat_Bang_Dam.ItemSegment
    Public Widths As List(Of Double) = New List(Of Double) From {100, 150, 200, 220, 300}
    ''' <summary>
    ''' Preset lists used as the dropdown source of tbRongKhac, chosen per item type in
    ''' lbLoaiKhac_SelectionChanged.
    ''' </summary>
    Public Heights As List(Of String) = New List(Of String) From {"3000", "3300", "3600", "3900", "4200"}
    Public WWalls As List(Of String) = New List(Of String) From {"100x3600", "200x3600", "110x3600", "220x3600"}
    Public WCuaDi As List(Of String) = New List(Of String) From {"1800", "2000", "2200"}
    Public HCua As List(Of String) = New List(Of String) From {"1800", "2000", "2200"}
    Public CuaDi As List(Of String) = New List(Of String) From {"Loại 1 cánh", "Loại 2 cánh", "Cửa sổ"}
    ''' <summary>
    ''' Position matters: label i corresponds to ItemTypes(i), e.g. "Dầm" at index 9 maps to Beam.
    ''' ItemTypes has one more entry (Elevator) than there are labels, so Elevator is never
    ''' reachable from the combo box.
    ''' </summary>
    Public OtherObjects As List(Of String) = New List(Of String) From {"Tường", "Trát ngoài", "Cột", "Lát sàn", "Trần", "Ốp", "Cửa đi", "Cửa sổ", "Lỗ thủng", "Dầm", "Lanh tô", "Sàn"}

    Public ItemTypes As List(Of Mat_Bang_Dam.ItemSegmentType) = New List(Of Mat_Bang_Dam.ItemSegmentType) From {Mat_Bang_Dam.ItemSegmentType.Wall, Mat_Bang_Dam.ItemSegmentType.OutsideWall,
        Mat_Bang_Dam.ItemSegmentType.Column, Mat_Bang_Dam.ItemSegmentType.Floor, Mat_Bang_Dam.ItemSegmentType.Ceiling, Mat_Bang_Dam.ItemSegmentType.Layer, Mat_Bang_Dam.ItemSegmentType.Door, Mat_Bang_Dam.ItemSegmentType.Window,
        Mat_Bang_Dam.ItemSegmentType.Hole, Mat_Bang_Dam.ItemSegmentType.Beam, Mat_Bang_Dam.ItemSegmentType.Melronia, Mat_Bang_Dam.ItemSegmentType.SanBT, Mat_Bang_Dam.ItemSegmentType.Elevator}

    ''' <summary>
    ''' Maps the selected label to its ItemSegmentType by index. Returns Other when nothing is
    ''' selected or the label is not found. The bound Count - 1 equals the 12 labels, so every
    ''' listed label qualifies.
    ''' </summary>
    Public Function GetCurrentType() As Mat_Bang_Dam.ItemSegmentType
        If String.IsNullOrEmpty(lbLoaiKhac.SelectedItem) Then Return Mat_Bang_Dam.ItemSegmentType.Other
        Dim idx As Integer = OtherObjects.IndexOf(lbLoaiKhac.SelectedItem)
        If idx >= 0 AndAlso idx < ItemTypes.Count - 1 Then Return ItemTypes(idx)
        Return Mat_Bang_Dam.ItemSegmentType.Other

    End Function


    Public Sub New()

        ' Cho phép triển khai này cho InitializeComponent().
        InitializeComponent()

        ' Thêm mã khởi tạo bất kỳ sau lệnh gọi InitializeComponent().

    End Sub

    ''' <summary>
    ''' Label whose per-type values are currently loaded into the text boxes; it prefixes the
    ''' settings keys. It is empty until the first selection, so the first change saves nothing.
    ''' </summary>
    Public Property LoaiKhac As String = ""

    Private Sub UserControl_Loaded(sender As Object, e As RoutedEventArgs)
        ' The handler is attached here rather than in XAML, so type switching only works after
        ' Loaded has run.
        lbLoaiKhac.ItemsSource = OtherObjects
        AddHandler lbLoaiKhac.SelectionChanged, AddressOf lbLoaiKhac_SelectionChanged
        ' Hands these controls to PaletteUtils under app name "sxCAD" and this class's name as
        ' section. tbTiento is not in this list; it is stored per type in the selection handler
        ' instead.
        PaletteUtils.AssignSaveAndGetSettings(New List(Of UIElement) From {tbRongKhac, lbLoaiKhac, tbH0Khac, txtMC, tbChieuCaoMC, tbCDSan, tbOffsetLT}, "sxCAD", Me.GetType.Name)
    End Sub

    ''' <summary>
    ''' Reconfigures the form when the item type changes: it saves the old type's width, prefix and
    ''' base level, loads the new type's values, then shows or hides grid rows. The Boolean result
    ''' is ignored by the event system.
    ''' </summary>
    Private Function lbLoaiKhac_SelectionChanged(s As Object, e1 As SelectionChangedEventArgs) As Boolean
        ' Rows are first reset to a default layout; each type branch below only reopens or closes
        ' what differs. A row left unhandled keeps this default.
        rBxH.Height = New GridLength(25)
        rCDSan.Height = New GridLength(0)
        rOffset.Height = New GridLength(0)
        rCheckBox.Height = New GridLength(0)
        lbCaoDo.Content = "Cao Độ đáy"
        ' Saving must happen before LoaiKhac is reassigned, otherwise the old values would be
        ' written under the new type's keys. Keys look like "<label>.<control name>".
        If Not String.IsNullOrEmpty(LoaiKhac) Then
            SaveSetting("sxCAD", Me.GetType.Name, LoaiKhac & "." & tbRongKhac.Name, tbRongKhac.Text)
            SaveSetting("sxCAD", Me.GetType.Name, LoaiKhac & "." & tbTiento.Name, tbTiento.Text)
            SaveSetting("sxCAD", Me.GetType.Name, LoaiKhac & "." & tbH0Khac.Name, tbH0Khac.Text)
        End If
        Dim loai As String = lbLoaiKhac.SelectedItem.ToString()
        If Not String.IsNullOrEmpty(loai) Then
            LoaiKhac = loai
            ' Each GetSetting falls back to the box's current text, so a type with no stored value
            ' inherits what was on screen from the previous type.
            tbRongKhac.Text = GetSetting("sxCAD", Me.GetType.Name, LoaiKhac & "." & tbRongKhac.Name, tbRongKhac.Text)
            tbH0Khac.Text = GetSetting("sxCAD", Me.GetType.Name, LoaiKhac & "." & tbH0Khac.Name, tbH0Khac.Text)
            tbTiento.Text = GetSetting("sxCAD", Me.GetType.Name, LoaiKhac & "." & tbTiento.Name, tbTiento.Text)
            ' An empty prefix is replaced by the default prefix for the mapped type.
            If String.IsNullOrEmpty(tbTiento.Text) Then tbTiento.Text = vallavan.Mat_Bang_Tuong.GroupAndNameExts.GetPrefix(GetCurrentType())
            lbTenCKKhac.Text = ""
            Dim idx As Integer = OtherObjects.IndexOf(loai)
            If idx >= 0 AndAlso idx < ItemTypes.Count Then
                ' By default the draw-method columns are visible; only the Layer branch collapses
                ' them.
                DrawMethodCol1.Width = New GridLength(1, GridUnitType.Star)
                DrawMethodCol2.Width = New GridLength(10, GridUnitType.Pixel)
                Dim tp As Mat_Bang_Dam.ItemSegmentType = ItemTypes(idx)
                ' Walls use the thickness x height presets, doors and windows the HCua heights,
                ' and Column and Layer the Heights list. The Beam, SanBT, Melronia, Floor, Ceiling
                ' and Hole branches never set tbRongKhac.ItemsSource, so the previous type's
                ' preset list stays in the dropdown.
                If tp = Mat_Bang_Dam.ItemSegmentType.Wall OrElse tp = Mat_Bang_Dam.ItemSegmentType.OutsideWall Then
                    tbRongKhac.ItemsSource = WWalls
                    tbKTKhac.Content = "Dày x Cao"
                    rCDDay.Height = New GridLength(0)
                ElseIf tp = Mat_Bang_Dam.ItemSegmentType.Door Then
                    tbKTKhac.Content = "Cao"
                    tbRongKhac.ItemsSource = HCua
                    rCDDay.Height = New GridLength(0)
                ElseIf tp = Mat_Bang_Dam.ItemSegmentType.Window Then
                    tbKTKhac.Content = "Cao"
                    tbRongKhac.ItemsSource = HCua
                    ' Window differs from Door only by opening the rCDDay row.
                    rCDDay.Height = New GridLength(25)
                ElseIf tp = Mat_Bang_Dam.ItemSegmentType.Column Then
                    tbKTKhac.Content = "Cao"
                    rCDDay.Height = New GridLength(0)
                    tbRongKhac.ItemsSource = Heights
                ElseIf tp = Mat_Bang_Dam.ItemSegmentType.Layer Then
                    DrawMethodCol1.Width = New GridLength(0)
                    DrawMethodCol2.Width = New GridLength(0)
                    tbKTKhac.Content = "Cao"
                    rCDDay.Height = New GridLength(0)
                    tbRongKhac.ItemsSource = Heights
                ElseIf tp = Mat_Bang_Dam.ItemSegmentType.Beam Then
                    lbCaoDo.Content = "Cao Độ"
                    tbKTKhac.Content = "BxH"
                    ' Beam is the only type that opens the checkbox row; its state becomes HasWall
                    ' in GetCurrentItemSegment.
                    rCDSan.Height = New GridLength(25)
                    rCheckBox.Height = New GridLength(25)
                    rCDDay.Height = New GridLength(25)
                ElseIf tp = Mat_Bang_Dam.ItemSegmentType.SanBT Then
                    lbCaoDo.Content = "Cao Độ"
                    tbKTKhac.Content = "BxH"
                    ' SanBT hides the size row but shows the slab row, whose value goes to T.
                    rBxH.Height = New GridLength(0)
                    rCDDay.Height = New GridLength(25)
                    rCDSan.Height = New GridLength(25)
                ElseIf tp = Mat_Bang_Dam.ItemSegmentType.Melronia Then
                    tbKTKhac.Content = "BxH"
                    rOffset.Height = New GridLength(25)
                    rCDDay.Height = New GridLength(0)
                ElseIf tp = Mat_Bang_Dam.ItemSegmentType.Floor OrElse tp = Mat_Bang_Dam.ItemSegmentType.Ceiling OrElse tp = Mat_Bang_Dam.ItemSegmentType.Hole Then
                    rBxH.Height = New GridLength(0)
                    rCDDay.Height = New GridLength(0)
                End If
            End If
        End If
        Return False
    End Function


    ''' <summary>
    ''' Fills the form from an existing segment so it can be edited and re-synced. It also writes
    ''' back into the passed object: Name may be cleared and L is recomputed. Segments that have a
    ''' BlockReference leave the form unchanged.
    ''' </summary>
    Public Sub ReadSteel(steel As Mat_Bang_Dam.ItemSegment)
        CurrentItemSegment = steel
        If String.IsNullOrEmpty(steel.Name) Then steel.Name = ""

        If steel.BlockReference IsNot Nothing Then
            If steel.ItemSegmentType = Mat_Bang_Dam.ItemSegmentType.Door OrElse steel.ItemSegmentType = Mat_Bang_Dam.ItemSegmentType.Window Then
            End If
        Else
            ' Only types that have a label (index below OtherObjects.Count) are shown; Elevator
            ' and Other are skipped.
            If ItemTypes.Contains(steel.ItemSegmentType) AndAlso ItemTypes.IndexOf(steel.ItemSegmentType) < OtherObjects.Count Then
                lbLoaiKhac.Text = OtherObjects(ItemTypes.IndexOf(steel.ItemSegmentType))

                ' A name equal to the type label is treated as no custom name and cleared.
                If mdl_MongDonNew.Eq(lbLoaiKhac.Text, steel.Name) Then steel.Name = ""
                lbTenCKKhac.Text = steel.Name
                ' tbRongKhac is assigned several times; the last matching assignment wins. The
                ' order below sets a default, then type-specific overrides.
                tbRongKhac.Text = steel.GetBxH

                tbTiento.Text = steel.Prefix
                ' L is the plan distance P01–P02 rounded to a whole number, e.g. 2400.4 becomes
                ' 2400; with H = 3000 the default text becomes "2400*3000".
                steel.L = Math.Round(steel.P01.Dist2d(steel.P02))
                tbRongKhac.Text = steel.L.ToString("0.##") & "*" & steel.H.ToString("0.##")

                If steel.ItemSegmentType = Mat_Bang_Dam.ItemSegmentType.Wall OrElse steel.ItemSegmentType = Mat_Bang_Dam.ItemSegmentType.OutsideWall Then
                    tbRongKhac.Text = steel.GetBxH
                End If
                If steel.ItemSegmentType = Mat_Bang_Dam.ItemSegmentType.Column Then
                    tbRongKhac.Text = steel.H.ToString("0.##")
                End If
                If steel.ItemSegmentType = Mat_Bang_Dam.ItemSegmentType.Beam Then
                    tbCDSan.Text = steel.T.ToString("0.##")
                End If
                If steel.ItemSegmentType = Mat_Bang_Dam.ItemSegmentType.SanBT Then
                    tbCDSan.Text = steel.T.ToString("0.##")
                End If


                If steel.ItemSegmentType = Mat_Bang_Dam.ItemSegmentType.Beam OrElse steel.ItemSegmentType = Mat_Bang_Dam.ItemSegmentType.Melronia Then
                    tbRongKhac.Text = steel.GetBxH
                End If
                If steel.ItemSegmentType = Mat_Bang_Dam.ItemSegmentType.Beam Then cbHasWall.IsChecked = steel.HasWall

                ' The base level box always ends up holding E, whatever the type.
                tbH0Khac.Text = steel.E.ToString("0.##")
            End If

        End If

    End Sub

    ''' <summary>
    ''' If Kiem_Tra_Ban_Quyen99 returns False, the Active_main dialog is shown and nothing else
    ''' runs. Otherwise the handler asks the user to select objects, builds the wall quantity
    ''' summary, and exports it as a table when it has rows.
    ''' </summary>
    Private Sub bThongKeDam_Click(sender As Object, e As RoutedEventArgs)
        Dim active_m As New Active_main
        If active_m.Kiem_Tra_Ban_Quyen99() = False Then
            Autodesk.AutoCAD.ApplicationServices.Application.ShowModalDialog(active_m)
            Return
        End If
        Dim ed = Curs.Editor
        Dim sset = Mat_Bang_Dam.EDs.Select(ed, 0, "*")
        If sset.Count = 0 Then Return
        Using Curs.Document.LockDocument()
            ' Called inside the lock so any drawing changes it makes happen in a locked document.
            mdl_setup_sxcad.Khoi_Tao_sxcad()
            Dim f As FloorSumary = vallavan.Mat_Bang_Tuong.TinhKLTuongExts.TongHopKLTuong(sset, False)
            If f.Count > 0 Then ExportKLTuong.ExportTable(f)
        End Using

    End Sub

    ''' <summary>
    ''' Queues the command rather than running it, so it starts after the palette event returns.
    ''' </summary>
    Private Sub ve_truc_mat_bang_Click(sender As Object, e As RoutedEventArgs)
        Dim docs As DocumentCollection = Core.Application.DocumentManager
        Dim acDoc As Document = docs.MdiActiveDocument
        If acDoc Is Nothing Then Return
        Dim strCmd As String = "_.MBKC_VALLAVAN "
        acDoc.SendStringToExecute(strCmd, False, False, False)
    End Sub
    ''' <summary>
    ''' Shared across all instances of this control: it is the index into viewIsos for the next
    ''' ISOVIEWChange click.
    ''' </summary>
    Private Shared i As Integer = 0
    Private Shared viewIsos As New List(Of String) From {"_-view _SEiso ", "_-view _SWiso ", "_-view _NEiso ", "_-view _NWiso "}
    ''' <summary>
    ''' Uses the pickfirst selection if there is one. Otherwise it selects all 3D solids and lines
    ''' tagged with the listed XData app names (-3 and 1001 are the XData marker and app-name DXF
    ''' codes) and makes them implied. It then switches to the southwest isometric view with the
    ''' current visual style.
    ''' </summary>
    Private Sub ISOVIEW_Click(sender As Object, e As RoutedEventArgs)
        Dim ed As Editor = Curs.Editor
        Dim psr As PromptSelectionResult = ed.SelectImplied()
        Dim allobjs As New List(Of ObjectId)
        Dim ids As New List(Of ObjectId)
        If psr.Status = PromptStatus.OK Then
            allobjs = psr.Value.GetObjectIds().ToList()
        Else
            ids = vallavan.Mat_Bang_Dam.EDs.SelectAll(ed,
                                                       0, "3DSOLID,*LINE",
                                                       -3, 1001, "MIVELIA.MBD.ColumnInfor.3DSOLID,MIVELIA.MBD.ColumnInfor.3DLINE")
            If ids.Any() Then
                ' Making the ids implied lets the queued zoom operate on these objects.
                ids.SetImpiled()
            End If

        End If

        EDs.RunCmdAsync(Me, "_-view _SWiso _vscurrent _e _Zoom _o _p  ")
        ' Resets the cycle so the next change click starts at the first entry of viewIsos.
        i = 0
    End Sub
    ''' <summary>
    ''' Steps through the four iso views in order. With i = 0, Increment returns 1 and leaves i = 1,
    ''' so i - 1 is 0 and Min gives index 0 (SEiso). The following clicks give indexes 1, 2 and 3.
    ''' When i reaches 4, the guard resets it and the cycle starts over.
    ''' </summary>
    Private Sub ISOVIEWChange_Click(sender As Object, e As RoutedEventArgs)
        If i > 3 Then i = 0
        EDs.RunCmdAsync(Me, viewIsos(Math.Min(System.Threading.Interlocked.Increment(i), i - 1)))
    End Sub

    Private Sub TOPVIEW_Click(sender As Object, e As RoutedEventArgs)
        EDs.RunCmdAsync(Me, "_-view _TOP _vscurrent _2d ")
    End Sub

    Private Sub bMake3d_Click(sender As Object, e As RoutedEventArgs)
        PRCMakeMBW3d()
    End Sub

    Private Sub cb_PRCDel3dcmd_Click(sender As Object, e As RoutedEventArgs)
        Del3d_MBW_Solid()

    End Sub

    ''' <summary>
    ''' Defaults the type to the first label when none is chosen, then builds the segment from the
    ''' form and inserts it. The document lock is needed because the palette runs outside a command
    ''' context.
    ''' </summary>
    Private Sub bInsertOther_Click(sender As Object, e As RoutedEventArgs)
        If String.IsNullOrEmpty(lbLoaiKhac.Text) Then lbLoaiKhac.SelectedIndex = 0
        Using EDs.DOC().LockDocument()
            Dim o = GetCurrentItemSegment(Mat_Bang_Dam.ItemSegmentType.Other)
            If o IsNot Nothing Then
                o.ChenCuaMatBang(False, True, False)
            End If

        End Using
    End Sub

    ''' <summary>
    ''' Only Other builds a segment; Door and Window return Nothing, as does any other value. The
    ''' built segment's real type comes from the combo box's selected index, not from tp.
    ''' </summary>
    Public Function GetCurrentItemSegment(tp As Mat_Bang_Dam.ItemSegmentType) As Mat_Bang_Dam.ItemSegment
        Select Case tp
            Case Mat_Bang_Dam.ItemSegmentType.Door
                Return Nothing
            Case Mat_Bang_Dam.ItemSegmentType.Window
                Return Nothing
            Case Mat_Bang_Dam.ItemSegmentType.Other
                ' An empty size box is filled with "900x900" so a default size is always
                ' available.
                If String.IsNullOrEmpty(tbRongKhac.Text) Then tbRongKhac.Text = "900x900"
                Dim l As List(Of Double) = tbRongKhac.Text.SplitToDouble
                If l Is Nothing Then Return Nothing
                ' B is the first number and H the last; a single number gives B = H. A width below
                ' 1 (including 0 from an empty list) becomes 900, while H can remain 0.
                Dim w = l.FirstOrDefault()
                If w < 1 Then
                    w = 900

                End If
                Dim it2 = New Mat_Bang_Dam.ItemSegment With {.BlockName = "sxCad.MBT.Other." & lbLoaiKhac.Text, .Name = lbTenCKKhac.Text, .B = w, .H = l.LastOrDefault, .E = mdl_MatBangLuoi.ToDouble(tbH0Khac.Text, 0), .ItemSegmentType = Mat_Bang_Dam.ItemSegmentType.Other}
                ' Uses SelectedIndex directly against ItemTypes, relying on the label and type
                ' lists staying aligned.
                it2.ItemSegmentType = ItemTypes(lbLoaiKhac.SelectedIndex)
                it2.Prefix = If(String.IsNullOrEmpty(tbTiento.Text), vallavan.Mat_Bang_Tuong.GroupAndNameExts.GetPrefix(it2.ItemSegmentType), tbTiento.Text)
                ' Door, Melronia, Layer and Floor force base level E to 0, whatever is typed in
                ' tbH0Khac.
                If it2.ItemSegmentType = Mat_Bang_Dam.ItemSegmentType.Door Then it2.E = 0

                ' Only Beam and SanBT take the slab value into T, matching the rows opened for
                ' them in the selection handler.
                If it2.ItemSegmentType = Mat_Bang_Dam.ItemSegmentType.Beam OrElse it2.ItemSegmentType = Mat_Bang_Dam.ItemSegmentType.SanBT Then it2.T = mdl_MatBangLuoi.ToDouble(tbCDSan.Text, 0)

                If it2.ItemSegmentType = Mat_Bang_Dam.ItemSegmentType.Beam Then it2.HasWall = cbHasWall.IsChecked

                If it2.ItemSegmentType = Mat_Bang_Dam.ItemSegmentType.Melronia Then it2.E = 0
                If it2.ItemSegmentType = Mat_Bang_Dam.ItemSegmentType.Layer Then it2.E = 0
                If it2.ItemSegmentType = Mat_Bang_Dam.ItemSegmentType.Floor Then it2.E = 0
                Return it2
        End Select
        Return Nothing
    End Function
    ''' <summary>
    ''' After the Kiem_Tra_Ban_Quyen99 gate, applies the given segment to the entities in
    ''' ItemSelectedSet; a Nothing segment is ignored.
    ''' </summary>
    Public Sub Sync(its As Mat_Bang_Dam.ItemSegment)
        Dim active_m As New Active_main
        If active_m.Kiem_Tra_Ban_Quyen99() = False Then
            Autodesk.AutoCAD.ApplicationServices.Application.ShowModalDialog(active_m)
            Return
        End If
        If its IsNot Nothing Then

            vallavan.Mat_Bang_Tuong.SyncDoorExts.Sync(its, ItemSelectedSet)
        End If

    End Sub

    Private Sub bDrawColumn_Click(sender As Object, e As RoutedEventArgs)
        Dim active_m As New Active_main
        If active_m.Kiem_Tra_Ban_Quyen99() = False Then
            Autodesk.AutoCAD.ApplicationServices.Application.ShowModalDialog(active_m)
            Return
        End If
        Dim acDoc As Document = EDs.DOC()
        ' The command is queued with wrapUpInactiveDoc set to True, unlike the view commands in
        ' this class.
        acDoc.SendStringToExecute("SXCAD_WPL ", False, True, False)

    End Sub

    Public Sub bDrawRectangle_Click(sender As Object, e As RoutedEventArgs)
        Dim active_m As New Active_main
        If active_m.Kiem_Tra_Ban_Quyen99() = False Then
            Autodesk.AutoCAD.ApplicationServices.Application.ShowModalDialog(active_m)
            Return
        End If
        Dim acDoc As Document = EDs.DOC()
        acDoc.SendStringToExecute("SXCAD_WREC ", False, True, False)
    End Sub


    Private Sub bConvertColumn_Click(sender As Object, e As RoutedEventArgs)
        Dim active_m As New Active_main
        If active_m.Kiem_Tra_Ban_Quyen99() = False Then
            Autodesk.AutoCAD.ApplicationServices.Application.ShowModalDialog(active_m)
            Return
        End If
        Dim acDoc As Document = EDs.DOC()
        acDoc.SendStringToExecute("SXCAD_WCVT ", False, True, False)

    End Sub

    ''' <summary>
    ''' Selects dimensions, line-like entities and block inserts and passes them to DimKTTuong. This
    ''' handler and bDimTrucTuong_Click differ only in the second argument, True here and False
    ''' there.
    ''' </summary>
    Private Sub bDimMBTuong_Click(sender As Object, e As RoutedEventArgs)
        Dim ed = Curs.Editor
        Dim sset = Mat_Bang_Dam.EDs.Select(ed, 0, "*dim*,*line,insert")
        If sset.Count = 0 Then Return
        Using Curs.Document.LockDocument()

            vallavan.Mat_Bang_Tuong.DimKhoangCachVoids.DimKTTuong(sset, True, True)
        End Using
    End Sub

    Private Sub bDimTrucTuong_Click(sender As Object, e As RoutedEventArgs)
        Dim active_m As New Active_main
        If active_m.Kiem_Tra_Ban_Quyen99() = False Then
            Autodesk.AutoCAD.ApplicationServices.Application.ShowModalDialog(active_m)
            Return
        End If
        Dim ed = Curs.Editor
        Dim sset = Mat_Bang_Dam.EDs.Select(ed, 0, "*dim*,*line,insert")
        If sset.Count = 0 Then Return
        Using Curs.Document.LockDocument()

            vallavan.Mat_Bang_Tuong.DimKhoangCachVoids.DimKTTuong(sset, False, True)
        End Using
    End Sub

    ''' <summary>
    ''' Same selection and summary as bThongKeDam_Click, but the result is shown in the
    ''' frm_Tuong_Khoi_Luong dialog instead of being exported, and only when it has rows.
    ''' </summary>
    Private Sub bTHDTMBTuong_Click(sender As Object, e As RoutedEventArgs)
        Dim active_m As New Active_main
        If active_m.Kiem_Tra_Ban_Quyen99() = False Then
            Autodesk.AutoCAD.ApplicationServices.Application.ShowModalDialog(active_m)
            Return
        End If
        Dim ed = Curs.Editor
        Dim sset = Mat_Bang_Dam.EDs.Select(ed, 0, "*dim*,*line,INSERT")
        If sset.Count = 0 Then Return
        Using Curs.Document.LockDocument()

            Dim f As FloorSumary = vallavan.Mat_Bang_Tuong.TinhKLTuongExts.TongHopKLTuong(sset, False)
            If f.Count > 0 Then
                Dim frm As New frm_Tuong_Khoi_Luong
                frm.Lay_khoi_luong_MB(f)
                Autodesk.AutoCAD.ApplicationServices.Application.ShowModalDialog(frm)

            End If

        End Using

    End Sub

    ''' <summary>
    ''' Rewrites the entities in ItemSelectedSet to match the form. Columns and every type except
    ''' Wall go through ConvertPline. Wall builds a WallInfor from name, B and H formatted to two
    ''' decimals and uses ConvertWallPline. OutsideWall is not equal to Wall, so it takes the
    ''' ConvertPline branch.
    ''' </summary>
    Private Sub bSyncOther_Click(sender As Object, e As RoutedEventArgs)
        Dim active_m As New Active_main
        If active_m.Kiem_Tra_Ban_Quyen99() = False Then
            Autodesk.AutoCAD.ApplicationServices.Application.ShowModalDialog(active_m)
            Return
        End If
        If String.IsNullOrEmpty(lbLoaiKhac.Text) OrElse ItemSelectedSet.Count = 0 Then Return
        Using EDs.DOC().LockDocument()

            Dim tp As Mat_Bang_Dam.ItemSegmentType = GetCurrentType()
            Dim itOther As Mat_Bang_Dam.ItemSegment = GetCurrentItemSegment(Mat_Bang_Dam.ItemSegmentType.Other)

            If tp = Mat_Bang_Dam.ItemSegmentType.Column Then
                If itOther IsNot Nothing Then
                    itOther.ItemSegmentType = ItemTypes(lbLoaiKhac.SelectedIndex)
                    vallavan.Mat_Bang_Tuong.DrawMBWOffsets.ConvertPline(itOther, ItemSelectedSet, True)
                End If
                ' The Return only exits the Column branch early; it still passes through End
                ' Using, so the lock is released.
                Return
            ElseIf tp = Mat_Bang_Dam.ItemSegmentType.Wall AndAlso itOther IsNot Nothing Then
                Dim col As WallInfor = WallInfor.ReadColumn(lbTenCKKhac.Text, itOther.B.ToString("0.00"), itOther.H.ToString("0.00"), "")
                col.Name = itOther.Name
                col.Prefix = itOther.Prefix
                vallavan.Mat_Bang_Tuong.DrawMBWOffsets.ConvertWallPline(col, ItemSelectedSet)
            Else
                If itOther IsNot Nothing Then
                    itOther.ItemSegmentType = ItemTypes(lbLoaiKhac.SelectedIndex)
                    vallavan.Mat_Bang_Tuong.DrawMBWOffsets.ConvertPline(itOther, ItemSelectedSet, True)
                End If
            End If

        End Using
    End Sub
    Private Sub bCopyItems_Click(sender As Object, e As RoutedEventArgs)
        Dim ed = EDs.ED()
        ' Selects only entities carrying one of the four XData app names, makes them the pickfirst
        ' set, and queues Copy so the copy starts on them without a new prompt.
        Dim ids = vallavan.Mat_Bang_Dam.EDs.Select(ed, 0, "*", -3, 1001, String.Join(",", "vallaVan.MBT.BEA", "vallaVan.MBT.BEA.MIA", "sxCAD.ItemSegment", "MIVELIA.VHH.COL"))
        If ids.Count = 0 Then Return
        ids.SetImpiled()

        Dim docs As DocumentCollection = Core.Application.DocumentManager
        Dim acDoc As Document = docs.MdiActiveDocument
        If acDoc Is Nothing Then Return
        Dim strCmd As String = "_.Copy "
        acDoc.SendStringToExecute(strCmd, False, False, False)

    End Sub

    ''' <summary>
    ''' Builds a simplified plan copy of the selection. Walls become outline rectangles with gaps at
    ''' doors, windows become rectangles with a center line, and nearby texts, columns and other
    ''' items are cloned. The new entities are then handed to Move.
    ''' </summary>
    Private Sub bCopyAsRect_Click(sender As Object, e As RoutedEventArgs)
        Dim ed = Curs.Editor
        Dim ids = vallavan.Mat_Bang_Dam.EDs.Select(ed, 0, "*")
        If ids.Count = 0 Then Return
        Dim newids As List(Of ObjectId) = New List(Of ObjectId)
        Using EDs.DOC().LockDocument()
            Dim acDB As Database = Curs.Database

            ' Start the transaction
            Using acTrans As Transaction = Curs.Start(Nothing)

                ' Open the current space for write
                Dim acBlkTblRec As BlockTableRecord
                acBlkTblRec = TryCast(acTrans.GetObject(acDB.CurrentSpaceId, OpenMode.ForWrite), BlockTableRecord)


                Dim lstTuongs As List(Of Tuple(Of Curve, WallInfor)) = New List(Of Tuple(Of Curve, WallInfor))
                Dim lstCuaDis As List(Of Tuple(Of Curve, ItemSegment)) = New List(Of Tuple(Of Curve, ItemSegment))
                Dim lstCuaSos As List(Of Tuple(Of Curve, ItemSegment)) = New List(Of Tuple(Of Curve, ItemSegment))
                Dim listColumns As List(Of Curve) = New List(Of Curve)
                Dim otherItems As List(Of Tuple(Of Curve, ItemSegment)) = New List(Of Tuple(Of Curve, ItemSegment))
                Dim Others As List(Of Entity) = New List(Of Entity)
                For Each id As ObjectId In ids
                    Dim obj As Entity = TryCast(acTrans.GetObject(id, OpenMode.ForRead), Entity)
                    If obj Is Nothing Then Continue For
                    Dim pl As Curve = TryCast(obj, Curve)
                    ' Curves shorter than 10 drawing units are ignored, as is any non-curve entity
                    ' that is not text, mtext or a dimension.
                    If pl IsNot Nothing AndAlso pl.Length >= 10 Then
                        ' Classification order matters: a curve with the wall XData counts as a
                        ' wall even if it also has column or segment data.
                        If pl.GetXDataForApplication("vallaVan.MBT.BEA") IsNot Nothing Then
                            lstTuongs.Add(Tuple.Create(pl, WallInfor.ReadFrom(pl)))
                        ElseIf pl.GetXDataForApplication("MIVELIA.VHH.COL") IsNot Nothing Then
                            listColumns.Add(pl)
                        Else
                            If pl.GetXDataForApplication("sxCAD.ItemSegment") IsNot Nothing Then
                                Dim item As ItemSegment = ItemSegment.ReadFrom(pl)
                                Select Case item.ItemSegmentType
                                    Case Mat_Bang_Dam.ItemSegmentType.Door
                                        lstCuaDis.Add(Tuple.Create(pl, item))
                                    Case Mat_Bang_Dam.ItemSegmentType.Window
                                        lstCuaSos.Add(Tuple.Create(pl, item))
                                    Case Else
                                        otherItems.Add(Tuple.Create(pl, item))
                                End Select
                            End If
                        End If
                    Else
                        If TypeOf obj Is DBText OrElse
                                TypeOf obj Is MText OrElse TypeOf obj Is Dimension Then
                            Others.Add(obj)
                        End If
                    End If

                Next

                For Each wallItem As Tuple(Of Curve, WallInfor) In lstTuongs
                    ' A wall with thickness below 1 produces no outline.
                    If wallItem.Item2.B < 1 Then Continue For

                    ' Half the thickness is offset to each side, so a 200 wall yields a 200-wide
                    ' rectangle centered on its axis.
                    Dim bigoffset = wallItem.Item2.B * 0.5

                    Dim strings As List(Of Curve) = wallItem.Item1.Explode().ToList(Of Curve)(Nothing)
                    For Each seg As Curve In strings
                        If seg.Length < 10 Then Continue For
                        ' A door belongs to this segment when its midpoint lies within 0.6 ×
                        ' thickness of it, e.g. within 120 for a 200 wall. Wall segments are only
                        ' broken at doors, not at windows.
                        Dim its = lstCuaDis.Where(Function(d) TimGiaoCat.MinDist(d.Item1.MidPoint, seg, False) < wallItem.Item2.B * 0.6).ToList
                        If its.Count = 0 Then
                            Dim plNew As Polyline = WallInforExtensions.RecOffset(seg.StartPoint, seg.EndPoint, bigoffset, bigoffset)
                            If plNew IsNot Nothing Then
                                plNew.ConstantWidth = 0
                                Tbls.SetLayer(plNew, wallItem.Item1.Layer)
                                newids.Add(plNew.ToDatabase(acTrans, acBlkTblRec))
                            End If


                        Else
                            Dim points As List(Of Point3d) = New List(Of Point3d)
                            For Each it In its
                                ' The door's end points are projected onto the segment to give the
                                ' break positions.
                                points.Add(seg.GetClosestPointTo(it.Item1.StartPoint, False))
                                points.Add(seg.GetClosestPointTo(it.Item1.EndPoint, False))
                            Next
                            Dim strs As List(Of Curve) = seg.BreakByPoints(points)
                            ' If the break yields nothing, the whole segment is used as a single
                            ' piece.
                            If strs Is Nothing OrElse strs.Count = 0 Then strs = New List(Of Curve) From {seg}
                            For Each stpl As Curve In strs
                                If stpl.Length < 10 Then Continue For
                                Dim mid = stpl.MidPoint
                                ' A piece is dropped, leaving the opening, when its midpoint is
                                ' within max(50, 0.4 × door length) of a door. For a 900 door that
                                ' distance is 360.
                                If Not its.Any(Function(d) TimGiaoCat.MinDist(mid, d.Item1, False) < Math.Max(50, d.Item1.Length * 0.4)) Then
                                    Dim plNew As Polyline = WallInforExtensions.RecOffset(stpl.StartPoint, stpl.EndPoint, bigoffset, bigoffset)
                                    If plNew IsNot Nothing Then
                                        plNew.ConstantWidth = 0
                                        Tbls.SetLayer(plNew, wallItem.Item1.Layer)
                                        newids.Add(plNew.ToDatabase(acTrans, acBlkTblRec))
                                    End If


                                End If
                            Next
                        End If
                    Next

                Next
                For Each cuado As Tuple(Of Curve, ItemSegment) In lstCuaSos

                    Dim linecua = cuado.Item1
                    Dim it = cuado.Item2
                    ' The window depth defaults to 110 and is replaced by the thickness of the
                    ' first wall whose axis is within 0.6 × its thickness of the window midpoint.
                    Dim mdepth As Double = 110
                    For Each wallItem As Tuple(Of Curve, WallInfor) In lstTuongs
                        If wallItem.Item1 Is Nothing Then Continue For
                        Dim dist = TimGiaoCat.MinDist(linecua.MidPoint, wallItem.Item1, False)
                        If dist < wallItem.Item2.B * 0.6 Then
                            mdepth = wallItem.Item2.B
                            Exit For
                        End If
                    Next
                    Dim bigoffset = mdepth * 0.5

                    Dim plNew As Polyline = WallInforExtensions.RecOffset(linecua.StartPoint, linecua.EndPoint, bigoffset, bigoffset)
                    If plNew IsNot Nothing Then
                        plNew.ConstantWidth = 0
                        Tbls.SetLayer(plNew, linecua.Layer)
                        newids.Add(plNew.ToDatabase(acTrans, acBlkTblRec))
                    End If


                    Dim midLine = New Line(linecua.StartPoint, linecua.EndPoint)
                    Tbls.SetLayer(midLine, linecua.Layer)
                    ' Color index 256 is ByLayer, so the line takes the layer color set just
                    ' above.
                    midLine.ColorIndex = 256
                    newids.Add(midLine.ToDatabase(acTrans, acBlkTblRec))
                    For Each a In Others
                        If a.Bounds.HasValue Then
                            ' Texts and dimensions whose bounds center lies within max(200, depth)
                            ' of the window line are cloned with it. Entities without bounds are
                            ' skipped.
                            If TimGiaoCat.MinDist(a.MiddleCenter(), linecua, False) < Math.Max(200, mdepth) Then
                                Dim newa = TryCast(a.Clone(), Entity)
                                If newa IsNot Nothing Then newids.Add(newa.ToDatabase(acTrans, acBlkTblRec))

                            End If

                        End If
                    Next
                Next

                ' Doors get no rectangle of their own, since the wall gap already shows them; only
                ' their nearby annotation is copied, using the same depth lookup as windows.
                For Each cuado As Tuple(Of Curve, ItemSegment) In lstCuaDis

                    Dim linecua = cuado.Item1
                    Dim mdepth As Double = 110
                    For Each wallItem As Tuple(Of Curve, WallInfor) In lstTuongs
                        If wallItem.Item1 Is Nothing Then Continue For
                        Dim dist = TimGiaoCat.MinDist(linecua.MidPoint, wallItem.Item1, False)
                        If dist < wallItem.Item2.B * 0.6 Then
                            mdepth = wallItem.Item2.B
                            Exit For
                        End If
                    Next

                    For Each a In Others
                        If a.Bounds.HasValue Then
                            If TimGiaoCat.MinDist(a.MiddleCenter(), linecua, False) < Math.Max(200, mdepth) Then
                                Dim newa = TryCast(a.Clone(), Entity)
                                If newa IsNot Nothing Then newids.Add(newa.ToDatabase(acTrans, acBlkTblRec))

                            End If

                        End If
                    Next
                Next

                ' Columns are cloned unchanged, keeping their own width and layer.
                For Each colu In listColumns
                    Dim newa = TryCast(colu.Clone(), Entity)
                    If newa IsNot Nothing Then newids.Add(newa.ToDatabase(acTrans, acBlkTblRec))
                Next

                For Each obItem In otherItems
                    Dim linecua = obItem.Item1
                    Dim it = obItem.Item2

                    ' Beams and Melronia are cloned only when they are polylines, with width
                    ' cleared. The other types accept any curve and clear the width only if it is
                    ' a polyline.
                    If it.ItemSegmentType = Mat_Bang_Dam.ItemSegmentType.Beam OrElse it.ItemSegmentType = Mat_Bang_Dam.ItemSegmentType.Melronia Then
                        Dim newa = TryCast(linecua.Clone(), Polyline)
                        If newa IsNot Nothing Then
                            newa.ConstantWidth = 0
                            Tbls.SetLayer(newa, linecua.Layer)

                            newids.Add(newa.ToDatabase(acTrans, acBlkTblRec))
                        End If
                    Else
                        Dim newa = TryCast(linecua.Clone(), Curve)

                        If newa IsNot Nothing Then
                            Dim p As Polyline = TryCast(newa, Polyline)
                            If p IsNot Nothing Then p.ConstantWidth = 0
                            Tbls.SetLayer(newa, linecua.Layer)
                            newids.Add(newa.ToDatabase(acTrans, acBlkTblRec))
                        End If
                    End If

                Next


                ' Save the new object to the database
                acTrans.Commit()
            End Using
        End Using
        ' Setting the new ids as pickfirst before queuing Move makes Move act on exactly the
        ' created copies.
        If newids.Count > 0 Then
            newids.SetImpiled()
            Dim docs As DocumentCollection = Core.Application.DocumentManager
            Dim acDoc As Document = docs.MdiActiveDocument
            If acDoc IsNot Nothing Then acDoc.SendStringToExecute("_.Move ", False, False, False)

        End If
    End Sub

    ''' <summary>
    ''' Fills defaults for the section name and height boxes, then stores the name and a text height
    ''' in shared MyCommands fields for the queued section command. The height is 1.5 × the
    ''' tbChieuCaoText value on the wall palette (e.g. 250 gives 375), with 0.001 when that value
    ''' yields 0.
    ''' </summary>
    Private Sub BDrawMC_OnClick(sender As Object, e As RoutedEventArgs)
        If String.IsNullOrEmpty(tbChieuCaoMC.Text) Then tbChieuCaoMC.Text = "150"
        If String.IsNullOrEmpty(txtMC.Text) Then txtMC.Text = "1"
        vallavan.Mat_Bang_Tuong.MyCommands.SectionName = txtMC.Text

        vallavan.Mat_Bang_Tuong.MyCommands.SectionTextHeight = Math.Max(Mat_Bang_Dam.Maths.CDouble(vallavan.Mat_Bang_Tuong.MyCommands._TaoTuongWPF.tbChieuCaoText.Text, 0) * 1.5, 0.001)
        ' Mirrors the section name into the wall palette so both palettes show the same value.
        vallavan.Mat_Bang_Tuong.MyCommands._TaoTuongWPF.txtMC.Text = txtMC.Text

        Dim docs As DocumentCollection = Core.Application.DocumentManager
        Dim acDoc As Document = docs.MdiActiveDocument
        If acDoc Is Nothing Then Return
        Dim strCmd As String = "_.WSEC_SXCAD "
        acDoc.SendStringToExecute(strCmd, False, False, False)

    End Sub

    ''' <summary>
    ''' With a pickfirst selection whose first object's class name contains "Text", shows the
    ''' selected objects; a non-text first object does nothing. Without a selection it calls LayOn.
    ''' </summary>
    Private Sub BShowInfor_OnClick(sender As Object, e As RoutedEventArgs)
        Dim ed = EDs.ED()
        Dim idsTextTuong As New List(Of ObjectId)
        Dim psr As PromptSelectionResult = ed.SelectImplied()
        If psr.Status = PromptStatus.OK Then
            idsTextTuong = psr.Value.GetObjectIds().ToList()
            If idsTextTuong.Count > 0 Then
                If idsTextTuong(0).ObjectClass.Name.Contains("Text") Then vallavan.Mat_Bang_Tuong.ShowHideItemsMdls.ShowObjects(idsTextTuong)
            End If

        Else
            vallavan.Mat_Bang_Tuong.ShowHideItemsMdls.LayOn()
        End If

    End Sub
    ''' <summary>
    ''' With a pickfirst selection, passes it to LayOff regardless of entity type; otherwise calls
    ''' HideObjects.
    ''' </summary>
    Private Sub BHideInfor_OnClick(sender As Object, e As RoutedEventArgs)
        Dim ed = EDs.ED()
        Dim idsTextTuong As New List(Of ObjectId)
        Dim psr As PromptSelectionResult = ed.SelectImplied()
        If psr.Status = PromptStatus.OK Then
            idsTextTuong = psr.Value.GetObjectIds().ToList()
            If idsTextTuong.Count > 0 Then
                vallavan.Mat_Bang_Tuong.ShowHideItemsMdls.LayOff(idsTextTuong)
            End If

        Else
            vallavan.Mat_Bang_Tuong.ShowHideItemsMdls.HideObjects()
        End If
    End Sub

End Class

' Handles the controls of a WPF panel hosted in AutoCAD that draws, converts, dimensions and
' summarises wall plans and inserts or updates door and window blocks. Most buttons read text from
' the panel, build a WallInfor or ItemSegment from it, and pass it to module code such as
' DrawMBWOffsets, InsertDoorExts, SyncDoorExts or WSyncs. Other buttons queue AutoCAD commands
' through SendStringToExecute or EDs.RunCmdAsync. Many actions first create an Active_main and,
' when Kiem_Tra_Ban_Quyen99 is False, show it modally and stop. Door and window sizes are stored
' per type in VB registry settings under "sxCAD" and this class's type name, keyed by the selected
' type text.
Imports System.Collections.Generic
Imports System.Linq
Imports System.Runtime.InteropServices.Marshal
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.ApplicationServices.Core
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.DatabaseServices.Filters
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.EditorInput
Imports System.Windows.Controls

Imports sxcad.Mat_Bang_ThongTinDam
Imports vallavan.Mat_Bang_Dam
Imports vallavan.Mat_Bang_Tuong
Imports Autodesk.AutoCAD.Windows
Imports System.Windows
Imports AcadApp = Autodesk.AutoCAD.ApplicationServices.Application

Public Class TaoTuongWPF
    ''' <summary>
    ''' Sync() does nothing while SelectedSet is empty. ItemSelectedSet is the list handed to
    ''' SyncDoorExts.Sync for door and window updates.
    ''' </summary>
    Public SelectedSet As New List(Of ObjectId)
    Public ItemSelectedSet As New List(Of ObjectId)

    Public CurrentWallInfor As WallInfor
    Public CurrentItemSegment As ItemSegment
    ''' <summary>
    ''' UserControl_Loaded binds Widths as the items of both lbSectionKhac and SectionX, so the two
    ''' lists offer the same values.
    ''' </summary>
    Public Widths As New List(Of Double) From {100, 150, 200, 220, 300}
    Public Heights As New List(Of String) From {"3000", "3300", "3600", "3900", "4200"}
    Public WWalls As New List(Of String) From {"100x3600", "200x3600", "110x3600", "220x3600"}
    ''' <summary>
    ''' WCuaDi supplies the items of tbRongCuaDi, and CuaDi supplies lbLoaiCuaDi.
    ''' </summary>
    Public WCuaDi As New List(Of String) From {"1800", "2000", "2200"}
    Public HCua As New List(Of String) From {"1800", "2000", "2200"}
    Public CuaDi As New List(Of String) From {"Loại 1 cánh", "Loại 2 cánh", "Cửa sổ"}
    ''' <summary>
    ''' Holds the door type last chosen in lbLoaiCuaDi and serves as the prefix of its setting keys.
    ''' While it is empty, the selection handler has nothing to save. LoaiCuaSo plays the same role
    ''' for lbLoaiCuaSo.
    ''' </summary>
    Public Property LoaiCuaDi As String = ""
    Public Property LoaiCuaSo As String = ""
    Public Property LoaiKhac As String = ""


    ''' <summary>
    ''' Binds the item lists, attaches the two type-selection handlers and registers the panel's
    ''' controls for setting persistence. All of it uses the same "sxCAD" application name and
    ''' type-name section, so the stored values share one registry area.
    ''' </summary>
    Private Sub UserControl_Loaded(sender As Object, e As RoutedEventArgs)
        lbSectionKhac.ItemsSource = Widths
        SectionX.ItemsSource = Widths
        lbLoaiCuaDi.ItemsSource = CuaDi
        tbRongCuaDi.ItemsSource = WCuaDi
        ' The order of steps matters: the values of the previous type are saved under its own key
        ' before LoaiCuaDi switches. Reversing the steps would write the old type's sizes under
        ' the new type's key.
        AddHandler lbLoaiCuaDi.SelectionChanged, Function(s, e1)

                                                     If Not String.IsNullOrEmpty(LoaiCuaDi) Then
                                                         SaveSetting("sxCAD", Me.[GetType]().Name, LoaiCuaDi + "." + tbRongCuaDi.Name, tbRongCuaDi.Text)
                                                         SaveSetting("sxCAD", Me.[GetType]().Name, LoaiCuaDi + "." + tbH0CuaDi.Name, tbH0CuaDi.Text)
                                                     End If
                                                     Dim s1 As String = ""
                                                     ' A cleared selection yields an empty string through
                                                     ' If(..., ""). In that case LoaiCuaDi and the text
                                                     ' boxes keep their current values.
                                                     s1 = If(lbLoaiCuaDi.SelectedItem, "").ToString
                                                     If Not String.IsNullOrEmpty(s1) Then
                                                         LoaiCuaDi = s1
                                                         ' GetSetting falls back to the current text, so a
                                                         ' type with nothing stored keeps the values shown.
                                                         ' Example: switching from "Loại 1 cánh" to "Loại 2
                                                         ' cánh" saves "Loại 1 cánh.tbRongCuaDi" and then
                                                         ' reads "Loại 2 cánh.tbRongCuaDi".
                                                         tbRongCuaDi.Text = GetSetting("sxCAD", Me.[GetType]().Name, LoaiCuaDi + "." + tbRongCuaDi.Name, tbRongCuaDi.Text)
                                                         tbH0CuaDi.Text = GetSetting("sxCAD", Me.[GetType]().Name, LoaiCuaDi + "." + tbH0CuaDi.Name, tbH0CuaDi.Text)
                                                     End If
                                                     Return False
                                                 End Function

        ' Mirrors the door handler for windows, using LoaiCuaSo with tbRongCuaSo and tbH0CuaSo.
        AddHandler lbLoaiCuaSo.SelectionChanged, Function(s, e1)
                                                     If Not String.IsNullOrEmpty(LoaiCuaSo) Then
                                                         SaveSetting("sxCAD", Me.[GetType]().Name, LoaiCuaSo + "." + tbRongCuaSo.Name, tbRongCuaSo.Text)
                                                         SaveSetting("sxCAD", Me.[GetType]().Name, LoaiCuaSo + "." + tbH0CuaSo.Name, tbH0CuaSo.Text)
                                                     End If
                                                     Dim s1 As String = ""
                                                     s1 = If(lbLoaiCuaSo.SelectedItem, "").ToString
                                                     If Not String.IsNullOrEmpty(s1) Then
                                                         LoaiCuaSo = s1
                                                         tbRongCuaSo.Text = GetSetting("sxCAD", Me.[GetType]().Name, LoaiCuaSo + "." + tbRongCuaSo.Name, tbRongCuaSo.Text)
                                                         tbH0CuaSo.Text = GetSetting("sxCAD", Me.[GetType]().Name, LoaiCuaSo + "." + tbH0CuaSo.Name, tbH0CuaSo.Text)
                                                     End If
                                                     Return False
                                                 End Function
        ' Passes every control whose value should be remembered to
        ' PaletteUtils.AssignSaveAndGetSettings, using the same application name and section as
        ' the handlers above.
        PaletteUtils.AssignSaveAndGetSettings(New List(Of UIElement) From {tbTienTo, tbChieuCaoTuong, tbTienToKhac, Dx, tbChieuCaoText, SectionX, lbSectionKhac, tbRongCuaDi, tbRongCuaSo, lbLoaiCuaDi, lbLoaiCuaSo, tbH0CuaDi, tbH0CuaSo, txtMC, tbChieuCaoMC}, "sxCAD", Me.GetType().Name)
    End Sub


    ''' <summary>
    ''' Loads a WallInfor into the "Khac" fields and keeps it as CurrentWallInfor. B and H are shown
    ''' with at most two decimals, so 220.5 shows as "220.5" and 200 as "200".
    ''' </summary>
    Public Sub ReadSteel(ByVal steel As WallInfor)
        CurrentWallInfor = steel
        tbTienToKhac.Text = steel.Name
        Dx.Text = steel.Dx
        lbSectionKhac.Text = steel.B.ToString("0.##")
        lbChieuCaoKhac.Text = steel.H.ToString("0.##")
    End Sub

    ''' <summary>
    ''' Fills the door controls only when the segment has a BlockReference and is a Door or Window.
    ''' A Window segment therefore also fills lbLoaiCuaDi, tbRongCuaDi and tbH0CuaDi.
    ''' </summary>
    Public Sub ReadSteel(ByVal steel As ItemSegment)
        CurrentItemSegment = steel
        ' A null name is replaced with "" before it is copied into lbLoaiCuaDi.Text.
        If String.IsNullOrEmpty(steel.Name) Then steel.Name = ""
        If steel.BlockReference IsNot Nothing Then
            If steel.ItemSegmentType = ItemSegmentType.Door OrElse steel.ItemSegmentType = ItemSegmentType.Window Then
                lbLoaiCuaDi.Text = steel.Name
                tbRongCuaDi.Text = steel.GetBxH()
                tbH0CuaDi.Text = steel.E.ToString("0.##")
            End If
        End If
    End Sub


    ''' <summary>
    ''' Builds a WallInfor from the prefix, section and height boxes, clears its Name and hands it
    ''' to DrawMBWOffsets.VeMatbangDam.
    ''' </summary>
    Private Sub bApplyBeam_Click(sender As Object, e As RoutedEventArgs)
        Dim bg As WallInfor = WallInfor.ReadColumn(tbTienTo.Text, SectionX.Text, tbChieuCaoTuong.Text, "")
        bg.Prefix = tbTienTo.Text
        bg.Name = ""
        DrawMBWOffsets.VeMatbangDam(bg)
    End Sub
    ''' <summary>
    ''' Follows the pattern used across this class: if Active_main.Kiem_Tra_Ban_Quyen99 is False,
    ''' the Active_main dialog is shown modally and the action is skipped.
    ''' </summary>
    Private Sub bSyncBeam_Click(sender As Object, e As RoutedEventArgs)
        Dim CadKienMain As New Active_main
        If CadKienMain.Kiem_Tra_Ban_Quyen99 = False Then
            AcadApp.ShowModalDialog(CadKienMain)
            Exit Sub
        Else
            Sync()
        End If
    End Sub


    ''' <summary>
    ''' Runs only when SelectedSet has items and lbSectionKhac holds at least one number above 1. It
    ''' then builds a WallInfor from the "Khac" fields and passes it to WSyncs.MCRSync.
    ''' </summary>
    Public Sub Sync()
        Dim ls As List(Of Double) = lbSectionKhac.Text.SplitToDouble()
        If SelectedSet.Count > 0 AndAlso ls.Where(Function(x) x > 1).Count >= 1 Then
            ' B comes from Maths.CDouble on the whole lbSectionKhac text, and the fallback is 0
            ' when that text does not convert.
            Dim c As WallInfor = New WallInfor() With {.Name = tbTienToKhac.Text, .H = Maths.CDouble(lbChieuCaoKhac.Text, 0), .B = Maths.CDouble(lbSectionKhac.Text, 0), .Dx = Dx.Text}
            Mat_Bang_Tuong.WSyncs.MCRSync(c)
        End If
    End Sub


    ''' <summary>
    ''' Prompts for objects with the "*" filter and summarises them with TongHopKLTuong. A table is
    ''' exported only when the summary has entries.
    ''' </summary>
    Private Sub bThongKeDam_Click(sender As Object, e As RoutedEventArgs)
        Dim CadKienMain As New Active_main
        If CadKienMain.Kiem_Tra_Ban_Quyen99 = False Then
            AcadApp.ShowModalDialog(CadKienMain)
            Exit Sub
        Else
            Dim ed1 As Editor = Curs.Editor
            Dim lstIds As List(Of ObjectId) = ed1.Select(0, "*")
            If lstIds.Count = 0 Then Return
            ' The document is locked because this code runs from a panel rather than a command,
            ' and AutoCAD requires a lock for database changes made from there.
            Using Curs.Document.LockDocument
                Dim Floor As FloorSumary = TongHopKLTuong(lstIds, False)
                If Floor.Count > 0 Then
                    ExportTable(Floor)
                End If
            End Using
        End If
    End Sub

    ''' <summary>
    ''' The three offset buttons act only when lbSectionKhac holds exactly one number above 1. Each
    ''' one sets Dx and then calls Sync().
    ''' </summary>
    Private Sub bTrai_Click(sender As Object, e As RoutedEventArgs)
        Dim ls As List(Of Double) = lbSectionKhac.Text.SplitToDouble()
        If ls.Where(Function(x) x > 1).Count = 1 Then
            Dx.Text = "0"
            Sync()
        End If
    End Sub

    Private Sub bGiua_Click(sender As Object, e As RoutedEventArgs)
        Dim ls As List(Of Double) = lbSectionKhac.Text.SplitToDouble()
        If ls.Where(Function(x) x > 1).Count = 1 Then
            ' Sets Dx to half the width. Example: a section of "220" gives Math.Round(110, 1),
            ' which displays as "110".
            Dx.Text = Math.Round(0.5 * ls(0), 1).ToString("0")
            Sync()
        End If
    End Sub

    Private Sub bPhai_Click(sender As Object, e As RoutedEventArgs)
        Dim ls As List(Of Double) = lbSectionKhac.Text.SplitToDouble()
        If ls.Where(Function(x) x > 1).Count = 1 Then
            ' Sets Dx to the full width, so "220" gives Dx = "220". The left button sets Dx to
            ' "0".
            Dx.Text = Math.Round(ls(0), 1).ToString("0")
            Sync()
        End If
    End Sub
    ''' <summary>
    ''' Queues the MBKC_VALLAVAN command. The trailing space acts as Enter, and nothing happens
    ''' without an active document.
    ''' </summary>
    Private Sub ve_truc_mat_bang_Click(sender As Object, e As RoutedEventArgs)
        Dim docs = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager
        Dim doc = docs.MdiActiveDocument
        If doc Is Nothing Then Exit Sub
        doc.SendStringToExecute("_.MBKC_VALLAVAN ", False, False, False)
    End Sub

    ''' <summary>
    ''' Index into viewIsos for the next view. It is shared by all instances and reset by
    ''' ISOVIEW_Click.
    ''' </summary>
    Private Shared i As Integer = 0
    Private Shared viewIsos As List(Of String) = New List(Of String)() From {
        "_-view _SEiso ",
        "_-view _SWiso ",
        "_-view _NEiso ",
        "_-view _NWiso "
    }
    ''' <summary>
    ''' Uses the pickfirst set if there is one. Otherwise it collects all 3D solids and lines that
    ''' carry the listed xdata application names and makes them the implied selection. After that it
    ''' switches to a shaded south-west isometric view and zooms to the objects.
    ''' </summary>
    Private Sub ISOVIEW_Click(sender As Object, e As RoutedEventArgs)
        Dim ed = Curs.Editor
        Dim pr = ed.SelectImplied()
        Dim ids As New List(Of ObjectId)()
        Dim s0 As New List(Of ObjectId)()
        If pr.Status = PromptStatus.OK Then
            ids = pr.Value.GetObjectIds().ToList()
        Else
            s0 = Mat_Bang_Dam.EDs.SelectAll(ed, 0, "3DSOLID,*LINE", -3, 1001, "MIVELIA.MBD.ColumnInfor.3DSOLID,MIVELIA.MBD.ColumnInfor.3DLINE")
            If s0.Any Then s0.SetImpiled()
        End If
        EDs.RunCmdAsync(Me, "_-view _SWiso _vscurrent _e _Zoom _o _p  ")
        ' Resetting i makes the next ISOVIEWChange_Click start again at the first entry, "_SEiso".
        i = 0
    End Sub
    Private Sub ISOVIEWChange_Click(sender As Object, e As RoutedEventArgs)
        If i > 3 Then i = 0
        ' The increment runs before i - 1 is read, so the index equals the old value of i. Trace:
        ' i = 0 shows SEiso and leaves i = 1, and so on up to i = 3, which shows NWiso and leaves
        ' i = 4. The next click resets i to 0.
        EDs.RunCmdAsync(Me, viewIsos(Math.Min(System.Threading.Interlocked.Increment(i), i - 1)))
    End Sub
    ''' <summary>
    ''' Switches to a top view with the 2D visual style.
    ''' </summary>
    Private Sub TOPVIEW_Click(sender As Object, e As RoutedEventArgs)
        EDs.RunCmdAsync(Me, "_-view _TOP _vscurrent _2d ")
    End Sub
    Private Sub bMake3d_Click(sender As Object, e As RoutedEventArgs)
        Mat_Bang_Tuong.MyCommands.PRCMakeMBW3d()
    End Sub
    Private Sub cb_PRCDel3dcmd_Click(sender As Object, e As RoutedEventArgs)
        Mat_Bang_Tuong.MyCommands.Del3d_MBW_Solid()
    End Sub
    ''' <summary>
    ''' Setting SelectedIndex to 0 raises the SelectionChanged handler, which loads the stored size
    ''' for the first type before GetCurrentItemSegment reads tbRongCuaDi.
    ''' </summary>
    Private Sub bInsertDoor_Click(sender As Object, e As RoutedEventArgs)
        If String.IsNullOrEmpty(lbLoaiCuaDi.Text) Then lbLoaiCuaDi.SelectedIndex = 0
        Using Doc.LockDocument
            Dim itS = GetCurrentItemSegment(ItemSegmentType.Door)
            If itS IsNot Nothing Then
                InsertDoorExts.ChenCuaMatBang(itS, False, True, False)
            End If
        End Using
    End Sub
    ''' <summary>
    ''' Same as bInsertDoor_Click, but passes (False, False, True) to ChenCuaMatBang instead of
    ''' (False, True, False).
    ''' </summary>
    Private Sub bSyncDoorRight_Click(sender As Object, e As RoutedEventArgs)
        If String.IsNullOrEmpty(lbLoaiCuaDi.Text) Then lbLoaiCuaDi.SelectedIndex = 0
        Using Doc.LockDocument
            Dim itS = GetCurrentItemSegment(ItemSegmentType.Door)
            If itS IsNot Nothing Then
                InsertDoorExts.ChenCuaMatBang(itS, False, False, True)
            End If
        End Using
    End Sub
    ''' <summary>
    ''' Same flow, with ChenCuaMatBang flags (True, False, True).
    ''' </summary>
    Private Sub bSyncDoorCenter_Click(sender As Object, e As RoutedEventArgs)
        If String.IsNullOrEmpty(lbLoaiCuaDi.Text) Then lbLoaiCuaDi.SelectedIndex = 0
        Using Doc.LockDocument
            Dim itS = GetCurrentItemSegment(ItemSegmentType.Door)
            If itS IsNot Nothing Then
                InsertDoorExts.ChenCuaMatBang(itS, True, False, True)
            End If
        End Using
    End Sub
    ''' <summary>
    ''' Window counterpart of bInsertDoor_Click. It reads the window controls and uses the same
    ''' ChenCuaMatBang flags as the door insert.
    ''' </summary>
    Private Sub bInsertWindow_Click(sender As Object, e As RoutedEventArgs)
        If String.IsNullOrEmpty(lbLoaiCuaSo.Text) Then lbLoaiCuaSo.SelectedIndex = 0
        Using Doc.LockDocument
            Dim itS = GetCurrentItemSegment(ItemSegmentType.Window)
            If itS IsNot Nothing Then
                InsertDoorExts.ChenCuaMatBang(itS, False, True, False)
            End If
        End Using
    End Sub
    ''' <summary>
    ''' Builds an ItemSegment from the panel's text boxes. Only Door and Window produce a segment;
    ''' Other and any other value return Nothing. An empty size box is first filled with a default
    ''' so that parsing has input.
    ''' </summary>
    Public Function GetCurrentItemSegment(ByVal tp As ItemSegmentType) As ItemSegment
        Select Case tp
            Case ItemSegmentType.Door
                If String.IsNullOrEmpty(tbRongCuaDi.Text) Then tbRongCuaDi.Text = "900x2100"
                Dim ws As List(Of Double) = tbRongCuaDi.Text.SplitToDouble()
                If ws Is Nothing Then Return Nothing
                ' A single number is taken as the width and the default height is appended.
                ' Example: "1000" becomes [1000, 2100], giving B = 1000 and H = 2100. A first
                ' value below 1 is replaced by 900.
                If ws.Count = 1 Then ws.Add(2100)
                Dim w = ws.FirstOrDefault
                If w < 1 Then w = 900

                ' The door type text is tested against {"sổ", "So"} with the Any extension. A
                ' match marks the segment as a Window even though it comes from the door list and
                ' uses the "sxCad.MBT.Door." block prefix.
                Dim iType = If(lbLoaiCuaDi.Text.Any({"sổ", "So"}), ItemSegmentType.Window, ItemSegmentType.Door)
                Return New ItemSegment() With {.BlockName = "sxCad.MBT.Door." + lbLoaiCuaDi.Text, .Name = "", .B = w, .H = ws.LastOrDefault, .E = tbH0CuaDi.Text.ToDouble(0), .ItemSegmentType = iType}
            Case ItemSegmentType.Window
                If String.IsNullOrEmpty(tbRongCuaSo.Text) Then tbRongCuaSo.Text = "1600x1600"
                Dim ws As List(Of Double) = tbRongCuaSo.Text.SplitToDouble()
                If ws Is Nothing Then Return Nothing
                ' For windows, a single number gets a height of 1800. For example, "1200" yields B
                ' = 1200 and H = 1800. The elevation E comes from tbH0CuaSo, and text that does
                ' not convert gives 0.
                If ws.Count = 1 Then ws.Add(1800)
                Dim w = ws.FirstOrDefault
                If w < 1 Then w = 900
                Return New ItemSegment() With {.BlockName = "sxCad.MBT.Window." + lbLoaiCuaSo.Text, .Name = "", .B = w, .H = ws.LastOrDefault, .E = tbH0CuaSo.Text.ToDouble(0), .ItemSegmentType = ItemSegmentType.Window}
            Case ItemSegmentType.Other
                Return Nothing
            Case Else
                Return Nothing
        End Select
        Return Nothing
    End Function
    ''' <summary>
    ''' Builds a door segment from the panel and passes it to Sync(ItemSegment), which repeats the
    ''' Kiem_Tra_Ban_Quyen99 check.
    ''' </summary>
    Private Sub bSyncDoor_Click(sender As Object, e As RoutedEventArgs)
        Dim CadKienMain As New Active_main
        If CadKienMain.Kiem_Tra_Ban_Quyen99 = False Then
            AcadApp.ShowModalDialog(CadKienMain)
            Exit Sub
        Else
            Dim itS = GetCurrentItemSegment(ItemSegmentType.Door)
            If itS IsNot Nothing Then Sync(itS)
        End If
    End Sub

    Private Sub bSyncWindow_Click(sender As Object, e As RoutedEventArgs)
        Dim CadKienMain As New Active_main
        If CadKienMain.Kiem_Tra_Ban_Quyen99 = False Then
            AcadApp.ShowModalDialog(CadKienMain)
            Exit Sub
        Else
            Dim itS = GetCurrentItemSegment(ItemSegmentType.Window)
            If itS IsNot Nothing Then Sync(itS)
        End If
    End Sub
    ''' <summary>
    ''' After the Kiem_Tra_Ban_Quyen99 check and a null guard, applies the segment to
    ''' ItemSelectedSet through SyncDoorExts.Sync.
    ''' </summary>
    Public Sub Sync(ByVal its As ItemSegment)
        Dim CadKienMain As New Active_main
        If CadKienMain.Kiem_Tra_Ban_Quyen99 = False Then
            AcadApp.ShowModalDialog(CadKienMain)
            Exit Sub
        Else
            If its Is Nothing Then Exit Sub
            SyncDoorExts.Sync(its, ItemSelectedSet)
        End If
    End Sub


    ''' <summary>
    ''' The three drawing buttons queue SXCAD_WPL, SXCAD_WREC and SXCAD_WCVT respectively, each with
    ''' a trailing space as Enter.
    ''' </summary>
    Private Sub bDrawColumn_Click(sender As Object, e As RoutedEventArgs)
        Dim CadKienMain As New Active_main
        If CadKienMain.Kiem_Tra_Ban_Quyen99 = False Then
            AcadApp.ShowModalDialog(CadKienMain)
            Exit Sub
        Else
            DOC.SendStringToExecute("SXCAD_WPL" & " ", False, True, False)
        End If
    End Sub


    Public Sub bDrawRectangle_Click(sender As Object, e As RoutedEventArgs)

        Dim CadKienMain As New Active_main
        If CadKienMain.Kiem_Tra_Ban_Quyen99 = False Then
            AcadApp.ShowModalDialog(CadKienMain)
            Exit Sub
        Else
            DOC.SendStringToExecute("SXCAD_WREC" & " ", False, True, False)
        End If
    End Sub
    Private Sub bConvertColumn_Click(sender As Object, e As RoutedEventArgs)
        Dim CadKienMain As New Active_main
        If CadKienMain.Kiem_Tra_Ban_Quyen99 = False Then
            AcadApp.ShowModalDialog(CadKienMain)
            Exit Sub
        Else
            DOC.SendStringToExecute("SXCAD_WCVT" & " ", False, True, False)
        End If
    End Sub

    ''' <summary>
    ''' Dimensions selected dimensions, lines and inserts with DimKTTuong(ids, True, True). This
    ''' button has no Kiem_Tra_Ban_Quyen99 check, unlike bDimTrucTuong_Click, which passes False as
    ''' the second flag.
    ''' </summary>
    Private Sub bDimMBTuong_Click(sender As Object, e As RoutedEventArgs)
        Dim ed1 As Editor = Curs.Editor
        Dim lstIds As List(Of ObjectId) = ed1.Select(0, "*dim*,*line,insert")
        If lstIds.Count = 0 Then Return
        Using Curs.Document.LockDocument
            DimKTTuong(lstIds, True, True)
        End Using
    End Sub
    Private Sub bDimTrucTuong_Click(sender As Object, e As RoutedEventArgs)
        Dim CadKienMain As New Active_main
        If CadKienMain.Kiem_Tra_Ban_Quyen99 = False Then
            AcadApp.ShowModalDialog(CadKienMain)
            Exit Sub
        Else
            Dim ed1 As Editor = Curs.Editor
            Dim lstIds As List(Of ObjectId) = ed1.Select(0, "*dim*,*line,insert")
            If lstIds.Count = 0 Then Return
            Using Curs.Document.LockDocument
                DimKTTuong(lstIds, False, True)
            End Using
        End If
    End Sub
    ''' <summary>
    ''' Summarises the selected objects with TongHopKLTuong and, when the summary has entries, fills
    ''' a frm_Tuong_Khoi_Luong with them and shows it modally while the document stays locked.
    ''' </summary>
    Private Sub bTHDTMBTuong_Click(sender As Object, e As RoutedEventArgs)
        Dim Kiem_tra As New Active_main
        If Kiem_tra.Kiem_Tra_Ban_Quyen99 = False Then
            AcadApp.ShowModalDialog(Kiem_tra)
            Exit Sub
        Else
            Dim ed1 As Editor = Curs.Editor
            Dim lstIds As List(Of ObjectId) = ed1.Select(0, "*dim*,*line,INSERT")
            If lstIds.Count = 0 Then Return
            Using Curs.Document.LockDocument
                Dim Floor As FloorSumary = TongHopKLTuong(lstIds, False)
                If Floor.Count > 0 Then
                    Dim CadKienMain As New frm_Tuong_Khoi_Luong
                    CadKienMain.Lay_khoi_luong_MB(Floor)
                    AcadApp.ShowModalDialog(CadKienMain)
                End If
            End Using


        End If
    End Sub

    ''' <summary>
    ''' Looks up the SXCAD.MBT.LAYERTABLE block. If it is missing, Khoi_Tao_sxcad is called once and
    ''' the lookup repeats. A message is shown if the block is still not found.
    ''' </summary>
    Private Sub bDrawSXCADMBTLAYERTABLE_Click(sender As Object, e As RoutedEventArgs)
        Dim dbase = Curs.Database
        Dim pointid As ObjectId = Tbls.Search(dbase, "SXCAD.MBT.LAYERTABLE", Tbls.TBType.Block)
        If (pointid.IsNull) Then
            Khoi_Tao_sxcad()
            pointid = Tbls.Search(dbase, "SXCAD.MBT.LAYERTABLE", Tbls.TBType.Block)
        End If

        If pointid.IsNull Then
            MsgBox("Không Tìm thấy block trong thư viện: SXCAD.MBT.LAYERTABLE")
            Exit Sub
        End If

        ' The temporary reference at the origin is exploded into loose entities that are not in
        ' the database, and the reference is disposed right away because it was never added.
        Dim br As New BlockReference(Point3d.Origin, pointid)
        Dim lst As DBObjectCollection = br.Explode
        br.Dispose()
        Dim sE = Point3d.Origin
        Dim xts As String = ""

        ' On OK, each entity is moved by the vector from the origin to the picked point and then
        ' written to the database. Example: a pick at (1000, 500, 0) shifts every entity by (1000,
        ' 500, 0).
        If JigTranslation(lst, sE, "", xts, vbCr & "Xác định điểm đặt bảng: ") = PromptStatus.OK Then
            For Each it As Entity In lst
                it.TransformBy(Matrix3d.Displacement(sE.GetAsVector))
            Next
            lst.ToDatabase()
        Else
            ' On cancel, the exploded objects were never added to the database, so each one is
            ' disposed here.
            For Each it As DBObject In lst
                it.Dispose()
            Next
        End If

    End Sub

    ''' <summary>
    ''' Both wall buttons build the same WallInfor from the prefix, section and height boxes with an
    ''' empty Name. One draws from it and the other converts with ConvertWallPline(bg, Nothing).
    ''' </summary>
    Private Sub bDrawWallPline_Click(sender As Object, e As RoutedEventArgs)
        Dim bg As WallInfor = WallInfor.ReadColumn(tbTienTo.Text, SectionX.Text, tbChieuCaoTuong.Text, "")
        bg.Prefix = tbTienTo.Text
        bg.Name = ""
        DrawWallPline(bg)
    End Sub
    Private Sub bConvertWall_Click(sender As Object, e As RoutedEventArgs)
        Dim bg As WallInfor = WallInfor.ReadColumn(tbTienTo.Text, SectionX.Text, tbChieuCaoTuong.Text, "")
        bg.Prefix = tbTienTo.Text
        bg.Name = ""
        ConvertWallPline(bg, Nothing)
    End Sub


    ''' <summary>
    ''' Fills empty boxes with defaults and stores the section name and text height on MyCommands.
    ''' It also copies the name into MyCommands._TaoCKWPF.txtMC and then queues WSEC_SXCAD.
    ''' </summary>
    Private Sub BDrawMC_OnClick(sender As Object, e As RoutedEventArgs)

        If String.IsNullOrEmpty(tbChieuCaoMC.Text) Then tbChieuCaoMC.Text = "150"

        If String.IsNullOrEmpty(txtMC.Text) Then txtMC.Text = "1"
        Mat_Bang_Tuong.MyCommands.SectionName = txtMC.Text
        ' The text height is 1.5 times tbChieuCaoText, with a floor of 0.001. Example: "200" gives
        ' 300, while empty or non-numeric text gives 0, which becomes 0.001.
        Mat_Bang_Tuong.MyCommands.SectionTextHeight = Math.Max(Maths.CDouble(tbChieuCaoText.Text, 0) * 1.5, 0.001)
        Mat_Bang_Tuong.MyCommands._TaoCKWPF.txtMC.Text = txtMC.Text
        Dim docs = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager
        Dim doc = docs.MdiActiveDocument
        If doc IsNot Nothing Then
            doc.SendStringToExecute("_.WSEC_SXCAD ", False, False, False)
        End If
    End Sub

    ''' <summary>
    ''' With a pickfirst set, ShowObjects runs only if the first object's class name contains
    ''' "Text"; any other pickfirst set does nothing. With no pickfirst set, LayOn runs instead.
    ''' </summary>
    Private Sub BShowInfor_OnClick(sender As Object, e As RoutedEventArgs)
        Dim ids As List(Of ObjectId) = New List(Of ObjectId)()
        Dim pr As PromptSelectionResult = ED.SelectImplied()
        If pr.Status = PromptStatus.OK Then
            ids = pr.Value.GetObjectIds().ToList()
            If ids.Count > 0 AndAlso ids(0).ObjectClass.Name.Contains("Text") Then
                ShowObjects(ids)
            End If
        Else
            LayOn()
        End If
    End Sub

    ''' <summary>
    ''' Turns off the layers of the pickfirst objects through LayOff. When nothing is preselected,
    ''' HideObjects runs instead.
    ''' </summary>
    Private Sub BHideInfor_OnClick(sender As Object, e As RoutedEventArgs)
        Dim pr As PromptSelectionResult = ED.SelectImplied()
        If pr.Status = PromptStatus.OK Then
            Dim ids As List(Of ObjectId) = pr.Value.GetObjectIds().ToList()
            If ids.Count > 0 Then
                LayOff(ids)
            End If
        Else
            HideObjects()
        End If
    End Sub


End Class

' A WPF panel hosted in AutoCAD that collects steel-cutting and layer settings and launches
' drawing commands from its buttons. Layer profiles come from two sources: built-in ones in
' Shop_Thep_Dam.Defs.LayerProfiles, and user ones stored as registry settings and held in
' LayerProfiles. Loading fills the combo boxes and merges both profile sets. It then wires the
' profile selection to fill the layer text boxes. Most cutting buttons first copy limits from this
' panel and from the shared settings panel into CutSteelJig's shared fields, then queue a command
' string. Other buttons only queue a command or change the view.
Imports System.ComponentModel
Imports vallavan.sxBasic
Imports System.Windows
Imports System.Windows.Controls
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports vallavan.Mat_Bang_Dam
Imports vallavan.Mat_Bang_Tuong
Imports vallavan.Shop_Thep_Dam
Imports Autodesk.AutoCAD.ApplicationServices.Core

Partial Public Class ShopThepWPF
    Public SelectedSet As New List(Of ObjectId)
    Public ItemSelectedSet As New List(Of ObjectId)

    Public CurrentWallInfor As WallInfor
    Public CurrentItemSegment As ItemSegment
    Public KhoangBoTris As New List(Of String) From {"3", "4", "5", "6", "7", "8"}
    Public YesNo As New List(Of String) From {"Yes", "No"}
    Public ItemTypes As New List(Of ItemSegmentType) From {
        ItemSegmentType.Wall, ItemSegmentType.Column, ItemSegmentType.Floor, ItemSegmentType.Ceiling, ItemSegmentType.Layer,
        ItemSegmentType.Door, ItemSegmentType.Window, ItemSegmentType.Hole, ItemSegmentType.Elevator
    }

    ''' <summary>
    ''' Built-in profile names, captured once per instance; the selection handler checks the
    ''' selected name against them.
    ''' </summary>
    Private key0 As List(Of String) = Shop_Thep_Dam.Defs.LayerProfiles.Keys.ToList
    ''' <summary>
    ''' User profiles keyed by name; each value is the layer list split from a "|"-joined registry
    ''' value.
    ''' </summary>
    Public LayerProfiles As New Dictionary(Of String, List(Of String))
    ''' <summary>
    ''' Returns Other whatever the panel's state.
    ''' </summary>
    Public Function GetCurrentType() As ItemSegmentType
        Return ItemSegmentType.Other
    End Function
    Sub New()
        InitializeComponent()
    End Sub
    Private Sub UserControl_Loaded(sender As Object, e As RoutedEventArgs)
        ' Reads every saved key/value pair under the section formed from the class name and the
        ' combo's Name, the same section that bAddProfile_Click writes to and bRemoveProfile_Click
        ' deletes from.
        Dim vals As String(,) = GetAllSettings("VALLAVAN.STD", Me.GetType().Name & "." & LayerProfile.Name)
        If vals.IsNN Then
            For i = 0 To vals.GetUpperBound(0)
                ' Keeps the first value seen for a name and drops entries whose value is empty.
                If LayerProfiles.ContainsKey(vals(i, 0)) = False AndAlso String.IsNullOrEmpty(vals(i, 1)) = False Then
                    Dim layerValue As List(Of String) = vals(i, 1).Split("|").ToList
                    ' Only values that split into more than four parts are kept, so each stored
                    ' profile has at least the five layers written by bAddProfile_Click.
                    If layerValue.Count > 4 Then LayerProfiles.Add(vals(i, 0), layerValue)
                End If
            Next
        End If
        ' Union keeps built-in names first and yields each name once, even when a user profile
        ' shares a built-in name.
        LayerProfile.ItemsSource = Shop_Thep_Dam.Defs.LayerProfiles.Keys.Union(LayerProfiles.Keys).Distinct.ToList
        ' The index is set before the handler below is attached, so this first selection does not
        ' fill the layer boxes.
        LayerProfile.SelectedIndex = 0

        KhoangBoTri.ItemsSource = KhoangBoTris
        KhoangBoTri.SelectedIndex = 0

        KhoangBoTriBottom.ItemsSource = KhoangBoTris
        KhoangBoTriBottom.SelectedIndex = 0

        ' On every later selection change, the handler first applies the profile. It then shows
        ' the profile layer group at height 150, unless the name passes both Any checks, against
        ' "Auto" and against the built-in names.
        AddHandler LayerProfile.SelectionChanged, Sub(s, e1)
                                                      bAppLyLayerProfile_Click(Nothing, Nothing)
                                                      If Not (LayerProfile.SelectedItem IsNot Nothing AndAlso LayerProfile.SelectedItem.ToString.Any("Auto") AndAlso LayerProfile.SelectedItem.ToString.Any(key0.ToArray)) Then
                                                          GrProfileLayers.Height = 150
                                                      Else
                                                          GrProfileLayers.Height = 0
                                                      End If
                                                  End Sub
        ' The initial height is decided separately from the handler: the group shows only when the
        ' first item matches "Manual".
        GrProfileLayers.Height = 0
        If LayerProfile.SelectedItem.ToString.Any("Manual") Then
            GrProfileLayers.Height = 150
        End If

        SoluongCK.ItemsSource = New List(Of String) From {"1", "2", "3", "4", "5", "6", "7", "8", "9", "10"}
        SoluongCK.SelectedIndex = 0

        Dim uis As List(Of UIElement) = New List(Of UIElement)
        uis.Add(LayerBT)
        uis.Add(LayerText)
        uis.Add(LayerGhiChu)
        uis.Add(LayerSteel)
        uis.Add(LayerSH)
        uis.Add(KhoangBoTri)
        uis.Add(KhoangBoTriBottom)
        uis.Add(KhoangNoiChong)
        uis.Add(KhoangNEO)
        uis.Add(TenCK)
        uis.Add(SoluongCK)
        uis.Add(LayerProfile)

        uis.Add(cb_neo_thiet_ke)
        uis.Add(cb_tinh_lai_neo)
        ' Hands these controls to AssignSaveAndGetSettings under the same "VALLAVAN.STD" name and
        ' class-name key that the profile code uses.
        AssignSaveAndGetSettings(uis, "VALLAVAN.STD", Me.GetType().Name)
    End Sub
    Public Sub ReadSteel(ByVal steel As WallInfor)
        CurrentWallInfor = steel
    End Sub
    Public Sub ReadSteel(ByVal steel As ItemSegment)
        CurrentItemSegment = steel
    End Sub

    Private Sub bThongKeDam_Click(sender As Object, e As RoutedEventArgs)
        Dim dm = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager
        Dim mdiActiveDocument = dm.MdiActiveDocument
        mdiActiveDocument?.SendStringToExecute("_.XTK_SXCAD ", False, False, False)
    End Sub

    ''' <summary>
    ''' With a pickfirst selection the ids are only collected. Without one, it selects 3DSOLID and
    ''' *LINE entities carrying the listed xdata application names (DXF groups -3 and 1001) and
    ''' makes them the implied selection. Either way it queues a SW iso view command.
    ''' </summary>
    Private Sub ISOVIEW_Click(sender As Object, e As RoutedEventArgs)
        Dim ed As Editor = Curs.Editor
        Dim psr As PromptSelectionResult = ed.SelectImplied
        Dim ss As List(Of Autodesk.AutoCAD.DatabaseServices.ObjectId) = New List(Of Autodesk.AutoCAD.DatabaseServices.ObjectId)
        Dim ss2 As List(Of Autodesk.AutoCAD.DatabaseServices.ObjectId) = New List(Of Autodesk.AutoCAD.DatabaseServices.ObjectId)
        If psr.Status = PromptStatus.OK Then
            ss = psr.Value.GetObjectIds.ToList
        Else
            ss2 = Mat_Bang_Dam.EDs.SelectAll(ed, 0, "3DSOLID,*LINE", -3, 1001, "MIVELIA.MBD.ColumnInfor.3DSOLID,MIVELIA.MBD.ColumnInfor.3DLINE")
            If ss2.Any Then
                ss2.SetImpiled
            End If
        End If

        EDs.RunCmdAsync(Me, "_-view _SWiso _vscurrent _e _Zoom _o _p  ")
        ' Resetting i makes the next ISOVIEWChange_Click start at SE.
        i = 0
    End Sub
    ''' <summary>
    ''' Shared by all instances of the panel, so every open panel steps through the same cycle of
    ''' iso views.
    ''' </summary>
    Private Shared i As Integer = 0
    ''' <summary>
    ''' Cycle order is SE, SW, NE, NW, indexed 0 to 3 by i.
    ''' </summary>
    Private Shared viewIsos As List(Of String) = New List(Of String) From {"_-view _SEiso ", "_-view _SWiso ", "_-view _NEiso ", "_-view _NWiso "}
    Private Sub ISOVIEWChange_Click(sender As Object, e As RoutedEventArgs)
        ' Wraps after the last view. For example, i = 3 uses NW and leaves i = 4, and the next
        ' click resets i to 0.
        If i > 3 Then i = 0
        ' Interlocked.Increment returns the new value, and i - 1 is evaluated afterwards, so the
        ' Min is the old i. With i = 0 the index is 0 (SE) and i becomes 1.
        EDs.RunCmdAsync(Me, viewIsos(Math.Min(System.Threading.Interlocked.Increment(i), i - 1)))
    End Sub
    Private Sub TOPVIEW_Click(sender As Object, e As RoutedEventArgs)
        EDs.RunCmdAsync(Me, "_-view _TOP _vscurrent _2d ")
    End Sub
    Private Sub bMake3d_Click(sender As Object, e As RoutedEventArgs)
        Mat_Bang_Tuong.MyCommands.PRCMakeMBW3d()
    End Sub
    Private Sub cb_PRCDel3dcmd_Click(sender As Object, e As RoutedEventArgs)
        Mat_Bang_Tuong.MyCommands.Del3d_MBW_Solid()
    End Sub

    Public Function GetCurrentItemSegment(ByVal tp As ItemSegmentType) As ItemSegment
        Return Nothing
    End Function

    Private Sub bTHDTMBTuong_Click(sender As Object, e As RoutedEventArgs)
        ' The trailing space ends the command string the way Enter would.
        EDs.DOC.SendStringToExecute("CatThep_VALLAVAN ", False, True, False)
    End Sub

    Private Sub bAnalyzerLayers_Click(sender As Object, e As RoutedEventArgs)
        ' Only MaxGoi is pushed before analysing layers, with a floor of 100.
        CutSteelJig.MaxGoi = Math.Max(100, Shop_Thep_Dam.MyCommands._ShopThepSettingsWPF.cbMaxGoi.Text.ToDouble)
        EDs.DOC.SendStringToExecute("AnalyzerLayer_VALLAVAN ", False, True, False)
    End Sub

    Private Sub bPickLayerBT_Click(sender As Object, e As RoutedEventArgs)
        LayerBT.Text = ShopThepExts.PickLayer(Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Editor)
    End Sub
    Private Sub bPickLayerSteel_Click(sender As Object, e As RoutedEventArgs)
        LayerSteel.Text = ShopThepExts.PickLayer(Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Editor)
    End Sub
    Private Sub bPickLayerText_Click(sender As Object, e As RoutedEventArgs)
        LayerText.Text = ShopThepExts.PickLayer(Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Editor)
    End Sub
    Private Sub bPickLayerGhiChu_Click(sender As Object, e As RoutedEventArgs)
        LayerGhiChu.Text = ShopThepExts.PickLayer(Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Editor)
    End Sub
    Private Sub bPickLayerSH_Click(sender As Object, e As RoutedEventArgs)
        LayerSH.Text = ShopThepExts.PickLayer(Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Editor)
    End Sub
    Private Sub bAppLyLayerProfile_Click(sender As Object, e As RoutedEventArgs)
        ' Does nothing when no profile is selected.
        If Not String.IsNullOrEmpty(LayerProfile.SelectedItem) Then
            Dim profilename = LayerProfile.SelectedItem.ToString
            ' A built-in profile takes precedence over a user profile of the same name. Names
            ' matching "auto" or "manual" leave the text boxes untouched. Items 0 to 3 fill the
            ' first four boxes, and LayerSH is set only when a fifth item exists.
            If Shop_Thep_Dam.Defs.LayerProfiles.ContainsKey(profilename) AndAlso profilename.Any("auto", "manual") = False Then
                Dim Lp = Shop_Thep_Dam.Defs.LayerProfiles(profilename)
                LayerBT.Text = Lp(0)
                LayerSteel.Text = Lp(1)
                LayerText.Text = Lp(2)
                LayerGhiChu.Text = Lp(3)
                If Lp.Count > 4 Then LayerSH.Text = Lp(4)
            ElseIf LayerProfiles.ContainsKey(profilename) AndAlso profilename.Any("auto") = False Then
                Dim Lp = LayerProfiles(profilename)
                LayerBT.Text = Lp(0)
                LayerSteel.Text = Lp(1)
                LayerText.Text = Lp(2)
                LayerGhiChu.Text = Lp(3)
                If Lp.Count > 4 Then LayerSH.Text = Lp(4)
            End If
        End If
    End Sub
    Private Sub bCutSteelAuto_Click(sender As Object, e As RoutedEventArgs)
        ' Automatic cutting allows an overlap of 0, while the manual and M variants below floor it
        ' at 1.
        CutSteelJig.OverLapSteel = Math.Max(0, KhoangNoiChong.Text.ToDouble)
        CutSteelJig.MaxSteel = Math.Max(1, Shop_Thep_Dam.MyCommands._ShopThepSettingsWPF.cbSteelMax.Text.ToDouble)
        CutSteelJig.MaxGoi = Math.Max(100, Shop_Thep_Dam.MyCommands._ShopThepSettingsWPF.cbMaxGoi.Text.ToDouble)
        ' A length below 1000 is taken as metres and scaled, so 11.7 becomes 11700, while 12000 is
        ' kept as it is. The floor of 1 means the smallest result is 1000.
        If CutSteelJig.MaxSteel < 1000 Then CutSteelJig.MaxSteel *= 1000

        ' CutStyle is parsed as an integer and floored at 1.
        CutSteelJig.CutStyle = Math.Max(1, Shop_Thep_Dam.MyCommands._ShopThepSettingsWPF.cbCutStyle.Text.ToInt)

        EDs.DOC.SendStringToExecute("CutSteelAuto_vallaVan ", False, True, False)
    End Sub
    Private Sub bCutSteelManual_Click(sender As Object, e As RoutedEventArgs)
        CutSteelJig.OverLapSteel = Math.Max(1, KhoangNoiChong.Text.ToDouble)
        CutSteelJig.MaxSteel = Math.Max(1, Shop_Thep_Dam.MyCommands._ShopThepSettingsWPF.cbSteelMax.Text.ToDouble)
        CutSteelJig.MaxGoi = Math.Max(100, Shop_Thep_Dam.MyCommands._ShopThepSettingsWPF.cbMaxGoi.Text.ToDouble)
        If CutSteelJig.MaxSteel < 1000 Then CutSteelJig.MaxSteel *= 1000

        CutSteelJig.CutStyle = Math.Max(1, Shop_Thep_Dam.MyCommands._ShopThepSettingsWPF.cbCutStyle.Text.ToInt)

        EDs.DOC.SendStringToExecute("CutSteelManual_vallaVan ", False, True, False)
    End Sub

    Private Sub bNewSteelManual_Click(sender As Object, e As RoutedEventArgs)
        Dim act As New Active_main

        ' When Kiem_Tra_Ban_Quyen99 is false, the Active_main dialog is shown modally and the
        ' drawing command is not queued.
        If Not act.Kiem_Tra_Ban_Quyen99 Then
            Autodesk.AutoCAD.ApplicationServices.Application.ShowModalDialog(act)
        Else
            EDs.DOC.SendStringToExecute("STVeThep_VALLAVAN ", False, True, False)
        End If
    End Sub
    Private Sub bConvertSteel_Click(sender As Object, e As RoutedEventArgs)
        Dim act As New Active_main

        If Not act.Kiem_Tra_Ban_Quyen99 Then
            Autodesk.AutoCAD.ApplicationServices.Application.ShowModalDialog(act)
        Else
            EDs.DOC.SendStringToExecute("STCDThep_VALLAVAN ", False, True, False)
        End If
    End Sub

    Private Sub bAddProfile_Click(sender As Object, e As RoutedEventArgs)
        If String.IsNullOrEmpty(LayerProfile.Text) Then Return
        ' Stores exactly five layer names in a fixed order, which the loader's more-than-four
        ' check and the apply code's index positions rely on.
        Dim val = String.Join("|", {LayerBT.Text, LayerSteel.Text, LayerText.Text, LayerGhiChu.Text, LayerSH.Text})
        ' The combo's typed Text, not its selection, is the profile name, so typing a new name and
        ' adding creates a new profile.
        SaveSetting("VALLAVAN.STD", Me.GetType().Name & "." & LayerProfile.Name, LayerProfile.Text, val)

        Dim layerValue As List(Of String) = val.Split("|").ToList
        ' A new name is added and the combo list is rebuilt. An existing name keeps its entry and
        ' only has its value replaced on the next line.
        If LayerProfiles.ContainsKey(LayerProfile.Text) = False Then
            LayerProfiles.Add(LayerProfile.Text, layerValue)
            LayerProfile.ItemsSource = Shop_Thep_Dam.Defs.LayerProfiles.Keys.Union(LayerProfiles.Keys).ToList
        End If
        LayerProfiles(LayerProfile.Text) = layerValue

    End Sub

    ''' <summary>
    ''' Only user profiles are removed from the list, since built-in names never enter
    ''' LayerProfiles.
    ''' </summary>
    Private Sub bRemoveProfile_Click(sender As Object, e As RoutedEventArgs)
        If String.IsNullOrEmpty(LayerProfile.Text) Then Return
        Try
            ' Any exception from the delete ends the method with nothing else changed.
            DeleteSetting("VALLAVAN.STD", Me.GetType().Name & "." & LayerProfile.Name, LayerProfile.Text)
            If LayerProfiles.ContainsKey(LayerProfile.Text) Then
                LayerProfiles.Remove(LayerProfile.Text)
                LayerProfile.ItemsSource = Shop_Thep_Dam.Defs.LayerProfiles.Keys.Union(LayerProfiles.Keys).ToList
                ' After removal, the second entry in the rebuilt list is selected.
                LayerProfile.SelectedIndex = 1

            End If
        Catch ex As System.Exception

        End Try

    End Sub

    ''' <summary>
    ''' Only the first selected object's class name is checked. If it contains "Text", the selection
    ''' is shown. With no pickfirst selection, LayOn is called instead.
    ''' </summary>
    Private Sub BShowInfor_OnClick(sender As Object, e As RoutedEventArgs)
        Dim iSelect As List(Of ObjectId) = New List(Of ObjectId)
        Dim psr As PromptSelectionResult = EDs.ED.SelectImplied
        If psr.Status = PromptStatus.OK Then
            iSelect = psr.Value.GetObjectIds.ToList
            If iSelect.Count > 0 Then
                If iSelect(0).ObjectClass.Name.Contains("Text") Then
                    ShowHideItemsMdls.ShowObjects(iSelect)
                End If
            End If
        Else
            ShowHideItemsMdls.LayOn()
        End If

    End Sub
    Private Sub BHideInfor_OnClick(sender As Object, e As RoutedEventArgs)
        Dim psr As PromptSelectionResult = EDs.ED.SelectImplied
        ' A pickfirst selection is passed to LayOff; otherwise HideObjects runs with no arguments.
        If psr.Status = PromptStatus.OK Then
            Dim iSelect As List(Of ObjectId) = psr.Value.GetObjectIds.ToList
            If iSelect.Count > 0 Then ShowHideItemsMdls.LayOff(iSelect)
        Else
            ShowHideItemsMdls.HideObjects()
        End If
    End Sub

    Private Sub bTuyChonCatThep_Click(sender As Object, e As RoutedEventArgs)
        ' Switches the palette set to tab index 3.
        Shop_Thep_Dam.MyCommands._ShopThepPaletteSet.Activate(3)
    End Sub

    Private Sub bPickGetTenCKText_Click(sender As Object, e As RoutedEventArgs)
    End Sub
    ''' <summary>
    ''' Pushes the same limits as the manual cut, overlap floored at 1 and the length scaled below
    ''' 1000, before queuing the M variant.
    ''' </summary>
    Private Sub BAnalyzerLayersM_OnClick(sender As Object, e As RoutedEventArgs)
        CutSteelJig.OverLapSteel = Math.Max(1, KhoangNoiChong.Text.ToDouble)
        CutSteelJig.MaxGoi = Math.Max(100, Shop_Thep_Dam.MyCommands._ShopThepSettingsWPF.cbMaxGoi.Text.ToDouble)
        CutSteelJig.MaxSteel = Math.Max(1, Shop_Thep_Dam.MyCommands._ShopThepSettingsWPF.cbSteelMax.Text.ToDouble)
        If CutSteelJig.MaxSteel < 1000 Then CutSteelJig.MaxSteel *= 1000

        CutSteelJig.CutStyle = Math.Max(1, Shop_Thep_Dam.MyCommands._ShopThepSettingsWPF.cbCutStyle.Text.ToInt)

        EDs.DOC.SendStringToExecute("CutSteelAutoM_vallaVan ", False, True, False)
    End Sub


    Private Sub BAnalyzerLayersManual_OnClick(sender As Object, e As RoutedEventArgs)
        EDs.DOC.SendStringToExecute("DrawBearing_VALLAVAN ", False, True, False)
    End Sub

    Private Sub BNhanThep_OnClick(sender As Object, e As RoutedEventArgs)
        Dim dm = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager
        Dim mdiActiveDocument = dm.MdiActiveDocument
        ' The null-conditional call does nothing when no document is active. These direct calls
        ' pass False for echo-related flags, unlike the EDs.DOC calls.
        mdiActiveDocument?.SendStringToExecute("_.BeThep_vallaVan ", False, False, False)
    End Sub
    Private Sub ThongKeThepAuto_OnClick(sender As Object, e As RoutedEventArgs)
        Dim dm = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager
        Dim mdiActiveDocument = dm.MdiActiveDocument
        mdiActiveDocument?.SendStringToExecute("_.BocThep_vallaVan ", False, False, False)
    End Sub
    Private Sub SaoChepThuocTinhThep_OnClick(sender As Object, e As RoutedEventArgs)
        Dim dm = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager
        Dim mdiActiveDocument = dm.MdiActiveDocument
        mdiActiveDocument?.SendStringToExecute("_.MPS_SXCAD ", False, False, False)
    End Sub
    Private Sub BBrust_OnClick(sender As Object, e As RoutedEventArgs)
        Dim dm = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager
        Dim mdiActiveDocument = dm.MdiActiveDocument
        mdiActiveDocument?.SendStringToExecute("_.BRU_VALLAVAN ", False, False, False)
    End Sub
    ''' <summary>
    ''' Sets overlap, length and MaxGoi but not CutStyle, so the continuous cut keeps whatever
    ''' CutStyle the last cut button set.
    ''' </summary>
    Private Sub CatNoiThepDamLienTuc_OnClick(sender As Object, e As RoutedEventArgs)
        CutSteelJig.OverLapSteel = Math.Max(0, KhoangNoiChong.Text.ToDouble)
        CutSteelJig.MaxSteel = Math.Max(1, Shop_Thep_Dam.MyCommands._ShopThepSettingsWPF.cbSteelMax.Text.ToDouble)
        CutSteelJig.MaxGoi = Math.Max(100, Shop_Thep_Dam.MyCommands._ShopThepSettingsWPF.cbMaxGoi.Text.ToDouble)
        If CutSteelJig.MaxSteel < 1000 Then CutSteelJig.MaxSteel *= 1000

        EDs.DOC.SendStringToExecute("CutSteelLienTuc_VALLAVAN ", False, True, False)
    End Sub
End Class

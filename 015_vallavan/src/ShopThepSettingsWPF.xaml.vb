' Code-behind for a WPF settings panel used inside AutoCAD. On load it fills its combo boxes with
' fixed option lists and default picks, then passes the controls to
' PaletteUtils.AssignSaveAndGetSettings under "VALLAVAN.MBD". It also ties the text-height box to
' a value shared through Shop_Thep_Dam.CaoTextSync. The buttons either queue command strings or
' call Mat_Bang_Tuong.MyCommands directly, and a Shared counter cycles the isometric views across
' clicks.
Imports System.Threading
Imports System.Windows
Imports System.Windows.Controls
Imports Autodesk.AutoCAD.ApplicationServices.Application
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.DatabaseServices
Imports vallavan.Mat_Bang_Dam
Imports vallavan.Mat_Bang_Tuong

Public Class ShopThepSettingsWPF
    Public SelectedSet As New List(Of ObjectId)
    Public ChieuCaoText As New List(Of String) From {"50", "100", "150", "200", "250", "300"}
    Public ChieuRongGoi As New List(Of String) From {"100", "200", "500", "1000", "2000", "3000", "4000", "5000"}
    Public YesNo As New List(Of String) From {"Yes", "No"}
    Public tylehacth As New List(Of String) From {"10", "20", "50", "100", "200", "500", "1000", "2000"}
    ''' <summary>
    ''' Built only in UserControl_Loaded, so it is Nothing until the control has loaded.
    ''' </summary>
    Public UTs As List(Of ComboBox)
    Private Sub UserControl_Loaded(sender As Object, e As RoutedEventArgs)

        tbChieuCaoText.ItemsSource = ChieuCaoText
        tbChieuCaoText.SelectedIndex = 0
        cbtylehacth.ItemsSource = tylehacth
        cbtylehacth.SelectedIndex = 6

        ' All five boxes share one option list, and their start indices 1 to 5 give each a
        ' different default, so that list needs at least six entries.
        UT1.ItemsSource = Shop_Thep_Dam.CutSteelJig.TuyChonCatThep
        UT1.SelectedIndex = 1
        UT2.ItemsSource = Shop_Thep_Dam.CutSteelJig.TuyChonCatThep
        UT2.SelectedIndex = 2
        UT3.ItemsSource = Shop_Thep_Dam.CutSteelJig.TuyChonCatThep
        UT3.SelectedIndex = 3
        UT4.ItemsSource = Shop_Thep_Dam.CutSteelJig.TuyChonCatThep
        UT4.SelectedIndex = 4
        UT5.ItemsSource = Shop_Thep_Dam.CutSteelJig.TuyChonCatThep
        UT5.SelectedIndex = 5
        UTs = New List(Of ComboBox) From {UT1, UT2, UT3, UT4, UT5}

        cbDrawCutSteelResult.ItemsSource = YesNo
        cbDrawCutSteelResult.SelectedIndex = 0
        cbDrawAnalyzeResult.ItemsSource = YesNo
        cbDrawAnalyzeResult.SelectedIndex = 0

        cbMaxGoi.ItemsSource = ChieuRongGoi
        cbMaxGoi.SelectedIndex = 4

        cbOffsetSteel.ItemsSource = New List(Of String) From {"1000", "2000", "3000", "4000", "5000", "6000", "7000", "8000", "9000", "10000"}
        cbOffsetSteel.SelectedIndex = 3

        cbCutStyle.ItemsSource = New List(Of Integer) From {1, 2}
        cbCutStyle.SelectedIndex = 0

        cbSteelMax.ItemsSource = New List(Of Double) From {11.7}
        cbSteelMax.SelectedIndex = 0

        LamtronL.ItemsSource = New List(Of Integer) From {0, 5, 10, 50, 100}
        LamtronL.SelectedIndex = 0

        Dim AllUIElements As New List(Of UIElement)
        AllUIElements.Add(cbDrawCutSteelResult)
        AllUIElements.Add(cbDrawAnalyzeResult)
        AllUIElements.Add(UT1)
        AllUIElements.Add(UT2)
        AllUIElements.Add(UT3)
        AllUIElements.Add(UT4)
        AllUIElements.Add(UT5)
        AllUIElements.Add(tbChieuCaoText)
        AllUIElements.Add(cbOffsetSteel)
        AllUIElements.Add(cbCutStyle)
        AllUIElements.Add(cbSteelMax)
        AllUIElements.Add(cbMaxGoi)
        AllUIElements.Add(cbtylehacth)
        AllUIElements.Add(tKhoangCachVungHatch)
        AllUIElements.Add(tcaoDam)
        AllUIElements.Add(tKcViTriCat)
        AllUIElements.Add(cCatThep50)
        AllUIElements.Add(HatchVungCatThep)
        AllUIElements.Add(bohatch)
        AllUIElements.Add(LamtronL)
        ' The defaults above are set before this call, so whatever it writes into the controls
        ' comes after them.
        PaletteUtils.AssignSaveAndGetSettings(AllUIElements, "VALLAVAN.MBD", Me.GetType.Name)

        ' A non-empty shared height wins over the box's own value; otherwise the box seeds the
        ' shared value, so every panel starts from the same text.
        Dim text = Shop_Thep_Dam.CaoTextSync.LayChung()
        If Not String.IsNullOrEmpty(text) Then
            tbChieuCaoText.Text = text
        Else
            Shop_Thep_Dam.CaoTextSync.LuuChung(tbChieuCaoText.Text)
        End If

        ' Removing first keeps the handler from being attached twice when Loaded fires again.
        ' Attaching it only after the text was set keeps the startup assignment from being
        ' reported through OnChanged.
        tbChieuCaoText.RemoveHandler(TextBox.TextChangedEvent, New TextChangedEventHandler(AddressOf tbChieuCaoText_SyncChanged))
        tbChieuCaoText.AddHandler(TextBox.TextChangedEvent, New TextChangedEventHandler(AddressOf tbChieuCaoText_SyncChanged))
    End Sub
    Private Sub tbChieuCaoText_SyncChanged(sender As Object, e As TextChangedEventArgs)
        Shop_Thep_Dam.CaoTextSync.OnChanged(tbChieuCaoText.Text, True)
    End Sub
    Private Sub ISOVIEW_Click(sender As Object, e As RoutedEventArgs)
        Dim ed = Curs.Editor
        Dim SelectionPrev = ed.SelectImplied()
        Dim PickSet As New List(Of ObjectId)
        Dim selectedIDs As New List(Of ObjectId)
        ' An existing pick-first selection is kept. Otherwise every 3DSOLID or *LINE entity
        ' carrying xdata of either named application becomes the implied selection, giving the
        ' object zoom in the command below something to work on.
        If SelectionPrev.Status = PromptStatus.OK Then
            PickSet = SelectionPrev.Value.GetObjectIds.ToList
        Else
            selectedIDs = ed.SelectAll(0, "3DSOLID,*LINE",
                     -3, 1001, "MIVELIA.MBD.ColumnInfor.3DSOLID,MIVELIA.MBD.ColumnInfor.3DLINE")
            If selectedIDs.Any Then
                selectedIDs.SetImpiled
            End If
        End If
        RunCmdAsync(Me, "_-view _SWiso _vscurrent _e _Zoom _o _p  ")
        ' Restarts the cycle of ISOVIEWChange_Click, so its next click shows SE iso.
        i = 0
    End Sub
    ''' <summary>
    ''' Shared by every instance of the panel; holds the index of the next entry of viewIsos.
    ''' </summary>
    Private Shared i As Integer = 0
    Private Shared viewIsos As List(Of String) = New List(Of String) From {"_-view _SEiso ", "_-view _SWiso ", "_-view _NEiso ", "_-view _NWiso "}

    Private Sub ISOVIEWChange_Click(sender As Object, e As RoutedEventArgs)
        If i > 3 Then i = 0
        ' Interlocked.Increment returns the new value and i - 1 is read after it, so Min yields
        ' the old i. For example, from i = 2 it shows viewIsos(2), NE iso, and leaves i = 3; at 4
        ' the check above wraps to 0, giving SE, SW, NE, NW in turn.
        RunCmdAsync(Me, viewIsos(Math.Min(Interlocked.Increment(i), i - 1)))
    End Sub
    Private Sub TOPVIEW_Click(sender As Object, e As RoutedEventArgs)
        RunCmdAsync(Me, "_-view _TOP _vscurrent _2d ")
    End Sub
    Private Sub bMake3d_Click(sender As Object, e As RoutedEventArgs)
        Mat_Bang_Tuong.MyCommands.PRCMakeMBW3d()
    End Sub
    Private Sub cb_PRCDel3dcmd_Click(sender As Object, e As RoutedEventArgs)
        Mat_Bang_Tuong.MyCommands.Del3d_MBW_Solid()
    End Sub

    Private Sub bNewSteelManual_Click(sender As Object, e As RoutedEventArgs)
        ' The trailing space acts as Enter; the command is queued without being echoed.
        DOC.SendStringToExecute("STVeThep_VALLAVAN ", False, True, False)
    End Sub

    Private Sub bConvertSteel_Click(sender As Object, e As RoutedEventArgs)
        DOC.SendStringToExecute("STCDThep_VALLAVAN ", False, True, False)
    End Sub
End Class

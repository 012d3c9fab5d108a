' Code-behind for an AutoCAD WPF palette that toggles 3D formwork and scaffold layers, switches
' the view, launches commands and erases the generated 3D model. Layer changes run inside a
' document lock and a transaction, and each one ends with a regen so the drawing updates at once.
' View and command buttons queue command strings through EDs.RunCmdAsync; the trailing spaces in
' those strings act as Enter. ISOVIEW_Click and ISOVIEWChange_Click share the counter i, so the
' cycle of iso views restarts whenever the main iso button is pressed.
Imports Autodesk.AutoCAD.ApplicationServices.Core
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Runtime
Imports Application = Autodesk.AutoCAD.ApplicationServices.Application
Imports vallavan.Mat_Bang_Dam
Imports vallavan.Mat_Bang_Dam.ObjectIdExtensions
Imports vallavan.EDs
Public Class Tao3DGiaoWPF


    ' Dùng biến i thay vì viewIndex để cho đồng bộ với các Palette nút con                

    Private viewIndex As Integer = 0
    ''' <summary>
    ''' Shared, so every instance of this palette steps through the same position in viewIsos.
    ''' ISOVIEW_Click resets it to 0.
    ''' </summary>
    Private Shared i As Integer = 0
    ''' <summary>
    ''' Indexed by ISOVIEWChange_Click in order: SE, SW, NE, NW.
    ''' </summary>
    Private Shared viewIsos As New List(Of String) From {
            "_-view _SEiso ",
            "_-view _SWiso ",
            "_-view _NEiso ",
            "_-view _NWiso "}

    Public Sub New()
        ' Initialise tous les composants graphiques.
        InitializeComponent()

    End Sub

    ' 1. Hàm xử lý việc Bật/Tắt Lớp an toàn
    Private Sub ToggleLayer(layerName As String, isOn As Boolean)
        Dim doc = Application.DocumentManager.MdiActiveDocument
        If doc Is Nothing Then Exit Sub
        Dim db = doc.Database
        Using doc.LockDocument()
            Using tr = db.TransactionManager.StartTransaction()
                Dim lt As LayerTable = tr.GetObject(db.LayerTableId, OpenMode.ForRead)

                ' AutoCAD cannot freeze the current layer, so layer 0 is made current before the
                ' target layer is switched.
                If lt.Has("0") Then
                    db.Clayer = lt("0")
                End If

                If lt.Has(layerName) Then
                    Dim ltr As LayerTableRecord = tr.GetObject(lt(layerName), OpenMode.ForWrite)
                    ltr.IsOff = Not isOn
                    ' Freezing can still throw, for example when the target is layer 0 itself. The
                    ' failure is swallowed, so the layer is only turned off.
                    Try : ltr.IsFrozen = Not isOn : Catch : End Try
                End If
                tr.Commit()
            End Using
        End Using
        ' A layer name that is not found still commits the transaction and regens, but nothing
        ' changes.
        doc.Editor.Regen()
    End Sub

    ' 2. Các hàm sự kiện Click cho CheckBox (Tự động gán Layer)
    Private Sub Visibility_Changed(sender As Object, e As System.Windows.RoutedEventArgs)
        ' Checked events fire while the XAML is still setting initial IsChecked values. They are
        ' ignored until the control is loaded.
        If Not Me.IsLoaded Then Return
        Dim chk = TryCast(sender, System.Windows.Controls.CheckBox)
        If chk Is Nothing Then Return
        ' An indeterminate (Nothing) checkbox state counts as on.
        Dim isOn As Boolean = chk.IsChecked.GetValueOrDefault(True)
        Select Case chk.Name
            Case "chkVanSanh" : ToggleLayer("3D_VAN_SAN", isOn)
            Case "chkVanDayDam" : ToggleLayer("3D_VAN_DAY_DAM", isOn)
            Case "chkVanThanhDam" : ToggleLayer("3D_VAN_THANH_DAM", isOn)
            Case "chkXaGoChinh" : ToggleLayer("3D_XAGO_CHINH", isOn)
            Case "chkXaGoPhu" : ToggleLayer("3D_XAGO_PHU", isOn)
            Case "chkCotChong" : ToggleLayer("3D_COT_CHONG", isOn)
            Case "chkGiang" : ToggleLayer("3D_GIANG", isOn)
            Case "chkBatKich" : ToggleLayer("3D_BAT_KICH", isOn)
            Case "chkChanKich" : ToggleLayer("3D_CHAN_KICH", isOn)

            Case "chk2DGiao"
                ' Toggle từng layer giàn giáo
                Dim doc = Application.DocumentManager.MdiActiveDocument
                If doc Is Nothing Then Return
                Dim db = doc.Database
                Using doc.LockDocument()
                    Using tr = db.TransactionManager.StartTransaction()
                        Dim lt As LayerTable = tr.GetObject(db.LayerTableId, OpenMode.ForRead)
                        If lt.Has("0") Then db.Clayer = lt("0")
                        ' Every layer is opened for write, but only the matching ones are changed.
                        For Each layerId As ObjectId In lt
                            Dim layer As LayerTableRecord = tr.GetObject(layerId, OpenMode.ForWrite)
                            Dim name As String = layer.Name.ToUpper
                            ' The name is uppercased and searched for substrings, so the match
                            ' ignores case. For example, "abc_vk_giao_x" matches "VK_GIAO_".
                            If name.Contains("VK_XAGO") OrElse name.Contains("SC_VANKHUON_SAN_MEO") _
                                OrElse name.Contains("SC_VANKHUON_SAN") OrElse name.Contains("SC_VANKHUON_DAM") _
                                OrElse name.Contains("VK_GIAO_NUT") OrElse name.Contains("SCAFFOLD") _
                                OrElse name.Contains("VKW_GIAO_THANH") OrElse name.Contains("VKW_GIAO_NUT") _
                                OrElse name.Contains("VK_GIAO_") Then
                                layer.IsOff = Not isOn
                                Try : layer.IsFrozen = Not isOn : Catch : End Try
                            End If
                        Next
                        tr.Commit()
                    End Using
                End Using
                doc.Editor.Regen()
        End Select
    End Sub

    Private Sub ISOVIEW_Click(sender As Object, e As System.Windows.RoutedEventArgs)
        Dim ed = Curs.Editor
        Dim psr = ed.SelectImplied

        Dim coIds As New List(Of ObjectId)
        Dim ids As New List(Of ObjectId)

        ' If objects were already selected before the click, that selection is kept and no new
        ' search is made.
        If psr.Status = PromptStatus.OK Then
            coIds = psr.Value.GetObjectIds.ToList
        Else  'Đã Select object thì Không cần chọn nữa, nếu không chọn gì thì lựa chọn
            ' Otherwise, 3DSOLID and *LINE entities carrying the listed xdata application names
            ' are collected. They are made the implied selection because the view command issued
            ' next clears it.
            ids = Mat_Bang_Dam.EDs.SelectAll(ed, 0, "3DSOLID,*LINE", -3, 1001, "MIVELIA.MBD.ColumnInfor.3DSOLID,MIVELIA.MBD.ColumnInfor.3DLINE")
            If ids.Any = True Then ids.SetImpiled   ' do ấn iso là sẽ đẩy ra nên cần select lại.
        End If
        EDs.RunCmdAsync(Me, "_-view _SWiso _vscurrent _e _Zoom _o _p  ")

        ' The next ISOVIEWChange click therefore starts again at index 0 (SE iso).
        i = 0
    End Sub

    Private Sub ISOVIEWChange_Click(sender As Object, e As System.Windows.RoutedEventArgs)

        ' Keeps the stored index inside the four entries of viewIsos.
        If i > 3 Then i = 0
        ' Arguments are evaluated left to right. Increment raises i and returns the new value,
        ' then i - 1 reads the old value, and Min picks it. For example, with i = 3 the result is
        ' Min(4, 3) = 3 (NW iso), and on the next click i = 4 is reset to 0.
        EDs.RunCmdAsync(Me, viewIsos(Math.Min(System.Threading.Interlocked.Increment(i), i - 1)))
    End Sub

    Private Sub TOPVIEW_Click(sender As Object, e As System.Windows.RoutedEventArgs)
        EDs.RunCmdAsync(Me, "_-view _TOP _vscurrent _2d ")
    End Sub

    Private Sub btnTao3DGiao_Click(sender As Object, e As System.Windows.RoutedEventArgs)
        Dim activem As New Active_main
        ' When Kiem_Tra_Ban_Quyen99 is not True, the Active_main dialog is shown modally and the
        ' command is not sent.
        If Not activem.Kiem_Tra_Ban_Quyen99 = True Then
            Application.ShowModalDialog(activem) : Exit Sub
        End If
        EDs.RunCmdAsync(Me, "TAO3DGIAO_SXCAD ") ' Có thể chạy trực tếp mà ko cần thông qua Dialog 
    End Sub


    Private Sub RESET_Click(sender As Object, e As System.Windows.RoutedEventArgs)
        Dim doc = Application.DocumentManager.MdiActiveDocument
        If doc Is Nothing Then Exit Sub
        Dim db = doc.Database
        Dim ed = doc.Editor

        Dim deleteCount = 0
        Using doc.LockDocument()
            Using tr = db.TransactionManager.StartTransaction()
                Dim bt As BlockTable = tr.GetObject(db.BlockTableId, OpenMode.ForRead)
                Dim btr As BlockTableRecord = tr.GetObject(bt(BlockTableRecord.ModelSpace), OpenMode.ForWrite)

                ' Scans only model space.
                For Each objId As ObjectId In btr
                    Dim ent As Entity = TryCast(tr.GetObject(objId, OpenMode.ForRead), Entity)
                    If ent Is Nothing Then Continue For

                    Dim xdata = ent.XData
                    If xdata Is Nothing Then Continue For

                    For Each rb In xdata
                        ' Code 1001 holds an xdata application name. Any entity tagged with
                        ' "VALLAVAN_3D_GIAO" is erased.
                        If rb.TypeCode = 1001 AndAlso rb.Value.ToString() = "VALLAVAN_3D_GIAO" Then
                            ' The entity was opened for read and must be upgraded before Erase.
                            ent.UpgradeOpen()
                            ent.Erase()
                            deleteCount += 1
                            ' Stops at the first matching tag, so each entity is erased and
                            ' counted once.
                            Exit For
                        End If
                    Next
                Next

                tr.Commit()
            End Using
        End Using

        ' Reports the number erased even when it is zero.
        ed.WriteMessage(vbLf & $">> BPTC: Đã xoá thành công {deleteCount} đối tượng mô hình Giáo 3D.")
    End Sub

    Private Sub btn_xuat4D_Click(sender As Object, e As System.Windows.RoutedEventArgs)
        ' Only queues the command string; no check is made before sending it.
        EDs.RunCmdAsync(Me, "GIAO4D_VALLAVAN ") ' Có thể chạy trực tếp mà ko cần thông qua Dialog 
    End Sub


End Class

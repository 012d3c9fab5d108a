' Code-behind of a palette control that gathers inputs and relays its buttons to editor commands.
' The inputs are four layer names, TenCK, a SoluongCK count, a cbThuTuText mode and
' tbKhoangTimText. On load it fills the two combo boxes and passes eight inputs to
' PaletteUtils.AssignSaveAndGetSettings under one section key. The buttons do no drawing
' themselves. Each one queues a command string on a document, so the work runs later in the
' editor's command flow. The counting command there reads this control back through the shared
' palette reference.
Imports System.Windows
Imports Autodesk.AutoCAD.ApplicationServices
Namespace Shop_Thep_BatKy
Public Class TkThepBatKyWPF

    ''' <summary>
    ''' Section key that is passed to AssignSaveAndGetSettings together with the store name
    ''' "VALLAVAN.MBD".
    ''' </summary>
    Private Const AppSection As String = "TkThepBatKyWPF"
    ''' <summary>
    ''' Public and Shared, so every palette instance binds cbThuTuText to the same list object, and
    ''' the entry at index 0 is the default selection on load.
    ''' </summary>
    Public Shared ReadOnly TextModes As New List(Of String) From {
        "Tự động",
        "SLφDK",
        "SLφDK-L",
        "SH-SLφDK",
        "SH-SLφDK-L"
    }

    Private Sub UserControl_Loaded(sender As Object, e As RoutedEventArgs)
        ' Counts are offered as the strings 1 to 10, and index 0 makes 1 the default. The lists
        ' are filled before AssignSaveAndGetSettings receives these combo boxes.
        SoluongCK.ItemsSource = New List(Of String) From {"1", "2", "3", "4", "5", "6", "7", "8", "9", "10"}
        SoluongCK.SelectedIndex = 0
        cbThuTuText.ItemsSource = TextModes
        cbThuTuText.SelectedIndex = 0

        Dim source As New List(Of UIElement)
        source.Add(LayerSteel)
        source.Add(LayerText)
        source.Add(LayerGhiChu)
        source.Add(LayerSH)
        source.Add(TenCK)
        source.Add(SoluongCK)
        source.Add(cbThuTuText)
        source.Add(tbKhoangTimText)
        ' The eight controls go in as one list, so any new input must be added to this list before
        ' this call for its value to join the same settings section.
        Mat_Bang_Dam.PaletteUtils.AssignSaveAndGetSettings(source, "VALLAVAN.MBD", AppSection)
    End Sub

    Private Sub bPickLayerSteel_Click(sender As Object, e As RoutedEventArgs)
        ' PickLayer gets the active document's editor, and its returned string replaces the box
        ' text. The other three pickers do the same for their own boxes.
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

    Private Sub bThongKeBatKy_Click(sender As Object, e As RoutedEventArgs)
        Dim docs As DocumentCollection = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager
        Dim Doc As Document = docs.MdiActiveDocument
        If Doc Is Nothing Then Exit Sub
        ' The trailing space acts as Enter to run the command. The three False arguments mean the
        ' document is not activated and the command is not echoed.
        Doc.SendStringToExecute("ThongKeThepBatKy_VALLAVAN ", False, False, False)
    End Sub

    Private Sub bTimThep_Click(sender As Object, e As RoutedEventArgs)
        Dim docs As DocumentCollection = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager
        Dim Doc As Document = docs.MdiActiveDocument
        If Doc Is Nothing Then Exit Sub
        Doc.SendStringToExecute("TimThepBatKy_VALLAVAN ", False, False, False)
    End Sub

    Private Sub bBoTimThep_Click(sender As Object, e As RoutedEventArgs)
        Dim docs As DocumentCollection = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager
        Dim Doc As Document = docs.MdiActiveDocument
        If Doc Is Nothing Then Exit Sub
        Doc.SendStringToExecute("BoTimThepBatKy_VALLAVAN ", False, False, False)
    End Sub

    Private Sub bThongKeThep_Click(sender As Object, e As RoutedEventArgs)
        Dim docs As DocumentCollection = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager
        Dim Doc As Document = docs.MdiActiveDocument
        If Doc Is Nothing Then Exit Sub
        ' The "_." prefix runs the command by its global name, so it still works when the command
        ' is localized or redefined.
        Doc.SendStringToExecute("_.XTK_SXCAD ", False, False, False)
    End Sub

    Private Sub bChuyenPline_Thep_Click(sender As Object, e As RoutedEventArgs)
        ' Unlike the other buttons, this one takes its document from EDs.DOC() with no Nothing
        ' check. It also passes True as the third argument, which lets the string be queued even
        ' when that document is not active.
        EDs.DOC().SendStringToExecute("STCDThep_VALLAVAN ", False, True, False)
    End Sub

    Private Sub bBlockATTtoText_Thep_Click(sender As Object, e As RoutedEventArgs)
        Dim docs As DocumentCollection = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager
        Dim Doc As Document = docs.MdiActiveDocument
        If Doc Is Nothing Then Exit Sub
        Doc.SendStringToExecute("_.BRU_VALLAVAN ", False, False, False)
    End Sub

End Class
End Namespace

' Code-behind for a WPF panel that holds a stack of KLDamWPF floor panels in the Goals container.
' From here the user can add panels, clear them all after a confirmation, import beams into the
' first panel, export the panels, and start an AutoCAD command. Loading the control creates a
' fresh BeamInfor and one initial panel. The kls field and Goals.Children are updated together,
' but export builds its own list from Goals.Children.
Imports System.Windows.Controls
Imports System.Windows.Markup
Imports System.Windows

Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.ApplicationServices
Namespace Mat_Bang_Dam
Public Class THKLDamWPF
    Public Property CurrentSteel As BeamInfor
    Public SelectedSet As New List(Of ObjectId)

    Public kls As New List(Of KLDamWPF)
    Private Sub UserControl_Loaded(sender As Object, e As RoutedEventArgs)
        Me.CurrentSteel = New BeamInfor
        bAddFloor_Click(Nothing, Nothing)
    End Sub

    Private Sub bAddFloor_Click(sender As Object, e As RoutedEventArgs)
        Dim beamName As String = "S1"
        ' beamName starts as S1, and each KLSanWPF child in Goals replaces it with that child's
        ' name passed through Maths.Increase by 1.
        If Me.Goals.Children.Count > 0 Then
            For Each child In Me.Goals.Children
                If TypeOf child Is KLSanWPF Then
                    beamName = Mat_bang_dam.Maths.Increase(DirectCast(child, KLSanWPF).tbTenSan.Text, 1)
                End If
            Next
        End If
        Dim sb As New KLDamWPF()
        ' The panel is added to both kls and Goals.Children so that the two collections stay in
        ' step.
        kls.Add(sb)
        Me.Goals.Children.Add(sb)
    End Sub

    Private Sub bRemoveFloor_Click(sender As Object, e As RoutedEventArgs)
        If kls.Any Then
            ' The prompt asks, in Vietnamese, whether to delete all counted floors. Only Yes
            ' clears both collections; No and Cancel leave them unchanged.
            Dim isOk = MessageBox.Show("Bạn có muốn xóa toàn bộ sàn thống kê hay không?", "Chương trình Mặt bằng dầm", MessageBoxButton.YesNoCancel)
            If isOk = MessageBoxResult.Yes Then
                kls = New List(Of KLDamWPF)
                Goals.Children.Clear()
            End If
        End If
    End Sub
    
    Private Sub bExportCountingCDS_Click(sender As Object, e As RoutedEventArgs)
        Dim actmian As New Active_main
        ' Export runs only if the Active_main check passes. Otherwise a new Active_main is shown
        ' as a modal dialog inside AutoCAD.
        Dim resulted = actmian.Kiem_Tra_Ban_Quyen99
        If resulted = True Then
            ' This local list shadows the field and is filled from the children currently shown.
            Dim kls As New List(Of KLDamWPF)
            For Each child In Goals.Children
                kls.Add(child)
            Next
            ExportKLDamWPF.Export(kls)
        Else
            Dim Act_sub As New Active_main
            Autodesk.AutoCAD.ApplicationServices.Application.ShowModalDialog(Act_sub)
        End If
    End Sub

    Private Sub bImport_Click(sender As Object, e As RoutedEventArgs)
        Try
            Dim beams = mat_bang_dam.ImportBeams.ReadFromFolders
            ' Beams go only into the first panel, because Exit For stops after it. Each beam
            ' becomes a row numbered from 1 by its position in the list.
            If beams.Any AndAlso Me.Goals.Children.Count > 0 Then
                For Each child As KLDamWPF In Me.Goals.Children
                    child.FLS.Beams = beams
                    For Each beam In child.FLS.Beams
                        Dim item = New BeamInforWPF(beam, child.FLS.Beams.IndexOf(beam) + 1)
                        item.FLS = child.FLS
                        child.Goals.Children.Add(item)
                    Next
                    Exit For
                Next
            End If
        Catch ex As Exception
            ' Any failure while reading or building rows is reported through EDs.WriteLine instead
            ' of being thrown further.
            mat_bang_dam.EDs.WriteLine(ex.Message)
        End Try
    End Sub

    Private Sub Lay_kich_thuoc_1Dam_Click(sender As Object, e As RoutedEventArgs)
        Dim doc = Core.Application.DocumentManager
        Dim meddi = doc.MdiActiveDocument
        If meddi Is Nothing Then
            Return
        End If
        ' The trailing space acts as Enter, so the command runs. Nothing is sent when no drawing
        ' is active.
        meddi.SendStringToExecute("_.LKD1_VALLAVAN ", False, False, False)
    End Sub
End Class
End Namespace

' Code-behind for a WPF panel that holds a stack of KLDamWPF tables in Goals. It adds tables,
' clears them, imports beams into them, exports them and starts an AutoCAD command. On load the
' panel creates one table. The kls list is kept alongside Goals.Children when tables are added or
' cleared. Export rebuilds its list from Goals.Children instead.
Imports System.Windows.Controls
Imports System.Windows
Imports Microsoft.Win32
Imports Autodesk.AutoCAD.ApplicationServices.Core
Imports Autodesk.AutoCAD.DatabaseServices
Imports System.Runtime.InteropServices
Imports System.Windows.Interop
Imports sxcad.sxCAD
Namespace Mat_Bang_Dam
Public Class THKLDamWPF : Inherits System.Windows.Controls.UserControl
    Public Property CurrentSteel As BeamInfor
    Public SelectedSet As New List(Of ObjectId)
    Public kls As New List(Of KLDamWPF)
    Private Sub UserControl_Loaded(sender As Object, e As RoutedEventArgs)
        CurrentSteel = New BeamInfor()
        bAddFloor_Click(Nothing, Nothing)
    End Sub
    Private Sub bAddFloor_Click(sender As Object, e As RoutedEventArgs)
        ' This local string hides the CurrentSteel property inside this handler.
        Dim CurrentSteel As String = "S1"
        If Goals.Children.Count > 0 Then
            Dim goal As Object
            For Each goal In Goals.Children
                Dim sGoal As KLSanWPF = TryCast(goal, KLSanWPF)
                If sGoal IsNot Nothing Then
                    CurrentSteel = Increase(sGoal.tbTenSan.Text, 1)
                End If
            Next
        End If
        ' Each new table goes both into kls and into the visible Goals panel.
        Dim wf As New KLDamWPF()
        kls.Add(wf)
        Goals.Children.Add(wf)
    End Sub
    Private Sub bRemoveFloor_Click(sender As Object, e As RoutedEventArgs)
        If kls.Any Then
            ' Only a Yes answer clears the tables. No, Cancel or closing the box leaves them
            ' unchanged.
            If MessageBox.Show("Bạn có muốn xóa toàn bộ sàn thống kê hay không?",
                               "Chương trình Mặt bằng dầm", MessageBoxButton.YesNoCancel) = MessageBoxResult.Yes Then
                kls = New List(Of KLDamWPF)
                Goals.Children.Clear()
            End If
        End If
    End Sub
    Private Sub bExportCountingCDS_Click(sender As Object, e As RoutedEventArgs)
        Try
            Dim wf As Active_main = New Active_main()
            ' When the licence check returns False, the licence dialog opens modally and nothing
            ' is exported.
            If wf.Kiem_Tra_Ban_Quyen99() = False Then Autodesk.AutoCAD.ApplicationServices.Application.ShowModalDialog(wf) : Exit Sub
            Dim kls As New List(Of KLDamWPF)
            Dim child As KLDamWPF
            ' Every child of Goals is cast to KLDamWPF. A child of another type throws, and the
            ' Catch below reports that error.
            For Each child In Goals.Children
                kls.Add(child)
            Next
            ExportKLDamWPF.Export(kls)
        Catch ex As Exception
            ' The error shows both the message and the stack trace.
            MessageBox.Show($"Lỗi xuất KT dầm: {ex.Message}{vbCrLf}{ex.StackTrace}", "Lỗi", MessageBoxButton.OK, MessageBoxImage.Error)
        End Try
    End Sub
    Private Sub bImport_Click(sender As Object, e As RoutedEventArgs)
        Try
            Dim bis = ImportBeams.ReadFromFolders
            ' Only the first KLDamWPF table receives the imported beams, because of the Exit For
            ' below.
            If bis.Any AndAlso Goals.Children.Count > 0 Then
                For Each kl As KLDamWPF In Goals.Children
                    kl.FLS.Beams = bis
                    ' Only the old BeamInforWPF rows are removed. Other children of the table
                    ' stay.
                    For Each oldRow In kl.Goals.Children.OfType(Of BeamInforWPF)().ToList()
                        kl.Goals.Children.Remove(oldRow)
                    Next
                    For Each bi In kl.FLS.Beams
                        ' Rows are numbered from 1 using IndexOf. If the same beam object appears
                        ' twice, both rows get the number of its first position.
                        Dim wf = New BeamInforWPF(bi, kl.FLS.Beams.IndexOf(bi) + 1)
                        wf.FLS = kl.FLS
                        kl.Goals.Children.Add(wf)
                    Next
                    Exit For
                Next
            End If
        Catch ex As Exception
            EDs.WriteLine(ex.Message, "")
        End Try
    End Sub

    Private Sub Lay_kich_thuoc_1Dam_Click(sender As Object, e As RoutedEventArgs)
        Dim docMgr = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager
        Dim mdiActiveDoc = docMgr.MdiActiveDocument
        If mdiActiveDoc Is Nothing Then Return
        ' The trailing space acts as Enter and runs the command. The three False arguments send it
        ' without activating the document, wrapping up an inactive document or echoing the
        ' command. With no active document, the handler returns first.
        mdiActiveDoc.SendStringToExecute($"_.LKD1_SXCAD ", False, False, False)
    End Sub
End Class
End Namespace

' Shows a bill-of-materials list in a grid and hands the export off to an AutoCAD command. Each
' export button sets a dialog result, queues a command on the active drawing, then closes the
' window.
Imports System.Windows
Imports System.Windows.Controls
Imports Autodesk.AutoCAD.DatabaseServices

Public Class BOMItem
    Public Property STT As Integer
    Public Property TenVatTu As String
    Public Property DonVi As String
    Public Property SoLuong As Double
    Public Property GhiChu As String
    ''' <summary>
    ''' Starts as an empty list, so a new row never has a null ID collection.
    ''' </summary>
    Public Property ListIds As New List(Of ObjectId)
End Class

Partial Public Class GiaoRinglockBOM_WPF
    Inherits Window
    Public Property BOMData As List(Of BOMItem)

    Public Sub New(ByVal data As List(Of BOMItem))
        InitializeComponent()
        BOMData = data
        ' The grid shows this same list, and List(Of T) raises no change events, so rows added
        ' later won't appear.
        dgBOM.ItemsSource = BOMData
    End Sub

    Private Sub btnExportExcel_Click(sender As Object, e As RoutedEventArgs) Handles btnExportExcel.Click
        Me.DialogResult = False
        If Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument IsNot Nothing Then
            ' The trailing space acts as Enter. The command is queued rather than run inside this
            ' handler, and it is not echoed.
            Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.SendStringToExecute("QTO_RINGLOCK_EXCEL ", True, False, False)
        End If
        Me.Close()
    End Sub

    Private Sub btnExportCAD_Click(sender As Object, e As RoutedEventArgs) Handles btnExportCAD.Click
        Me.DialogResult = True
        If Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument IsNot Nothing Then
            Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.SendStringToExecute("QTO_RINGLOCK_CAD ", True, False, False)
        End If
        Me.Close()
    End Sub
End Class

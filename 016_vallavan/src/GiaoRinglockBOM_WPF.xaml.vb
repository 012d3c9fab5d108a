' Shows bill-of-materials rows in a WPF grid and hands off to one of two AutoCAD commands: the
' constructor binds the given list to the grid, and each button sets the dialog result, queues its
' command on the active drawing, then closes.
Imports Autodesk.AutoCAD.DatabaseServices
Imports System.Windows
Imports Application = Autodesk.AutoCAD.ApplicationServices.Core.Application

Public Class BOMItem
    Public Property STT As Integer
    Public Property TenVatTu As String
    Public Property DonVi As String
    Public Property SoLuong As Double
    Public Property GhiChu As String
    ''' <summary>
    ''' Starts as an empty list for each item, so ids can be added without a null check.
    ''' </summary>
    Public Property ListIds As New List(Of ObjectId)
End Class

Public Class GiaoRinglockBOM_WPF
    Public Property BOMData As List(Of BOMItem)

    Public Sub New(ByVal data As List(Of BOMItem))
        InitializeComponent()
        BOMData = data
        ' The grid is bound to the caller's own list, not a copy.
        dgBOM.ItemsSource = BOMData

    End Sub

    Private Sub btnExportExcel_Click(sender As Object, e As RoutedEventArgs) Handles btnExportExcel.Click
        Me.DialogResult = False
        If Application.DocumentManager.MdiActiveDocument IsNot Nothing Then
            ' The trailing space submits the command, which is queued rather than run here.
            Application.DocumentManager.MdiActiveDocument.SendStringToExecute("QTO_RINGLOCK_EXCEL ", True, False, False)
        End If
        Me.Close()
    End Sub

    Private Sub btnExportCAD_Click(sender As Object, e As RoutedEventArgs) Handles btnExportCAD.Click
        Me.DialogResult = True
        If Application.DocumentManager.MdiActiveDocument IsNot Nothing Then
            Application.DocumentManager.MdiActiveDocument.SendStringToExecute("QTO_RINGLOCK_CAD ", True, False, False)
        End If
        Me.Close()
    End Sub
End Class

Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.Windows

Namespace Shop_Thep_Dam
Public Class DamThuHoiPaletteSet
    Inherits PaletteSet

    ''' <summary>
    ''' Shared, so all instances use one flag. It starts False. Activation and closing record the
    ''' current visibility; opening keeps a shown palette and shows again one recorded as shown.
    ''' </summary>
    Private Shared wasVisible As Boolean = False

    Public Sub New(name As String, guid As Guid)
        MyBase.New(name, guid)
        ' Each instance attaches its own handlers.
        AddHandler Autodesk.AutoCAD.ApplicationServices.Application.DocumentManager.DocumentCreated, AddressOf OnDocumentOpened
        AddHandler Autodesk.AutoCAD.ApplicationServices.Application.DocumentManager.DocumentToBeDestroyed, AddressOf OnDocumentClosing
        AddHandler Autodesk.AutoCAD.ApplicationServices.Application.DocumentManager.DocumentActivated, AddressOf OnDocumentActivated
    End Sub

    Private Sub OnDocumentOpened(sender As Object, e As Autodesk.AutoCAD.ApplicationServices.DocumentCollectionEventArgs)
        ' Nếu có document hợp lệ và trước đó được hiển thị, mở lại PaletteSet
        Me.Visible = e.Document IsNot Nothing AndAlso (wasVisible OrElse Me.Visible)
    End Sub


    Private Sub OnDocumentClosing(sender As Object, e As Autodesk.AutoCAD.ApplicationServices.DocumentCollectionEventArgs)
        ' Records the current visibility.
        wasVisible = Me.Visible
    End Sub
    Private Sub OnDocumentActivated(sender As Object, e As DocumentCollectionEventArgs)

        ' Cập nhật trạng thái ngay khi document kích hoạt
        wasVisible = Me.Visible
    End Sub
End Class
End Namespace

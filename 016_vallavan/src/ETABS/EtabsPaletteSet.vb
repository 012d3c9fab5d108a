' Docks a two-tab palette holding the ETABS export and load views and keeps its visibility in step
' with document switching. wasVisible records whether the palette was shown when a document is
' deactivated or closed. That value is reapplied when another document becomes current or is
' created. Switching documents also reloads the data of the export view.
Imports Autodesk.AutoCAD.Windows
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.ApplicationServices

Namespace ETABS
Public Class EtabsPaletteSet
    Inherits PaletteSet
    Private Shared wasVisible As Boolean = False
    ''' <summary>The command that shows the palette.</summary>
    Private Const ETABS_Command As String = "MHE_VALLAVAN"

    Sub New()

        MyBase.New("ETABS Output", ETABS_Command, New Guid("{0E64C976-CD0A-4F91-BE9E-A6A98CA26B4E}"))
        Me.MinimumSize = New System.Drawing.Size(400, 600)
        Me.DockEnabled = DockSides.Left Or DockSides.Right
        ' Both views must already exist in EtabsCommands, which ShowEtabsPalette ensures by
        ' creating them before the palette.
        AddVisual("Xuất ETABS", EtabsCommands._EtabsExportWPF, True)
        AddVisual("Tải trọng", EtabsCommands._TaiTrongWPF, True)

        Dim docs As DocumentCollection = Application.DocumentManager
        AddHandler docs.DocumentBecameCurrent,
            Sub(s As Object, e As DocumentCollectionEventArgs)
                Visible = e.Document IsNot Nothing AndAlso wasVisible
            End Sub
        AddHandler docs.DocumentCreated,
            Sub(s As Object, e As DocumentCollectionEventArgs)
                Visible = wasVisible
            End Sub
        AddHandler docs.DocumentToBeDeactivated,
            Sub(s As Object, e As DocumentCollectionEventArgs)
                wasVisible = Visible  ' Ghi nhớ trạng thái trước khi ẩn
            End Sub
        AddHandler docs.DocumentToBeDestroyed,
            Sub(s As Object, e As DocumentCollectionEventArgs)
                wasVisible = Visible
                ' When the last open document closes, the palette is hidden.
                If docs.Count = 1 Then Visible = False
            End Sub
        ' Tải lại dữ liệu khi chuyển bản vẽ
        AddHandler docs.DocumentBecameCurrent,
            Sub(s As Object, e As DocumentCollectionEventArgs)
                If EtabsCommands._EtabsExportWPF IsNot Nothing Then
                    EtabsCommands._EtabsExportWPF.ReloadData()
                End If
            End Sub
    End Sub

End Class
End Namespace

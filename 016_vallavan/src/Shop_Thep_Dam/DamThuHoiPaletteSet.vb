Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.Windows

Namespace Shop_Thep_Dam
    Public Class DamThuHoiPaletteSet
        Inherits PaletteSet

        Private Shared wasVisible As Boolean = False

        Public Sub New()
            ' The GUID keys the saved palette layout, so changing it loses that layout.
            MyBase.New("Dầm thu hồi", "dam_thu_hoi", New Guid("8E9F0A12-3B4C-4567-8901-23B90118DE02"))

            ' Set size options
            MinimumSize = New System.Drawing.Size(300, 340)
            Size = New System.Drawing.Size(300, 340)

            ' Style settings
            Style = PaletteSetStyles.ShowAutoHideButton Or
                    PaletteSetStyles.ShowCloseButton Or
                    PaletteSetStyles.ShowPropertiesMenu Or
                    PaletteSetStyles.Snappable Or
                    PaletteSetStyles.UsePaletteNameAsTitleForSingle

            Dim docs As DocumentCollection = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager

            AddHandler docs.DocumentActivated,
                Sub(s, e) Visible = e.Document IsNot Nothing AndAlso wasVisible

            AddHandler docs.DocumentCreated,
                Sub(s, e) Visible = wasVisible

            ' Record visibility before switching so the next activated drawing can restore it.
            AddHandler docs.DocumentToBeDeactivated,
                Sub(s, e) wasVisible = Me.Visible

            AddHandler docs.DocumentToBeDestroyed,
                Sub(s, e)
                    wasVisible = Me.Visible
                    ' Count still includes the drawing being closed, so 1 means it is the last one
                    ' and the panel hides.
                    If docs.Count = 1 Then Me.Visible = False
                End Sub

            Dim _dam As New Ctr_SxDamThuHoi
            AddVisual("Dầm thu hồi", _dam, True)
        End Sub
    End Class
End Namespace

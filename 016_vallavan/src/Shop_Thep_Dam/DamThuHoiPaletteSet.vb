' A dockable AutoCAD palette set that hosts five WPF views, each stored in a shared MyCommands
' field when it is built. A shared flag records whether the palette was showing before a drawing
' was deactivated or closed. Document-manager events then restore that visibility when a drawing
' is activated or created.
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.Windows

Namespace Shop_Thep_Dam
    Public Class DamThuHoiPaletteSet
        Inherits PaletteSet

        ''' <summary>
        ''' This is shared across instances, saved before deactivation or destruction, and read on
        ''' activation or creation.
        ''' </summary>
        Private Shared wasVisible As Boolean = False

        Public Sub New()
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

            ' e.Document is Nothing when no drawing is active, so the palette stays hidden then
            ' whatever wasVisible says.
            AddHandler docs.DocumentActivated,
                Sub(s, e) Visible = e.Document IsNot Nothing AndAlso wasVisible

            AddHandler docs.DocumentCreated,
                Sub(s, e) Visible = wasVisible

            AddHandler docs.DocumentToBeDeactivated,
                Sub(s, e) wasVisible = Me.Visible

            AddHandler docs.DocumentToBeDestroyed,
                Sub(s, e)
                    wasVisible = Me.Visible
                    ' A count of 1 means the last drawing is closing, so the palette hides, but
                    ' wasVisible is already saved for the next drawing to restore.
                    If docs.Count = 1 Then Me.Visible = False
                End Sub

            ' DTH_VALLAVAN, VCD_VALLAVAN and VDC_VALLAVAN open tabs 0, 1 and 3; the views are the hub's shared ones.
            MyCommands._DamThuHoiWPF = New DamThuHoiWPF : AddVisual("Dầm thu hồi", MyCommands._DamThuHoiWPF, True)
            MyCommands._DamMatCatWPF = New DamMatCatWPF : AddVisual("Mặt cắt dầm", MyCommands._DamMatCatWPF, True)
            MyCommands._DamNhieuToaDoWPF = New DamNhieuToaDoWPF : AddVisual("Dầm nhiều tọa độ", MyCommands._DamNhieuToaDoWPF, True)
            MyCommands._DamCongWPF = New DamCongWPF : AddVisual("Dầm cong", MyCommands._DamCongWPF, True)
            ' Tabs are numbered in the order of these AddVisual calls, so reordering them shifts
            ' the indices that commands select.
            MyCommands._CotMatCatWPF = New CotMatCatWPF : AddVisual("Mặt cắt cột", MyCommands._CotMatCatWPF, True)
        End Sub
    End Class
End Namespace

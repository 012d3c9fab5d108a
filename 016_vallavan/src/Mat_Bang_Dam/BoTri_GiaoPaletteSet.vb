' Builds an AutoCAD palette set whose four tabs host WPF views held in shared MyCommands fields,
' creating each view only if none exists yet, and carries the palette's visibility across drawing
' switches.
Imports Autodesk.AutoCAD.Windows
Namespace Mat_Bang_Dam
Public Class BoTri_GiaoPaletteSet
    Inherits PaletteSet

    ''' <summary>
    ''' Shared flag that is saved when a document is about to be deactivated and read on the next
    ''' activation.
    ''' </summary>
    Private Shared wasVisible As Boolean = False

    ''' <summary>
    ''' The panel of BTG_VALLAVAN: wedge and ringlock scaffold layout, their settings and the 3D model.
    ''' </summary>
    Sub New()
        MyBase.New("Bố trí giáo")
        If MyCommands._GiaoNemWPF Is Nothing Then MyCommands._GiaoNemWPF = New GiaoNemWPF
        If MyCommands._GiaoRinglockWPF Is Nothing Then MyCommands._GiaoRinglockWPF = New GiaoRinglockWPF
        If MyCommands._CaiDatGiaoWPF Is Nothing Then MyCommands._CaiDatGiaoWPF = New CaiDatGiaoWPF
        If MyCommands._Tao3DWPF Is Nothing Then MyCommands._Tao3DWPF = New Tao3DGiaoWPF
        AddVisual("Giáo nêm", MyCommands._GiaoNemWPF)
        AddVisual("Giáo Ringlock", MyCommands._GiaoRinglockWPF)
        AddVisual("Cài đặt", MyCommands._CaiDatGiaoWPF)
        AddVisual("3D", MyCommands._Tao3DWPF)
        AddHandler Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.DocumentToBeDeactivated, Sub(s, e) wasVisible = Visible
        ' Shows the palette again only if it was visible before the switch and the activated
        ' document is not Nothing.
        AddHandler Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.DocumentActivated, Sub(s, e) Visible = e.Document IsNot Nothing AndAlso wasVisible
    End Sub

End Class

End Namespace

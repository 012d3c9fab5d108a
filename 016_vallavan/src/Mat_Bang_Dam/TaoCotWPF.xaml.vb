Imports System.Windows
Imports System.Windows.Controls

Namespace Mat_Bang_Dam
''' <summary>
''' The "Cột" tab of the plan palette (MyCommands.taocotwpf). BKMPalette fills CLS and the edit
''' boxes from the columns picked in the drawing; the boxes are saved as SXCAD.MBD/TaoCotWPF
''' settings, which AddColumnItems, HoanThienMBCot and TonghopCot read.
''' </summary>
Partial Public Class TaoCotWPF
    Public CLS As New List(Of ColumnInfor)
    Public Sub New()
        InitializeComponent()
        PaletteUtils.AssignSaveAndGetSettings(New List(Of UIElement) From {tbTienTo, tbChieuCao, tbChieuCaoCot}, "SXCAD.MBD", "TaoCotWPF")
    End Sub
    ''' <summary>
    ''' The column type typed in the edit boxes, which replaces every picked column.
    ''' </summary>
    Function ReadColumn() As ColumnInfor
        Dim cl As New ColumnInfor With {.Name = tbTienToKhac.Text,
            .B = Maths.CDouble(BxKhac.Text, 0), .H = Maths.CDouble(HyKhac.Text, 0),
            .Left = Maths.CDouble(tbLeftKhac.Text, 0), .Bottom = Maths.CDouble(tbBottomKhac.Text, 0),
            .Height = Maths.CDouble(tbChieuCaoCot.Text, 0)}
        Return cl
    End Function
    Private Sub bSyncColumn_Click(sender As Object, e As RoutedEventArgs)
        ColumnSync.Sync(CLS, ReadColumn())
    End Sub
    Private Sub bHoanThien_Click(sender As Object, e As RoutedEventArgs)
        HoanThienMBCot.HoanThienMb()
    End Sub
End Class
End Namespace

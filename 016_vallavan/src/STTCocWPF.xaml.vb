' Code-behind for the WPF panel that drives pile numbering in the active drawing. When the control
' initializes it fills the sort-order combo box, and on load it selects a default entry. Three
' buttons run separate actions: one copies the pile plan, one sets up a dimension style and
' dimensions the piles, and one starts the numbering command. The numbering button copies every
' form value into the shared sys_STT_COC object and then queues a drawing command, so that command
' reads its settings from that object rather than from this control.
Imports System.Windows
Imports Autodesk.AutoCAD.ApplicationServices
Imports Application = Autodesk.AutoCAD.ApplicationServices.Core.Application
Imports vallavan.Mat_Bang_Dam

Public Class STTCocWPF
    Private Sub UserControl_Initialized(sender As Object, e As EventArgs)
        AddCOB()
    End Sub
    Private Sub UserControl_Loaded(sender As Object, e As RoutedEventArgs)
        ' Initialized fires before Loaded, so the six items from AddCOB already exist here; index
        ' 2 selects "Trên, Dưới - Trái, Phải".
        cbxSortOption.SelectedIndex = 2
    End Sub
    Private Sub btnCopyMBCoc_Click(sender As Object, e As RoutedEventArgs)
        CopyMatBangCocs.Copy()
    End Sub
    Private Sub bDimCoc_Click(sender As Object, e As RoutedEventArgs)
        ' The panel is modeless, so the drawing must be locked before the dimension style and
        ' dimensions are written to it.
        Using Curs.Document.LockDocument()
            Dim _Height As Double = ToDouble(txtHeight.Text, 100)
            ' The text size is the height divided by 2.5; a height of 100 gives 40.
            Dim Textstyle As Double = _Height / 2.5
            Khoi_Tao_Dim_Style(Textstyle)
            Mat_Bang_Dam.MyCommands.cmd_dimcot_vb(_Height)
        End Using
    End Sub
    Private Sub btnSelect_Click(sender As Object, e As RoutedEventArgs)
        Khoi_Tao_sxcad()
        Using EDs.DOC.LockDocument()
            ' The settings must be stored before the command is queued.
            sys_STT_COC.txtHeight = txtHeight.Text
            sys_STT_COC.txtDeltaX = txtDeltaX.Text
            sys_STT_COC.txtDeltaY = txtDeltaY.Text
            ' Val reads only the leading number in the combo text, so "10mm" gives 10 and text
            ' with no leading digits gives 0.
            sys_STT_COC.cob_lam_tron = Val(cob_lam_tron.Text)
            sys_STT_COC.txtPrefix = txtPrefix.Text
            sys_STT_COC.txtSuffix = txtSuffix.Text
            sys_STT_COC.txtNumStart = txtNumStart.Text
            sys_STT_COC.cbxSortOption = cbxSortOption.SelectedIndex

            Dim _doc As Document = Application.DocumentManager.MdiActiveDocument
            ' The trailing space acts as Enter and submits the command. The command only runs
            ' after this handler returns, which is why the settings above are written first.
            _doc.SendStringToExecute("THONGKETOADO_SXCAD ", True, False, False)
        End Using
    End Sub
    Sub AddCOB()
        cbxSortOption.ItemsSource = New List(Of String) From {
            "Theo đài hoặc khu vực chọn (Trên, Dưới - Trái, Phải)",
            "Theo đài hoặc khu vực chọn (Trái, Phải - Trên, Dưới)",
            "Trên, Dưới - Trái, Phải",
            "Trái, Phải - Trên, Dưới",
            "Phải, Trái - Trên, Dưới",
            "Phải, Trái - Dưới, Trên"
        }
    End Sub
End Class

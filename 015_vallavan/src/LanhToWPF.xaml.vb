' A WPF user control, run inside AutoCAD, that gathers sizes, bar counts and bar diameters from
' its inputs, copies them into the shared sys_LanhTo object and then queues AutoCAD commands that
' draw or tabulate from that object. Three radio buttons pick a type 1, 2 or 3, which changes the
' preview image and shows or hides the second set of inputs. The combo lists are filled on
' Initialized, and defaults are checked on Loaded.
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Documents
Imports Autodesk.AutoCAD.ApplicationServices.Core
Imports Autodesk.AutoCAD.EditorInput
Partial Public Class LanhToWPF
    Sub New()
        ' This call is required by the designer.
        InitializeComponent()
        ' Add any initialization after the InitializeComponent() call.
    End Sub
    ' Add this function to add COMBOBOX
    Private Sub UserControl_Initialized(sender As Object, e As EventArgs)
        ' Initialized fires before Loaded, so the combo lists are filled before the default
        ' selections are applied.
        AddCOB()
    End Sub
    Private Sub UserControl_Loaded(sender As Object, e As RoutedEventArgs)
        ' Type 1 and the checkbox are checked by default, so a fresh control sends Loai_LT = 1 and
        ' Tuong_Xay_Chen = 1 unless the user changes them.
        Ra_melronia.IsChecked = True
        cob_tuong_xay.IsChecked = True
    End Sub

    Private Sub btnXuatKL_Click(sender As Object, e As RoutedEventArgs)
        Dim doc As Autodesk.AutoCAD.ApplicationServices.Document = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
        ' The trailing space acts as Enter. The command is queued and runs only after this handler
        ' returns, with the document activated and the command not echoed.
        doc.SendStringToExecute("TKL_VALLAVAN ", True, False, False)
    End Sub

    Private Sub btnVeMB_Click(sender As Object, e As RoutedEventArgs)
        Khoi_Tao_sxcad()
        ' The document is locked because these handlers run from a UI event outside an AutoCAD
        ' command context.
        Using EDs.DOC.LockDocument
            With sys_LanhTo
                ' Val reads only the leading numeric part of the text, so "12abc" gives 12, and
                ' blank or non-numeric text gives 0 without raising an error.
                .NgamTuong_LT = Val(txtNgamTuong.Text)
                .B1_LT = Val(txtB1.Text)
                .B2_LT = Val(txtB2.Text)
                .H1_LT = Val(txtH1.Text)
                .H2_LT = Val(txtH2.Text)
                .CDo_LT = Val(txtCDO.Text)
                .SL1_LT = Val(txtSL1.Text)
                .Fi1_LT = Val(txtFi1.Text)
                .Fi2_LT = Val(txtFi2.Text)
                .A2_LT = Val(txtA2.Text)
                .Fi3_LT = Val(txtFi3.Text)
                .A3_LT = Val(txtA3.Text)
                .Fi4_LT = Val(txtFi4.Text)
                .A4_LT = Val(txtA4.Text)

                ' This gives 1, 2 or 3 for the checked radio button, or 0 if none is checked.
                ' These are the same values AnHien shows in txt_melronia.
                .Loai_LT = If(Ra_melronia.IsChecked, 1, If(Ra_melronia_dung.IsChecked, 2, If(Ra_o_vang.IsChecked, 3, 0)))
                ' IsChecked is a nullable Boolean, and a null state falls to 0 here.
                .Tuong_Xay_Chen = If(cob_tuong_xay.IsChecked, 1, 0)
            End With
            Dim doc As Autodesk.AutoCAD.ApplicationServices.Document = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
            ' The command runs after this handler finishes, so it reads the sys_LanhTo values set
            ' above. The message is written straight away, before that command runs.
            doc.SendStringToExecute("VELANHTO_VALLAVAN ", True, False, False)
            Dim ed As Editor = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Editor
            ed.WriteMessage(vbLf & "sxCAD chúc bạn làm việc hiệu quả *_*")
        End Using
    End Sub

    ' với đối tượng là Mặt cắt
    Private Sub btnVeMatCat_Click(sender As Object, e As RoutedEventArgs)
        Khoi_Tao_sxcad()
        ' Only the checkbox and the two scales are refreshed here. All other sys_LanhTo fields
        ' keep whatever the last plan-drawing click stored.
        sys_LanhTo.Tuong_Xay_Chen = If(cob_tuong_xay.IsChecked, 1, 0)
        sys_LanhTo.TyLeMatCat = ToDouble(tbTyLeMatCat.Text, 25)
        sys_LanhTo.TyLeMatBang = ToDouble(tbTyLeMatBang.Text, 60)
        Using EDs.DOC.LockDocument
            Dim formKT As New Active_main
            ' When the check fails, the dialog is shown and no command is queued. Exit Sub still
            ' disposes the document lock through the Using block.
            If Not formKT.Kiem_Tra_Ban_Quyen99 Then
                Autodesk.AutoCAD.ApplicationServices.Application.ShowModalDialog(formKT)
                Exit Sub
            End If
            Dim doc As Autodesk.AutoCAD.ApplicationServices.Document = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
            doc.SendStringToExecute("THONGKELANHTO_SXCAD ", True, False, False)
        End Using
    End Sub
    Sub AddCOB()
        ' don vi la mm
        Dim listSoLuong As New List(Of String) From {"2", "3", "4", "6", "8"}
        ' The items are strings, and btnVeMB_Click turns the chosen text into numbers with Val.
        txtSL1.ItemsSource = listSoLuong
        ' cac cay thep phai co duong kinh lon hon 5mm
        Dim listD As New List(Of String) From {"6", "8", "10", "12", "14", "16", "18", "20", "22", "25", "32"}
        txtFi1.ItemsSource = listD ' Duong Kinh cay thep
        ' txtFi1 uses listD, while txtFi2 to txtFi4 each get a new list with the same values, so
        ' no two boxes share one list object.
        txtFi2.ItemsSource = New List(Of String) From {"6", "8", "10", "12", "14", "16", "18", "20", "22", "25", "32"}
        txtFi3.ItemsSource = New List(Of String) From {"6", "8", "10", "12", "14", "16", "18", "20", "22", "25", "32"}
        txtFi4.ItemsSource = New List(Of String) From {"6", "8", "10", "12", "14", "16", "18", "20", "22", "25", "32"}
    End Sub
    Private Sub CheckBox_Checked(sender As Object, e As RoutedEventArgs)
        ' Visibility is updated first, then the image for the checked type. If no button is
        ' checked, the image stays as it was.
        AnHien()
        If Ra_melronia.IsChecked Then
            ImgLoaiLanhTo.Source = Tao_Thep.Extras.ToImageSource(My.Resources.Melronia)
        End If
        If Ra_melronia_dung.IsChecked Then
            ImgLoaiLanhTo.Source = Tao_Thep.Extras.ToImageSource(My.Resources.lanhtodung)
        End If
        If Ra_o_vang.IsChecked Then
            ImgLoaiLanhTo.Source = Tao_Thep.Extras.ToImageSource(My.Resources.o_vang)
        End If
    End Sub
    ''' <summary>
    ''' Types 1 and 2 collapse the same second-set inputs and labels, which also frees their layout
    ''' space, while type 3 shows them all. If nothing is checked, nothing changes, including
    ''' txt_melronia.
    ''' </summary>
    Private Sub AnHien()
        If Ra_melronia.IsChecked Then
            txt_melronia.Content = 1
            txtB2.Visibility = Visibility.Collapsed
            txtH2.Visibility = Visibility.Collapsed
            txtFi3.Visibility = Visibility.Collapsed
            txtA3.Visibility = Visibility.Collapsed
            txtFi4.Visibility = Visibility.Collapsed
            txtA4.Visibility = Visibility.Collapsed
            lbl1.Visibility = Visibility.Collapsed
            lbl2.Visibility = Visibility.Collapsed
            lbl3.Visibility = Visibility.Collapsed
            lbl4.Visibility = Visibility.Collapsed
        Else
            If Ra_melronia_dung.IsChecked Then
                txt_melronia.Content = 2
                txtB2.Visibility = Visibility.Collapsed
                txtH2.Visibility = Visibility.Collapsed
                txtFi3.Visibility = Visibility.Collapsed
                txtA3.Visibility = Visibility.Collapsed
                txtFi4.Visibility = Visibility.Collapsed
                txtA4.Visibility = Visibility.Collapsed
                lbl1.Visibility = Visibility.Collapsed
                lbl2.Visibility = Visibility.Collapsed
                lbl3.Visibility = Visibility.Collapsed
                lbl4.Visibility = Visibility.Collapsed
            Else
                If Ra_o_vang.IsChecked Then
                    txt_melronia.Content = 3
                    txtB2.Visibility = Visibility.Visible
                    txtH2.Visibility = Visibility.Visible
                    txtFi3.Visibility = Visibility.Visible
                    txtA3.Visibility = Visibility.Visible
                    txtFi4.Visibility = Visibility.Visible
                    txtA4.Visibility = Visibility.Visible
                    lbl1.Visibility = Visibility.Visible
                    lbl2.Visibility = Visibility.Visible
                    lbl3.Visibility = Visibility.Visible
                    lbl4.Visibility = Visibility.Visible
                End If
            End If
        End If
    End Sub
End Class

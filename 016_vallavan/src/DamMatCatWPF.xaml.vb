' Builds the settings panel for a beam cross-section drawing inside AutoCAD, fills its drop-downs
' and shows or hides the optional bar rows. On load the combo boxes get their item lists and
' initial picks, the optional rows are hidden, and the listed controls are handed to
' AssignSaveAndGetSettings. The draw button copies every field into a new DamMatCat and passes it
' to VeDamMatCat.bwo. The checkbox handlers keep the preview image and the optional rows in step
' with the section type and the cFA3, cFA4 and cFAphinh options.
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports vallavan.Mat_Bang_Dam.Extras
Imports vallavan.Mat_Bang_Dam.Maths
Imports vallavan.Mat_Bang_Dam.PaletteUtils
Imports System.Windows
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.GraphicsInterface
Imports vallavan.Mat_Bang_Dam
Imports System.Windows.Controls
Imports R = vallavan.My.Resources.Resources

Partial Public Class DamMatCatWPF

    ''' <summary>
    ''' Item list for SoLuongCK, the strings "1" to "10"; index 0 selects "1".
    ''' </summary>
    Public SLCKs As New List(Of String) From {"1", "2", "3", "4", "5", "6", "7", "8", "9", "10"}
    ''' <summary>
    ''' Bar counts shared by SL1 to SL4, so the same index means the same count in each box.
    ''' </summary>
    Public SLTheps As New List(Of String) From {"2", "3", "4", "5", "6", "7", "8", "9", "10"}
    ''' <summary>
    ''' A single entry, so SL5 can only offer "2".
    ''' </summary>
    Public SLThepphinh As New List(Of String) From {"2"}
    ''' <summary>
    ''' Bar diameters shared by DK1 to DK5, DKdai and DKdaiphinh; for example index 6 is "18" and
    ''' index 4 is "14".
    ''' </summary>
    Public DKTheps As New List(Of String) From {"6", "8", "10", "12", "14", "16", "18", "20", "22", "25", "28"}
    ''' <summary>
    ''' Spacing choices for adai and adaiphinh; index 2 is "200".
    ''' </summary>
    Public ATheps As New List(Of String) From {"100", "150", "200", "250", "300"}

    ''' <summary>
    ''' Sets the initial picks by index into the shared lists: SL1 and SL2 start at "3" with DK
    ''' "18", SL3 and SL4 at "2" with DK "16", SL5 at "2" with DK5 "14", and both stirrup rows at
    ''' "6" every "200".
    ''' </summary>
    Private Sub UserControl_Loaded(sender As Object, e As RoutedEventArgs)
        With SoLuongCK
            .ItemsSource = SLCKs
            .SelectedIndex = 0
        End With

        With SL1
            .ItemsSource = SLTheps
            .SelectedIndex = 1
        End With
        With DK1
            .ItemsSource = DKTheps
            .SelectedIndex = 6
        End With

        With SL2
            .ItemsSource = SLTheps
            .SelectedIndex = 1
        End With
        With DK2
            .ItemsSource = DKTheps
            .SelectedIndex = 6
        End With

        With SL3
            .ItemsSource = SLTheps
            .SelectedIndex = 0
        End With
        With DK3
            .ItemsSource = DKTheps
            .SelectedIndex = 5
        End With

        With SL4
            .ItemsSource = SLTheps
            .SelectedIndex = 0
        End With
        With DK4
            .ItemsSource = DKTheps
            .SelectedIndex = 5
        End With

        With SL5
            .ItemsSource = SLThepphinh
            .SelectedIndex = 0
        End With
        With DK5
            .ItemsSource = DKTheps
            .SelectedIndex = 4
        End With

        With DKdai
            .ItemsSource = DKTheps
            .SelectedIndex = 0
        End With

        With adai
            .ItemsSource = ATheps
            .SelectedIndex = 2
        End With

        With DKdaiphinh
            .ItemsSource = DKTheps
            .SelectedIndex = 0
        End With

        With adaiphinh
            .ItemsSource = ATheps
            .SelectedIndex = 2
        End With

        ' Hides the rows for bar groups 3, 4 and the cFAphinh group so that only the base groups
        ' show at first.
        An()
        ' The controls are passed under the key "SXCAD.MBD" with this type's name; the name labels
        ' and ptSelected are not in the list.
        AssignSaveAndGetSettings(New List(Of UIElement) From {
    TenCK, SoLuongCK, L, H, B, B1, Hs, H1, H2, NorlazoVeThep, SL1, DK1, SL2, DK2, SL3, DK3, SL4, DK4, DKdai, adai,
    SL5, DK5, DKdaiphinh, adaiphinh, Lneo, Lnoi, cdmai, cFA3, cFA4, cFAphinh, DamCoSan, Dam1San, Dam0San
    }, "SXCAD.MBD", Me.GetType.Name)
    End Sub

    ''' <summary>
    ''' Reads every field, in this order, into a fresh DamMatCat; each text is parsed through
    ''' CDouble with a second numeric argument given per field, such as 3500 for L.
    ''' </summary>
    Private Sub VeThongKe_OnClick(sender As Object, e As RoutedEventArgs)
        Dim gv As New DamMatCat
        gv.TenCK = TenCK.Text
        gv.SoLuongCK = CDouble(SoLuongCK.Text, 1)
        gv.L = CDouble(L.Text, 3500)
        gv.H = CDouble(H.Text, 300)
        gv.B = CDouble(B.Text, 220)
        gv.B1 = CDouble(B1.Text, 250)
        gv.Hs = CDouble(Hs.Text, 250)
        gv.H1 = CDouble(H1.Text, 250)
        gv.H2 = CDouble(H2.Text, 250)
        gv.NorlazoVeThep = CDouble(NorlazoVeThep.Text, 25)
        gv.SL1 = CDouble(SL1.Text, 3)
        gv.DK1 = CDouble(DK1.Text, 18)
        gv.SL2 = CDouble(SL2.Text, 3)
        gv.DK2 = CDouble(DK2.Text, 18)
        gv.SL3 = CDouble(SL3.Text, 3)
        gv.DK3 = CDouble(DK3.Text, 18)
        gv.SL4 = CDouble(SL4.Text, 3)
        gv.DK4 = CDouble(DK4.Text, 18)
        gv.DKdai = CDouble(DKdai.Text, 6)
        gv.adai = CDouble(adai.Text, 200)
        gv.SL5 = CDouble(SL5.Text, 3)
        gv.DK5 = CDouble(DK5.Text, 18)
        gv.DKdaiphinh = CDouble(DKdaiphinh.Text, 6)
        gv.adaiphinh = CDouble(adaiphinh.Text, 200)

        ' These flags are only ever set to True here; an unchecked or undetermined box leaves the
        ' property as a new DamMatCat holds it.
        If cFA3.IsChecked = True Then
            gv.cFA3 = True
        End If

        If cFA4.IsChecked = True Then
            gv.cFA4 = True
        End If

        If cFAphinh.IsChecked = True Then
            gv.cFAphinh = True
        End If

        If DamCoSan.IsChecked = True Then
            gv.DamCoSan = True
        End If

        If Dam1San.IsChecked = True Then
            gv.Dam1San = True
        End If

        If Dam0San.IsChecked = True Then
            gv.Dam0San = True
        End If
        gv.Lneo = CDouble(Lneo.Text, 40)
        gv.Lnoi = CDouble(Lnoi.Text, 30)
        gv.cdmai = CDouble(cdmai.Text, 7800)


        ' The filled object is the only thing handed to the drawing routine.
        Call VeDamMatCat.bwo(gv)
    End Sub

    ''' <summary>
    ''' Puts the result of Get2Points_DaiXY into the L box, so the next draw uses that value for L.
    ''' </summary>
    Private Sub DinhVi_OnClick(sender As Object, e As RoutedEventArgs)
        L.Text = mdl_ve.Get2Points_DaiXY()
    End Sub

    ''' <summary>
    ''' Does nothing when AutoCAD has no active document.
    ''' </summary>
    Private Sub ThongKeThep_OnClick(sender As Object, e As RoutedEventArgs)
        Dim doc As Document = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
        If doc Is Nothing Then Exit Sub
        ' The trailing space ends the command string so XTK_SXCAD runs; the flags activate the
        ' document, do not wrap up an inactive one and do not echo the command.
        doc.SendStringToExecute("XTK_SXCAD ", True, False, False)
    End Sub

    Private Sub CheckBox_Checked(sender As Object, e As RoutedEventArgs)
        ShowPics()
    End Sub

    ''' <summary>
    ''' Besides refreshing the preview, the row for group 3 is shown or hidden by cFA3. Hidden keeps
    ''' the row's layout space, so the other rows do not shift.
    ''' </summary>
    Private Sub CheckBox3_Checked(sender As Object, e As RoutedEventArgs)
        ShowPics()
        If cFA3.IsChecked = True Then
            DK3.Visibility = Visibility.Visible
            SL3.Visibility = Visibility.Visible
            name3.Visibility = Visibility.Visible
        Else
            DK3.Visibility = Visibility.Hidden
            SL3.Visibility = Visibility.Hidden
            name3.Visibility = Visibility.Hidden
        End If
    End Sub

    ''' <summary>
    ''' Same pattern as the group 3 handler, driven by cFA4 for the group 4 row.
    ''' </summary>
    Private Sub CheckBox4_Checked(sender As Object, e As RoutedEventArgs)
        ShowPics()
        If cFA4.IsChecked = True Then
            DK4.Visibility = Visibility.Visible
            SL4.Visibility = Visibility.Visible
            name4.Visibility = Visibility.Visible
        Else
            DK4.Visibility = Visibility.Hidden
            SL4.Visibility = Visibility.Hidden
            name4.Visibility = Visibility.Hidden
        End If
    End Sub

    ''' <summary>
    ''' The cFAphinh option controls seven elements at once: the SL5/DK5 bar row and the
    ''' DKdaiphinh/adaiphinh stirrup row with their labels.
    ''' </summary>
    Private Sub CheckBoxp_Checked(sender As Object, e As RoutedEventArgs)
        ShowPics()
        If cFAphinh.IsChecked = True Then
            DK5.Visibility = Visibility.Visible
            SL5.Visibility = Visibility.Visible
            name5.Visibility = Visibility.Visible
            namedaiphinh.Visibility = Visibility.Visible
            DKdaiphinh.Visibility = Visibility.Visible
            adaiphinh.Visibility = Visibility.Visible
            nameaphinh.Visibility = Visibility.Visible
        Else
            DK5.Visibility = Visibility.Hidden
            SL5.Visibility = Visibility.Hidden
            name5.Visibility = Visibility.Hidden
            namedaiphinh.Visibility = Visibility.Hidden
            DKdaiphinh.Visibility = Visibility.Hidden
            adaiphinh.Visibility = Visibility.Hidden
            nameaphinh.Visibility = Visibility.Hidden
        End If
    End Sub

    ''' <summary>
    ''' Sets the same hidden state that the three handlers above produce when their boxes are
    ''' unchecked.
    ''' </summary>
    Public Sub An()
        DK3.Visibility = Visibility.Hidden
        SL3.Visibility = Visibility.Hidden
        name3.Visibility = Visibility.Hidden
        DK4.Visibility = Visibility.Hidden
        SL4.Visibility = Visibility.Hidden
        name4.Visibility = Visibility.Hidden

        DK5.Visibility = Visibility.Hidden
        SL5.Visibility = Visibility.Hidden
        name5.Visibility = Visibility.Hidden
        namedaiphinh.Visibility = Visibility.Hidden
        DKdaiphinh.Visibility = Visibility.Hidden
        adaiphinh.Visibility = Visibility.Hidden
        nameaphinh.Visibility = Visibility.Hidden
    End Sub

    ''' <summary>
    ''' Chooses the preview image in two steps. First it checks the section type in priority order
    ''' DamCoSan, Dam1San, Dam0San, then the four cFA3/cFA4 combinations. For example, Dam1San with
    ''' only cFA4 checked shows Pic24. If none of the three types is checked, or either cFA box has
    ''' a null IsChecked, no branch matches and the image is left unchanged.
    ''' </summary>
    Private Sub ShowPics()
        If DamCoSan.IsChecked = True Then
            If cFA3.IsChecked = True AndAlso cFA4.IsChecked = True Then
                ptSelected.Source = ToImageSource(R.pic134)
            ElseIf cFA3.IsChecked = False AndAlso cFA4.IsChecked = False Then
                ptSelected.Source = ToImageSource(R.Pic1)
            ElseIf cFA3.IsChecked = True AndAlso cFA4.IsChecked = False Then
                ptSelected.Source = ToImageSource(R.Pic13)
            ElseIf cFA3.IsChecked = False AndAlso cFA4.IsChecked = True Then
                ptSelected.Source = ToImageSource(R.Pic14)
            End If
        ElseIf Dam1San.IsChecked = True Then
            If cFA3.IsChecked = True AndAlso cFA4.IsChecked = True Then
                ptSelected.Source = ToImageSource(R.Pic234)
            ElseIf cFA3.IsChecked = False AndAlso cFA4.IsChecked = False Then
                ptSelected.Source = ToImageSource(R.Pic2)
            ElseIf cFA3.IsChecked = True AndAlso cFA4.IsChecked = False Then
                ptSelected.Source = ToImageSource(R.Pic23)
            ElseIf cFA3.IsChecked = False AndAlso cFA4.IsChecked = True Then
                ptSelected.Source = ToImageSource(R.Pic24)
            End If
        ElseIf Dam0San.IsChecked = True Then
            If cFA3.IsChecked = True AndAlso cFA4.IsChecked = True Then
                ptSelected.Source = ToImageSource(R.Pic334)
            ElseIf cFA3.IsChecked = False AndAlso cFA4.IsChecked = False Then
                ptSelected.Source = ToImageSource(R.Pic3)
            ElseIf cFA3.IsChecked = True AndAlso cFA4.IsChecked = False Then
                ptSelected.Source = ToImageSource(R.Pic33)
            ElseIf cFA3.IsChecked = False AndAlso cFA4.IsChecked = True Then
                ptSelected.Source = ToImageSource(R.Pic34)
            End If
        End If
    End Sub
End Class

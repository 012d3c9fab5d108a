' Code-behind for a WPF user control that hosts the inputs of an AutoCAD drawing command and keeps
' them consistent while the user edits. On load it binds each combo box to one of the fixed option
' lists, picks a default entry, sets which optional groups are visible, and then hands every input
' control to PaletteUtils under the key "SXCAD.MBD" and this type's name. While editing, Mocthep
' is recalculated from Htd and NorlazoVeThep, and checkboxes show or hide their dependent fields.
' Two buttons copy every input into a VeTamDan object and pass it to a Ve_TamDan method; a third
' queues a command in the active drawing.
Imports System.Windows
Imports System.Windows.Controls
Imports Autodesk.AutoCAD.ApplicationServices

Imports vallavan.Mat_Bang_Dam

Public Class VeTamDanWPF
    Public SLCKs As New List(Of String) From {"1", "2", "3", "4", "5", "6", "7", "8", "9", "10"}
    Public SLmcs As New List(Of String) From {"1", "2", "4"}
    ''' <summary>
    ''' The default indices below select from this list: index 1 is "8" and index 2 is "10".
    ''' </summary>
    Public DKTheps As New List(Of String) From {"6", "8", "10", "12", "14", "16", "18", "20", "22", "25", "28"}
    ''' <summary>
    ''' Index 2 is "200" and index 4 is "300", the defaults chosen on load.
    ''' </summary>
    Public ATheps As New List(Of String) From {"100", "150", "200", "250", "300"}
    ''' <summary>
    ''' Only chonLoaiThep.SelectedIndex reaches VeTamDan, so reordering these entries changes the
    ''' value the drawing code receives.
    ''' </summary>
    Public LoaiThep As New List(Of String) From {"Thép thẳng", "Thép móc tròn", "Thép móc vuông"}

    ''' <summary>
    ''' Each list is bound before its default index is set, so that index refers to a populated
    ''' list.
    ''' </summary>
    Private Sub UserControl_Loaded(sender As Object, e As RoutedEventArgs)
        SoLuongCK.ItemsSource = SLCKs
        SoLuongCK.SelectedIndex = 0

        DKx.ItemsSource = DKTheps
        DKx.SelectedIndex = 1
        ax.ItemsSource = ATheps
        ax.SelectedIndex = 2

        DKy.ItemsSource = DKTheps
        DKy.SelectedIndex = 1
        ay.ItemsSource = ATheps
        ay.SelectedIndex = 2

        SLmc.ItemsSource = SLmcs
        SLmc.SelectedIndex = 0
        DKmc.ItemsSource = DKTheps
        DKmc.SelectedIndex = 2
        DKKe.ItemsSource = DKTheps
        DKKe.SelectedIndex = 2
        ake.ItemsSource = ATheps
        ake.SelectedIndex = 4

        DKxt.ItemsSource = DKTheps
        DKxt.SelectedIndex = 1
        axt.ItemsSource = ATheps
        axt.SelectedIndex = 2
        DKyt.ItemsSource = DKTheps
        DKyt.SelectedIndex = 1
        ayt.ItemsSource = ATheps
        ayt.SelectedIndex = 2

        ' A null IsChecked counts as False here, which collapses the upper-layer rows. Collapsed
        ' frees their layout space, unlike the Hidden state the other toggles use.
        Dim vst = If(cco2lopthep.IsChecked, Visibility.Visible, Visibility.Collapsed)
        lblXtren.Visibility = vst
        gridXtren.Visibility = vst
        lblYtren.Visibility = vst
        gridYtren.Visibility = vst

        chonLoaiThep.ItemsSource = LoaiThep
        chonLoaiThep.SelectedIndex = 1

        ' This runs after all defaults are set, so PaletteUtils sees controls that are already
        ' populated.
        PaletteUtils.AssignSaveAndGetSettings(New List(Of UIElement) From {TenCK, SoLuongCK,
                                                                           Btd, Ltd, Htd, NorlazoVeThep,
                                                                           DKx, ax, DKy, ay, cco2lopthep, ccomoccau,
                                                                           SLmc, DKmc, ccothepke, DKKe, ake,
                                                                           ccoVgoc, tietDienV, Tylebanve, chonLoaiThep, Mocthep,
                                                                           DKxt, axt, DKyt, ayt, ccoHienRaiThep}, "SXCAD.MBD", Me.GetType().Name)
    End Sub

    ''' <summary>
    ''' Mocthep = Htd - 2 * NorlazoVeThep, with 100 and 25 passed as defaults. For example, Htd 120
    ''' and NorlazoVeThep 30 give 60. Any exception is swallowed, so Mocthep keeps its previous
    ''' text.
    ''' </summary>
    Private Sub Htd_TextChanged(sender As Object, e As TextChangedEventArgs)
        Try
            Dim HH As Double = Maths.CDouble(Htd.Text, 100)
            Dim ga0 As Double = Maths.CDouble(NorlazoVeThep.Text, 25)
            Mocthep.Text = HH - 2 * ga0
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Same formula as in Htd_TextChanged, so a change to either input recalculates Mocthep.
    ''' </summary>
    Private Sub NorlazoVeThep_TextChanged(sender As Object, e As TextChangedEventArgs)
        Try
            Dim HH As Double = Maths.CDouble(Htd.Text, 100)
            Dim ga0 As Double = Maths.CDouble(NorlazoVeThep.Text, 25)
            Mocthep.Text = HH - 2 * ga0
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Events raised before the control has loaded are ignored. The Loaded handler does not set
    ''' these three controls, so they keep their XAML visibility until the box is toggled.
    ''' </summary>
    Private Sub ccomoccau_Checked(sender As Object, e As RoutedEventArgs)
        If Not Me.IsLoaded Then Exit Sub

        If ccomoccau.IsChecked Then
            SLmc.Visibility = Visibility.Visible
            phimc.Visibility = Visibility.Visible
            DKmc.Visibility = Visibility.Visible
        Else
            ' Hidden keeps the controls' layout space, so neighbouring fields do not shift.
            SLmc.Visibility = Windows.Visibility.Hidden
            phimc.Visibility = Windows.Visibility.Hidden
            DKmc.Visibility = Windows.Visibility.Hidden
        End If
    End Sub

    Private Sub ccothepke_Checked(sender As Object, e As RoutedEventArgs)
    End Sub
    ''' <summary>
    ''' tietDienV is shown only while ccoVgoc is checked, with the same pre-load guard.
    ''' </summary>
    Private Sub ccoVgoc_Checked(sender As Object, e As RoutedEventArgs)
        If Not Me.IsLoaded Then Exit Sub

        If ccoVgoc.IsChecked Then
            tietDienV.Visibility = Visibility.Visible
        Else
            tietDienV.Visibility = Windows.Visibility.Hidden
        End If
    End Sub


    Private Sub DinhVi_OnClick(sender As Object, e As RoutedEventArgs)
        ' Takes a snapshot of every input. Numeric fields fall back to the literal passed with
        ' each one, and combo boxes are read through Text. IsChecked.Value needs each checkbox to
        ' hold True or False.
        Dim objTD As New VeTamDan With {
            .TenCK = TenCK.Text,
            .SoLuongCK = Maths.CDouble(SoLuongCK.Text, 1),
            .Btd = Maths.CDouble(Btd.Text, 800),
            .Ltd = Maths.CDouble(Ltd.Text, 1200),
            .Htd = Maths.CDouble(Htd.Text, 100),
            .NorlazoVeThep = Maths.CDouble(NorlazoVeThep.Text, 25),
            .DKx = Maths.CDouble(DKx.Text, 10),
            .ax = Maths.CDouble(ax.Text, 200),
            .DKy = Maths.CDouble(DKy.Text, 10),
            .ay = Maths.CDouble(ay.Text, 200),
            .DKxt = Maths.CDouble(DKxt.Text, 10),
            .axt = Maths.CDouble(axt.Text, 200),
            .DKyt = Maths.CDouble(DKyt.Text, 10),
            .ayt = Maths.CDouble(ayt.Text, 200),
            .cco2lopthep = cco2lopthep.IsChecked.Value,
            .ccomoccau = ccomoccau.IsChecked.Value,
            .SLmc = Maths.CDouble(SLmc.Text, 1),
            .DKmc = Maths.CDouble(DKmc.Text, 12),
            .ccothepke = ccothepke.IsChecked.Value,
            .DKKe = Maths.CDouble(DKKe.Text, 10),
            .ake = Maths.CDouble(ake.Text, 300),
            .ccoVgoc = ccoVgoc.IsChecked.Value,
            .tietDienV = tietDienV.Text,
            .Tylebanve = Maths.CDouble(Tylebanve.Text, 30),
            .chonLoaiThep = chonLoaiThep.SelectedIndex,
            .Mocthep = Maths.CDouble(Mocthep.Text, 60),
            .ccoHienRaiThep = ccoHienRaiThep.IsChecked.Value
        }
        Ve_TamDan.ChonRectang_Ve_TamDan(objTD)
    End Sub
    Private Sub VeThongKe_OnClick(sender As Object, e As RoutedEventArgs)
        ' This field list repeats DinhVi_OnClick line for line, so any new input must be added to
        ' both.
        Dim objTD As New VeTamDan With {
            .TenCK = TenCK.Text,
            .SoLuongCK = Maths.CDouble(SoLuongCK.Text, 1),
            .Btd = Maths.CDouble(Btd.Text, 800),
            .Ltd = Maths.CDouble(Ltd.Text, 1200),
            .Htd = Maths.CDouble(Htd.Text, 100),
            .NorlazoVeThep = Maths.CDouble(NorlazoVeThep.Text, 25),
            .DKx = Maths.CDouble(DKx.Text, 10),
            .ax = Maths.CDouble(ax.Text, 200),
            .DKy = Maths.CDouble(DKy.Text, 10),
            .ay = Maths.CDouble(ay.Text, 200),
            .DKxt = Maths.CDouble(DKxt.Text, 10),
            .axt = Maths.CDouble(axt.Text, 200),
            .DKyt = Maths.CDouble(DKyt.Text, 10),
            .ayt = Maths.CDouble(ayt.Text, 200),
            .cco2lopthep = cco2lopthep.IsChecked.Value,
            .ccomoccau = ccomoccau.IsChecked.Value,
            .SLmc = Maths.CDouble(SLmc.Text, 1),
            .DKmc = Maths.CDouble(DKmc.Text, 12),
            .ccothepke = ccothepke.IsChecked.Value,
            .DKKe = Maths.CDouble(DKKe.Text, 10),
            .ake = Maths.CDouble(ake.Text, 300),
            .ccoVgoc = ccoVgoc.IsChecked.Value,
            .tietDienV = tietDienV.Text,
            .Tylebanve = Maths.CDouble(Tylebanve.Text, 30),
            .chonLoaiThep = chonLoaiThep.SelectedIndex,
            .Mocthep = Maths.CDouble(Mocthep.Text, 60),
            .ccoHienRaiThep = ccoHienRaiThep.IsChecked.Value
        }
        Ve_TamDan.buk(objTD)
    End Sub

    ''' <summary>
    ''' Repeats the visibility rule from the Loaded handler, so the upper-layer rows follow the
    ''' checkbox after loading.
    ''' </summary>
    Private Sub cco2lopthep_Checked(sender As Object, e As RoutedEventArgs)
        If Not Me.IsLoaded Then Exit Sub

        Dim vst = If(cco2lopthep.IsChecked, Visibility.Visible, Visibility.Collapsed)
        lblXtren.Visibility = vst
        gridXtren.Visibility = vst
        lblYtren.Visibility = vst
        gridYtren.Visibility = vst
    End Sub

    Private Sub ThongKeThep_OnClick(sender As Object, e As RoutedEventArgs)
        ' MdiActiveDocument is Nothing when no drawing is open; in that case the click does
        ' nothing.
        Dim doc As Document = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
        If doc Is Nothing Then Exit Sub
        ' The trailing space acts as Enter to run the command. The string is queued and runs once
        ' AutoCAD is idle, with the document activated and without echoing the command.
        doc.SendStringToExecute("TKS2_SXCAD ", True, False, False)
    End Sub
End Class

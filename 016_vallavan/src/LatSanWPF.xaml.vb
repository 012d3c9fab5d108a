' Builds a WPF panel that collects panel-layout settings and writes them to the "vallaVan\\PIP"
' settings store through [Set], then starts AutoCAD commands in the active drawing. On load, the
' combo boxes are filled, the saved colour and area-display choice are restored, and the size and
' stagger rows are shown or hidden to match the chosen layout style. Each command button runs
' SaveToPIP before it sends its command, so the command starts only after the current panel values
' have been written. The show and hide buttons act on the drawing's implied (pickfirst) selection
' instead.
Imports System.Windows
Imports System.Windows.Controls
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports vallavan.Panel_in_place
Imports vallavan.Panel_in_place.Regs
Imports vallavan.Mat_Bang_Tuong
Imports vallavan.Mat_Bang_Dam.PaletteUtils
Imports Application = Autodesk.AutoCAD.ApplicationServices.Core.Application

Partial Public Class LatSanWPF : Inherits System.Windows.Controls.UserControl

    ''' <summary>
    ''' Declared as Object, but it holds the stagger choices 2, 3 and 4, and both stagger combo
    ''' boxes share it as their items source.
    ''' </summary>
    Public Solerange As Object = New List(Of Integer) From {2, 3, 4}
    Public YesNo As New List(Of String) From {"Yes", "No"}
    ''' <summary>
    ''' These display labels match ItemTypes by position, so the two lists must keep the same order
    ''' and length.
    ''' </summary>
    Public OtherObjects As New List(Of String) From {"Đơn", "Sole", "Đôi", "Sole đôi"}
    Public ItemTypes As New List(Of ArrangeStyle) From {ArrangeStyle.Single, ArrangeStyle.Sole, ArrangeStyle.Double,
            ArrangeStyle.DSole}

    ''' <summary>
    ''' Finds the selected label's position in OtherObjects and returns the style at that position
    ''' in ItemTypes; for example "Đôi" is at index 2, which gives Double. With no selection or an
    ''' unknown label, it returns Single.
    ''' </summary>
    Public Function GetCurrentType() As ArrangeStyle
        If cbAStyle.SelectedItem Is Nothing Then Return ArrangeStyle.Single
        Dim i As Integer = OtherObjects.IndexOf(cbAStyle.SelectedItem.ToString)
        If i >= 0 AndAlso i <= ItemTypes.Count - 1 Then Return ItemTypes(i)
        Return ArrangeStyle.Single
    End Function


    Private Sub UserControl_Loaded(sender As Object, e As RoutedEventArgs)

        cbAskPick.ItemsSource = YesNo
        cbAskDirection.ItemsSource = YesNo

        cbAStyle.ItemsSource = OtherObjects
        Sole.ItemsSource = Solerange
        Sole1.ItemsSource = Solerange


        cbChieuDayMach.ItemsSource = New List(Of Double) From {0, 0.5, 1, 1.5, 2, 3, 5, 10}

        Dim colorItems As New List(Of AciColorItem) From {
        New AciColorItem(1, "1 - Đỏ", 255, 0, 0),
        New AciColorItem(2, "2 - Vàng", 255, 255, 0),
        New AciColorItem(3, "3 - Xanh lá", 0, 255, 0),
        New AciColorItem(5, "5 - Xanh lam", 0, 0, 255),
        New AciColorItem(6, "6 - Hồng tím", 255, 0, 255),
        New AciColorItem(7, "7 - Trắng", 255, 255, 255),
        New AciColorItem(8, "8 - Xám đậm", 65, 65, 65),
        New AciColorItem(9, "9 - Xám", 128, 128, 128),
        New AciColorItem(30, "30 - Cam", 255, 150, 0),
        New AciColorItem(40, "40 - Hổ phách", 255, 190, 0),
        New AciColorItem(50, "50 - Vàng xanh", 225, 255, 0),
        New AciColorItem(60, "60 - Lá nhạt", 165, 255, 0),
        New AciColorItem(80, "80 - Xanh sáng", 45, 255, 0),
        New AciColorItem(130, "130 - Ngọc lam", 0, 255, 210),
        New AciColorItem(140, "140 - Xanh trời", 0, 200, 255),
        New AciColorItem(150, "150 - Xanh biển", 0, 130, 255),
        New AciColorItem(200, "200 - Tím", 200, 0, 255),
        New AciColorItem(220, "220 - Hồng đậm", 255, 0, 130),
        New AciColorItem(250, "250 - Xám nhạt", 190, 190, 190),
        New AciColorItem(251, "251 - Gần đen", 30, 30, 30)
    }
        cbMauGach.ItemsSource = colorItems
        ' A saved value that doesn't parse leaves mamauGach at 0 because TryParse fails, and no
        ' list item has index 0, so the fallback below selects colour 3. A parsed index that isn't
        ' in the list, such as 4, falls back the same way.
        Dim saved As String = [Get]("vallaVan\\PIP", "MauGach", "3")
        Dim mamauGach As Integer = 3
        Integer.TryParse(saved, mamauGach)
        Me.cbMauGach.SelectedItem = If(colorItems.FirstOrDefault(Function(x) x.Index = mamauGach), colorItems.FirstOrDefault(Function(x) x.Index = 3))
        ' The box is checked unless the stored text is "False" in any letter case; the default
        ' "True" and any other text check it.
        cbHienThiDienTich.IsChecked = Not String.Equals([Get]("vallaVan\\PIP", "HienThiDienTich", "True"), "False", StringComparison.OrdinalIgnoreCase)
        cbTocDo.ItemsSource = New List(Of Double) From {0, 5, 10, 20}
        cbTocDo.SelectedIndex = 0


        ' Non-editable boxes keep Text equal to one of the listed items, which SaveToPIP writes
        ' out directly.
        cbAStyle.IsEditable = False
        Sole.IsEditable = False
        Sole1.IsEditable = False


        ' These controls are handed to AssignSaveAndGetSettings, keyed by the application name and
        ' this control's type name. The colour box and area checkbox are not in the list;
        ' SaveToPIP and the code above store and restore them instead.
        Dim j As New List(Of UIElement) From {tbTienTo, cbAStyle, tbKichThuoc, cbTocDo, tbKichThuoc1, tbChieuCaoText,
                                                  Sole, Sole1, cbChieuDayMach, cbAskPick, cbAskDirection}
        AssignSaveAndGetSettings(j, Panel_in_place.Defs.AppName, Me.GetType.Name)

        ' Shows all four optional rows first, then hides the ones the style doesn't use. Single
        ' keeps only the first size, Sole adds the first stagger, Double adds the second size, and
        ' DSole adds the second size and the second stagger.
        Dim onStyleChanged As SelectionChangedEventHandler = Sub(s1, e1)
                                                  Dim type As ArrangeStyle = GetCurrentType()


                                                  tbKichThuoc.ShowThisRow(True)
                                                  tbKichThuoc1.ShowThisRow(True)
                                                  Sole.ShowThisRow(True)
                                                  Sole1.ShowThisRow(True)

                                                  If type = ArrangeStyle.Single Then
                                                      tbKichThuoc1.ShowThisRow(False)
                                                      Sole.ShowThisRow(False)
                                                      Sole1.ShowThisRow(False)
                                                  ElseIf type = ArrangeStyle.Sole Then
                                                      tbKichThuoc1.ShowThisRow(False)
                                                      Sole1.ShowThisRow(False)
                                                  ElseIf type = ArrangeStyle.Double Then
                                                      Sole.ShowThisRow(False)
                                                      Sole1.ShowThisRow(False)
                                                  ElseIf type = ArrangeStyle.DSole Then
                                                      Sole.ShowThisRow(False)
                                                  End If

                                              End Sub
        AddHandler cbAStyle.SelectionChanged, onStyleChanged
        ' Called once by hand so the rows match the starting selection; the handler never reads
        ' its event arguments, so Nothing is acceptable.
        onStyleChanged(cbAStyle, Nothing)

    End Sub

    ''' <summary>
    ''' Fills any empty field with a default, writing it back into the control so the panel shows
    ''' it, then stores each value under "vallaVan\\PIP".
    ''' </summary>
    Sub SaveToPIP()
        Dim type As ArrangeStyle = GetCurrentType()
        [Set]("vallaVan\\PIP", "ArrangeStyle", type.ToString, Nothing)
        If String.IsNullOrEmpty(tbTienTo.Text) Then tbTienTo.Text = "01"
        PIPExts.Number = tbTienTo.Text

        If String.IsNullOrEmpty(tbKichThuoc.Text) Then tbKichThuoc.Text = "500x500"
        ' The first parsed number becomes Width and the last becomes Height. "600x400" gives 600
        ' and 400, and a single "600" gives 600 for both. Only the first number is checked against
        ' 1, so anything that parses to nothing or starts below 1 falls back to 500x500.
        Dim l As List(Of Double) = Mat_Bang_Dam.StringExtensions.SplitToDouble(tbKichThuoc.Text)
        If l.Count = 0 OrElse l(0) < 1 Then l = New List(Of Double) From {500, 500}
        [Set]("vallaVan\\PIP", "Width", l.FirstOrDefault, Nothing)
        [Set]("vallaVan\\PIP", "Height", l.LastOrDefault, Nothing)

        If String.IsNullOrEmpty(tbKichThuoc1.Text) Then tbKichThuoc1.Text = "100"
        l = Mat_Bang_Dam.StringExtensions.SplitToDouble(tbKichThuoc1.Text)
        ' Only the last number is stored as H1, so "100x200" stores 200; an empty parse or a first
        ' value below 1 falls back to 100.
        If l.Count = 0 OrElse l(0) < 1 Then l = New List(Of Double) From {100}

        [Set]("vallaVan\\PIP", "H1", l.LastOrDefault, Nothing)


        ' An empty stagger box selects its first choice, 2, before its text is stored; the same
        ' happens below for the second stagger and the offset.
        If String.IsNullOrEmpty(Sole.Text) Then Sole.SelectedIndex = 0
        [Set]("vallaVan\\PIP", "SoleDistance", Sole.Text, Nothing)

        If String.IsNullOrEmpty(Sole1.Text) Then Sole1.SelectedIndex = 0
        [Set]("vallaVan\\PIP", "SoleDistance1", Sole1.Text, Nothing)

        If String.IsNullOrEmpty(cbChieuDayMach.Text) Then cbChieuDayMach.SelectedIndex = 0
        [Set]("vallaVan\\PIP", "Offset", cbChieuDayMach.Text, Nothing)

        If String.IsNullOrEmpty(tbChieuCaoText.Text) Then tbChieuCaoText.Text = "100"
        [Set]("vallaVan\\PIP", "TextHeight", tbChieuCaoText.Text, Nothing)

        Dim selectedColor = TryCast(cbMauGach.SelectedItem, AciColorItem)
        [Set]("vallaVan\\PIP", "MauGach", If(selectedColor IsNot Nothing, selectedColor.Index.ToString(), "3"), Nothing)
        ' IsChecked is nullable; both False and an unset state store False.
        [Set]("vallaVan\\PIP", "HienThiDienTich", If(cbHienThiDienTich.IsChecked, True, False), Nothing)

    End Sub

    ''' <summary>
    ''' This button and the select button send the same command and differ only in the Method value
    ''' stored just before it.
    ''' </summary>
    Private Sub bPickFloor_Click(sender As Object, e As RoutedEventArgs)
        SaveToPIP()
        [Set]("vallaVan\\PIP", "Method", "picK", Nothing)
        With Application.DocumentManager
            ' Settings are already saved at this point even when no drawing is open and nothing is
            ' sent.
            If .MdiActiveDocument Is Nothing Then Exit Sub
            ' The leading underscore and dot request the global built-in command name, and the
            ' trailing space acts as Enter to start it.
            .MdiActiveDocument.SendStringToExecute("_.SPIP ", False, False, False)
        End With
    End Sub

    Private Sub bSelectFloor_Click(sender As Object, e As RoutedEventArgs)
        SaveToPIP()
        [Set]("vallaVan\\PIP", "Method", "Select", Nothing)
        With Application.DocumentManager
            If .MdiActiveDocument Is Nothing Then Exit Sub
            .MdiActiveDocument.SendStringToExecute("_.SPIP ", False, False, False)
        End With
    End Sub

    Private Sub bCountFloor_Click(sender As Object, e As RoutedEventArgs)
        SaveToPIP()
        With Application.DocumentManager
            If .MdiActiveDocument Is Nothing Then Exit Sub
            .MdiActiveDocument.SendStringToExecute("_.SPIC ", False, False, False)
        End With
    End Sub

    Private Sub bDrawManual_Click(sender As Object, e As RoutedEventArgs)
        SaveToPIP()
        With Application.DocumentManager
            If .MdiActiveDocument Is Nothing Then Exit Sub
            .MdiActiveDocument.SendStringToExecute("_.SPIPMANUAL ", False, False, False)
        End With
    End Sub

    ''' <summary>
    ''' With a pickfirst selection, the objects are shown only when the first object's class name
    ''' contains "Text"; the other objects are not checked. Without a selection, LayOn runs instead.
    ''' </summary>
    Private Sub BShowInfor_OnClick(sender As Object, e As RoutedEventArgs)
        Dim PickedItems As New List(Of ObjectId)
        Dim sel = ED().SelectImplied
        If sel.Status = PromptStatus.OK Then
            PickedItems = sel.Value.GetObjectIds.ToList
            If PickedItems.Count > 0 Then
                If PickedItems(0).ObjectClass.Name.Contains("Text") Then
                    ShowHideItemsMdls.ShowObjects(PickedItems)
                End If
            End If
        Else
            ShowHideItemsMdls.LayOn()
        End If
    End Sub

    ''' <summary>
    ''' With a pickfirst selection, those objects go to LayOff; without one, HideObjects runs
    ''' instead. Unlike the show button, this path does not check object types.
    ''' </summary>
    Private Sub BHideInfor_OnClick(sender As Object, e As RoutedEventArgs)
        Dim sel = ED().SelectImplied
        If sel.Status = PromptStatus.OK Then
            Dim PickedItems As List(Of ObjectId) = sel.Value.GetObjectIds.ToList
            If PickedItems.Count > 0 Then
                ShowHideItemsMdls.LayOff(PickedItems)
            End If
        Else
            ShowHideItemsMdls.HideObjects()
        End If
    End Sub

    ''' <summary>
    ''' Saves the settings and then starts SPIC1, following the same pattern as the other command
    ''' buttons.
    ''' </summary>
    Private Sub BDetailTable_OnClick(sender As Object, e As RoutedEventArgs)
        SaveToPIP()
        With Application.DocumentManager
            If .MdiActiveDocument Is Nothing Then Exit Sub
            .MdiActiveDocument.SendStringToExecute("_.SPIC1 ", False, False, False)
        End With
    End Sub

    ''' <summary>
    ''' Saves the settings and then starts SPIC2.
    ''' </summary>
    Private Sub BCombines_OnClick(sender As Object, e As RoutedEventArgs)
        SaveToPIP()
        With Application.DocumentManager
            If .MdiActiveDocument Is Nothing Then Exit Sub
            .MdiActiveDocument.SendStringToExecute("_.SPIC2 ", False, False, False)
        End With
    End Sub

    ''' <summary>
    ''' Saves the settings before TOEXCEL, so the export starts after the current panel values are
    ''' stored.
    ''' </summary>
    Private Sub BExportExcel_OnClick(sender As Object, e As RoutedEventArgs)
        SaveToPIP()
        With Application.DocumentManager
            If .MdiActiveDocument Is Nothing Then Exit Sub
            .MdiActiveDocument.SendStringToExecute("_.TOEXCEL ", False, False, False)
        End With
    End Sub


End Class

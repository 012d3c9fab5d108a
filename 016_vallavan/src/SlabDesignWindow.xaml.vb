' A WPF dialog that edits the reinforcement settings of two SlabSteelData objects, one for the
' base slab and one for the lid, plus the grid's Mocthep value. The constructor only stores the
' three references. Window_Loaded fills the combo boxes, copies the data into the controls while
' _isLoading is set, then refreshes panel visibility once. Every button except Cancel calls
' SaveToData to write the controls back into the same objects before Close. The caller then reads
' Saved and PendingDraw to learn whether values were saved and which slab, if any, should be
' drawn.
Imports System.Windows
Imports System.Windows.Controls
Imports vallavan.BE_NUOC_3D

Public Class SlabDesignWindow

#Region "Properties / Fields"

    ''' <summary>
    ''' Set only through its backing field _Saved by the save buttons, so it stays False after
    ''' Cancel or after closing the window another way.
    ''' </summary>
    Public ReadOnly Property Saved As Boolean = False
    ''' <summary>
    ''' Nothing unless btnVeDay or btnVeNap set Base or Lid; btnOK does not change it.
    ''' </summary>
    Public Property PendingDraw As SlabDrawModule_Be3D.SlabBeType? = Nothing

    ''' <summary>
    ''' LoadFromData reads these objects and SaveToData assigns their fields.
    ''' </summary>
    Private _dataBase As SlabSteelData
    Private _dataLid As SlabSteelData
    Private _grid As TankGridSystem

    ''' <summary>
    ''' True only while Window_Loaded fills the controls, so the checkbox handlers ignore the change
    ''' events that loading fires; UpdateVisibility then runs once afterwards.
    ''' </summary>
    Private _isLoading As Boolean = False

    ' Danh sách giá trị cho ComboBox
    Private ReadOnly DK_List() As String = {"6", "8", "10", "12", "14", "16", "18", "20", "22", "25", "28", "32", "40"}
    Private ReadOnly KC_List() As String = {"100", "150", "200", "250", "300", "350", "400", "450", "500", "550", "600"}

#End Region

#Region "Constructor / Load"

    Public Sub New(dataBase As SlabSteelData,
                   dataLid As SlabSteelData,
                   grid As TankGridSystem)
        InitializeComponent()
        _dataBase = dataBase
        _dataLid = dataLid
        _grid = grid
    End Sub

    Private Sub Window_Loaded(sender As Object, e As RoutedEventArgs)
        _isLoading = True
        InitComboBoxes()
        ' A Mocthep of 0 counts as unset and gets a default. For example, a thickness of 300 and
        ' NorlazoVeThep of 25 give 300 - 50 = 250. This is written to the grid even if the dialog
        ' is later cancelled.
        If _grid.Mocthep = 0 Then _grid.Mocthep = CDec(_grid.DefaultBaseThickness - (2 * _grid.NorlazoVeThep))
        LoadFromData()
        _isLoading = False
        UpdateVisibility()
    End Sub

#End Region

#Region "Init ComboBox"

    Private Sub InitComboBoxes()
        ' ---- Đáy: DK list ----
        For Each cob As ComboBox In {cob_DK_X_B, cob_DK_Y_B, cob_DK_X_TREN_B, cob_DK_Y_TREN_B, cob_DK_KE_B}
            ' Clearing first stops the items being added twice if Loaded fires again.
            cob.Items.Clear()
            For Each v In DK_List
                cob.Items.Add(v)
            Next
        Next

        ' ---- Đáy: KC list ----
        For Each cob As ComboBox In {cob_a_X_B, cob_a_Y_B, cob_a_X_TREN_B, cob_a_Y_TREN_B}
            cob.Items.Clear()
            For Each v In KC_List
                cob.Items.Add(v)
            Next
        Next

        ' ---- Nắp: DK list ----
        For Each cob As ComboBox In {cob_DK_X_L, cob_DK_Y_L, cob_DK_X_TREN_L, cob_DK_Y_TREN_L, cob_DK_KE_L}
            cob.Items.Clear()
            For Each v In DK_List
                cob.Items.Add(v)
            Next
        Next

        ' ---- Nắp: KC list ----
        For Each cob As ComboBox In {cob_a_X_L, cob_a_Y_L, cob_a_X_TREN_L, cob_a_Y_TREN_L}
            cob.Items.Clear()
            For Each v In KC_List
                cob.Items.Add(v)
            Next
        Next
    End Sub

#End Region

#Region "LoadFromData"

    Private Sub LoadFromData()
        Dim b As SlabSteelData = _dataBase
        Dim l As SlabSteelData = _dataLid

        ' ====== ĐÁY ======
        cob_LoaiThep_B.SelectedIndex = Math.Max(0, Math.Min(2, b.chonLoaiThep))
        ' The "0" format rounds to a whole number, so 249.6 shows as 250 and is saved back as 250.
        txt_Mocthep.Text = _grid.Mocthep.ToString("0")

        ' A value missing from the list falls back to the first item. A stored 13 therefore shows
        ' as "6" and is saved as 6 on OK.
        SelectCob(cob_DK_X_B, b.DK_X.ToString())
        SelectCob(cob_a_X_B, b.a_X.ToString())
        SelectCob(cob_DK_Y_B, b.DK_Y.ToString())
        SelectCob(cob_a_Y_B, b.a_Y.ToString())

        chb_LOP_TREN_B.IsChecked = b.cLOP_TREN
        SelectCob(cob_DK_X_TREN_B, b.DK_X_TREN.ToString())
        SelectCob(cob_a_X_TREN_B, b.a_X_TREN.ToString())
        SelectCob(cob_DK_Y_TREN_B, b.DK_Y_TREN.ToString())
        SelectCob(cob_a_Y_TREN_B, b.a_Y_TREN.ToString())

        chb_KHOANG_RAI_B.IsChecked = b.cKHOANG_RAI
        chb_THEP_KE_B.IsChecked = b.cTHEP_KE
        SelectCob(cob_DK_KE_B, b.DK_KE.ToString())
        ' These text boxes also round to whole numbers, so any fraction is lost after a save.
        txt_a_KE_B.Text = b.a_KE.ToString("0")
        txt_L1_KE_B.Text = b.L1_KE.ToString("0")
        txt_L2_KE_B.Text = b.L2_KE.ToString("0")
        txt_L3_KE_B.Text = b.L3_KE.ToString("0")

        ' ====== NẮP ======
        cob_LoaiThep_L.SelectedIndex = Math.Max(0, Math.Min(2, l.chonLoaiThep))

        SelectCob(cob_DK_X_L, l.DK_X.ToString())
        SelectCob(cob_a_X_L, l.a_X.ToString())
        SelectCob(cob_DK_Y_L, l.DK_Y.ToString())
        SelectCob(cob_a_Y_L, l.a_Y.ToString())

        chb_LOP_TREN_L.IsChecked = l.cLOP_TREN
        SelectCob(cob_DK_X_TREN_L, l.DK_X_TREN.ToString())
        SelectCob(cob_a_X_TREN_L, l.a_X_TREN.ToString())
        SelectCob(cob_DK_Y_TREN_L, l.DK_Y_TREN.ToString())
        SelectCob(cob_a_Y_TREN_L, l.a_Y_TREN.ToString())

        chb_KHOANG_RAI_L.IsChecked = l.cKHOANG_RAI
        chb_THEP_KE_L.IsChecked = l.cTHEP_KE
        SelectCob(cob_DK_KE_L, l.DK_KE.ToString())
        txt_a_KE_L.Text = l.a_KE.ToString("0")
        txt_L1_KE_L.Text = l.L1_KE.ToString("0")
        txt_L2_KE_L.Text = l.L2_KE.ToString("0")
        txt_L3_KE_L.Text = l.L3_KE.ToString("0")
    End Sub

#End Region

#Region "SaveToData"

    Private Sub SaveToData()
        Dim b As SlabSteelData = _dataBase
        Dim l As SlabSteelData = _dataLid

        ' ====== ĐÁY ======
        b.chonLoaiThep = cob_LoaiThep_B.SelectedIndex
        ' Unparsable text falls back to the same formula Window_Loaded uses for an unset value.
        _grid.Mocthep = ParseDec(txt_Mocthep.Text, CDec(_grid.DefaultBaseThickness - (2 * _grid.NorlazoVeThep)))

        ' The combo's Text is parsed rather than SelectedItem. Empty or non-numeric text gives 12
        ' for diameters and 200 for spacings.
        b.DK_X = ParseDec(cob_DK_X_B.Text, 12)
        b.a_X = ParseDec(cob_a_X_B.Text, 200)
        b.DK_Y = ParseDec(cob_DK_Y_B.Text, 12)
        b.a_Y = ParseDec(cob_a_Y_B.Text, 200)

        ' An unset checkbox state is saved as False.
        b.cLOP_TREN = chb_LOP_TREN_B.IsChecked.GetValueOrDefault()
        b.DK_X_TREN = ParseDec(cob_DK_X_TREN_B.Text, 12)
        b.a_X_TREN = ParseDec(cob_a_X_TREN_B.Text, 200)
        b.DK_Y_TREN = ParseDec(cob_DK_Y_TREN_B.Text, 12)
        b.a_Y_TREN = ParseDec(cob_a_Y_TREN_B.Text, 200)

        b.cKHOANG_RAI = chb_KHOANG_RAI_B.IsChecked.GetValueOrDefault()
        b.cTHEP_KE = chb_THEP_KE_B.IsChecked.GetValueOrDefault()
        b.DK_KE = ParseDec(cob_DK_KE_B.Text, 12)
        ' Fallbacks for the KE fields are 500, 100, 150 and 50 in turn.
        b.a_KE = ParseDec(txt_a_KE_B.Text, 500)
        b.L1_KE = ParseDec(txt_L1_KE_B.Text, 100)
        b.L2_KE = ParseDec(txt_L2_KE_B.Text, 150)
        b.L3_KE = ParseDec(txt_L3_KE_B.Text, 50)

        ' ====== NẮP ======
        l.chonLoaiThep = cob_LoaiThep_L.SelectedIndex

        l.DK_X = ParseDec(cob_DK_X_L.Text, 12)
        l.a_X = ParseDec(cob_a_X_L.Text, 200)
        l.DK_Y = ParseDec(cob_DK_Y_L.Text, 12)
        l.a_Y = ParseDec(cob_a_Y_L.Text, 200)

        l.cLOP_TREN = chb_LOP_TREN_L.IsChecked.GetValueOrDefault()
        l.DK_X_TREN = ParseDec(cob_DK_X_TREN_L.Text, 12)
        l.a_X_TREN = ParseDec(cob_a_X_TREN_L.Text, 200)
        l.DK_Y_TREN = ParseDec(cob_DK_Y_TREN_L.Text, 12)
        l.a_Y_TREN = ParseDec(cob_a_Y_TREN_L.Text, 200)

        l.cKHOANG_RAI = chb_KHOANG_RAI_L.IsChecked.GetValueOrDefault()
        l.cTHEP_KE = chb_THEP_KE_L.IsChecked.GetValueOrDefault()
        l.DK_KE = ParseDec(cob_DK_KE_L.Text, 12)
        l.a_KE = ParseDec(txt_a_KE_L.Text, 500)
        l.L1_KE = ParseDec(txt_L1_KE_L.Text, 100)
        l.L2_KE = ParseDec(txt_L2_KE_L.Text, 150)
        l.L3_KE = ParseDec(txt_L3_KE_L.Text, 50)
    End Sub

#End Region

#Region "Update Visibility"

    ''' <summary>
    ''' Sets all four panels at once, because the per-checkbox handlers skip the events raised
    ''' during loading.
    ''' </summary>
    Private Sub UpdateVisibility()
        pnl_LOP_TREN_B.Visibility = If(chb_LOP_TREN_B.IsChecked.GetValueOrDefault(), Visibility.Visible, Visibility.Collapsed)
        pnl_LOP_TREN_L.Visibility = If(chb_LOP_TREN_L.IsChecked.GetValueOrDefault(), Visibility.Visible, Visibility.Collapsed)
        pnl_THEP_KE_B.Visibility = If(chb_THEP_KE_B.IsChecked.GetValueOrDefault(), Visibility.Visible, Visibility.Collapsed)
        pnl_THEP_KE_L.Visibility = If(chb_THEP_KE_L.IsChecked.GetValueOrDefault(), Visibility.Visible, Visibility.Collapsed)
    End Sub

    ''' <summary>
    ''' Each handler updates only the panel tied to its own checkbox.
    ''' </summary>
    Private Sub OnLopTren_B_Changed(sender As Object, e As RoutedEventArgs)
        If Not _isLoading Then
            pnl_LOP_TREN_B.Visibility = If(chb_LOP_TREN_B.IsChecked.GetValueOrDefault(), Visibility.Visible, Visibility.Collapsed)
        End If
    End Sub

    Private Sub OnLopTren_L_Changed(sender As Object, e As RoutedEventArgs)
        If Not _isLoading Then
            pnl_LOP_TREN_L.Visibility = If(chb_LOP_TREN_L.IsChecked.GetValueOrDefault(), Visibility.Visible, Visibility.Collapsed)
        End If
    End Sub

    Private Sub OnThepKe_B_Changed(sender As Object, e As RoutedEventArgs)
        If Not _isLoading Then
            pnl_THEP_KE_B.Visibility = If(chb_THEP_KE_B.IsChecked.GetValueOrDefault(), Visibility.Visible, Visibility.Collapsed)
        End If
    End Sub

    Private Sub OnThepKe_L_Changed(sender As Object, e As RoutedEventArgs)
        If Not _isLoading Then
            pnl_THEP_KE_L.Visibility = If(chb_THEP_KE_L.IsChecked.GetValueOrDefault(), Visibility.Visible, Visibility.Collapsed)
        End If
    End Sub

#End Region

#Region "Buttons"

    ''' <summary>
    ''' Values are saved before PendingDraw is set. The caller reads both after Close, so the
    ''' drawing uses the edited data.
    ''' </summary>
    Private Sub btnVeDay_Click(sender As Object, e As RoutedEventArgs)
        SaveToData()
        PendingDraw = SlabDrawModule_Be3D.SlabBeType.Base
        _Saved = True
        Close()
    End Sub

    Private Sub btnVeNap_Click(sender As Object, e As RoutedEventArgs)
        SaveToData()
        PendingDraw = SlabDrawModule_Be3D.SlabBeType.Lid
        _Saved = True
        Close()
    End Sub

    ''' <summary>
    ''' Saves and closes without a draw request.
    ''' </summary>
    Private Sub btnOK_Click(sender As Object, e As RoutedEventArgs)
        SaveToData()
        _Saved = True
        Close()
    End Sub

    ''' <summary>
    ''' Nothing is written back and Saved stays False, but a default Mocthep set in Window_Loaded
    ''' remains on the grid.
    ''' </summary>
    Private Sub btnCancel_Click(sender As Object, e As RoutedEventArgs)
        Close()
    End Sub

#End Region

#Region "Helpers"

    ''' <summary>
    ''' Tries an exact string match first, then a numeric match when the value parses. Without a
    ''' match it selects index 0; an empty combo is left unchanged.
    ''' </summary>
    Private Sub SelectCob(cob As ComboBox, value As String)
        Dim targetDec As Decimal
        Dim isNumber = Decimal.TryParse(value, targetDec)

        For i As Integer = 0 To cob.Items.Count - 1
            Dim str As String = cob.Items(i).ToString()

            If str = value Then
                cob.SelectedIndex = i
                Return
            End If

            Dim itemDec As Decimal
            ' Needed because a Decimal's ToString can keep trailing zeros ("12.00") that would
            ' fail the string comparison.
            If isNumber AndAlso Decimal.TryParse(str, itemDec) AndAlso itemDec = targetDec Then
                cob.SelectedIndex = i
                Return
            End If
        Next

        ' This fallback hides unknown values rather than keeping them, so saving overwrites the
        ' original number.
        If cob.Items.Count > 0 Then cob.SelectedIndex = 0
    End Sub

    ''' <summary>
    ''' Decimal.TryParse follows the current culture, so the decimal separator that parses depends
    ''' on the machine's settings.
    ''' </summary>
    Private Function ParseDec(s As String, defaultVal As Decimal) As Decimal
        Dim v As Decimal
        ' Empty, Nothing or non-numeric text all return defaultVal; this function never throws.
        If Decimal.TryParse(s, v) Then Return v
        Return defaultVal
    End Function

#End Region

End Class

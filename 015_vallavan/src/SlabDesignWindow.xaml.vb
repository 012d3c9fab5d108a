' A WPF dialog that edits reinforcement settings for two SlabSteelData records, Base (controls
' ending in _B) and Lid (controls ending in _L), plus the Mocthep value held on the shared
' TankGridSystem. On Window_Loaded the combo boxes are filled from fixed lists and the stored
' values are copied into the controls while _isLoading is set. After that, the panel visibility is
' applied once. OK and the two draw buttons copy the controls back into the same objects through
' SaveToData, then close; Cancel just closes. The caller reads Saved and PendingDraw after the
' window has closed.
Imports vallavan.BE_NUOC_3D

Partial Public Class SlabDesignWindow
    Inherits System.Windows.Window

    ''' <summary>
    ''' LoadFromData reads the Base record and SaveToData writes it; _dataLid plays the same role
    ''' for the Lid controls.
    ''' </summary>
    Private _dataBase As SlabSteelData
    Private _dataLid As SlabSteelData
    Private _grid As TankGridSystem
    ''' <summary>
    ''' Set only during Window_Loaded. LoadFromData sets IsChecked, which can fire the Changed
    ''' handlers; they skip their work while this is True, and UpdateVisibility then sets all four
    ''' panels together.
    ''' </summary>
    Private _isLoading As Boolean = False
    ''' <summary>
    ''' Stays False on Cancel or when the window is closed directly; it is set through _Saved only
    ''' after SaveToData has run.
    ''' </summary>
    Public ReadOnly Property Saved As Boolean = False
    ''' <summary>
    ''' Stays Nothing after OK or Cancel; it is set to Base or Lid only by the matching draw button.
    ''' </summary>
    Public Property PendingDraw As SlabDrawModule_Be3D.SlabBeType? = Nothing
    ''' <summary>
    ''' Items are strings, but SelectCob also compares them by number, so a stored 12.0 still
    ''' selects "12".
    ''' </summary>
    Private ReadOnly DK_List() As String = {"6", "8", "10", "12", "14", "16", "18", "20", "22", "25", "28", "32", "40"}
    Private ReadOnly KC_List() As String = {"100", "150", "200", "250", "300", "350", "400", "450", "500", "550", "600"}

    Public Sub New(dataBase As SlabSteelData, dataLid As SlabSteelData, grid As TankGridSystem)
        InitializeComponent()
        _dataBase = dataBase
        _dataLid = dataLid
        _grid = grid
    End Sub

    Private Sub Window_Loaded(sender As Object, e As System.Windows.RoutedEventArgs)
        _isLoading = True
        InitComboBoxes()
        ' A zero Mocthep counts as unset and is seeded here. For example, DefaultBaseThickness 300
        ' and NorlazoVeThep 50 give 300 - 2*50 = 200. This happens before any button is pressed,
        ' so it persists even on Cancel.
        If _grid.Mocthep = 0 Then
            _grid.Mocthep = CDec(_grid.DefaultBaseThickness - 2 * _grid.NorlazoVeThep)
        End If
        LoadFromData()
        _isLoading = False
        UpdateVisibility()
    End Sub

    Private Sub InitComboBoxes()
        ' Each list is cleared before it is filled, so items are not duplicated if this runs
        ' again.
        For Each cob In {cob_DK_X_B, cob_DK_Y_B, cob_DK_X_TREN_B, cob_DK_Y_TREN_B, cob_DK_KE_B}
            cob.Items.Clear()
            For Each v In DK_List
                cob.Items.Add(v)
            Next
        Next
        For Each cob In {cob_a_X_B, cob_a_Y_B, cob_a_X_TREN_B, cob_a_Y_TREN_B}
            cob.Items.Clear()
            For Each v In KC_List
                cob.Items.Add(v)
            Next
        Next
        For Each cob In {cob_DK_X_L, cob_DK_Y_L, cob_DK_X_TREN_L, cob_DK_Y_TREN_L, cob_DK_KE_L}
            cob.Items.Clear()
            For Each v In DK_List
                cob.Items.Add(v)
            Next
        Next
        For Each cob In {cob_a_X_L, cob_a_Y_L, cob_a_X_TREN_L, cob_a_Y_TREN_L}
            cob.Items.Clear()
            For Each v In KC_List
                cob.Items.Add(v)
            Next
        Next
    End Sub

    Private Sub LoadFromData()
        Dim sB = _dataBase
        Dim sL = _dataLid
        ' chonLoaiThep is clamped into 0..2 before use as an index, so 5 selects index 2 and -1
        ' selects index 0.
        cob_LoaiThep_B.SelectedIndex = Math.Max(0, Math.Min(2, sB.chonLoaiThep))
        ' The "0" format rounds to a whole number, so 200.6 shows as 201 and is saved back as 201.
        txt_Mocthep.Text = _grid.Mocthep.ToString("0")
        ' A value that is not in the list falls back to the first item in SelectCob. For example,
        ' a DK_X of 13 displays as "6" and is saved as 6 unless the user changes it.
        SelectCob(cob_DK_X_B, sB.DK_X.ToString()) : SelectCob(cob_a_X_B, sB.a_X.ToString())
        SelectCob(cob_DK_Y_B, sB.DK_Y.ToString()) : SelectCob(cob_a_Y_B, sB.a_Y.ToString())
        chb_LOP_TREN_B.IsChecked = sB.cLOP_TREN
        SelectCob(cob_DK_X_TREN_B, sB.DK_X_TREN.ToString()) : SelectCob(cob_a_X_TREN_B, sB.a_X_TREN.ToString())
        SelectCob(cob_DK_Y_TREN_B, sB.DK_Y_TREN.ToString()) : SelectCob(cob_a_Y_TREN_B, sB.a_Y_TREN.ToString())
        chb_KHOANG_RAI_B.IsChecked = sB.cKHOANG_RAI : chb_THEP_KE_B.IsChecked = sB.cTHEP_KE
        SelectCob(cob_DK_KE_B, sB.DK_KE.ToString())
        ' These are text boxes, so any value is shown, rounded to a whole number.
        txt_a_KE_B.Text = sB.a_KE.ToString("0") : txt_L1_KE_B.Text = sB.L1_KE.ToString("0")
        txt_L2_KE_B.Text = sB.L2_KE.ToString("0") : txt_L3_KE_B.Text = sB.L3_KE.ToString("0")
        cob_LoaiThep_L.SelectedIndex = Math.Max(0, Math.Min(2, sL.chonLoaiThep))
        SelectCob(cob_DK_X_L, sL.DK_X.ToString()) : SelectCob(cob_a_X_L, sL.a_X.ToString())
        SelectCob(cob_DK_Y_L, sL.DK_Y.ToString()) : SelectCob(cob_a_Y_L, sL.a_Y.ToString())
        chb_LOP_TREN_L.IsChecked = sL.cLOP_TREN
        SelectCob(cob_DK_X_TREN_L, sL.DK_X_TREN.ToString()) : SelectCob(cob_a_X_TREN_L, sL.a_X_TREN.ToString())
        SelectCob(cob_DK_Y_TREN_L, sL.DK_Y_TREN.ToString()) : SelectCob(cob_a_Y_TREN_L, sL.a_Y_TREN.ToString())
        chb_KHOANG_RAI_L.IsChecked = sL.cKHOANG_RAI : chb_THEP_KE_L.IsChecked = sL.cTHEP_KE
        SelectCob(cob_DK_KE_L, sL.DK_KE.ToString())
        txt_a_KE_L.Text = sL.a_KE.ToString("0") : txt_L1_KE_L.Text = sL.L1_KE.ToString("0")
        txt_L2_KE_L.Text = sL.L2_KE.ToString("0") : txt_L3_KE_L.Text = sL.L3_KE.ToString("0")
    End Sub

    Private Sub SaveToData()
        Dim sB = _dataBase
        Dim sL = _dataLid
        ' SelectedIndex is stored as is, which can be -1 if nothing is selected.
        sB.chonLoaiThep = cob_LoaiThep_B.SelectedIndex
        ' Text that cannot be parsed falls back to the same derived value used in Window_Loaded.
        _grid.Mocthep = ParseDec(txt_Mocthep.Text, CDec(_grid.DefaultBaseThickness - 2 * _grid.NorlazoVeThep))
        ' Unparsable or empty text falls back to the literal defaults: 12 for diameters, 200 for
        ' spacings, and 500/100/150/50 for the KE fields below.
        sB.DK_X = ParseDec(cob_DK_X_B.Text, 12) : sB.a_X = ParseDec(cob_a_X_B.Text, 200)
        sB.DK_Y = ParseDec(cob_DK_Y_B.Text, 12) : sB.a_Y = ParseDec(cob_a_Y_B.Text, 200)
        ' GetValueOrDefault turns an indeterminate (Nothing) checkbox into False.
        sB.cLOP_TREN = chb_LOP_TREN_B.IsChecked.GetValueOrDefault()
        sB.DK_X_TREN = ParseDec(cob_DK_X_TREN_B.Text, 12) : sB.a_X_TREN = ParseDec(cob_a_X_TREN_B.Text, 200)
        sB.DK_Y_TREN = ParseDec(cob_DK_Y_TREN_B.Text, 12) : sB.a_Y_TREN = ParseDec(cob_a_Y_TREN_B.Text, 200)
        sB.cKHOANG_RAI = chb_KHOANG_RAI_B.IsChecked.GetValueOrDefault() : sB.cTHEP_KE = chb_THEP_KE_B.IsChecked.GetValueOrDefault()
        sB.DK_KE = ParseDec(cob_DK_KE_B.Text, 12) : sB.a_KE = ParseDec(txt_a_KE_B.Text, 500)
        sB.L1_KE = ParseDec(txt_L1_KE_B.Text, 100) : sB.L2_KE = ParseDec(txt_L2_KE_B.Text, 150) : sB.L3_KE = ParseDec(txt_L3_KE_B.Text, 50)
        sL.chonLoaiThep = cob_LoaiThep_L.SelectedIndex
        sL.DK_X = ParseDec(cob_DK_X_L.Text, 12) : sL.a_X = ParseDec(cob_a_X_L.Text, 200)
        sL.DK_Y = ParseDec(cob_DK_Y_L.Text, 12) : sL.a_Y = ParseDec(cob_a_Y_L.Text, 200)
        sL.cLOP_TREN = chb_LOP_TREN_L.IsChecked.GetValueOrDefault()
        sL.DK_X_TREN = ParseDec(cob_DK_X_TREN_L.Text, 12) : sL.a_X_TREN = ParseDec(cob_a_X_TREN_L.Text, 200)
        sL.DK_Y_TREN = ParseDec(cob_DK_Y_TREN_L.Text, 12) : sL.a_Y_TREN = ParseDec(cob_a_Y_TREN_L.Text, 200)
        sL.cKHOANG_RAI = chb_KHOANG_RAI_L.IsChecked.GetValueOrDefault() : sL.cTHEP_KE = chb_THEP_KE_L.IsChecked.GetValueOrDefault()
        sL.DK_KE = ParseDec(cob_DK_KE_L.Text, 12) : sL.a_KE = ParseDec(txt_a_KE_L.Text, 500)
        sL.L1_KE = ParseDec(txt_L1_KE_L.Text, 100) : sL.L2_KE = ParseDec(txt_L2_KE_L.Text, 150) : sL.L3_KE = ParseDec(txt_L3_KE_L.Text, 50)
    End Sub

    ''' <summary>
    ''' This runs once after loading, because the Changed handlers were suppressed while controls
    ''' were being filled.
    ''' </summary>
    Private Sub UpdateVisibility()
        pnl_LOP_TREN_B.Visibility = If(chb_LOP_TREN_B.IsChecked.GetValueOrDefault(), Visibility.Visible, Visibility.Collapsed)
        pnl_LOP_TREN_L.Visibility = If(chb_LOP_TREN_L.IsChecked.GetValueOrDefault(), Visibility.Visible, Visibility.Collapsed)
        pnl_THEP_KE_B.Visibility = If(chb_THEP_KE_B.IsChecked.GetValueOrDefault(), Visibility.Visible, Visibility.Collapsed)
        pnl_THEP_KE_L.Visibility = If(chb_THEP_KE_L.IsChecked.GetValueOrDefault(), Visibility.Visible, Visibility.Collapsed)
    End Sub

    Private Sub OnLopTren_B_Changed(sender As Object, e As System.Windows.RoutedEventArgs)
        ' Uses the same expression as UpdateVisibility, so loading and toggling give the same
        ' result.
        If Not _isLoading Then pnl_LOP_TREN_B.Visibility = If(chb_LOP_TREN_B.IsChecked.GetValueOrDefault(), Visibility.Visible, Visibility.Collapsed)
    End Sub

    Private Sub OnLopTren_L_Changed(sender As Object, e As System.Windows.RoutedEventArgs)
        If Not _isLoading Then pnl_LOP_TREN_L.Visibility = If(chb_LOP_TREN_L.IsChecked.GetValueOrDefault(), Visibility.Visible, Visibility.Collapsed)
    End Sub

    Private Sub OnThepKe_B_Changed(sender As Object, e As System.Windows.RoutedEventArgs)
        If Not _isLoading Then pnl_THEP_KE_B.Visibility = If(chb_THEP_KE_B.IsChecked.GetValueOrDefault(), Visibility.Visible, Visibility.Collapsed)
    End Sub

    Private Sub OnThepKe_L_Changed(sender As Object, e As System.Windows.RoutedEventArgs)
        If Not _isLoading Then pnl_THEP_KE_L.Visibility = If(chb_THEP_KE_L.IsChecked.GetValueOrDefault(), Visibility.Visible, Visibility.Collapsed)
    End Sub

    ''' <summary>
    ''' SaveToData must run before Close, because the caller acts on PendingDraw only after the
    ''' window has closed and expects the records to be up to date.
    ''' </summary>
    Private Sub btnVeDay_Click(sender As Object, e As System.Windows.RoutedEventArgs)
        SaveToData()
        PendingDraw = SlabDrawModule_Be3D.SlabBeType.Base
        _Saved = True
        Me.Close()
    End Sub

    Private Sub btnVeNap_Click(sender As Object, e As System.Windows.RoutedEventArgs)
        SaveToData()
        PendingDraw = SlabDrawModule_Be3D.SlabBeType.Lid
        _Saved = True
        Me.Close()
    End Sub

    Private Sub btnOK_Click(sender As Object, e As System.Windows.RoutedEventArgs)
        SaveToData()
        _Saved = True
        Me.Close()
    End Sub

    Private Sub btnCancel_Click(sender As Object, e As System.Windows.RoutedEventArgs)
        ' No SaveToData here, so control edits are discarded; a Mocthep seeded in Window_Loaded
        ' remains.
        Me.Close()
    End Sub

    ''' <summary>
    ''' Tries an exact string match first and then numeric equality. For example, "12.0" matches the
    ''' item "12" through Decimal.TryParse in the current culture.
    ''' </summary>
    Private Sub SelectCob(cob As System.Windows.Controls.ComboBox, value As String)
        Dim dVal As Decimal
        Dim bIsNum As Boolean = Decimal.TryParse(value, dVal)
        For i As Integer = 0 To cob.Items.Count - 1
            Dim s As String = cob.Items(i).ToString()
            If s = value Then
                cob.SelectedIndex = i
                Exit Sub
            End If
            Dim dItem As Decimal
            If bIsNum AndAlso Decimal.TryParse(s, dItem) AndAlso dItem = dVal Then

                cob.SelectedIndex = i
                Exit Sub
            End If
        Next
        ' When nothing matches, the first item is selected; an empty combo box is left unchanged.
        If cob.Items.Count > 0 Then cob.SelectedIndex = 0
    End Sub


    ''' <summary>
    ''' Parses with the current culture. Empty, Nothing, or invalid text returns defaultVal rather
    ''' than throwing.
    ''' </summary>
    Private Function ParseDec(s As String, defaultVal As Decimal) As Decimal
        Dim d As Decimal
        If Decimal.TryParse(s, d) Then
            Return d
        End If

        Return defaultVal
    End Function

End Class

' A WPF dialog for editing a BeamDrawConfig. The caller passes a config to Initialize before
' showing the window. The Loaded handler copies each setting into text boxes, check boxes and
' radio buttons. On save, Collect parses the controls back into the same _config object and
' publishes it as ResultConfig with DialogResult True. Cancel sets DialogResult False, and the
' defaults button swaps in a fresh BeamDrawConfig and refills the controls.
Imports System.Windows

Namespace KHUNG_BTCT_3D

Partial Public Class BeamDrawConfigForm
    Inherits Window

    Public Property ResultConfig As BeamDrawConfig
    Private _config As BeamDrawConfig

    ''' <summary>
    ''' Must run before the window loads, because Window_Loaded reads every member of _config.
    ''' </summary>
    Public Sub Initialize(config As BeamDrawConfig)
        Me._config = config
    End Sub

    Private Sub Window_Loaded(sender As Object, e As RoutedEventArgs) Handles Me.Loaded
        txtLovTop.Text = _config.LovTop.ToString()
        txtLovBot.Text = _config.LovBottom.ToString()
        txtLocTop.Text = _config.LocTop.ToString()
        txtLocBot.Text = _config.LocBottom.ToString()
        txtLodTop.Text = _config.LodTop.ToString()
        txtLodBot.Text = _config.LodBottom.ToString()
        txtLoAdd.Text = _config.LoAdd.ToString()
        ' CachTinhNeo is kept as 1 or 2 on the config, and the check box is ticked only for 1;
        ' Collect maps it back the same way.
        chkCachTinhNeo.IsChecked = (_config.CachTinhNeo = 1)
        chkTruBT.IsChecked = _config.TruBTSan
        txtDivBot.Text = _config.BarDivBottom.ToString()
        txtDivTop1.Text = _config.BarDivTop1.ToString()
        txtDivTop2.Text = _config.BarDivTop2.ToString()
        txtDivTop3.Text = _config.BarDivTop3.ToString()
        txtTypMidFi.Text = _config.TypicalMidFi.ToString()
        txtTypMidA.Text = _config.TypicalMidA.ToString()
        txtTypMidLen.Text = _config.TypicalMidLen.ToString()
        txtTypMidH.Text = _config.TypicalMidH.ToString()
        txtTypMidStirFi.Text = _config.TypicalMidStirrupFi.ToString()
        txtTypMidStirA.Text = _config.TypicalMidStirrupA.ToString()
        chkChongPhinh.IsChecked = _config.ChongPhinh
        txtTypTopFi.Text = _config.TypicalTopFi.ToString()
        txtTypTopLen.Text = _config.TypicalTopLen.ToString()
        txtSubFi.Text = _config.StirrupSubFi.ToString()
        txtSubA.Text = _config.StirrupSubA.ToString()
        txtConkeFi.Text = _config.ConkeFi.ToString()
        txtConkeA.Text = _config.ConkeA1.ToString()
        txtNoiChong.Text = _config.ChieuDaiNoiChong.ToString()
        txtHoopL.Text = _config.HoopLengthMin.ToString()
        txtHungbarLeg.Text = _config.HungbarLeg.ToString()
        txtBreakLen.Text = _config.BreakAtLength.ToString()
        txtCover.Text = _config.CoverAo.ToString()
        txtASymbol.Text = _config.ASymbol
        ' Any value other than the first three, including Nothing, selects the fourth button, so
        ' saving then writes "DUOI2".
        Select Case _config.GhiChuTheDai
            Case "TREN" : rbDaiTren1.IsChecked = True
            Case "TREN2" : rbDaiTren2.IsChecked = True
            Case "DUOI" : rbDaiDuoi1.IsChecked = True
            Case Else : rbDaiDuoi2.IsChecked = True
        End Select
        chkDimAddBottom.IsChecked = _config.DimAddBottom
    End Sub
    ''' <summary>
    ''' Collect runs first so that ResultConfig holds the edited values, not the ones shown at load.
    ''' </summary>
    Private Sub btnLuu_Click(sender As Object, e As RoutedEventArgs)
        Collect() : ResultConfig = _config : DialogResult = True : Close()
    End Sub
    Private Sub btnHuy_Click(sender As Object, e As RoutedEventArgs)
        DialogResult = False : Close()
    End Sub
    ''' <summary>
    ''' Window_Loaded is reused as a refill routine; it never reads sender or e, so passing Nothing
    ''' is harmless. After this, saving returns the new default object instead of the one given to
    ''' Initialize.
    ''' </summary>
    Private Sub btnMacDinh_Click(sender As Object, e As RoutedEventArgs)
        _config = New BeamDrawConfig() : Window_Loaded(Nothing, Nothing)
    End Sub


    Private Sub Collect()
        _config.LovTop = PI(txtLovTop, _config.LovTop)
        _config.LovBottom = PI(txtLovBot, _config.LovBottom)
        _config.LocTop = PI(txtLocTop, _config.LocTop)
        _config.LocBottom = PI(txtLocBot, _config.LocBottom)
        _config.LodTop = PI(txtLodTop, _config.LodTop)
        _config.LodBottom = PI(txtLodBot, _config.LodBottom)
        _config.LoAdd = PI(txtLoAdd, _config.LoAdd)
        ' A cleared (Nothing) IsChecked counts as False here and yields 2.
        _config.CachTinhNeo = If(chkCachTinhNeo.IsChecked, 1, 2)
        _config.TruBTSan = chkTruBT.IsChecked

        _config.BarDivBottom = PI(txtDivBot, _config.BarDivBottom)
        _config.BarDivTop1 = PI(txtDivTop1, _config.BarDivTop1)
        _config.BarDivTop2 = PI(txtDivTop2, _config.BarDivTop2)
        _config.BarDivTop3 = PI(txtDivTop3, _config.BarDivTop3)
        _config.TypicalMidFi = PI(txtTypMidFi, _config.TypicalMidFi)
        _config.TypicalMidA = PI(txtTypMidA, _config.TypicalMidA)
        _config.TypicalMidLen = PI(txtTypMidLen, _config.TypicalMidLen)
        _config.TypicalMidH = PI(txtTypMidH, _config.TypicalMidH)
        _config.TypicalMidStirrupFi = PI(txtTypMidStirFi, _config.TypicalMidStirrupFi)
        _config.TypicalMidStirrupA = PI(txtTypMidStirA, _config.TypicalMidStirrupA)
        _config.ChongPhinh = chkChongPhinh.IsChecked
        _config.TypicalTopFi = PI(txtTypTopFi, _config.TypicalTopFi)
        _config.TypicalTopLen = PI(txtTypTopLen, _config.TypicalTopLen)
        _config.StirrupSubFi = PI(txtSubFi, _config.StirrupSubFi)
        _config.StirrupSubA = PI(txtSubA, _config.StirrupSubA)
        _config.ConkeFi = PI(txtConkeFi, _config.ConkeFi)
        _config.ConkeA1 = PI(txtConkeA, _config.ConkeA1)
        _config.ChieuDaiNoiChong = PD(txtNoiChong, _config.ChieuDaiNoiChong)
        _config.HoopLengthMin = PI(txtHoopL, _config.HoopLengthMin)
        _config.HungbarLeg = PI(txtHungbarLeg, _config.HungbarLeg)
        _config.BreakAtLength = PI(txtBreakLen, _config.BreakAtLength)
        _config.CoverAo = PD(txtCover, _config.CoverAo)
        ' A blank or all-space symbol keeps the previous ASymbol rather than storing an empty
        ' string.
        Dim sym = txtASymbol.Text.Trim() : If sym.Length > 0 Then _config.ASymbol = sym
        ' Buttons are tested in order and the first checked one wins; if none is checked the
        ' result is "DUOI2".
        _config.GhiChuTheDai = If(rbDaiTren1.IsChecked, "TREN",
                               If(rbDaiTren2.IsChecked, "TREN2",
                               If(rbDaiDuoi1.IsChecked, "DUOI", "DUOI2")))
        _config.DimAddBottom = chkDimAddBottom.IsChecked
    End Sub
    ''' <summary>
    ''' Parses trimmed text as an integer in the current culture, keeping the old value on failure.
    ''' For example, " 40 " gives 40, while "2.5" or "" returns fallback. The reassignment matters
    ''' because TryParse sets v to 0 when it fails.
    ''' </summary>
    Private Function PI(tb As Controls.TextBox, fallback As Integer) As Integer
        Dim v = fallback : If Not Integer.TryParse(tb.Text.Trim(), v) Then v = fallback
        Return v
    End Function
    ''' <summary>
    ''' Same scheme as PI but for Decimal. For example, "25" gives 25 and "abc" keeps fallback. The
    ''' decimal separator follows the current culture.
    ''' </summary>
    Private Function PD(tb As Controls.TextBox, fallback As Decimal) As Decimal
        Dim v = fallback : If Not Decimal.TryParse(tb.Text.Trim(), v) Then v = fallback
        Return v
    End Function
End Class

End Namespace

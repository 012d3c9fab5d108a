' Provides a WPF panel where load case names, load factors, the CCT value, the gamma value and the
' Q_Trat value are edited, then pushed into a LoadCombinationConfig and exported through
' EtabsExportService. On load, the text boxes are filled from a key=value settings file. Each
' successful Apply writes the file back, and so does Default. SetLoadConfig copies an existing
' config into the boxes. Apply reads the boxes back into the same _config instance, creating one
' if none was set. The CCT text box follows the cmbCapCT selection, but it can also hold a typed
' value that is saved on its own.
Imports System.Windows.Controls
Imports System.IO

Namespace ETABS
Public Class TaiTrongWPF
    Inherits UserControl
    ''' <summary>
    ''' Holds the config passed to SetLoadConfig, or one created by the first Apply when none was
    ''' passed; Apply mutates this instance in place.
    ''' </summary>
    Private _config As LoadCombinationConfig

    Private ReadOnly Property SettingsPath As String
        Get
            ' Every access builds the path and creates the Settings folder if it is missing, so
            ' saving never fails only because the folder is absent.
            Dim folder As String = molFunc.Return_App_Path() & "\Settings\"
            If Not Directory.Exists(folder) Then Directory.CreateDirectory(folder)
            Return folder & "ETABS_TaiTrong.ini"
        End Get
    End Property

    Private Sub UserControl_Loaded(sender As Object, e As System.Windows.RoutedEventArgs)
        ' Any failure while restoring is ignored, so the panel still opens with its design-time
        ' values.
        Try
            RestoreSettings()
        Catch
        End Try
    End Sub

    Public Sub SetLoadConfig(config As LoadCombinationConfig)
        _config = config
        ' A Nothing config clears _config but leaves the boxes showing whatever they held.
        If _config IsNot Nothing Then
            txtDL.Text = _config.DL
            txtSDL.Text = _config.SDL
            txtDW.Text = _config.DW
            txtLL1.Text = _config.LL1
            txtLL2.Text = _config.LL2
            txtWXL.Text = _config.WXL
            txtWXR.Text = _config.WXR
            txtWYL.Text = _config.WYL
            txtWYR.Text = _config.WYR
            txtDL1.Text = _config.DL1.ToString()
            txtSDL1.Text = _config.SDL1.ToString()
            txtDW1.Text = _config.DW1.ToString()
            txtLL11.Text = _config.LL11.ToString()
            txtLL21.Text = _config.LL21.ToString()
            txtWXL1.Text = _config.WXL1.ToString()
            txtWXR1.Text = _config.WXR1.ToString()
            txtWYL1.Text = _config.WYL1.ToString()
            txtWYR1.Text = _config.WYR1.ToString()
            txtTH.Text = _config.THPrefix
            txtTHB.Text = _config.THBName
            txtCapCT.Text = _config.CCT.ToString()
            ' F1 and F2 fix the decimals shown, so 18 appears as "18.0" and 0.6 as "0.60".
            txtGamma.Text = _config.Gamma_Brick.ToString("F1")
            txtQTrat.Text = _config.Q_Trat.ToString("F2")
        End If
    End Sub

    Private Sub btnApply_Click(sender As Object, e As System.Windows.RoutedEventArgs)
        Try
            ' Without a prior SetLoadConfig, a fresh config is created and kept for later applies.
            If _config Is Nothing Then _config = New LoadCombinationConfig()
            _config.DL = txtDL.Text
            _config.SDL = txtSDL.Text
            _config.DW = txtDW.Text
            _config.LL1 = txtLL1.Text
            _config.LL2 = txtLL2.Text
            _config.WXL = txtWXL.Text
            _config.WXR = txtWXR.Text
            _config.WYL = txtWYL.Text
            _config.WYR = txtWYR.Text
            ' Text that does not parse falls back to the value the Default button uses for the
            ' same field, so "abc" in txtDL1 becomes 1.1.
            _config.DL1 = SafeParseDouble(txtDL1.Text, 1.1)
            _config.SDL1 = SafeParseDouble(txtSDL1.Text, 1.3)
            _config.DW1 = SafeParseDouble(txtDW1.Text, 1.2)
            _config.LL11 = SafeParseDouble(txtLL11.Text, 1.3)
            _config.LL21 = SafeParseDouble(txtLL21.Text, 1.3)
            _config.WXL1 = SafeParseDouble(txtWXL1.Text, 2.1)
            _config.WXR1 = SafeParseDouble(txtWXR1.Text, 2.1)
            _config.WYL1 = SafeParseDouble(txtWYL1.Text, 2.1)
            _config.WYR1 = SafeParseDouble(txtWYR1.Text, 2.1)
            _config.THPrefix = txtTH.Text
            _config.THBName = txtTHB.Text
            _config.CCT = SafeParseDouble(txtCapCT.Text, 1.0)
            _config.Gamma_Brick = SafeParseDouble(txtGamma.Text, WallLoadCalculator.GAMMA_DEFAULT)
            _config.Q_Trat = SafeParseDouble(txtQTrat.Text, WallLoadCalculator.Q_TRAT_PER_M2)

            EtabsExportService.ExportLoadCombinations(_config)
            ' Settings are saved only after the export returns; if the export throws, control
            ' jumps to the Catch block and the file is left unchanged.
            SaveSettings()
            System.Windows.MessageBox.Show("Đã xuất tải trọng và tổ hợp TCVN thành công!", "sxCAD")
        Catch ex As Exception
            EDs.Princ("TaiTrongWPF Apply error: " & ex.Message, "")
            System.Windows.MessageBox.Show("Lỗi khi xuất tải trọng: " & ex.Message, "sxCAD")
        End Try
    End Sub

    Private Sub btnDefault_Click(sender As Object, e As System.Windows.RoutedEventArgs)
        txtDL.Text = "DL" : txtSDL.Text = "SDL" : txtDW.Text = "DW"
        txtLL1.Text = "LL1" : txtLL2.Text = "LL2"
        txtWXL.Text = "WXL" : txtWXR.Text = "WXR"
        txtWYL.Text = "WYL" : txtWYR.Text = "WYR"
        txtDL1.Text = "1.1" : txtSDL1.Text = "1.3" : txtDW1.Text = "1.2"
        txtLL11.Text = "1.3" : txtLL21.Text = "1.3"
        txtWXL1.Text = "2.1" : txtWXR1.Text = "2.1" : txtWYL1.Text = "2.1" : txtWYR1.Text = "2.1"
        txtTH.Text = "TH" : txtTHB.Text = "THB"
        ' Changing the index to 1 fires the selection handler, which sets "1". If the index is
        ' already 1, no event fires, so the next line sets the text explicitly.
        cmbCapCT.SelectedIndex = 1
        txtCapCT.Text = "1"
        txtGamma.Text = "18.0"
        txtQTrat.Text = "0.6"
        SaveSettings()
    End Sub

    Private Sub cmbCapCT_SelectionChanged(sender As Object, e As SelectionChangedEventArgs)
        ' The selection event can fire while the control is still being built, before txtCapCT
        ' exists.
        If txtCapCT Is Nothing Then Return
        Select Case cmbCapCT.SelectedIndex
            Case 0 : txtCapCT.Text = "0.87"
            Case 1 : txtCapCT.Text = "1"
            ' Index 2 and any other index, including -1 for no selection, map to "1.15".
            Case Else : txtCapCT.Text = "1.15"
        End Select
    End Sub

    Private Shared Function SafeParseDouble(text As String, defaultValue As Double) As Double
        Dim val As Double
        ' TryParse uses the current culture, so whether "1.3" or "1,3" parses depends on the
        ' machine's number format.
        If Double.TryParse(text, val) Then Return val
        Return defaultValue
    End Function

    Private Sub SaveSettings()
        Try
            ' The whole file is rewritten each time, one key=value line per field; CAP stores the
            ' combo index rather than its text.
            Dim lines As New List(Of String) From {
                "DL=" & txtDL.Text, "SDL=" & txtSDL.Text, "DW=" & txtDW.Text,
                "LL1=" & txtLL1.Text, "LL2=" & txtLL2.Text,
                "WXL=" & txtWXL.Text, "WXR=" & txtWXR.Text,
                "WYL=" & txtWYL.Text, "WYR=" & txtWYR.Text,
                "DL1=" & txtDL1.Text, "SDL1=" & txtSDL1.Text, "DW1=" & txtDW1.Text,
                "LL11=" & txtLL11.Text, "LL21=" & txtLL21.Text,
                "WXL1=" & txtWXL1.Text, "WXR1=" & txtWXR1.Text,
                "WYL1=" & txtWYL1.Text, "WYR1=" & txtWYR1.Text,
                "TH=" & txtTH.Text, "THB=" & txtTHB.Text,
                "CCT=" & txtCapCT.Text,
                "CAP=" & cmbCapCT.SelectedIndex.ToString(),
                "Gamma=" & txtGamma.Text,
                "QTrat=" & txtQTrat.Text
            }
            IO.File.WriteAllLines(SettingsPath, lines)
        Catch
        End Try
    End Sub

    Private Sub RestoreSettings()
        If Not File.Exists(SettingsPath) Then Return
        Try
            Dim dict As New Dictionary(Of String, String)
            For Each line As String In File.ReadAllLines(SettingsPath)
                Dim idx = line.IndexOf("="c)
                ' The split is at the first "=", so a value may itself contain "="; lines with no
                ' "=" or with an empty key are skipped, and a repeated key keeps its last value.
                If idx > 0 Then dict(line.Substring(0, idx)) = line.Substring(idx + 1)
            Next
            ' A key that is absent leaves its box unchanged, so older files with fewer keys still
            ' load.
            If dict.ContainsKey("DL") Then txtDL.Text = dict("DL")
            If dict.ContainsKey("SDL") Then txtSDL.Text = dict("SDL")
            If dict.ContainsKey("DW") Then txtDW.Text = dict("DW")
            If dict.ContainsKey("LL1") Then txtLL1.Text = dict("LL1")
            If dict.ContainsKey("LL2") Then txtLL2.Text = dict("LL2")
            If dict.ContainsKey("WXL") Then txtWXL.Text = dict("WXL")
            If dict.ContainsKey("WXR") Then txtWXR.Text = dict("WXR")
            If dict.ContainsKey("WYL") Then txtWYL.Text = dict("WYL")
            If dict.ContainsKey("WYR") Then txtWYR.Text = dict("WYR")
            If dict.ContainsKey("DL1") Then txtDL1.Text = dict("DL1")
            If dict.ContainsKey("SDL1") Then txtSDL1.Text = dict("SDL1")
            If dict.ContainsKey("DW1") Then txtDW1.Text = dict("DW1")
            If dict.ContainsKey("LL11") Then txtLL11.Text = dict("LL11")
            If dict.ContainsKey("LL21") Then txtLL21.Text = dict("LL21")
            If dict.ContainsKey("WXL1") Then txtWXL1.Text = dict("WXL1")
            If dict.ContainsKey("WXR1") Then txtWXR1.Text = dict("WXR1")
            If dict.ContainsKey("WYL1") Then txtWYL1.Text = dict("WYL1")
            If dict.ContainsKey("WYR1") Then txtWYR1.Text = dict("WYR1")
            If dict.ContainsKey("TH") Then txtTH.Text = dict("TH")
            If dict.ContainsKey("THB") Then txtTHB.Text = dict("THB")
            If dict.ContainsKey("CCT") Then txtCapCT.Text = dict("CCT")
            ' CAP is applied after CCT. If it changes the selection, the handler overwrites the
            ' restored CCT text with that index's preset value.
            If dict.ContainsKey("CAP") Then
                Dim i As Integer
                If Integer.TryParse(dict("CAP"), i) Then
                    cmbCapCT.SelectedIndex = i
                End If
            End If
            If dict.ContainsKey("Gamma") Then txtGamma.Text = dict("Gamma")
            If dict.ContainsKey("QTrat") Then txtQTrat.Text = dict("QTrat")
        Catch
        End Try
    End Sub
End Class
End Namespace

' Lets the user edit drawing settings, layer colors and the shortcut names defined in a LISP file,
' all inside one modal AutoCAD dialog. On load, the text fields are filled from the configuration
' globals and the color panels are filled from the color file, which is read as JSON first and as
' key=value lines otherwise. The shortcut list view is filled from the LISP file. OK saves the 34
' field values, makes sure a font folder is on AutoCAD's support path and runs the shared
' initialisation. Defaults does the same with fixed values and also removes a legacy folder.
' Clicking a panel saves its color at once, and editing a shortcut rewrites its defun line, saves
' the file and reloads it into the active drawing.
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.Colors
Imports System.Collections.Generic
Imports Autodesk.AutoCAD.Windows
Imports System.IO
Imports sxc_ThongSo
Imports System.Reflection

Public Class Setup_sxcad_new
    ''' <summary>
    ''' The file name is appended to the application path with no separator added, so that path must
    ''' already end with one for this to point inside the folder.
    ''' </summary>
    Public pathlispFile As String = molFunc.Return_App_Path() & "@sxCAD.lsp"
    ''' <summary>
    ''' The list view row index is used to address cmdList in bSuaLuu_Click, so the rows must stay
    ''' in the same order as this list.
    ''' </summary>
    Dim SLT As New SuaLenhTat()
    Dim cmdList As List(Of SuaLenhTatInfo)

    <CommandMethod("SSETUP_SXCAD")>
    Public Sub sxCAD_SETUP_new()
        ' The command shows a new instance of the form rather than the one it runs on, and Using
        ' disposes that instance once the dialog closes.
        Using f As New Setup_sxcad_new
            Application.ShowModalDialog(f)
        End Using
    End Sub

    ''' <summary>
    ''' The text fields are filled before the colors and the shortcut list, and each part logs its
    ''' own errors, so a failure in one part leaves the others filled.
    ''' </summary>
    Private Sub Setup_sxcad_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        '--- GIAO DIỆN TAB 1: THIẾT LẬP VẼ ---
        Open_Data_text_sxcad()
        Open_Data_MAU_sxcad()
        '--- GIAO DIỆN TAB 2: THIẾT LẬP LỆNH TẮT ---
        DocLenhTatLV()
    End Sub

    ''' <summary>
    ''' Resets the fields and the colors, saving each one as it goes, then removes the legacy
    ''' folder. Unlike OK, it does not copy the anchoring value into mdl_tkt.
    ''' </summary>
    Private Sub btn_mac_dinh_md_Click(sender As Object, e As EventArgs) Handles btn_mac_dinh_md.Click
        GetPathSupport()
        Save_default_Ssetup_text_sxcad()
        Mac_Dinh_Mau_SXCAD()
        Khoi_Tao_sxcad_MacDinh()
        Delete_file_form()
        Me.Close()
    End Sub

    Private Sub btn_DongY_Click(sender As Object, e As EventArgs) Handles btn_DongY.Click
        GetPathSupport()
        ' The fields are written to the configuration before Khoi_Tao_sxcad_MacDinh runs, and the
        ' dialog then closes.
        Save_Data_text_sxcad()
        Khoi_Tao_sxcad_MacDinh()
        ' Val reads only a leading number and CInt rounds half to even. For example, "30" gives
        ' 30, "12mm" gives 12, "30.5" gives 30 and "abc" gives 0.
        mdl_tkt.SYS_Configtk.A_Chieu_dai_noi_chongtk = CInt(Val(txt_Neo_thep.Text))
        Me.Close()
    End Sub
    Private Sub txt_tyle_ChiTiet_TextChanged(sender As Object, e As EventArgs) Handles txt_tyle_ChiTiet.TextChanged
        ' Text height is 2.5 × the detail scale, rounded to one decimal: scale 25 gives 62.5.
        ' Setting this text fires the handler below in turn.
        txt_caochu.Text = Math.Round(2.5 * Val(txt_tyle_ChiTiet.Text), 1)
    End Sub
    Private Sub txt_caochu_TextChanged(sender As Object, e As EventArgs) Handles txt_caochu.TextChanged
        ' Dimension spacing is 2 × text height, rounded to a whole number half to even. Height
        ' 62.5 gives 125, and 12.25 gives 24.5, which rounds to 24.
        txt_kc2dim.Text = Math.Round(2 * Val(txt_caochu.Text), 0)
    End Sub
    Sub Delete_file_form()
        ' Xóa thư mục thiết lập cũ
        Dim oldPath As String = molFunc.Return_App_Path() & "Settings"
        ' The folder is deleted recursively. A failure is only logged, so the Defaults click still
        ' closes the form.
        If System.IO.Directory.Exists(oldPath) Then
            Try
                Directory.Delete(oldPath, True) ' Xóa hoàn toàn
            Catch ex As System.Exception
                Log_Error_SXC("Error deleting legacy folder", ex)
            End Try
        End If
    End Sub
    'Bộ màu
    Private Sub pn_BT_MouseClick(sender As Object, e As MouseEventArgs) Handles pn_BT.MouseClick
        ' Each panel handler passes its own panel. The panel name "pn_X" becomes the saved key
        ' "RGB_X", so renaming a panel changes the key it saves under.
        Chon_Mau_sxcad(pn_BT)
    End Sub
    Private Sub pn_TC_MouseClick(sender As Object, e As MouseEventArgs) Handles pn_TC.MouseClick
        Chon_Mau_sxcad(pn_TC)
    End Sub
    Private Sub pn_TD_MouseClick(sender As Object, e As MouseEventArgs) Handles pn_TD.MouseClick
        Chon_Mau_sxcad(pn_TD)
    End Sub
    Private Sub pn_TEXT_MouseClick(sender As Object, e As MouseEventArgs) Handles pn_TEXT.MouseClick
        Chon_Mau_sxcad(pn_TEXT)
    End Sub
    Private Sub pn_MC_MouseClick(sender As Object, e As MouseEventArgs) Handles pn_MC.MouseClick
        Chon_Mau_sxcad(pn_MC)
    End Sub
    Private Sub pn_KHAC_MouseClick(sender As Object, e As MouseEventArgs) Handles pn_KHAC.MouseClick
        Chon_Mau_sxcad(pn_KHAC)
    End Sub
    Private Sub pn_TEXT_MC_MouseClick(sender As Object, e As MouseEventArgs) Handles pn_TEXT_MC.MouseClick
        Chon_Mau_sxcad(pn_TEXT_MC)
    End Sub
    Private Sub pn_TRUC_MouseClick(sender As Object, e As MouseEventArgs) Handles pn_TRUC.MouseClick
        Chon_Mau_sxcad(pn_TRUC)
    End Sub
    Private Sub pn_DIM_MouseClick(sender As Object, e As MouseEventArgs) Handles pn_DIM.MouseClick
        Chon_Mau_sxcad(pn_DIM)
    End Sub
    Private Sub pn_DUT_MouseClick(sender As Object, e As MouseEventArgs) Handles pn_DUT.MouseClick
        Chon_Mau_sxcad(pn_DUT)
    End Sub
    Private Sub pn_TUONG_MouseClick(sender As Object, e As MouseEventArgs) Handles pn_TUONG.MouseClick
        Chon_Mau_sxcad(pn_TUONG)
    End Sub
    Private Sub pn_CUADI_MouseClick(sender As Object, e As MouseEventArgs) Handles pn_CUADI.MouseClick
        Chon_Mau_sxcad(pn_CUADI)
    End Sub
    Private Sub pn_CUASO_MouseClick(sender As Object, e As MouseEventArgs) Handles pn_CUASO.MouseClick
        Chon_Mau_sxcad(pn_CUASO)
    End Sub
    Private Sub pn_COT_MouseClick(sender As Object, e As MouseEventArgs) Handles pn_COT.MouseClick
        Chon_Mau_sxcad(pn_COT)
    End Sub
    Private Sub pn_SAN_MouseClick(sender As Object, e As MouseEventArgs) Handles pn_SAN.MouseClick
        Chon_Mau_sxcad(pn_SAN)
    End Sub
    Private Sub pn_TRAN_MouseClick(sender As Object, e As MouseEventArgs) Handles pn_TRAN.MouseClick
        Chon_Mau_sxcad(pn_TRAN)
    End Sub
    Private Sub pn_OP_MouseClick(sender As Object, e As MouseEventArgs) Handles pn_OP.MouseClick
        Chon_Mau_sxcad(pn_OP)
    End Sub
    Private Sub pn_LOTHUNG_MouseClick(sender As Object, e As MouseEventArgs) Handles pn_LOTHUNG.MouseClick
        Chon_Mau_sxcad(pn_LOTHUNG)
    End Sub
    Private Sub pn_TRATNGOAI_MouseClick(sender As Object, e As MouseEventArgs) Handles pn_TRATNGOAI.MouseClick
        Chon_Mau_sxcad(pn_TRATNGOAI)
    End Sub
    Private Sub pn_KT_KHAC_MouseClick(sender As Object, e As MouseEventArgs) Handles pn_KT_KHAC.MouseClick
        Chon_Mau_sxcad(pn_KT_KHAC)
    End Sub
    Private Sub pn_DAM_MouseClick(sender As Object, e As MouseEventArgs) Handles pn_DAM.MouseClick
        Chon_Mau_sxcad(pn_DAM)
    End Sub
    Private Sub pn_MELRONIA_MouseClick(sender As Object, e As MouseEventArgs) Handles pn_MELRONIA.MouseClick
        Chon_Mau_sxcad(pn_MELRONIA)
    End Sub

    ''' <summary>
    ''' Expects "R,G,B", for example "255,127,0". Null or empty text, fewer than three parts, a
    ''' non-integer part, or a value outside 0–255 (which makes FromArgb throw) all yield White, and
    ''' any parts after the third are ignored.
    ''' </summary>
    Private Function ParseColorString(rgbString As String) As System.Drawing.Color
        If String.IsNullOrEmpty(rgbString) Then Return System.Drawing.Color.White
        Try
            Dim rgbParts() As String = rgbString.Split(","c)
            If rgbParts.Length >= 3 Then
                Return System.Drawing.Color.FromArgb(Convert.ToInt32(rgbParts(0)), Convert.ToInt32(rgbParts(1)), Convert.ToInt32(rgbParts(2)))
            End If
        Catch
        End Try
        Return System.Drawing.Color.White
    End Function

    'COLOR SETTINGS
    Sub Open_Data_MAU_sxcad() ' Gán màu
        ' The JSON form is tried first. If the text is not an object, deserialises to Nothing or
        ' throws JsonException, the same file is read again as key=value lines.
        Try
            If IO.File.Exists(FILE_PATH_COLOR) Then
                Dim json As String = File.ReadAllText(FILE_PATH_COLOR)
                If json.Trim().StartsWith("{") Then
                    ' JSON parse logic (Reflection)
                    Try
                        ' Each property of SxcadColorRGBConfig whose name starts with "RGB_" is
                        ' matched by reflection to the panel "pn_" plus the same suffix, so new
                        ' colors need only a property and a matching panel.
                        Dim configColor = Newtonsoft.Json.JsonConvert.DeserializeObject(Of SxcadColorRGBConfig)(json)
                        If configColor IsNot Nothing Then
                            Dim props = configColor.GetType().GetProperties()
                            For Each p In props
                                If p.Name.StartsWith("RGB_") Then
                                    Dim rgbString As String = Convert.ToString(p.GetValue(configColor))
                                    Dim controlName As String = p.Name.Replace("RGB_", "pn_")
                                    ' Searching with True also looks inside nested containers such
                                    ' as tab pages. Only a Panel match is recolored.
                                    Dim ctrl = Me.Controls.Find(controlName, True)
                                    If ctrl.Length > 0 AndAlso TypeOf ctrl(0) Is Panel Then
                                        ctrl(0).BackColor = ParseColorString(rgbString)
                                    End If
                                End If
                            Next
                            ' Returning here skips the line parser below, which would otherwise
                            ' overwrite the colors just set.
                            Exit Sub ' Exit if JSON read success
                        End If
                    Catch ex As Newtonsoft.Json.JsonException
                        ' Fallback to line format if parse fails
                    End Try
                End If
            End If
            Dim fileCOLOR() As String = mdl_setup_sxcad.ReadAllLinesSafe(FILE_PATH_COLOR)
            For Each line As String In fileCOLOR
                ' A line such as "RGB_TC=0,255,0" sets pn_TC. Lines without "=" are skipped, and
                ' text after a second "=" is dropped.
                Dim parts = line.Split("="c)
                If parts.Length >= 2 Then
                    Dim key = parts(0).Trim()
                    Dim value = parts(1).Trim()
                    Dim color = ParseColorString(value)
                    Dim controlName = key.Replace("RGB_", "pn_")
                    Dim foundControls = Me.Controls.Find(controlName, True)
                    If foundControls.Length > 0 AndAlso TypeOf foundControls(0) Is System.Windows.Forms.Panel Then
                        foundControls(0).BackColor = color
                    End If
                End If
            Next
        Catch ex As System.Exception
            ' Any other error is logged, and the panels keep whatever colors were applied before
            ' it.
            Log_Error_SXC("Error in Open_Data_MAU_sxcad", ex)
        End Try
    End Sub

    'Khởi tạo lại bộ màu mặc định
    Sub Mac_Dinh_Mau_SXCAD()
        ' Each key is the suffix shared by a panel name (pn_) and a saved key (RGB_).
        Dim panelColors As New Dictionary(Of String, System.Drawing.Color) From {
            {"BT", System.Drawing.Color.White},
            {"TC", System.Drawing.Color.Lime},
            {"TD", System.Drawing.Color.FromArgb(255, 127, 0)},
            {"TEXT", System.Drawing.Color.FromArgb(191, 255, 0)},
            {"MC", System.Drawing.Color.Magenta},
            {"KHAC", System.Drawing.Color.FromArgb(132, 132, 132)},
            {"TEXT_MC", System.Drawing.Color.FromArgb(0, 255, 191)},
            {"TRUC", System.Drawing.Color.FromArgb(91, 91, 91)},
            {"DIM", System.Drawing.Color.FromArgb(132, 132, 132)},
            {"DUT", System.Drawing.Color.FromArgb(91, 91, 91)},
            {"TUONG", System.Drawing.Color.White},
            {"CUADI", System.Drawing.Color.Green},
            {"CUASO", System.Drawing.Color.Blue},
            {"COT", System.Drawing.Color.Magenta},
            {"SAN", System.Drawing.Color.Cyan},
            {"TRAN", System.Drawing.Color.FromArgb(19, 88, 28)},
            {"OP", System.Drawing.Color.FromArgb(165, 145, 82)},
            {"LOTHUNG", System.Drawing.Color.FromArgb(255, 63, 0)},
            {"TRATNGOAI", System.Drawing.Color.FromArgb(127, 0, 255)},
            {"KT_KHAC", System.Drawing.Color.FromArgb(91, 91, 91)},
            {"DAM", System.Drawing.Color.Yellow},
            {"MELRONIA", System.Drawing.Color.Red}
        }

        For Each entry In panelColors
            Dim panelName = "pn_" & entry.Key
            Dim keyName = "RGB_" & entry.Key
            ' Stored as "R,G,B"; for example, Lime becomes "0,255,0".
            Dim colorStr = entry.Value.R & "," & entry.Value.G & "," & entry.Value.B

            ' Update UI
            Dim foundControls = Me.Controls.Find(panelName, True)
            If foundControls.Length > 0 AndAlso TypeOf foundControls(0) Is System.Windows.Forms.Panel Then
                foundControls(0).BackColor = entry.Value
            End If

            ' Lưu vào file (Sử dụng bản lưu màu không hiển thị số xấu)
            Save_Color_To_File_sxcad(keyName, colorStr)
            ' Each default is written twice: once as the RGB text and once as the index that
            ' RGBtoIndex returns for it.
            Save_Color_To_File_sxcad1(keyName, RGBtoIndex(colorStr))
        Next
    End Sub

    'channel Acad Colors
    Sub Chon_Mau_sxcad(panel1 As System.Windows.Forms.Panel)
        Dim cd As New Autodesk.AutoCAD.Windows.ColorDialog
        ' Hiding ByBlock and ByLayer keeps the choice to a concrete color. The dialog opens on the
        ' index GetACIfromRGB gives for the panel's current color.
        cd.IncludeByBlockByLayer = False
        cd.Color = Autodesk.AutoCAD.Colors.Color.FromColorIndex(ColorMethod.ByAci, GetACIfromRGB(panel1.BackColor))
        Dim res As System.Windows.Forms.DialogResult = cd.ShowDialog()
        If res = System.Windows.Forms.DialogResult.OK Then
            ' The new color is saved right away, in both RGB and index form, so it persists even
            ' if the dialog is later closed without OK.
            panel1.BackColor = cd.Color.ColorValue
            Dim rgb As String = cd.Color.ColorValue.R & "," & cd.Color.ColorValue.G & "," & cd.Color.ColorValue.B
            Dim colorIndex As Integer = cd.Color.ColorIndex
            Dim colorKeyName = panel1.Name.Replace("pn_", "RGB_")
            ' Lưu màu mà không hiển thị số xấu
            mdl_setup_sxcad.Save_Color_To_File_sxcad(colorKeyName, rgb)
            ' Lưu màu với số xấu 
            mdl_setup_sxcad.Save_Color_To_File_sxcad1(colorKeyName, CStr(colorIndex))
        End If
    End Sub

    'Thiết lập Text tiếng việt và chữ cái đầu
    Sub Save_Data_text_sxcad() 'Lưu file text
        Dim textManh As String
        ' The style flag is "1" for the thin option and "2" otherwise, matching the "1" test in
        ' Open_Data_text_sxcad.
        If rdb_text_manh.Checked Then
            textManh = "1"
        Else
            textManh = "2"
        End If
        Try
            ' The slot order is the saved layout. The default array in
            ' Save_default_Ssetup_text_sxcad must list its values in this same order, with the
            ' style flag in slot 20.
            Dim configData(33) As String '34 dòng dữ liệu từ 0-33
            configData(0) = TXT_LA_BETONG.Text
            configData(1) = TXT_LA_THEPCHINH.Text
            configData(2) = TXT_LA_THEPDAI.Text
            configData(3) = TXT_LA_TEXT.Text
            configData(4) = TXT_LA_NETCAT.Text
            configData(5) = TXT_LA_KHAC.Text
            configData(6) = TXT_LA_TEXTMC.Text
            configData(7) = TXT_LA_TIMTRUC.Text
            configData(8) = TXT_LA_DIM.Text
            configData(9) = TXT_LA_DUT.Text
            configData(10) = txt_tyle_ChiTiet.Text
            configData(11) = txt_caochu.Text
            configData(12) = txt_kc2dim.Text
            configData(13) = txt_chu_shop_thep.Text
            configData(14) = txt_cao_luoi_truc.Text
            configData(15) = txt_baove_thep.Text
            configData(16) = txt_hatch_bt.Text
            configData(17) = txt_Neo_thep.Text
            configData(18) = txt_thep_chan_Cot.Text
            configData(19) = txt_ky_hieu_rai_thep.Text
            configData(20) = textManh
            configData(21) = TXT_LA_TUONG.Text
            configData(22) = TXT_LA_CUADI.Text
            configData(23) = TXT_LA_CUASO.Text
            configData(24) = TXT_LA_COT.Text
            configData(25) = TXT_LA_SAN.Text
            configData(26) = TXT_LA_TRAN.Text
            configData(27) = TXT_LA_OP.Text
            configData(28) = TXT_LA_LOTHUNG.Text
            configData(29) = TXT_LA_TRATNGOAI.Text
            configData(30) = TXT_LA_KT_KHAC.Text
            configData(31) = TXT_LA_DAM.Text
            configData(32) = TXT_LA_MELRONIA.Text
            configData(33) = txt_baove_thep_mong.Text
            mdl_setup_sxcad.Save_Text_Config_Safe(configData)
        Catch ex As System.Exception
            Log_Error_SXC("Error in Save_Data_text_sxcad", ex)
        End Try
    End Sub

    'Open file text data
    Sub Open_Data_text_sxcad() 'Mở file text
        Try
            ' The configuration is loaded only once, then the fields are copied from the globals
            ' it fills.
            If Not mdl_setup_sxcad.IsConfigLoaded Then mdl_setup_sxcad.Load_SXC_Config()
            TXT_LA_BETONG.Text = LA_BT1
            TXT_LA_THEPCHINH.Text = LA_TC1
            TXT_LA_THEPDAI.Text = LA_TD1
            TXT_LA_TEXT.Text = LA_TEXT1
            TXT_LA_NETCAT.Text = LA_MC1
            TXT_LA_KHAC.Text = LA_KHAC1
            TXT_LA_TEXTMC.Text = LA_TEXT_MC1
            TXT_LA_TIMTRUC.Text = LA_TRUC1
            TXT_LA_DIM.Text = LA_DIM1
            TXT_LA_DUT.Text = LA_DUT1
            ' Setting the scale fires TextChanged, which overwrites the height and then the
            ' spacing. The stored values survive because the next two lines assign them
            ' afterwards.
            txt_tyle_ChiTiet.Text = sxc_TyLe1
            txt_caochu.Text = sxc_CaoChu1
            txt_kc2dim.Text = sxc_2Dim1
            txt_chu_shop_thep.Text = sxc_CaoChuShop1
            txt_cao_luoi_truc.Text = sxc_CaoChuMatBang1
            txt_baove_thep.Text = sxc_bvthep1
            txt_hatch_bt.Text = sxc_TyLeHatch1
            txt_Neo_thep.Text = sxc_NeoThep1
            txt_thep_chan_Cot.Text = sxc_DaiThepChan1
            txt_ky_hieu_rai_thep.Text = sxc_a1
            ' Any value other than "1", including empty, selects the thick option.
            Select Case DayManh1  'text mảnh hoặc dày
                Case "1"
                    rdb_text_manh.Checked = True
                    rdb_text_day.Checked = False
                Case Else
                    rdb_text_manh.Checked = False
                    rdb_text_day.Checked = True
            End Select
            TXT_LA_TUONG.Text = LA_TUONG1
            TXT_LA_CUADI.Text = LA_CUADI1
            TXT_LA_CUASO.Text = LA_CUASO1
            TXT_LA_COT.Text = LA_COT1
            TXT_LA_SAN.Text = LA_SAN1
            TXT_LA_TRAN.Text = LA_TRAN1
            TXT_LA_OP.Text = LA_OP1
            TXT_LA_LOTHUNG.Text = LA_LOTHUNG1
            TXT_LA_TRATNGOAI.Text = LA_TRATNGOAI1
            TXT_LA_KT_KHAC.Text = LA_KT_KHAC1
            TXT_LA_DAM.Text = LA_DAM1
            ' The MELRONIA field is filled from LA_LANHTO1.
            TXT_LA_MELRONIA.Text = LA_LANHTO1
            txt_baove_thep_mong.Text = sxc_bvthepmong1
        Catch ex As System.Exception
            Log_Error_SXC("Error in Open_Data_text_sxcad", ex)
        End Try
    End Sub

    Sub Save_default_Ssetup_text_sxcad() 'Khởi tạo lại các giá trị mặc định 
        Try
            TXT_LA_BETONG.Text = "LA.BT"
            TXT_LA_THEPCHINH.Text = "LA.TC"
            TXT_LA_THEPDAI.Text = "LA.TD"
            TXT_LA_TEXT.Text = "LA.TEXT"
            TXT_LA_NETCAT.Text = "LA.MC"
            TXT_LA_KHAC.Text = "LA.KHAC"
            TXT_LA_TEXTMC.Text = "LA.TEXT.MC"
            TXT_LA_TIMTRUC.Text = "LA.TRUC"
            TXT_LA_DIM.Text = "LA.DIM"
            TXT_LA_DUT.Text = "LA.DUT"
            ' "25" triggers the handlers, setting the height to 62.5 and the spacing to 125. The
            ' next two lines then replace those with 62.5 and 150.
            txt_tyle_ChiTiet.Text = "25"
            txt_caochu.Text = "62.5"
            txt_kc2dim.Text = "150"
            txt_chu_shop_thep.Text = "200"
            txt_cao_luoi_truc.Text = "300"
            txt_baove_thep.Text = "25"
            txt_hatch_bt.Text = "50"
            txt_Neo_thep.Text = "30"
            txt_thep_chan_Cot.Text = "300"
            txt_ky_hieu_rai_thep.Text = "a"
            rdb_text_manh.Checked = False
            rdb_text_day.Checked = True
            TXT_LA_TUONG.Text = "SXC.TUONG"
            TXT_LA_CUADI.Text = "SXC.CUA.DI"
            TXT_LA_CUASO.Text = "SXC.CUA.SO"
            TXT_LA_COT.Text = "SXC.COT"
            TXT_LA_SAN.Text = "SXC.SAN"
            TXT_LA_TRAN.Text = "SXC.TRAN"
            TXT_LA_OP.Text = "SXC.OP"
            TXT_LA_LOTHUNG.Text = "SXC.LOTHUNG"
            TXT_LA_TRATNGOAI.Text = "SXC.TRAT.NGOAI"
            TXT_LA_KT_KHAC.Text = "SXC.KHAC"
            TXT_LA_DAM.Text = "SXC.DAM"
            TXT_LA_MELRONIA.Text = "SXC.MELRONIA"
            txt_baove_thep_mong.Text = "50"

            ' These values must match the fields set above, one for one. The "2" in slot 20 saves
            ' the thick style to match rdb_text_day being checked.
            Dim configData() As String = {"LA.BT", "LA.TC", "LA.TD", "LA.TEXT", "LA.MC", "LA.KHAC", "LA.TEXT.MC", "LA.TRUC", "LA.DIM", "LA.DUT", "25", "62.5", "150", "200", "300", "25", "50", "30", "300", "a", "2",
                                          "SXC.TUONG", "SXC.CUA.DI", "SXC.CUA.SO", "SXC.COT", "SXC.SAN", "SXC.TRAN", "SXC.OP", "SXC.LOTHUNG", "SXC.TRAT.NGOAI", "SXC.KHAC", "SXC.DAM", "SXC.MELRONIA", "50"}
            Save_Text_Config_Safe(configData)
        Catch ex As System.Exception
            Log_Error_SXC("Error in Save_default_Ssetup_text_sxcad", ex)
        End Try
    End Sub

    ''' <summary>
    ''' Shared, so it needs no form. The support path is read and written through late-bound COM on
    ''' the application object.
    ''' </summary>
    Shared Sub GetPathSupport()
        Dim sPathPro As String = molFunc.Return_App_Path() & "Font_sxcad\fonts"
        Dim acApp As Object = Application.AcadApplication
        Dim sourcePath As String = Convert.ToString(acApp.preferences.Files.SupportPath)

        Dim pathExists As Boolean = False
        Dim paths() As String = sourcePath.Split(";"c)
        For Each p In paths
            ' Entries are compared trimmed, without trailing backslashes and ignoring case. So
            ' "C:\App\Font_sxcad\fonts\" matches "c:\app\font_sxcad\fonts", and repeated calls add
            ' the folder only once.
            If String.Equals(p.Trim().TrimEnd("\"c), sPathPro.TrimEnd("\"c), StringComparison.OrdinalIgnoreCase) Then
                pathExists = True
                Exit For
            End If
        Next

        If Not pathExists Then
            acApp.preferences.Files.SupportPath = sourcePath & ";" & sPathPro
        End If
    End Sub

    'Open file lệnh tắt
    Sub DocLenhTatLV()
        With lv_tenLenh.Columns
            ' The columns are cleared first so that loading again does not stack duplicate
            ' columns.
            .Clear()
            .Add("STT", 50)
            .Add("Tên lệnh", 300)
            .Add("Ký hiệu", 100)
        End With
        lv_tenLenh.View = View.Details
        lv_tenLenh.FullRowSelect = True
        'Lấy ds lệnh
        cmdList = SLT.LoadCommandsFromLsp(pathlispFile)
        'Thêm thông tin lệnh vào Listview
        SLT.AddLenhTatVaoLV(cmdList, lv_tenLenh)
    End Sub

    Private Sub lv_tenLenh_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles lv_tenLenh.SelectedIndexChanged
        Try
            Dim l As ListView = CType(sender, ListView)
            ' The focused item is used, not the selection. Sub-item 1 fills the description box
            ' and sub-item 2 fills the shortcut box.
            If l.FocusedItem IsNot Nothing Then
                Dim index As Integer = l.FocusedItem.Index
                If index >= 0 Then
                    ' Hiển thị thông tin lệnh trong textbox
                    MotaLenh.Text = l.Items(index).SubItems(1).Text ' Tên lệnh
                    lenhTat.Text = l.Items(index).SubItems(2).Text  ' Lệnh tắt
                End If
            End If
        Catch ex As Autodesk.AutoCAD.Runtime.Exception
            Log_Error_SXC("Error in lv_tenLenh_SelectedIndexChanged", ex)
            MessageBox.Show("Có lỗi xảy ra: " & ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Checks that a command is selected and that the new code is unique, updates the view and
    ''' cmdList, rewrites the defun line in the file, saves it, then loads the file into the active
    ''' drawing.
    ''' </summary>
    Private Sub bSuaLuu_Click(sender As Object, e As EventArgs) Handles bSuaLuu.Click
        Try
            If lv_tenLenh.SelectedItems.Count = 0 Then
                MsgBox("Bạn chưa chọn lệnh để sửa.", MsgBoxStyle.ApplicationModal, "Thông báo!")
                Exit Sub
            End If

            ' The same index addresses both the view row and cmdList, which relies on the order
            ' kept by DocLenhTatLV.
            Dim selectedIndex As Integer = lv_tenLenh.FocusedItem.Index
            Dim newCode As String = lenhTat.Text.Trim()
            Dim isDuplicated As Boolean = False

            ' Kiểm tra xem newCode có bị trùng với bất kỳ mã nào không
            For i As Integer = 0 To cmdList.Count - 1
                ' The match ignores letter case, as LISP names do. The selected command itself is skipped,
                ' so saving its unchanged code passes.
                If i <> selectedIndex AndAlso String.Equals(cmdList(i).Code, newCode, StringComparison.OrdinalIgnoreCase) Then
                    isDuplicated = True
                    Exit For
                End If
            Next

            If isDuplicated Then
                MsgBox("Tên lệnh đã tồn tại. Chọn lệnh tắt khác.", MsgBoxStyle.ApplicationModal, "Thông báo!")
                Exit Sub
            End If

            ' Cập Nhật Lệnh Tắt Trên LV
            lv_tenLenh.Items(selectedIndex).SubItems(2).Text = newCode

            ' Cập nhật lại lệnh tắt trong danh sách các lệnh (Chỉ cập nhật lệnh code)
            Dim oldCode As String = cmdList(selectedIndex).Code
            cmdList(selectedIndex).Code = newCode

            ' Đọc file LISP (chuyển qua list cho nhanh hơn array)
            Dim lspLines As New List(Of String)(File.ReadAllLines(pathlispFile))

            ' Tìm dòng định nghĩa lệnh tắt cũ
            Dim startPattern As String = "(defun c:" & oldCode & "()"
            For i As Integer = 0 To lspLines.Count - 1
                If lspLines(i).Contains(startPattern) Then
                    ' Tìm vị trí của dấu ":" và thay thế phần sau đó
                    Dim colonIndex As Integer = lspLines(i).IndexOf(":") + 1
                    Dim newLine As String = lspLines(i).Substring(0, colonIndex) & newCode & lspLines(i).Substring(colonIndex + oldCode.Length)
                    lspLines(i) = newLine

                    ' Cập nhật lại dòng định nghĩa trong thông tin lệnh
                    cmdList(selectedIndex).RawDefun = newLine
                    Exit For
                End If
            Next

            ' Lưu lại file LISP
            File.WriteAllLines(pathlispFile, lspLines)

            Dim docMgr As DocumentCollection = Core.Application.DocumentManager
            Dim doc As Document = docMgr.MdiActiveDocument
            ' Without an active drawing the file stays saved but is not reloaded, and no success
            ' message is shown.
            If doc Is Nothing Then Exit Sub

            If Not File.Exists(pathlispFile) Then
                MsgBox("File Lisp không tồn tại: " & pathlispFile)
                Exit Sub
            End If

            ' Backslashes become forward slashes because AutoLISP reads a backslash in a string as
            ' an escape: "C:\App\@sxCAD.lsp" becomes "C:/App/@sxCAD.lsp".
            Dim formattedPath As String = pathlispFile.Replace("\", "/")
            Dim loadCommand As String = "(load """ & formattedPath & """) " & vbCr

            ' Thực hiện load vào CAD
            doc.SendStringToExecute(loadCommand, True, False, False)
            MsgBox("Đã sửa tên lệnh tắt thành công.", MsgBoxStyle.ApplicationModal, "Thông báo")
        Catch ex As System.Exception
            Log_Error_SXC("Error in bSuaLuu_Click", ex)
            MessageBox.Show("Lỗi: " & ex.Message)
        End Try
    End Sub

End Class
